Imports System.Collections.Generic
Imports System.Drawing
Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports IxmeVik

' Templates and graphics (issue 15): from the main window's handlers through the template
' editor to a saved template that plays on a channel; graphic rules; data bound to templates.
Public Class TemplateTests

    ' The main window behind the licence check with one channel, "Main", as MainWindowTests brings it up.
    Private Shared Function UpWithOneChannel() As frmUI
        Dim ui As frmUI = MainWindow()
        If ui.ucPlayCntrl IsNot Nothing AndAlso ui.ucPlayCntrl.Length > 0 AndAlso Engine().Signs.Count > 0 AndAlso Engine().Signs(0).Layers.Count > 6 Then Return ui
        Engine().Signs.Clear() ' (signs other tests added by hand, without the layout's layers)
        Dim sDir As String = NewContentDir()
        Dim lay As New cls3DDisplayLayout With {.SurfaceName = "Main", .SurfaceSize = New Size(1920, 1080), .RenderToOutput = "NDI 1"}
        Dim con As New cls3DLayoutContainer
        con.Layouts = {lay}
        Glob("SerializeXmlData", Path.Combine(sDir, "DisplayLayouts", "3DLayout.dlt"), con)
        Run(ui, "setMediaDir")
        Run(ui, "BuildSubFolders", Glob("MediaDir"))
        Glob("Read_OutputSettings")
        Glob("glob_OutputSettings").NDI_1_Enabled = True
        Glob("glob_OutputSettings").NDI_1_CurrentFormat = 0
        Run(ui, "ReadLayoutToLayoutContainer", "")
        Run(ui, "SetupOutputForEachLayout")
        Run(ui, "CreateDisplayClasses", Glob("tmpLOCntnr"))
        Run(ui, "setup_UI")
        Run(ui, "Create_ucPlayCtrl_UI", Glob("tmpLOCntnr"))
        Run(ui, "Setup_4_AddUCMediaBtns_NEW")
        Run(ui, "InstanceCLSButtons")
        Return ui
    End Function

    ' Types the text into an input box (or any dialog with one text box) and presses its OK.
    Private Shared Sub Answer(ByVal f As Form, ByVal sText As String)
        Dim tb As TextBox = AllControls(f).OfType(Of TextBox).FirstOrDefault
        If tb IsNot Nothing Then tb.Text = sText
        f.DialogResult = DialogResult.OK
        f.Close()
    End Sub

    Private Shared Sub SetField(ByVal obj As Object, ByVal sName As String, ByVal value As Object)
        obj.GetType().InvokeMember(sName, Reflection.BindingFlags.SetField Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance, Nothing, obj, {value})
    End Sub

    ' The template's elements with the properties the editor sets, one line each.
    Private Shared Function Describe(ByVal tpl As clsGFXTemplate) As String
        Return String.Join(vbLf, tpl.GfxElements.Select(Function(g) String.Join("|", g.GraphicObjType, g.GraphicObjName, g.GraphicObjText, g.GraphicObjLocation, g.GraphicObjRectangle, g.GraphicObjTextColor, g.ShowDropShadow, g.TextAlignment, g.GraphicObjFont.FontFamilyName, g.GraphicObjFont.FontSize, g.Visible)))
    End Function

    Private Shared Function AllControls(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    <Fact>
    Public Sub CreateTemplate_AddMoveResizeDeleteSave_ThenReopenAndPlayOnTheChannel()
        Dim ui As frmUI = UpWithOneChannel()
        Dim sName As String = "tpl" & Guid.NewGuid.ToString("N").Substring(0, 6)
        Dim sAnswer As String = sName
        Dim seen As New List(Of String)
        Dim tmr As Timer = AnswerDialogs(Sub(f) Answer(f, sAnswer), seen)
        Dim ed As frmTemplate = Nothing
        SetField(ui, "iSelectedButtonTagNumber", 0)
        Try
            Run(ui, "CreateTemplateToolStripMenuItem_Click", Nothing, EventArgs.Empty)
            ed = CType(Member(ui, "myTemplateEditor"), frmTemplate)
            Assert.True(ed.Visible)
            Assert.Equal(sName, Member(ed, "myTemplateNameNoExtention"))
            Dim lst As Object = Member(ed, "lstGfxObjs")

            sAnswer = "Title"
            Run(ed, "btnAddTxt_Click", Nothing, EventArgs.Empty)
            Dim tpl As clsGFXTemplate = Member(ed, "myGfxTemplate")
            Dim iText As Integer = tpl.GfxElements.Length - 1
            Assert.Equal("Title", tpl.GfxElements(iText).GraphicObjText)
            CType(Member(ed, "dgvGfxObjs"), DataGridView).ClearSelection()
            sAnswer = "Extra"
            Run(ed, "btnAddTxt_Click", Nothing, EventArgs.Empty)
            tpl = Member(ed, "myGfxTemplate")
            Dim nWithExtra As Integer = tpl.GfxElements.Length

            ' Drag the text 100 to the right and 50 down, then give it a new size.
            lst.SelectedIndex = iText
            Dim el As clsGFXElement = tpl.GfxElements(iText)
            Dim p0 As Point = el.GraphicObjLocation
            Dim pnl As Control = Member(ed, "pnl_Child")
            Dim z As Double = CType(Member(pnl, "ZoomPercent"), Double) / 100
            Dim pDown As New Point(CInt((p0.X + el.GraphicObjRectangle.Width / 2) * z), CInt((p0.Y + el.GraphicObjRectangle.Height / 2) * z))
            Run(ed, "pnl_Child_MouseDown", pnl, New MouseEventArgs(MouseButtons.Left, 1, pDown.X, pDown.Y, 0))
            Run(ed, "pnl_Child_HandleMouseMove", New MouseEventArgs(MouseButtons.Left, 0, pDown.X + CInt(100 * z), pDown.Y + CInt(50 * z), 0))
            Run(ed, "pnl_Child_MouseUp", pnl, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            ' (the editor shows the canvas zoomed: a pointer step is a few canvas pixels)
            Assert.InRange(tpl.GfxElements(iText).GraphicObjLocation.X, p0.X + 96, p0.X + 104)
            Assert.InRange(tpl.GfxElements(iText).GraphicObjLocation.Y, p0.Y + 46, p0.Y + 54)

            ' Resize it from its bottom right handle, 40 wider.
            el = tpl.GfxElements(iText)
            Dim r0 As Rectangle = el.GraphicObjRectangle
            pDown = New Point(CInt((el.GraphicObjLocation.X + r0.Width) * z), CInt((el.GraphicObjLocation.Y + r0.Height) * z))
            Run(ed, "pnl_Child_MouseDown", pnl, New MouseEventArgs(MouseButtons.Left, 1, pDown.X, pDown.Y, 0))
            Run(ed, "pnl_Child_HandleMouseMove", New MouseEventArgs(MouseButtons.Left, 0, pDown.X + CInt(40 * z), pDown.Y, 0))
            Run(ed, "pnl_Child_MouseUp", pnl, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            Assert.InRange(tpl.GfxElements(iText).GraphicObjRectangle.Width, r0.Width + 36, r0.Width + 44)

            ' Delete the other text.
            lst.SelectedIndex = nWithExtra - 1
            Run(ed, "DeleteToolStripMenuItem_Click", Nothing, EventArgs.Empty)
            tpl = Member(ed, "myGfxTemplate")
            Assert.Equal(nWithExtra - 1, tpl.GfxElements.Length)

            ' Set its text and properties.
            lst.SelectedIndex = iText
            CType(Member(ed, "txtTextValue"), TextBox).Text = "Score 1-0"
            CType(Member(ed, "picTextColor"), PictureBox).BackColor = Color.Red
            CType(Member(ed, "chkDropShadow"), CheckBox).Checked = True
            Run(ed, "btnUpdateGfxObj_Click", Nothing, EventArgs.Empty)
            Dim saved As String = Describe(tpl)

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
            bug.Current = Nothing
            Run(ui, "PassButtonClick2Preview", 0, 0L)
            Dim t0 As Date = Now
            While bug.Current Is Nothing AndAlso Now < t0.AddSeconds(5)
                Application.DoEvents()
            End While
            Assert.Equal("__BITMAP__", bug.Current?.FileName)
            Assert.Equal(sName, CType(Member(ui.ucPlayCntrl(0), "_ForegroundGfxTemplate"), clsGFXTemplate).TemplateName)
        Finally
            tmr.Stop()
        End Try
    End Sub

End Class
