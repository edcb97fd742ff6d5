' Saves the edited graphics template to an XML file under the media Templates folder and turns it
' into a media button, and also handles the editor's menu, zoom and sizing controls. Save and Save
' As both call SaveFile. SaveFile resets the zoom, makes sure the folder exists, resolves the file
' path, filters text characters and serializes a fresh clsGFXTemplate. It then writes a thumbnail
' and rebuilds the clsMediaButton at iButtonTag, carrying over settings from the stored button.
' The handlers share myGfxTemplate, SelectedObjIndex, the selection in lstGfxObjs and pnl_Child's
' ZoomPercent. The width and height text boxes push their values into every selected element
' through ReturnObjectPosition and SetObject_Size, then call ReDraw.
Imports System
Imports System.IO
Imports System.Threading
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Drawing.Imaging.PixelFormat
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Security.Permissions


Partial Public Class frmTemplate
    Inherits System.Windows.Forms.Form

#Region "Declerations"

#End Region

#Region "Construction/Destruction"


#End Region

#Region "Properties"

#End Region

#Region "Methods and Functions"
#Region "Main Button Functions"
    ''' <summary>
    ''' Writes the template as Templates\&lt;FileWithExt&gt;. When the file exists afterward, it
    ''' writes a thumbnail and replaces the button at iButtonTag with a Template-type button that
    ''' points at the file. BuildNewGUID True always gives the button a fresh ButtonGUID, so Save As
    ''' makes a distinct button while Save keeps the stored GUID. An empty name, no elements, a
    ''' folder failure or a declined overwrite ends the method without any message.
    ''' </summary>
    Private Sub SaveFile(ByVal FileWithExt As String, ByVal BuildNewGUID As Boolean)
Check4File:
        If String.IsNullOrEmpty(FileWithExt) Then Exit Sub
        If myGfxTemplate.GfxElements Is Nothing Then Exit Sub
BuildFolder:
        ' Zoom is set back to 1 and the canvas redrawn before anything is written. DoEvents lets
        ' pending paint messages run before the save continues.
        ZoomMultiple = 1D
        ReDraw()
        Application.DoEvents()
        Dim ul_Path As String = MediaDir & "Templates"
        If BuildFolder(ul_Path) = False Then Exit Sub
DetermineFullFilePath:
        Dim FilePath As String = String.Empty
        ' An empty result means the user declined to overwrite an existing file, and the save
        ' stops here.
        FilePath = DetermineFilePath2Save(ul_Path, FileWithExt)
        If String.IsNullOrEmpty(FilePath) Then Exit Sub
RemoveIllegalChars:
        ' Text is filtered in place on myGfxTemplate. The element array is then given to the new
        ' template by reference, so the serialized XML carries only the filtered characters.
        CleanIllegalCharacters()
SaveXML:
        ' A new template object is serialized, not myGfxTemplate. Its canvas is the panel's
        ' display size at the origin, and the intro video rectangle is reset to that same full
        ' size whatever it was before.
        Dim GFXTemplate As New clsGFXTemplate
        GFXTemplate.ParentCanvas = New System.Drawing.Rectangle(0, 0, pnl_Child.DisplaySize.Width, pnl_Child.DisplaySize.Height)
        If myGfxTemplate IsNot Nothing Then
            GFXTemplate.ParentCanvasWallPaper = myGfxTemplate.ParentCanvasWallPaper
        Else
            GFXTemplate.ParentCanvasWallPaper = ""
        End If
        If myGfxTemplate IsNot Nothing Then
            GFXTemplate.BugIntroVideo = myGfxTemplate.BugIntroVideo
            GFXTemplate.BugIntroVideoSampleFrame = myGfxTemplate.BugIntroVideoSampleFrame
            GFXTemplate.BugIntroVideoLoop = myGfxTemplate.BugIntroVideoLoop
            GFXTemplate.BugIntroVideoRectangle = New System.Drawing.Rectangle(0, 0, pnl_Child.DisplaySize.Width, pnl_Child.DisplaySize.Height)
        End If
        GFXTemplate.GfxElements = myGfxTemplate.GfxElements
        GFXTemplate.ScalerPreset = txtScalerPreset.Text
        ' On a failed serialization the user is told and the failure is logged. No thumbnail or
        ' button update follows.
        If SerializeXmlData(FilePath, GFXTemplate) = False Then
            MsgBox("Error Saving")
            LOG.AddMSG("frmTemplate:btnSave Could not serializeXMLData", True)
            Exit Sub
        End If
WriteThumbnailFile:
        ' The button is rebuilt only when the XML file is actually on disk after serialization.
        If glob_FileExists(FilePath) Then
            ' This variable starts as "TEMPLATE" and is passed to WriteThumbnailFile. Whatever it
            ' holds after that call becomes the button's ThumbnailPath.
            Dim ThumbnailDestPath As String = "TEMPLATE"
            Call WriteThumbnailFile(myTemplateNameNoExtention, ThumbnailDestPath)
UpdateUIButton:
            Dim NewMediaBtn As New clsMediaButton
            NewMediaBtn.ButtonItemNumber = Me.iButtonTag   'this was loaded when the form was created
            ' RTD subscriptions, schedule and hotkey carry over only from a stored button whose
            ' SRC_Type is not None. The bounds checks keep iButtonTag inside MediaButtons before
            ' it is indexed.
            If Me.iButtonTag >= 0 _
                AndAlso glob_ButtonPage.MediaButtons IsNot Nothing _
                AndAlso glob_ButtonPage.MediaButtons.Length > Me.iButtonTag _
                AndAlso glob_ButtonPage.MediaButtons(Me.iButtonTag) IsNot Nothing _
                AndAlso glob_ButtonPage.MediaButtons(Me.iButtonTag).SRC_Type <> clsMediaButton.SRCTypes.None Then
                NewMediaBtn.RTD1_Subscription = glob_ButtonPage.MediaButtons(Me.iButtonTag).RTD1_Subscription
                NewMediaBtn.RTD2_Subscription = glob_ButtonPage.MediaButtons(Me.iButtonTag).RTD2_Subscription
                NewMediaBtn.RTD3_Subscription = glob_ButtonPage.MediaButtons(Me.iButtonTag).RTD3_Subscription
                NewMediaBtn.RTD4_Subscription = glob_ButtonPage.MediaButtons(Me.iButtonTag).RTD4_Subscription
                ' A null stored schedule is not copied, so the new button keeps its own default
                ' schedule.
                If glob_ButtonPage.MediaButtons(Me.iButtonTag).ButtonSchedule IsNot Nothing Then NewMediaBtn.ButtonSchedule = glob_ButtonPage.MediaButtons(Me.iButtonTag).ButtonSchedule
                NewMediaBtn.HotKeyChar = glob_ButtonPage.MediaButtons(Me.iButtonTag).HotKeyChar
            End If
BugAlphaSetting:
            Dim FoundBtn_ucMB As New ucMediaBtn
            ' If no on-screen ucMediaBtn matches iButtonTag, the method exits here. The XML and
            ' thumbnail are already written, but the button is not updated and no completion
            ' message appears.
            If glob_Find_ucMediaButton(FoundBtn_ucMB, Me.iButtonTag) = False OrElse FoundBtn_ucMB Is Nothing Then Exit Sub
            NewMediaBtn.SRC_Type = clsMediaButton.SRCTypes.Template
            NewMediaBtn.ButtonDescription = myTemplateNameNoExtention
            NewMediaBtn.ThumbnailPath = ThumbnailDestPath
            NewMediaBtn.VideoDestination = sTargetDisplay
            NewMediaBtn.SRC_Path = FilePath
            ' Unlike the check above, this one ignores SRC_Type. Transition settings, GUID and
            ' colour swatch carry over from any stored button at this index, even one of type
            ' None.
            Dim HasStoredBtn As Boolean = Me.iButtonTag >= 0 _
                AndAlso glob_ButtonPage.MediaButtons IsNot Nothing _
                AndAlso glob_ButtonPage.MediaButtons.Length > Me.iButtonTag _
                AndAlso glob_ButtonPage.MediaButtons(Me.iButtonTag) IsNot Nothing
            If HasStoredBtn Then
                NewMediaBtn.TransitionName = glob_ButtonPage.MediaButtons(Me.iButtonTag).TransitionName
                NewMediaBtn.TransitionCurve = glob_ButtonPage.MediaButtons(Me.iButtonTag).TransitionCurve
                NewMediaBtn.TransitionDuration = glob_ButtonPage.MediaButtons(Me.iButtonTag).TransitionDuration
                NewMediaBtn.ButtonGUID = glob_ButtonPage.MediaButtons(Me.iButtonTag).ButtonGUID
            End If
            ' The background-layer flag comes from the live control's ShowBug, not from the stored
            ' button.
            NewMediaBtn.ShowOnBackgroundLayer = FoundBtn_ucMB.ShowBug
            If HasStoredBtn Then NewMediaBtn.UserSelectedColorSwatch = glob_ButtonPage.MediaButtons(Me.iButtonTag).UserSelectedColorSwatch
SaveTheButtonObject:
            ' A stored slot with GUID "abc" keeps "abc" on Save. Save As, or a slot with an empty
            ' GUID, gets a new GUID string.
            If String.IsNullOrEmpty(NewMediaBtn.ButtonGUID) Or BuildNewGUID = True Then NewMediaBtn.ButtonGUID = System.Guid.NewGuid.ToString
            Call glob_ButtonAvailable(NewMediaBtn, True)
            frmUI.RefreshCurrentTabOnly()
            NewMediaBtn = Nothing
        End If
        MsgBox("Save Complete")
    End Sub


    ''' <summary>
    ''' Save reuses the current file name, and the stored ButtonGUID is kept.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim BuildNewGUID As Boolean = False
        Call SaveFile(myTemplateNameWithExtention, BuildNewGUID)
    End Sub

    ''' <summary>
    ''' The prompt is placed at the form's left edge plus half its width, and at half its height
    ''' without the form's top offset. A form at X 100, 800 wide and 600 high puts it at (500, 300).
    ''' </summary>
    Private Sub btnSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveAs.Click
        Dim PointX As Integer = CInt(Me.Location.X + (Me.Width / 2))
        Dim PointY As Integer = (CInt(Me.Height / 2))
        Dim PointLoc As System.Drawing.Point = New System.Drawing.Point(PointX, PointY)
        Dim NewTemplateNameNoExtension As String = InputBox("Enter New Template Name", "Save As..", "", PointLoc.X, PointLoc.Y)
        ' Cancel or whitespace-only input does nothing. Otherwise the name is adjusted for
        ' reserved names and path characters, both stored names are updated, and ".tmp" is
        ' appended before saving with a new GUID.
        If Not String.IsNullOrEmpty(NewTemplateNameNoExtension.Trim) Then
            NewTemplateNameNoExtension = CleanStrings4ReservedNames(NewTemplateNameNoExtension)
            Me.myTemplateNameWithExtention = CleanString4Paths(NewTemplateNameNoExtension) & ".tmp"
            Me.myTemplateNameNoExtention = CleanString4Paths(NewTemplateNameNoExtension)
            Dim BuildNewGUID As Boolean = True
            Call SaveFile(myTemplateNameWithExtention, BuildNewGUID)
        End If

    End Sub

    ''' <summary>
    ''' Returns True when the folder already exists or was created. A creation failure is logged
    ''' with the exception message and returns False, which SaveFile treats as a stop.
    ''' </summary>
    Private Function BuildFolder(ByVal sPath As String) As Boolean
        If Directory.Exists(sPath) = False Then
            Try
                System.IO.Directory.CreateDirectory(sPath)
            Catch ex As Exception
                Dim S As String = String.Empty
                If ex.Message IsNot Nothing Then S = ex.Message
                LOG.AddMSG("frmTemplate:btnSave Could not create Templates folder [" & S & "]", True)
                Return False
            End Try
        End If
        Return True
    End Function

    ''' <summary>
    ''' Joins folder and name with a backslash, for example Templates + "Score.tmp" gives
    ''' Templates\Score.tmp. An existing file triggers a Yes/No prompt. No returns an empty string,
    ''' and Yes returns the same joined path so the file is overwritten.
    ''' </summary>
    Private Function DetermineFilePath2Save(ByVal SaveToFolder As String, ByRef TemplateName As String) As String
        If String.IsNullOrEmpty(SaveToFolder) Then Return String.Empty
        If String.IsNullOrEmpty(TemplateName) Then Return String.Empty
        If glob_FileExists(SaveToFolder & "\" & TemplateName) Then
            Dim DlgResult As MsgBoxResult
            DlgResult = MsgBox(TemplateName & vbNewLine _
                          & "File Exisits. Overwrite Existing?", MsgBoxStyle.YesNo, "File Exists")
            If DlgResult = MsgBoxResult.No Then Return String.Empty
            Return SaveToFolder & "\" & TemplateName
        Else
            Return SaveToFolder & "\" & TemplateName
        End If
    End Function

    ''' <summary>
    ''' Both arguments are ByRef. myXML2Save comes in as the folder and leaves as the full file
    ''' path, or as an empty string when the user backs out. bOverwritingExistingFile is set True
    ''' only on the rename path.
    ''' </summary>
    Private Sub DetermineFilePath2Save(ByRef myXML2Save As String, ByRef bOverwritingExistingFile As Boolean)
        ' The existence check covers myTemplateName as given and, when it has no extension, the
        ' ".tmp" file it is saved as. "Score" is saved as Templates\Score.tmp.
        If File.Exists(myXML2Save & "\" & myTemplateName) = True OrElse
                (Path.GetExtension(myTemplateName) = "" AndAlso File.Exists(myXML2Save & "\" & myTemplateName & ".tmp") = True) Then
            'Check for overWrite
            Dim Result As MsgBoxResult = MsgBox("File Exisits. Overwrite File?", MsgBoxStyle.YesNo, "File Exists")
            ' Declining the overwrite offers a rename. Declining the rename, or entering an empty
            ' name, clears the path. Accepting the overwrite keeps the current name.
            If Result = MsgBoxResult.No Then
                Result = MsgBox("Would you like to Create a NEW name?", MsgBoxStyle.YesNo, "Rename?")
                If Result = MsgBoxResult.Ok Or Result = MsgBoxResult.Yes Then
                    Dim xPos As Integer = Me.Location.X + (Me.Width / 2)
                    Dim yPos As Integer = Me.Height / 2
                    Dim myPoint As New Point(xPos, yPos)
                    Dim myTemplateName1 As String = InputBox("Enter a new name for this Template", "New File Name", "", myPoint.X, myPoint.Y)
                    If myTemplateName1 <> "" Then
                        myTemplateName = CleanString4Paths(myTemplateName1)
                        myXML2Save = myXML2Save & "\" & myTemplateName
                        bOverwritingExistingFile = True
                    Else
                        myXML2Save = ""
                        Exit Sub
                    End If
                Else
                    myXML2Save = ""
                    Exit Sub
                End If
            Else
                myXML2Save = myXML2Save & "\" & myTemplateName
            End If
        Else
            myXML2Save = myXML2Save & "\" & myTemplateName
        End If
        ' FileInfo.Extension is empty only when the last path segment has no dot. A name like
        ' "Final.v2" keeps ".v2" and gets no ".tmp".
        Dim myFileInfo2 As New FileInfo(myXML2Save)
        If myFileInfo2.Extension = "" Then
            myXML2Save = myXML2Save & ".tmp"
            Dim myFileInfo3 As New FileInfo(myXML2Save)
        End If
    End Sub

    ''' <summary>
    ''' Rewrites GraphicObjText for RTD, StatCrew, StatCrew2, Text and WebVariable elements only.
    ''' Null entries, unset types and every other type are left untouched.
    ''' </summary>
    Private Sub CleanIllegalCharacters()
        If myGfxTemplate Is Nothing Then Exit Sub
        If myGfxTemplate.GfxElements Is Nothing Then Exit Sub
        If myGfxTemplate.GfxElements.Length < 1 Then Exit Sub
        Dim i As Integer
        For i = 0 To myGfxTemplate.GfxElements.Length - 1
            If myGfxTemplate.GfxElements(i) Is Nothing Then Continue For
            If myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.Empty_NotSet Then Continue For
            If (clsGFXElement.IsRTDType(myGfxTemplate.GfxElements(i).GraphicObjType) _
                    Or myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj _
                    Or myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 _
                    Or myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.TextObj _
                    Or myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.WebVariable) _
                 = False Then Continue For
SanitizeText:
            Dim CleanString As String = String.Empty
            ' Texts that are Nothing or empty are skipped, so they stay as they were rather than
            ' becoming an empty cleaned string.
            If myGfxTemplate.GfxElements(i).GraphicObjText Is Nothing _
                OrElse myGfxTemplate.GfxElements(i).GraphicObjText = String.Empty _
               Then Continue For
            Dim UnCleanString As String = myGfxTemplate.GfxElements(i).GraphicObjText
            ' Null characters are dropped. Characters whose Asc code, taken from the system ANSI
            ' code page, is 32 through 254 are kept, and all others become "_". "A" & vbTab & "B"
            ' becomes "A_B" because a tab is code 9, and a character with code 255 also becomes
            ' "_".
            For c = 0 To UnCleanString.Length - 1
                Dim Ch As Char = UnCleanString(c)
                If Ch.ToString = vbNullChar Then Continue For
                Dim ChValue As Integer = 0
                Dim CharHadError As Boolean = False
                Try
                    ' A character Asc cannot convert is dropped rather than replaced with "_".
                    ChValue = Asc(Ch)
                Catch ex As Exception
                    CharHadError = True
                End Try
                If CharHadError = True Then Continue For
                If (ChValue >= 32 And ChValue < 255) Then
                    CleanString &= Ch
                Else
                    CleanString &= "_"
                End If
            Next
            myGfxTemplate.GfxElements(i).GraphicObjText = CleanString
            CleanString = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Computes the bounding box of all non-LiveWindow elements: the location is the smallest X and
    ''' Y, and the size is the largest right or bottom edge minus that minimum. Elements at Y 100
    ''' with height 50 and at Y 300 with height 40 give location Y 100 and height 340 - 100 = 240.
    ''' GfxElements and each entry must be non-null, because they are read without checks.
    ''' </summary>
    Private Sub CalculateReducedCanvasSize(ByRef ReducedSize As System.Drawing.Size, ByRef ReducedSizeLocation As System.Drawing.Point)
        'determine the LOWEST height element that's not withing bounds and expland canvas to that
        Dim i As Integer
        ' The minimum search starts at the display size, so an element lying wholly below or right
        ' of the display cannot raise the minimum past the display edge.
        Dim NewHeight As Integer = pnl_Child.DisplaySize.Height
        For i = 0 To (myGfxTemplate.GfxElements.Length - 1)
            If myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Then Continue For
            If myGfxTemplate.GfxElements(i).GraphicObjRectangle.Y < NewHeight Then
                NewHeight = myGfxTemplate.GfxElements(i).GraphicObjRectangle.Y
            End If
        Next
        Dim NewHeight2 As Integer = 0
        For i = 0 To (myGfxTemplate.GfxElements.Length - 1)
            If myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Then Continue For
            If (myGfxTemplate.GfxElements(i).GraphicObjRectangle.Height + myGfxTemplate.GfxElements(i).GraphicObjRectangle.Y) > NewHeight2 Then
                NewHeight2 = (myGfxTemplate.GfxElements(i).GraphicObjRectangle.Height + myGfxTemplate.GfxElements(i).GraphicObjRectangle.Y)
            End If
        Next
        ' When the largest edge is not past the minimum, the full display dimension is used. This
        ' happens when every element is a LiveWindow, since the maximum then stays 0.
        If NewHeight2 > NewHeight Then
            ReducedSize.Height = (NewHeight2 - NewHeight)
        Else
            ReducedSize.Height = pnl_Child.DisplaySize.Height
        End If
        'determine the LOWEST width element that's not withing bounds and expland canvas to that
        i = 0
        Dim NewWidth As Integer = pnl_Child.DisplaySize.Width
        For i = 0 To (myGfxTemplate.GfxElements.Length - 1)
            If myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Then Continue For
            If myGfxTemplate.GfxElements(i).GraphicObjRectangle.X < NewWidth Then
                NewWidth = myGfxTemplate.GfxElements(i).GraphicObjRectangle.X
            End If
        Next
        Dim NewWidth2 As Integer = 0
        For i = 0 To (myGfxTemplate.GfxElements.Length - 1)
            If myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Then Continue For
            If (myGfxTemplate.GfxElements(i).GraphicObjRectangle.Width + myGfxTemplate.GfxElements(i).GraphicObjRectangle.X) > NewWidth2 Then
                NewWidth2 = (myGfxTemplate.GfxElements(i).GraphicObjRectangle.Width + myGfxTemplate.GfxElements(i).GraphicObjRectangle.X)
            End If
        Next
        If NewWidth2 > NewWidth Then
            ReducedSize.Width = (NewWidth2 - NewWidth)
        Else
            ReducedSize.Width = pnl_Child.DisplaySize.Width
        End If
        'look for the lowest point and determine if the whole batch needs UP adjustment to make it 0,0 based
        i = 0
        ' Repeats the minimum search so the returned location matches the origin used for the
        ' size. With no eligible elements it is the display's bottom-right corner.
        ReducedSizeLocation.Y = pnl_Child.DisplaySize.Height
        For i = 0 To (myGfxTemplate.GfxElements.Length - 1)
            If myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Then Continue For
            If myGfxTemplate.GfxElements(i).GraphicObjRectangle.Y < ReducedSizeLocation.Y Then
                ReducedSizeLocation.Y = myGfxTemplate.GfxElements(i).GraphicObjRectangle.Y
            End If
        Next
        'look for the lowest point and determine if the whole batch needs LEFT adjustment to make it 0,0 based
        i = 0
        ReducedSizeLocation.X = pnl_Child.DisplaySize.Width
        For i = 0 To (myGfxTemplate.GfxElements.Length - 1)
            If myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Then Continue For
            If myGfxTemplate.GfxElements(i).GraphicObjRectangle.X < ReducedSizeLocation.X Then
                ReducedSizeLocation.X = myGfxTemplate.GfxElements(i).GraphicObjRectangle.X
            End If
        Next
        i = 0
    End Sub

    ''' <summary>
    ''' Clears the element array on myGfxTemplate, but not the template object itself, before
    ''' closing and disposing the form. myGfxTemplate must be non-null, because it is dereferenced
    ''' unchecked.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        If myGfxTemplate.GfxElements IsNot Nothing Then
            Dim iNewArraySize As Integer = 0
            iNewArraySize = myGfxTemplate.GfxElements.Length
            Dim iLastIndex As Integer
            If iNewArraySize > 0 Then
                iLastIndex = iNewArraySize - 1
                Dim newGfxObj As clsGFXElement = myGfxTemplate.GfxElements(iLastIndex)
            End If
            myGfxTemplate.GfxElements = Nothing
        End If
        Me.Close()
        Me.Dispose()
    End Sub


#End Region

#Region "Top Menu Functions"

    ''' <summary>
    ''' Needs a selected element that already has a Rule. On OK or Yes the dialog's CurrentRules
    ''' replaces the element's Rule, the object list is rebuilt, and the same row index is selected
    ''' again.
    ''' </summary>
    Private Sub EditRulesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditRulesToolStripMenuItem.Click
        If myGfxTemplate.GfxElements Is Nothing Then Exit Sub
        If SelectedObjIndex = -1 Then Exit Sub
        ' This exits when the index is past the end. With 3 elements, index 3 fails because 3 < 4.
        If myGfxTemplate.GfxElements.Length < SelectedObjIndex + 1 Then Exit Sub

        If myGfxTemplate.GfxElements(SelectedObjIndex).Rule Is Nothing Then Exit Sub
        If Me Is Nothing Or Me.IsDisposed = True Then Exit Sub
        Using EditRulesDialog As New diaGfxRuleEditor
            EditRulesDialog.CurrentRules = myGfxTemplate.GfxElements(SelectedObjIndex).Rule
            Dim result As DialogResult = EditRulesDialog.ShowDialog(Me)
            If result = DialogResult.OK Or result = DialogResult.Yes Then
                myGfxTemplate.GfxElements(SelectedObjIndex).Rule = EditRulesDialog.CurrentRules
                ListGFXObjs()
                If SelectedObjIndex >= 0 AndAlso dgvGfxObjs.Rows.Count > SelectedObjIndex Then dgvGfxObjs.Rows(SelectedObjIndex).Selected = True
            End If
            EditRulesDialog.Close() ' hide it
            EditRulesDialog.Dispose()
        End Using
    End Sub

    Private Sub RemoveRuleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub cbox_Data_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        btnAddDynamicText1.Enabled = True

    End Sub

    ''' <summary>
    ''' Sets the first element to 90% of the typed width and height, so "200" gives 180. TryParse
    ''' writes 0 on failure, so unparsable text yields a size of 0 rather than one based on the 1.0
    ''' default.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Element 0 is read without checking that GfxElements is non-null or non-empty.
        Dim CurrentRect As System.Drawing.Rectangle = myGfxTemplate.GfxElements(0).GraphicObjRectangle
        Dim Default_Width As Double = 1.0
        Double.TryParse(Me.txtImgWidth.Text, Default_Width)
        CurrentRect.Width = CInt((Default_Width) * 0.9)
        Dim Default_Height As Double = 1.0
        Double.TryParse(Me.txtImgHeight.Text, Default_Height)
        CurrentRect.Height = CInt((Default_Height) * 0.9)
        myGfxTemplate.GfxElements(0).GraphicObjRectangle = CurrentRect
    End Sub

    Private Sub hscrlImgSize_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles hscrlImgSize.Scroll
        ' Only the single element at SelectedObjIndex is resized here, not the whole list
        ' selection. "Custom" and any unmatched aspect text change nothing but still trigger
        ' ReDraw.
        If SelectedObjIndex < 0 Then Exit Sub
        Dim CurrentRect As System.Drawing.Rectangle = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle
        Select Case cbox_Aspect.Text
            Case "Zoom Original"
                If Me.txtImgWidth.Text = "0" Then
                    CurrentRect.Height = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height
                    CurrentRect.Width = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width
                Else
                    Dim Default_Width As Double = 1.0
                    Double.TryParse(Me.txtImgWidth.Text, Default_Width)
                    Dim Default_Height As Double = 1.0
                    Double.TryParse(Me.txtImgHeight.Text, Default_Height)
                    ' Scales the typed size by the scroll value as a percent. A width of 200 at
                    ' value 50 gives 100. When the width box reads "0", the current size is kept.
                    CurrentRect.Width = CInt((Default_Width) * (hscrlImgSize.Value / 100))
                    CurrentRect.Height = CInt((Default_Height) * (hscrlImgSize.Value / 100))
                End If
                myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle = CurrentRect
            Case "Lock to 4:3"
                ' The height changes by how far the bar moved in this scroll event (its Value is
                ' still the old one here). Height 90 and a move from 0 to 30 give 120, and 120
                ' times 4/3 rounds to a width of 160.
                CurrentRect.Height = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height + e.NewValue - hscrlImgSize.Value
                Dim aspect As Decimal = CDec(4 / 3)
                CurrentRect.Width = Convert.ToInt32(CurrentRect.Height * aspect)
                myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle = CurrentRect
            Case "Lock to 16:9"
                ' The same height step as 4:3 applies. Height 90 gives a width of 90 × 16/9 = 160.
                CurrentRect.Height = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height + e.NewValue - hscrlImgSize.Value
                Dim aspect As Decimal = CDec(16 / 9)
                CurrentRect.Width = Convert.ToInt32(CurrentRect.Height * aspect)
                myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle = CurrentRect
            Case "Custom"
        End Select
        Call ReDraw()
    End Sub

    ''' <summary>
    ''' Both the grid and an inserted alignment image live in pnl_Child.BackgroundImage. Hiding the
    ''' grid therefore also removes an alignment image, and showing it draws the grid in the image's
    ''' place.
    ''' </summary>
    Private Sub ShowHideGridToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If GridVisible = True Then
            GridVisible = False
            pnl_Child.BackgroundImage = Nothing
            pnl_Child.Refresh()
        Else
            GridVisible = True
            Call DrawGridOnChild()
            pnl_Child.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' The chosen bmp, jpg or png is loaded through SafeImageFromFile. A clone is stretched across
    ''' the panel, and the loaded image is disposed so the panel holds its own copy. Load errors or
    ''' a Nothing result exit without a message.
    ''' </summary>
    Private Sub InsertAlignmentImageToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim fd As New OpenFileDialog()
        fd.AutoUpgradeEnabled = False
        fd.ShowHelp = True  '// show a help button for those having trouble finding a file
        fd.InitialDirectory = "C:\"
        fd.Filter = "Image Files|*.bmp;*.jpg;*.png"
        fd.RestoreDirectory = True
        If Me Is Nothing Or Me.IsDisposed = True Then Exit Sub '// in place for shutdown and external RTD calls during shutdown
        If fd.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If fd.FileName <> "" Then
                Dim ul_File As String = ""
                Dim ul_image As Image = Nothing
                Dim loadError As Boolean = False
                ul_File = fd.FileName
                fd.Dispose()
                fd = Nothing
                Try
                    ul_image = SafeImageFromFile(ul_File)
                Catch ex As Exception
                    loadError = True
                    ul_image = Nothing
                End Try
                If loadError = True Then Exit Sub
                If ul_image Is Nothing Then Exit Sub

                pnl_Child.BackgroundImage = CType(ul_image.Clone, Image)
                pnl_Child.BackgroundImageLayout = ImageLayout.Stretch
                ul_image.Dispose()
                ul_image = Nothing
            Else
                fd.Dispose()
                fd = Nothing
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' SelectedIndex -1 means no field is chosen; only the index of the choice is read.
    ''' </summary>
    Private Sub btnAddStatCrewObj_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddStatCrewObj.Click
        If cbox_SCFields.SelectedIndex = -1 Then Exit Sub
        Dim GenericIntValue As Int32 = cbox_SCFields.SelectedIndex  'we can repurpose this
        Select Case GenericIntValue
            Case 0

            Case 1

            Case 2

            Case 3

        End Select
    End Sub

    Private Sub btnAddStatCrewObj2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddStatCrewObj2.Click
        If cbox_SCFields2.SelectedIndex = -1 Then Exit Sub
        Dim GenericIntValue As Int32 = cbox_SCFields2.SelectedIndex  'we can repurpose this
        Select Case GenericIntValue
            Case 0

            Case 1

            Case 2

            Case 3

        End Select
    End Sub

    Private Sub btnAddDynamicText_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddDynamicText1.Click
        If cbox_Data1.SelectedIndex <> -1 Then

        End If
    End Sub

    Private Sub btnAddDynamicText_Click_2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddDynamicText2.Click
        If cbox_Data2.SelectedIndex <> -1 Then

        End If
    End Sub

    ''' <summary>
    ''' Passes the item's position in cbox_UsrVbls, not its text, to AddWebVBLText.
    ''' </summary>
    Private Sub btnAddUsrVBL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddUsrVBL.Click
        If cbox_UsrVbls.SelectedIndex = -1 Then Exit Sub
        AddWebVBLText(cbox_UsrVbls.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Passes the position in cbox_DateTime to AddDateTimeText, in the same way as the web variable
    ''' button.
    ''' </summary>
    Private Sub btnAddDateTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddDateTime.Click
        If cbox_DateTime.SelectedIndex = -1 Then Exit Sub
        AddDateTimeText(cbox_DateTime.SelectedIndex)
    End Sub
    Private Sub lblZoomDesc_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Delta < 0 Then      ' zoom out
        End If
        If e.Delta > 0 Then      ' zoom in
        End If
    End Sub

    ''' <summary>
    ''' Text such as "12.5" passes IsNumeric but fails Int32.TryParse, so no recenter or invalidate
    ''' happens. Unlike ZoomIn and ZoomOut, this path applies no 20–400 range to the typed value.
    ''' </summary>
    Private Sub cbox_ZoomLevels_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbox_ZoomLevels.SelectedIndexChanged
        If IsNumeric(cbox_ZoomLevels.Text) Then
            Dim newVal As String = cbox_ZoomLevels.Text
            Dim resu As Boolean = Int32.TryParse(newVal, pnl_Child.ZoomPercent)
            If resu = True Then
                Call CenterPanel()
                pnl_Child.Invalidate()
                Call CenterPanel()
            End If
        End If
    End Sub

    Private Sub btnZoomIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZoomIn.Click
        Call ZoomIn()
    End Sub

    ''' <summary>
    ''' Raises ZoomPercent by 10 while it is under 400, shows it in the zoom combo, invalidates and
    ''' recenters the panel. ReDraw runs even when the cap stops the step.
    ''' </summary>
    Private Sub ZoomIn()
        If pnl_Child.ZoomPercent < 400 Then
            pnl_Child.ZoomPercent += 10
            cbox_ZoomLevels.Text = pnl_Child.ZoomPercent.ToString()
            Dim NewZoomMultiple As Decimal = CDec(pnl_Child.ZoomPercent / 100)
            pnl_Child.Invalidate()
            Call CenterPanel()
        End If
        Call ReDraw()
    End Sub

    Private Sub btnZoomOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZoomOut.Click
        Call ZoomOut()
    End Sub

    ''' <summary>
    ''' Lowers ZoomPercent by 10 while it is above 20 and recenters. The panel is not invalidated
    ''' here; only the final ReDraw repaints it.
    ''' </summary>
    Private Sub ZoomOut()
        If pnl_Child.ZoomPercent > 20 Then
            pnl_Child.ZoomPercent -= 10
            cbox_ZoomLevels.Text = pnl_Child.ZoomPercent.ToString()
            Call CenterPanel()
        End If
        Call ReDraw()
    End Sub

    ''' <summary>
    ''' The wheel edits only the text, and setting Text raises TextChanged, which resizes the
    ''' selected elements. Down subtracts 10 and floors at 1 but does nothing below 3: 5 becomes 1
    ''' and 2 stays 2. Up adds 10. Text that parses below 1 is treated as 1 first.
    ''' </summary>
    Private Sub txtImgWidth_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtImgWidth.MouseWheel

        txtImgWidth.Text = glob_Clean4INT32(txtImgWidth.Text)
        If IsNumeric(txtImgWidth.Text) = False Then Exit Sub
        Dim newVal As Int32 = 0
        Int32.TryParse(txtImgWidth.Text, newVal)
        If newVal < 1 Then newVal = 1

        If e.Delta < 0 Then      ' zoom out
            If newVal < 3 Then Exit Sub
            newVal = newVal - 10
            If newVal < 1 Then newVal = 1
            txtImgWidth.Text = newVal.ToString
        End If
        If e.Delta > 0 Then      ' zoom in
            newVal = newVal + 10
            txtImgWidth.Text = newVal.ToString
        End If
    End Sub

    ''' <summary>
    ''' Applies the typed width to every item selected in lstGfxObjs, keeping position and height.
    ''' This handler ignores cbox_Aspect; only the height handler applies aspect rules. -255 marks a
    ''' failed parse, "0" is ignored, and elements with a non-positive size or the same width are
    ''' skipped.
    ''' </summary>
    Private Sub txtImgWidth_TextChanged_MultiSelect(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtImgWidth.TextChanged
        If IsNumeric(txtImgWidth.Text) = False Then Exit Sub
        If txtImgWidth.Text = "0" Then Exit Sub
        txtImgWidth.Text = glob_Clean4INT32(txtImgWidth.Text)
        Dim newVal As Int32 = -255
        Try
            If Int32.TryParse(txtImgWidth.Text, newVal) = False Then newVal = -255
        Catch ex As Exception
            newVal = -255
        End Try
        If newVal = -255 Then Exit Sub
        If newVal > 0 Then
            Dim i As Integer = 0
            For i = 0 To lstGfxObjs.SelectedIndices.Count - 1
                Dim objectindex As Integer = lstGfxObjs.SelectedIndices(i)
                Dim CurrentPoint As Point = New Point
                Dim CurrentHeight As Int32 = -1
                Dim CurrentWidth As Int32 = -1
                If ReturnObjectPosition(objectindex, CurrentPoint, CurrentWidth, CurrentHeight) = False Then Continue For
                If CurrentWidth <= 0 Or CurrentHeight <= 0 Then Continue For
                If CurrentWidth = newVal Then Continue For
                Dim newRectangle As New Rectangle(CurrentPoint.X, CurrentPoint.Y, newVal, CurrentHeight)
                Call SetObject_Size(objectindex, newRectangle)
            Next
            Call ReDraw()
        End If
    End Sub

    ''' <summary>
    ''' Works like the width wheel. The changed text then drives the height TextChanged handler,
    ''' which applies the aspect mode.
    ''' </summary>
    Private Sub txtImgHeight_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtImgHeight.MouseWheel
        txtImgHeight.Text = glob_Clean4INT32(txtImgHeight.Text)
        If IsNumeric(txtImgHeight.Text) = False Then Exit Sub
        Dim newVal As Int32 = 0
        Int32.TryParse(txtImgHeight.Text, newVal)
        If newVal < 1 Then newVal = 1

        If e.Delta < 0 Then      ' zoom out
            If newVal < 3 Then Exit Sub
            newVal = newVal - 10
            If newVal < 1 Then newVal = 1
            txtImgHeight.Text = newVal.ToString
        End If
        If e.Delta > 0 Then      ' zoom in
            newVal = newVal + 10
            txtImgHeight.Text = newVal.ToString
        End If
    End Sub

    ''' <summary>
    ''' Only Shift+Up and Shift+Down step the value; plain arrows return early and keep their normal
    ''' behaviour. Down subtracts 10 only from 20 or more, so 25 becomes 15 and 15 stays 15. Both
    ''' shifted keys are marked handled even when the text is not numeric.
    ''' </summary>
    Private Sub txtImgHeight_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtImgHeight.KeyDown
        Dim newVal As Int32 = 10
        Select Case e.KeyCode
            Case Keys.Up
                If e.Shift = False Then Exit Sub
                txtImgHeight.Text = glob_Clean4INT32(txtImgHeight.Text)
                If IsNumeric(txtImgHeight.Text) = True Then
                    Int32.TryParse(txtImgHeight.Text, newVal)
                    newVal = newVal + 10
                    txtImgHeight.Text = newVal.ToString
                End If
                e.Handled = True
            Case Keys.Down
                If e.Shift = False Then Exit Sub
                txtImgHeight.Text = glob_Clean4INT32(txtImgHeight.Text)
                If IsNumeric(txtImgHeight.Text) = True Then
                    Int32.TryParse(txtImgHeight.Text, newVal)
                    If newVal >= 20 Then
                        newVal = newVal - 10
                        txtImgHeight.Text = newVal.ToString
                    End If
                End If
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Applies the typed height to every selected item according to cbox_Aspect. Independent
    ''' changes only the height. Zoom Current keeps each element's own width-to-height ratio. The
    ''' two Lock modes derive the width from a fixed ratio. Any other mode, such as "Zoom Original"
    ''' or "Custom", changes nothing.
    ''' </summary>
    Private Sub txtImgHeight_TextChanged_MultiSelect(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtImgHeight.TextChanged
        If IsNumeric(txtImgHeight.Text) = False Then Exit Sub
        If txtImgHeight.Text = "0" Then Exit Sub
        Dim newVal As Int32 = -255
        Try
            If Int32.TryParse(txtImgHeight.Text, newVal) = False Then newVal = -255
        Catch ex As Exception
            newVal = -255
        End Try
        If newVal = -255 Then Exit Sub
        If newVal > 0 Then
            Dim i As Integer = 0
            For i = 0 To lstGfxObjs.SelectedIndices.Count - 1
                Dim objectindex As Integer = lstGfxObjs.SelectedIndices(i)
                Dim CurrentPoint As Point = New Point
                Dim CurrentHeight As Int32 = -1
                Dim CurrentWidth As Int32 = -1
                Dim newWidth As Int32 = 0
                If ReturnObjectPosition(objectindex, CurrentPoint, CurrentWidth, CurrentHeight) = False Then Continue For
                If CurrentWidth <= 0 Or CurrentHeight <= 0 Then Continue For
                Select Case cbox_Aspect.Text
                    Case "Independent"
                        If newVal = CurrentHeight Then Continue For
                        Dim newRectangle As New Rectangle(CurrentPoint.X, CurrentPoint.Y, CurrentWidth, newVal)
                        Call SetObject_Size(objectindex, newRectangle)
                    Case "Zoom Current"
                        ' VB's "/" divides as Double, and CurrentHeight is already known to be
                        ' positive. A 200 × 100 element given height 150 gets aspect 2 and width
                        ' 300.
                        Dim aspect As Decimal = CDec(CurrentWidth / CurrentHeight)
                        newWidth = Convert.ToInt32(newVal * aspect)
                        ' An element whose height already equals the value is skipped, even if its
                        ' width does not match the computed one.
                        If newVal = CurrentHeight Then Continue For
                        Dim newRectangle As New Rectangle(CurrentPoint.X, CurrentPoint.Y, newWidth, newVal)
                        Call SetObject_Size(objectindex, newRectangle)
                    Case "Lock to 4:3"
                        ' Height 90 gives width 90 × 4/3 = 120.
                        Dim aspect As Decimal = CDec(4 / 3)
                        newWidth = Convert.ToInt32(newVal * aspect)
                        If newVal = CurrentHeight Then Continue For
                        Dim newRectangle As New Rectangle(CurrentPoint.X, CurrentPoint.Y, newWidth, newVal)
                        Call SetObject_Size(objectindex, newRectangle)
                    Case "Lock to 16:9"
                        Dim aspect As Decimal = CDec(16 / 9)
                        newWidth = Convert.ToInt32(newVal * aspect)
                        If newVal = CurrentHeight Then Continue For
                        Dim newRectangle As New Rectangle(CurrentPoint.X, CurrentPoint.Y, newWidth, newVal)
                        Call SetObject_Size(objectindex, newRectangle)
                    Case Else
                        Continue For
                End Select
            Next
            ' One ReDraw after the loop repaints all the resized elements together.
            Call ReDraw()
        End If
    End Sub

#End Region

End Class
