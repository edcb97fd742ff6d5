Imports System.Runtime.CompilerServices
Imports System.Management
Imports IxmeVik.clsSerializer
Imports System.ServiceProcess
Imports System.Net.WebRequestMethods
Imports IxmeVik.modGlobals
Imports IxmeVik.modChkDesktop
Imports System.ComponentModel
Imports System.Threading
Imports System.Deployment
Imports System.Deployment.Application
Imports System.Text.RegularExpressions
Imports System.IO
Imports IxmeVik.clsMySQL_Interface

Partial Public Class frmUI
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The dialog is shown modally, so bRestartNeeded is read only after it returns. Closing the
    ''' main form is how a restart request is carried out here. When admin features are locked the
    ''' menu item does nothing and gives no message.
    ''' </summary>
    Private Sub NDIOutputsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NDIOutputsToolStripMenuItem.Click
        'Admin mode lock check
        If glob_AdminFeaturesLocked Then
            Exit Sub
        End If

        ' End Using disposes the dialog, so Close only has to hide it. Me.Close() runs while the
        ' dialog is still in scope and is disposed right after.
        Using frmOutputs As New diaNDIOutputSettings
            frmOutputs.ShowDialog(Me)
            frmOutputs.Close()

            If bRestartNeeded = True Then
                '' Restart App
                Me.Close()
            End If
        End Using
    End Sub

    '' ClearBtn() Method
    '' 1. To clear a single button either pulled from drag/drop or from context menu (@ BtnNum)
    '' 2. To clear multiple buttons (@ Cut/Cut cmd which uses the lstBtnNums list to feed int index's)
    Public Sub ClearBtn(ByVal BtnNum As Integer, Optional ByVal lstBtnNums As List(Of Integer) = Nothing)

        '' Create a new list
        Dim lstButtonsToClear As New List(Of Integer)


        '' Serve the list
        If lstBtnNums IsNot Nothing AndAlso lstBtnNums.Count > 0 Then
            '' Get list when a CollectionList is passed by reference
            lstButtonsToClear = lstBtnNums

        Else
            '' Get list, one byte
            If BtnNum < 0 Then '' Ensure non nullable item
                ' A negative single number with no list ends the method before
                ' RefreshCurrentTabOnly, so nothing is redrawn.
                Exit Sub
            Else
                '' Add this single item to the list
                lstButtonsToClear.Add(BtnNum)
            End If
        End If


        '' Clear buttons
        Dim iBtnNumber As Integer = -1
        ' When a non-empty list is passed, BtnNum is ignored and the caller's own list object is
        ' walked, not a copy. Negative entries are skipped one by one, so a list such as {3, -1,
        ' 7} clears 3 and 7.
        For Each iBtnNumber In lstButtonsToClear

            '' Nullable Item Index Check
            If iBtnNumber >= 0 Then
                Dim myBtn As ucMediaBtn = Nothing
                Try
                    ' Controls.Find searches every nested container for a control named "Button"
                    ' plus the index. It returns an empty array when none exists, so (0) throws
                    ' and the catch turns that into Nothing. A number with no button face is
                    ' skipped without touching the stored record.
                    myBtn = DirectCast(Me.Controls.Find("Button" & iBtnNumber, True)(0), ucMediaBtn)
                Catch ex As Exception
                    '' Do nothing error expected if the button is not defined
                    myBtn = Nothing
                End Try

                If myBtn IsNot Nothing Then
                    '' Picbox thumbnail cleanup
                    If myBtn.picbox_ThumbNail.BackgroundImage IsNot Nothing Then
                        ' Dispose frees the image's GDI handle now instead of leaving it to the
                        ' garbage collector. The reference is then dropped so the picture box
                        ' can't paint a disposed image.
                        myBtn.picbox_ThumbNail.BackgroundImage.Dispose()
                        myBtn.picbox_ThumbNail.BackgroundImage = Nothing
                    End If

                    '' Ucmedia button - Thumbnail Label cleanup
                    myBtn.ThumbNailLabel = ""

                    '' Clear clsData
                    Dim NewClsMediaBtn As New clsMediaButton
                    ' A fresh record carrying the same ButtonItemNumber stands in for the old one.
                    ' As in paste and move, the number is what places the record on the page.
                    ' Hotkey, schedule, transition and other fields keep whatever a new
                    ' clsMediaButton starts with.
                    NewClsMediaBtn.ButtonItemNumber = iBtnNumber
                    NewClsMediaBtn.SRC_Type = clsMediaButton.SRCTypes.None
                    NewClsMediaBtn.SRC_Path = ""
                    NewClsMediaBtn.ThumbnailPath = ""
                    NewClsMediaBtn.VideoDestination = ""
                    ' Guards the case where a new clsMediaButton already holds a list. If it
                    ' starts as Nothing there is nothing to clear.
                    If NewClsMediaBtn.LinkedGUIDList IsNot Nothing Then
                        NewClsMediaBtn.LinkedGUIDList.Clear()
                    End If
                    glob_ButtonAvailable(NewClsMediaBtn, True)
                End If
            End If
        Next '' iBtnNumber

        ' One redraw after the whole batch instead of one per button.
        RefreshCurrentTabOnly()
    End Sub

    ''' <summary>
    ''' Paste disables itself first, and RightClickMenu_ELSE shows Paste only while it is enabled.
    ''' So after this runs, the item stays hidden on empty buttons until it is enabled again.
    ''' </summary>
    Private Sub PasteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tsEditPaste.Click
        '' Set disabled state of paste button
        tsEditPaste.Enabled = False

        '' Set mouse down toggle to false to ensure no invalid cut/paste error
        bMouseDown = False

        '' is a media button selected?
        If iSelectedButtonTagNumber <> -1 Then
            ' The paste needs a selected button and a clipboard holding a clsMediaButton. With
            ' anything else it does nothing and shows no message.
            Dim iData As IDataObject = Nothing
            Dim ErrFlg As Boolean = False

            ' Clipboard.GetDataObject can throw when another process holds the clipboard. The flag
            ' then makes the paste a silent no-op.
            Try
                '' Get the clipboard contents and validate the type
                iData = Clipboard.GetDataObject()

            Catch ex As Exception
                '' Error, set error flag
                ErrFlg = True
            End Try

            ' After a successful paste the clipboard is cleared. Each cut or copied button can
            ' therefore be pasted only once, and any other clipboard content is lost too.
            If ErrFlg = False Then
                '' Verify data is present in the clipboard
                If iData.GetDataPresent(GetType(IxmeVik.clsMediaButton)) Then
                    '' Pull clipboard data
                    Dim clsBtn2Paste As New clsMediaButton
                    ' The pasted record takes the selected button's index and a new GUID, so it
                    ' never shares the source button's number or identity.
                    clsBtn2Paste = CType(iData.GetData(GetType(clsMediaButton)), clsMediaButton)

                    '' Renumber Button
                    clsBtn2Paste.ButtonItemNumber = iSelectedButtonTagNumber

                    '' Set New GUID for this Button Instance
                    clsBtn2Paste.ButtonGUID = System.Guid.NewGuid.ToString

                    '' Clear Hotkey/Scheduler values (to prevent error)
                    If Not String.IsNullOrEmpty(clsBtn2Paste.HotKeyChar.Trim) And clsBtn2Paste.HotKeyChar.Trim.ToUpper <> "NONE" Then
                        ' A blank hotkey, or "NONE" in any letter case, counts as no hotkey. Such
                        ' a value is left alone and no notice appears. Any other value is cleared
                        ' so the pasted button doesn't share the source's key.
                        Dim frmMb2 As New diaMsgBox("Note: To prevent error, the pasted button's hotkey value has been cleared.",
                                                    "Hotkey Removed", True, False, False, True, False, 1.0, diaMsgBox.FontSize.Font_16)
                        frmMb2.ShowDialog(Me)
                        frmMb2.Close()
                        frmMb2.Dispose()
                        clsBtn2Paste.HotKeyChar = String.Empty
                    End If

                    ' Only IsScheduled is switched off. The rest of the copied schedule stays on
                    ' the record.
                    If clsBtn2Paste.ButtonSchedule IsNot Nothing AndAlso clsBtn2Paste.ButtonSchedule.IsScheduled = True Then
                        clsBtn2Paste.ButtonSchedule.IsScheduled = False
                        Dim frmMb2 As New diaMsgBox("Note: To prevent error, the pasted button's schedule has been cleared.",
                                                    "Schedule Removed", True, False, False, True, False, 1.0, diaMsgBox.FontSize.Font_16)
                        frmMb2.ShowDialog(Me)
                        frmMb2.Close()
                        frmMb2.Dispose()

                    End If

                    '' Save the new gfxButton 'onto' the original Button Index Number
                    glob_ButtonAvailable(clsBtn2Paste, True)

                    '' Clear cut/paste collection to prevent leaving garbage around as a cut operation should remove the original button
                    Clipboard.Clear()

                    '' Update the button face to reflect the pasted button
                    RefreshCurrentTabOnly()

                End If '' if clipboard holds a media button
            End If '' if errflg = false
        End If '' if a button is selected
    End Sub

    Private Sub tsEditDescription_Click(sender As Object, e As EventArgs) Handles tsEditDescription.Click
        '' Reset mouse down flag
        bMouseDown = False

        '' Ensure non nullable Media
        If iSelectedButtonTagNumber < 0 Then
            ' No button is selected (-1), so there is nothing to relabel.
            Exit Sub
        End If

        ' If the selected index is past the end of MediaButtons, the label is left unchanged with
        ' no message. InputBox returns "" on Cancel, and the cleaning steps can also reduce the
        ' text to "". In both cases the old description is kept, so a label can't be blanked from
        ' here.
        Dim OrigDescription As String = ""

        '' Get the current button number
        If glob_ButtonPage IsNot Nothing AndAlso glob_ButtonPage.MediaButtons IsNot Nothing AndAlso glob_ButtonPage.MediaButtons.Length > iSelectedButtonTagNumber Then
            '' Get the current description
            OrigDescription = glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).ButtonDescription

            '' Pop an input box
            Dim result As String = InputBox("Enter New Description", "Change Label", OrigDescription)

            '' Remove unwanted chars
            result = CleanString4Paths(result)

            '' Remove Reserved Names
            result = CleanStrings4ReservedNames(result)


            '' update the button face with the new description
            '' Ensure non nullable
            If Not String.IsNullOrEmpty(result) Then
                '' Update the buttonface Thumbnail Label with the text
                Dim myBtn As ucMediaBtn = DirectCast(Me.Controls.Find("Button" & iSelectedButtonTagNumber, True)(0), ucMediaBtn)
                ' The stored description is updated even when no button face is found.
                If myBtn IsNot Nothing Then
                    myBtn.ThumbNailLabel = result
                End If

                '' Update the description element in the ClsMediaButton collecton
                glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).ButtonDescription = result

            End If
        End If
    End Sub

    ''' <summary>
    ''' The record is written to the destination before the source slot is cleared, and any record
    ''' already at the destination is replaced. ClearBtn writes a new blank record for iSrcBtnID and
    ''' does not change the moved object. It also disposes the source face's thumbnail and redraws.
    ''' </summary>
    Public Sub MoveButton(iSrcBtnID As Integer, iDstBtnID As Integer)
        '' Test for valid indexing for a Media grid Move (Drag/Drop)
        If glob_ButtonPage IsNot Nothing AndAlso
           glob_ButtonPage.MediaButtons IsNot Nothing AndAlso
           glob_ButtonPage.MediaButtons.Length > 0 AndAlso
           glob_ButtonPage.MediaButtons(iSrcBtnID) IsNot Nothing Then
            '' Move the Source Btn
            Dim clsMover As clsMediaButton = glob_ButtonPage.MediaButtons(iSrcBtnID)
            '' Set the new media buttons ID (ButtonItemNumber)
            clsMover.ButtonItemNumber = iDstBtnID
            ''  Set the Spot to the new destination
            glob_ButtonAvailable(clsMover, True)
            '' Clear the old spot
            If iSrcBtnID <> iDstBtnID Then ClearBtn(iSrcBtnID, lstBtnNums:=Nothing)

            '' Save the changes
            Call SaveButtonPage(False, True)

            '' Update the buttons
            RefreshCurrentTabOnly()
        End If
    End Sub

    Private Sub NewButtonPageToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewButtonPageToolStripMenuItem.Click
        ' The whole page is replaced only after the user confirms.
        Call ButtonPageNewButtonPage()
    End Sub
    Private Sub ButtonPageNewButtonPage()
        '' Validate form is loaded
        If Me Is Nothing Or Me.IsDisposed = True Then
            Exit Sub
        End If

        '' New media button page request
        Dim result As DialogResult
        Using frmMsg As New diaMsgBox("Are you sure?",
                                   "Clear Button Page?", True, True, False, True, False, 1.0, diaMsgBox.FontSize.Font_16)
            result = frmMsg.ShowDialog(Me)
            frmMsg.Close()
            If frmMsg IsNot Nothing Then frmMsg.Dispose()
        End Using

        '' Find out user intentions
        If result <> Windows.Forms.DialogResult.Yes And result <> Windows.Forms.DialogResult.OK Then
            ' Only Yes or OK go on. No, Cancel or closing the box leave the current page
            ' untouched.
            Exit Sub
        End If

        '' Create a new blank button document
        glob_ButtonPage = New clsButtonPage

        '' Determine how many buttons on this page
        Dim iButtonCount As Integer = 0
        ' Totals the buttons on Panel1 through Panel10. Faces are numbered without gaps across
        ' panels, so 10 panels of 24 buttons give Button0 to Button239.
        For iPanel As Integer = 1 To 10
            iButtonCount += GetButtonsPerPage("Panel" & iPanel)
        Next

        '' Create a new clsmediaButton
        '' Clear this buttonID
        show_working_splash()
        ' Every index from 0 to iButtonCount - 1 needs a matching ButtonN control. Find(...)(0)
        ' raises an error for a missing one.
        For iNewBtn As Integer = 0 To iButtonCount - 1
            '' Clear old button
            Dim myBtn As ucMediaBtn = DirectCast(Me.Controls.Find("Button" & CStr(iNewBtn), True)(0), ucMediaBtn)
            If myBtn.picbox_ThumbNail.BackgroundImage IsNot Nothing Then
                myBtn.picbox_ThumbNail.BackgroundImage.Dispose()
                myBtn.picbox_ThumbNail.BackgroundImage = Nothing
            End If
            myBtn.ThumbNailLabel = ""
            ' This face reset also clears MediaType, which ClearBtn does not touch.
            myBtn.MediaType = ucMediaBtn.SRCTypes.None

            '' ClearClsData Data
            Dim newButton As New clsMediaButton
            ' Each slot gets a blank record with only its number set. This is written into the new
            ' clsButtonPage created above.
            newButton.ButtonItemNumber = iNewBtn
            Call glob_ButtonAvailable(newButton, False)
        Next
        hide_working_splash()

        '' ReName Buttons
        rbtnTab1.Text = "Page1"
        ' The page tab captions go back to their default names along with the buttons.
        rbtnTab2.Text = "Page2"
        rbtnTab3.Text = "Page3"
        rbtnTab4.Text = "Page4"
        rbtnTab5.Text = "Page5"
        rbtnTab6.Text = "Page6"
        rbtnTab7.Text = "Page7"
        rbtnTab8.Text = "Page8"
        rbtnTab9.Text = "Page9"
        rbtnTab10.Text = "Page10"

        '' Redraw buttons (to reset the thumb images)
        RefreshCurrentTabOnly()

        '' Reset the form title
        Me.Text = ""
        '' Save this new "File"

        Call SaveButtonPage(True, False)
    End Sub

    Private Sub ExternalDataToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExternalDataToolStripMenuItem.Click
        '' Ensure nonNull
        If Me Is Nothing Or Me.IsDisposed Then
            Exit Sub
        End If

        Using frmExternalData As New frmExternalDataSettings
            frmExternalData.ShowDialog(Me)
            frmExternalData.Close()
            frmExternalData.Dispose()

        End Using

    End Sub

    Private Sub SystemSettingsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SystemSettingsToolStripMenuItem.Click
        '' Ensure nonNull
        If Me Is Nothing Or Me.IsDisposed Then
            Exit Sub
        End If

        '' Admin check
        If glob_AdminFeaturesLocked Then
            Exit Sub
        End If

        Using frmSysSettings As New frmSysSettings
            frmSysSettings.ShowDialog(Me)
            frmSysSettings.Close()

            If bRestartNeeded = True Then
                '' Restart App
                Me.Close()
            End If
        End Using


    End Sub

    ''' <summary>
    ''' The version comes from the assembly's product version. The hardware and software support
    ''' dates are shown in upper case.
    ''' </summary>
    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click
        Dim sMsg As String = ""
        sMsg &= "Launchpad by ObraVia Version: " & Application.ProductVersion & vbCrLf
        sMsg &= "Hardware Support Expires: " & glob_ProgramSettings.HardwareWarrantyDate.ToUpper & vbCrLf
        sMsg &= "Software Support Expires: " & glob_ProgramSettings.SoftwareWarrantyDate.ToUpper & vbCrLf

        ' Any non-empty SoftwareTempLicense adds the warning and is shown as the expiry text.
        If glob_ProgramSettings.SoftwareTempLicense <> "" Then
            sMsg &= "<<<<<<<< TEMPORARY LICENSE WARNING >>>>>>>>" & vbCrLf
            sMsg &= "LICENSE WILL EXPIRE " & glob_ProgramSettings.SoftwareTempLicense & vbCrLf
        End If

        MsgBox(sMsg,
               MsgBoxStyle.Information,
               "About...")
    End Sub

    Private Sub VisitObraViaWebsiteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VisitObraViaWebsiteToolStripMenuItem.Click
        ' Process.Start with a web address opens it in the default browser.
        System.Diagnostics.Process.Start("http://www.obravia.com")
    End Sub

    ''' <summary>
    ''' The tag must be a whole number. "3.5" passes IsNumeric but fails Integer.TryParse, so
    ''' nothing changes. The same holds in the ShowBug and Transition updaters.
    ''' </summary>
    Private Sub UpdateClsMediaBtn_Loop(Tag As String, Looping As Boolean)
        '' Test for valid indexing
        If glob_ButtonPage IsNot Nothing AndAlso glob_ButtonPage.MediaButtons IsNot Nothing AndAlso glob_ButtonPage.MediaButtons.Length > 0 AndAlso Tag <> "" AndAlso IsNumeric(Tag) Then
            '' Get & set video looping
            Dim iSrcBtnID As Integer = -1
            If Integer.TryParse(Tag, iSrcBtnID) Then
                If glob_ButtonPage.MediaButtons(iSrcBtnID) IsNot Nothing And iSrcBtnID > -1 Then
                    glob_ButtonPage.MediaButtons(iSrcBtnID).LoopMedia = Looping
                End If
            End If
        End If
    End Sub

    Private Sub UpdateClsMediaBtn_ShowBug(Tag As String, ShowBug As Boolean)
        '' Test for valid indexing
        If glob_ButtonPage IsNot Nothing AndAlso glob_ButtonPage.MediaButtons IsNot Nothing AndAlso glob_ButtonPage.MediaButtons.Length > 0 AndAlso Tag <> "" AndAlso IsNumeric(Tag) Then
            '' Get & set the background layer flag
            Dim iSrcBtnID As Integer = -1
            If Integer.TryParse(Tag, iSrcBtnID) Then
                If glob_ButtonPage.MediaButtons(iSrcBtnID) IsNot Nothing And iSrcBtnID > -1 Then
                    glob_ButtonPage.MediaButtons(iSrcBtnID).ShowOnBackgroundLayer = ShowBug
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Here the index must also fit the array: with Length 5, tags "0" to "4" are accepted and "5"
    ''' is ignored.
    ''' </summary>
    Private Sub UpdateClsMediaBtn_Transition(Tag As String, sTransitionName As String, sTransitionCurve As String, dTransitionDuration As Double)
        '' make sure transition is valid
        If Tag <> "" AndAlso IsNumeric(Tag) Then
            '' Get the buttons tagname
            Dim iSrcBtnID As Integer = -1
            If Integer.TryParse(Tag, iSrcBtnID) Then
                If glob_ButtonPage.MediaButtons IsNot Nothing And iSrcBtnID > -1 AndAlso glob_ButtonPage.MediaButtons.Length >= iSrcBtnID + 1 Then
                    glob_ButtonPage.MediaButtons(iSrcBtnID).TransitionName = sTransitionName
                    glob_ButtonPage.MediaButtons(iSrcBtnID).TransitionCurve = sTransitionCurve
                    glob_ButtonPage.MediaButtons(iSrcBtnID).TransitionDuration = dTransitionDuration
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Determine the button number (tag name) of the currently clicked button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub myMouseDblClick(sender As Object, e As MouseEventArgs)
        ' The sender must be a PictureBox whose Tag holds the button index. Any other sender or
        ' tag is logged and ignored.
        If glob_ButtonPage.MediaButtons IsNot Nothing Then
            '' Get this actions Tag
            Dim iBtn As Integer = -1
            Dim tagNotNumeric As Boolean = False
            Try
                If Integer.TryParse(DirectCast(sender, PictureBox).Tag.ToString(), iBtn) Then
                    '' Was converted to an int
                Else
                    iBtn = -1
                    tagNotNumeric = True
                End If
            Catch ex As Exception
                iBtn = -1
                tagNotNumeric = True
            End Try
            If tagNotNumeric Then
                LOG.AddMSG("Could not determine button index ", True)
                Exit Sub
            Else
                '' Set the global var iSelectedButtonTagNumber
                If iBtn >= 0 Then
                    ' The selection changes before the range check below. An index past the end of
                    ' MediaButtons is still left in iSelectedButtonTagNumber.
                    iSelectedButtonTagNumber = iBtn
                Else
                    LOG.AddMSG("Could not determine button index; index = -1 ", True)
                    Exit Sub
                End If
            End If

            '' make sure that the button pressed exists
            If glob_ButtonPage.MediaButtons.Length <= iSelectedButtonTagNumber Then
                LOG.AddMSG("iSelectedButtonTagNumber is <= MediaButton.Length; Exit  ", True)
                Exit Sub
            End If

            '' Right click menu for a blank cell
            '' Falls through to change and load a file via the right click menu options.
            If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.None Then
                ' A double-click on an empty button opens the same context menu as a right-click.
                ' On a filled button a double-click only changes the selection.
                myMouseUp(sender, e, True)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Determine the button number (tag name) of the currently clicked button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub myMouseUp(sender As Object, e As MouseEventArgs, Optional bForceRightClick As Boolean = False)
        Dim bControlPressed As Boolean = (ModifierKeys And Keys.Control) = Keys.Control

        ' Tag parsing and the range check repeat myMouseDblClick. This is needed because the
        ' double-click handler calls this method with the same sender.
        If glob_ButtonPage.MediaButtons IsNot Nothing Then
            '' Get this actions Tag (tag name = index of the clicked button) The frmUI sender = picture object
            Dim iBtn As Integer = -1
            Dim tagNotNumeric As Boolean = False
            Try
                If Integer.TryParse(DirectCast(sender, PictureBox).Tag.ToString(), iBtn) Then
                    '' Was converted to an int
                Else
                    iBtn = -1
                    tagNotNumeric = True
                End If
            Catch ex As Exception
                iBtn = -1
                tagNotNumeric = True
            End Try
            If tagNotNumeric Then
                LOG.AddMSG("Could not determine button index ", True)
                Exit Sub
            Else
                '' Set the global var iSelectedButtonTagNumber
                If iBtn >= 0 Then
                    iSelectedButtonTagNumber = iBtn
                Else
                    LOG.AddMSG("Could not determine button index; index = -1 ", True)
                    Exit Sub
                End If
            End If

            '' Was a bType button selected?
            If glob_ButtonPage.MediaButtons.Length <= iSelectedButtonTagNumber Then
                LOG.AddMSG("iSelectedButtonTagNumber is <= MediaButton.Length; Exit  ", True)
                Exit Sub
            End If

            '' Left Mouse Button Actions
            If e.Button = Windows.Forms.MouseButtons.Left And bForceRightClick = False Then
                '' Was the CNTRL button pressed?
                If Not bCntrlPressd Then
                    ' Reached only while bCntrlPressd is False. Otherwise a left click just
                    ' updates the selection and nothing goes to preview.
                    LOG.AddMSG("User selected Button Index" & CStr(iSelectedButtonTagNumber), False)

                    '' Pass selected button object & clip to the preview
                    PassButtonClick2Preview(iSelectedButtonTagNumber, 0)
                End If

            ElseIf e.Button = Windows.Forms.MouseButtons.Right Or bForceRightClick = True Then

                ''----------------------------------------------------------------------------------------------
                '' Right mouse button - Edit option menu
                ''----------------------------------------------------------------------------------------------
                LOG.AddMSG("User Right-Clicked Button Index" & CStr(iSelectedButtonTagNumber), False)

                '' Admin mode lock check
                If glob_AdminFeaturesLocked Then
                    ' The lock also blocks the menu opened by a double-click on an empty button.
                    LOG.AddMSG("Admin features locked - Exit", False)
                    Exit Sub
                End If

                '' Either make or extend the array to contain the selected 
                If glob_ButtonPage.MediaButtons Is Nothing Then
                    ReDim glob_ButtonPage.MediaButtons(0)
                ElseIf glob_ButtonPage.MediaButtons.Length <= iSelectedButtonTagNumber Then
                    '' Does not exist, it needs to be extended and upsized to match the button tag name index
                    ReDim Preserve glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber + 1)
                End If


                '' Show options
                Dim bRemoteDbEnabled As Boolean = False
                '' is it either a disabled or one of two enabled
                If (UcExternalData1._ConMeth.Method <> ucExternalData.ConnectionMethod.ConMethods.NotSelected Or
                    UcExternalData2._ConMeth.Method <> ucExternalData.ConnectionMethod.ConMethods.NotSelected Or
                    UcExternalData3._ConMeth.Method <> ucExternalData.ConnectionMethod.ConMethods.NotSelected Or
                     UcExternalData4._ConMeth.Method <> ucExternalData.ConnectionMethod.ConMethods.NotSelected) Then
                    ' The subscription item is shown when any one of the four external data
                    ' sources is not disabled.
                    bRemoteDbEnabled = True
                End If


                ' A Nothing slot gets no menu at all.
                If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber) Is Nothing = False Then

                    Select Case glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type

                        Case clsMediaButton.SRCTypes.Image

                            '' Image source
                            RightClickMenu_Image(bRemoteDbEnabled)

                        Case clsMediaButton.SRCTypes.Audio

                            '' ___ Audio source _______________________
                            RightClickMenu_Audio(bRemoteDbEnabled)

                        Case clsMediaButton.SRCTypes.Video

                            '' ___ Video Source _______________________
                            RightClickMenu_Video(bRemoteDbEnabled)

                        Case clsMediaButton.SRCTypes.Template

                            '' ___ Template source _______________________
                            RightClickMenu_Template(bRemoteDbEnabled)

                        Case clsMediaButton.SRCTypes.Linked

                            '' ___ Link Button source _______________________
                            RightClickMenu_Links(bRemoteDbEnabled)

                        Case clsMediaButton.SRCTypes.VideoPlaylist,
                             clsMediaButton.SRCTypes.AudioPlaylist,
                             clsMediaButton.SRCTypes.BugPlaylist

                            '' ___ Playlists _______________________
                            RightClickMenu_Playlists(bRemoteDbEnabled)
                        Case clsMediaButton.SRCTypes.RemoteClip,
                             clsMediaButton.SRCTypes.RemoteBug,
                             clsMediaButton.SRCTypes.RemoteAudio,
                             clsMediaButton.SRCTypes.RemoteVideoPlaylist,
                             clsMediaButton.SRCTypes.RemoteBugPlaylist,
                             clsMediaButton.SRCTypes.RemoteAudioPlaylist,
                             clsMediaButton.SRCTypes.RemoteLinkItem

                            RightClickMenu_Remotes(bRemoteDbEnabled)

                        Case clsMediaButton.SRCTypes.ExternalTcpCmd

                            RightClickMenu_ExtTCP(bRemoteDbEnabled)

                        Case clsMediaButton.SRCTypes.StartProcess

                            RightClickMenu_ExtProcess(bRemoteDbEnabled)

                        ' Covers None and any source type not listed above, so these get the
                        ' create, import and from-existing menu.
                        Case Else '' clsMediaButton.SRCTypes.None

                            RightClickMenu_ELSE()
                    End Select

                    ''------------------------------------------------------------
                    '' Determine the best place to put the context menu
                    ''------------------------------------------------------------
                    Dim gButtonXY As New Point(-1, -1)
                    '' get the buttons offset location WITHIN the Panel
                    '' its "position 0, 0" is this panels upper left point
                    If Integer.TryParse(CStr(DirectCast(Controls.Find("Button" & CStr(iSelectedButtonTagNumber), True)(0), ucMediaBtn).Location.X), gButtonXY.X) Then
                        ' The location is relative to the button's parent panel, so it is turned
                        ' into screen coordinates below, which ContextMenuStrip.Show(x, y) takes.
                        If Integer.TryParse(CStr(DirectCast(Controls.Find("Button" & CStr(iSelectedButtonTagNumber), True)(0), ucMediaBtn).Location.Y), gButtonXY.Y) Then
                            '' Y - keep the menu inside the application form
                            If gButtonXY.Y < 0 Then gButtonXY.Y = 0

                            ''------------------------------------------------------------
                            '' Calculate the size of the button.
                            ''------------------------------------------------------------
                            '' ini size
                            Dim gButtonSize As New Size(0, 0)
                            '' convert and assign height
                            If Integer.TryParse(CStr(DirectCast(Controls.Find("Button" & CStr(iSelectedButtonTagNumber), True)(0), ucMediaBtn).Size.Height), gButtonSize.Height) Then
                                '' convert & assign width
                                If Integer.TryParse(CStr(DirectCast(Controls.Find("Button" & CStr(iSelectedButtonTagNumber), True)(0), ucMediaBtn).Size.Width), gButtonSize.Width) Then
                                    '' Validate the content, should be > 0
                                    If gButtonXY.X >= 0 And gButtonXY.Y >= 0 And gButtonSize.Height > 0 And gButtonSize.Width > 0 Then
                                        ' A menu appears only for a non-negative position and a
                                        ' positive size.
                                        Dim gBtnRect As New Rectangle(gButtonXY, gButtonSize)

                                        '' Calculate the menu's location in the form
                                        Dim gMenu_XY As New Point : gMenu_XY = New Point(0, 0)

                                        '' get the menu height & width
                                        Dim gMenuSize As Size = ContextMenuStrip1.Size

                                        '' the button's place on the screen
                                        Dim gScreen_XY As Point = Controls.Find("Button" & CStr(iSelectedButtonTagNumber), True)(0).Parent.PointToScreen(gBtnRect.Location)

                                        '' set the X
                                        gMenu_XY.X = gScreen_XY.X

                                        '' set the Y
                                        gMenu_XY.Y = gScreen_XY.Y - (gMenuSize.Height - 50)

                                        ' The menu's bottom sits 50 px below the button's top. For
                                        ' example, a button at (130, 340) on the screen and a 400
                                        ' px tall menu gives X = 130, Y = 340 - 350 = -10.
                                        If (gMenu_XY.X + gMenuSize.Width) > Screen.PrimaryScreen.WorkingArea.Width Then
                                            ' Pulls the menu back inside the primary screen's
                                            ' working area with a 10 px margin. For example, X =
                                            ' 1800 with a 250 px menu on a 1920 px wide area
                                            ' becomes 1660.
                                            gMenu_XY.X = Screen.PrimaryScreen.WorkingArea.Width - gMenuSize.Width - 10
                                        End If

                                        ContextMenuStrip1.Show(gMenu_XY.X, gMenu_XY.Y)
                                    End If
                                End If
                            End If
                        End If
                    End If

                End If '' If the selected button is not Nothing

            End If '' If e.Button = Windows.Forms.MouseButtons.Left

        End If '' If glob_ButtonPage.MediaButtons IsNot Nothing

    End Sub

    ''' <summary>
    ''' Every builder below calls this first. Each menu then shows only the items it sets, and
    ''' nothing is left over from the previous button.
    ''' </summary>
    Private Sub RightClickMenu_ClearAll()
        '' Hide ALL menu items (later only show others)
        Dim v As Integer = 0
        For v = 0 To ContextMenuStrip1.Items.Count - 1 '' Loop to n
            ContextMenuStrip1.Items(v).Visible = False
        Next
    End Sub

    Private Sub RightClickMenu_Image(bRTDEnabled As Boolean)
        RightClickMenu_ClearAll()

        '' FromExisting: Download from the server
        txtEditExisting.Visible = True
        tsEditAdd2Link.Visible = True

        '' Edit: Clear, Delete- not available for link+video items
        tsEditClear.Visible = True
        tsEditCut.Visible = True
        tsEditCopy.Visible = True
        tsEditPaste.Visible = True

        ' Image, video, template and non-audio playlist menus show the target surface item. Audio
        ' menus don't.
        tsEditTargetSurface.Visible = True
        tsProperties.Visible = True

        tsAddSubscription.Visible = bRTDEnabled

        tsEditDescription.Visible = True
        tsScheduleButton.Visible = True
    End Sub
    Private Sub RightClickMenu_Audio(bRTDEnabled As Boolean)
        RightClickMenu_ClearAll()

        ''-------------------------------
        '' FromExisting: Download from the server?
        ''-------------------------------
        txtEditExisting.Visible = True
        tsEditAdd2Link.Visible = True

        '' Edit: Clear, Delete- not available for link+video items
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
    Private Sub RightClickMenu_Video(bRTDEnabled As Boolean)
        RightClickMenu_ClearAll()

        txtEditExisting.Visible = True
        tsEditAdd2Link.Visible = True

        '' Edit: Clear, Delete- not available for link+video items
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
    Private Sub RightClickMenu_Template(bRTDEnabled As Boolean)
        RightClickMenu_ClearAll()

        txtEditExisting.Visible = True
        tsEditAdd2Link.Visible = True

        '' Edit: Clear, Delete- not available for link+video items
        tsEditClear.Visible = True
        ' Only template buttons get the overlay item. Their description item stays hidden.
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
    Private Sub RightClickMenu_Links(bRTDEnabled As Boolean)
        RightClickMenu_ClearAll()

        '' Ability to create or change the existing linked media
        txtEditExisting.Visible = True
        tsEditClear.Visible = True
        tsEditCut.Visible = True
        tsEditCopy.Visible = True
        tsEditPaste.Visible = True
        ' Link buttons get link properties instead of target surface or properties.
        tsEditLinkProp.Visible = True

        tsAddSubscription.Visible = bRTDEnabled
        tsEditDescription.Visible = True
        tsScheduleButton.Visible = True
    End Sub
    Private Sub RightClickMenu_Playlists(bRTDEnabled As Boolean)
        ''  Playlist
        ''================================================
        '' Enable: EDIT PLAYLIST

        If Not glob_ButtonPage Is Nothing Then
            If Not glob_ButtonPage.MediaButtons Is Nothing Then
                If glob_ButtonPage.MediaButtons.Length > iSelectedButtonTagNumber Then
                    If Not glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber) Is Nothing Then


                        RightClickMenu_ClearAll()
                        txtEditExisting.Visible = True
                        tsEditAdd2Link.Visible = True

                        '' Playlist management
                        tsEditClear.Visible = True
                        tsEditPlaylist.Visible = True

                        '' Edit & Rename
                        tsEditCut.Visible = True
                        tsEditCopy.Visible = True
                        tsEditPaste.Visible = True

                        ' Audio playlists have no target surface. Video and bug playlists do.
                        If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type <> clsMediaButton.SRCTypes.AudioPlaylist Then

                            tsEditTargetSurface.Visible = True

                        ElseIf glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.AudioPlaylist Then
                            tsEditTargetSurface.Visible = False

                        End If
                        tsProperties.Visible = True

                        tsAddSubscription.Visible = bRTDEnabled
                        tsScheduleButton.Visible = True
                        tsEditDescription.Visible = True
                    End If
                End If
            End If
        End If '' Null check

    End Sub
    Private Sub RightClickMenu_Remotes(bRTDEnabled As Boolean)
        RightClickMenu_ClearAll()

        '' Ability to create or change the existing linked media
        txtEditExisting.Visible = True
        tsEditAdd2Link.Visible = True
        tsEditClear.Visible = True
        tsEditCut.Visible = True
        tsEditCopy.Visible = True
        tsEditPaste.Visible = True

        tsAddSubscription.Visible = bRTDEnabled

        tsEditDescription.Visible = True
        ' Only remote items get the remote edit item. They show no properties item.
        tsEditRemoteBtn.Visible = True
        tsScheduleButton.Visible = True
    End Sub
    Private Sub RightClickMenu_ExtTCP(bRTDEnabled As Boolean)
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
    Private Sub RightClickMenu_ExtProcess(bRTDEnabled As Boolean)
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
    Private Sub RightClickMenu_ELSE()
        RightClickMenu_ClearAll()

        ' Paste appears on an empty button only while the item is enabled. A completed paste
        ' disables it.
        If tsEditPaste.Enabled Then
            '' Edit menu - Paste
            '' * Only enabled if cntrl-x or x were clicked and the clipboard holds at least one items after that
            tsEditPaste.Visible = True
        Else
            tsEditPaste.Visible = False
        End If


        '' "CREATE" NEW
        ''---------------------------------------------------------------------------------------------------
        txtCreateNew.Visible = True
        tsCreateGfxPlaylist.Visible = True
        tsCreateOverlayGraphic.Visible = True
        tsCreateLink.Visible = True
        tsCreateAudioPlaylist.Visible = True
        tsCreateVidImgPlaylist.Visible = True
        tsCreateRemote.Visible = True

        '' IMPORT
        ''---------------------------------------------------------------------------------------------------
        txtImport.Visible = True
        tsImportAudio.Visible = True
        tsImportImage.Visible = True
        tsImportVideo.Visible = True

        '' Copy an existing media object
        ''---------------------------------------------------------------------------------------------------
        txtFromExisting.Visible = True
        tsExistAudio.Visible = True
        tsExistImage.Visible = True
        tsExistOverlay.Visible = True
        tsExistVideo.Visible = True
        tsExistPlaylist.Visible = True
        tsExistingPlaylists_Audio.Visible = True
        tsExistingPlaylists_Video.Visible = True
        tsExistingPlaylists_Templates.Visible = True

        '' Download from the server?
        '' is it an online system, do it 

        tsProperties.Visible = False

        ' This overrides the earlier line: create-remote is shown only when at least one remote
        ' server is configured.
        If glob_RemoteServersCollection Is Nothing = False Then
            If glob_RemoteServersCollection.Servers Is Nothing = False Then
                If glob_RemoteServersCollection.Servers.Length > 0 Then
                    tsCreateRemote.Visible = True
                Else
                    tsCreateRemote.Visible = False
                End If
            Else
                tsCreateRemote.Visible = False
            End If
        Else
            tsCreateRemote.Visible = False
        End If


        '' External command items
        tsExistingExtrnalCmd.Visible = True
        tsCreateExternalCommand.Visible = True

    End Sub

End Class
