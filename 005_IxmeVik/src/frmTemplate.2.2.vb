' Runs the template editor form. It fills the toolbox pickers from data sources held on frmUI,
' lays out the canvas group box and scroll bars against the toolbox panel, and loads or creates
' the template that becomes myGfxTemplate. The text-style handlers write the current control value
' into each selected element and then call ReDraw. All of them treat each index in
' lstGfxObjs.SelectedIndices as an index into myGfxTemplate.GfxElements, so the list order must
' match the array order. LoadTemplate_CreateTemplateFile has to set myGfxTemplate before those
' handlers can change anything.
Imports System.Math
Imports Microsoft.Win32

Partial Public Class frmTemplate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starts as Minimized so the first Resize that reports Normal or Maximized counts as a change
    ''' and runs a layout pass.
    ''' </summary>
    Private wsLastWindowState As System.Windows.Forms.FormWindowState = FormWindowState.Minimized
    Private CursorSize As New System.Drawing.Size(90, 90)

    Private ZoomMultiple As Decimal = 1D

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "INITIALIZATION"

    ''' <summary>
    ''' Fills the pickers in a fixed order: external-data fields, stat fields, web variables, then
    ''' date/time formats. Layout and drawing wait for Shown and Resize.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ShowExternalOptions()


        showStatCrewFields()

        showWebVBLs()
        showDateTimeVBLs()

    End Sub

    ''' <summary>
    ''' Acts only when the window state changes, such as maximize or restore. Edge drags are handled
    ''' by ResizeEnd instead.
    ''' </summary>
    Private Sub frmTemplate_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        ' A resize that keeps the same state, for example one fired while dragging, returns here
        ' so layout is not redone on every step.
        If Me.WindowState = wsLastWindowState Then Return
        ' A change to Minimized is recorded but nothing is laid out, so restoring later counts as
        ' a change and runs myResizeEnd.
        wsLastWindowState = Me.WindowState

        If Me.WindowState = FormWindowState.Maximized Then
            myResizeEnd()
        ElseIf Me.WindowState = FormWindowState.Normal Then
            myResizeEnd()
        End If
    End Sub

    ''' <summary>
    ''' Fires once after the user finishes dragging or moving the window, giving one layout pass per
    ''' drag.
    ''' </summary>
    Private Sub frmTemplate_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        myResizeEnd()
    End Sub

    ''' <summary>
    ''' Positions everything against pnlToolBox. For example, with the toolbox at (800, 10), height
    ''' 600, and both scroll bars 17 thick, the canvas becomes 778 x 578 at (0, 0). The horizontal
    ''' bar sits at (0, 578) with width 778. The vertical bar sits at (783, 10) with height 578.
    ''' </summary>
    Private Sub myResizeEnd()

        Dim btnSavePT As New Point
        btnSavePT.X = btnExit.Location.X
        ' Bottom-aligns the button 4 pixels above the toolbox's bottom edge and keeps its X. With
        ' Y 10, height 600 and a button 30 high, Y becomes 610 - 30 - 4 = 576.
        btnSavePT.Y = (pnlToolBox.Location.Y + pnlToolBox.Height) - btnExit.Height - 4
        btnExit.Location = btnSavePT

        Dim btnExitPT As New Point
        btnExitPT.X = btnSave.Location.X
        btnExitPT.Y = (pnlToolBox.Location.Y + pnlToolBox.Height) - btnSave.Height - 4
        btnSave.Location = btnExitPT

        Dim szGBParent As New Size
        ' The canvas takes the width left of the toolbox minus the vertical bar and a 5 pixel gap.
        ' Its height is the toolbox height minus the horizontal bar and 5 pixels.
        szGBParent.Width = pnlToolBox.Location.X - vsb_Pan.Width - 5
        szGBParent.Height = pnlToolBox.Height - hsb_Pan.Height - 5
        gbox_parent.Size = szGBParent
        gbox_parent.Location = New Point(0, 0)

        Dim hsbPos As New Point
        ' The horizontal bar starts right below the canvas and matches its width.
        hsbPos.Y = szGBParent.Height
        hsbPos.X = 0
        hsb_Pan.Width = szGBParent.Width
        hsb_Pan.Location = hsbPos

        Dim vsbPos As New Point
        vsbPos.Y = pnlToolBox.Location.Y
        ' The vertical bar sits flush against the toolbox's left edge, starting at the toolbox's
        ' top.
        vsbPos.X = pnlToolBox.Location.X - vsb_Pan.Width
        vsb_Pan.Location = vsbPos
        vsb_Pan.Height = szGBParent.Height

        ' Repaints after the canvas size changes so the drawing matches the new area.
        ReDraw()
    End Sub

    ''' <summary>
    ''' Shown fires after the form and its controls are created, so the list and canvas can be
    ''' filled and drawn here.
    ''' </summary>
    Private Sub frmTemplate_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        ListGFXObjs()
        ReDraw()

        ' Runs after ReDraw, once the elements have been listed and drawn.
        AutoSizeChild()
        ' Keeps the horizontal position and moves the form's top edge to Y = 0.
        Me.Location = New Point(Me.Location.X, 0)
    End Sub

    ''' <summary>
    ''' Each external-data source on frmUI drives one set of controls: its tab, field combo and add
    ''' button. They are hidden when that source's connection method is No_Data.
    ''' </summary>
    Private Sub ShowExternalOptions()
        'Ensures the appropriate tool characteristics are set on the ToolBox
        If frmUI.UcExternalData1._ConMeth = ucExternalData.Conn_Types.No_Data Then
            tab_RTD1.Visible = False
            cbox_Data1.Visible = False
            btnAddDynamicText1.Visible = False
        Else
            tab_RTD1.Visible = True
            cbox_Data1.Visible = True
            btnAddDynamicText1.Visible = True
        End If

        If frmUI.UcExternalData2._ConMeth = ucExternalData.Conn_Types.No_Data Then
            tab_RTD2.Visible = False
            cbox_Data2.Visible = False
            btnAddDynamicText2.Visible = False
        Else
            tab_RTD2.Visible = True
            cbox_Data2.Visible = True
            btnAddDynamicText2.Visible = True
        End If

        ' Field names are appended whether or not the combo is visible. Null entries are skipped,
        ' and the combo is not cleared first, so a second call adds the names again.
        If frmUI.UcExternalData1.Supported_Data_Fields IsNot Nothing Then
            Dim myARR As String() = frmUI.UcExternalData1.Supported_Data_Fields
            If myARR IsNot Nothing Then
                If myARR.Length > 0 Then
                    For Each Field As String In myARR
                        If Field IsNot Nothing Then
                            cbox_Data1.Items.Add(Field)
                        End If
                    Next
                End If
            End If
        End If

        If frmUI.UcExternalData2.Supported_Data_Fields IsNot Nothing Then
            Dim myARR As String() = frmUI.UcExternalData2.Supported_Data_Fields
            If myARR IsNot Nothing Then
                If myARR.Length > 0 Then
                    For Each Field As String In myARR
                        If Field IsNot Nothing Then
                            cbox_Data2.Items.Add(Field)
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The stat-field combo and its add button show only when the description collection exists and
    ''' has at least one entry. A null collection and an empty one both hide them.
    ''' </summary>
    Private Sub showStatCrewFields()

        If frmUI.UcStatCrew1.StatCrew_Data_Field_Desc Is Nothing Then
            cbox_SCFields.Visible = False
            btnAddStatCrewObj.Visible = False
        ElseIf frmUI.UcStatCrew1.StatCrew_Data_Field_Desc.Count > 0 Then
            cbox_SCFields.Visible = True
            btnAddStatCrewObj.Visible = True
            ' Null descriptions are skipped, so the combo positions line up with the non-null
            ' entries only.
            For Each stDesc As String In frmUI.UcStatCrew1.StatCrew_Data_Field_Desc
                If stDesc IsNot Nothing Then
                    cbox_SCFields.Items.Add(stDesc)
                End If
            Next
        Else
            cbox_SCFields.Visible = False
            btnAddStatCrewObj.Visible = False
        End If

        ' The second stat source follows the same rules with its own combo and button.
        If frmUI.UcStatCrew2.StatCrew_Data_Field_Desc Is Nothing Then
            cbox_SCFields2.Visible = False
            btnAddStatCrewObj2.Visible = False
        ElseIf frmUI.UcStatCrew2.StatCrew_Data_Field_Desc.Count > 0 Then
            cbox_SCFields2.Visible = True
            btnAddStatCrewObj2.Visible = True
            For Each stDesc As String In frmUI.UcStatCrew2.StatCrew_Data_Field_Desc
                If stDesc IsNot Nothing Then
                    cbox_SCFields2.Items.Add(stDesc)
                End If
            Next
        Else
            cbox_SCFields2.Visible = False
            btnAddStatCrewObj2.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Asks for variable slots 0 through 32, 33 in all, and lists each one that has a description.
    ''' The combo is shown even if none are added.
    ''' </summary>
    Private Sub showWebVBLs()
        Dim MyVBL As New clsWebVBLs.classVBL

        cbox_UsrVbls.Visible = True
        For vbNum As Integer = 0 To 32
            ' Each call replaces MyVBL with what GetVBL returns for that slot number.
            MyVBL = MyVBL.GetVBL(vbNum)
            If MyVBL IsNot Nothing Then
                If MyVBL.VBLDesc IsNot Nothing Then
                    cbox_UsrVbls.Items.Add(MyVBL.VBLDesc)
                End If
            End If
        Next

        MyVBL = Nothing
    End Sub

    ''' <summary>
    ''' Clears the combo first, so calling this again does not duplicate entries.
    ''' </summary>
    Private Sub showDateTimeVBLs()
        cbox_DateTime.Items.Clear()

        cbox_DateTime.Visible = True
        Dim myTxtObj As New clsGFXElement
        For Each fmt As String In myTxtObj.SystemDateTimeFormats
            If fmt IsNot Nothing Then
                ' Entries are trimmed and upper-cased for display, so the combo text can differ in
                ' case and spacing from the values in SystemDateTimeFormats.
                cbox_DateTime.Items.Add(fmt.Trim.ToUpper)
            End If
        Next
    End Sub

    ''' <summary>
    ''' An empty argument creates a new template named by the user. Any other value is read as a
    ''' template file path. True means the template is ready. For a new template that also requires
    ''' the media button for iButtonTag to be found.
    ''' </summary>
    Public Function LoadTemplate_CreateTemplateFile(ByVal sLoadTemplate As String) As Boolean

        If sLoadTemplate = String.Empty Then
            'Create New
            Dim formX As Integer = Me.Location.X + (Me.Width / 2)
            Dim formY As Integer = (Me.Height / 2)
            Dim myStartPoint As New System.Drawing.Point(formX, formY)
            Dim sNewName As String = InputBox("Enter Template Name", "New Template", "", myStartPoint.X, myStartPoint.Y)
            If sNewName = "" Then
                ' An empty name becomes the unpadded time digits: at 9:05:07 this gives "957".
                ' Each part reads Now separately.
                sNewName = Hour(Now) & Minute(Now) & Second(Now)
            End If

            ' myTemplateName is set before the existence check, so it keeps the new name even when
            ' this returns False below.
            myTemplateName = CleanString4Paths(sNewName) & ".tmp"
            ' Adds a trailing backslash to the shared MediaDir so the path joins that follow form
            ' a valid path.
            If MediaDir.EndsWith("\") = False Then MediaDir &= "\"

            ' A name clash shows a modal message and returns False. No file is created in that
            ' case.
            If System.IO.File.Exists(MediaDir & "Templates\" & myTemplateName) Then
                Dim diaY As New diaMsgBox("A template by that name exists." & vbNewLine & "Please use a different name", "File Exists", True, False, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                diaY.ShowDialog(Me)
                diaY.Close()
                diaY.Dispose()

                Return False
            End If

            Dim myLiveWindow As clsGFXElement = AddLiveWindow()
            Dim myBGVideoWindow As clsGFXElement = AddBGVideoWindow()

            Dim myUCMediaBTn As New ucMediaBtn

            ' Returns True only if the lookup reports success and also leaves myUCMediaBTn
            ' non-null.
            If glob_Find_ucMediaButton(myUCMediaBTn, iButtonTag) = False Then
                Return False
            Else
                If myUCMediaBTn Is Nothing Then
                    Return False
                Else
                    Return True
                End If
            End If


        Else
            'Load Existing Template
            If System.IO.File.Exists(sLoadTemplate) = False Then
                ' A missing file returns False before any form state changes.
                Return False
            Else
                ' The thumbnail is loaded before the name is read and the XML is parsed, so it is
                ' already loaded even if a later step returns False.
                LoadThumbnailImage(sLoadTemplate)
                Dim myThumbFI As System.IO.FileInfo
                Try
                    myThumbFI = New System.IO.FileInfo(sLoadTemplate)
                Catch ex As Exception
                    myThumbFI = Nothing
                End Try
                If myThumbFI Is Nothing Then
                    Return False
                Else
                    ' Keeps only the file name with its extension, e.g.
                    ' "C:\Media\Templates\Game.tmp" gives "Game.tmp". This matches the
                    ' name-plus-".tmp" form used for new templates.
                    myTemplateName = myThumbFI.Name
                End If

                myThumbFI = Nothing
            End If

            Dim mytmpGfxTemplate As New clsGFXTemplate
            ' myGfxTemplate is replaced only after deserializing succeeds and returns a non-null
            ' object. On failure the previous template stays in place.
            If DeSerializeXmlData(sLoadTemplate, mytmpGfxTemplate) = False Then
                Return False
            Else
                If mytmpGfxTemplate IsNot Nothing Then
                    'We've got the xml....now parse its contents
                    myGfxTemplate = mytmpGfxTemplate
                Else
                    Return False
                End If

                '##########################################################################
                'Check for existing Live Window Object
                Dim myLiveWindow As clsGFXElement = AddLiveWindow()

                '##########################################################################
                'Check for existing BG Video Window Object
                Dim myBGVideoWindow As clsGFXElement = AddBGVideoWindow()

                ' The label shows the full wallpaper path. The button caption is "CLR" when a path
                ' is set and "..." when it is blank.
                lblWallpaperPathDesc.Text = myGfxTemplate.ParentCanvasWallPaper
                If lblWallpaperPathDesc.Text.Trim <> "" Then
                    btnSetWallPaper.Text = "CLR"
                Else
                    btnSetWallPaper.Text = "..."
                End If

                ' A blank intro-video path leaves the label and button as they were. A path to a
                ' missing file is cleared from the template itself, not just from the display.
                If myGfxTemplate.BugIntroVideo.Trim <> "" Then
                    If System.IO.File.Exists(myGfxTemplate.BugIntroVideo) Then
                        Dim myIntroVideoFI As New System.IO.FileInfo(myGfxTemplate.BugIntroVideo)
                        ' Only the file name is shown, not the full path.
                        lblIntroVideoPathDesc.Text = myIntroVideoFI.Name
                        myIntroVideoFI = Nothing

                        btnAddIntroVid.Text = "CLR"
                    Else
                        myGfxTemplate.BugIntroVideo = ""
                        lblIntroVideoPathDesc.Text = ""
                        btnAddIntroVid.Text = "..."
                    End If
                End If

                ' The scaler preset is shown trimmed. The template value itself is not changed
                ' here.
                txtScalerPreset.Text = myGfxTemplate.ScalerPreset.Trim

                'Legacy Template Compatibility
                'Set sim color for classic gfxElements
                For Each gfxEle As clsGFXElement In myGfxTemplate.GfxElements
                    If gfxEle IsNot Nothing Then
                        ' Gives older elements a second text color. If GraphicObjTextColor2 is 0
                        ' and GraphicObjTextColor is, say, 16711680, both end up 16711680.
                        ' Elements whose two colors are both 0 stay as they are.
                        If gfxEle.GraphicObjTextColor2 = 0 And gfxEle.GraphicObjTextColor <> 0 Then
                            gfxEle.GraphicObjTextColor2 = gfxEle.GraphicObjTextColor
                        End If
                    End If
                Next

                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' Prepares animated elements of a template. Only Animated_GIF elements whose media file exists
    ''' and whose path ends in lower-case ".apng" get an animator, and the suffix test is
    ''' case-sensitive.
    ''' </summary>
    Private Sub LoadAPNGs(ByVal tmpGFX As clsGFXTemplate)
        If tmpGFX IsNot Nothing Then
            If tmpGFX.GfxElements IsNot Nothing Then
                If tmpGFX.GfxElements.Length > 0 Then
                    Dim gfxEle As New clsGFXElement
                    For Each gfxEle In tmpGFX.GfxElements
                        If gfxEle IsNot Nothing Then
                            'Load GifAnimator elements into memory
                            If gfxEle.GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF AndAlso System.IO.File.Exists(gfxEle.GraphicObjMediaPath) AndAlso gfxEle.GraphicObjMediaPath.EndsWith(".apng") Then
                                ' Creates the animator on first use. Elements that already have
                                ' one keep it.
                                If gfxEle.Gif_Animatior Is Nothing Then gfxEle.Gif_Animatior = New clsGifAnimator

                                ' Reloads only when the path changed or no film-strip frames are
                                ' loaded yet, so repeat calls skip files already in memory.
                                If gfxEle.Gif_Animatior.GIFPath <> gfxEle.GraphicObjMediaPath Or gfxEle.Gif_Animatior.bPNGFramesVertFilmStrip Is Nothing Then
                                    gfxEle.Gif_Animatior.GIFPath = gfxEle.GraphicObjMediaPath
                                    gfxEle.Gif_Animatior.LoadGif()
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the dialog's starting font from txtFont in the form "Family, Size". For example,
    ''' "Arial, 24" gives Arial 24 Regular. Text without exactly one comma, such as "Arial" or
    ''' "Arial,Bold,12", is an error.
    ''' </summary>
    Private Sub btnShowFontDia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowFontDia.Click
        Dim isError As Boolean = False
        If txtFont.Text.Trim <> "" Then
            If txtFont.Text.Trim.Contains(",") = True Then
                Dim MyVals() As String = txtFont.Text.Trim.Split(",")
                If MyVals IsNot Nothing Then
                    If MyVals.Length = 2 Then
                        Dim MyFontFamily As String = MyVals(0).Trim
                        Dim MyFontSize As Integer = 0
                        ' IsNumeric accepts " 24.5", and CInt rounds it to even, giving 24. An
                        ' oversized value such as "99999999999" fails CInt, becomes 0, and is
                        ' treated as an error.
                        If IsNumeric(MyVals(1)) Then
                            Try
                                MyFontSize = CInt(MyVals(1))
                            Catch ex As Exception
                                MyFontSize = 0
                            End Try


                            ' Both an empty family name and a size of 0 or less count as errors.
                            ' The Font constructor can still throw, and that is caught as an error
                            ' too.
                            If MyFontFamily.Trim <> "" And MyFontSize > 0 Then
                                Try
                                    fLastSelectedFont = New Font(MyFontFamily, MyFontSize, FontStyle.Regular)
                                    isError = False
                                Catch ex As Exception
                                    isError = True
                                End Try
                            Else
                                isError = True
                            End If
                        Else
                            isError = True
                        End If

                    Else
                        isError = True
                    End If
                Else
                    isError = True
                End If
            Else
                isError = True
            End If
        Else
            isError = True
        End If

        ' On any parse error the starting font is replaced with Impact 22, even if an earlier font
        ' was stored. It is also used when no font has been stored yet.
        If isError = True Or fLastSelectedFont Is Nothing Then
            fLastSelectedFont = New Font("Impact", 22, FontStyle.Regular)
        End If

        myFontDialog.Font = fLastSelectedFont
        myFontDialog.AllowSimulations = True
        myFontDialog.AllowVectorFonts = True
        myFontDialog.AllowVerticalFonts = True
        Dim DG As DialogResult = DialogResult.None
        Try
            ' Setting this property and showing the dialog share one Try, so an exception from
            ' either is shown, logged and treated as no selection.
            myFontDialog.AllowScriptChange = False
            ' A disposed form returns before the dialog opens, so nothing is applied.
            If Me Is Nothing Or Me.IsDisposed = True Then
                Exit Sub
            End If
            DG = myFontDialog.ShowDialog(Me)
        Catch ex As Exception
            MsgBox("Font Error: " & ex.Message, MsgBoxStyle.Exclamation, "Font Load Error")
            LOG.AddMSG("Font Error: " & ex.Message, False)
            DG = DialogResult.None
        End Try


        '##################################################################################################
        'Write selected font to all text objects in the selected.

        If DG = Windows.Forms.DialogResult.OK Or DG = Windows.Forms.DialogResult.Yes Then
            ' Only OK or Yes applies the chosen font. Cancel, and the None set after an exception,
            ' leave the elements unchanged.
            UpdateFontStyles()


        End If
    End Sub

    ''' <summary>
    ''' Copies the font dialog's family, size and style into each selected element of a text-bearing
    ''' type. Other selected types are skipped. The canvas is redrawn once after the loop.
    ''' </summary>
    Private Sub UpdateFontStyles()
        Dim iSelectionCtr As Integer = 0
        For iSelectionCtr = 0 To lstGfxObjs.SelectedIndices.Count - 1
            Dim iGfxEleIdx As Integer = lstGfxObjs.SelectedIndices(iSelectionCtr)

            If myGfxTemplate IsNot Nothing Then

                If myGfxTemplate.GfxElements IsNot Nothing Then
                    If myGfxTemplate.GfxElements.Length > iSelectionCtr Then
                        If myGfxTemplate.GfxElements(iGfxEleIdx) IsNot Nothing Then
                            ' This filter lists the eight text-bearing types. The alignment,
                            ' shadow, wrap and uppercase handlers use the same list.
                            If myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.RTD1 Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.RTD2 Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.WebVariable Then
                                Dim myFont As New clsGFXElement.clsFont
                                myFont.FontFamilyName = myFontDialog.Font.FontFamily.Name.ToString
                                myFont.FontSize = myFontDialog.Font.Size
                                ' The style is stored as its flag bits, so Bold plus Italic is
                                ' stored as 1 + 2 = 3.
                                myFont.FontStyle = CInt(myFontDialog.Font.Style)

                                myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjFont = myFont

                                Dim myStyle As FontStyle = myFontDialog.Font.Style
                                ' Keeps the applied font so the next time the dialog opens it
                                ' starts from it.
                                fLastSelectedFont = New Font(myFontDialog.Font.FontFamily.Name.ToString, myFontDialog.Font.Size, myStyle)
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ReDraw()
    End Sub


    ''' <summary>
    ''' Casts the combo's SelectedIndex straight to clsGFXElement.Alignment, so the order of the
    ''' combo items must match the enum's order. An index of -1 is cast as it is.
    ''' </summary>
    Private Sub cbox_TextAlign_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbox_TextAlign.SelectedIndexChanged
        Dim iSelectionCtr As Integer = 0
        For iSelectionCtr = 0 To lstGfxObjs.SelectedIndices.Count - 1
            Dim iGfxEleIdx As Integer = lstGfxObjs.SelectedIndices(iSelectionCtr)

            If myGfxTemplate IsNot Nothing Then

                If myGfxTemplate.GfxElements IsNot Nothing Then
                    If myGfxTemplate.GfxElements.Length > iSelectionCtr Then
                        If myGfxTemplate.GfxElements(iGfxEleIdx) IsNot Nothing Then
                            If myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.RTD1 Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.RTD2 Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.WebVariable Then
                                myGfxTemplate.GfxElements(iGfxEleIdx).TextAlignment = CType(cbox_TextAlign.SelectedIndex, clsGFXElement.Alignment)
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ReDraw()
    End Sub

    ''' <summary>
    ''' In WinForms, CheckedChanged also fires when code sets Checked, so setting the box
    ''' programmatically also writes that value to every selected text element.
    ''' </summary>
    Private Sub chkDropShadow_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDropShadow.CheckedChanged
        Dim iSelectionCtr As Integer = 0
        For iSelectionCtr = 0 To lstGfxObjs.SelectedIndices.Count - 1
            Dim iGfxEleIdx As Integer = lstGfxObjs.SelectedIndices(iSelectionCtr)

            If myGfxTemplate IsNot Nothing Then

                If myGfxTemplate.GfxElements IsNot Nothing Then
                    If myGfxTemplate.GfxElements.Length > iSelectionCtr Then
                        If myGfxTemplate.GfxElements(iGfxEleIdx) IsNot Nothing Then
                            If myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.RTD1 Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.RTD2 Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.WebVariable Then
                                ' Applies the same state to every selected text element, whatever
                                ' each one had before.
                                myGfxTemplate.GfxElements(iGfxEleIdx).ShowDropShadow = chkDropShadow.Checked
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ReDraw()
    End Sub

    ''' <summary>
    ''' Sets word wrap on each selected text element and then redraws, following the same index and
    ''' type rules as the other style handlers.
    ''' </summary>
    Private Sub chkWordWrap_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWordWrap.CheckedChanged
        Dim iSelectionCtr As Integer = 0
        For iSelectionCtr = 0 To lstGfxObjs.SelectedIndices.Count - 1
            Dim iGfxEleIdx As Integer = lstGfxObjs.SelectedIndices(iSelectionCtr)

            If myGfxTemplate IsNot Nothing Then

                If myGfxTemplate.GfxElements IsNot Nothing Then
                    If myGfxTemplate.GfxElements.Length > iSelectionCtr Then
                        If myGfxTemplate.GfxElements(iGfxEleIdx) IsNot Nothing Then
                            If myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.RTD1 Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.RTD2 Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.WebVariable Then
                                myGfxTemplate.GfxElements(iGfxEleIdx).UseWordWrap = chkWordWrap.Checked
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ReDraw()
    End Sub

    ''' <summary>
    ''' Sets forced upper case on each selected text element. The change shows on the canvas only
    ''' through the ReDraw that follows.
    ''' </summary>
    Private Sub chkForceUpper_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkForceUpper.CheckedChanged
        Dim iSelectionCtr As Integer = 0
        For iSelectionCtr = 0 To lstGfxObjs.SelectedIndices.Count - 1
            Dim iGfxEleIdx As Integer = lstGfxObjs.SelectedIndices(iSelectionCtr)

            If myGfxTemplate IsNot Nothing Then

                If myGfxTemplate.GfxElements IsNot Nothing Then
                    If myGfxTemplate.GfxElements.Length > iSelectionCtr Then
                        If myGfxTemplate.GfxElements(iGfxEleIdx) IsNot Nothing Then
                            If myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.RTD1 Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.RTD2 Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or myGfxTemplate.GfxElements(iGfxEleIdx).GraphicObjType = clsGFXElement.ObjTypes.WebVariable Then
                                myGfxTemplate.GfxElements(iGfxEleIdx).ForceUpperCase = chkForceUpper.Checked
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ReDraw()
    End Sub

#End Region

    ''' <summary>
    ''' Adding text is done entirely by AddText2.
    ''' </summary>
    Private Sub btnAddTxt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddTxt.Click
        AddText2()
    End Sub

End Class
