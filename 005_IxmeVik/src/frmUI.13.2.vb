' Context-menu handlers on the main form that fill, edit, copy, cut and clear the media button
' whose slot index is held in iSelectedButtonTagNumber, where -1 means no slot is selected.
' Handlers that create a button build a clsMediaButton, set its source fields, apply defaults
' through glob_MediaButton_ApplyDefaultProperties, hand it to glob_ButtonAvailable and redraw the
' current tab. Handlers that edit a button first check glob_ButtonPage.MediaButtons and the
' selected entry, then open a modal dialog on its stored SRC_Path. Overlay graphics go through the
' single shared myTemplateEditor form, which is shown non-modally and reused.
Imports System.IO
Imports System.Timers
Imports System.Device
Imports Microsoft.Win32
Imports System.IO.Ports

Imports NAudio
Imports NAudio.Wave
Imports NAudio.CoreAudioApi

Imports System.Net.Sockets
Imports System.Data.SqlClient
Imports System.Security
Imports System.Web
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.ServiceProcess

Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

#Region "Template Editing"


#End Region


    ''' <summary>
    ''' Assigns an existing bug playlist (.plb) to the selected slot. The user picks the file in
    ''' diaExistTmpAudio (Playlist_Templates mode) and then a display in diaSelectDisplay. The
    ''' button is typed BugPlaylist and points at that display. Cancelling either dialog leaves the
    ''' slot unchanged.
    ''' </summary>
    Private Sub tsExistingPlaylists_Templates_Click(sender As Object, e As EventArgs) Handles tsExistingPlaylists_Templates.Click
        Dim strSelectedTemplate As String
        Dim objSelectDisplay As diaSelectDisplay

        'check required values
        If iSelectedButtonTagNumber <= -1 Then Exit Sub
        If Me Is Nothing Then Exit Sub
        If Me.IsDisposed = True Then Exit Sub

        ' The path is read out of the dialog's text box while the dialog is still alive; after
        ' that only the local string is used.
        Using myDialog As New diaExistTmpAudio
            myDialog.CurrentType = diaExistTmpAudio.FileType_.Playlist_Templates
            myDialog.ShowDialog(Me)
            If myDialog.DialogResult = Windows.Forms.DialogResult.OK Then
                strSelectedTemplate = myDialog.txtSelectedTemplatePath.Text
                myDialog.Close()
                myDialog.Dispose()

                ' The file's existence is checked before the display picker opens, so the user is
                ' never asked for a display for a file that is missing.
                If System.IO.File.Exists(strSelectedTemplate) = False Then
                    MsgBox("Selected playfile file does not exist", MsgBoxStyle.Critical, "Missing File")
                    Exit Sub
                End If

            Else
                myDialog.Close()
                myDialog.Dispose()
                Exit Sub
            End If
        End Using
        If strSelectedTemplate = "" Then Exit Sub

        Dim myNewButton As New clsMediaButton
        myNewButton.ButtonItemNumber = iSelectedButtonTagNumber

        'check for a playlist template
        If strSelectedTemplate.Trim.ToLower.EndsWith(".plb") Then
            ' The extension test trims and lower-cases first, so " Show.PLB" matches; any other
            ' extension falls through to the Else branch and exits.
            objSelectDisplay = New diaSelectDisplay
            If objSelectDisplay.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                objSelectDisplay.Dispose()
                Exit Sub
            End If
            ' The display name is trimmed and upper-cased. A dialog closed with OK but with no
            ' list selection yields an empty string, which the next check turns into an exit.
            Dim strSelectedDisplay As String = objSelectDisplay.lstbx_Displays.Text.Trim.ToUpper
            objSelectDisplay.Close()
            objSelectDisplay.Dispose()
            objSelectDisplay = Nothing

            If String.IsNullOrEmpty(strSelectedDisplay.Trim) = True Then
                Exit Sub
            End If
            Dim objFileInfo As New System.IO.FileInfo(strSelectedTemplate)
            With myNewButton
                .SRC_Type = clsMediaButton.SRCTypes.BugPlaylist
                .SRC_Path = strSelectedTemplate
                ' Only the file name is kept as the thumbnail text. For example,
                ' "D:\Media\PlayLists\Intro.plb" gives "Intro.plb".
                .ThumbnailPath = objFileInfo.Name
                .VideoDestination = strSelectedDisplay
            End With
            glob_MediaButton_ApplyDefaultProperties(myNewButton)

        Else 'other templates

            ' Any file other than .plb ends the handler without creating or changing a button.
            Exit Sub 'invalid playfile

        End If

        'otherwise assign this template to the button
        If myNewButton.ButtonGUID.Trim = "" Then myNewButton.ButtonGUID = Guid.NewGuid.ToString
        ' A GUID is generated only when the button has none, so an id already set is kept. The
        ' button is then registered and only the current tab is redrawn.
        glob_ButtonAvailable(myNewButton, True)
        RefreshCurrentTabOnly()
        myNewButton = Nothing
    End Sub


    ''' <summary>
    ''' Video/image counterpart of the bug playlist handler. It uses Playlist_VideosImages mode,
    ''' accepts only .plv files and types the button VideoPlaylist. Otherwise the steps follow the
    ''' same order: choose the file, check it exists, choose a display, build the button, register
    ''' it, refresh.
    ''' </summary>
    Private Sub tsExistingPlaylists_Video_Click(sender As Object, e As EventArgs) Handles tsExistingPlaylists_Video.Click
        Dim strSelectedTemplate As String
        Dim objSelectDisplay As diaSelectDisplay


        'check required values
        If iSelectedButtonTagNumber <= -1 Then Exit Sub
        If Me Is Nothing Then Exit Sub
        If Me.IsDisposed = True Then Exit Sub


        Using myDialog As New diaExistTmpAudio
            myDialog.CurrentType = diaExistTmpAudio.FileType_.Playlist_VideosImages
            myDialog.ShowDialog(Me)
            If myDialog.DialogResult = Windows.Forms.DialogResult.OK Then
                strSelectedTemplate = myDialog.txtSelectedTemplatePath.Text
                myDialog.Close()
                myDialog.Dispose()

                If System.IO.File.Exists(strSelectedTemplate) = False Then
                    MsgBox("Selected playfile file does not exist", MsgBoxStyle.Critical, "Missing File")
                    Exit Sub
                End If

            Else
                myDialog.Close()
                myDialog.Dispose()
                Exit Sub
            End If
        End Using
        If strSelectedTemplate = "" Then Exit Sub

        Dim myNewButton As New clsMediaButton
        myNewButton.ButtonItemNumber = iSelectedButtonTagNumber

        'check for a playlist template
        If strSelectedTemplate.Trim.ToLower.EndsWith(".plv") Then

            objSelectDisplay = New diaSelectDisplay
            ' Cancel here exits before any button is registered, so the slot keeps its previous
            ' content.
            If objSelectDisplay.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then Exit Sub
            Dim strSelectedDisplay As String = objSelectDisplay.lstbx_Displays.Text.Trim.ToUpper
            objSelectDisplay.Close()
            objSelectDisplay.Dispose()
            objSelectDisplay = Nothing

            If String.IsNullOrEmpty(strSelectedDisplay.Trim) = True Then
                Exit Sub
            End If
            Dim objFileInfo As New System.IO.FileInfo(strSelectedTemplate)
            With myNewButton
                .SRC_Type = clsMediaButton.SRCTypes.VideoPlaylist
                .SRC_Path = strSelectedTemplate
                .ThumbnailPath = objFileInfo.Name
                .VideoDestination = strSelectedDisplay
            End With
            glob_MediaButton_ApplyDefaultProperties(myNewButton)

        Else 'other templates

            Exit Sub 'invalid playfile

        End If

        'otherwise assign this template to the button
        If myNewButton.ButtonGUID.Trim = "" Then myNewButton.ButtonGUID = Guid.NewGuid.ToString
        glob_ButtonAvailable(myNewButton, True)
        RefreshCurrentTabOnly()
        myNewButton = Nothing
    End Sub


    ''' <summary>
    ''' Starts a new overlay graphic for the selected slot. The user chooses a display, which is
    ''' resolved to an index in Displays. That display's sign height and width, external scaler
    ''' preset, live-capture flag and background-resize flag configure the shared editor. The editor
    ''' then creates a fresh template file and is shown non-modally.
    ''' </summary>
    Private Sub CreateTemplateToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tsCreateOverlayGraphic.Click

        bMouseDown = False

        If iSelectedButtonTagNumber = -1 Then Exit Sub

        'stage1: get display
        Dim objSelectDisplay As New diaSelectDisplay
        If objSelectDisplay.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then Exit Sub
        Dim strSelectedDisplay As String = objSelectDisplay.lstbx_Displays.Text.Trim.ToUpper
        objSelectDisplay.Close()
        objSelectDisplay.Dispose()
        objSelectDisplay = Nothing
        If strSelectedDisplay.Trim = String.Empty Then Exit Sub
        ' A negative index from the name lookup ends the handler before Displays is indexed with
        ' it.
        Dim iDispIndex As Integer = glob_GetDisplayIndexFromName(strSelectedDisplay.Trim.ToUpper)
        If iDispIndex < 0 Then Exit Sub

        'SETUP EDITOR 
        If myTemplateEditor Is Nothing Then myTemplateEditor = New IxmeVik.frmTemplate
        ' A disposed editor cannot be shown again, so it is replaced with a new instance. The same
        ' happens when the instance is Nothing.
        If myTemplateEditor.IsDisposed = True Then myTemplateEditor = New IxmeVik.frmTemplate
        ' A created window handle is taken to mean an editing session is already open. The user is
        ' warned and that session is brought forward unchanged; Set_child is not called, so the
        ' open session keeps its settings.
        If myTemplateEditor.IsHandleCreated = True Then
            Dim x As New diaMsgBox("Editor is open. Please save and close existing session.", "Editor Open", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
            x.ShowDialog(Me)
            x.Close()
            x.Dispose()
            x = Nothing
            myTemplateEditor.Show()
            myTemplateEditor.BringToFront()
            Exit Sub
        Else
            myTemplateEditor.Set_child(Displays(iDispIndex).Sign_Height, Displays(iDispIndex).Sign_Width, strSelectedDisplay, Me.iSelectedButtonTagNumber,
                                    Displays(iDispIndex).ExternalScalerPreset, Displays(iDispIndex).bLiveCapture, Displays(iDispIndex).bAllowBGResize)
            ' An empty path asks the editor to create a new template file. On failure the editor
            ' is closed and disposed, so the next request builds a fresh instance at the
            ' IsDisposed check.
            If myTemplateEditor.LoadTemplate_CreateTemplateFile("") = False Then
                myTemplateEditor.Close()
                myTemplateEditor.Dispose()
                Exit Sub
            End If

            myTemplateEditor.Show()
            myTemplateEditor.BringToFront()

        End If
    End Sub


    ''' <summary>
    ''' Creates a new video/image playlist file for the selected slot by opening frmPlayListEdit
    ''' with a new path and a chosen display.
    ''' </summary>
    Private Sub tsCreateVidImgPlaylist_Click(sender As Object, e As EventArgs) Handles tsCreateVidImgPlaylist.Click

        Dim strNewPlayListName As String
        Dim strNewPlayListFile As String
        Dim strSelectedDisplay As String
        bMouseDown = False


        If iSelectedButtonTagNumber = -1 Then Exit Sub
        If Me Is Nothing Then Exit Sub
        If Me.IsDisposed = True Then Exit Sub

        ' The suggested name joins month, day, hour, minute and second without padding. For
        ' example, March 7 at 09:05:02 gives "37952", so different times can give the same name;
        ' the exists check below stops a clash.
        strNewPlayListName = InputBox("Name of PlayList", "Create PlayList", Now.Month & Now.Day & Now.Hour & Now.Minute & Now.Second)

        ' InputBox returns an empty string both on Cancel and on an empty entry, and either one
        ' ends the handler.
        If strNewPlayListName = "" Then Exit Sub

        strNewPlayListName = CleanString4Paths(strNewPlayListName)
        strNewPlayListName &= ".plV"
        ' MediaDir is joined directly to "PlayLists\", so it must already end with a path
        ' separator. For example, "C:\Media\" plus "37952.plV" gives
        ' "C:\Media\PlayLists\37952.plV".
        strNewPlayListFile = MediaDir & "PlayLists\" & strNewPlayListName

        ' Windows file names ignore case, so an existing "37952.plv" also counts as a clash with
        ' "37952.plV".
        If System.IO.File.Exists(strNewPlayListFile) = True Then
            Dim x As New diaMsgBox("A playlist by that name exists." & vbCrLf &
                               "Please use a different name", "File Exists", True, False, False, True, False, 1, diaMsgBox.FontSize.Font_16)
            x.ShowDialog(Me)
            Exit Sub
        End If

        strSelectedDisplay = ""
        Using objSelectDisplay As New diaSelectDisplay
            If objSelectDisplay.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then Exit Sub
            strSelectedDisplay = objSelectDisplay.lstbx_Displays.Text.Trim.ToUpper
            objSelectDisplay.Close()
            objSelectDisplay.Dispose()
        End Using
        If strSelectedDisplay = "" Then Exit Sub
        ' The new path, display, VideoPlaylist type and slot index are passed to frmPlayListEdit.
        ' This handler does not write the file or register a button itself.
        Using objPlaylists As New frmPlayListEdit
            objPlaylists.Initialize(strNewPlayListFile, strSelectedDisplay, clsMediaButton.SRCTypes.VideoPlaylist, iSelectedButtonTagNumber)
            objPlaylists.ShowDialog(Me)
            objPlaylists.Close()
            objPlaylists.Dispose()
        End Using
    End Sub


    ''' <summary>
    ''' Audio version of the new-playlist flow. There is no display picker: the destination is fixed
    ''' to "AUDIO", the extension is .plA and the type is AudioPlaylist.
    ''' </summary>
    Private Sub tsCreateAudioPlaylist_Click(sender As Object, e As EventArgs) Handles tsCreateAudioPlaylist.Click

        Dim strNewPlayListName As String
        Dim strNewPlayListFile As String
        bMouseDown = False

        'check required values
        If iSelectedButtonTagNumber = -1 Then Exit Sub
        If Me Is Nothing Then Exit Sub
        If Me.IsDisposed = True Then Exit Sub

        strNewPlayListName = InputBox("Name of PlayList", "Create PlayList", Now.Month & Now.Day & Now.Hour & Now.Minute & Now.Second)

        If strNewPlayListName = "" Then Exit Sub

        strNewPlayListName = CleanString4Paths(strNewPlayListName)
        strNewPlayListName &= ".plA"
        strNewPlayListFile = MediaDir & "PlayLists\" & strNewPlayListName

        If System.IO.File.Exists(strNewPlayListFile) = True Then
            Dim x As New diaMsgBox("A playlist by that name exists." & vbCrLf &
                               "Please use a different name", "File Exists", True, False, False, True, False, 1, diaMsgBox.FontSize.Font_16)
            x.ShowDialog(Me)
            Exit Sub
        End If

        Using objPlaylists As New frmPlayListEdit
            ' The playlist editor receives the fixed "AUDIO" destination together with the new
            ' path and the slot index.
            objPlaylists.Initialize(strNewPlayListFile, "AUDIO", clsMediaButton.SRCTypes.AudioPlaylist, iSelectedButtonTagNumber)
            objPlaylists.ShowDialog(Me)
            objPlaylists.Close()
            objPlaylists.Dispose()
        End Using
    End Sub


    ''' <summary>
    ''' Creates a Linked button in the selected slot from a user-given name. The name is cleaned and
    ''' used as the thumbnail text, and the same name plus ".lnk" becomes SRC_Path. The destination
    ''' is the literal "LINK" and looping is on. No file is checked or created here.
    ''' </summary>
    Private Sub CreateLinkedItemsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tsCreateLink.Click
        Dim x As String = Now.Month & Now.Day & Now.Hour & Now.Minute & Now.Second
        Dim strNewPlayListName As String
        bMouseDown = False

        'check required values
        If iSelectedButtonTagNumber = -1 Then Exit Sub

        strNewPlayListName = InputBox("Name of Linked Button", "Linked Button", x)

        ' Cancel or an empty entry gives an empty string, which skips creating a button.
        If Not String.IsNullOrEmpty(strNewPlayListName) Then
            strNewPlayListName = CleanString4Paths(strNewPlayListName)
            Dim myNewButton As New clsMediaButton
            myNewButton.ButtonItemNumber = iSelectedButtonTagNumber
            With myNewButton
                .SRC_Type = clsMediaButton.SRCTypes.Linked
                .SRC_Path = strNewPlayListName & ".lnk"
                .VideoDestination = "LINK"
                .ThumbnailPath = strNewPlayListName
                .ShowOnBackgroundLayer = False
                .LoopMedia = True
            End With
            glob_MediaButton_ApplyDefaultProperties(myNewButton)
            glob_ButtonAvailable(myNewButton, True)
            RefreshCurrentTabOnly()
            myNewButton = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Opens the link-properties dialog for the selected slot. Only the slot index is passed, and
    ''' the dialog is shown without an owner form.
    ''' </summary>
    Private Sub tsEditLinkProp_Click(sender As Object, e As EventArgs) Handles tsEditLinkProp.Click
        'check required values
        If iSelectedButtonTagNumber = -1 Then Exit Sub

        Using myDialog As New diaLinkedProperties
            myDialog.Initialize(iSelectedButtonTagNumber)
            myDialog.ShowDialog()
            myDialog.Close()
            myDialog.Dispose()
        End Using
    End Sub


    ''' <summary>
    ''' Reopens the external-command editor on the command stored in the selected button's SRC_Path.
    ''' The guards require the page, the button array, an index below the array length, a non-null
    ''' entry and a non-empty path before the dialog loads it.
    ''' </summary>
    Private Sub tsEditExternalCMD_Click(sender As Object, e As EventArgs) Handles tsEditExternalCMD.Click
        'check required values
        If iSelectedButtonTagNumber = -1 Then Exit Sub
        If glob_ButtonPage Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons.Length <= iSelectedButtonTagNumber Then Exit Sub
        If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber) Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Path = "" Then Exit Sub

        Using myDialog As New frmCreateExternalCMD
            myDialog.LoadExisting(glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Path)
            myDialog.ShowDialog()
            myDialog.Close()
            myDialog.Dispose()
        End Using
    End Sub


    ''' <summary>
    ''' Same guard chain as the external-command handler. It loads the selected button's SRC_Path
    ''' into the start-process dialog.
    ''' </summary>
    Private Sub tsEditStartProcess_Click(sender As Object, e As EventArgs) Handles tsEditStartProcess.Click
        'check required values
        If iSelectedButtonTagNumber = -1 Then Exit Sub
        If glob_ButtonPage Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons.Length <= iSelectedButtonTagNumber Then Exit Sub
        If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber) Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Path = "" Then Exit Sub

        Using myDialog As New diaStartProcess
            myDialog.LoadExisting(glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Path)
            myDialog.ShowDialog()
            myDialog.Close()
            myDialog.Dispose()
        End Using
    End Sub


    ''' <summary>
    ''' Opens the remote builder for an empty slot. Only the slot index is set; the edit handler
    ''' further down also sets btnExisting.
    ''' </summary>
    Private Sub tsCreateRemote_Click(sender As Object, e As EventArgs) Handles tsCreateRemote.Click
        'check required values
        If iSelectedButtonTagNumber = -1 Then Exit Sub
        If Me Is Nothing Then Exit Sub
        If Me.IsDisposed = True Then Exit Sub


        Using myDialog As New diaRemoteBuilder
            myDialog._uiMediaBtnIndex = iSelectedButtonTagNumber
            myDialog.ShowDialog(Me)
            myDialog.Close()
            myDialog.Dispose()
        End Using
    End Sub


#Region "Editing"

    ''' <summary>
    ''' Reopens the overlay editor on a Template button's file. The button's VideoDestination is
    ''' resolved to a display index, the file must exist, and the same single-editor rules as
    ''' creating a graphic apply.
    ''' </summary>
    Private Sub EditTemplateToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tsEditOverlay.Click

        If glob_ButtonPage Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons Is Nothing Then Exit Sub
        If iSelectedButtonTagNumber = -1 OrElse glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber) Is Nothing Then Exit Sub
        bMouseDown = False 'to prevent moving
        Dim iDispNumber As Integer

        'convert video destination to int
        If IsNumeric(glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).VideoDestination) = True Then
            ' VideoDestination may hold either an index or a display name. For example, "2"
            ' becomes index 2 directly, while "MAIN" is looked up by name; a negative result ends
            ' the handler.
            iDispNumber = CInt(glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).VideoDestination)
        Else
            iDispNumber = glob_GetDisplayIndexFromName(glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).VideoDestination.Trim.ToUpper)
        End If
        If iDispNumber < 0 Then Exit Sub

        If iSelectedButtonTagNumber = -1 Then Exit Sub

        ' Only buttons of type Template are opened here; every other source type returns silently.
        If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type <> clsMediaButton.SRCTypes.Template Then Exit Sub

        If System.IO.File.Exists(glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Path) = False Then
            MsgBox("This Button is pointing to a Bug Overlay file that does not exist. " &
                   "We recommend you clear this button", MsgBoxStyle.Information, "Button Target Error")
            Exit Sub
        End If

        'do we need to create a new template?
        If Displays Is Nothing Then
            ' Without a Displays array there is no surface to size the editor from, so the handler
            ' stops with a message.
            MsgBox("This Bug Graphic is set to play on a surface that does not exist. We recommend you clear thei button.", MsgBoxStyle.Information, "Button Target Error")
            Exit Sub
        Else

            'SETUP EDITOR 
            If myTemplateEditor Is Nothing Then myTemplateEditor = New IxmeVik.frmTemplate
            If myTemplateEditor.IsDisposed = True Then myTemplateEditor = New IxmeVik.frmTemplate
            If myTemplateEditor.IsHandleCreated = True Then
                Dim x As New diaMsgBox("Editor is open. Please save and close existing session.", "Editor Open", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                x.ShowDialog(Me)
                x.Close()
                x.Dispose()
                x = Nothing
                myTemplateEditor.Show()
                myTemplateEditor.BringToFront()
                Exit Sub
            Else
                ' Unlike the create path, the display name passed to the editor is the button's
                ' stored destination, trimmed and upper-cased, which may be a numeric string.
                myTemplateEditor.Set_child(Displays(iDispNumber).Sign_Height, Displays(iDispNumber).Sign_Width,
                      glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).VideoDestination.Trim.ToUpper, Me.iSelectedButtonTagNumber,
                      Displays(iDispNumber).ExternalScalerPreset, Displays(iDispNumber).bLiveCapture, Displays(iDispNumber).bAllowBGResize)
                ' The existing file path is loaded. On failure the editor is discarded, just as
                ' when a graphic is created.
                If myTemplateEditor.LoadTemplate_CreateTemplateFile(glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Path) = False Then
                    myTemplateEditor.Close()
                    myTemplateEditor.Dispose()
                    Exit Sub
                End If

                myTemplateEditor.Show()
                myTemplateEditor.BringToFront()

            End If
        End If

    End Sub


    ''' <summary>
    ''' Copies the selected button to the clipboard and reveals the Paste menu item.
    ''' </summary>
    Private Sub CopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tsEditCopy.Click


        If glob_ButtonPage Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons Is Nothing Then Exit Sub
        If iSelectedButtonTagNumber = -1 OrElse glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber) Is Nothing Then Exit Sub
        bMouseDown = False 'to prevent moving
        If iSelectedButtonTagNumber = -1 Then Exit Sub

        ' The second argument True keeps the data on the clipboard after the application exits.
        Clipboard.SetDataObject(glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber), True)
        Me.tsEditPaste.Enabled = True
        Me.tsEditPaste.Visible = True

    End Sub


    ''' <summary>
    ''' Moves the selected button to the clipboard and empties its slot. If another link button
    ''' refers to this one, the user must confirm first. Clipboard, clear and save run in that
    ''' order, so the data is captured before ClearBtn empties the slot.
    ''' </summary>
    Private Sub CutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tsEditCut.Click
        If glob_ButtonPage Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons Is Nothing Then Exit Sub
        If iSelectedButtonTagNumber = -1 OrElse glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber) Is Nothing Then Exit Sub
        bMouseDown = False 'to prevent moving
        If iSelectedButtonTagNumber = -1 Then Exit Sub

        'is this button being used inside of a link?
        If DependancyCheck_IsGUIDBeingUsedByLink(iSelectedButtonTagNumber) = True Then
            Dim x As New diaMsgBox("Notice: This button is being used inside a link button." & vbCrLf &
                                   "Are you sure you want to remove it?", "Dependancy Check", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
            Dim y As Windows.Forms.DialogResult = x.ShowDialog(Me)

            ' Both Cancel and No abort the cut. Only a confirming answer continues.
            If y = Windows.Forms.DialogResult.Cancel Then Exit Sub
            If y = Windows.Forms.DialogResult.No Then Exit Sub
        End If

        Clipboard.SetDataObject(glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber), True)
        Me.tsEditPaste.Enabled = True
        Me.tsEditPaste.Visible = True

        ClearBtn(iSelectedButtonTagNumber)
        ' The page is saved right after the slot is cleared, so the cut is persisted immediately.
        SaveButtonPage(False, True)

    End Sub


    ''' <summary>
    ''' Clears the selected slot after confirmation in diaDeleteClearButton. It also checks whether
    ''' a link button refers to this one. If the delete-media box is ticked, the source file and the
    ''' thumbnail are first sent to the Recycle Bin.
    ''' </summary>
    Private Sub ClearButtonToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tsEditClear.Click
        Dim SRCFile As String
        Dim SRCThumb As String
        Dim bError As Boolean

        'check required values
        If glob_ButtonPage Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons Is Nothing Then Exit Sub
        bMouseDown = False 'to prevent moving
        If iSelectedButtonTagNumber = -1 Then Exit Sub
        If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber) Is Nothing Then Exit Sub
        If Me Is Nothing Then Exit Sub
        If Me.IsDisposed = True Then Exit Sub

        Using myDialog As New diaDeleteClearButton
            If myDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

                'is this button being used inside of a link?
                If DependancyCheck_IsGUIDBeingUsedByLink(iSelectedButtonTagNumber) = True Then
                    Dim x As New diaMsgBox("Notice: This button is being used inside a link button." & vbCrLf &
       "Are you sure you want to remove it?", "Dependancy Check", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                    Dim y As Windows.Forms.DialogResult = x.ShowDialog(Me)
                    ' No or Cancel from the dependency prompt leaves the slot and its files
                    ' untouched.
                    If y = Windows.Forms.DialogResult.No Or y = Windows.Forms.DialogResult.Cancel Then Exit Sub
                End If

                'optionally remove from hdd
                SRCFile = ""
                ' The source and thumbnail paths are read before ClearBtn runs, because clearing
                ' the slot would lose them.
                SRCFile = glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Path
                SRCThumb = ""
                SRCThumb = glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).ThumbnailPath
                bError = False
                If myDialog.chkDeleteSRCMedia.Checked = True Then
                    Try
                        ' Each file is deleted only if it exists. If the user cancels a deletion
                        ' dialog, or an error is raised, the exception is caught, logged and
                        ' recorded in bError.
                        If System.IO.File.Exists(SRCFile) = True Then My.Computer.FileSystem.DeleteFile(SRCFile, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
                        If System.IO.File.Exists(SRCThumb) = True Then My.Computer.FileSystem.DeleteFile(SRCThumb, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
                    Catch ex As Exception
                        LOG.AddMSG("ContextMenu:ClearButton " & ex.Message, False)
                        bError = True
                    End Try
                End If
                ' After a failed delete the button is kept, so it still points at whatever file
                ' remains.
                If bError = False Then
                    ClearBtn(iSelectedButtonTagNumber)
                End If

                myDialog.Dispose()
                ' The page is saved whether or not the slot was cleared.
                SaveButtonPage(False, True)
            End If
        End Using

    End Sub


    ''' <summary>
    ''' Empties the selected button's list of linked GUIDs and resets its on-screen control. The
    ''' confirmation is asked before the selection is checked.
    ''' </summary>
    Private Sub ClearLinksToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tsEditClearLinked.Click
        'check required values
        If glob_ButtonPage Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons Is Nothing Then Exit Sub
        bMouseDown = False 'to prevent moving

        If MsgBox("Are you sure?", MsgBoxStyle.YesNo, "Clear Linked Items?") = MsgBoxResult.Yes Then
            If iSelectedButtonTagNumber = -1 Then Exit Sub
            If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber) Is Nothing Then Exit Sub

            glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).LinkedGUIDList.Clear()

            Dim myUCMediaButton As ucMediaBtn
            ' The control is found by name across all nested controls; slot 7, for example, is
            ' "Button7". This step needs a control with that name to exist.
            myUCMediaButton = Me.Controls.Find("Button" & iSelectedButtonTagNumber, True)(0)
            If myUCMediaButton.picbox_ThumbNail.BackgroundImage Is Nothing = False Then
                ' The old thumbnail image is disposed before the reference is dropped, releasing
                ' its resources now rather than waiting for garbage collection.
                myUCMediaButton.picbox_ThumbNail.BackgroundImage.Dispose()
                myUCMediaButton.picbox_ThumbNail.BackgroundImage = Nothing
            End If
            myUCMediaButton.SRCPath = ""
            myUCMediaButton.ChannelColor = Color.Black

        End If
    End Sub


    ''' <summary>
    ''' Reopens frmPlayListEdit on the selected button's playlist file. This applies only to video,
    ''' bug and audio playlist types whose file still exists. The stored destination and type are
    ''' passed back so that the playlist keeps its target.
    ''' </summary>
    Private Sub EditPlaylistToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tsEditPlaylist.Click


        If glob_ButtonPage Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons Is Nothing Then Exit Sub
        If iSelectedButtonTagNumber = -1 Then Exit Sub
        If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber) Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.VideoPlaylist _
            Or glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.BugPlaylist _
            Or glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.AudioPlaylist Then
            If System.IO.File.Exists(glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Path) = False Then Exit Sub
            If Me Is Nothing Then Exit Sub
            If Me.IsDisposed = True Then Exit Sub

            Using myPlylistDiag As New frmPlayListEdit
                myPlylistDiag.Initialize(glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Path, glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).VideoDestination,
                                         glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type, iSelectedButtonTagNumber)
                myPlylistDiag.ShowDialog(Me)
                myPlylistDiag.Close()
                myPlylistDiag.Dispose()
            End Using

        End If

    End Sub


    ''' <summary>
    ''' Opens the remote builder on an existing remote button of any of the six remote types. It
    ''' passes the button object as btnExisting together with its slot index; buttons of any other
    ''' type do nothing.
    ''' </summary>
    Private Sub tsEditRemoteBtn_Click(sender As Object, e As EventArgs) Handles tsEditRemoteBtn.Click

        If glob_ButtonPage Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons Is Nothing Then Exit Sub
        If iSelectedButtonTagNumber = -1 Then Exit Sub
        If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber) Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.RemoteAudio _
                            Or glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.RemoteAudioPlaylist _
                            Or glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.RemoteBug _
                            Or glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.RemoteBugPlaylist _
                            Or glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.RemoteClip _
                            Or glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.RemoteVideoPlaylist Then

            If Me Is Nothing Then Exit Sub
            If Me.IsDisposed = True Then Exit Sub

            Using myDiag As New diaRemoteBuilder
                myDiag.btnExisting = glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber)
                myDiag._uiMediaBtnIndex = iSelectedButtonTagNumber
                myDiag.ShowDialog(Me)
                myDiag.Close()
                myDiag.Dispose()
            End Using
            Exit Sub

        End If

    End Sub


    ''' <summary>
    ''' Opens diaLinkedItems for the selected button so it can be added to a link. Link buttons
    ''' themselves are skipped, so this menu never puts a link inside another link.
    ''' </summary>
    Private Sub AddToLinkButtonToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tsEditAdd2Link.Click


        If glob_ButtonPage IsNot Nothing AndAlso glob_ButtonPage.MediaButtons IsNot Nothing Then
            If iSelectedButtonTagNumber <> -1 AndAlso glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber) IsNot Nothing Then

                If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.Linked Then Exit Sub
                If Me Is Nothing Then Exit Sub
                If Me.IsDisposed = True Then Exit Sub

                Using myDiag As New diaLinkedItems
                    myDiag.Initialize(glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber), iSelectedButtonTagNumber)
                    myDiag.ShowDialog(Me)
                    myDiag.Close()
                    myDiag.Dispose()
                End Using
                Exit Sub

            End If
        End If

    End Sub

#End Region

End Class
