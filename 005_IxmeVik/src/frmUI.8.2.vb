' Handles editing of the main form's grid of media buttons: settings dialogs opened from the menu,
' the right-click context menu, and changes to the button page held in memory (clear, paste, move,
' rename, reset). Mouse handlers on each button's thumbnail PictureBox parse its Tag into an index
' and store it in iSelectedButtonTagNumber. A left click then goes to preview. A right click
' builds a context menu by hiding every item and showing only the ones that fit the button's
' source type. The menu commands act on that shared selected index, hand updated clsMediaButton
' records to glob_ButtonAvailable, and redraw with RefreshCurrentTabOnly. On-screen controls are
' always found by the name "Button" followed by the index.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Newtonsoft
Imports System.Windows.Threading


Imports System.Net.Sockets

Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the output settings dialog only while admin features are unlocked.
    ''' </summary>
    Private Sub NDIOutputsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NDIOutputsToolStripMenuItem.Click
        If glob_AdminFeaturesLocked = False Then
            Using setbox As New diaNDIOutputSettings
                setbox.ShowDialog(Me)
                setbox.Close()
                ' bRestartNeeded is read after the modal dialog returns, so a setting changed
                ' inside the dialog that needs a restart closes the main form here.
                If bRestartNeeded Then Me.Close()
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Resets one slot, both the visible control and its stored record. If no control named
    ''' "Button" &amp; BtnNum exists, indexing the empty Find result throws. The same happens if the
    ''' control is not a ucMediaBtn. Either way the catch leaves Btn as Nothing and the call does
    ''' nothing.
    ''' </summary>
    Private Sub ClearBtn(ByVal BtnNum As Integer)
        Dim Btn As ucMediaBtn = Nothing
        Try
            'set source
            Btn = Me.Controls.Find("Button" & BtnNum, True)(0)
        Catch ex As Exception
            Btn = Nothing
        End Try
        If Not Btn Is Nothing Then
            If Not Btn.picbox_ThumbNail.BackgroundImage Is Nothing Then
                ' The bitmap is disposed before its reference is dropped, so its image resources
                ' are released now rather than at finalization.
                Btn.picbox_ThumbNail.BackgroundImage.Dispose()
                Btn.picbox_ThumbNail.BackgroundImage = Nothing
            End If
            Btn.ThumbNailLabel = ""
            ' Builds a new empty record (type None, empty paths) for the same index instead of
            ' changing the old object. MoveButton depends on this, because it has already placed
            ' that old object at another index.
            Dim newbtn As New clsMediaButton With {.ButtonItemNumber = BtnNum, .SRC_Type = clsMediaButton.SRCTypes.None, .SRC_Path = "", .ThumbnailPath = "", .VideoDestination = ""}
            ' Empties any linked entries the constructor may have created, but only if the list
            ' exists.
            If Not newbtn.LinkedGUIDList Is Nothing Then newbtn.LinkedGUIDList.Clear()
            glob_ButtonAvailable(newbtn, True)
            Me.RefreshCurrentTabOnly()
        End If
    End Sub

    ''' <summary>
    ''' Pastes a clsMediaButton from the clipboard into the selected slot. It gives the paste a new
    ''' GUID, strips its hotkey and schedule, stores it, and then clears the clipboard.
    ''' </summary>
    Private Sub PasteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tsEditPaste.Click
        ' The item is disabled on every attempt, even a failed one. RightClickMenu_ELSE shows
        ' Paste only while it is enabled, so it stays hidden on empty slots until something
        ' enables it again.
        tsEditPaste.Enabled = False
        bMouseDown = False 'cheap fix to loading into UI due to race condition with other events
        ' -1 means no button is selected; myMouseUp and myMouseDblClick set this index.
        If iSelectedButtonTagNumber <> -1 Then
            Dim iData As IDataObject = Nothing
            Dim fError As Boolean = False
            Dim dataType As Type
            Try
                ' If reading the clipboard throws, for example because another process holds it
                ' open, fError skips the whole paste.
                iData = Clipboard.GetDataObject()
            Catch sEx As Exception
                fError = True
            End Try
            If Not fError Then
                dataType = GetType(clsMediaButton)
                ' Only data stored under the clsMediaButton type is accepted; text, files and
                ' other formats are ignored.
                If iData.GetDataPresent(dataType) Then
                    Dim newButton As New clsMediaButton
                    ' The instance created by New is replaced at once by the object taken from the
                    ' clipboard.
                    newButton = DirectCast(iData.GetData(dataType), clsMediaButton)
                    ' Retargets the pasted record to the slot that was right-clicked rather than
                    ' the slot it was copied from. The next step gives it a fresh GUID so it never
                    ' shares an identity with its source.
                    newButton.ButtonItemNumber = iSelectedButtonTagNumber
                    'FIX 10/9/15 -issue 123
                    newButton.ButtonGUID = System.Guid.NewGuid.ToString
                    'END OF FIX
                    'FIX 5/22/15 2099 - Force an hotkey to get cleared.
                    If Not String.IsNullOrEmpty(newButton.HotKeyChar.Trim()) And newButton.HotKeyChar.Trim().ToUpper() <> "NONE" Then
                        'need to clear to prevent error on pasted button
                        Dim diamsg2 As New diaMsgBox("Note: To prevent error, the pasted button's hotkey value has been cleared.",
                                                     "Hotkey Removed", True, False, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                        ' Reached only when the trimmed hotkey is non-blank and is not NONE in any
                        ' letter case. The notice is shown modally before the hotkey is blanked.
                        diamsg2.ShowDialog(Me)
                        diamsg2.Close()
                        diamsg2.Dispose()
                        newButton.HotKeyChar = String.Empty
                    End If
                    'END OF FIX
                    'FIX 3/30/16  - remove any schedule associated with pasted into button location!
                    If Not newButton.ButtonSchedule Is Nothing AndAlso newButton.ButtonSchedule.IsScheduled = True Then
                        ' Only the IsScheduled flag is turned off; the schedule object and its
                        ' other settings still travel with the pasted record.
                        newButton.ButtonSchedule.IsScheduled = False
                        Dim diamsg2 As New diaMsgBox("Note: To prevent error, the pasted button's schedule has been cleared.",
                                                     "Schedule Removed", True, False, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                        ' Each notice dialog is shown, closed and disposed in turn, so the user
                        ' confirms each removal separately.
                        diamsg2.ShowDialog(Me)
                        diamsg2.Close()
                        diamsg2.Dispose()
                    End If
                    'end of fix.
                    glob_ButtonAvailable(newButton, True)
                    ' Clearing the clipboard after storing means the same copied button cannot be
                    ' pasted a second time.
                    Clipboard.Clear()
                    '**********************************
                    Me.RefreshCurrentTabOnly()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Renames the selected button. InputBox returns an empty string on Cancel, so Cancel, like a
    ''' blank entry, changes nothing.
    ''' </summary>
    Private Sub tsEditDescription_Click(sender As Object, e As EventArgs) Handles tsEditDescription.Click
        bMouseDown = False 'cheap fix to loading into UI due to race condition with other events
        If iSelectedButtonTagNumber <> -1 Then
            Dim newDesc As String = InputBox("Enter New Description", "Change Label")
            ' Cleaning happens before the blank test, so if cleaning strips every character the
            ' description is left unchanged.
            newDesc = modGlobals.CleanString4Paths(newDesc)
            If newDesc.Trim() <> "" Then
                ' The control's label is updated first. The stored record's description follows
                ' only if all the checks below pass.
                Dim Btn As ucMediaBtn = Me.Controls.Find("Button" & iSelectedButtonTagNumber, True)(0)
                If Not Btn Is Nothing Then
                    Btn.ThumbNailLabel = newDesc
                End If
                'update listing in memory
                If Not glob_ButtonPage Is Nothing AndAlso
                        Not glob_ButtonPage.MediaButtons Is Nothing AndAlso
                        glob_ButtonPage.MediaButtons.Length > 0 AndAlso
                        glob_ButtonPage.MediaButtons.Length > iSelectedButtonTagNumber AndAlso
                        Not glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber) Is Nothing Then
                    ' The checks above keep the index inside the array. For example, with Length
                    ' 60 only indices 0 to 59 are written.
                    glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).ButtonDescription = newDesc
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves the record itself, not a copy. Example, moving 3 to 7: the record at index 3 gets
    ''' ButtonItemNumber 7 and is stored, then ClearBtn(3) writes a new empty record for slot 3. The
    ''' page is then saved and the tab redrawn. When source and destination are equal, the record is
    ''' only stored again and saved.
    ''' </summary>
    Public Sub MoveButton(ByVal iSrcBtnID As Integer, ByVal iDstBtnID As Integer) 'TCP CMD
        If Not glob_ButtonPage Is Nothing AndAlso
                        Not glob_ButtonPage.MediaButtons Is Nothing AndAlso
                        glob_ButtonPage.MediaButtons.Length > 0 AndAlso
                        Not glob_ButtonPage.MediaButtons(iSrcBtnID) Is Nothing Then
            Dim newBtn As clsMediaButton = glob_ButtonPage.MediaButtons(iSrcBtnID)
            newBtn.ButtonItemNumber = iDstBtnID
            glob_ButtonAvailable(newBtn, True)
            ' Clearing must follow the store. ClearBtn builds a separate empty record, so the
            ' moved object keeps its new number.
            If iSrcBtnID <> iDstBtnID Then ClearBtn(iSrcBtnID)
            SaveButtonPage(False, True)
            Me.RefreshCurrentTabOnly()
        End If
    End Sub

    Private Sub NewButtonPageToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewButtonPageToolStripMenuItem.Click
        ButtonPageNewButtonPage()
    End Sub
    ''' <summary>
    ''' Resets the whole page after confirmation. It replaces glob_ButtonPage with an empty
    ''' clsButtonPage, blanks every button control, stores an empty record for each index, restores
    ''' the default tab captions, clears the window title, and saves.
    ''' </summary>
    Private Sub ButtonPageNewButtonPage()
        ' Stops if the form has already been disposed, so no dialog is shown on a dead form.
        If (Not Me Is Nothing) = False Or Me.IsDisposed = True Then Exit Sub
        Dim r As DialogResult
        Using diaBox As New diaMsgBox("Are you sure?",
                                      "Clear Button Page?",
                                      True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
            r = diaBox.ShowDialog(Me)
            diaBox.Close()
            If Not diaBox Is Nothing Then diaBox.Dispose()
        End Using
        ' Either Yes or OK counts as confirmation.
        If r = DialogResult.Yes Or r = DialogResult.OK Then
            glob_ButtonPage = New clsButtonPage() 'This Replaces the objects in memory
            'update thumbnail source & backimage(single image - single video)
            Dim TotalButtonCnt As Integer = 0
            Dim X As Integer = 0
            ' Adds up the button counts of Panel1 to Panel10. Example: counts of 20, 20 and 20 for
            ' the first three panels and 0 for the rest give 60, so Button0 to Button59 are reset.
            For X = 1 To 10 'Supports up to 10 Panels
                TotalButtonCnt += GetButtonsPerPage("Panel" & X)
            Next
            show_working_splash()
            ' Relies on the buttons being numbered from 0 with no gaps across all panels, because
            ' indices run straight from 0 to the total minus 1.
            For X = 0 To TotalButtonCnt - 1
                Dim tBtn As ucMediaBtn = Me.Controls.Find("Button" & X, True)(0)
                If Not tBtn.picbox_ThumbNail.BackgroundImage Is Nothing Then
                    tBtn.picbox_ThumbNail.BackgroundImage.Dispose()
                    tBtn.picbox_ThumbNail.BackgroundImage = Nothing
                End If
                tBtn.ThumbNailLabel = ""
                tBtn.MediaType = ucMediaBtn.SRCTypes.None
                ' Passes False as the second argument, where the other callers in this class pass
                ' True. Only ButtonItemNumber is set on the record.
                glob_ButtonAvailable(New clsMediaButton With {.ButtonItemNumber = X}, False) 'clear all buttons!
            Next
            ' The working splash covers just the per-button loop, which is the slow part for large
            ' pages.
            hide_working_splash()
            Me.rbtnTab1.Text = "Page1"
            Me.rbtnTab2.Text = "Page2"
            Me.rbtnTab3.Text = "Page3"
            Me.rbtnTab4.Text = "Page4"
            Me.rbtnTab5.Text = "Page5"
            Me.rbtnTab6.Text = "Page6"
            Me.rbtnTab7.Text = "Page7"
            Me.rbtnTab8.Text = "Page8"
            Me.rbtnTab9.Text = "Page9"
            Me.rbtnTab10.Text = "Page10"

            Me.RefreshCurrentTabOnly()
            ' The title is blanked because the page no longer matches whatever it showed before.
            Me.Text = ""
            ' Saves right away, so the empty page replaces the stored one.
            SaveButtonPage(True, False)
        End If
    End Sub

    ''' <summary>
    ''' Opens the external data settings. Unlike the system and output settings, it is not blocked
    ''' by glob_AdminFeaturesLocked.
    ''' </summary>
    Private Sub ExternalDataToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExternalDataToolStripMenuItem.Click
        If (Not Me Is Nothing) = False Or Me.IsDisposed = True Then Exit Sub
        Using extBox As New frmExternalDataSettings

            extBox.ShowDialog(Me)
            extBox.Close()
            extBox.Dispose()
        End Using
    End Sub

    ''' <summary>
    ''' Opens system settings only while admin features are unlocked, and closes the main form if
    ''' the dialog leaves bRestartNeeded set.
    ''' </summary>
    Private Sub SystemSettingsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SystemSettingsToolStripMenuItem.Click
        If (Not Me Is Nothing) = False Or Me.IsDisposed = True Then Exit Sub
        If glob_AdminFeaturesLocked = False Then
            Using setbox As New frmSysSettings
                setbox.ShowDialog(Me)
                setbox.Close()
                If bRestartNeeded Then Me.Close()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Builds a single message from the product version and the two support-expiry strings, shown
    ''' uppercased. The temporary-license lines are added only when SoftwareTempLicense is
    ''' non-empty.
    ''' </summary>
    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click
        'Simple MsgBox about the version of SW and expiration data...
        Dim sMsg As String = ""
        sMsg &= "Launchpad by ObraVia Version: " & Application.ProductVersion & vbCrLf
        sMsg &= "Hardware Support Expires: " & glob_ProgramSettings.HardwareWarrantyDate.ToUpper & vbCrLf
        sMsg &= "Software Support Expires: " & glob_ProgramSettings.SoftwareWarrantyDate.ToUpper & vbCrLf
        If glob_ProgramSettings.SoftwareTempLicense <> "" Then
            sMsg &= "<<<<<<<< TEMPORARY LICENSE WARNING >>>>>>>>" & vbCrLf
            sMsg &= "LICENSE WILL EXPIRE " & glob_ProgramSettings.SoftwareTempLicense & vbCrLf
        End If
        MsgBox(sMsg, MsgBoxStyle.Information, "About...")
    End Sub

    Private Sub VisitObraViaWebsiteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VisitObraViaWebsiteToolStripMenuItem.Click
        ' Opens a fixed web address with the system's default handler for it.
        System.Diagnostics.Process.Start("http://www.obravia.com")
    End Sub

    ''' <summary>
    ''' Sets LoopMedia on the stored record only; nothing is redrawn or saved here. Tag must pass
    ''' IsNumeric. CInt rounds half to even, so "2.5" maps to index 2 and "3.5" to index 4.
    ''' </summary>
    Private Sub UpdateClsMediaBtn_Loop(ByVal Tag As String, ByVal Looping As Boolean)
        'Here just update data structure
        If Not glob_ButtonPage Is Nothing AndAlso Not glob_ButtonPage.MediaButtons Is Nothing AndAlso glob_ButtonPage.MediaButtons.Length > 0 Then
            If Tag <> "" AndAlso IsNumeric(Tag) Then
                Dim iTag As Integer = CInt(Tag)
                If Not glob_ButtonPage.MediaButtons(iTag) Is Nothing Then
                    glob_ButtonPage.MediaButtons(iTag).LoopMedia = Looping
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same pattern as UpdateClsMediaBtn_Loop, but it writes the flag into ShowOnBackgroundLayer
    ''' and touches the record only.
    ''' </summary>
    Private Sub UpdateClsMediaBtn_ShowBug(ByVal Tag As String, ByVal ShowBug As Boolean)
        'Here just update data structure
        If Not glob_ButtonPage Is Nothing AndAlso Not glob_ButtonPage.MediaButtons Is Nothing AndAlso glob_ButtonPage.MediaButtons.Length > 0 Then
            If Tag <> "" AndAlso IsNumeric(Tag) Then
                Dim iTag As Integer = CInt(Tag)
                If Not glob_ButtonPage.MediaButtons(iTag) Is Nothing Then
                    glob_ButtonPage.MediaButtons(iTag).ShowOnBackgroundLayer = ShowBug
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes the transition name, curve and duration to the stored record. The bounds test means
    ''' that with Length 10, Tag "9" is written and Tag "10" is skipped.
    ''' </summary>
    Private Sub UpdateClsMediaBtn_Transition(ByVal Tag As String, ByVal sTransitionName As String, ByVal sTransitionCurve As String, ByVal dTransitionDuration As Double)
        'Here just update data structure
        If Tag <> "" AndAlso IsNumeric(Tag) Then
            Dim iTag As Integer = CInt(Tag)
            If Not glob_ButtonPage.MediaButtons Is Nothing AndAlso glob_ButtonPage.MediaButtons.Length >= iTag + 1 Then
                glob_ButtonPage.MediaButtons(iTag).TransitionName = sTransitionName
                glob_ButtonPage.MediaButtons(iTag).TransitionCurve = sTransitionCurve
                glob_ButtonPage.MediaButtons(iTag).TransitionDuration = dTransitionDuration
            End If
        End If
    End Sub

    ''' <summary>
    ''' A double click only does something on an empty slot (SRC_Type None). It forwards to
    ''' myMouseUp with bForceRightClick True, so the create/import menu opens as if the button had
    ''' been right-clicked.
    ''' </summary>
    Private Sub myMouseDblClick(sender As Object, e As MouseEventArgs)
        If Not glob_ButtonPage.MediaButtons Is Nothing Then
            Dim iTag As Integer = -1
            Dim bError As Boolean = False
            Try
                ' The catch is hit when sender is not a PictureBox or its Tag is Nothing. Those
                ' cases are logged and end the handler.
                Integer.TryParse(DirectCast(sender, PictureBox).Tag.ToString, iTag)
            Catch ex As Exception
                iTag = -1
                bError = True
            End Try
            If bError Then
                modGlobals.LOG.AddMSG("Could not determine button index ", True)
                Exit Sub
            End If
            If iTag >= 0 Then
                iSelectedButtonTagNumber = iTag
            Else
                modGlobals.LOG.AddMSG("Could not determine button index; index = -1 ", True)
                Exit Sub
            End If
            ' An index at or beyond the array length is rejected. For example, with Length 60,
            ' index 60 is refused.
            If glob_ButtonPage.MediaButtons.Length <= iSelectedButtonTagNumber Then
                modGlobals.LOG.AddMSG("iSelectedButtonTagNumber is <= MediaButton.Length; Exit  ", True)
                Exit Sub
            Else 'this just moved over from the left click

                If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.None Then
                    myMouseUp(sender, e, True)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Routes a mouse release on a thumbnail. A left click without Ctrl goes to preview. A right
    ''' click, or a forced one from a double click, builds and places the context menu unless admin
    ''' features are locked.
    ''' </summary>
    Private Sub myMouseUp(sender As Object, e As MouseEventArgs, Optional bForceRightClick As Boolean = False)
        If Not glob_ButtonPage.MediaButtons Is Nothing Then
            Dim iTag As Integer = -1
            Dim bError As Boolean = False
            Try
                Integer.TryParse(DirectCast(sender, PictureBox).Tag.ToString, iTag)
            Catch ex As Exception
                iTag = -1
                bError = True
            End Try
            If bError Then
                modGlobals.LOG.AddMSG("Could not determine button index ", True)
                Exit Sub
            End If
            If iTag >= 0 Then
                iSelectedButtonTagNumber = iTag
            Else
                modGlobals.LOG.AddMSG("Could not determine button index; index = -1 ", True)
                Exit Sub
            End If
            If glob_ButtonPage.MediaButtons.Length <= iSelectedButtonTagNumber Then
                modGlobals.LOG.AddMSG("iSelectedButtonTagNumber is <= MediaButton.Length; Exit  ", True)
                Exit Sub

            ElseIf e.Button = Windows.Forms.MouseButtons.Left And bForceRightClick = False Then
                ' While Ctrl is held, a left click only selects the index and triggers no preview.
                If bCntrlPressd = False Then
                    modGlobals.LOG.AddMSG("User selected Button Index" & iSelectedButtonTagNumber.ToString(), False)
                    PassButtonClick2Preview(iSelectedButtonTagNumber)
                End If
            ElseIf e.Button = Windows.Forms.MouseButtons.Right Or bForceRightClick = True Then 'Last button clicked is saved to glob_RightClickedButton
                '*Right Click
                modGlobals.LOG.AddMSG("User Right-Clicked Button Index" & iSelectedButtonTagNumber.ToString(), False)


                If glob_AdminFeaturesLocked = True Then
                    modGlobals.LOG.AddMSG("Admin features locked - Exit", False)
                    Exit Sub
                End If

                'First initialize if needed
                If glob_ButtonPage.MediaButtons Is Nothing Then
                    ReDim glob_ButtonPage.MediaButtons(0)
                Else
                    If glob_ButtonPage.MediaButtons.Length <= iSelectedButtonTagNumber Then
                        ReDim Preserve glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber + 1)
                    End If
                End If

                ' True when either external data control has a connection method other than None.
                ' Every menu builder except RightClickMenu_ELSE uses it to decide whether
                ' tsAddSubscription shows.
                Dim bIsRTDsubscribed As Boolean = False 'Very specific button property... not sure if this works yet.
                'at the moment only doing external stepper/coord buttons
                If UcExternalData1.ConMeth <> UcExternalData.ConnectionMethod.None _
                        Or UcExternalData2.ConMeth <> UcExternalData.ConnectionMethod.None Then
                    bIsRTDsubscribed = True
                End If

                ' Types with no Case of their own, such as None, fall to RightClickMenu_ELSE and
                ' get the create/import menu. If the record itself is Nothing, no menu appears at
                ' all.
                If Not glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber) Is Nothing Then
                    Select Case glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type
                        Case clsMediaButton.SRCTypes.Image
                            Me.RightClickMenu_Image(bIsRTDsubscribed)
                        Case clsMediaButton.SRCTypes.Audio
                            Me.RightClickMenu_Audio(bIsRTDsubscribed)
                        Case clsMediaButton.SRCTypes.Video
                            Me.RightClickMenu_Video(bIsRTDsubscribed)
                        Case clsMediaButton.SRCTypes.Template
                            Me.RightClickMenu_Template(bIsRTDsubscribed)
                        Case clsMediaButton.SRCTypes.Linked
                            Me.RightClickMenu_Links(bIsRTDsubscribed)
                        Case clsMediaButton.SRCTypes.AudioPlaylist, clsMediaButton.SRCTypes.BugPlaylist, clsMediaButton.SRCTypes.VideoPlaylist
                            Me.RightClickMenu_Playlists(bIsRTDsubscribed)
                        Case clsMediaButton.SRCTypes.RemoteBug, clsMediaButton.SRCTypes.RemoteAudio, clsMediaButton.SRCTypes.RemoteClip,
                                clsMediaButton.SRCTypes.RemoteVideoPlaylist, clsMediaButton.SRCTypes.RemoteBugPlaylist, clsMediaButton.SRCTypes.RemoteAudioPlaylist
                            Me.RightClickMenu_Remotes(bIsRTDsubscribed)
                        Case clsMediaButton.SRCTypes.ExternalTcpCmd
                            Me.RightClickMenu_ExtTCP(bIsRTDsubscribed)
                        Case clsMediaButton.SRCTypes.StartProcess
                            Me.RightClickMenu_ExtProcess(bIsRTDsubscribed)
                        Case Else
                            Me.RightClickMenu_ELSE()
                    End Select

                    'Set Context menu pos then show
                    Dim pLocation As New System.Drawing.Point(-1, -1)
                    ' Location and Size go through String by implicit conversion and are parsed
                    ' back. The menu shows only if all four values parse, X is non-negative and
                    ' the size is positive; Y is clamped to 0 before its test.
                    Dim X As String = Me.Controls.Find("Button" & iSelectedButtonTagNumber, True)(0).Location.X
                    If Integer.TryParse(X, pLocation.X) Then
                        Dim Y As String = Me.Controls.Find("Button" & iSelectedButtonTagNumber, True)(0).Location.Y
                        If Integer.TryParse(Y, pLocation.Y) Then
                            If pLocation.Y < 0 Then
                                pLocation.Y = 0
                            End If
                            Dim pSize As New System.Drawing.Size(0, 0)
                            Dim ptemp As String = Me.Controls.Find("Button" & iSelectedButtonTagNumber, True)(0).Size.Height
                            If Integer.TryParse(ptemp, pSize.Height) Then
                                ptemp = Me.Controls.Find("Button" & iSelectedButtonTagNumber, True)(0).Size.Width
                                If Integer.TryParse(ptemp, pSize.Width) Then
                                    If pLocation.X >= 0 And pLocation.Y >= 0 And pSize.Height > 0 And pSize.Width > 0 Then
                                        Dim mySRC_Rect As New Rectangle(pLocation, pSize)
                                        Dim menuSize As Size = Me.ContextMenuStrip1.Size
                                        ' Location is relative to the button's parent, so the
                                        ' parent's PointToScreen converts it into screen
                                        ' coordinates for the menu.
                                        Dim pScreen As System.Drawing.Point = Me.Controls.Find("Button" & iSelectedButtonTagNumber, True)(0).Parent.PointToScreen(mySRC_Rect.Location)
                                        Dim MenuX As Integer = pScreen.X
                                        ' The menu is lifted so that its bottom edge sits 50 px
                                        ' below the button's top. Example: button screen Y 240
                                        ' and menu height 300 give MenuY = 240 - 250 = -10.
                                        Dim MenuY As Integer = pScreen.Y - (menuSize.Height - 50)
                                        ' Keeps the menu inside the right edge of the primary
                                        ' screen. Example: working width 1920, menu width 250,
                                        ' button at screen X 1800 gives 2050 > 1920, so MenuX =
                                        ' 1920 - 250 - 10 = 1660.
                                        If MenuX + menuSize.Width > System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width Then
                                            MenuX = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - menuSize.Width - 10
                                        End If
                                        ' Show takes screen coordinates; nothing here limits the
                                        ' vertical position, so MenuY may be negative.
                                        Me.ContextMenuStrip1.Show(MenuX, MenuY)
                                    End If
                                End If
                            End If

                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hides every item, so each builder starts from an empty menu and shows only its own items.
    ''' </summary>
    Private Sub RightClickMenu_ClearAll()
        Dim X As Integer = 0
        For X = 0 To ContextMenuStrip1.Items.Count - 1
            ContextMenuStrip1.Items(X).Visible = False
        Next
    End Sub

    ''' <summary>
    ''' Image buttons get the standard edit set plus target surface, properties and schedule; this
    ''' matches the Video menu.
    ''' </summary>
    Private Sub RightClickMenu_Image(ByVal bRTDEnabled As Boolean)
        RightClickMenu_ClearAll()
        txtEditExisting.Visible = True
        tsEditAdd2Link.Visible = True
        tsEditClear.Visible = True
        tsEditCut.Visible = True
        tsEditCopy.Visible = True
        tsEditPaste.Visible = True
        tsEditTargetSurface.Visible = True
        tsProperties.Visible = True
        tsAddSubscription.Visible = bRTDEnabled
        tsEditDescription.Visible = True
        tsScheduleButton.Visible = True

    End Sub
    ''' <summary>
    ''' Audio menus leave out target surface. txtImport is already hidden by
    ''' RightClickMenu_ClearAll.
    ''' </summary>
    Private Sub RightClickMenu_Audio(ByVal bRTDEnabled As Boolean)
        RightClickMenu_ClearAll()
        txtEditExisting.Visible = True
        tsEditAdd2Link.Visible = True
        tsEditClear.Visible = True
        tsEditCut.Visible = True
        tsEditCopy.Visible = True
        tsEditPaste.Visible = True
        txtImport.Visible = False
        tsProperties.Visible = True
        tsAddSubscription.Visible = bRTDEnabled
        tsEditDescription.Visible = True
        tsScheduleButton.Visible = True


    End Sub
    ''' <summary>
    ''' Shows the same set as the Image menu.
    ''' </summary>
    Private Sub RightClickMenu_Video(ByVal bRTDEnabled As Boolean)
        RightClickMenu_ClearAll()
        txtEditExisting.Visible = True
        tsEditAdd2Link.Visible = True
        tsEditClear.Visible = True
        tsEditCut.Visible = True
        tsEditCopy.Visible = True
        tsEditPaste.Visible = True
        tsEditTargetSurface.Visible = True
        tsProperties.Visible = True
        tsAddSubscription.Visible = bRTDEnabled
        tsEditDescription.Visible = True
        tsScheduleButton.Visible = True

    End Sub
    ''' <summary>
    ''' Template menus add the overlay editor and are the only builder here that explicitly hides
    ''' the description item.
    ''' </summary>
    Private Sub RightClickMenu_Template(ByVal bRTDEnabled As Boolean)
        RightClickMenu_ClearAll()
        txtEditExisting.Visible = True
        tsEditAdd2Link.Visible = True
        tsEditClear.Visible = True
        tsEditOverlay.Visible = True
        tsEditCut.Visible = True
        tsEditCopy.Visible = True
        tsEditPaste.Visible = True
        tsEditTargetSurface.Visible = True
        tsProperties.Visible = True
        tsAddSubscription.Visible = bRTDEnabled
        tsScheduleButton.Visible = True
        tsEditDescription.Visible = False
    End Sub
    ''' <summary>
    ''' Linked buttons show link properties instead of add-to-link, target surface and properties.
    ''' </summary>
    Private Sub RightClickMenu_Links(ByVal bRTDEnabled As Boolean)
        RightClickMenu_ClearAll()
        txtEditExisting.Visible = True
        tsEditClear.Visible = True
        tsEditCut.Visible = True
        tsEditCopy.Visible = True
        tsEditPaste.Visible = True
        tsEditLinkProp.Visible = True
        tsAddSubscription.Visible = bRTDEnabled
        tsEditDescription.Visible = True
        tsScheduleButton.Visible = True

    End Sub
    ''' <summary>
    ''' Reads the record's SRC_Type, so it first checks the page, the array bounds and the record.
    ''' If any check fails, item visibility is left exactly as it was.
    ''' </summary>
    Private Sub RightClickMenu_Playlists(ByVal bRTDEnabled As Boolean)
        If Not glob_ButtonPage Is Nothing AndAlso
                Not glob_ButtonPage.MediaButtons Is Nothing AndAlso
                glob_ButtonPage.MediaButtons.Length > iSelectedButtonTagNumber AndAlso
                Not glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber) Is Nothing Then
            RightClickMenu_ClearAll()
            txtEditExisting.Visible = True
            tsEditAdd2Link.Visible = True
            tsEditClear.Visible = True
            tsEditPlaylist.Visible = True
            tsEditCut.Visible = True
            tsEditCopy.Visible = True
            tsEditPaste.Visible = True
            ' Of the three playlist kinds, only AudioPlaylist hides target surface; bug and video
            ' playlists show it.
            If Not glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.AudioPlaylist Then
                tsEditTargetSurface.Visible = True
            ElseIf glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.AudioPlaylist Then
                tsEditTargetSurface.Visible = False
            End If
            tsProperties.Visible = True
            tsAddSubscription.Visible = bRTDEnabled
            tsScheduleButton.Visible = True
            tsEditDescription.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Remote buttons add the remote editor and leave out properties and target surface.
    ''' </summary>
    Private Sub RightClickMenu_Remotes(ByVal bRTDEnabled As Boolean)
        RightClickMenu_ClearAll()
        txtEditExisting.Visible = True
        tsEditAdd2Link.Visible = True
        tsEditClear.Visible = True
        tsEditCut.Visible = True
        tsEditCopy.Visible = True
        tsEditPaste.Visible = True
        tsAddSubscription.Visible = bRTDEnabled
        tsEditDescription.Visible = True
        tsEditRemoteBtn.Visible = True
        tsScheduleButton.Visible = True

    End Sub
    ''' <summary>
    ''' External TCP command buttons add the external command editor to the standard set.
    ''' </summary>
    Private Sub RightClickMenu_ExtTCP(ByVal bRTDEnabled As Boolean)
        RightClickMenu_ClearAll()
        txtEditExisting.Visible = True
        tsEditAdd2Link.Visible = True
        tsEditClear.Visible = True
        tsEditCut.Visible = True
        tsEditCopy.Visible = True
        tsEditPaste.Visible = True
        tsEditExternalCMD.Visible = True
        tsAddSubscription.Visible = bRTDEnabled
        tsScheduleButton.Visible = True
        tsEditDescription.Visible = True
        tsProperties.Visible = True
    End Sub
    ''' <summary>
    ''' Start-process buttons add the process editor to the standard set.
    ''' </summary>
    Private Sub RightClickMenu_ExtProcess(ByVal bRTDEnabled As Boolean)
        RightClickMenu_ClearAll()
        txtEditExisting.Visible = True
        tsEditAdd2Link.Visible = True
        tsEditClear.Visible = True
        tsEditCut.Visible = True
        tsEditCopy.Visible = True
        tsEditPaste.Visible = True
        tsEditStartProcess.Visible = True
        tsAddSubscription.Visible = bRTDEnabled
        tsScheduleButton.Visible = True
        tsEditDescription.Visible = True
        tsProperties.Visible = True
    End Sub
    ''' <summary>
    ''' The menu for a slot with no usable type. It offers creating, importing or reusing existing
    ''' items. Editing items stay hidden, and Paste shows only while enabled.
    ''' </summary>
    Private Sub RightClickMenu_ELSE()
        RightClickMenu_ClearAll()

        ' tsEditPaste is disabled each time a paste runs, so Paste disappears here until it is
        ' enabled again elsewhere.
        If tsEditPaste.Enabled Then
            tsEditPaste.Visible = True
        Else
            tsEditPaste.Visible = False
        End If
        txtCreateNew.Visible = True
        tsCreateGfxPlaylist.Visible = True
        tsCreateOverlayGraphic.Visible = True
        tsCreateLink.Visible = True
        tsCreateAudioPlaylist.Visible = True
        tsCreateVidImgPlaylist.Visible = True
        tsCreateRemote.Visible = True
        txtImport.Visible = True
        tsImportAudio.Visible = True
        tsImportImage.Visible = True
        tsImportVideo.Visible = True
        txtFromExisting.Visible = True
        tsExistAudio.Visible = True
        tsExistImage.Visible = True
        tsExistOverlay.Visible = True
        tsExistVideo.Visible = True
        tsExistPlaylist.Visible = True
        tsExistingPlaylists_Audio.Visible = True
        tsExistingPlaylists_Video.Visible = True
        tsExistingPlaylists_Templates.Visible = True

        ' Properties are hidden because an empty slot has nothing to edit.
        tsProperties.Visible = False
        'FIX 2/25/16 - Remote server issue.
        If Not glob_RemoteServersCollection Is Nothing AndAlso Not glob_RemoteServersCollection.Servers Is Nothing Then
            If glob_RemoteServersCollection.Servers.Length > 0 Then
                'Check if server exists. 
                tsCreateRemote.Visible = True
            Else
                tsCreateRemote.Visible = False
            End If
        Else
            tsCreateRemote.Visible = False
        End If

        'End of FIX
        tsExistingExtrnalCmd.Visible = True
        ' The external command items are always shown, whatever the remote server state.
        tsCreateExternalCommand.Visible = True

    End Sub


End Class
