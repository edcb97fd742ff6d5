Imports IxmeVik

' Media buttons from the main window's own context-menu handlers, behind the licence check.
Public Class MediaButtonTests

    ''' <summary>
    ''' Sets the window's selected-button number by reflection, because the context-menu handlers
    ''' act on the button that field names; Public is in the flags so the lookup finds the field
    ''' whether it is declared private or public.
    ''' </summary>
    Private Shared Sub SelectButton(ByVal ui As frmUI, ByVal i As Integer)
        GetType(frmUI).GetField("iSelectedButtonTagNumber", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(ui, i)
    End Sub

    ' An image button on the main surface, put on the page as the program does.
    Private Shared Function ImageButton(ByVal i As Integer) As clsMediaButton
        ' The short random suffix keeps images from other tests and runs in the same content
        ' folder apart, while the "img" & i prefix is what the Cut test then looks for in the
        ' saved page.
        Dim sPic As String = ButtonPageTests.BlankImage("img" & i & "_" & Guid.NewGuid.ToString("N").Substring(0, 4) & ".png")
        Dim b As New clsMediaButton With {.ButtonItemNumber = i, .SRC_Type = clsMediaButton.SRCTypes.Image, .SRC_Path = sPic, .ThumbnailPath = sPic, .VideoDestination = "MAIN", .ButtonDescription = "pic" & i}
        ' Places the button through the program's own routine, so the page's MediaButtons(i) is
        ' the entry the handlers read later.
        Glob("glob_ButtonAvailable", b, False)
        Return b
    End Function

    ''' <summary>
    ''' Typed as Object so members of the page are reached late-bound, the same way the other Glob
    ''' results are used in these tests.
    ''' </summary>
    Private Shared Function Page() As Object
        Return Glob("glob_ButtonPage")
    End Function

    ''' <summary>
    ''' Answers a dialog as if OK had been chosen: the handler that showed it modally gets
    ''' DialogResult.OK back once Close ends the dialog.
    ''' </summary>
    Private Shared Sub OK(ByVal f As Form)
        f.DialogResult = DialogResult.OK
        f.Close()
    End Sub

    <Fact>
    Public Sub Cut_EmptiesTheButtonAndSavesThePage()
        Dim ui As frmUI = ButtonPageTests.UpWindow()
        ' The assertions read this saved file to show that the handler wrote the page after
        ' changing the button.
        Dim sFile As String = ButtonPageTests.SavedAs(ui)
        ImageButton(6)
        SelectButton(ui, 6)
        ' Cut opens no dialog, so the handler is called directly rather than through Answered.
        Run(ui, "CutToolStripMenuItem_Click", Nothing, EventArgs.Empty)

        Assert.Equal(clsMediaButton.SRCTypes.None, Page().MediaButtons(6).SRC_Type)
        ' Paste becomes enabled because the cut button is kept for pasting, even though its place
        ' on the page is now empty.
        Assert.True(CType(Member(ui, "tsEditPaste"), ToolStripMenuItem).Enabled)
        ' The saved file no longer naming the image shows the page was written after the cut.
        Assert.DoesNotContain("img6_", File.ReadAllText(sFile))
    End Sub

    <Fact>
    Public Sub Clear_AfterOK_EmptiesTheButtonKeepsItsMediaAndSavesThePage()
        Dim ui As frmUI = ButtonPageTests.UpWindow()
        Dim sFile As String = ButtonPageTests.SavedAs(ui)
        Dim src As clsMediaButton = ImageButton(7)
        SelectButton(ui, 7)
        ' Answered runs the handler, answers each dialog that opens with the given action and
        ' returns the dialogs it saw, by name, in order.
        Dim seen As List(Of String) = ButtonPageTests.Answered(Sub() Run(ui, "ClearButtonToolStripMenuItem_Click", Nothing, EventArgs.Empty), AddressOf OK)

        Assert.Equal({"diaDeleteClearButton"}, seen.ToArray)
        Assert.Equal(clsMediaButton.SRCTypes.None, Page().MediaButtons(7).SRC_Type)
        Assert.Equal("", CType(ui.Controls.Find("Button7", True)(0), ucMediaBtn).ThumbNailLabel)
        ' The media file must survive because the dialog's delete-media box was left as it opened.
        Assert.True(File.Exists(src.SRC_Path))
        Assert.DoesNotContain(Path.GetFileName(src.SRC_Path), File.ReadAllText(sFile))
    End Sub

    ' A link button has no media file of its own: clearing it with its media deleted still empties it.
    <Fact>
    Public Sub Clear_WithMediaDeleted_OnALinkButton_EmptiesTheButtonAndSavesThePage()
        Dim ui As frmUI = ButtonPageTests.UpWindow()
        Glob("glob_ButtonAvailable", New clsMediaButton With {.ButtonItemNumber = 18, .SRC_Type = clsMediaButton.SRCTypes.Linked, .ButtonDescription = "link18"}, False)
        Dim sFile As String = ButtonPageTests.SavedAs(ui)
        SelectButton(ui, 18)
        ButtonPageTests.Answered(Sub() Run(ui, "ClearButtonToolStripMenuItem_Click", Nothing, EventArgs.Empty),
            Sub(f)
                ' Ticking delete-media is the case under test: a link button has no SRC_Path, so
                ' there is no file to remove, and the clear must still go through.
                CType(Member(f, "chkDeleteSRCMedia"), CheckBox).Checked = True
                OK(f)
            End Sub)

        Assert.Equal(clsMediaButton.SRCTypes.None, Page().MediaButtons(18).SRC_Type)
        Assert.DoesNotContain("link18", File.ReadAllText(sFile))
    End Sub

    <Fact>
    Public Sub Description_TypedInTheNameBox_LabelsTheButton()
        Dim ui As frmUI = ButtonPageTests.UpWindow()
        ImageButton(8)
        SelectButton(ui, 8)
        ' TypeAndOK fills the name box and confirms it; the text must reach both the page's record
        ' and the label of the on-screen Button8 control.
        ButtonPageTests.Answered(Sub() Run(ui, "tsEditDescription_Click", Nothing, EventArgs.Empty), Sub(f) ButtonPageTests.TypeAndOK(f, "Kick off"))

        Assert.Equal("Kick off", Page().MediaButtons(8).ButtonDescription)
        Assert.Equal("Kick off", CType(ui.Controls.Find("Button8", True)(0), ucMediaBtn).ThumbNailLabel)
    End Sub

    <Fact>
    Public Sub Properties_SetInTheDialog_AreKeptOnTheButton()
        Dim ui As frmUI = ButtonPageTests.UpWindow()
        ImageButton(12)
        ' The hot key starts as "NONE", so choosing Q in the dialog is a visible change.
        Page().MediaButtons(12).HotKeyChar = "NONE"
        SelectButton(ui, 12)
        Dim seen As List(Of String) = ButtonPageTests.Answered(Sub() Run(ui, "tsProperties_Click", Nothing, EventArgs.Empty),
            Sub(f)
                CType(Member(f, "rbtn_BackgroundTrue"), RadioButton).Checked = True
                Dim cbx As ComboBox = CType(Member(f, "cbox_HotKeyValue"), ComboBox)
                ' FindStringExact gives the index of the "Q" entry; without such an entry it would
                ' be -1, the selection would clear and the hot-key assertion would fail.
                cbx.SelectedIndex = cbx.FindStringExact("Q")
                ' Clicking the dialog's own OK button runs its handler, so the values are copied
                ' back as a user's click would copy them; the OK helper only sets DialogResult.
                CType(Member(f, "OK_Button"), Button).PerformClick()
            End Sub)

        Assert.Equal({"diaMediaBtnOptions"}, seen.ToArray)
        Assert.True(Page().MediaButtons(12).ShowOnBackgroundLayer)
        Assert.Equal("Q", Page().MediaButtons(12).HotKeyChar)
    End Sub

    ' Factory defaults loaded in the properties dialog and then cancelled leave the button as it was.
    <Fact>
    Public Sub Properties_FactoryDefaultsThenCancel_LeaveTheButtonAsItWas()
        Dim ui As frmUI = ButtonPageTests.UpWindow()
        ImageButton(9)
        ' These two values are the ones checked after the cancel: defaults loaded in the dialog
        ' must not reach the button.
        Page().MediaButtons(9).TransitionDuration = 2
        Page().MediaButtons(9).ShowOnBackgroundLayer = False
        SelectButton(ui, 9)
        ButtonPageTests.Answered(Sub() Run(ui, "tsProperties_Click", Nothing, EventArgs.Empty),
            Sub(f)
                CType(Member(f, "btnLoadFactoryDefaultProperties"), Button).PerformClick()
                CType(Member(f, "Cancel_Button"), Button).PerformClick()
            End Sub)

        ' CDbl is needed because TransitionDuration is read late-bound through the Object page.
        Assert.Equal(2.0, CDbl(Page().MediaButtons(9).TransitionDuration))
        Assert.False(Page().MediaButtons(9).ShowOnBackgroundLayer)
    End Sub

    <Fact>
    Public Sub Properties_OKWithoutChanges_KeepsTheHotKeyN()
        Dim ui As frmUI = ButtonPageTests.UpWindow()
        ButtonPageTests.SavedAs(ui)
        ' The hot key "N" is set on the returned button before it is selected; an OK with nothing
        ' changed must write it back unchanged.
        ImageButton(10).HotKeyChar = "N"
        SelectButton(ui, 10)
        ButtonPageTests.Answered(Sub() Run(ui, "tsProperties_Click", Nothing, EventArgs.Empty), Sub(f) CType(Member(f, "OK_Button"), Button).PerformClick())

        Assert.Equal("N", Page().MediaButtons(10).HotKeyChar)
    End Sub

    <Fact>
    Public Sub Schedule_ConfirmedInTheDialog_IsStoredOnTheButtonAndSaved()
        Dim ui As frmUI = ButtonPageTests.UpWindow()
        Dim sFile As String = ButtonPageTests.SavedAs(ui)
        ImageButton(13)
        SelectButton(ui, 13)
        ' The answer is called for every dialog that opens, so bSet limits filling the fields and
        ' the queued OK click to the first schedule dialog.
        Dim bSet As Boolean = False
        Dim seen As List(Of String) = ButtonPageTests.Answered(Sub() Run(ui, "ScheduleButtonToolStripMenuItem_Click", Nothing, EventArgs.Empty),
            Sub(f)
                ' Message boxes, such as the confirmation that OK raises, are simply accepted.
                If TypeOf f Is diaMsgBox Then
                    OK(f)
                ElseIf Not bSet Then
                    bSet = True
                    CType(Member(f, "chkItemIsScheduled"), CheckBox).Checked = True
                    ' Only the time of day is asserted below; the date part of the picker value
                    ' plays no role in the checks.
                    CType(Member(f, "dtPicker_Time"), DateTimePicker).Value = New DateTime(2026, 1, 1, 14, 30, 0)
                    CType(Member(f, "chkMonday"), CheckBox).Checked = True
                    CType(Member(f, "chkFriday"), CheckBox).Checked = True
                    ' Clicked after this answer returns: OK asks for a confirmation of its own.
                    f.BeginInvoke(New Action(AddressOf CType(Member(f, "OK_Button"), Button).PerformClick))
                End If
            End Sub)

        ' Distinct is used because a dialog may be seen more than once; the names stay in order of
        ' first appearance.
        Assert.Equal({"diaMediaButtonSchedule", "diaMsgBox"}, seen.Distinct.ToArray)
        Dim sch As Object = Page().MediaButtons(13).ButtonSchedule
        Assert.True(sch.IsScheduled)
        ' The recurrence pattern sums one flag per checked day, so Monday with Friday gives 2 + 32
        ' = 34.
        Assert.Equal(2 + 32, CInt(sch.RecurPattern))
        Assert.Equal(New TimeSpan(14, 30, 0), CType(sch.ExecueTime, DateTime).TimeOfDay)
        ' The saved page carries the schedule, which shows the handler saved after storing it.
        Assert.Contains("<IsScheduled>true</IsScheduled>", File.ReadAllText(sFile))
    End Sub

    <Fact>
    Public Sub MoveToAnotherSurface_SetsTheSurfaceAndClearsTheHotKey()
        Dim ui As frmUI = ButtonPageTests.UpWindow()
        ImageButton(14)
        ' "OLD" is no surface name, so any change shows that the move reached the button.
        Page().MediaButtons(14).VideoDestination = "OLD"
        Page().MediaButtons(14).HotKeyChar = "K"
        SelectButton(ui, 14)
        ' The first surface in the list is picked (with one surface the choice makes itself).
        Dim seen As List(Of String) = ButtonPageTests.Answered(Sub() Run(ui, "tsAssignToAnotherSurface_Click", Nothing, EventArgs.Empty), AddressOf OK)

        ' The last dialog is a message box, answered with OK like any picker before it.
        Assert.Equal("diaMsgBox", seen.Last)
        ' The destination is stored as the first display's name, trimmed and upper-cased: " Main "
        ' becomes "MAIN".
        Assert.Equal(CStr(Glob("Displays")(0).DisplayName).Trim.ToUpper, Page().MediaButtons(14).VideoDestination)
        Assert.Equal("NONE", Page().MediaButtons(14).HotKeyChar)
    End Sub

    <Fact>
    Public Sub Paste_TakesTheSelectedPlace_WithANewGUID_AndClearsHotKeyAndSchedule()
        Dim ui As frmUI = ButtonPageTests.UpWindow()
        ButtonPageTests.SavedAs(ui)
        Dim src As clsMediaButton = ImageButton(15)
        src.HotKeyChar = "P"
        ' A fresh GUID on the source lets the pasted button's new GUID be told apart from it.
        src.ButtonGUID = Guid.NewGuid.ToString
        src.ButtonSchedule.IsScheduled = True
        SelectButton(ui, 15)
        Run(ui, "CopyToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        Assert.True(CType(Member(ui, "tsEditPaste"), ToolStripMenuItem).Enabled)
        ' Button 16 is placed empty, with only its number, as the paste target.
        Glob("glob_ButtonAvailable", New clsMediaButton With {.ButtonItemNumber = 16}, False)
        SelectButton(ui, 16)

        Dim seen As List(Of String) = ButtonPageTests.Answered(Sub() Run(ui, "PasteToolStripMenuItem_Click", Nothing, EventArgs.Empty), AddressOf OK)

        ' Paste raises exactly two message boxes, both answered with OK.
        Assert.Equal({"diaMsgBox", "diaMsgBox"}, seen.ToArray)
        Dim b As clsMediaButton = Page().MediaButtons(16)
        Assert.Equal(16, b.ButtonItemNumber)
        Assert.Equal(src.SRC_Path, b.SRC_Path)
        Assert.NotEqual(src.ButtonGUID, b.ButtonGUID)
        Assert.Equal("", b.HotKeyChar)
        Assert.False(b.ButtonSchedule.IsScheduled)
        ' The source keeps its hot key: Paste changed only the copy.
        Assert.Equal("P", Page().MediaButtons(15).HotKeyChar)
        Dim after As IDataObject = Clipboard.GetDataObject()
        ' After the paste the clipboard is either empty or holds no clsMediaButton.
        Assert.True(after Is Nothing OrElse Not after.GetDataPresent(GetType(clsMediaButton)))
    End Sub

    ' A playlist button whose stored folder is gone is found again by its name in the content
    ' folder's PlayLists folder, where the editor saves playlists.
    <Fact>
    Public Sub PlaylistButton_StoredFolderGone_IsFoundInThePlayListsFolder()
        ButtonPageTests.UpWindow()
        Dim sName As String = "moved_" & Guid.NewGuid.ToString("N").Substring(0, 4) & ".xml"
        ' The playlist file is written under PlayLists before the button is placed, so the lookup
        ' made while placing it can find the file by name.
        File.WriteAllText(CStr(Glob("MediaDir")) & "PlayLists\" & sName, "<x/>")
        ' "/gone/" does not exist, so the stored path fails and only the file name is left to
        ' search by.
        Glob("glob_ButtonAvailable", New clsMediaButton With {.ButtonItemNumber = 17, .SRC_Type = clsMediaButton.SRCTypes.VideoPlaylist, .SRC_Path = "/gone/" & sName, .VideoDestination = "MAIN"}, False)

        Assert.Equal(clsMediaButton.SRCTypes.VideoPlaylist, Page().MediaButtons(17).SRC_Type)
        ' The page's entry carries the rewritten path, so placing the button corrected SRC_Path.
        Assert.Equal(CStr(Glob("MediaDir")) & "PlayLists\" & sName, Page().MediaButtons(17).SRC_Path)
    End Sub

    ' A clip whose extension has four letters finds its thumbnail Thumbs\<name>.jpg, the name the
    ' import gives it.
    <Fact>
    Public Sub VideoButton_WithAFourLetterExtension_FindsItsThumbnail()
        ButtonPageTests.UpWindow()
        Dim sName As String = "mp" & Guid.NewGuid.ToString("N").Substring(0, 6)
        ' The program builds paths with backslashes; the file calls below use the slash form,
        ' while the assertion compares against the backslash form the program builds.
        Dim sThumb As String = CStr(Glob("glob_ProgramSettings").ClipDirectory) & "Thumbs\" & sName & ".jpg"
        Directory.CreateDirectory(Path.GetDirectoryName(sThumb.Replace("\", "/")))
        Using bmp As New Bitmap(16, 9)
            bmp.Save(sThumb.Replace("\", "/"), Imaging.ImageFormat.Jpeg)
        End Using
        ' ".mpeg" has four letters; the thumbnail keeps only the name in front of it, so a clip
        ' "mpab12cd.mpeg" looks for Thumbs\mpab12cd.jpg.
        Dim sClip As String = CStr(Glob("MediaDir")) & sName & ".mpeg"
        MakeClip(sClip.Replace("\", "/"), "red", 1)
        ' The thumbnail path is left empty, so the page has to find the thumbnail itself.
        Glob("glob_ButtonAvailable", New clsMediaButton With {.ButtonItemNumber = 19, .SRC_Type = clsMediaButton.SRCTypes.Video, .SRC_Path = sClip, .ThumbnailPath = "", .VideoDestination = "MAIN"}, False)

        Assert.Equal(sThumb, Page().MediaButtons(19).ThumbnailPath)
    End Sub

End Class
