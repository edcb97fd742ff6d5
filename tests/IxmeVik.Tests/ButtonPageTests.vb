Imports IxmeVik

' Button pages from the main window's own menu handlers, behind the licence check.
Public Class ButtonPageTests

    ' The steps frmUI's Load runs after the licence check, once per test run.
    Friend Shared Function UpWindow() As frmUI
        Dim ui As frmUI = MainWindow()
        If ui.ucPlayCntrl Is Nothing OrElse ui.ucPlayCntrl.Length = 0 Then
            Dim sDir As String = NewContentDir()
            Dim con As New cls3DLayoutContainer
            con.Layouts = {New cls3DDisplayLayout With {.SurfaceName = "Main", .SurfaceSize = New Size(1920, 1080), .RenderToOutput = "NDI 1"}}
            Glob("SerializeXmlData", Path.Combine(sDir, "DisplayLayouts", "3DLayout.dlt"), con)
            Run(ui, "setMediaDir")
            Run(ui, "BuildSubFolders", Glob("MediaDir"))
            Glob("Read_OutputSettings")
            Run(ui, "ReadLayoutToLayoutContainer", "")
            Run(ui, "SetupOutputForEachLayout")
            Run(ui, "CreateDisplayClasses", Glob("tmpLOCntnr"))
            Run(ui, "setup_UI")
            Run(ui, "Create_ucPlayCtrl_UI", Glob("tmpLOCntnr"))
        End If
        If Not ui.Controls.Find("Panel1", True)(0).Controls.OfType(Of ucMediaBtn).Any Then Run(ui, "Setup_4_AddUCMediaBtns_NEW")
        Run(ui, "InstanceCLSButtons")
        Return ui
    End Function

    ' Runs a handler while dialogs are answered; returns the names of the dialogs seen.
    Friend Shared Function Answered(ByVal act As Action, ByVal answer As Action(Of Form)) As List(Of String)
        Dim seen As New List(Of String)
        Dim tmr As Timer = AnswerDialogs(answer, seen)
        Try
            act()
        Finally
            tmr.Stop()
        End Try
        Return seen
    End Function

    ' Answers an InputBox (or a message box with a text field) with the text and OK.
    Friend Shared Sub TypeAndOK(ByVal f As Form, ByVal sText As String)
        For Each t As TextBox In AllControls(f).OfType(Of TextBox)
            If t.Visible Then t.Text = sText
        Next
        f.DialogResult = DialogResult.OK
        f.Close()
    End Sub

    Friend Shared Function AllControls(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    ' A small image in the content folder.
    Friend Shared Function BlankImage(ByVal sName As String) As String
        Dim sPath As String = Path.Combine(CStr(Glob("MediaDir")).Replace("\", "/"), sName)
        Using bmp As New Bitmap(64, 36)
            bmp.Save(sPath, Imaging.ImageFormat.Png)
        End Using
        Return sPath
    End Function

    Friend Shared Function Page() As Object
        Return Glob("glob_ButtonPage")
    End Function

    <Fact>
    Public Sub SaveAs_ThenOpen_GivesTheSameButtonsAndTabNames()
        Dim ui As frmUI = UpWindow()
        Dim sPic As String = BlankImage("pic3.png")
        Page().MediaButtons(3).SRC_Type = clsMediaButton.SRCTypes.Image
        Page().MediaButtons(3).SRC_Path = sPic
        Page().MediaButtons(3).ThumbnailPath = sPic
        Page().MediaButtons(3).ButtonDescription = "three"
        CType(ui.Controls.Find("rbtnTab2", True)(0), RadioButton).Text = "Second"
        Dim sName As String = "pg" & Guid.NewGuid.ToString("N").Substring(0, 6)

        Answered(Sub() Run(ui, "SaveButtonPageAsToolStripMenuItem_Click", Nothing, EventArgs.Empty), Sub(f) TypeAndOK(f, sName))
        Dim sFile As String = Path.Combine(CStr(Glob("MediaDir")).Replace("\", "/"), "ButtonPages", sName & ".btn")
        Assert.True(File.Exists(sFile))
        Assert.Equal(sName, Page().ButtonPageName)

        ' A fresh page, then the saved one opened through the file picker (which closes by
        ' itself when it lists one page only).
        File.Copy(sFile, Path.Combine(Path.GetDirectoryName(sFile), "other" & sName & ".btn"))
        Run(ui, "InstanceCLSButtons")
        CType(ui.Controls.Find("rbtnTab2", True)(0), RadioButton).Text = "x"
        Dim seen As List(Of String) = Answered(Sub() Run(ui, "OpenButtonPageToolStripMenuItem_Click", Nothing, EventArgs.Empty),
            Sub(f)
                Dim dgv As DataGridView = CType(Member(f, "dgvFileList"), DataGridView)
                Dim row As DataGridViewRow = dgv.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("ColFile").Value) = sName & ".btn")
                dgv.CurrentCell = row.Cells(0)
                CType(Member(f, "OK_Button"), Button).PerformClick()
            End Sub)
        Assert.Contains("diaExistTmpAudio", seen)
        Assert.Equal(clsMediaButton.SRCTypes.Image, Page().MediaButtons(3).SRC_Type)
        Assert.Equal(sPic, Page().MediaButtons(3).SRC_Path)
        Assert.Equal("three", Page().MediaButtons(3).ButtonDescription)
        Assert.Equal("Second", CType(ui.Controls.Find("rbtnTab2", True)(0), RadioButton).Text)
        Assert.Equal(sName, ui.Text)
    End Sub

End Class
