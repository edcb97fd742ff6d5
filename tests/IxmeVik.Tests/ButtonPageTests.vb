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
        Dim sPath As String = Path.Combine(CStr(Glob("MediaDir")).Replace("\", "/").TrimEnd("/"c), sName)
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

    Friend Shared Function PagesDir() As String
        Return Path.Combine(CStr(Glob("MediaDir")).Replace("\", "/"), "ButtonPages")
    End Function

    ' Saves the page under a new name through Save As; returns the file.
    Friend Shared Function SavedAs(ByVal ui As frmUI) As String
        Dim sName As String = "pg" & Guid.NewGuid.ToString("N").Substring(0, 6)
        Answered(Sub() Run(ui, "SaveButtonPageAsToolStripMenuItem_Click", Nothing, EventArgs.Empty), Sub(f) TypeAndOK(f, sName))
        Return Path.Combine(PagesDir(), sName & ".btn")
    End Function

    ' Picks the named page in the page picker and presses OK.
    Friend Shared Sub PickPage(ByVal f As Form, ByVal sFile As String)
        Dim dgv As DataGridView = CType(Member(f, "dgvFileList"), DataGridView)
        dgv.CurrentCell = dgv.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("ColFile").Value) = Path.GetFileName(sFile)).Cells(0)
        CType(Member(f, "OK_Button"), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub Save_UnderCurrentName_KeepsTheOldFileAsABackupCopy()
        Dim ui As frmUI = UpWindow()
        Dim sFile As String = SavedAs(ui)
        Dim sOld As String = File.ReadAllText(sFile)
        Page().MediaButtons(1).ButtonDescription = "changed"

        Dim seen As List(Of String) = Answered(Sub() Run(ui, "SaveButtonsToolStripMenuItem_Click", Nothing, EventArgs.Empty), Nothing)

        Assert.Empty(seen)
        Assert.Contains("changed", File.ReadAllText(sFile))
        Dim backups As String() = Directory.GetFiles(PagesDir(), Path.GetFileNameWithoutExtension(sFile) & ".*").Where(Function(x) Not x.EndsWith(".btn")).ToArray
        Assert.Single(backups)
        Assert.Equal(sOld, File.ReadAllText(backups(0)))
    End Sub

    ' Load's purge of page archives: one older than a year is removed, a younger one is kept.
    <Fact>
    Public Sub Purge_ArchiveOlderThanAYear_IsRemoved()
        Dim ui As frmUI = UpWindow()
        Dim sOld As String = Path.Combine(PagesDir(), "old.btn.20")
        Dim sNew As String = Path.Combine(PagesDir(), "new.btn.21")
        File.WriteAllText(sOld, "x") : File.SetLastWriteTime(sOld, Now.AddDays(-400))
        File.WriteAllText(sNew, "x") : File.SetLastWriteTime(sNew, Now.AddDays(-300))
        Run(ui, "CleanOldButtonPageBackups", Glob("MediaDir"))
        Assert.False(File.Exists(sOld))
        Assert.True(File.Exists(sNew))
    End Sub

    <Fact>
    Public Sub Open_CorruptPageFile_KeepsThePageShown()
        Dim ui As frmUI = UpWindow()
        Page().MediaButtons(2).ButtonDescription = "kept"
        Dim sGood As String = SavedAs(ui)
        Dim sBad As String = Path.Combine(PagesDir(), "broken" & Guid.NewGuid.ToString("N").Substring(0, 6) & ".btn")
        File.WriteAllText(sBad, "<clsButtonPage><MediaButtons><clsMedia")
        Dim before As Object = Page()

        Answered(Sub() Run(ui, "OpenButtonPageToolStripMenuItem_Click", Nothing, EventArgs.Empty), Sub(f) PickPage(f, sBad))

        Assert.Same(before, Page())
        Assert.Equal("kept", Page().MediaButtons(2).ButtonDescription)
        Assert.Equal(sGood, CStr(Glob("glob_ProgramSettings").LastUsedBtnPage).Replace("\", "/"))
    End Sub

    <Fact>
    Public Sub NewPage_AfterConfirming_ClearsButtonsAndTabsAndSavesUnderANewName()
        Dim ui As frmUI = UpWindow()
        Page().MediaButtons(4).ButtonDescription = "old"
        CType(ui.Controls.Find("rbtnTab3", True)(0), RadioButton).Text = "Old"
        Dim sName As String = "new" & Guid.NewGuid.ToString("N").Substring(0, 6)

        Dim seen As List(Of String) = Answered(Sub() Run(ui, "NewButtonPageToolStripMenuItem_Click", Nothing, EventArgs.Empty),
            Sub(f)
                If TypeOf f Is diaMsgBox Then
                    f.DialogResult = DialogResult.OK
                    f.Close()
                Else
                    TypeAndOK(f, sName)
                End If
            End Sub)

        Assert.Equal("diaMsgBox", seen(0))
        Assert.Equal("", Page().MediaButtons(4).ButtonDescription)
        Assert.Equal("Page3", CType(ui.Controls.Find("rbtnTab3", True)(0), RadioButton).Text)
        Assert.True(File.Exists(Path.Combine(PagesDir(), sName & ".btn")))
    End Sub

    <Fact>
    Public Sub RenameTab_FromItsContextMenu_SetsTheTabAndSavesItInThePage()
        Dim ui As frmUI = UpWindow()
        Dim sFile As String = SavedAs(ui)
        Dim tab As RadioButton = CType(ui.Controls.Find("rbtnTab4", True)(0), RadioButton)
        Dim item As ToolStripMenuItem = CType(Member(ui, "RenameToolStripMenuItem"), ToolStripMenuItem)
        Dim cms As ContextMenuStrip = CType(item.Owner, ContextMenuStrip)
        ' The right click on the tab (its context-menu message) opens the menu over it.
        Dim msg As Message = Message.Create(tab.Handle, &H7B, tab.Handle, New IntPtr(-1))
        tab.GetType().GetMethod("WndProc", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tab, New Object() {msg})
        Assert.Same(tab, cms.SourceControl)

        Answered(Sub() Run(ui, "RenameToolStripMenuItem_Click", item, EventArgs.Empty), Sub(f) TypeAndOK(f, "Goals"))
        cms.Close()

        Assert.Equal("Goals", tab.Text)
        Assert.Contains("<string>Goals</string>", File.ReadAllText(sFile))
    End Sub

    <Fact>
    Public Sub Search_PickedResult_HighlightsThatButtonAndShowsItsTab()
        Dim ui As frmUI = UpWindow()
        Dim sPic As String = BlankImage("findme.png")
        Dim iIndex As Integer = 30
        Page().MediaButtons(iIndex).SRC_Type = clsMediaButton.SRCTypes.Image
        Page().MediaButtons(iIndex).SRC_Path = sPic

        Answered(Sub() Run(ui, "SearchToolStripMenuItem_Click", Nothing, EventArgs.Empty),
            Sub(f)
                CType(Member(f, "txtSearch"), TextBox).Text = "FINDME"
                Dim dgv As DataGridView = CType(Member(f, "dgvFileList"), DataGridView)
                dgv.CurrentCell = dgv.Rows(0).Cells(0)
                CType(Member(f, "OK_Button"), Button).PerformClick()
            End Sub)

        Dim btn As ucMediaBtn = AllControls(ui).OfType(Of ucMediaBtn).First(Function(b) CInt(b.Tag) = iIndex)
        Assert.True(CBool(Member(Member(btn, "Gbox"), "Highlighted_SearchResult")))
        Dim sPanel As String = btn.Parent.Name
        Assert.True(CType(ui.Controls.Find("rbtnTab" & sPanel.Substring(5), True)(0), RadioButton).Checked)
    End Sub

    ' The content folder's root file, where the backup server leaves its stamp.
    Private Shared Function RootFile() As String
        Return CStr(Glob("glob_ProgramSettings").ClipDirectory).Replace("\", "/").TrimEnd("/"c) & "/_LaunchpadRoot.sys"
    End Function

    ' Load's backup step after the licence check: with no backup stamp the check finds no backup
    ' server, and Load then shows the manual-backup reminder (shown here as Load shows it) with
    ' the content folder; it counts down and closes by itself with OK.
    <Fact>
    Public Sub Backup_WithNoBackupStamp_ManualReminderShowsTheContentFolderAndClosesItself()
        Dim ui As frmUI = UpWindow()
        File.WriteAllText(RootFile(), "root")
        Dim args As Object() = {False, False, ""}
        Run(ui, "BackupServer_CheckLastBackup", args)
        Assert.False(CBool(args(0)))

        Dim sShown As String = Nothing
        Using dia As New diaManualBackup
            dia.sBackupPath = Glob("glob_ProgramSettings").ClipDirectory
            Answered(Sub() dia.ShowDialog(ui),
                Sub(f)
                    sShown = CType(Member(f, "lblPath"), Label).Text
                    For i As Integer = 1 To 40
                        If f.DialogResult = DialogResult.OK Then Exit For
                        Run(f, "tmrAutoClose_Tick", Nothing, EventArgs.Empty)
                    Next
                End Sub)
            Assert.Equal(CStr(Glob("glob_ProgramSettings").ClipDirectory), sShown)
            Assert.Equal(DialogResult.OK, dia.DialogResult)
            Assert.Equal("AutoClose in [0] Seconds.", dia.Text)
        End Using
    End Sub

    ' With the backup server's stamp last written five days ago, the check reports it overdue.
    <Fact>
    Public Sub Backup_StampOlderThanTwoDays_IsOverdueByItsDays()
        Dim ui As frmUI = UpWindow()
        File.WriteAllText(RootFile(), "root" & vbCrLf & "Backup 1")
        File.SetLastWriteTime(RootFile(), Now.AddDays(-5))
        Dim args As Object() = {False, False, ""}
        Run(ui, "BackupServer_CheckLastBackup", args)
        Assert.Equal({True, True, "5"}, args)
    End Sub

End Class
