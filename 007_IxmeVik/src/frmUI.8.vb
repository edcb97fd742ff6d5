' Sets up and persists the main form's media-button grid, the two XML parser controls and
' button-page files. InitStatCrew copies each parser's settings from glob_RTDSettings and restarts
' its timer. BuildUCMediaBtns creates the grid controls and advances iMaxButtonIndex, and
' InstanceCLSButtons then sizes glob_ButtonPage.MediaButtons from that counter, so a control's Tag
' indexes its clsMediaButton. SaveButtonPage writes glob_ButtonPage to
' "<MediaDir>ButtonPages\<title>.btn" after making a timestamped copy of any existing file. The
' open routines load a page and use a title starting with ">" to mark a failed load, which
' SaveButtonPage treats as a reason not to save.
Imports System.IO
Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

#Region "Buttons"

#End Region

#Region "Player Containers"

#End Region

#Region "Controls"

#End Region

    ''' <summary>
    ''' Configures both parser controls from the global settings; call it again after those settings
    ''' change, since each active parser is stopped, reconfigured and restarted.
    ''' </summary>
    Public Sub InitStatCrew()
        Dim bn1 As Integer
        Dim bn2 As Integer

        'Determine if XML Parser #2 needs to be displayed

        If glob_ProgramSettings.MiniMode = True Then
            Me.UcStatCrew2.Visible = False
        Else
            Me.UcStatCrew2.Visible = True
        End If

        'XML Parser #1
        If glob_RTDSettings.StatCrewXMLSrcType <> clsRTDSettings.XMLSrcType.NotSelected Then
            LOG.AddMSG("Loading XML Parser #1", False)
            ' The timer is stopped before the source, credentials and paths change and restarted
            ' only after RefreshTime is set.
            UcStatCrew1.StopTimer()
            With UcStatCrew1
                ._srctype = glob_RTDSettings.StatCrewXMLSrcType
                ._FTPPassword = glob_RTDSettings.StatCrewFTP_PWD
                ._FTPUsername = glob_RTDSettings.StatCrewFTP_Un
                .XMLSrcPath = glob_RTDSettings.StatCrewXMLPath
                .XPathDefinitionFile = glob_RTDSettings.StatCrewXPathDef
            End With
            LOG.AddMSG("XML Parser #1 SRCType = " & UcStatCrew1._srctype.ToString, False)
            LOG.AddMSG("XML Parser #1 XMLPath = " & glob_RTDSettings.StatCrewXMLPath, False)
            LOG.AddMSG("XML Parser #1 XML Def File = " & glob_RTDSettings.StatCrewXPathDef, False)
            ' A non-numeric value is replaced in the shared settings object itself, not just
            ' locally, so later readers see "30" as well.
            If Not IsNumeric(glob_RTDSettings.StatCrewRefreshTimeInSeconds) Then
                glob_RTDSettings.StatCrewRefreshTimeInSeconds = "30"
            End If
            ' The string is converted implicitly to Integer, so a numeric string with a fraction
            ' is rounded, e.g. "12.7" becomes 13.
            bn1 = glob_RTDSettings.StatCrewRefreshTimeInSeconds
            ' Only 1 to 120 seconds is accepted; "45" gives 45, while "0" or "150" falls back to
            ' 30.
            If bn1 >= 1 And bn1 < 121 Then
                UcStatCrew1.RefreshTime = bn1
            Else
                bn1 = 30
                UcStatCrew1.RefreshTime = bn1
            End If
            UcStatCrew1.StartTimer()
        Else
            LOG.AddMSG("XML Parser #1 - Not in use", False)
            UcStatCrew1.StopTimer()
            UcStatCrew1.ClearAll()
        End If


        ' Same steps as parser #1, using the StatCrew2 settings.
        If glob_RTDSettings.StatCrew2XMLSrcType <> clsRTDSettings.XMLSrcType.NotSelected Then
            LOG.AddMSG("Loading XML Parser #2", False)
            UcStatCrew2.StopTimer()
            With UcStatCrew2
                ._srctype = glob_RTDSettings.StatCrew2XMLSrcType
                ._FTPPassword = glob_RTDSettings.StatCrew2FTP_PWD
                ._FTPUsername = glob_RTDSettings.StatCrew2FTP_Un
                .XMLSrcPath = glob_RTDSettings.StatCrew2XMLPath
                .XPathDefinitionFile = glob_RTDSettings.StatCrew2XPathDef
            End With
            LOG.AddMSG("XML Parser #2 SRCType = " & UcStatCrew2._srctype.ToString, False)
            LOG.AddMSG("XML Parser #2 XML Path = " & glob_RTDSettings.StatCrew2XMLPath, False)
            LOG.AddMSG("XML Parser #2 XML Def File = " & glob_RTDSettings.StatCrew2XPathDef, False)
            If Not IsNumeric(glob_RTDSettings.StatCrew2RefreshTimeInSeconds) Then
                glob_RTDSettings.StatCrew2RefreshTimeInSeconds = "30"
            End If
            bn2 = glob_RTDSettings.StatCrew2RefreshTimeInSeconds
            If bn2 >= 1 And bn2 < 121 Then
                UcStatCrew2.RefreshTime = bn2
            Else
                bn2 = 30
                UcStatCrew2.RefreshTime = bn2
            End If
            UcStatCrew2.StartTimer()
        Else
            LOG.AddMSG("XML Parser #2 - Not in use", False)
            UcStatCrew2.StopTimer()
            UcStatCrew2.ClearAll()
        End If


    End Sub
    ''' <summary>
    ''' Creates every ucMediaBtn on the tab panels; each one's Name, Tag and thumbnail Tag take the
    ''' running iMaxButtonIndex, which is never reset here, so indices carry on from its current
    ''' value.
    ''' </summary>
    Private Sub BuildUCMediaBtns()
        Dim rows As Int32
        Dim buttonsPerRow As Int32
        Dim Xindex As Int32
        Dim Yindex As Int32
        Dim Tabcount As Int32
        Dim myNewMediaBtn As ucMediaBtn = Nothing
        Dim NumberOfBtnsToShow As Int32
        Dim buttonOffset As Int32 = 0
        Dim newLoc As Point

        ' When switcher mode is off, or in MiniMode, each row gets one extra button.
        If glob_ProgramSettings.MiniMode = True Or glob_BlackmagicSetings.EnableSwitcherMode = False Then
            buttonOffset = 1
        End If

        ' The per-row count depends on the width part of the stored form size; unknown sizes use
        ' the same count as 1280.
        If glob_ProgramSettings.frmUISize.Contains("1600x") Then
            rows = 4
            NumberOfBtnsToShow = 11 + buttonOffset
        ElseIf glob_ProgramSettings.frmUISize.Contains("1440x") Then
            rows = 4
            NumberOfBtnsToShow = 10 + buttonOffset
        ElseIf glob_ProgramSettings.frmUISize.Contains("1280x") Then
            rows = 5
            NumberOfBtnsToShow = 9 + buttonOffset
        ElseIf glob_ProgramSettings.frmUISize.Contains("1920x") Then
            rows = 5
            NumberOfBtnsToShow = 13 + buttonOffset
        Else
            rows = 5
            NumberOfBtnsToShow = 9 + buttonOffset
        End If

        'Disable scrollbars
        With Panel1
            .HorizontalScroll.Maximum = 0
            .AutoScroll = False
            .VerticalScroll.Visible = False
            .AutoScroll = True
        End With
        With Panel2
            .HorizontalScroll.Maximum = 0
            .AutoScroll = False
            .VerticalScroll.Visible = False
            .AutoScroll = True
        End With
        With Panel3
            .HorizontalScroll.Maximum = 0
            .AutoScroll = False
            .VerticalScroll.Visible = False
            .AutoScroll = True
        End With
        With Panel4
            .HorizontalScroll.Maximum = 0
            .AutoScroll = False
            .VerticalScroll.Visible = False
            .AutoScroll = True
        End With
        With Panel5
            .HorizontalScroll.Maximum = 0
            .AutoScroll = False
            .VerticalScroll.Visible = False
            .AutoScroll = True
        End With
        With Panel6
            .HorizontalScroll.Maximum = 0
            .AutoScroll = False
            .VerticalScroll.Visible = False
            .AutoScroll = True
        End With
        With Panel7
            .HorizontalScroll.Maximum = 0
            .AutoScroll = False
            .VerticalScroll.Visible = False
            .AutoScroll = True
        End With
        With Panel8
            .HorizontalScroll.Maximum = 0
            .AutoScroll = False
            .VerticalScroll.Visible = False
            .AutoScroll = True
        End With
        With Panel9
            .HorizontalScroll.Maximum = 0
            .AutoScroll = False
            .VerticalScroll.Visible = False
            .AutoScroll = True
        End With
        With Panel10
            .HorizontalScroll.Maximum = 0
            .AutoScroll = False
            .VerticalScroll.Visible = False
            .AutoScroll = True
        End With

        ' All three loops include their upper bound, so a row holds NumberOfBtnsToShow + 1
        ' buttons; e.g. at 1600 wide with the offset, NumberOfBtnsToShow is 12 and a row holds 13
        ' buttons at X = 0 to 12 × width.
        For Tabcount = 0 To glob_MaxNumberTabs
            For Yindex = 0 To glob_NumberOfButtonPage_Rows
                For Xindex = 0 To NumberOfBtnsToShow
                    myNewMediaBtn = New ucMediaBtn
                    myNewMediaBtn.Name = "Button" & iMaxButtonIndex
                    myNewMediaBtn.Tag = iMaxButtonIndex
                    myNewMediaBtn.picbox_ThumbNail.Tag = iMaxButtonIndex
                    If glob_ProgramSettings IsNot Nothing Then
                        myNewMediaBtn.UseDefaultStyle = glob_ProgramSettings.MediaBTN_DefaultStyle
                    End If


                    ' Positions come from the button's own size, so buttons sit edge to edge with
                    ' no gap.
                    newLoc.X = Xindex * myNewMediaBtn.Width
                    newLoc.Y = Yindex * myNewMediaBtn.Height
                    myNewMediaBtn.Location = newLoc

                    ' Tab numbers 1 to 10 map one-to-one onto Panel1 to Panel10.
                    Select Case Tabcount + 1
                        Case 1
                            Panel1.Controls.Add(myNewMediaBtn)
                            Exit Select
                        Case 2
                            Panel2.Controls.Add(myNewMediaBtn)
                            Exit Select
                        Case 3
                            Panel3.Controls.Add(myNewMediaBtn)
                            Exit Select
                        Case 4
                            Panel4.Controls.Add(myNewMediaBtn)
                            Exit Select
                        Case 5
                            Panel5.Controls.Add(myNewMediaBtn)
                            Exit Select
                        Case 6
                            Panel6.Controls.Add(myNewMediaBtn)
                            Exit Select
                        Case 7
                            Panel7.Controls.Add(myNewMediaBtn)
                            Exit Select
                        Case 8
                            Panel8.Controls.Add(myNewMediaBtn)
                            Exit Select
                        Case 9
                            Panel9.Controls.Add(myNewMediaBtn)
                            Exit Select
                        Case 10
                            Panel10.Controls.Add(myNewMediaBtn)
                            Exit Select
                    End Select

                    ' Every button's events go to the same shared handlers, which can tell buttons
                    ' apart by the Tag set above.
                    AddHandler myNewMediaBtn._MouseUp, AddressOf myMouseUp
                    AddHandler myNewMediaBtn.clsMediaBtnUpdate_Loop, AddressOf UpdateClsMediaBtn_Loop
                    AddHandler myNewMediaBtn.clsMediaBtnUpdate_BugOverlay, AddressOf UpdateClsMediaBtn_ShowBug
                    AddHandler myNewMediaBtn.clsMediaBtnUpdate_Transition, AddressOf UpdateClsMediaBtn_Transition
                    ' The counter moves only after the button is placed and wired, so its final
                    ' value is the number of buttons created.
                    iMaxButtonIndex += 1
                Next
            Next
        Next
    End Sub
    ''' <summary>
    ''' Gives glob_ButtonPage one fresh clsMediaButton for each index from 0 to iMaxButtonIndex - 1,
    ''' so it relies on BuildUCMediaBtns having run first; it returns without changes while
    ''' ucPlayCntrl is Nothing.
    ''' </summary>
    Private Sub InstanceCLSButtons()
        Dim IC As Int32 = 0
        If ucPlayCntrl Is Nothing Then Exit Sub
        ' ReDim without Preserve discards any loaded page, and the upper bound iMaxButtonIndex - 1
        ' gives exactly one slot per created button.
        ReDim glob_ButtonPage.MediaButtons(iMaxButtonIndex - 1)

        For IC = 0 To iMaxButtonIndex - 1
            glob_ButtonPage.MediaButtons(IC) = New clsMediaButton
            glob_ButtonPage.MediaButtons(IC).ButtonItemNumber = IC
        Next

        ReDim glob_ButtonPage.MediaButtons(iMaxButtonIndex - 1)

        For IC = 0 To iMaxButtonIndex - 1
            glob_ButtonPage.MediaButtons(IC) = New clsMediaButton
            glob_ButtonPage.MediaButtons(IC).ButtonItemNumber = IC
        Next
    End Sub

    ''' <summary>
    ''' Centres the side panel in the space to the right of Panel1, lines its top up with the tab
    ''' selector and makes it as tall as both together.
    ''' </summary>
    Private Sub MoveInputPreviewSidePanel()
        Dim p As New Drawing.Point
        p = Me.Panel1.Location
        p.X += Panel1.Width
        p.Y = Me.gboxTabSelect.Location.Y
        Dim w As Int32
        ' Example: Panel1 at X 10 and 1200 wide, form 1600 wide, side panel 300 wide: p.X = 1210,
        ' gap = 90, half minus 2 = 43, final X = 1253; a negative gap is clamped to 0, so the
        ' panel goes right after Panel1.
        w = Me.Width - p.X
        w -= InputPreviewSidePanel.Width
        w = CInt(w / 2) - 2
        If w < 0 Then w = 0
        p.X += w
        Me.InputPreviewSidePanel.Height = Panel1.Height + gboxTabSelect.Height
        Me.InputPreviewSidePanel.Location = p


    End Sub
    ''' <summary>
    ''' Asks the user to confirm a change to the selected button's loop flag; only the flag in
    ''' glob_ButtonPage changes.
    ''' </summary>
    Private Sub ToggleLoopModeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim res As MsgBoxResult
        Me.bMouseDown = False
        ' A value of -1 means no button is selected; it is used directly as the array index below.
        If iSelectedButtonTagNumber = -1 Then Exit Sub

        If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).LoopMedia = False Then
            res = MsgBox("Media is currently set to PLAY ONCE" & vbNewLine & "Set it to LOOP INFINITELY?", MsgBoxStyle.YesNo, "Change Loop")
            If res = MsgBoxResult.Yes Then
                glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).LoopMedia = True
            End If
        Else
            res = MsgBox("Media is currently set to LOOP INFINITELY" & vbNewLine & "Set it to PLAY ONCE?", MsgBoxStyle.YesNo, "Change Loop")
            If res = MsgBoxResult.Yes Then
                glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).LoopMedia = False
            End If
        End If

    End Sub
    Private Sub SaveButtonsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveButtonsToolStripMenuItem.Click
        SaveButtonPage()
    End Sub
    Private Sub SaveButtonPageAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveButtonPageAsToolStripMenuItem.Click
        SaveButtonPage(True)
    End Sub
    ''' <summary>
    ''' The form title is the page name, so a non-blank title saves silently under that name and a
    ''' blank one makes the user pick a name; bCalledByAutoSave suppresses the first prompt and the
    ''' empty-page question.
    ''' </summary>
    Public Sub SaveButtonPage(Optional ByVal SaveAs As Boolean = False, Optional ByVal bCalledByAutoSave As Boolean = False)
        'v.144 Fix for multiple media error see function below
        Dim FName As String
        Dim FullPath As String = ""
        Dim BtnFilePath As String
        Dim iCount As Int32
        Dim ButtonPageResult As MsgBoxResult
        Dim bFoundMedia As Boolean

        Dim Original_Title As String = Me.Text
        Dim MediaCnt As Int32

        If glob_AdminFeaturesLocked Then Exit Sub
        ' A title containing ">" is the marker the open routines set after a failed or missing
        ' load, so saving then would overwrite a real page with unrelated data.
        If Me.Text.Contains(">") Then Exit Sub
        If glob_ButtonPage Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons.Length <= 0 Then Exit Sub

        ' Clearing the title sends Save As down the prompt path; Original_Title restores it if the
        ' user cancels.
        If SaveAs Then
            Me.Text = ""
        End If


        If Me.Text = String.Empty And bCalledByAutoSave = False Then
            'User has not saved this playlist before, so allow them to save it

            FName = InputBox("Enter Name for Button Page", "ButtonPage Name", Me.Text)
            FName = FName.Trim
            FName = CleanString4Paths(FName)
            If FName = "" Then
                'User bailed out
                Me.Text = Original_Title
                Exit Sub
            End If
        Else
            FName = Me.Text

            'Check Stored File Name for those pesky ">> here" characters
            'This can happen if the source directory becomes unavailable
            If FName.Contains(">") Then Exit Sub

            ' An autosave with no title still prompts, since there is no name to save under.
            If FName.Trim = String.Empty And bCalledByAutoSave Then
                FName = InputBox("Enter Name for Button Page", "ButtonPage Name", Me.Text)
                FName = FName.Trim
                FName = CleanString4Paths(FName)
                If FName = "" Then
                    'User bailed out
                    Me.Text = Original_Title
                    Exit Sub
                End If
            End If

            ' The page counts as empty only when every button's SRC_Type is None; the loop stops
            ' at the first button with media.
            For iCount = 0 To glob_ButtonPage.MediaButtons.Length - 1
                Select Case glob_ButtonPage.MediaButtons(iCount).SRC_Type
                    Case clsMediaButton.SRCTypes.None
                        'Ignore
                    Case Else
                        'Flag
                        bFoundMedia = True
                        Exit For
                End Select
            Next

            If bFoundMedia = False Then
                ' Autosave skips empty pages without asking; a manual save asks first, and only
                ' Yes carries on.
                If bCalledByAutoSave = True Then Exit Sub

                ButtonPageResult = MsgBox("This button page is EMPTY." & vbNewLine & _
                                          "Are you SURE you want to save it?", MsgBoxStyle.YesNo, "Save empty button page")
                Select Case ButtonPageResult
                    Case MsgBoxResult.Ignore, MsgBoxResult.No, MsgBoxResult.Abort, MsgBoxResult.Cancel
                        Exit Sub
                End Select
            End If
        End If
        ' The shared MediaDir is given a trailing backslash so the string joins below form a valid
        ' path.
        If MediaDir.EndsWith("\") = False Then MediaDir &= "\"
        FullPath = MediaDir & "ButtonPages\"
        If Directory.Exists(FullPath) = False Then Directory.CreateDirectory(FullPath)

        FullPath &= FName


        'Count the number of controls
        MediaCnt += Panel1.Controls.Count
        ' The total control count over the ten panels is compared with the array length; a shorter
        ' array means some buttons have no data, so nothing is written.
        MediaCnt += Panel2.Controls.Count
        MediaCnt += Panel3.Controls.Count
        MediaCnt += Panel4.Controls.Count
        MediaCnt += Panel5.Controls.Count
        MediaCnt += Panel6.Controls.Count
        MediaCnt += Panel7.Controls.Count
        MediaCnt += Panel8.Controls.Count
        MediaCnt += Panel9.Controls.Count
        MediaCnt += Panel10.Controls.Count
        If glob_ButtonPage.MediaButtons.Length < MediaCnt Then
            LOG.AddMSG("frmUI->SaveButtonPage Number of MediaButtons in Global ButtonPage does not equal number of controls in frmUI panels", True)
            LOG.AddMSG("Number of Controls = " & MediaCnt.ToString & _
                       vbCrLf & ". Number of media buttons in GlobBtnPage = " & glob_ButtonPage.MediaButtons.Length.ToString, False)
            ' Failure is reported by log and dialog only; the title and the existing file stay as
            ' they were.
            If Me Is Nothing Then Exit Sub
            If Me.IsDisposed Then Exit Sub
            Using diaRes As New diaMsgBox("There was a problem saving this button page. Please refer to log file", "Error Saving", True, True, False, True, False, 1)
                diaRes.ShowDialog(Me)
                diaRes.Close()
                diaRes.Dispose()
            End Using

        Else
            'v144 - Moved file check to here - Need to confirm that File DOES EXIST before copy

            'Add the file extension
            BtnFilePath = FullPath & ".btn"

            'TESTING BLOCK TO BACKUP BUTTON FILES TO ALLOW BETTER CORRUPT FILE ISOLATION
            If File.Exists(BtnFilePath) Then
                'Build date and time suffix for the backup copy
                Dim NewFilePath As String
                ' The date and time parts are joined without zero padding, so month 1 day 12 and
                ' month 11 day 2 both give "112"; the copy is named "<name>.<stamp>", which
                ' RecoverCorruptButtonPage's "<name>.*" search also finds.
                Dim backupFilename As String = ""
                backupFilename &= Now.Date.Year.ToString.Trim
                backupFilename &= Now.Date.Month.ToString.Trim
                backupFilename &= Now.Date.Day.ToString.Trim
                backupFilename &= Now.TimeOfDay.Hours.ToString.Trim
                backupFilename &= Now.TimeOfDay.Minutes.ToString.Trim
                backupFilename &= Now.TimeOfDay.Seconds.ToString.Trim

                NewFilePath = FullPath & "." & backupFilename
                ' Overwrite is False, so a second save in the same second fails to copy; that is
                ' logged and the save still goes ahead.
                Try
                    System.IO.File.Copy(BtnFilePath, NewFilePath, False)

                Catch ex As Exception
                    If ex IsNot Nothing Then
                        If ex.Message IsNot Nothing Then LOG.AddMSG("Could not create copy fo current button page. " & ex.Message, True)
                    End If
                End Try

            End If

            'v143 - Store and Reload names
            With glob_ButtonPage
                ' The ten tab captions are stored with the page so they can be restored when it is
                ' loaded.
                .TabNames = New String() {rbtnTab1.Text, rbtnTab2.Text, rbtnTab3.Text, rbtnTab4.Text, rbtnTab5.Text, rbtnTab6.Text, rbtnTab7.Text, rbtnTab8.Text, rbtnTab9.Text, rbtnTab10.Text}
            End With
            glob_ButtonPage.ButtonPageVersion = 1
            SerializeXmlData(BtnFilePath, glob_ButtonPage)
            ' The title takes the saved name so later saves reuse it without prompting.
            Me.Text = FName 'Update Form Title

            ' The remembered path is changed in memory only; no SaveGlobProgramSettings call
            ' follows in this method, unlike UserOpenButtonPage.
            If glob_ProgramSettings.AutoLoadLastUsedBtnPage = True Then
                glob_ProgramSettings.LastUsedBtnPage = BtnFilePath
            End If
        End If
    End Sub

    Private Sub OpenButtonPageToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenButtonPageToolStripMenuItem.Click
        OpenButtonPage()
    End Sub
    ''' <summary>
    ''' An empty AutoOpenPath means the user picks a page; otherwise the given path is loaded with
    ''' no dialog.
    ''' </summary>
    Private Function OpenButtonPage(Optional ByVal AutoOpenPath As String = "") As Boolean
        Dim bLoadComplete As Boolean = False

        If AutoOpenPath = "" Then
            bLoadComplete = UserOpenButtonPage()
        Else
            bLoadComplete = OpenLastButtonPage(AutoOpenPath)
        End If

        ' After a failed or cancelled load, the looping and padding steps below are skipped.
        If bLoadComplete = False Then Exit Function
        ForceLoopOnImages()
        ' A page saved with fewer buttons than the grid now holds is extended; e.g. 120 saved
        ' entries with iMaxButtonIndex 130 adds indices 120 to 129, growing the array one slot at
        ' a time.
        If glob_ButtonPage.MediaButtons.Length < iMaxButtonIndex Then
            'v138 Ensure invisible buttons exist
            For ib As Integer = glob_ButtonPage.MediaButtons.Length To iMaxButtonIndex - 1
                ReDim Preserve glob_ButtonPage.MediaButtons(ib)
                glob_ButtonPage.MediaButtons(ib) = New clsMediaButton
                ' A separate clsMediaButton carrying the index is passed to glob_ButtonAvailable
                ' with False; the one stored in the array is a plain new instance.
                Dim clbbtn As New clsMediaButton
                clbbtn.ButtonItemNumber = ib
                glob_ButtonAvailable(clbbtn, False)
            Next
        End If

    End Function

    ''' <summary>
    ''' Every button whose source is an image is set to loop, overriding the flag stored in the
    ''' loaded page.
    ''' </summary>
    Private Sub ForceLoopOnImages()
        If glob_ButtonPage Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons.Length <= 0 Then Exit Sub

        For Each mBTN As clsMediaButton In glob_ButtonPage.MediaButtons
            If mBTN.SRC_Type = clsMediaButton.SRCTypes.Image Then
                mBTN.LoopMedia = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows diaExistTmpAudio in button-page mode and loads the chosen file; True only when
    ''' deserialization succeeds.
    ''' </summary>
    Private Function UserOpenButtonPage() As Boolean


        If Me Is Nothing Then Return Nothing
        If Me.IsDisposed Then Return Nothing
        Using diaLoad As New diaExistTmpAudio
            diaLoad.CurrentType = diaExistTmpAudio.FileType_.ButtonPage
            If diaLoad.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

                Dim sPath As String = diaLoad.txtSelectedTemplatePath.Text
                If sPath = String.Empty Then Return False

                ' On success the title becomes the file name without extension, which
                ' SaveButtonPage later reuses as the save name.
                If DeserializeButtonPageXML(sPath) Then
                    If System.IO.Path.GetFileNameWithoutExtension(sPath).Trim <> "" Then
                        Me.Text = System.IO.Path.GetFileNameWithoutExtension(sPath)
                    End If
                    ' The path is saved to settings at once here, so auto-load finds it on the
                    ' next start.
                    If glob_ProgramSettings.AutoLoadLastUsedBtnPage = True Then
                        glob_ProgramSettings.LastUsedBtnPage = sPath
                        SaveGlobProgramSettings()
                    End If
                    Return True
                Else
                    'v137 - Serialize Button Page - Failed - Don't do this
                    Me.Text = ">Last used button page failed to deserialize"
                    LOG.AddMSG("Last used button page failed to deserialize", True)
                    Return False
                End If
            Else
                Return False
            End If
        End Using
    End Function
    ''' <summary>
    ''' Loads a page from a known path at start-up; a missing file or a failed load leaves a "&gt;"
    ''' title that blocks saving, as in UserOpenButtonPage.
    ''' </summary>
    Private Function OpenLastButtonPage(ByVal AutoOpenPath As String) As Boolean

        If Me Is Nothing Then Return Nothing
        If Me.IsDisposed Then Return Nothing
        If File.Exists(AutoOpenPath) Then


            If DeserializeButtonPageXML(AutoOpenPath) Then
                ' A blank file name returns False even after deserialization succeeded, and the
                ' title is then not changed.
                If System.IO.Path.GetFileNameWithoutExtension(AutoOpenPath).Trim <> "" Then
                    LOG.AddMSG("SUCCESS: AutoOpen " & AutoOpenPath, False)
                    Me.Text = System.IO.Path.GetFileNameWithoutExtension(AutoOpenPath)
                    Return True
                Else
                    LOG.AddMSG("Last used button page invalid file name", True)
                    Return False
                End If
            Else
                Me.Text = ">Last used button page failed to deserialize - AutoOpen Last Used"
                LOG.AddMSG("Last used button page failed to deserialize", True)
                Return False
            End If
        Else
            Me.Text = ">Last used button page is missing"
            LOG.AddMSG("Last used button page is missing", True)
            Return False
        End If


    End Function
    ''' <summary>
    ''' Collects up to five files named "&lt;name&gt;.*" in the page's folder, newest first by last
    ''' write time; this includes the .btn file itself and the timestamped copies SaveButtonPage
    ''' makes.
    ''' </summary>
    Private Sub RecoverCorruptButtonPage(ByVal sFullPath As String)

        If File.Exists(sFullPath) Then
            Dim BName As String = Path.GetFileNameWithoutExtension(sFullPath)
            Dim basedir As String = Path.GetDirectoryName(sFullPath)
            Dim di = New IO.DirectoryInfo(basedir)
            Dim allbackups() As String = (From backupfile In di.GetFiles(BName & ".*") _
                                      Order By backupfile.LastWriteTime Descending _
                                        Select backupfile.FullName).Take(5).ToArray
            If allbackups Is Nothing Then Exit Sub

            ' The .btn file matches the pattern itself, so more than one entry means at least one
            ' other matching file, such as a backup, exists.
            If allbackups.Length > 1 Then

                For I = 0 To allbackups.Length - 1
                Next
            End If
        End If

    End Sub

End Class
