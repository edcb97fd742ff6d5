Imports IxmeVik

' Templates and graphics: from the main window's handlers through the template
' editor to a saved template that plays on a channel; graphic rules; data bound to templates.
Public Class TemplateTests

    ' The main window behind the licence check with one channel, "Main", as MainWindowTests brings it up.
    Friend Shared Function UpWithOneChannel() As frmUI
        ' Reuses the already built window when it has play controls and the first sign has more
        ' than six layers, since the create test later reads Layers(6) as the bug layer; anything
        ' less is rebuilt from scratch below.
        Dim ui As frmUI = MainWindow()
        If ui.ucPlayCntrl IsNot Nothing AndAlso ui.ucPlayCntrl.Length > 0 AndAlso Engine().Signs.Count > 0 AndAlso Engine().Signs(0).Layers.Count > 6 Then Return ui
        Engine().Signs.Clear() ' (signs other tests added by hand, without the layout's layers)
        ' The fresh content folder gets a one-layout container, "Main" at 1920x1080, written as
        ' DisplayLayouts/3DLayout.dlt so the read step below loads exactly this layout.
        Dim sDir As String = NewContentDir()
        Dim lay As New cls3DDisplayLayout With {.SurfaceName = "Main", .SurfaceSize = New Size(1920, 1080), .RenderToOutput = "NDI 1"}
        Dim con As New cls3DLayoutContainer
        con.Layouts = {lay}
        Glob("SerializeXmlData", Path.Combine(sDir, "DisplayLayouts", "3DLayout.dlt"), con)
        ' The order matters: the media folder is set before its subfolders are built, and the
        ' layout is read into the container before outputs, display classes and play controls are
        ' made from it.
        Run(ui, "setMediaDir")
        Run(ui, "BuildSubFolders", Glob("MediaDir"))
        ' The settings are read first and then overridden; setting the output flag and format
        ' before the read would let the read replace them.
        Glob("Read_OutputSettings")
        Glob("glob_OutputSettings").NDI_1_Enabled = True
        Glob("glob_OutputSettings").NDI_1_CurrentFormat = 0
        Run(ui, "ReadLayoutToLayoutContainer", "")
        Run(ui, "SetupOutputForEachLayout")
        ' The same container built by the read step feeds both the display classes and the play
        ' control UI, so they agree on the one channel.
        Run(ui, "CreateDisplayClasses", Glob("tmpLOCntnr"))
        Run(ui, "setup_UI")
        Run(ui, "Create_ucPlayCtrl_UI", Glob("tmpLOCntnr"))
        ' Media buttons come after the play controls and UI, and the button classes are instanced
        ' last.
        Run(ui, "Setup_4_AddUCMediaBtns_NEW")
        Run(ui, "InstanceCLSButtons")
        Return ui
    End Function

    ' Types the text into an input box (or any dialog with one text box) and presses its OK.
    Friend Shared Sub Answer(ByVal f As Form, ByVal sText As String)
        ' A file dialog is recognised by its type name only, and gets the whole text as the file
        ' name.
        If f.GetType.Name = "DialogForm" Then ' a file dialog: the path as the file name, then Open
            ' Only editable (DropDown) combo boxes take the text; DropDownList combos cannot hold
            ' arbitrary text.
            For Each cb As ComboBox In AllControls(f).OfType(Of ComboBox).Where(Function(x) x.DropDownStyle = ComboBoxStyle.DropDown)
                cb.Text = sText
            Next
            ' The "&" is stripped because a mnemonic marker may sit in the button caption; First
            ' throws if no Open button exists.
            AllControls(f).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Open").PerformClick()
            Return
        End If
        ' The first text box in depth-first order gets the text; a form with none is just
        ' confirmed.
        Dim tb As TextBox = AllControls(f).OfType(Of TextBox).FirstOrDefault
        If tb IsNot Nothing Then tb.Text = sText
        ' DialogResult is set before Close so the code that showed the dialog sees OK rather than
        ' Cancel.
        f.DialogResult = DialogResult.OK
        f.Close()
    End Sub

    ''' <summary>
    ''' Sets an instance field, public or not, by reflection; a misspelt name throws
    ''' MissingFieldException rather than being ignored. The tests use it to choose which media
    ''' button the window's handlers act on.
    ''' </summary>
    Friend Shared Sub SetField(ByVal obj As Object, ByVal sName As String, ByVal value As Object)
        obj.GetType().InvokeMember(sName, Reflection.BindingFlags.SetField Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance, Nothing, obj, {value})
    End Sub

    ' The template's elements with the properties the editor sets, one line each.
    Private Shared Function Describe(ByVal tpl As clsGFXTemplate) As String
        ' One line per element, joined by LF, with fields joined by "|", so two templates compare
        ' equal only with the same elements in the same order. Properties not listed here are not
        ' compared, and an element without a font object would throw.
        Return String.Join(vbLf, tpl.GfxElements.Select(Function(g) String.Join("|", g.GraphicObjType, g.GraphicObjName, g.GraphicObjText, g.GraphicObjLocation, g.GraphicObjRectangle, g.GraphicObjTextColor, g.ShowDropShadow, g.TextAlignment, g.GraphicObjFont.FontFamilyName, g.GraphicObjFont.FontSize, g.Visible)))
    End Function

    ' Live data source 1 with the console plug-in loaded; Feed passes a frame of fields to it byte by byte.
    Friend Shared Function DataSource1() As ucExternalData
        ' The translator is loaded only while no data fields are known, so repeated calls reuse
        ' the plug-in already loaded from the test output folder.
        Dim ui As frmUI = MainWindow()
        If Member(ui, "UcExternalData1").Supported_Data_Fields Is Nothing Then
            Run(Member(ui, "UcExternalData1"), "InitializeTranslator", "", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ScoreboardConsole.dll"), False, False)
        End If
        Return Member(ui, "UcExternalData1")
    End Function

    Friend Shared Sub Feed(ByVal sFields As String)
        ' Each frame is STX (2), the ASCII fields, then ETX (3), passed one byte at a time. For
        ' example, "12:00,1,3,2" gives 2, then the eleven characters, then 3, and its
        ' comma-separated fields are 0 "12:00", 1 "1", 2 "3", 3 "2".
        Dim rtd As clsDynRTD = Member(DataSource1(), "myclsRTD")
        For Each b As Byte In {CByte(2)}.Concat(System.Text.Encoding.ASCII.GetBytes(sFields)).Concat({CByte(3)})
            rtd.PassByte(b)
        Next
    End Sub

    ' A new template open in the editor, as the main window's "create template" makes it.
    Friend Shared Function NewTemplateInEditor(ByVal ui As frmUI) As frmTemplate
        ' Button 1 is the one the new template goes to; each dialog is answered with a fresh name
        ' of "tpl" and six hex digits.
        SetField(ui, "iSelectedButtonTagNumber", 1)
        Dim tmr As Timer = AnswerDialogs(Sub(f) Answer(f, "tpl" & Guid.NewGuid.ToString("N").Substring(0, 6)))
        ' The timer is stopped in Finally so a failing click still leaves no handler answering
        ' later tests' dialogs.
        Try
            Run(ui, "CreateTemplateToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        Finally
            tmr.Stop()
        End Try
        ' The editor is returned still open; callers close it with its exit handler.
        Return CType(Member(ui, "myTemplateEditor"), frmTemplate)
    End Function

    Private Shared Function AllControls(ByVal c As Control) As IEnumerable(Of Control)
        ' A lazy, recursive, pre-order walk: each control comes before its own children, so
        ' FirstOrDefault finds the outermost match first.
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    <Fact>
    Public Sub CreateTemplate_AddMoveResizeDeleteSave_ThenReopenAndPlayOnTheChannel()
        Dim ui As frmUI = UpWithOneChannel()
        Dim sName As String = "tpl" & Guid.NewGuid.ToString("N").Substring(0, 6)
        ' The lambda captures sAnswer itself, not its current value, so each later assignment
        ' changes the answer given to the next dialog.
        Dim sAnswer As String = sName
        Dim seen As New List(Of String)
        Dim tmr As Timer = AnswerDialogs(Sub(f) Answer(f, sAnswer), seen)
        Dim ed As frmTemplate = Nothing
        ' Button 0 receives the template, which is why MediaButtons(0) is checked after saving.
        SetField(ui, "iSelectedButtonTagNumber", 0)
        Try
            Run(ui, "CreateTemplateToolStripMenuItem_Click", Nothing, EventArgs.Empty)
            ed = CType(Member(ui, "myTemplateEditor"), frmTemplate)
            Assert.True(ed.Visible)
            ' The editor's name matches the generated one, proving the first dialog was the name
            ' prompt.
            Assert.Equal(sName, Member(ed, "myTemplateNameNoExtention"))
            ' Kept as Object so SelectedIndex is reached by late binding.
            Dim lst As Object = Member(ed, "lstGfxObjs")

            sAnswer = "Title"
            Run(ed, "btnAddTxt_Click", Nothing, EventArgs.Empty)
            Dim tpl As clsGFXTemplate = Member(ed, "myGfxTemplate")
            ' A new text is appended last, so its index is the length minus one.
            Dim iText As Integer = tpl.GfxElements.Length - 1
            Assert.Equal("Title", tpl.GfxElements(iText).GraphicObjText)
            ' The selection is cleared so the second text is added with no element selected.
            CType(Member(ed, "dgvGfxObjs"), DataGridView).ClearSelection()
            sAnswer = "Extra"
            Run(ed, "btnAddTxt_Click", Nothing, EventArgs.Empty)
            tpl = Member(ed, "myGfxTemplate")
            ' The extra text is the last element, at index nWithExtra - 1, until the delete below.
            Dim nWithExtra As Integer = tpl.GfxElements.Length

            ' Drag the text 100 to the right and 50 down, then give it a new size.
            lst.SelectedIndex = iText
            Dim el As clsGFXElement = tpl.GfxElements(iText)
            Dim p0 As Point = el.GraphicObjLocation
            Dim pnl As Control = Member(ed, "pnl_Child")
            ' Canvas coordinates are scaled by this fraction to reach panel coordinates. At 50%
            ' zoom, an element at (100,200) sized 400x100 gives a pointer at ((100+200)*0.5,
            ' (200+50)*0.5) = (150,125), and a 100-pixel canvas move is 50 panel pixels.
            Dim z As Double = CType(Member(pnl, "ZoomPercent"), Double) / 100
            Dim pDown As New Point(CInt((p0.X + el.GraphicObjRectangle.Width / 2) * z), CInt((p0.Y + el.GraphicObjRectangle.Height / 2) * z))
            Run(ed, "pnl_Child_MouseDown", pnl, New MouseEventArgs(MouseButtons.Left, 1, pDown.X, pDown.Y, 0))
            ' The move handler takes no sender, unlike the down and up handlers.
            Run(ed, "pnl_Child_HandleMouseMove", New MouseEventArgs(MouseButtons.Left, 0, pDown.X + CInt(100 * z), pDown.Y + CInt(50 * z), 0))
            ' The release coordinates are zero: only the button going up ends the drag, and the
            ' position comes from the last move.
            Run(ed, "pnl_Child_MouseUp", pnl, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            ' (the editor shows the canvas zoomed: a pointer step is a few canvas pixels)
            Assert.InRange(tpl.GfxElements(iText).GraphicObjLocation.X, p0.X + 96, p0.X + 104)
            ' A margin of four pixels each way absorbs the rounding of CInt on zoomed coordinates.
            Assert.InRange(tpl.GfxElements(iText).GraphicObjLocation.Y, p0.Y + 46, p0.Y + 54)

            ' Resize it from its bottom right handle, 40 wider.
            el = tpl.GfxElements(iText)
            Dim r0 As Rectangle = el.GraphicObjRectangle
            ' The pointer goes to the element's bottom-right corner, in panel coordinates, where
            ' the resize handle is grabbed.
            pDown = New Point(CInt((el.GraphicObjLocation.X + r0.Width) * z), CInt((el.GraphicObjLocation.Y + r0.Height) * z))
            Run(ed, "pnl_Child_MouseDown", pnl, New MouseEventArgs(MouseButtons.Left, 1, pDown.X, pDown.Y, 0))
            Run(ed, "pnl_Child_HandleMouseMove", New MouseEventArgs(MouseButtons.Left, 0, pDown.X + CInt(40 * z), pDown.Y, 0))
            Run(ed, "pnl_Child_MouseUp", pnl, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            ' Only the width is checked; the move kept the same Y, so the height should not
            ' follow.
            Assert.InRange(tpl.GfxElements(iText).GraphicObjRectangle.Width, r0.Width + 36, r0.Width + 44)

            ' Delete the other text.
            lst.SelectedIndex = nWithExtra - 1
            ' The extra text sits at the last index because it was added after the title.
            Run(ed, "DeleteToolStripMenuItem_Click", Nothing, EventArgs.Empty)
            ' Read again from the editor so the count comes from the template it now holds.
            tpl = Member(ed, "myGfxTemplate")
            Assert.Equal(nWithExtra - 1, tpl.GfxElements.Length)

            ' Set its text and properties.
            lst.SelectedIndex = iText
            ' The controls are only staged; nothing reaches the element until the update handler
            ' applies them to the selected element.
            CType(Member(ed, "txtTextValue"), TextBox).Text = "Score 1-0"
            CType(Member(ed, "picTextColor"), PictureBox).BackColor = Color.Red
            CType(Member(ed, "chkDropShadow"), CheckBox).Checked = True
            Run(ed, "btnUpdateGfxObj_Click", Nothing, EventArgs.Empty)
            ' The snapshot is taken after the update and before saving, so the reopened template
            ' is compared with exactly what was saved.
            Dim saved As String = Describe(tpl)

            ' Saving writes the file, and exiting hands it to button 0 as a template source with
            ' that path.
            Run(ed, "btnSave_Click", Nothing, EventArgs.Empty)
            Run(ed, "btnExit_Click", Nothing, EventArgs.Empty)
            Dim btn As clsMediaButton = Glob("glob_ButtonPage").MediaButtons(0)
            Assert.Equal(clsMediaButton.SRCTypes.Template, btn.SRC_Type)
            Assert.True(File.Exists(btn.SRC_Path))

            ' Reopen it from the main window: the same elements and properties.
            Run(ui, "EditTemplateToolStripMenuItem_Click", Nothing, EventArgs.Empty)
            ed = CType(Member(ui, "myTemplateEditor"), frmTemplate)
            Assert.True(ed.Visible)
            Assert.Equal(saved, Describe(Member(ed, "myGfxTemplate")))
            Run(ed, "btnExit_Click", Nothing, EventArgs.Empty)

            ' Play it on the channel: the channel draws it and hands the picture to the engine's bug layer.
            Dim bug As mvplay25Engine.Layer = Engine().Signs(0).Layers(6)
            ' Cleared first so the wait below notices only a picture delivered by this play.
            bug.Current = Nothing
            Run(ui, "PassButtonClick2Preview", 0, 0L)
            Dim t0 As Date = Now
            ' Polls for at most five seconds; DoEvents lets queued window messages run on this
            ' thread meanwhile.
            While bug.Current Is Nothing AndAlso Now < t0.AddSeconds(5)
                Application.DoEvents()
            End While
            ' The null-conditional makes a timeout fail this assertion instead of throwing.
            Assert.Equal("__BITMAP__", bug.Current?.FileName)
            Assert.Equal(sName, CType(Member(ui.ucPlayCntrl(0), "_ForegroundGfxTemplate"), clsGFXTemplate).TemplateName)
            ' The bug is taken off air so later tests find the channel clear.
            ui.ucPlayCntrl(0).Hide_FGBug(True)
        Finally
            tmr.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub PictureFromOutsideTheTemplatesFolder_IsCopiedIn_AndTheSavedTemplateReopensWithIt()
        Dim ui As frmUI = UpWithOneChannel()
        ' The picture is made in the temp folder, outside the media folder, with a random suffix
        ' so runs do not collide.
        Dim sPic As String = Path.Combine(Path.GetTempPath(), "logo_" & Guid.NewGuid.ToString("N").Substring(0, 6) & ".png")
        Using bmp As New Bitmap(64, 32)
            bmp.Save(sPic, Imaging.ImageFormat.Png)
        End Using
        Dim ed As frmTemplate = NewTemplateInEditor(ui)
        Dim seen As New List(Of String)
        ' The file dialog gets the picture path, and every other dialog, the name prompt here,
        ' gets "Logo".
        Dim tmr As Timer = AnswerDialogs(Sub(f) Answer(f, If(f.GetType.Name = "DialogForm", sPic, "Logo")), seen)
        Try
            ' No element is selected, so the picture is added as a new element.
            Member(ed, "lstGfxObjs").SelectedIndex = -1
            Run(ed, "btnAddPic_Click", Nothing, EventArgs.Empty)
            ' The media folder is joined directly with "Templates/", so it is expected to end with
            ' a separator; backslashes are normalised for the comparison.
            Dim sCopy As String = Glob("MediaDir").ToString.Replace("\", "/") & "Templates/" & Path.GetFileName(sPic)
            Assert.True(File.Exists(sCopy))
            Dim el As clsGFXElement = CType(Member(ed, "myGfxTemplate"), clsGFXTemplate).GfxElements.Last
            Assert.Equal(clsGFXElement.ObjTypes.ImageObj, el.GraphicObjType)
            Assert.Equal("Logo", el.GraphicObjName)
            ' (the copy showed no dialog of its own: only the file dialog and the name prompt)
            Assert.Equal({"DialogForm", "Form"}, seen)
            Run(ed, "btnSave_Click", Nothing, EventArgs.Empty)
            Run(ed, "btnExit_Click", Nothing, EventArgs.Empty)

            Run(ui, "EditTemplateToolStripMenuItem_Click", Nothing, EventArgs.Empty)
            ed = CType(Member(ui, "myTemplateEditor"), frmTemplate)
            ' Single also checks that exactly one element is named "Logo" after the reload.
            el = CType(Member(ed, "myGfxTemplate"), clsGFXTemplate).GfxElements.Single(Function(x) x.GraphicObjName = "Logo")
            Assert.Equal(sCopy, el.GraphicObjMediaPath.Replace("\", "/"))
            ' The size comes from the 64x32 picture, not from any value typed in.
            Assert.Equal(New Size(64, 32), el.GraphicObjRectangle.Size)
        Finally
            tmr.Stop()
            ' The editor is closed here too, so a failing assertion does not leave it open.
            Run(ed, "btnExit_Click", Nothing, EventArgs.Empty)
        End Try
    End Sub

    ' An intro video chosen in the editor is copied into the Templates folder, a frame of it is
    ' read and saved beside it, and the template takes both.
    <Fact>
    Public Sub IntroVideo_ChosenInTheEditor_IsSetWithAFrameOfIt()
        Dim ui As frmUI = UpWithOneChannel()
        Dim sClip As String = Path.Combine(Path.GetTempPath(), "intro_" & Guid.NewGuid.ToString("N").Substring(0, 6) & ".mp4")
        MakeClip(sClip, "blue", 2)
        Dim ed As frmTemplate = NewTemplateInEditor(ui)
        ' Every dialog is answered with the clip's path, the file dialog included.
        Dim tmr As Timer = AnswerDialogs(Sub(f) Answer(f, sClip))
        Try
            Run(ed, "btnAddIntroVid_Click", Nothing, EventArgs.Empty)
            Dim tpl As clsGFXTemplate = CType(Member(ed, "myGfxTemplate"), clsGFXTemplate)
            ' The clip is copied into Templates, and the frame is saved there under the clip's
            ' base name with ".png".
            Dim sTemplates As String = Glob("MediaDir").ToString.Replace("\", "/") & "Templates/"
            Assert.Equal(sTemplates & Path.GetFileName(sClip), tpl.BugIntroVideo.Replace("\", "/"))
            Assert.Equal(sTemplates & Path.GetFileNameWithoutExtension(sClip) & ".png", tpl.BugIntroVideoSampleFrame.Replace("\", "/"))
            Using frame As New Bitmap(sTemplates & Path.GetFileNameWithoutExtension(sClip) & ".png")
                ' The centre pixel is read, and the loose thresholds allow for colour drift from
                ' video encoding.
                Dim px As Color = frame.GetPixel(frame.Width \ 2, frame.Height \ 2)
                Assert.True(px.B > 200 AndAlso px.R < 50 AndAlso px.G < 50, px.ToString)
            End Using
        Finally
            tmr.Stop()
            Run(ed, "btnExit_Click", Nothing, EventArgs.Empty)
        End Try
    End Sub

    <Fact>
    Public Sub DataBoundText_ShowsTheLiveField_AndItsRuleHidesItWhenTheConditionFails()
        Dim ui As frmUI = UpWithOneChannel()
        ' The data source is loaded and fed before the editor opens, so the bound field already
        ' has a value when it is added.
        DataSource1()
        Feed("12:00,1,3,2")
        Dim ed As frmTemplate = NewTemplateInEditor(ui)
        Dim tmr As Timer = AnswerDialogs(
            Sub(f)
                If TypeOf f Is diaTemplateRTD Then
                    Dim d As diaTemplateRTD = f
                    ' Index 2 is the field holding "3" in the frame fed above.
                    Member(d, "cbox_Data1").SelectedIndex = 2 ' Home Score
                    Run(d, "btnAddDynamicText", Member(d, "btnAddDynamicText1"), EventArgs.Empty)
                    f.Close()
                ElseIf TypeOf f Is diaGfxRuleEditor Then
                    Dim d As diaGfxRuleEditor = f
                    ' The rule compares field 2 with the user value 2: shown on a match, hidden
                    ' otherwise and on error.
                    Member(d, "tab_DataParamA").SelectedTab = Member(d, "tab_RTD1_A")
                    Member(d, "cbox_Data1_A").SelectedIndex = 2
                    Member(d, "rbtn_User").Checked = True
                    Member(d, "txtUserValue").Text = "2"
                    Member(d, "lstOperators").SelectedItem = "GREATERTHAN"
                    Member(d, "lstTHEN").SelectedItem = "SHOW"
                    Member(d, "lstELSE").SelectedItem = "HIDE"
                    Member(d, "lstError").SelectedItem = "HIDE"
                    Run(d, "btnOK_Click", Nothing, EventArgs.Empty)
                Else
                    ' Any other dialog is confirmed with empty text.
                    Answer(f, "")
                End If
            End Sub)
        Try
            Run(ed, "btnData_Click", Nothing, EventArgs.Empty)
            Dim tpl As clsGFXTemplate = Member(ed, "myGfxTemplate")
            Dim el As clsGFXElement = tpl.GfxElements.Last
            Assert.Equal(clsGFXElement.ObjTypes.RTD1, el.GraphicObjType)
            ' "3" is field 2 of the frame fed at the start.
            Assert.Equal("3", el.GetResolvedText())

            ' The bound text was appended last, so selecting the last row makes the rule editor
            ' act on it.
            Member(ed, "lstGfxObjs").SelectedIndex = tpl.GfxElements.Length - 1
            Run(ed, "EditRulesToolStripMenuItem_Click", Nothing, EventArgs.Empty)
            Assert.Equal("GREATERTHAN", el.Rule.Param_Operator)
            Assert.True(el.CheckRulesVisible(True))      ' 3 > 2: shown
            ' A new frame makes field 2 equal to 1, and the same element object now resolves the
            ' new value.
            Feed("11:59,1,1,2")
            Assert.Equal("1", el.GetResolvedText())
            Assert.False(el.CheckRulesVisible(True))     ' 1 > 2 fails: hidden
        Finally
            tmr.Stop()
            Run(ed, "btnExit_Click", Nothing, EventArgs.Empty)
        End Try
    End Sub

    <Fact>
    Public Sub Rules_EachOperatorGivesThenOnAMatchAndElseOtherwise()
        DataSource1()
        ' Each case below is (operator, value that should match, value that should not) against
        ' field 2 = 3. For example, 3 < 5 matches and 3 < 2 does not; "1>5" spans 3 and "5>9" does
        ' not.
        Feed("12:00,1,3,2") ' field 2 (Home Score) is 3
        Dim cases As New List(Of Tuple(Of String, String, String)) From {
            Tuple.Create("LESSTHAN", "5", "2"), Tuple.Create("LESSTHAN_EQUALTO", "3", "2"),
            Tuple.Create("GREATERTHAN", "2", "3"), Tuple.Create("GREATERTHAN_EQUALTO", "3", "4"),
            Tuple.Create("EQUALTO", "3", "4"), Tuple.Create("NOT_EQUALTO", "4", "3"),
            Tuple.Create("STARTS_WITH", "3", "9"), Tuple.Create("ENDS_WITH", "3", "9"),
            Tuple.Create("NUMBER_SPAN", "1>5", "5>9"), Tuple.Create("SHOW_FRAME_NUMBER", "0", "")}
        For Each c In cases
            For Each sB As String In {c.Item2, c.Item3}
                ' The second value of SHOW_FRAME_NUMBER is empty, so only its matching case runs.
                If sB = "" Then Continue For
                Dim r As New clsGfxRules With {.ParamA_SRC = clsGfxRules.ParamATypes.RTD1, .ParamA_Index = 2,
                    .ParamB_SRC = clsGfxRules.ParamBTypes.UserDefined, .ParamB_UserString = sB, .Param_Operator = c.Item1,
                    .ThenResult = clsGfxRules.ResultActions.SHOW, .ElseResult = clsGfxRules.ResultActions.HIDE}
                ' ra is read after the call, so the rule's result comes back through this
                ' argument.
                Dim ra As clsGfxRules.ResultActions = clsGfxRules.ResultActions.NONE
                r.GetRuleResult(ra)
                ' Is compares references: sB is the very string taken from Item2 or Item3, which
                ' tells the matching pass from the failing one.
                Assert.True(If(sB Is c.Item2, clsGfxRules.ResultActions.SHOW, clsGfxRules.ResultActions.HIDE) = ra, c.Item1 & " " & sB & " gave " & ra.ToString)
            Next
        Next

        ' The CALC_ operators write their result as text.
        For Each c In {Tuple.Create("CALC_SUM", "4", "7"), Tuple.Create("CALC_DIFFERENCE", "1", "2"), Tuple.Create("CALC_PERCENTAGE", "6", "50%"), Tuple.Create("CALC_SUBSTRING", "1", "3")}
            Dim r As New clsGfxRules With {.ParamA_SRC = clsGfxRules.ParamATypes.RTD1, .ParamA_Index = 2,
                .ParamB_SRC = clsGfxRules.ParamBTypes.UserDefined, .ParamB_UserString = c.Item2, .Param_Operator = c.Item1}
            ' Only ReturnTextValue is checked here, so the action argument stays NONE.
            r.GetRuleResult(clsGfxRules.ResultActions.NONE)
            Assert.True(c.Item3 = r.ReturnTextValue, c.Item1 & " gave " & r.ReturnTextValue)
        Next

        ' No operator, an unknown one, or a field the source lacks: the error result.
        For Each r In {New clsGfxRules With {.ParamA_SRC = clsGfxRules.ParamATypes.RTD1, .ParamA_Index = 2, .ParamB_SRC = clsGfxRules.ParamBTypes.UserDefined, .ParamB_UserString = "3"},
                       New clsGfxRules With {.ParamA_SRC = clsGfxRules.ParamATypes.RTD1, .ParamA_Index = 2, .ParamB_SRC = clsGfxRules.ParamBTypes.UserDefined, .ParamB_UserString = "3", .Param_Operator = "BIGGER"},
                       New clsGfxRules With {.ParamA_SRC = clsGfxRules.ParamATypes.RTD1, .ParamA_Index = 40, .ParamB_SRC = clsGfxRules.ParamBTypes.UserDefined, .ParamB_UserString = "3", .Param_Operator = "EQUALTO"}}
            ' Then and Else are both SHOW, so HIDE can only come from the error result; field 40
            ' lies past the four fields fed.
            r.ThenResult = clsGfxRules.ResultActions.SHOW : r.ElseResult = clsGfxRules.ResultActions.SHOW : r.ErrorResult = clsGfxRules.ResultActions.HIDE
            Dim ra As clsGfxRules.ResultActions = clsGfxRules.ResultActions.NONE
            r.GetRuleResult(ra)
            Assert.Equal(clsGfxRules.ResultActions.HIDE, ra)
        Next
    End Sub

    <Fact>
    Public Sub WebVariableText_FollowsTheVariableSetThroughTheRegistryWatcher()
        Dim ui As frmUI = UpWithOneChannel()
        Dim watcher As Object = Member(ui, "UcRegKeyWatcher1")
        ' The variable is set before the editor opens, so binding it finds "Hello" already there.
        watcher.SetVariable("5", "Hello", "Greeting")
        Dim ed As frmTemplate = NewTemplateInEditor(ui)
        Dim tmr As Timer = AnswerDialogs(
            Sub(f)
                If TypeOf f Is diaTemplateRTD Then
                    ' Index 5 in the user-variable list matches the variable number "5" set above.
                    Member(f, "cbox_UsrVbls").SelectedIndex = 5
                    Run(f, "btnAddUsrVBL_Click", Nothing, EventArgs.Empty)
                    f.Close()
                Else
                    Answer(f, "")
                End If
            End Sub)
        Try
            Run(ed, "btnData_Click", Nothing, EventArgs.Empty)
            Dim el As clsGFXElement = CType(Member(ed, "myGfxTemplate"), clsGFXTemplate).GfxElements.Last
            Assert.Equal(clsGFXElement.ObjTypes.WebVariable, el.GraphicObjType)
            ' Trimmed because only the variable's value is compared, not any padding around it.
            Assert.Equal("Hello", el.GetResolvedText().Trim)
            ' The same element follows the new value without being rebound.
            watcher.SetVariable("5", "Goodbye", "Greeting")
            Assert.Equal("Goodbye", el.GetResolvedText().Trim)
        Finally
            tmr.Stop()
            Run(ed, "btnExit_Click", Nothing, EventArgs.Empty)
        End Try
    End Sub

    <Fact>
    Public Sub Countdown_ReachesZero_AndTheSoccerClockHoldsThere()
        Dim cd As New clsCountdownTimer With {.StartTime = 150, .AutoReset = False}
        Dim fired As New Threading.ManualResetEventSlim
        AddHandler cd.TimeElapsed, Sub() fired.Set()
        Assert.Equal(150.0, cd.RemainingTime)
        cd.Start()
        ' The event fires on another thread, so the test waits on a reset event, bounded at three
        ' seconds.
        Assert.True(fired.Wait(3000))
        Assert.Equal(0.0, cd.RemainingTime)
        cd.Dispose()

        Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\Launchpad\\Vir_Soccer")
        key.SetValue("H_Score", "2") : key.SetValue("G_Score", "1")
        ' The clock runs downward from 00:01; the keys are written before the board is made.
        key.SetValue("ClockRunning", "TRUE") : key.SetValue("ClockIncrease", "FALSE") : key.SetValue("ClockValue", "00:01")
        Dim board As New clsVirScrBrd_Soccer
        Dim fields As String() = Nothing
        AddHandler board.DataReady, Sub(f As String()) fields = f
        board._Tick()
        ' Fields 0, 5 and 11 are the home score, the guest score and the clock. One tick takes
        ' 00:01 to 00:00.
        Assert.Equal({"2", "1", "00:00"}, {fields(0), fields(5), fields(11)})
        ' A second tick holds the clock at 00:00 instead of going below zero.
        board._Tick()
        Assert.Equal("00:00", fields(11))
    End Sub

    <Fact>
    Public Sub SoccerClock_InTheSecondHalf_CountsOnPastAnHour()
        Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\Launchpad\\Vir_Soccer")
        ' Counting up from 75:30, so the minutes must go past 60 without wrapping.
        key.SetValue("ClockRunning", "TRUE") : key.SetValue("ClockIncrease", "TRUE") : key.SetValue("ClockValue", "75:30")
        Dim board As New clsVirScrBrd_Soccer
        Dim fields As String() = Nothing
        AddHandler board.DataReady, Sub(f As String()) fields = f
        board._Tick()
        Assert.Equal("75:31", fields(11))
    End Sub

    <Fact>
    Public Sub PieChart_DrawsEachSliceItsShareOfTheCircle_AndTheRestBlack()
        ' A 100x100 chart centred at (50,50). Red's 25% sweeps 0 to 90 degrees clockwise from 3
        ' o'clock, and blue's 50% sweeps 90 to 270, so the three pixels sit at 45, 180 and 315
        ' degrees.
        Dim chart As New clsPieChart.PieChart With {.ChartSize = New Rectangle(0, 0, 100, 100)}
        Dim slices As clsPieChart.Slice() = {New clsPieChart.Slice With {.SliceValuePercentage = 25, .SliceColor = Color.Red},
                                             New clsPieChart.Slice With {.SliceValuePercentage = 50, .SliceColor = Color.Blue}}
        Using bmp As Bitmap = New clsPieChart().GenerateChart(slices, chart)
            ' Angles sweep clockwise from 3 o'clock: lower right red, the left half blue, upper right black.
            Assert.Equal(Color.Red.ToArgb, bmp.GetPixel(75, 75).ToArgb)
            Assert.Equal(Color.Blue.ToArgb, bmp.GetPixel(25, 50).ToArgb)
            Assert.Equal(Color.Black.ToArgb, bmp.GetPixel(75, 25).ToArgb)
        End Using
    End Sub

    <Fact>
    Public Sub AnimatedPngOptions_FromTheEditor_AreKeptOnTheAnimation()
        Dim ui As frmUI = UpWithOneChannel()
        Dim sDir As String = Glob("MediaDir").ToString.Replace("\", "/") & "Templates/"
        Directory.CreateDirectory(sDir)
        ' A blank 40x20 PNG inside Templates stands in for the animation's media.
        Dim sPng As String = sDir & "anim.png"
        Using bmp As New Bitmap(40, 20)
            bmp.Save(sPng, Imaging.ImageFormat.Png)
        End Using
        ' A saved template holding an animation, on button 2.
        Dim tpl As New clsGFXTemplate
        tpl.GfxElements = {New clsGFXElement With {.GraphicObjName = "anim", .GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF, .GraphicObjMediaPath = sPng,
                                                   .GraphicObjRectangle = New Rectangle(10, 10, 40, 20), .GraphicObjLocation = New Point(10, 10)}}
        Dim sTpl As String = sDir & "anim.tmp"
        Assert.True(CBool(Glob("SerializeXmlData", sTpl, tpl)))
        ' Button 2 is pointed at the saved template and made the selected button, so the edit
        ' handler opens it.
        Dim btn As clsMediaButton = Glob("glob_ButtonPage").MediaButtons(2)
        btn.SRC_Type = clsMediaButton.SRCTypes.Template : btn.SRC_Path = sTpl : btn.VideoDestination = "MAIN"
        SetField(ui, "iSelectedButtonTagNumber", 2)
        Dim tmr As Timer = AnswerDialogs(
            Sub(f)
                If TypeOf f Is diaAPNG_Options Then
                    ' The options dialog ticks loop and keep-open, then confirms through its OK
                    ' handler.
                    Member(f, "chkLoop").Checked = True
                    Member(f, "chkKeepOpen").Checked = True
                    Run(f, "OK_Button_Click_1", Nothing, EventArgs.Empty)
                Else
                    Answer(f, "")
                End If
            End Sub)
        Dim ed As frmTemplate = Nothing
        Try
            Run(ui, "EditTemplateToolStripMenuItem_Click", Nothing, EventArgs.Empty)
            ed = CType(Member(ui, "myTemplateEditor"), frmTemplate)
            Dim els As clsGFXElement() = CType(Member(ed, "myGfxTemplate"), clsGFXTemplate).GfxElements
            ' The animation is found by its type rather than by position.
            Dim i As Integer = Array.FindIndex(els, Function(x) x.GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF)
            Member(ed, "lstGfxObjs").SelectedIndex = i
            Run(ed, "AnimatedPNGOptionsToolStripMenuItem_Click", Nothing, EventArgs.Empty)
            Assert.True(els(i).Gif_Animatior.LoopGif)
            Assert.True(els(i).Gif_Animatior.KeepOpenAtEnd)
            Assert.True(els(i).Gif_Animatior.AutoStart)
        Finally
            tmr.Stop()
            ' ed stays Nothing if opening the editor failed, so exit is only called on a real
            ' editor.
            If ed IsNot Nothing Then Run(ed, "btnExit_Click", Nothing, EventArgs.Empty)
        End Try
    End Sub

    <Fact>
    Public Sub HomeHeadshots_EditedFromTheMainWindow_LinkAPictureToThePlayerAndAreSaved()
        Dim ui As frmUI = UpWithOneChannel()
        Dim stats As ucStatCrew = Member(ui, "UcStatCrew1")
        Dim roster As List(Of String) = Member(stats, "HomeRoster")
        roster.Clear()
        ' The roster is replaced by two known names so "Jones" can be selected in the editor.
        roster.AddRange({"Adams", "Jones"})
        Dim sPic As String = Path.Combine(Path.GetTempPath(), "jones_" & Guid.NewGuid.ToString("N").Substring(0, 6) & ".png")
        Using bmp As New Bitmap(30, 40)
            bmp.Save(sPic, Imaging.ImageFormat.Png)
        End Using
        Dim bEditing As Boolean = False
        Dim tmr As Timer = AnswerDialogs(
            Sub(f)
                If TypeOf f Is diaHeadshotEditor Then
                    ' The flag makes the editor's steps be queued only once, however often the
                    ' handler sees the editor open.
                    If bEditing Then Return
                    bEditing = True
                    ' (run from the editor's own loop, so the file dialog it opens is answered too)
                    f.BeginInvoke(New MethodInvoker(
                        Sub()
                            Member(f, "lstRoster").SelectedItem = "Jones"
                            Run(f, "btnChangeHeadshotImage_Click", Nothing, EventArgs.Empty)
                            Run(f, "OK_Button_Click_1", Nothing, EventArgs.Empty)
                        End Sub))
                Else
                    ' Every other dialog, the file dialog for the picture included, gets the
                    ' picture path.
                    Answer(f, sPic)
                End If
            End Sub)
        Try
            Run(ui, "EditHomeHeadshotsToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        Finally
            tmr.Stop()
        End Try
        Dim heads As clsStatCrewRoster = Member(stats, "clsHomeHeads")
        Dim jones As clsStatCrewRoster.Players = heads._players.Single(Function(x) x.PlayerName = "Jones")
        ' The stored path ends with the picture's file name, and the file exists there.
        Assert.EndsWith(Path.GetFileName(sPic), jones.HeadshotImagePath)
        Assert.True(File.Exists(jones.HeadshotImagePath))
        Dim sSaved As String = File.ReadAllText(Glob("MediaDir").ToString.Replace("\", "/") & "headshots/hometeamheads.hds")
        ' The saved headshot file must hold the same path the player now carries.
        Assert.Contains(jones.HeadshotImagePath, sSaved)
    End Sub

    <Fact>
    Public Sub DaytimeBrightnessAndColour_EditedFromTheMainWindow_ReachTheOutput()
        Dim ui As frmUI = UpWithOneChannel()
        Dim tmr As Timer = AnswerDialogs(
            Sub(f)
                If TypeOf f Is diaBrightnessColor Then
                    Member(f, "lstCanvases").SelectedIndex = 0
                    ' Brightness 50 and red 200 are set for the first canvas in the list.
                    Member(f, "cboxBright").SelectedItem = "50"
                    Member(f, "txtRed").Text = "200"
                    Run(f, "OK_Button_Click_1", Nothing, EventArgs.Empty)
                Else
                    Answer(f, "")
                End If
            End Sub)
        Try
            Run(ui, "tsEditDaytimeProfile_Click", Nothing, EventArgs.Empty)
        Finally
            tmr.Stop()
        End Try
        Dim bc As clsBrightessColor = Glob("glob_BrightnessColorsettings").clsBC(0)
        Assert.Equal(50.0F, bc.sDayBrightnessPercentage)
        Assert.Equal(200, Color.FromArgb(bc.clrDayColorCorrection_ARGB).R)
        ' 50% reaches the sign as 0.5, compared to three decimal places; red 200 becomes the first
        ' byte of the colour mask.
        Assert.Equal(0.5F, Engine().Signs(0).Brightness, 3)
        Assert.Equal(CByte(200), Engine().Signs(0).ColorMask(0))
    End Sub

    <Fact>
    Public Sub ButtonSubscribedToADataEvent_PlaysItsTemplateWhenTheEventComes()
        Dim ui As frmUI = UpWithOneChannel()
        DataSource1()
        Feed("12:00,1,3,2")
        Dim sName As String = "sub" & Guid.NewGuid.ToString("N").Substring(0, 6)
        Dim sTpl As String = Glob("MediaDir").ToString.Replace("\", "/") & sName & ".tmp"
        Dim tpl As New clsGFXTemplate
        tpl.GfxElements = {New clsGFXElement With {.GraphicObjName = "t", .GraphicObjText = "GOAL", .GraphicObjType = clsGFXElement.ObjTypes.TextObj,
                                                   .GraphicObjFont = New clsGFXElement.clsFont With {.FontFamilyName = "Times New Roman", .FontSize = 14},
                                                   .GraphicObjRectangle = New Rectangle(10, 10, 200, 50), .GraphicObjLocation = New Point(10, 10)}}
        Assert.True(CBool(Glob("SerializeXmlData", sTpl, tpl)))
        Dim btn As clsMediaButton = Glob("glob_ButtonPage").MediaButtons(3)
        ' Button 3 plays on the foreground, since the check below reads the foreground template.
        btn.SRC_Type = clsMediaButton.SRCTypes.Template : btn.SRC_Path = sTpl : btn.VideoDestination = "MAIN" : btn.ShowOnBackgroundLayer = False
        SetField(ui, "iSelectedButtonTagNumber", 3)
        Dim tmr As Timer = AnswerDialogs(
            Sub(f)
                If TypeOf f Is diaRTDSubscribe Then
                    ' The subscription is chosen by its event name, which is then stored on the
                    ' button.
                    Member(f, "cbox_Data1").SelectedItem = "Home Score Change"
                    Run(f, "OK_Button_Click", Nothing, EventArgs.Empty)
                Else
                    Answer(f, "")
                End If
            End Sub)
        Try
            Run(ui, "tsAddSubscription_Click", Nothing, EventArgs.Empty)
        Finally
            tmr.Stop()
        End Try
        Assert.Equal("Home Score Change", Glob("glob_ButtonPage").MediaButtons(3).RTD1_Subscription)

        ' (the main window is not shown here: its handle is made, as showing it would, for the posted events)
        Assert.NotEqual(IntPtr.Zero, Member(ui, "UcExternalData1").Handle)
        ' Field 2 goes from 3 to 4, a change of the home score, which is the event button 3 is
        ' subscribed to.
        Feed("12:00,1,4,2") ' the home team scores
        Dim t0 As Date = Now
        ' Polls for at most five seconds, pumping messages, until the foreground template is the
        ' one just saved.
        While Member(ui.ucPlayCntrl(0), "_ForegroundGfxTemplate")?.TemplateName <> sName AndAlso Now < t0.AddSeconds(5)
            Application.DoEvents()
        End While
        Assert.Equal(sName, Member(ui.ucPlayCntrl(0), "_ForegroundGfxTemplate")?.TemplateName)
        ' Back as the other tests find it: the bug off air, no subscription, no window handle.
        ui.ucPlayCntrl(0).Hide_FGBug(True)
        Glob("glob_ButtonPage").MediaButtons(3).RTD1_Subscription = ""
        ' The handle made for this test is destroyed so later tests find none.
        Run(ui, "DestroyHandle")
    End Sub

    ' A saved template of three texts opened in the editor, button 4.
    Private Shared Function ThreeTextsInEditor(ByVal ui As frmUI, ByRef tmr As Timer) As frmTemplate
        ' A randomly named template file in the media folder, so repeated runs do not reuse an old
        ' one.
        Dim sTpl As String = Glob("MediaDir").ToString.Replace("\", "/") & "three" & Guid.NewGuid.ToString("N").Substring(0, 6) & ".tmp"
        Dim tpl As New clsGFXTemplate
        ' Texts "A", "B" and "C" are stacked 60 pixels apart, at y = 10, 70 and 130, each 200x50.
        tpl.GfxElements = {"A", "B", "C"}.Select(Function(s, i) New clsGFXElement With {.GraphicObjName = s, .GraphicObjText = s, .GraphicObjType = clsGFXElement.ObjTypes.TextObj,
                                                   .GraphicObjFont = New clsGFXElement.clsFont With {.FontFamilyName = "Times New Roman", .FontSize = 14},
                                                   .GraphicObjRectangle = New Rectangle(10, 10 + 60 * i, 200, 50), .GraphicObjLocation = New Point(10, 10 + 60 * i)}).ToArray
        Assert.True(CBool(Glob("SerializeXmlData", sTpl, tpl)))
        Dim btn As clsMediaButton = Glob("glob_ButtonPage").MediaButtons(4)
        btn.SRC_Type = clsMediaButton.SRCTypes.Template : btn.SRC_Path = sTpl : btn.VideoDestination = "MAIN"
        SetField(ui, "iSelectedButtonTagNumber", 4)
        ' tmr is ByRef so the caller can stop it; every dialog is answered with empty text.
        tmr = AnswerDialogs(Sub(f) Answer(f, ""))
        Run(ui, "EditTemplateToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        ' The editor is left open; callers close it with its exit handler.
        Return CType(Member(ui, "myTemplateEditor"), frmTemplate)
    End Function

    ' After two elements were selected together, selecting one again lets its properties be updated.
    <Fact>
    Public Sub UpdateButton_AfterAMultipleSelection_IsOnAgainForOneElement()
        Dim tmr As Timer = Nothing
        Dim ed As frmTemplate = ThreeTextsInEditor(UpWithOneChannel(), tmr)
        Try
            Dim dgv As DataGridView = CType(Member(ed, "dgvGfxObjs"), DataGridView)
            ' With two rows selected the update button is off, because properties apply to one
            ' element only.
            dgv.Rows(0).Selected = True
            dgv.Rows(1).Selected = True
            Assert.False(CType(Member(ed, "btnUpdateGfxObj"), Button).Enabled)
            dgv.ClearSelection()
            ' Selecting one row again turns it back on.
            dgv.Rows(1).Selected = True
            Assert.True(CType(Member(ed, "btnUpdateGfxObj"), Button).Enabled)
        Finally
            tmr.Stop()
            Run(ed, "btnExit_Click", Nothing, EventArgs.Empty)
        End Try
    End Sub

    ' In a lock mode, dragging the size bar up and back down gives the element its size back.
    <Fact>
    Public Sub SizeBar_InALockMode_DraggedUpAndBack_GivesTheElementItsHeightBack()
        Dim tmr As Timer = Nothing
        Dim ed As frmTemplate = ThreeTextsInEditor(UpWithOneChannel(), tmr)
        Try
            Dim tpl As clsGFXTemplate = Member(ed, "myGfxTemplate")
            Dim i As Integer = tpl.GfxElements.Length - 1
            Dim dgv As DataGridView = CType(Member(ed, "dgvGfxObjs"), DataGridView)
            dgv.ClearSelection()
            ' The last text is selected alone, so the size bar acts on that one element.
            dgv.Rows(i).Selected = True
            ' The lock mode is chosen before the start height and bar value are taken.
            CType(Member(ed, "cbox_Aspect"), ComboBox).SelectedItem = "Lock to 4:3"
            Dim h0 As Integer = tpl.GfxElements(i).GraphicObjRectangle.Height
            Dim bar As HScrollBar = Member(ed, "hscrlImgSize")
            Dim v0 As Integer = bar.Value
            ' (as the bar scrolls: the Scroll event with the new value, then the value set)
            Run(ed, "hscrlImgSize_Scroll", bar, New ScrollEventArgs(ScrollEventType.ThumbTrack, v0 + 10))
            bar.Value = v0 + 10
            Assert.Equal(h0 + 10, tpl.GfxElements(i).GraphicObjRectangle.Height)
            Run(ed, "hscrlImgSize_Scroll", bar, New ScrollEventArgs(ScrollEventType.ThumbTrack, v0))
            bar.Value = v0
            Assert.Equal(h0, tpl.GfxElements(i).GraphicObjRectangle.Height)
        Finally
            tmr.Stop()
            Run(ed, "btnExit_Click", Nothing, EventArgs.Empty)
        End Try
    End Sub

End Class
