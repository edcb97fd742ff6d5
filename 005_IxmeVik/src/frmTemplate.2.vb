' Provides the template editor form, which loads or creates a graphics template, lists its
' elements in a grid and applies text styling to the selected elements. Loading goes through
' LoadTemplate_CreateTemplateFile, which fills myGfxTemplate and adds the live window and
' background video layers. The grid rows match the GfxElements array by index, and lstGfxObjs
' gives list-style access to the selection. Each edit handler loops over the selected indices,
' changes only the matching elements whose type carries text, then calls ReDraw. Window-state
' changes and drag-resizes both go through myResizeEnd, which lays out the canvas, scrollbars and
' buttons against the toolbox panel.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.IO
Imports MySql.Data.MySqlClient
Imports System.ComponentModel
Partial Public Class frmTemplate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Name of the target display; empty until one is assigned.
    ''' </summary>
    Public sTargetDisplay As String = ""
    ''' <summary>
    ''' Index of the target display; -1 means none is chosen yet.
    ''' </summary>
    Public iTargetDisplayIndex As Integer = -1
    ''' <summary>
    ''' The template being edited. The grid rows, the handlers and ReDraw all read this object, and
    ''' loading a file replaces it.
    ''' </summary>
    Public myGfxTemplate As New clsGFXTemplate
    Public GridVisible As Boolean = False

    ''' <summary>
    ''' Flag for whether the background may be resized; it starts off.
    ''' </summary>
    Dim ft_allowBGResize As Boolean = False
    ''' <summary>
    ''' Flag for the live window; it starts off.
    ''' </summary>
    Dim ft_allowLive As Boolean = False

    ''' <summary>
    ''' Starts as Minimized so that the first switch to Normal or Maximized counts as a change in
    ''' frmTemplate_Resize and runs the layout.
    ''' </summary>
    Private wsLastWindowState As FormWindowState = FormWindowState.Minimized

    ''' <summary>
    ''' Selected element index; -1 means no element is selected.
    ''' </summary>
    Dim SelectedObjIndex As Integer = -1
    ''' <summary>
    ''' Row index for a grid drag; -1 means no drag is in progress.
    ''' </summary>
    Public dragRowIndex As Integer = -1
    Dim bThumbnailCaptureMode As Boolean = False
    ''' <summary>
    ''' Cursor size in pixels, 90 by 90 by default.
    ''' </summary>
    Public CursorSize As New Size(90, 90)
    Dim dblLastMoveInMS As Double = 0
    ''' <summary>
    ''' Zoom factor for the canvas; 1 is unscaled.
    ''' </summary>
    Public ZoomMultiple As Decimal = 1


    ''' <summary>
    ''' Wraps dgvGfxObjs so list-style code, such as SelectedIndices, works against the grid.
    ''' </summary>
    Public ReadOnly Property lstGfxObjs As ListBoxCompatibilityWrapper
        Get
            ' The wrapper is built on first access and then reused, so every caller shares one
            ' wrapper over the same grid.
            If _lstGfxObjsWrapper Is Nothing Then
                _lstGfxObjsWrapper = New ListBoxCompatibilityWrapper(Me.dgvGfxObjs)
            End If
            Return _lstGfxObjsWrapper
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
    End Sub

    'Code Split To seperate file 08-28-2016
    'START:  Code for Template.vb

    'Initialize Datagrid Styles !
    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' The shared styles are set up first, then their fonts are set to 8.25 pt Arial, and only
        ' then are they given to the grid.
        glob_SetupDatagridStyle()
        With glob_DataGridViewCellStyle
            .Font = New Font("Arial", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        End With
        With glob_DataGridViewColumnStyle
            .Font = New Font("Arial", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        End With


        dgvGfxObjs.BackgroundColor = _ObraVia_Black
        dgvGfxObjs.ColumnHeadersDefaultCellStyle = glob_DataGridViewColumnStyle
        dgvGfxObjs.DefaultCellStyle = glob_DataGridViewCellStyle
        dgvGfxObjs.GridColor = _ObraVia_DarkGrey
        ' Runs after the styles are assigned, so the column and row settings are applied to a grid
        ' that already has its look.
        InitializeDataGridView()
    End Sub

    Private Sub InitializeDataGridView()
        ' Column 1 is an image column; Zoom scales each cell image to fit the 18-pixel rows set
        ' below while keeping its aspect ratio.
        DirectCast(dgvGfxObjs.Columns(1), DataGridViewImageColumn).ImageLayout = DataGridViewImageCellLayout.Zoom

        dgvGfxObjs.RowTemplate.Height = 18 ' Make Slightly shorter.
        ' Column 1 is left editable so that clicks on it reach the CellClick handler as toggles.
        dgvGfxObjs.Columns(1).ReadOnly = False
    End Sub

    ''' <summary>
    ''' Clicking column 1 toggles Visible on the element whose array index equals the row index.
    ''' Header clicks (RowIndex -1) are ignored.
    ''' </summary>
    Private Sub dgvGfxObjs_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvGfxObjs.CellClick
        If e.ColumnIndex = 1 Then 'VIsible checkbox.
            If e.RowIndex >= 0 Then
                Dim sSelectedObjName As String = ""
                If dgvGfxObjs.Rows(e.RowIndex).Cells(0).Value IsNot Nothing Then
                    sSelectedObjName = dgvGfxObjs.Rows(e.RowIndex).Cells(0).Value.ToString
                End If

                ' The live window and background video rows are fixed layers, so they cannot be
                ' hidden this way.
                If Not sSelectedObjName = "[Live Window]" AndAlso Not sSelectedObjName = "[BG Video Layer]" Then

                    ' Checks that the array exists, that the row is inside it and that the slot is
                    ' not null before touching the element.
                    If myGfxTemplate.GfxElements IsNot Nothing AndAlso e.RowIndex < myGfxTemplate.GfxElements.Length AndAlso myGfxTemplate.GfxElements(e.RowIndex) IsNot Nothing Then
                        myGfxTemplate.GfxElements(e.RowIndex).Visible = Not myGfxTemplate.GfxElements(e.RowIndex).Visible
                        ' The grid is rebuilt from the template so the row shows the new state.
                        ' The clicked row is then selected again, with a bounds check because the
                        ' rebuilt grid may have fewer rows.
                        ListGFXObjs()

                        If e.RowIndex < dgvGfxObjs.Rows.Count Then
                            dgvGfxObjs.Rows(e.RowIndex).Selected = True
                        End If
                        ReDraw()
                    End If
                End If
            End If


        End If
    End Sub

    ''' <summary>
    ''' Resize fires many times during a drag. This handler reacts only when the window state itself
    ''' changes, and a drag is handled by ResizeEnd.
    ''' </summary>
    Private Sub frmTemplate_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        If WindowState <> wsLastWindowState Then

            wsLastWindowState = WindowState
            ' A change to Minimized only records the state. The layout runs when the window is
            ' restored or maximized.
            If WindowState = System.Windows.Forms.FormWindowState.Maximized Then
                'Window is in maximized state.

                myResizeEnd()
            ElseIf WindowState = System.Windows.Forms.FormWindowState.Normal Then
                'Window is in normal state
                myResizeEnd()


            End If
        End If
    End Sub

    Private Sub frmTemplate_ResizeEnd(sender As Object, e As System.EventArgs) Handles Me.ResizeEnd
        myResizeEnd()

    End Sub
    ''' <summary>
    ''' Lays out the editor to the left of pnlToolBox. For example, with the toolbox at X=800, Y=0
    ''' and Height 600, and both scrollbars 17 thick, the canvas group box is 778 by 578 at (0,0).
    ''' The horizontal bar is 778 wide at (0,578), and the vertical bar is 578 high at (783,0).
    ''' </summary>
    Private Sub myResizeEnd()
        'Align Exit/Save Buttons here in case they have been moved offscreen.
        Dim ExitPtn As New Point
        ExitPtn.X = btnExit.Location.X
        ' Pins the button 4 pixels above the toolbox bottom edge and keeps its X, so it stays on
        ' screen after a resize.
        ExitPtn.Y = pnlToolBox.Location.Y + pnlToolBox.Height - btnExit.Height - 4
        btnExit.Location = ExitPtn


        Dim SavePtn As New Point
        SavePtn.X = btnSave.Location.X
        SavePtn.Y = pnlToolBox.Location.Y + pnlToolBox.Height - btnSave.Height - 4
        btnSave.Location = SavePtn

        Dim newSize As New Size
        ' The width leaves room for the vertical scrollbar plus a 5-pixel gap before the toolbox.
        newSize.Width = pnlToolBox.Location.X - vsb_Pan.Width - 5
        newSize.Height = pnlToolBox.Height - hsb_Pan.Height - 5

        gbox_parent.Size = newSize


        gbox_parent.Location = New Point(0, 0)

        Dim newPt As New Point
        ' The horizontal scrollbar sits directly under the canvas box, which starts at Y=0, so its
        ' top equals the canvas height.
        newPt.Y = newSize.Height
        newPt.X = 0

        hsb_Pan.Width = newSize.Width
        hsb_Pan.Location = newPt

        Dim newVPt As New Point
        newVPt.Y = pnlToolBox.Location.Y
        ' The vertical scrollbar is placed flush against the left edge of the toolbox.
        newVPt.X = pnlToolBox.Location.X - vsb_Pan.Width
        vsb_Pan.Location = newVPt

        vsb_Pan.Height = newSize.Height

        ' Repaints at the new canvas size once every control is placed.
        ReDraw()
    End Sub

    ''' <summary>
    ''' On first show, the grid is filled from the loaded template before drawing and sizing. The
    ''' form is then moved to the top edge of the screen and keeps its X.
    ''' </summary>
    Private Sub frmTemplate_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown

        ListGFXObjs()

        ReDraw()
        AutoSizeChild()
        Me.Location = New Point(Location.X, 0)
    End Sub
    Private Sub ShowExternalOptions()

    End Sub

    ''' <summary>
    ''' Handles the two field sources the same way. A source with no description list, or an empty
    ''' one, hides its combo and add button. Otherwise the combo is shown and each non-null
    ''' description is added after any items already there.
    ''' </summary>
    Private Sub showStatCrewFields()

        If frmUI.UcStatCrew1.StatCrew_Data_Field_Desc Is Nothing Then
            Me.cbox_SCFields.Visible = False
            Me.btnAddStatCrewObj.Visible = False
        ElseIf frmUI.UcStatCrew1.StatCrew_Data_Field_Desc.Count > 0 Then
            Me.cbox_SCFields.Visible = True
            btnAddStatCrewObj.Visible = True

            For Each sFldDesc As String In frmUI.UcStatCrew1.StatCrew_Data_Field_Desc
                If sFldDesc IsNot Nothing Then
                    Me.cbox_SCFields.Items.Add(sFldDesc)
                End If
            Next
        Else
            Me.cbox_SCFields.Visible = False
            btnAddStatCrewObj.Visible = False
        End If

        If frmUI.UcStatCrew2.StatCrew_Data_Field_Desc Is Nothing Then
            Me.cbox_SCFields2.Visible = False
            btnAddStatCrewObj2.Visible = False
        ElseIf frmUI.UcStatCrew2.StatCrew_Data_Field_Desc.Count > 0 Then
            Me.cbox_SCFields2.Visible = True
            btnAddStatCrewObj2.Visible = True

            For Each sFldDesc As String In frmUI.UcStatCrew2.StatCrew_Data_Field_Desc
                If sFldDesc IsNot Nothing Then
                    Me.cbox_SCFields2.Items.Add(sFldDesc)
                End If
            Next
        Else
            Me.cbox_SCFields2.Visible = False
            btnAddStatCrewObj2.Visible = False

        End If

    End Sub
    ''' <summary>
    ''' Polls the 64 variable slots, 0 to 63, and adds the description of each slot that returns a
    ''' variable with a description.
    ''' </summary>
    Private Sub showWebVBLs()
        Dim newVBL As New clsWebVBLs.classVBL
        Me.cbox_UsrVbls.Visible = True

        For i As Integer = 0 To 63
            newVBL = newVBL.GetVBL(i)

            If newVBL IsNot Nothing AndAlso newVBL.VBLDesc IsNot Nothing Then
                Me.cbox_UsrVbls.Items.Add(newVBL.VBLDesc)
            End If
        Next
        newVBL = Nothing

    End Sub
    ''' <summary>
    ''' The combo is cleared first, so calling this again does not duplicate entries. The formats
    ''' come from a new element instance, and each is shown trimmed and upper-cased.
    ''' </summary>
    Private Sub showDateTimeVBLs()
        Me.cbox_DateTime.Items.Clear()
        Me.cbox_DateTime.Visible = True
        Dim newGfxElement As New clsGFXElement 'used to expose sytem date time array

        For Each i As String In newGfxElement.SystemDateTimeFormats
            If i IsNot Nothing Then Me.cbox_DateTime.Items.Add(i.Trim.ToUpper)
        Next


    End Sub

    ''' <summary>
    ''' An empty path creates a new template; any other path loads that file. Returns True only when
    ''' the template is ready. For a new template this also requires the media button for iButtonTag
    ''' to be found.
    ''' </summary>
    Public Function LoadTemplate_CreateTemplateFile(ByVal sLoadTemplatePath As String) As Boolean
        If sLoadTemplatePath = String.Empty Then
            'They are creating a new template.

            Dim xN As Integer = Me.Location.X + (Me.Width / 2)
            ' The prompt is centered on the form horizontally. Its Y is half the form height and
            ' ignores the form's own Y position.
            Dim yN As Integer = (Me.Height / 2)
            Dim NewLoc As New Drawing.Point(xN, yN)


            Dim sTemplateName As String = InputBox("Enter Template Name", "New Template", , NewLoc.X, NewLoc.Y)
            If sTemplateName = "" Then
                ' A blank name falls back to the time of day joined without padding. For example,
                ' 9:05:07 gives "957", so different times can give the same name.
                sTemplateName = Hour(Now) & Minute(Now) & Second(Now)
            End If

            ' Reserved names are cleaned first, then characters that are invalid in paths. The
            ' name is then stored with and without the .tmp extension.
            sTemplateName = CleanStrings4ReservedNames(sTemplateName)
            myTemplateNameWithExtention = CleanString4Paths(sTemplateName) & ".tmp"
            myTemplateNameNoExtention = CleanString4Paths(sTemplateName)
            ' Adds a trailing backslash to the shared MediaDir so the Templates subfolder can be
            ' appended directly; later users see the change.
            If MediaDir.EndsWith("\") = False Then
                MediaDir &= "\"
            End If
            ' An existing file with this name is never overwritten. The user is told and creation
            ' returns False before any layers are added.
            If glob_FileExists(MediaDir & "Templates\" & myTemplateNameWithExtention) Then
                Dim msg As New diaMsgBox("A template by that name exists." & ControlChars.NewLine &
                                         "Please use a different name",
                                          "File Exists", True, False, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                msg.ShowDialog(Me)
                msg.Close()
                msg.Dispose()
                Return False
            Else

                ' A new template gets the two fixed layers, live window and background video,
                ' before it is returned.
                AddLiveWindow()
                AddBGVideoWindow()

                Dim myUCMediaBTn As New ucMediaBtn
                If glob_Find_ucMediaButton(myUCMediaBTn, iButtonTag) Then
                Else
                    Return False
                End If

                If myUCMediaBTn Is Nothing Then
                    Return False
                Else
                    Return True
                End If
            End If
        Else
            ' A missing file fails straight away, before any state changes.
            If glob_FileExists(sLoadTemplatePath) = False Then
                Return False
            End If
            LoadThumbnailImage(sLoadTemplatePath)
            Dim pth As IO.FileInfo = Nothing
            Try
                pth = New IO.FileInfo(sLoadTemplatePath)
            Catch ex As Exception
                pth = Nothing
            End Try
            If pth Is Nothing Then Return False
            ' The template name fields are set from the file name here, before the XML is read.
            myTemplateNameWithExtention = pth.Name
            myTemplateNameNoExtention = Path.GetFileNameWithoutExtension(pth.Name)
            pth = Nothing
            Dim tmpGfx As New clsGFXTemplate
            ' Deserializes into a separate object, so myGfxTemplate is replaced only when reading
            ' succeeds and gives a non-null result.
            If DeSerializeXmlData(sLoadTemplatePath, tmpGfx) = False Then Return False
            If tmpGfx IsNot Nothing Then
                myGfxTemplate = tmpGfx
            Else
                Return False
            End If
            ' Image elements whose files are gone are dropped before the fixed layers are added
            ' and before the grid reads the element array.
            CleanBadFilePaths(myGfxTemplate)
            AddLiveWindow()
            AddBGVideoWindow()
            lblWallpaperPathDesc.Text = myGfxTemplate.ParentCanvasWallPaper
            ' The wallpaper button reads "CLR" when a wallpaper path is stored and "..." when it
            ' is blank. The intro video button below follows the same rule.
            If lblWallpaperPathDesc.Text.Trim <> "" Then
                btnSetWallPaper.Text = "CLR"
            Else
                btnSetWallPaper.Text = "..."
            End If
            If myGfxTemplate.BugIntroVideo.Trim <> "" Then
                If glob_FileExists(myGfxTemplate.BugIntroVideo) Then
                    Dim tmpfi As New System.IO.FileInfo(myGfxTemplate.BugIntroVideo)
                    lblIntroVideoPathDesc.Text = tmpfi.Name
                    tmpfi = Nothing
                    btnAddIntroVid.Text = "CLR"
                Else
                    ' A stored intro video path that no longer exists is blanked in the template
                    ' itself, so saving again drops it.
                    myGfxTemplate.BugIntroVideo = ""
                    lblIntroVideoPathDesc.Text = ""
                    btnAddIntroVid.Text = "..."
                    'don't allow bad stored locations to corrupt the tmplates! 

                End If
            End If

            txtScalerPreset.Text = myGfxTemplate.ScalerPreset.Trim
            ' Templates whose second text color is 0 but whose first is set get the second color
            ' copied from the first. For example, 0 and 16711680 become 16711680 and 16711680. A
            ' template where both are 0 is left as is.
            For Each gfxObj In myGfxTemplate.GfxElements
                If gfxObj IsNot Nothing AndAlso (gfxObj.GraphicObjTextColor2 = 0 And gfxObj.GraphicObjTextColor <> 0) Then
                    gfxObj.GraphicObjTextColor2 = gfxObj.GraphicObjTextColor
                End If
            Next
            Return True
        End If

    End Function
    ''' <summary>
    ''' Rebuilds GfxElements without the image and dynamic image elements whose media path is
    ''' non-blank but no longer exists. Other elements, null slots and blank paths are kept in
    ''' order. Array indices therefore shift after a removal, which moves the grid rows with them.
    ''' </summary>
    Private Sub CleanBadFilePaths(ByRef Template As clsGFXTemplate)
        If Template Is Nothing OrElse Template.GfxElements Is Nothing Then Exit Sub
        With Template
            Dim tmplst As New List(Of clsGFXElement)
            For tmpIndex As Integer = 0 To .GfxElements.Length - 1

                Dim bMatchFound As Boolean = True
                If .GfxElements(tmpIndex) IsNot Nothing AndAlso _
                   (.GfxElements(tmpIndex).GraphicObjType = clsGFXElement.ObjTypes.ImageObj OrElse
                   .GfxElements(tmpIndex).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg) Then
                    If Not String.IsNullOrWhiteSpace(.GfxElements(tmpIndex).GraphicObjMediaPath) Then
                        If Not glob_FileExists(.GfxElements(tmpIndex).GraphicObjMediaPath) Then bMatchFound = False
                    End If

                End If
                If bMatchFound Then
                    tmplst.Add(.GfxElements(tmpIndex))
                End If
            Next
            .GfxElements = tmplst.ToArray

        End With
    End Sub

    ''' <summary>
    ''' Prepares animators for animated GIF elements whose existing media file ends in ".apng". The
    ''' check is case-sensitive. The frames are reloaded only when the path has changed or no
    ''' vertical filmstrip is loaded yet, so repeated calls do not reload unchanged animations.
    ''' </summary>
    Private Sub LoadAPNGs(ByVal tmpGFX As clsGFXTemplate)
        If tmpGFX Is Nothing OrElse tmpGFX.GfxElements Is Nothing OrElse tmpGFX.GfxElements.Length = 0 Then Exit Sub
        Dim tmpGFxElement As New clsGFXElement
        For Each tmpGFxElement In tmpGFX.GfxElements
            If tmpGFxElement IsNot Nothing Then
                If tmpGFxElement.GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF AndAlso
                    glob_FileExists(tmpGFxElement.GraphicObjMediaPath) AndAlso
                    tmpGFxElement.GraphicObjMediaPath.EndsWith(".apng") Then
                    If tmpGFxElement.Gif_Animatior Is Nothing Then tmpGFxElement.Gif_Animatior = New clsGifAnimator
                    If tmpGFxElement.Gif_Animatior.GIFPath <> tmpGFxElement.GraphicObjMediaPath Or tmpGFxElement.Gif_Animatior.bPNGFramesVertFilmStrip Is Nothing Then
                        tmpGFxElement.Gif_Animatior.GIFPath = tmpGFxElement.GraphicObjMediaPath
                        tmpGFxElement.Gif_Animatior.LoadGif()
                    End If

                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Seeds the font dialog from txtFont, which must read "Family, Size" with a whole-number size.
    ''' For example, "Arial, 24" gives 24 pt Arial Regular. "Arial, 24.5" fails Integer.TryParse and
    ''' leaves size 0, and "Arial,Bold,24" has three parts. Both of those, blank text, or a font
    ''' that cannot be built fall back to Impact 22.
    ''' </summary>
    Private Sub btnShowFontDia_Click(sender As Object, e As EventArgs) Handles btnShowFontDia.Click
        Dim ResetFont As Boolean = False

        If txtFont.Text.Trim <> "" Then
            If txtFont.Text.Trim.Contains(",") Then
                Dim mSplit() As String = txtFont.Text.Trim.Split(",")
                If mSplit IsNot Nothing Then
                    If mSplit.Length = 2 Then
                        Dim FamN As String = mSplit(0).Trim
                        Dim FmtS As Integer = 0
                        If IsNumeric(mSplit(1)) Then
                            Try
                                ' IsNumeric accepts decimals, but TryParse accepts only whole
                                ' numbers. A decimal therefore leaves FmtS at 0, and the check
                                ' below rejects it.
                                Integer.TryParse(mSplit(1), FmtS)
                            Catch ex As Exception
                                FmtS = 0
                            End Try
                            If FamN.Trim <> "" And FmtS > 0 Then
                                Try
                                    fLastSelectedFont = New Font(FamN, FmtS, System.Drawing.FontStyle.Regular)
                                    ResetFont = False
                                Catch ex As Exception
                                    ResetFont = True
                                End Try
                            Else
                                ResetFont = True
                            End If
                        Else
                            ResetFont = True
                        End If
                    Else
                        ResetFont = True
                    End If
                Else
                    ResetFont = True
                End If

            Else
                ResetFont = True
            End If

        Else
            ResetFont = True
        End If

        ' Impact 22 is also used when nothing has been chosen before, so the dialog is never given
        ' a null font.
        If ResetFont Or fLastSelectedFont Is Nothing Then fLastSelectedFont = New Font("Impact", 22)

        myFontDialog.Font = fLastSelectedFont
        myFontDialog.AllowSimulations = True
        myFontDialog.AllowVectorFonts = True
        myFontDialog.AllowVerticalFonts = True
        Dim result As DialogResult = Windows.Forms.DialogResult.None

        Try
            ' A failure while showing the dialog is reported and logged, and the result is set to
            ' None so no font change is applied.
            myFontDialog.AllowScriptChange = False
            'did thi next if to remedy form travling to coord 0.0 
            If Me Is Nothing Or Me.IsDisposed = True Then Exit Sub
            result = myFontDialog.ShowDialog(Me)

        Catch ex As Exception
            MsgBox("Font Error: " & ex.Message, MsgBoxStyle.Exclamation, "Font Load Error")
            LOG.AddMSG("Font Error: " & ex.Message, False)
            result = Windows.Forms.DialogResult.None
        End Try

        ' Only an accepted dialog pushes the chosen font onto the selected elements.
        If result = Windows.Forms.DialogResult.OK Or result = Windows.Forms.DialogResult.Yes Then
            UpdateFontStyles()
        End If
    End Sub
    ''' <summary>
    ''' Gives every selected text-bearing element the dialog's font. Each element's rectangle grows
    ''' to fit its text in that font and never shrinks. The font is also remembered as
    ''' fLastSelectedFont for the next time the dialog opens.
    ''' </summary>
    Private Sub UpdateFontStyles()
        For i As Integer = 0 To lstGfxObjs.SelectedIndices.Count - 1
            Dim sIndex As Integer = lstGfxObjs.SelectedIndices(i)
            ' The same type filter is used by the alignment, shadow and word-wrap handlers:
            ' dynamic image, RTD types, both stat types, system date-time, text and web variable.
            ' Other element types are left unchanged.
            If myGfxTemplate IsNot Nothing AndAlso _
                    myGfxTemplate.GfxElements IsNot Nothing AndAlso
                    myGfxTemplate.GfxElements.Length > i AndAlso
                    myGfxTemplate.GfxElements(sIndex) IsNot Nothing AndAlso
                    (myGfxTemplate.GfxElements(sIndex).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg Or
                    clsGFXElement.IsRTDType(myGfxTemplate.GfxElements(sIndex).GraphicObjType) Or
                    myGfxTemplate.GfxElements(sIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or
                    myGfxTemplate.GfxElements(sIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or
                    myGfxTemplate.GfxElements(sIndex).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or
                    myGfxTemplate.GfxElements(sIndex).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or
                    myGfxTemplate.GfxElements(sIndex).GraphicObjType = clsGFXElement.ObjTypes.WebVariable) Then
                ' The font is stored as family name, size and style, and not as a Font object.
                Dim nuFont As New clsGFXElement.clsFont
                nuFont.FontFamilyName = myFontDialog.Font.FontFamily.Name.ToString
                nuFont.FontSize = myFontDialog.Font.Size
                nuFont.FontStyle = myFontDialog.Font.Style

                myGfxTemplate.GfxElements(sIndex).GraphicObjFont = nuFont

                Dim newObjRect As Rectangle = myGfxTemplate.GfxElements(sIndex).GraphicObjRectangle
                Dim newObjText As String = myGfxTemplate.GfxElements(sIndex).GraphicObjText
                If Not String.IsNullOrEmpty(newObjText) Then
                    ' A 1x1 bitmap supplies a Graphics object for measuring, and the Using blocks
                    ' dispose of the bitmap, graphics and font each time.
                    Using tmpBMP As New Bitmap(1, 1)
                        Using tmpGFX As Graphics = Graphics.FromImage(tmpBMP)
                            Using tmpFT As New Font(nuFont.FontFamilyName, nuFont.FontSize, CType(nuFont.FontStyle, FontStyle))
                                Dim mSize As SizeF = tmpGFX.MeasureString(newObjText, tmpFT)
                                ' CInt rounds to the nearest whole number and 1 is added. For
                                ' example, a measured 120.4 by 30.6 gives 121 by 32. A 100 by 40
                                ' rectangle then becomes 121 by 40.
                                Dim newW As Integer = CInt(mSize.Width) + 1
                                Dim newH As Integer = CInt(mSize.Height) + 1

                                If newW > newObjRect.Width Then
                                    newObjRect.Width = newW
                                End If
                                If newH > newObjRect.Height Then
                                    newObjRect.Height = newH
                                End If
                                myGfxTemplate.GfxElements(sIndex).GraphicObjRectangle = newObjRect
                            End Using
                        End Using
                    End Using
                End If

                Dim FStyle As FontStyle = myFontDialog.Font.Style
                fLastSelectedFont = New Font(myFontDialog.Font.FontFamily.Name.ToString, myFontDialog.Font.Size, FStyle)

            End If
        Next

        ' Runs once after every selected element is updated, not once per element.
        ReDraw()

    End Sub

    ''' <summary>
    ''' Stores the combo's position directly as the alignment, so the order of items in
    ''' cbox_TextAlign sets the alignment values.
    ''' </summary>
    Private Sub cbox_TextAlign_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbox_TextAlign.SelectedIndexChanged

        For i As Integer = 0 To lstGfxObjs.SelectedIndices.Count - 1
            Dim sIndex As Integer = lstGfxObjs.SelectedIndices(i)
            'Added dynamic image here on 2014-05-12
            If myGfxTemplate IsNot Nothing AndAlso
                    myGfxTemplate.GfxElements IsNot Nothing AndAlso
                    myGfxTemplate.GfxElements.Length > i AndAlso
                    myGfxTemplate.GfxElements(sIndex) IsNot Nothing AndAlso
                    (myGfxTemplate.GfxElements(sIndex).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg Or
                    clsGFXElement.IsRTDType(myGfxTemplate.GfxElements(sIndex).GraphicObjType) Or
                    myGfxTemplate.GfxElements(sIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or
                    myGfxTemplate.GfxElements(sIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or
                    myGfxTemplate.GfxElements(sIndex).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or
                    myGfxTemplate.GfxElements(sIndex).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or
                    myGfxTemplate.GfxElements(sIndex).GraphicObjType = clsGFXElement.ObjTypes.WebVariable) Then

                myGfxTemplate.GfxElements(sIndex).TextAlignment = cbox_TextAlign.SelectedIndex

            End If
        Next
        ReDraw()
    End Sub

    ''' <summary>
    ''' Copies the checkbox state onto every selected text-bearing element, then repaints once.
    ''' </summary>
    Private Sub chkDropShadow_CheckedChanged(sender As Object, e As EventArgs) Handles chkDropShadow.CheckedChanged
        For i As Integer = 0 To lstGfxObjs.SelectedIndices.Count - 1
            Dim sIndex As Integer = lstGfxObjs.SelectedIndices(i)
            If myGfxTemplate IsNot Nothing AndAlso
                    myGfxTemplate.GfxElements IsNot Nothing AndAlso
                    myGfxTemplate.GfxElements.Length > i AndAlso
                    myGfxTemplate.GfxElements(sIndex) IsNot Nothing AndAlso
                    (myGfxTemplate.GfxElements(sIndex).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg Or
                    clsGFXElement.IsRTDType(myGfxTemplate.GfxElements(sIndex).GraphicObjType) Or
                    myGfxTemplate.GfxElements(sIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or
                    myGfxTemplate.GfxElements(sIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or
                    myGfxTemplate.GfxElements(sIndex).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or
                    myGfxTemplate.GfxElements(sIndex).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or
                    myGfxTemplate.GfxElements(sIndex).GraphicObjType = clsGFXElement.ObjTypes.WebVariable) Then
                myGfxTemplate.GfxElements(sIndex).ShowDropShadow = chkDropShadow.Checked
            End If
        Next
        ReDraw()
    End Sub

    ''' <summary>
    ''' Sets word wrap on every selected text-bearing element from the checkbox, then repaints once.
    ''' </summary>
    Private Sub chkWordWrap_CheckedChanged(sender As Object, e As EventArgs) Handles chkWordWrap.CheckedChanged
        For i As Integer = 0 To lstGfxObjs.SelectedIndices.Count - 1
            Dim sIndex As Integer = lstGfxObjs.SelectedIndices(i)
            If myGfxTemplate IsNot Nothing AndAlso
                    myGfxTemplate.GfxElements IsNot Nothing AndAlso
                    myGfxTemplate.GfxElements.Length > i AndAlso
                    myGfxTemplate.GfxElements(sIndex) IsNot Nothing AndAlso
                    (myGfxTemplate.GfxElements(sIndex).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg Or
                    clsGFXElement.IsRTDType(myGfxTemplate.GfxElements(sIndex).GraphicObjType) Or
                    myGfxTemplate.GfxElements(sIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or
                    myGfxTemplate.GfxElements(sIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or
                    myGfxTemplate.GfxElements(sIndex).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or
                    myGfxTemplate.GfxElements(sIndex).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or
                    myGfxTemplate.GfxElements(sIndex).GraphicObjType = clsGFXElement.ObjTypes.WebVariable) Then

                myGfxTemplate.GfxElements(sIndex).UseWordWrap = chkWordWrap.Checked
            End If
        Next
        ReDraw()
    End Sub

End Class
'END:  Code for Template.vb
