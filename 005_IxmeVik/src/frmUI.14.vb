' Holds the main form's menu and drag-and-drop handlers for the media-button grid, plus cursor
' auto-hiding, a one-second heartbeat and a handler that stores warranty and licence data. Most
' handlers act on the slot in glob_ButtonPage.MediaButtons picked by iSelectedButtonTagNumber,
' where -1 means no selection. Each checks the page, the array and the slot, then opens a modal
' dialog that gets the button or its index. Removals from the Cut item, the Clear item and the
' trash icon end with ClearBtn and a SaveButtonPage call. bMouseHidden ties the mouse handlers to
' tmrMouseHide so Cursor.Show and Cursor.Hide stay paired.
Imports IxmeVik.modGlobals
Imports System
Imports System.Collections.Generic
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Data
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports IxmeVik.modMySQL
Imports IxmeVik.frmUI_GlobFunc
Imports IxmeVik.cGFX_Enums
Imports System.IO.Directory
Imports System.Threading.Thread
Imports System.Net.Sockets
Imports System.ServiceProcess
Imports IxmeVik.cGlobal_Enums
Imports System.Threading
Imports Microsoft.Win32
Imports PC_VolumeControl2
Imports DxPlay
Imports Newtonsoft.Json
Imports System.Net.WebSockets
Imports WebSocketSharp
Imports WebSocketSharp.Server

Partial Public Class frmUI
   Inherits System.Windows.Forms.Form

   ''' <summary>
   ''' Opens the start-process dialog preloaded with the selected button's source path. An index at
   ''' or past the array's end, or a button with an empty path, does nothing.
   ''' </summary>
   Private Sub tsEditStartProcess_Click(sender As System.Object, e As System.EventArgs) Handles tsEditStartProcess.Click
      If iSelectedButtonTagNumber = -1 Then Return
      If glob_ButtonPage Is Nothing Then Return
      If glob_ButtonPage.MediaButtons Is Nothing Then Return
      If glob_ButtonPage.MediaButtons.Length <= iSelectedButtonTagNumber Then Return
      If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber) Is Nothing Then Return
      If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Path = "" Then Return

      Using dia As New diaStartProcess
         dia.LoadExisting(glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Path)
         dia.ShowDialog()
         dia.Close()
         dia.Dispose()
      End Using
   End Sub
#Region "HOTKEYS"
   ''' <summary>
   ''' Opens the remote builder with only the slot index and no existing button, so the dialog
   ''' starts empty. tsEditRemoteBtn_Click also sets btnExisting so that an existing remote button
   ''' can be edited.
   ''' </summary>
   Private Sub tsCreateRemote_Click(sender As System.Object, e As System.EventArgs) Handles tsCreateRemote.Click
      If iSelectedButtonTagNumber = -1 Then Return
      If Me Is Nothing Or Me.IsDisposed Then Return

      Using dia As New diaRemoteBuilder
         dia._uiMediaBtnIndex = iSelectedButtonTagNumber

         dia.ShowDialog(Me)
         dia.Close()
         dia.Dispose()
      End Using

   End Sub
#End Region

   ''' <summary>
   ''' Opens the single template editor for a Template-type button. The button's VideoDestination is
   ''' first resolved to an index into Displays, because the editor needs that surface's size and
   ''' capture settings.
   ''' </summary>
   Private Sub EditTemplateToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles tsEditOverlay.Click
      If iSelectedButtonTagNumber = -1 Then Return
      If glob_ButtonPage Is Nothing Then Return
      If glob_ButtonPage.MediaButtons Is Nothing Then Return
      If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber) Is Nothing Then Return

      bMouseDown = False

      Dim iSurface As Integer = -1
      ' A numeric destination is used directly as the display index; "2" gives 2. Any other text
      ' is trimmed, upper-cased and looked up by name, so " left" is looked up as "LEFT". A failed
      ' parse or lookup leaves a negative index and the method returns.
      If IsNumeric(glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).VideoDestination) Then
         If Not Integer.TryParse(glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).VideoDestination, iSurface) Then
            iSurface = -1
         End If
      Else
         iSurface = glob_GetDisplayIndexFromName(glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).VideoDestination.Trim.ToUpper)
      End If
      If iSurface < 0 Then Return
      If iSelectedButtonTagNumber = -1 Then Return
      ' Only Template sources go on; any other source type returns here without a message.
      If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type <> clsMediaButton.SRCTypes.Template Then Return
      If glob_FileExists(glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Path) = False Then
         MsgBox("This Button is pointing to a Bug Overlay file that does not exist. We recommend you clear this button", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Button Target Error")
         Return
      End If

      If Displays Is Nothing Then
         MsgBox("This Bug Graphic is set to play on a surface that does not exist. We recommend you clear thei button.", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Button Target Error")
         Return
      End If

      ' myTemplateEditor is one shared instance. It is rebuilt when it was never made or has been
      ' disposed, as happens after a failed load below.
      If myTemplateEditor Is Nothing Then
         myTemplateEditor = New frmTemplate
      End If
      If myTemplateEditor.IsDisposed Then
         myTemplateEditor = New frmTemplate
      End If
      ' A created handle means the editor window already exists. The user is told, and the open
      ' session is brought forward instead of a second template being loaded over it.
      If myTemplateEditor.IsHandleCreated Then 'already open
         Dim dia1 As New diaMsgBox("Editor is open. Please save and close existing session.", "Editor Open", True, True, False, True, False, 1.0R, diaMsgBox.FontSize.Font_16)
         dia1.ShowDialog(Me)
         dia1.Close()
         dia1.Dispose()

         myTemplateEditor.Show()
         myTemplateEditor.BringToFront()
         Return
      End If

      ' Set_child has to run before the template loads, so the editor has the surface height and
      ' width, destination name, button index, scaler preset and live-capture and
      ' background-resize flags.
      myTemplateEditor.Set_child(Displays(iSurface).Sign_Height, Displays(iSurface).Sign_Width, glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).VideoDestination.Trim.ToUpper, iSelectedButtonTagNumber, Displays(iSurface).ExternalScalerPreset, Displays(iSurface).bLiveCapture, Displays(iSurface).bAllowBGResize)
      ' On a failed load the editor is closed and disposed, so the IsDisposed check builds a fresh
      ' one on the next attempt.
      If myTemplateEditor.LoadTemplate_CreateTemplateFile(glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Path) = False Then
         myTemplateEditor.Close()
         myTemplateEditor.Dispose()
         Return
      End If
      myTemplateEditor.Show()
      myTemplateEditor.BringToFront()
   End Sub

   ''' <summary>
   ''' Puts the selected clsMediaButton object on the clipboard and shows the Paste item. Passing
   ''' True asks for the data to stay on the clipboard after the application exits.
   ''' </summary>
   Private Sub CopyToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles tsEditCopy.Click
      If iSelectedButtonTagNumber = -1 Then Return
      If glob_ButtonPage Is Nothing Then Return
      If glob_ButtonPage.MediaButtons Is Nothing Then Return
      If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber) Is Nothing Then Return

      bMouseDown = False

      If iSelectedButtonTagNumber <> -1 Then
         Clipboard.SetDataObject(New DataObject(glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber)), True)
         tsEditPaste.Enabled = True
         tsEditPaste.Visible = True
      End If
   End Sub

   ''' <summary>
   ''' Same as Copy, but the slot is then cleared and the page saved. The clipboard is filled before
   ''' ClearBtn runs so the button's content is captured first.
   ''' </summary>
   Private Sub CutToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles tsEditCut.Click
      If iSelectedButtonTagNumber = -1 Then Return
      If glob_ButtonPage Is Nothing Then Return
      If glob_ButtonPage.MediaButtons Is Nothing Then Return
      If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber) Is Nothing Then Return

      bMouseDown = False

      If iSelectedButtonTagNumber = -1 Then Return

      If DependancyCheck_IsGUIDBeingUsedByLink(iSelectedButtonTagNumber) = True Then
         Dim dia As New diaMsgBox("Notice: This button is being used inside a link button." & vbCrLf & "Are you sure you want to remove it?", "Dependancy Check", True, True, False, True, False, 1.0R, diaMsgBox.FontSize.Font_16)
         ' No or Cancel aborts the cut. Any other result goes ahead, and the accepted warning is
         ' logged with the button index.
         Select Case dia.ShowDialog(Me)
            Case Is = Windows.Forms.DialogResult.Cancel, Windows.Forms.DialogResult.No
               Return
         End Select
         LOG.AddMSG("User was warned button index " & iSelectedButtonTagNumber.ToString & " was used in a link button. They accepted removal.", False)
      End If
      Clipboard.SetDataObject(New DataObject(glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber)), True)
      tsEditPaste.Enabled = True
      tsEditPaste.Visible = True

      'clear the button
      ClearBtn(iSelectedButtonTagNumber, Nothing)
      SaveButtonPage(False, True)
   End Sub
   ''' <summary>
   ''' Dragging a button onto the trash sends its index as text. KeyState holds mouse and modifier
   ''' bits: left button 1 plus Ctrl 8 gives 9. Only exactly that combination is accepted, so
   ''' Ctrl+Shift with the left button (13) is refused. Data that is not text leaves the effect as
   ''' it was.
   ''' </summary>
   Private Sub picTrash_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles picTrash.DragEnter
      If e.Data.GetDataPresent(DataFormats.Text) = True Then
         If e.KeyState = 9 Then 'Ctrl+Left-Button
            e.Effect = DragDropEffects.Copy
            picTrash.BackgroundImage = My.Resources.trash_48_open
         Else
            e.Effect = DragDropEffects.None
         End If

      End If
   End Sub
   ''' <summary>
   ''' The lid image is reset first, so it closes even when the drop is ignored below.
   ''' </summary>
   Private Sub picTrash_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles picTrash.DragDrop
      picTrash.BackgroundImage = My.Resources.trash_48_closed

      If e.Data.GetDataPresent(DataFormats.Text) = False Then Return
      If Not IsNumeric(e.Data.GetData(DataFormats.Text)) Then Return

      Dim idxButton As Integer = -1
      ' The numeric text converts implicitly to an Integer: "12" gives slot 12.
      idxButton = e.Data.GetData(DataFormats.Text)

      If glob_ButtonPage Is Nothing Then Return
      If glob_ButtonPage.MediaButtons Is Nothing Then Return
      If idxButton = -1 Then Return
      If glob_ButtonPage.MediaButtons(idxButton) Is Nothing Then Return

      ' chkTrashPermanent decides whether the source media and thumbnail go to the recycle bin as
      ' well.
      ClearButton(idxButton, chkTrashPermanent.Checked)
   End Sub
   Private Sub picTrash_DragLeave(sender As Object, e As System.EventArgs) Handles picTrash.DragLeave
      picTrash.BackgroundImage = My.Resources.trash_48_closed
   End Sub
   Private Sub picTrash_DragOver(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles picTrash.DragOver

   End Sub
   ''' <summary>
   ''' Shared removal path for the Clear menu item and the trash drop. It confirms against link
   ''' dependencies, optionally recycles the files, clears every button that used the same file, and
   ''' saves.
   ''' </summary>
   Private Sub ClearButton(idxButton As Integer, DeleteSourceMedia As Boolean)
      If DependancyCheck_IsGUIDBeingUsedByLink(idxButton) = True Then
         Dim dia As New diaMsgBox("Notice: This button is being used inside a link button." & vbCrLf & "Are you sure you want to remove it?", "Dependancy Check", True, True, False, True, False, 1.0R, diaMsgBox.FontSize.Font_16)
         Select Case dia.ShowDialog(Me)
            Case Is = Windows.Forms.DialogResult.No, Windows.Forms.DialogResult.Cancel
               Return
         End Select
         LOG.AddMSG("User was warned button index " & idxButton.ToString & " was used in a link button. They accepted removal.", False)
      End If

      ' Once set, this flag stops every button from being cleared. The page is still saved at the
      ' end either way.
      Dim bFailedtoDelete As Boolean = False
      If DeleteSourceMedia = True Then
         Dim sPath As String = ""
         sPath = glob_ButtonPage.MediaButtons(idxButton).SRC_Path

         Dim sThuPath As String = ""
         sThuPath = glob_ButtonPage.MediaButtons(idxButton).ThumbnailPath

         ' Both files go to the recycle bin, and only error dialogs are shown. Any exception from
         ' either delete is logged and marks the whole operation as failed.
         Try
            If glob_FileExists(sPath) = True Then
               My.Computer.FileSystem.DeleteFile(sPath,
                                                 FileIO.UIOption.OnlyErrorDialogs,
                                                 FileIO.RecycleOption.SendToRecycleBin)
            End If

            If glob_FileExists(sThuPath) = True Then
               My.Computer.FileSystem.DeleteFile(sThuPath,
                                                 FileIO.UIOption.OnlyErrorDialogs,
                                                 FileIO.RecycleOption.SendToRecycleBin)
            End If
         Catch ex As Exception
            LOG.AddMSG("ContextMenu:ClearButton " & ex.Message, False)
            bFailedtoDelete = True
         End Try

         'Find other button indexes.
         Dim lstIdxButtonNumbers As New List(Of Integer)
         ' Gathers the item numbers of all buttons whose source path matches the deleted file,
         ' including this one. Example: if buttons 3 and 7 both point at the same clip, the list
         ' is {3, 7} and both are cleared together, so no button is left pointing at the recycled
         ' file.
         IsFileInButtonPage(sPath, lstIdxButtonNumbers)
         If bFailedtoDelete = False AndAlso lstIdxButtonNumbers IsNot Nothing AndAlso lstIdxButtonNumbers.Count > 0 Then
            ClearBtn(-1, lstIdxButtonNumbers)
         End If
      End If

      ' Runs whether or not media was deleted. This is the only clearing step when
      ' DeleteSourceMedia is False.
      If bFailedtoDelete = False Then
         'Clear Button
         ClearBtn(idxButton, Nothing)
      End If

      SaveButtonPage(False, True)

   End Sub
   ''' <summary>
   ''' Appends the ButtonItemNumber of each button whose path matches FullFilePath and returns True
   ''' when at least one was added. Both sides are trimmed and lower-cased, so " C:\A.MP4" matches
   ''' "c:\a.mp4". Entries are appended to whatever the list already holds, so callers pass a new
   ''' list.
   ''' </summary>
   Private Function IsFileInButtonPage(FullFilePath As String, ByRef lstBtnItemNumbers As List(Of Integer)) As Boolean
      If glob_ButtonPage Is Nothing Then
         Return False
      ElseIf glob_ButtonPage.MediaButtons Is Nothing Then
         Return False
      ElseIf glob_ButtonPage.MediaButtons.Length <= 0 Then
         Return False
      ElseIf String.IsNullOrEmpty(FullFilePath) = True Then
         Return False  'we need something
      End If

      For Each Btn As clsMediaButton In glob_ButtonPage.MediaButtons
         If Btn Is Nothing = False Then
            If String.IsNullOrEmpty(Btn.SRC_Path) = False Then
               If Btn.SRC_Path.Trim.ToLower = FullFilePath.Trim.ToLower Then
                  lstBtnItemNumbers.Add(Btn.ButtonItemNumber)
               End If
            End If
         End If
      Next

      If lstBtnItemNumbers Is Nothing Then
         Return False
      ElseIf lstBtnItemNumbers.Count > 0 Then
         Return True
      Else
         Return False
      End If
   End Function

   ''' <summary>
   ''' The clear dialog must return OK to continue. Its chkDeleteSRCMedia box decides whether
   ''' ClearButton recycles the source media.
   ''' </summary>
   Private Sub ClearButtonToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles tsEditClear.Click
      bMouseDown = False
      If glob_ButtonPage Is Nothing Then Return
      If glob_ButtonPage.MediaButtons Is Nothing Then Return
      If iSelectedButtonTagNumber = -1 Then Return
      If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber) Is Nothing Then Return

      If Me Is Nothing = True Or Me.IsDisposed = True Then Return
      Using DiaClearButton As New diaDeleteClearButton
         If DiaClearButton.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
            Return
         End If
         Dim bDeleteSRCMedia As Boolean = DiaClearButton.chkDeleteSRCMedia.Checked
         ClearButton(iSelectedButtonTagNumber, bDeleteSRCMedia)
         DiaClearButton.Dispose()
      End Using
   End Sub
   ''' <summary>
   ''' After a Yes, this empties the selected button's LinkedGUIDList and resets its on-screen
   ''' control: thumbnail removed, SRCPath blanked, channel colour black.
   ''' </summary>
   Private Sub ClearLinksToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles tsEditClearLinked.Click
      If glob_ButtonPage Is Nothing Then Return
      If glob_ButtonPage.MediaButtons Is Nothing Then Return

      bMouseDown = False

      If MsgBox("Are you sure?", MsgBoxStyle.YesNo, "Clear Linked Items?") = MsgBoxResult.Yes Then
         If iSelectedButtonTagNumber <> -1 Then
            If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber) Is Nothing Then Return
            glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).LinkedGUIDList.Clear()
            ' Controls are named "Button" plus the slot index, so slot 5 is found as "Button5".
            ' The search also looks through nested containers.
            Dim foundControls() As Control = Me.Controls.Find("Button" & iSelectedButtonTagNumber, True)
            Dim ucBtn As ucMediaBtn = foundControls(0)
            If ucBtn.picbox_ThumbNail.BackgroundImage IsNot Nothing Then
               ' The old image is disposed before the reference is dropped, so its GDI resources
               ' are released now rather than at collection.
               ucBtn.picbox_ThumbNail.BackgroundImage.Dispose()
               ucBtn.picbox_ThumbNail.BackgroundImage = Nothing
            End If
            ucBtn.SRCPath = ""
            ucBtn.ChannelColor = Color.Black

         End If
      End If
   End Sub

#Region "Edit Playlist"
   ''' <summary>
   ''' Only video, bug and audio playlists whose file exists are opened in the playlist editor. The
   ''' editor also gets the destination, type and slot index.
   ''' </summary>
   Private Sub EditPlaylistToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles tsEditPlaylist.Click
      If glob_ButtonPage Is Nothing Then Return
      If glob_ButtonPage.MediaButtons Is Nothing Then Return
      If iSelectedButtonTagNumber = -1 Then Return 'dont act on it if nothing selected
      If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber) Is Nothing Then Return

      If (glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.VideoPlaylist Or
         glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.BugPlaylist Or
         glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.AudioPlaylist) = False Then Return


      If glob_FileExists(glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Path) = False Then Return
      If Me Is Nothing = True Or Me.IsDisposed = True Then Return


      Using dia As New frmPlayListEdit
         dia.Initialize(glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Path,
                        glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).VideoDestination,
                        glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type,
                        iSelectedButtonTagNumber)

         dia.ShowDialog(Me)
         dia.Close()
         dia.Dispose()
      End Using

   End Sub
#End Region

   ''' <summary>
   ''' Edits an existing remote button. Only the seven remote source types pass, and the button
   ''' itself is handed to the builder as btnExisting.
   ''' </summary>
   Private Sub tsEditRemoteBtn_Click(sender As Object, e As EventArgs) Handles tsEditRemoteBtn.Click

      If glob_ButtonPage Is Nothing Then Return
      If glob_ButtonPage.MediaButtons Is Nothing Then Return
      If iSelectedButtonTagNumber = -1 Then Return   'dont act on it if nothing selected
      If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber) Is Nothing Then Return

      If (glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.RemoteAudio Or
         glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.RemoteAudioPlaylist Or
         glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.RemoteBug Or
         glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.RemoteBugPlaylist Or
         glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.RemoteClip Or
         glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.RemoteLinkItem Or
         glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.RemoteVideoPlaylist) = False Then
         Return
      End If
      If Me Is Nothing = True Or Me.IsDisposed = True Then Return

      Using dia As New diaRemoteBuilder
         dia.btnExisting = glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber)
         dia._uiMediaBtnIndex = iSelectedButtonTagNumber

         dia.ShowDialog(Me)
         dia.Close()
         dia.Dispose()

      End Using
   End Sub


   ''' <summary>
   ''' Opens the linked-items dialog for any button except one that is itself a link button.
   ''' </summary>
   Private Sub AddToLinkButtonToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles tsEditAdd2Link.Click
      If glob_ButtonPage Is Nothing Then Return
      If glob_ButtonPage.MediaButtons Is Nothing Then Return
      If iSelectedButtonTagNumber = -1 Then Return  'dont act on it if nothing selected
      If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber) Is Nothing Then Return
      If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.Linked Then Return

      If Me Is Nothing = True Or Me.IsDisposed = True Then Return

      Using LinkedList As New diaLinkedItems
         LinkedList.Initialize(glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber), iSelectedButtonTagNumber)
         LinkedList.ShowDialog(Me)
         LinkedList.Close()
         LinkedList.Dispose()
      End Using
   End Sub
   ''' <summary>
   ''' Moves a button to another display. Link, empty and audio buttons are refused.
   ''' </summary>
   Private Sub tsAssignToAnotherSurface_Click(sender As System.Object, e As System.EventArgs) Handles tsEditTargetSurface.Click

      If iSelectedButtonTagNumber = -1 Then Return
      If glob_ButtonPage Is Nothing Then Return
      If glob_ButtonPage.MediaButtons Is Nothing Then Return
      If glob_ButtonPage.MediaButtons.Length <= iSelectedButtonTagNumber Then Return
      If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber) Is Nothing Then Return
      If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.Linked Then Return
      If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.None Then Return
      If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.Audio Then Return
      If Me Is Nothing = True Or Me.IsDisposed = True Then Return

      Dim sSelectedSurface As String = ""
      Using diadisplay As New diaSelectDisplay
         Select Case diadisplay.ShowDialog(Me)
            Case Is = Windows.Forms.DialogResult.Cancel
               Return
         End Select
         ' The surface name is stored trimmed and upper-cased, the same form EditTemplate uses
         ' when it looks up a display by name.
         sSelectedSurface = diadisplay.lstbx_Displays.Text.Trim.ToUpper
         diadisplay.Close()
         diadisplay.Dispose()
      End Using
      If sSelectedSurface = "" Then Return

      ' The GUID is blanked when the destination changes.
      glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).ButtonGUID = ""

      Dim btn As clsMediaButton = glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber)
      If btn Is Nothing Then Return
      btn.VideoDestination = sSelectedSurface
      'so we cannont bind a HotKey to more than one surface (at this time)
      'check for hotkey assignment
      If (btn.HotKeyChar.Trim = "") = False Then
         If btn.HotKeyChar.Trim.ToUpper = "NONE" = False Then
            btn.HotKeyChar = "NONE"
            If Me Is Nothing = True Or Me.IsDisposed = True Then Return
            Dim s1 As String = "NOTE:" & vbCrLf & "This button had a HotKey assigned to it." & vbCrLf & "The HotKey has been clearned to prevent conflicts."
            Using DIA As New diaMsgBox(s1, "HotKey Notice", True, True, False, True, False, 1.0R, diaMsgBox.FontSize.Font_16)
               DIA.ShowDialog(Me)
               DIA.Close()
               DIA.Dispose()
               s1 = Nothing
            End Using
         End If
      End If
      ' Publishes the changed button and redraws only the current tab. Returning above because the
      ' form is disposed skips both steps.
      glob_ButtonAvailable(btn, True)
      RefreshCurrentTabOnly()
      btn = Nothing
   End Sub
   ''' <summary>
   ''' Creates a new bug-graphics playlist file and opens it in the playlist editor for a display
   ''' the user picks.
   ''' </summary>
   Private Sub tsCreateGfxPlaylist_Click(sender As System.Object, e As System.EventArgs) Handles tsCreateGfxPlaylist.Click
      bMouseDown = False
      If iSelectedButtonTagNumber = -1 Then Return
      ' The default name joins month, day, hour, minute and second without padding. For March 7 at
      ' 14:05:09 this gives "371459".
      Dim sName As String = InputBox("Name of PlayList", "Create PlayList", Now.Month & Now.Day & Now.Hour & Now.Minute & Now.Second)
      If sName = "" Then Return

      sName = CleanString4Paths(sName)
      sName = CleanStrings4ReservedNames(sName)

      ' The name is first cleaned for path characters and reserved names, then given the ".plB"
      ' extension. MediaDir is joined directly to "PlayLists\", so it is expected to end with a
      ' separator.
      sName = sName & ".plB"

      Dim fullPath As String = MediaDir & "PlayLists\" & sName

      If glob_FileExists(fullPath) = True Then
         Dim dia1 As New diaMsgBox("A playlist by that name exists." & vbCrLf &
                             "Please use a different name", "File Exists", True, False, False, True, False, 1.0R, diaMsgBox.FontSize.Font_16)
         dia1.ShowDialog(Me)
         dia1.Dispose()
         Return
      End If
      If Me Is Nothing = True Or Me.IsDisposed = True Then Return

      Dim sSelectedSurface As String = ""
      Using diadisplay As New diaSelectDisplay
         Select Case diadisplay.ShowDialog(Me)
            Case Is = Windows.Forms.DialogResult.Cancel
               Return
         End Select
         sSelectedSurface = diadisplay.lstbx_Displays.Text.Trim.ToUpper
         diadisplay.Close()
         diadisplay.Dispose()
      End Using
      If sSelectedSurface = "" Then Return


      Using dia As New frmPlayListEdit
         ' The editor gets the not-yet-existing path, the upper-cased surface, the BugPlaylist
         ' type and the slot index.
         dia.Initialize(fullPath, sSelectedSurface.Trim.ToUpper, clsMediaButton.SRCTypes.BugPlaylist, iSelectedButtonTagNumber)

         dia.ShowDialog(Me)
         dia.Close()
         dia.Dispose()
      End Using

   End Sub
   ''' <summary>
   ''' Opens the options dialog for a non-empty button.
   ''' </summary>
   Private Sub tsProperties_Click(sender As System.Object, e As System.EventArgs) Handles tsProperties.Click
      If glob_ButtonPage Is Nothing Then Return
      If glob_ButtonPage.MediaButtons Is Nothing Then Return
      If iSelectedButtonTagNumber = -1 Then Return
      If glob_ButtonPage Is Nothing Then Return
      If glob_ButtonPage.MediaButtons Is Nothing Then Return
      If glob_ButtonPage.MediaButtons.Length <= iSelectedButtonTagNumber Then Return
      If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber) Is Nothing Then Return
      If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.None Then Return

      If Me Is Nothing = True Or Me.IsDisposed = True Then Return

      Using dia As New diaMediaBtnOptions

         dia.iSelectedBtn = iSelectedButtonTagNumber
         ' iSelectedBtn and SelectedType have to be set before MatchToButton, which works from
         ' them. glob_ControlMediaType maps the button's SRC_Type to the dialog's type.
         dia.SelectedType = glob_ControlMediaType(glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type)
         dia.MatchToButton()

         dia.ShowDialog(Me)
         dia.Close()
         dia.Dispose()
      End Using
   End Sub

   ''' <summary>
   ''' Edits the selected button's schedule. The dialog starts from the current ButtonSchedule, and
   ''' its values are copied back only on OK or Yes.
   ''' </summary>
   Private Sub ScheduleButtonToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles tsScheduleButton.Click
      If iSelectedButtonTagNumber = -1 Then Return
      If glob_ButtonPage Is Nothing Then Return
      If glob_ButtonPage.MediaButtons Is Nothing Then Return
      If glob_ButtonPage.MediaButtons.Length <= iSelectedButtonTagNumber Then Return
      If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber) Is Nothing Then Return
      If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.None Then Return
      If Me Is Nothing = True Or Me.IsDisposed = True Then Return

      Using dia As New diaMediaButtonSchedule(iSelectedButtonTagNumber, glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).ButtonSchedule)

         Select Case dia.ShowDialog(Me)
            Case Is = DialogResult.OK, DialogResult.Yes
               With glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).ButtonSchedule
                  .IsScheduled = dia.Selected_IsScheduled
                  .StartDate = dia.Selected_StartDate
                  .EndDate = dia.Selected_EndDate
                  .ExecueTime = dia.Selected_ExeTime
                  .RecurPattern = dia.Selected_RecurCode
                  ' Zeroing DayOfLastExecution discards the record of the previous run, so the
                  ' changed schedule starts without one.
                  .DayOfLastExecution = 0 'reset

                  SaveButtonPage(False, True)
               End With

         End Select
         dia.Close()
         dia.Dispose()
      End Using
   End Sub
   Private Sub UpdateButtonSchedule()

   End Sub
   Private Sub tsDownloadLormeTix_Click(sender As System.Object, e As System.EventArgs) Handles tsDownloadSceneDeck.Click
      ' The shell opens the web address in the default browser.
      System.Diagnostics.Process.Start("http://www.product-downloads.example")
   End Sub
   ' Cursor.Hide and Cursor.Show count on Windows, so each is called once in turn.
   Private bMouseHidden As Boolean = False
   ''' <summary>
   ''' Shows the cursor only if the timer hid it, which keeps Show and Hide paired. Stop then Start
   ''' restarts the countdown from this movement. These events fire only when the pointer is over
   ''' the form's own surface, not over child controls.
   ''' </summary>
   Private Sub frmUI_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
      If bMouseHidden Then Cursor.Show()
      bMouseHidden = False
      tmrMouseHide.Stop()
      tmrMouseHide.Start()
   End Sub

   ''' <summary>
   ''' Entering the form resets the hide state and the countdown in the same way as a move.
   ''' </summary>
   Private Sub frmUI_MouseEnter(sender As Object, e As System.EventArgs) Handles MyBase.MouseEnter
      If bMouseHidden Then Cursor.Show()
      bMouseHidden = False
      tmrMouseHide.Stop()
      tmrMouseHide.Start()
   End Sub

   ' The cursor is hidden over the main window once the mouse has rested there for the interval.
   Private Sub tmrMouseHide_Tick(sender As Object, e As System.EventArgs) Handles tmrMouseHide.Tick
      ' The timer is stopped first, so the cursor is hidden once per idle period until a mouse
      ' event starts the timer again.
      tmrMouseHide.Stop()
      Cursor.Hide()
      bMouseHidden = True
   End Sub
   ''' <summary>
   ''' Copies warranty dates, organisation and system names into the program settings and stamps
   ''' today's date as the last call-home. A non-blank licence containing "[ERROR]" in any case is
   ''' logged; any other non-blank licence overwrites the file at _LicensePath. The settings are
   ''' saved last.
   ''' </summary>
   Private Sub myClsUnlock_WarrantyUpdate(sHardwareDate As String, sSoftwareDate As String, sLicense As String, sOrg As String, sSystemName As String, sSystemFriendlyName As String) Handles myClsUnlock.WarrantyUpdate
      glob_ProgramSettings.HardwareWarrantyDate = sHardwareDate
      glob_ProgramSettings.SoftwareWarrantyDate = sSoftwareDate
      glob_ProgramSettings.Organisation = sOrg
      glob_ProgramSettings.LastCallHomeDate = Now.Date
      glob_ProgramSettings.SystemName = sSystemName
      glob_ProgramSettings.SystemFriendlyName = sSystemFriendlyName


      If String.IsNullOrEmpty(sLicense.Trim) = False Then
         If sLicense.Trim.ToUpper.Contains("[ERROR]") = True Then
            LOG.AddMSG(sLicense, True)
         Else
            IO.File.WriteAllText(_LicensePath, sLicense)
         End If
      End If

      SaveGlobProgramSettings()

   End Sub

   ''' <summary>
   ''' Opens the log file maximized in Notepad. The path is quoted so spaces in it survive. A
   ''' missing log returns silently, and launch errors are logged.
   ''' </summary>
   Private Sub OpenLogFileToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles OpenLogFileToolStripMenuItem.Click
      Dim LogLoc = LOG.LogLoc
      If glob_FileExists(LogLoc) = False Then Return
      Try
         Shell("notepad.exe """ & LogLoc & """", AppWinStyle.MaximizedFocus)
      Catch ex As Exception
         LOG.AddMSG("Error opening log file. " & ex.Message, True)
      End Try
   End Sub
   Private Sub EditHomeHeadshotsToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles EditHomeHeadshotsToolStripMenuItem.Click
      ' Home headshot editing is handed to the stat-crew control.
      UcStatCrew1.EditHomeHeadshots()
   End Sub
   Private Sub EditVisitorHeadshotsToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles EditVisitorHeadshotsToolStripMenuItem.Click
      ' Visitor headshot editing is handed to the stat-crew control.
      UcStatCrew1.EditVisitorHeadshots()
   End Sub
   Private Sub tmr1Second_Tick(sender As System.Object, e As System.EventArgs) Handles tmr1SecondHeatbeat.Tick
      ' The timer is disabled while the two checks run, so the next tick comes a full interval
      ' after they finish.
      tmr1SecondHeatbeat.Enabled = False
      PullMousePointerBack()
      Handle2ndMonitorLoss()
      tmr1SecondHeatbeat.Enabled = True
   End Sub

   ''' <summary>
   ''' Works only when some layout in tmpLOCntnr renders to an output whose name contains "gfx" in
   ''' any case. It keeps the pointer from moving past the primary screen's working-area width minus
   ''' half the cursor width.
   ''' </summary>
   Private Sub PullMousePointerBack()

      If tmpLOCntnr Is Nothing Then Return
      If tmpLOCntnr.Layouts Is Nothing Then Return
      If tmpLOCntnr.Layouts.Count <= 0 Then Return

      Dim bhasGFXLayout As Boolean = False
      For Each layout As cls3DDisplayLayout In tmpLOCntnr.Layouts
         If layout Is Nothing Then Continue For
         If layout.RenderToOutput.ToLower.Contains("gfx") Then
            bhasGFXLayout = True
            Exit For
         End If
      Next
      If bhasGFXLayout = False Then Return

      Dim scrnWidth As Integer = Screen.PrimaryScreen.WorkingArea.Width
      Dim iCursorWidth As Integer = Me.Cursor.Size.Width
      Dim MousePos As Point = Cursor.Position
      ' Example: a width of 1920 and a 32-pixel cursor give a limit of 1920 - 16 = 1904. X = 1950
      ' is pulled back to 1904 and Y is kept. CInt rounds half to even, so a 33-pixel cursor gives
      ' 16 as well.
      If MousePos.X > scrnWidth - CInt(iCursorWidth / 2) Then
         'cursor is going past the sign. Change it to keep it from bleeding.
         If glob_Debug = True Then
            LOG.AddMSG("ScreenWidth: " & scrnWidth.ToString & " Cursor Width: " & iCursorWidth.ToString & " MousePos.X " & MousePos.X, False)
         End If
         Cursor.Position = New Point(scrnWidth - CInt(iCursorWidth / 2), Cursor.Position.Y)
      End If
   End Sub

End Class
