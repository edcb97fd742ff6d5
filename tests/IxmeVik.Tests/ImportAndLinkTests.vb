Imports IxmeVik

' Importing media onto buttons, buttons from existing media and linked buttons, from the main
' window's own handlers behind the licence check.
Public Class ImportAndLinkTests

    ' The main window behind the licence check with one surface "Main" on NDI 1 (a sign in the
    ' engine stand-in), brought up as PlayingTests does.
    Private Shared Function Up() As frmUI
        Dim ui As frmUI = MainWindow()
        If ui.ucPlayCntrl Is Nothing OrElse ui.ucPlayCntrl.Length = 0 OrElse Engine().Signs.Count = 0 Then
            Dim sDir As String = NewContentDir()
            Dim con As New cls3DLayoutContainer
            con.Layouts = {New cls3DDisplayLayout With {.SurfaceName = "Main", .SurfaceSize = New Size(1920, 1080), .RenderToOutput = "NDI 1"}}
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
        End If
        Run(ui, "InstanceCLSButtons")
        Return ui
    End Function

    Private Shared Sub SelectButton(ByVal ui As frmUI, ByVal i As Integer)
        GetType(frmUI).GetField("iSelectedButtonTagNumber", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(ui, i)
    End Sub

    ' Runs a create-playlist handler of the main window on the button: the name typed, the
    ' surface chosen (where asked), every offered item added in the editor and the playlist
    ' saved. Returns the button and the items of its playlist file.
    Private Shared Function MadePlaylist(ByVal ui As frmUI, ByVal sHandler As String, ByVal iBtn As Integer, ByRef items As clsPlayFile2XML.PlayListItem()) As clsMediaButton
        SelectButton(ui, iBtn)
        Dim sName As String = "pl" & Guid.NewGuid.ToString("N").Substring(0, 6)
        Dim seen As List(Of String) = ButtonPageTests.Answered(Sub() Run(ui, sHandler, Nothing, EventArgs.Empty),
            Sub(f)
                If TypeOf f Is frmPlayListEdit Then
                    CType(Member(f, "dgv_Avail"), DataGridView).SelectAll()
                    CType(Member(f, "btnAdd"), Button).PerformClick()
                    CType(Member(f, "btnSave"), Button).PerformClick()
                ElseIf TypeOf f Is diaSelectDisplay Then
                    f.DialogResult = DialogResult.OK
                    f.Close()
                Else
                    ButtonPageTests.TypeAndOK(f, sName)
                End If
            End Sub)

        Assert.Contains("frmPlayListEdit", seen)
        Dim b As clsMediaButton = ButtonPageTests.Page().MediaButtons(iBtn)
        Dim args As Object() = {b.SRC_Path, New clsPlayFile2XML}
        Assert.True(CBool(tGlob.GetMethod("DeSerializeXmlData").MakeGenericMethod(GetType(clsPlayFile2XML)).Invoke(Nothing, args)))
        items = CType(args(1), clsPlayFile2XML).arPlayListItems
        Return b
    End Function

    Private Shared Function Sorted(ByVal items As clsPlayFile2XML.PlayListItem()) As String()
        Return items.Select(Function(x) x.SrcPath.Replace("\", "/")).OrderBy(Function(x) x).ToArray
    End Function

    ' Two image buttons and two 3 s clips (made with ffmpeg, named as the import names them) on
    ' the surface, gathered into a new video playlist through the editor: the playlist file keeps
    ' all four full paths, the images 5 s, the clips their lengths (the shell's media duration),
    ' and the button now holds the playlist.
    <Fact>
    Public Sub VideoPlaylist_Saved_KeepsItsItemsAndIsPutOnTheButton()
        Dim ui As frmUI = Up()
        Dim sPics As New List(Of String)
        For Each i As Integer In {21, 22}
            Dim sPic As String = ButtonPageTests.BlankImage("pl" & i & "_" & Guid.NewGuid.ToString("N").Substring(0, 4) & ".png")
            Glob("glob_ButtonAvailable", New clsMediaButton With {.ButtonItemNumber = i, .SRC_Type = clsMediaButton.SRCTypes.Image, .SRC_Path = sPic, .ThumbnailPath = sPic, .VideoDestination = "MAIN"}, False)
            sPics.Add(sPic)
        Next
        For Each i As Integer In {19, 20}
            Dim sClip As String = CStr(Glob("MediaDir")) & "pv" & i & "_" & Guid.NewGuid.ToString("N").Substring(0, 4) & ".mp4"
            MakeClip(sClip.Replace("\", "/"), "red", 3)
            Glob("glob_ButtonAvailable", New clsMediaButton With {.ButtonItemNumber = i, .SRC_Type = clsMediaButton.SRCTypes.Video, .SRC_Path = sClip, .ThumbnailPath = "", .VideoDestination = "MAIN"}, False)
            sPics.Add(sClip.Replace("\", "/"))
        Next
        Dim items As clsPlayFile2XML.PlayListItem() = Nothing
        Dim b As clsMediaButton = MadePlaylist(ui, "tsCreateVidImgPlaylist_Click", 23, items)

        Assert.Equal(clsMediaButton.SRCTypes.VideoPlaylist, b.SRC_Type)
        Assert.Equal(sPics.OrderBy(Function(x) x).ToArray, Sorted(items))
        Assert.All(items, Sub(x) Assert.Equal(If(x.SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Video, 3.0, 5.0), x.DelayInSeconds))
    End Sub

    ' Two audio buttons gathered into a new audio playlist: no surface is asked for, the
    ' button plays it on AUDIO.
    <Fact>
    Public Sub AudioPlaylist_Saved_KeepsItsItemsAndIsPutOnTheButton()
        Dim ui As frmUI = Up()
        Dim sWavs As New List(Of String)
        For Each i As Integer In {32, 33}
            Dim sWav As String = Path.Combine(CStr(Glob("MediaDir")).Replace("\", "/"), "Audio", "pa" & i & "_" & Guid.NewGuid.ToString("N").Substring(0, 4) & ".wav")
            File.WriteAllBytes(sWav, New Byte(63) {})
            Glob("glob_ButtonAvailable", New clsMediaButton With {.ButtonItemNumber = i, .SRC_Type = clsMediaButton.SRCTypes.Audio, .SRC_Path = sWav, .ThumbnailPath = "AUDIO", .VideoDestination = "AUDIO"}, False)
            sWavs.Add(sWav)
        Next
        Dim items As clsPlayFile2XML.PlayListItem() = Nothing
        Dim b As clsMediaButton = MadePlaylist(ui, "tsCreateAudioPlaylist_Click", 34, items)

        Assert.Equal(clsMediaButton.SRCTypes.AudioPlaylist, b.SRC_Type)
        Assert.Equal("AUDIO", b.VideoDestination)
        Assert.Equal(sWavs.OrderBy(Function(x) x).ToArray, Sorted(items))
    End Sub

    ' Two template buttons on the surface gathered into a new template (bug) playlist.
    <Fact>
    Public Sub TemplatePlaylist_Saved_KeepsItsItemsAndIsPutOnTheButton()
        Dim ui As frmUI = Up()
        Dim sTemps As New List(Of String)
        For Each i As Integer In {35, 36}
            Dim sXml As String = Path.Combine(CStr(Glob("MediaDir")).Replace("\", "/"), "Templates", "pt" & i & "_" & Guid.NewGuid.ToString("N").Substring(0, 4) & ".xml")
            File.WriteAllText(sXml, "<x/>")
            Glob("glob_ButtonAvailable", New clsMediaButton With {.ButtonItemNumber = i, .SRC_Type = clsMediaButton.SRCTypes.Template, .SRC_Path = sXml, .ThumbnailPath = "", .VideoDestination = "MAIN"}, False)
            sTemps.Add(sXml)
        Next
        Dim items As clsPlayFile2XML.PlayListItem() = Nothing
        Dim b As clsMediaButton = MadePlaylist(ui, "tsCreateGfxPlaylist_Click", 37, items)

        Assert.Equal(clsMediaButton.SRCTypes.BugPlaylist, b.SRC_Type)
        Assert.Equal("MAIN", b.VideoDestination)
        Assert.Equal(sTemps.OrderBy(Function(x) x).ToArray, Sorted(items))
        Assert.All(items, Sub(x) Assert.Equal(5.0, x.DelayInSeconds))
    End Sub

    ' An audio playlist saved in the editor is offered by the existing-playlist picker, and the
    ' one picked is put on another button.
    <Fact>
    Public Sub ExistingPlaylist_SavedInTheEditor_IsOfferedAndPutOnTheButton()
        Dim ui As frmUI = Up()
        Dim sWav As String = Path.Combine(CStr(Glob("MediaDir")).Replace("\", "/"), "Audio", "ep" & Guid.NewGuid.ToString("N").Substring(0, 4) & ".wav")
        File.WriteAllBytes(sWav, New Byte(63) {})
        Glob("glob_ButtonAvailable", New clsMediaButton With {.ButtonItemNumber = 38, .SRC_Type = clsMediaButton.SRCTypes.Audio, .SRC_Path = sWav, .ThumbnailPath = "AUDIO", .VideoDestination = "AUDIO"}, False)
        Dim sPlaylist As String = MadePlaylist(ui, "tsCreateAudioPlaylist_Click", 39, Nothing).SRC_Path
        SelectButton(ui, 40)
        ButtonPageTests.Answered(Sub() Run(ui, "tsExistingPlaylists_Audio_Click", Nothing, EventArgs.Empty), Sub(f) ButtonPageTests.PickPage(f, sPlaylist.Replace("\", "/")))

        Assert.Equal(clsMediaButton.SRCTypes.AudioPlaylist, ButtonPageTests.Page().MediaButtons(40).SRC_Type)
        Assert.Equal(sPlaylist, ButtonPageTests.Page().MediaButtons(40).SRC_Path)
    End Sub

    ' Apply All on a video playlist sets the delay of its images and leaves the schedule of
    ' each item as it was.
    <Fact>
    Public Sub PlaylistEditor_ApplyAll_SetsTheDelayAndKeepsEachItemsSchedule()
        Dim ui As frmUI = Up()
        For Each i As Integer In {44, 45}
            Dim sPic As String = ButtonPageTests.BlankImage("aa" & i & "_" & Guid.NewGuid.ToString("N").Substring(0, 4) & ".png")
            Glob("glob_ButtonAvailable", New clsMediaButton With {.ButtonItemNumber = i, .SRC_Type = clsMediaButton.SRCTypes.Image, .SRC_Path = sPic, .ThumbnailPath = sPic, .VideoDestination = "MAIN"}, False)
        Next
        SelectButton(ui, 46)
        Dim items As clsPlayFile2XML.PlayListItem() = Nothing
        ButtonPageTests.Answered(Sub() Run(ui, "tsCreateVidImgPlaylist_Click", Nothing, EventArgs.Empty),
            Sub(f)
                If TypeOf f Is frmPlayListEdit Then
                    If items IsNot Nothing Then Return
                    CType(Member(f, "dgv_Avail"), DataGridView).SelectAll()
                    CType(Member(f, "btnAdd"), Button).PerformClick()
                    items = CType(Member(f, "PlayItems"), clsPlayFile2XML.PlayListItem())
                    items(0).Scheduled = True
                    items(0).StartDateTime = New Date(2030, 1, 1)
                    items(0).EndDateTime = New Date(2030, 1, 2)
                    ' (checked without its note, a message box)
                    Dim chk As CheckBox = CType(Member(f, "chkApplyAll"), CheckBox)
                    f.GetType().GetProperty("chkApplyAll", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(f, Nothing)
                    chk.Checked = True
                    f.GetType().GetProperty("chkApplyAll", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(f, chk)
                    CType(Member(f, "cbox_Delay"), ComboBox).Text = "7"
                    CType(Member(f, "btnUpdate"), Button).PerformClick()
                    f.Close()
                ElseIf TypeOf f Is diaSelectDisplay Then
                    f.DialogResult = DialogResult.OK
                    f.Close()
                Else
                    ButtonPageTests.TypeAndOK(f, "aa" & Guid.NewGuid.ToString("N").Substring(0, 6))
                End If
            End Sub)

        Assert.Equal(2, items.Length)
        Assert.All(items, Sub(x) Assert.Equal(7.0, x.DelayInSeconds))
        Assert.True(items(0).Scheduled)
        Assert.Equal(New Date(2030, 1, 1), items(0).StartDateTime)
        Assert.False(items(1).Scheduled)
    End Sub

    ' An image already in the content folder (with its thumbnail) picked in the existing-media
    ' browser lands on the first free button from the selected one.
    <Fact>
    Public Sub ExistingImage_PickedAndDone_IsPutOnTheButton()
        Dim ui As frmUI = Up()
        Dim sName As String = "ex" & Guid.NewGuid.ToString("N").Substring(0, 6)
        Dim sPic As String = ButtonPageTests.BlankImage(sName & ".png")
        ' Its thumbnail, where the browser looks for it.
        ButtonPageTests.BlankImage("Thumbs/" & sName & ".jpg")
        Glob("glob_ButtonAvailable", New clsMediaButton With {.ButtonItemNumber = 24}, False)
        SelectButton(ui, 24)
        Dim bPicked As Boolean = False
        ButtonPageTests.Answered(Sub() Run(ui, "tsExistImage_Click", Nothing, EventArgs.Empty),
            Sub(f)
                If TypeOf f Is frmExistingItems AndAlso Not bPicked Then
                    bPicked = True
                    Dim pb As clsExtItmPicBox = ButtonPageTests.AllControls(f).OfType(Of clsExtItmPicBox).First(Function(x) x._SRCFileName = sName)
                    Run(f, "IMG_Click", pb, EventArgs.Empty)
                    ' Clicked after this answer returns: Done asks for the surface (with one surface the
                    ' choice makes itself).
                    f.BeginInvoke(New Action(AddressOf CType(Member(f, "btnDone"), Button).PerformClick))
                ElseIf TypeOf f Is diaSelectDisplay Then
                    f.DialogResult = DialogResult.OK
                    f.Close()
                ElseIf ButtonPageTests.Page().MediaButtons(24).SRC_Type <> clsMediaButton.SRCTypes.None Then
                    f.Close()
                End If
            End Sub)

        Dim b As clsMediaButton = ButtonPageTests.Page().MediaButtons(24)
        Assert.Equal(clsMediaButton.SRCTypes.Image, b.SRC_Type)
        Assert.Equal(sPic, Path.Combine(Path.GetDirectoryName(sPic), Path.GetFileName(b.SRC_Path.Replace("\", "/"))))
        Assert.Equal("MAIN", b.VideoDestination)
    End Sub

    ' The surface choice (of two surfaces) cancelled adds nothing; Done pressed again asks again
    ' and adds the image.
    <Fact>
    Public Sub ExistingImage_SurfaceCancelledThenDoneAgain_IsPutOnTheButton()
        Dim ui As frmUI = Up()
        Dim sName As String = "ex" & Guid.NewGuid.ToString("N").Substring(0, 6)
        ButtonPageTests.BlankImage(sName & ".png")
        ButtonPageTests.BlankImage("Thumbs/" & sName & ".jpg")
        Glob("glob_ButtonAvailable", New clsMediaButton With {.ButtonItemNumber = 25}, False)
        SelectButton(ui, 25)
        Run(ui, "CreateDisplayClasses", New cls3DLayoutContainer With {.Layouts = {New cls3DDisplayLayout With {.SurfaceName = "Main", .SurfaceSize = New Size(1920, 1080)},
                                                                                   New cls3DDisplayLayout With {.SurfaceName = "Ribbon", .SurfaceSize = New Size(1280, 96)}}})
        Dim iStep As Integer = 0
        Dim iWait As Integer = 0
        Dim answered As New HashSet(Of Form)
        Try
            ButtonPageTests.Answered(Sub() Run(ui, "tsExistImage_Click", Nothing, EventArgs.Empty),
                Sub(f)
                    If TypeOf f Is diaSelectDisplay Then
                        If Not answered.Add(f) Then Return
                        f.DialogResult = If(iStep = 1, DialogResult.Cancel, DialogResult.OK)
                        f.Close()
                        iStep += 1
                    ElseIf iStep = 0 Then
                        Dim pb As clsExtItmPicBox = ButtonPageTests.AllControls(f).OfType(Of clsExtItmPicBox).First(Function(x) x._SRCFileName = sName)
                        Run(f, "IMG_Click", pb, EventArgs.Empty)
                        iStep = 1
                        f.BeginInvoke(New Action(AddressOf CType(Member(f, "btnDone"), Button).PerformClick))
                    ElseIf iStep = 2 Then
                        iStep = 3
                        f.BeginInvoke(New Action(AddressOf CType(Member(f, "btnDone"), Button).PerformClick))
                    ElseIf iStep > 3 OrElse iWait > 10 Then
                        f.Close()
                    ElseIf iStep = 3 Then
                        iWait += 1
                    End If
                End Sub)
        Finally
            Run(ui, "CreateDisplayClasses", Glob("tmpLOCntnr"))
        End Try

        Assert.Equal(2, answered.Count)
        Dim b As clsMediaButton = ButtonPageTests.Page().MediaButtons(25)
        Assert.Equal(clsMediaButton.SRCTypes.Image, b.SRC_Type)
        Assert.Equal("MAIN", b.VideoDestination)
    End Sub

    ' An audio clip in the content folder's Audio folder, picked in the audio list.
    <Fact>
    Public Sub ExistingAudio_PickedInTheList_IsPutOnTheButton()
        Dim ui As frmUI = Up()
        Dim sName As String = "au" & Guid.NewGuid.ToString("N").Substring(0, 6) & ".wav"
        Dim sWav As String = Path.Combine(CStr(Glob("MediaDir")).Replace("\", "/"), "Audio", sName)
        File.WriteAllBytes(sWav, New Byte(63) {})
        SelectButton(ui, 25)
        Dim seen As List(Of String) = ButtonPageTests.Answered(Sub() Run(ui, "tsExistAudio_Click", Nothing, EventArgs.Empty),
            Sub(f)
                Dim dgv As DataGridView = CType(Member(f, "dgvFileList"), DataGridView)
                dgv.CurrentCell = dgv.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("ColFile").Value) = sName).Cells(0)
                CType(Member(f, "OK_Button"), Button).PerformClick()
            End Sub)

        Assert.Equal({"diaExistTmpAudio"}, seen.ToArray)
        Dim b As clsMediaButton = ButtonPageTests.Page().MediaButtons(25)
        Assert.Equal(clsMediaButton.SRCTypes.Audio, b.SRC_Type)
        Assert.Equal(sWav, b.SRC_Path.Replace("\", "/"))
        Assert.Equal("AUDIO", b.VideoDestination)
    End Sub

    ' A linked button made from its menu item, an image button added to it through the link
    ' list, then the link's properties: the image is listed and the hot key set is kept.
    <Fact>
    Public Sub LinkedButton_ItemAddedThroughTheList_IsListedInItsProperties()
        Dim ui As frmUI = Up()
        Dim sLink As String = "ln" & Guid.NewGuid.ToString("N").Substring(0, 6)
        SelectButton(ui, 26)
        ButtonPageTests.Answered(Sub() Run(ui, "CreateLinkedItemsToolStripMenuItem_Click", Nothing, EventArgs.Empty), Sub(f) ButtonPageTests.TypeAndOK(f, sLink))
        Assert.Equal(clsMediaButton.SRCTypes.Linked, ButtonPageTests.Page().MediaButtons(26).SRC_Type)

        Dim sPic As String = ButtonPageTests.BlankImage(sLink & ".png")
        Dim img As New clsMediaButton With {.ButtonItemNumber = 27, .SRC_Type = clsMediaButton.SRCTypes.Image, .SRC_Path = sPic, .ThumbnailPath = sPic, .VideoDestination = "MAIN", .ButtonGUID = Guid.NewGuid.ToString}
        Glob("glob_ButtonAvailable", img, False)
        SelectButton(ui, 27)
        Dim seen As List(Of String) = ButtonPageTests.Answered(Sub() Run(ui, "AddToLinkButtonToolStripMenuItem_Click", Nothing, EventArgs.Empty),
            Sub(f)
                Dim dgv As DataGridView = CType(Member(f, "dgvFileList"), DataGridView)
                dgv.CurrentCell = dgv.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = sLink & ".lnk").Cells(0)
                CType(Member(f, "OK_Button"), Button).PerformClick()
            End Sub)
        Assert.Equal({"diaLinkedItems"}, seen.ToArray)
        Assert.Equal({img.ButtonGUID}, ButtonPageTests.Page().MediaButtons(26).LinkedGUIDList.ToArray)

        SelectButton(ui, 26)
        Dim listed As New List(Of String)
        ButtonPageTests.Answered(Sub() Run(ui, "tsEditLinkProp_Click", Nothing, EventArgs.Empty),
            Sub(f)
                listed.AddRange(CType(Member(f, "lvLinkedItems"), ListView).Items.Cast(Of ListViewItem).Select(Function(x) x.SubItems(4).Text))
                Dim cbx As ComboBox = CType(Member(f, "cbox_HotKeyValue"), ComboBox)
                cbx.SelectedIndex = cbx.FindStringExact("W")
                CType(Member(f, "OK_Button"), Button).PerformClick()
            End Sub)
        Assert.Equal({img.ButtonGUID}, listed.ToArray)
        Assert.Equal("W", ButtonPageTests.Page().MediaButtons(26).HotKeyChar)
    End Sub

    <Fact>
    Public Sub LinkedButton_PropertiesOKWithoutChanges_KeepsItsThumbnail()
        Dim ui As frmUI = Up()
        Dim sThumb As String = ButtonPageTests.BlankImage("lt" & Guid.NewGuid.ToString("N").Substring(0, 6) & ".bmp")
        Glob("glob_ButtonAvailable", New clsMediaButton With {.ButtonItemNumber = 33, .SRC_Type = clsMediaButton.SRCTypes.Linked, .SRC_Path = "lt.lnk", .ThumbnailPath = sThumb, .LinkedGUIDList = New List(Of String)}, False)
        SelectButton(ui, 33)
        ButtonPageTests.Answered(Sub() Run(ui, "tsEditLinkProp_Click", Nothing, EventArgs.Empty), Sub(f) CType(Member(f, "OK_Button"), Button).PerformClick())

        Assert.Equal(sThumb, ButtonPageTests.Page().MediaButtons(33).ThumbnailPath)
    End Sub

    ' Runs an import handler of the main window as a user would: the format help (where asked) is
    ' read and closed, the surface chosen, the file (or several, each quoted) named in the file
    ' dialog and opened; once the button holds its media, Next and Capture Thumbnail end the import
    ' (the import form is closed if it is still open after that, or after a minute). Returns the
    ' dialogs seen.
    Private Shared Function Imported(ByVal ui As frmUI, ByVal sHandler As String, ByVal sFile As String, ByVal iBtn As Integer) As List(Of String)
        Dim sw As Stopwatch = Stopwatch.StartNew
        Dim bCaptured As Boolean = False
        Return ButtonPageTests.Answered(Sub() Run(ui, sHandler, Nothing, EventArgs.Empty),
            Sub(f)
                If TypeOf f Is frmImport Then
                    If bCaptured OrElse sw.Elapsed.TotalSeconds > 60 Then
                        f.Close()
                    ElseIf ButtonPageTests.Page().MediaButtons(iBtn).SRC_Type <> clsMediaButton.SRCTypes.None Then
                        bCaptured = True
                        CType(Member(f, "btnNxt_copy"), Button).PerformClick()
                        CType(Member(f, "btnSaveThumb"), Button).PerformClick()
                    End If
                ElseIf TypeOf f Is diaImportFormat Then
                    CType(Member(f, "OK_Button"), Button).PerformClick()
                ElseIf TypeOf f Is diaSelectDisplay Then
                    f.DialogResult = DialogResult.OK
                    f.Close()
                Else
                    Dim imp As frmImport = Application.OpenForms.OfType(Of frmImport).FirstOrDefault
                    Dim fd As Object = If(imp Is Nothing, Member(ui, "_OpenFileDialog"), Member(imp, "_OpenfileDialog"))
                    CType(GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(fd), ComboBox).Text = sFile
                    GetType(FileDialog).GetMethod("OnClickOpenSaveButton", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(fd, {Nothing, EventArgs.Empty})
                End If
            End Sub)
    End Function

    ' The button's face is drawn from the thumbnail that the program looks up for its media
    ' (Thumbs\<name>.jpg in the content folder), and shows that thumbnail's colour.
    Private Shared Sub AssertFaceFromThumbnail(ByVal iBtn As Integer, ByVal clr As Color)
        Dim b As clsMediaButton = ButtonPageTests.Page().MediaButtons(iBtn)
        Dim sThumb As String = CStr(Glob("glob_FindThumbnailPath", b.SRC_Path))
        Assert.Equal(Path.GetFileNameWithoutExtension(b.SRC_Path.Replace("\", "/")) & ".jpg", Path.GetFileName(sThumb.Replace("\", "/")))
        Dim args As Object() = {Nothing, iBtn}
        tGlob.GetMethod("glob_Find_ucMediaButton").Invoke(Nothing, args)
        Dim btn As ucMediaBtn = CType(args(0), ucMediaBtn)
        Assert.Equal(sThumb.Replace("\", "/").Replace("//", "/"), btn.ThumbNailPath.Replace("\", "/").Replace("//", "/"))
        Dim px As Color = CType(btn.picbox_ThumbNail.BackgroundImage, Bitmap).GetPixel(48, 43)
        Assert.True(Math.Abs(CInt(px.R) - clr.R) + Math.Abs(CInt(px.G) - clr.G) + Math.Abs(CInt(px.B) - clr.B) < 60, px.ToString)
    End Sub

    ' A new image named in the import form's file dialog is copied into the content folder and
    ' put on the selected (free) button, on the chosen surface, with its thumbnail as its face;
    ' the program's windows are enabled again afterwards.
    <Fact>
    Public Sub ImportImage_NamedInTheFileDialog_IsCopiedAndPutOnTheButton()
        Dim ui As frmUI = Up()
        Dim sName As String = "im" & Guid.NewGuid.ToString("N").Substring(0, 6) & ".png"
        Dim sSrc As String = Path.Combine(Path.GetTempPath(), sName)
        Using bmp As New Bitmap(64, 36)
            Graphics.FromImage(bmp).Clear(Color.Red)
            bmp.Save(sSrc, Imaging.ImageFormat.Png)
        End Using
        Glob("glob_ButtonAvailable", New clsMediaButton With {.ButtonItemNumber = 28}, False)
        SelectButton(ui, 28)

        Dim seen As List(Of String) = Imported(ui, "tsImportImage_Click", sSrc, 28)

        Dim b As clsMediaButton = ButtonPageTests.Page().MediaButtons(28)
        Assert.Equal(clsMediaButton.SRCTypes.Image, b.SRC_Type)
        Dim sCopy As String = b.SRC_Path.Replace("\", "/")
        Assert.Equal(Path.Combine(CStr(Glob("MediaDir")).Replace("\", "/"), sName), sCopy)
        Assert.True(File.Exists(sCopy))
        Assert.Equal("MAIN", b.VideoDestination)
        Assert.Contains("diaImportFormat", seen)
        AssertFaceFromThumbnail(28, Color.Red)
        AssertNoWindowLeftDisabled(ui)
    End Sub

    ' Several images named together in the file dialog (a batch: no capture step): each is put on a
    ' free button from the selected one, with its thumbnail as its face.
    <Fact>
    Public Sub ImportImages_SeveralNamedInTheFileDialog_EachButtonsFaceComesFromItsThumbnail()
        Dim ui As frmUI = Up()
        Dim sFiles As New List(Of String)
        For i As Integer = 0 To 1
            Dim sSrc As String = Path.Combine(Path.GetTempPath(), "ib" & Guid.NewGuid.ToString("N").Substring(0, 6) & ".png")
            Using bmp As New Bitmap(320, 180)
                Graphics.FromImage(bmp).Clear({Color.Red, Color.Blue}(i))
                bmp.Save(sSrc, Imaging.ImageFormat.Png)
            End Using
            sFiles.Add("""" & sSrc & """")
        Next
        Glob("glob_ButtonAvailable", New clsMediaButton With {.ButtonItemNumber = 41}, False)
        Glob("glob_ButtonAvailable", New clsMediaButton With {.ButtonItemNumber = 42}, False)
        SelectButton(ui, 41)

        Imported(ui, "tsImportImage_Click", String.Join(" ", sFiles), 41)

        AssertFaceFromThumbnail(41, Color.Red)
        AssertFaceFromThumbnail(42, Color.Blue)
    End Sub

    ' ShowDialog disables the program's open windows while the dialog runs: all are enabled again
    ' after it, and no modal dialog is left open.
    Private Shared Sub AssertNoWindowLeftDisabled(ByVal ui As frmUI)
        Assert.True(ui.Enabled)
        Assert.All(Application.OpenForms.Cast(Of Form), Sub(f) Assert.True(f.Enabled, f.Name))
        Assert.Empty(Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal))
    End Sub

    ' The file dialog cancelled: the import form ends, and the program's windows are enabled
    ' again with no dialog left open.
    <Fact>
    Public Sub ImportImage_CancelledInTheFileDialog_LeavesTheMainWindowEnabled()
        Dim ui As frmUI = Up()
        SelectButton(ui, 30)
        ButtonPageTests.Answered(Sub() Run(ui, "tsImportImage_Click", Nothing, EventArgs.Empty),
            Sub(f)
                If TypeOf f Is diaImportFormat Then
                    CType(Member(f, "OK_Button"), Button).PerformClick()
                ElseIf TypeOf f Is diaSelectDisplay Then
                    f.DialogResult = DialogResult.OK
                    f.Close()
                ElseIf f.GetType.Name = "DialogForm" Then
                    ButtonPageTests.AllControls(f).OfType(Of Button).First(Function(x) x.Text.Replace("&", "") = "Cancel").PerformClick()
                End If
            End Sub)

        AssertNoWindowLeftDisabled(ui)
    End Sub

    ' A new clip (made with ffmpeg) through the video import, with the content folder set as the
    ' program stores it (ending in a backslash): copied, its frames read for the thumbnail strip,
    ' and put on the selected button with its thumbnail as its face.
    <Fact>
    Public Sub ImportVideo_NamedInTheFileDialog_IsCopiedAndPutOnTheButton()
        Dim ui As frmUI = Up()
        Glob("glob_ProgramSettings").ClipDirectory = Glob("MediaDir")
        Dim sName As String = "vi" & Guid.NewGuid.ToString("N").Substring(0, 6) & ".mp4"
        Dim sSrc As String = Path.Combine(Path.GetTempPath(), sName)
        MakeClip(sSrc, "blue", 2)
        Glob("glob_ButtonAvailable", New clsMediaButton With {.ButtonItemNumber = 29}, False)
        ' The model that a found SDI card sets at start (the engine stand-in has none; with no model
        ' set, every clip is refused).
        Glob("glob_ProgramSettings").LaunchPadVersion = clsProgramSettings.LaunchPad_Models.PRO_3G
        SelectButton(ui, 29)

        Imported(ui, "tsImportVideo_Click", sSrc, 29)

        Dim b As clsMediaButton = ButtonPageTests.Page().MediaButtons(29)
        Assert.Equal(clsMediaButton.SRCTypes.Video, b.SRC_Type)
        Assert.Equal(File.ReadAllBytes(sSrc), File.ReadAllBytes(b.SRC_Path.Replace("\", "/")))
        Assert.Equal("MAIN", b.VideoDestination)
        AssertFaceFromThumbnail(29, Color.Blue)
    End Sub

    ' A new audio clip named in the main window's file dialog is copied into the Audio folder and
    ' put on the selected button.
    <Fact>
    Public Sub ImportAudio_NamedInTheFileDialog_IsCopiedToTheAudioFolderAndPutOnTheButton()
        Dim ui As frmUI = Up()
        Dim sName As String = "ai" & Guid.NewGuid.ToString("N").Substring(0, 6) & ".wav"
        Dim sSrc As String = Path.Combine(Path.GetTempPath(), sName)
        File.WriteAllBytes(sSrc, New Byte(63) {})
        SelectButton(ui, 31)

        Imported(ui, "tsImportAudio_Click", sSrc, 31)

        Dim b As clsMediaButton = ButtonPageTests.Page().MediaButtons(31)
        Assert.Equal(clsMediaButton.SRCTypes.Audio, b.SRC_Type)
        Assert.Equal(Path.Combine(CStr(Glob("MediaDir")).Replace("\", "/"), "Audio", sName), b.SRC_Path.Replace("\", "/"))
        Assert.True(File.Exists(b.SRC_Path.Replace("\", "/")))
        Assert.Equal("AUDIO", b.VideoDestination)
    End Sub

    ' An image picked in the existing-media browser and gone from the folder before Done leaves
    ' Done usable for another pick.
    <Fact>
    Public Sub ExistingImage_GoneBeforeDone_DoneStaysUsable()
        Dim ui As frmUI = Up()
        Dim sName As String = "ex" & Guid.NewGuid.ToString("N").Substring(0, 6)
        Dim sPic As String = ButtonPageTests.BlankImage(sName & ".png")
        ButtonPageTests.BlankImage("Thumbs/" & sName & ".jpg")
        Glob("glob_ButtonAvailable", New clsMediaButton With {.ButtonItemNumber = 26}, False)
        SelectButton(ui, 26)
        Dim bDoneEnabled As Boolean = False
        Dim bPicked As Boolean = False
        ButtonPageTests.Answered(Sub() Run(ui, "tsExistImage_Click", Nothing, EventArgs.Empty),
            Sub(f)
                If TypeOf f Is frmExistingItems AndAlso Not bPicked Then
                    bPicked = True
                    Dim pb As clsExtItmPicBox = ButtonPageTests.AllControls(f).OfType(Of clsExtItmPicBox).First(Function(x) x._SRCFileName = sName)
                    Run(f, "IMG_Click", pb, EventArgs.Empty)
                    File.Delete(sPic)
                    Run(f, "btnDone_Click", Nothing, EventArgs.Empty)
                    bDoneEnabled = CType(Member(f, "btnDone"), Button).Enabled
                    f.Close()
                End If
            End Sub)
        Assert.True(bDoneEnabled)
        Assert.Equal(clsMediaButton.SRCTypes.None, ButtonPageTests.Page().MediaButtons(26).SRC_Type)
    End Sub

End Class
