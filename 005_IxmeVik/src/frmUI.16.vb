' Runs a group of frmUI event handlers: scheduler and TCP-control requests that trigger media
' buttons on the current button page, right-click renaming of the four switcher inputs, a
' menu-driven update check, and the chaining of queued network sends. Button triggers search
' glob_ButtonPage.MediaButtons by GUID or by linked path and pass the matching index on to the
' preview routines. The update check reads version strings from glob_ProgramSettings, compares
' them in IsUpdateAvailable and asks IsSystemUnderWarranty for coverage before showing a dialog.
' glob_RequestTransitions and glob_RequestEasingCurves query the mvp player for comma-separated
' lists and refill the shared glob_Transitions and glob_EaseinCurves collections.
Imports System.IO
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Text
Imports MySql.Data.MySqlClient
Imports Microsoft.Win32
Imports System.ComponentModel
Imports Un4seen.Bass
Imports AxMVPLAY25Lib
Imports MVPLAY25Lib
Imports NVRAppCommon
Imports MOUSEHOOKER
Imports System.Reflection
Imports System.Management
Imports impulse_local_config

Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fires one preview click for each GUID the scheduler sends, in list order, so a GUID listed
    ''' twice triggers its button twice.
    ''' </summary>
    Private Sub UcButtonScheduler1_CallTheseButtonGUIDs(lstGUIDS As System.Collections.Generic.List(Of String)) Handles UcButtonScheduler1.CallTheseButtonGUIDs
        If (lstGUIDS Is Nothing = False AndAlso lstGUIDS.Count > 0) Then
            Dim MyGUID As String = ""

            For Each MyGUID In lstGUIDS
                ' Blank entries are skipped rather than matched against buttons.
                If MyGUID = "" Then Continue For
                Dim iIdx As Int32 = -1
                Dim UseIdx As Boolean = False
                ' If the button page or its button array is gone, the remaining GUIDs are
                ' abandoned as well, not just this one.
                If glob_ButtonPage Is Nothing OrElse glob_ButtonPage.MediaButtons Is Nothing Then Exit For
                ' Linear search with a trimmed, upper-cased comparison, so " ab12 " matches a
                ' button GUID of "AB12".
                For iIdx = 0 To glob_ButtonPage.MediaButtons.Length - 1
                    If Not glob_ButtonPage.MediaButtons Is Nothing AndAlso glob_ButtonPage.MediaButtons.Length > 0 AndAlso Not glob_ButtonPage.MediaButtons(iIdx) Is Nothing AndAlso glob_ButtonPage.MediaButtons(iIdx).ButtonGUID.Trim.ToUpper = MyGUID.Trim.ToUpper Then
                        UseIdx = True
                        ' Exit For leaves iIdx on the matching slot; without a match the loop ends
                        ' with iIdx one past the last slot, which is why UseIdx and not iIdx
                        ' decides whether a button was found.
                        Exit For
                    End If
                Next
                If (UseIdx = True And iIdx >= 0) Then
                    PassButtonClick2Preview(iIdx, 0)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns True only when the player reports a list of transitions; False means the shader file
    ''' is missing, the form is aborting, or the list came back empty.
    ''' </summary>
    Public Function glob_RequestTransitions() As Boolean
        Me.Text = ">Requesting Transitions. Please wait..."
        ' The pixel shader must sit in the application's startup folder; without it no transitions
        ' are requested at all.
        If glob_FileExists(Application.StartupPath & "\TxEffect.cso") = False Then
            MsgBox("Missing Required File", MsgBoxStyle.Critical)
            Dim msg As String = "Pixel shader file TxEffect.cso is missing"
            LOG.AddMSG(msg, True)
            Return False
        End If
        ' Waits three seconds on the calling thread before querying the player, so the UI stays
        ' frozen for that time if this runs on the UI thread.
        Thread.Sleep(3000)
        If Me.aborting = True Then
            Return False
        Else
            Dim strList As String
            strList = mvp.getAvailableTransitions
            ' The reply must contain at least one comma, so a reply naming a single transition is
            ' treated the same as an empty one.
            If strList.Trim <> "" And strList.Contains(",") Then
                Dim alist() As String = strList.Split(",")
                If alist Is Nothing = False Then
                    LOG.AddMSG("GetTransitions returned " & alist.Length.ToString & " items.", False)
                    If alist.Length > 1 Then
                        ' The old list is cleared only after a usable reply arrives, so a failed
                        ' request keeps the previous transitions.
                        glob_Transitions.Clear()
                        For Each tx As String In alist
                            ' Names are added exactly as split, untrimmed, and a doubled or
                            ' trailing comma adds an empty entry.
                            glob_Transitions.Add(tx)
                        Next
                        Return True
                    Else
                        Dim msg As String = "No Transitions were returned"
                        LOG.AddMSG(msg, True)
                        Return False
                    End If
                Else
                    Dim msg As String = "No Transitions were returned"
                    LOG.AddMSG(msg, True)
                    Return False
                End If
            Else
                Dim msg As String = "No Transitions were returned"
                LOG.AddMSG(msg, True)
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Mirrors glob_RequestTransitions for easing curves, without the shader check; a reply without
    ''' a comma returns False and leaves glob_EaseinCurves unchanged.
    ''' </summary>
    Public Function glob_RequestEasingCurves() As Boolean
        Me.Text = ">Requesting Curves. Please wait..."
        Thread.Sleep(3000)
        Me.Text = ">Requesting Easing Curves..."
        If Me.aborting = True Then
            Return False
        Else
            Dim strList As String
            strList = mvp.getAvailableEasingCurves
            If strList.Trim <> "" And strList.Contains(",") Then
                Dim alist() As String = strList.Split(",")
                If alist Is Nothing = False Then
                    LOG.AddMSG("GetEasingCurves returned " & alist.Length.ToString & " items.", False)
                    If alist.Length > 1 Then
                        ' As with transitions, the shared list is replaced only on a usable reply.
                        glob_EaseinCurves.Clear()
                        For Each tx As String In alist
                            glob_EaseinCurves.Add(tx)
                        Next

                        Return True
                    Else
                        Dim msg As String = "No Easing Curves were returned"
                        LOG.AddMSG(msg, True)
                        Return False
                    End If
                Else
                    Dim msg As String = "No Easing Curves were returned"
                    LOG.AddMSG(msg, True)
                    Return False
                End If
            Else
                Dim msg As String = "No Easing Curves were returned"
                LOG.AddMSG(msg, True)
                Return False
            End If
        End If
    End Function
#Region "FORM"
    '###########################################################################################################
    '############################ THIS OBJECT
    '###########################################################################################################
    Private Sub frmUI_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Shown fires once, when the form is first displayed, so this resets the window state only
        ' at start-up.
        Me.WindowState = FormWindowState.Normal
    End Sub
#End Region

#Region "CONTEXT MENU"
    '###########################################################################################################
    '############################ MOUSE BUTTON UP
    '###########################################################################################################
    Private Sub gbxInput1_MouseUp(sender As Object, e As MouseEventArgs) Handles gbxInput1.MouseUp
        ' A right click on an input's group box opens the rename prompt for that input number.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            SetSDIInputDescription(1)
        End If
    End Sub
    Private Sub gbxInput2_MouseUp(sender As Object, e As MouseEventArgs) Handles gbxInput2.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            SetSDIInputDescription(2)
        End If
    End Sub
    Private Sub gbxInput3_MouseUp(sender As Object, e As MouseEventArgs) Handles gbxInput3.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            SetSDIInputDescription(3)
        End If
    End Sub
    Private Sub gbxInput4_MouseUp(sender As Object, e As MouseEventArgs) Handles gbxInput4.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            SetSDIInputDescription(4)
        End If
    End Sub
    ''' <summary>
    ''' Only inputs 1 to 4 are handled; any other number does nothing.
    ''' </summary>
    Private Sub SetSDIInputDescription(iInput As Int32)
        If iInput > 0 And iInput <= 4 Then
            Dim sTmp As String = ""
            ' InputBox returns an empty string on Cancel, which the empty check below turns into
            ' no change.
            sTmp = InputBox("Enter New Description", "Change Input Label")
            ' The text is cleaned of path characters and reserved names before being stored, and
            ' an entry that cleans down to nothing is discarded.
            sTmp = CleanString4Paths(sTmp).Trim
            sTmp = CleanStrings4ReservedNames(sTmp)
            If sTmp = "" OrElse glob_BlackmagicSetings Is Nothing Then Exit Sub
            Select Case iInput
                Case 1
                    glob_ProgramSettings.Switcher_Input1_SourceDesc = sTmp
                    Me.gbxInput1.Text = sTmp
                Case 2
                    glob_ProgramSettings.Switcher_Input2_SourceDesc = sTmp
                    Me.gbxInput2.Text = sTmp
                Case 3
                    glob_ProgramSettings.Switcher_Input3_SourceDesc = sTmp
                    Me.gbxInput3.Text = sTmp
                Case 4
                    glob_ProgramSettings.Switcher_Input4_SourceDesc = sTmp
                    Me.gbxInput4.Text = sTmp
            End Select
            ' Saves the settings right away, so the new label is kept immediately.
            SaveGlobProgramSettings()
        End If

    End Sub
#End Region
#Region "CHECK FOR UPDATES"
    ''' <summary>
    ''' Shows a dialog only when IsUpdateAvailable fills both version strings; that happens only
    ''' when the stored release version differs from the installed one and contains a dot.
    ''' </summary>
    Private Sub CheckForUpdateToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CheckForUpdateToolStripMenuItem.Click
        ' get current version and the most recently advised version and assemble 2 messages for this.

        Dim bIsAvailable As Boolean = False
        Dim sCurrentVersion As String = String.Empty
        Dim sNewestVersion As String = String.Empty

        Me.IsUpdateAvailable(bIsAvailable, sCurrentVersion, sNewestVersion)
        ' Empty branch: when the versions match or the settings are missing, the menu item gives
        ' no feedback.
        If String.IsNullOrWhiteSpace(sCurrentVersion) OrElse String.IsNullOrWhiteSpace(sNewestVersion) Then

        Else

            Dim bIsCovered As Boolean = False

            ' Coverage only changes the advice line; it does not change whether an update is
            ' reported.
            Me.IsSystemUnderWarranty(bIsCovered)

            Dim sbMessage As StringBuilder = New StringBuilder

            If bIsAvailable = True Then
                sbMessage.Append("Update Available!" & vbNewLine)
            End If
            sbMessage.Append("Installed Version " & sCurrentVersion & vbNewLine)
            sbMessage.Append("Newest Version " & sNewestVersion & vbNewLine)

            If bIsAvailable = True Then
                If bIsCovered = True Then
                    sbMessage.Append("Contact ObraVia Support to schedule update. " & vbNewLine)
                Else
                    sbMessage.Append("Renew Support Contract to receive update. " & vbNewLine)
                End If
            Else
                sbMessage.Append("No update available. " & vbNewLine)
            End If

            ' The dialog is modal; Close and Dispose run only after the user dismisses it.
            Dim msgB As diaMsgBox = New diaMsgBox(sbMessage.ToString, "Update Check", True, True, False, True, False, 1.0R, diaMsgBox.FontSize.Font_16)
            msgB.ShowDialog(Me)
            msgB.Close()
            msgB.Dispose()

            ' After an available update is reported, the support page is opened in the default
            ' browser; a failure to launch is ignored.
            If bIsAvailable = True Then
                ' link to support.
                Dim sTarget As String = "http://support.obravia.com"

                Try
                    Process.Start(sTarget)
                Catch ex As Exception

                End Try
            End If
        End If

    End Sub
    ''' <summary>
    ''' Sets bIsCovered to True when the stored warranty date parses and is today or later;
    ''' otherwise it leaves the caller's value unchanged, which the update check starts at False.
    ''' </summary>
    Private Sub IsSystemUnderWarranty(ByRef bIsCovered As Boolean)

        If glob_ProgramSettings Is Nothing = False AndAlso Not glob_ProgramSettings.SoftwareWarrantyDate Is Nothing Then
            Dim warrantyDate As DateTime = DateTime.MinValue

            ' Check whether the date is valid.
            If DateTime.TryParse(glob_ProgramSettings.SoftwareWarrantyDate, warrantyDate) AndAlso warrantyDate <> DateTime.MinValue Then
                ' Compare the warranty date to today
                Select Case DateTime.Compare(warrantyDate, Date.Today)

                    ' A date already past leaves coverage False; for example, a warranty ending
                    ' yesterday is not covered, while one ending today still is.
                    Case Is < 0
                        Console.WriteLine("The date is in the past.")
                    Case 0
                        Console.WriteLine("The date is today.")
                        bIsCovered = True
                    Case Is > 0
                        Console.WriteLine("The date is in the future.")
                        bIsCovered = True
                End Select
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fills sCurrent and sAvailable whenever the stored release version differs from the installed
    ''' one, but sets bUpdateAvailable only when both use four parts and share the first two.
    ''' </summary>
    Private Sub IsUpdateAvailable(ByRef bUpdateAvailable As Boolean, ByRef sCurrent As String, ByRef sAvailable As String)

        If glob_ProgramSettings Is Nothing = False AndAlso Not glob_ProgramSettings.CurrentReleaseVersion Is Nothing AndAlso Not String.IsNullOrWhiteSpace(glob_ProgramSettings.CurrentReleaseVersion) Then
            glob_ProgramSettings.CurrentReleaseVersion = glob_ProgramSettings.CurrentReleaseVersion.Trim

            If glob_ProgramSettings.CurrentReleaseVersion.Trim <> Application.ProductVersion.Trim AndAlso glob_ProgramSettings.CurrentReleaseVersion.Contains(".") Then
                sCurrent = Application.ProductVersion.ToString.Trim
                sAvailable = glob_ProgramSettings.CurrentReleaseVersion.Trim

                ' split the available number to assess which version
                Dim ReleaseVersion() As String = Nothing
                Try
                    ReleaseVersion = glob_ProgramSettings.CurrentReleaseVersion.Split(".")
                Catch ex As Exception
                    ReleaseVersion = Nothing
                End Try

                If ReleaseVersion Is Nothing = False AndAlso ReleaseVersion.Length = 4 Then
                    Dim InstalledVersion() As String = Nothing
                    Try
                        InstalledVersion = Application.ProductVersion.ToString.Trim.Split(".")
                    Catch ex As Exception
                        InstalledVersion = Nothing
                    End Try

                    If InstalledVersion Is Nothing = False AndAlso InstalledVersion.Length = 4 AndAlso
                        Not String.IsNullOrEmpty(ReleaseVersion(0)) AndAlso
                        Not String.IsNullOrEmpty(ReleaseVersion(1)) AndAlso
                        Not String.IsNullOrEmpty(ReleaseVersion(2)) AndAlso
                        Not String.IsNullOrEmpty(ReleaseVersion(3)) AndAlso
                        Not String.IsNullOrEmpty(InstalledVersion(0)) AndAlso
                        Not String.IsNullOrEmpty(InstalledVersion(1)) AndAlso
                        Not String.IsNullOrEmpty(InstalledVersion(2)) AndAlso
                        Not String.IsNullOrEmpty(InstalledVersion(3)) AndAlso
                        InstalledVersion(0).Trim = ReleaseVersion(0).Trim AndAlso
                        InstalledVersion(1).Trim = ReleaseVersion(1).Trim Then

                        ' test build-date
                        Dim instNo As Int32 = -1
                        If Int32.TryParse(InstalledVersion(2), instNo) = False Then instNo = -1
                        Dim releaseNo As Int32 = -1
                        If Int32.TryParse(ReleaseVersion(2), releaseNo) = False Then instNo = -1

                        If instNo >= 0 And releaseNo >= 0 Then
                            If releaseNo > instNo Then
                                bUpdateAvailable = True
                                Exit Sub
                            ElseIf releaseNo < instNo Then
                                Exit Sub
                            End If
                        End If
                        If bUpdateAvailable = False Then
                            instNo = -1
                            If Int32.TryParse(InstalledVersion(3), instNo) = False Then instNo = -1
                            releaseNo = -1
                            If Int32.TryParse(ReleaseVersion(3), releaseNo) = False Then releaseNo = -1

                            If instNo >= 0 And releaseNo >= 0 Then
                                If releaseNo > instNo Then
                                    bUpdateAvailable = True
                                End If
                            End If
                        End If

                    End If
                End If
            End If

        End If

    End Sub
#End Region
#Region "NETWORK SEND"
    ''' <summary>
    ''' Runs after each background send; besides logging an error or cancellation, it starts the
    ''' next queued command, so queued commands go out one at a time in FIFO order.
    ''' </summary>
    Private Sub bgNetSend_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles bgNetSend.RunWorkerCompleted
        If Not e.Error Is Nothing Then
            LOG.AddMSG("bgNetSend.RunWorkerCompleted Error " & e.Error.ToString, True)
        ElseIf e.Cancelled Then
            LOG.AddMSG("bgNetSend.RunWorkerCompleted Cancelled ", True)
        End If

        ' Check if there are more items in the queue
        SyncLock queueLock
            ' Holding queueLock while checking Count and dequeuing keeps the two steps consistent
            ' with each other.
            If netCommandQueue.Count > 0 Then
                Dim nextCommand As clsExternalTcpCmd = netCommandQueue.Dequeue()
                LOG.AddMSG("Processing queued network command. Remaining in queue: " & netCommandQueue.Count.ToString, False)
                ' The same worker is restarted with the dequeued command; when the queue is empty,
                ' the chain stops here.
                bgNetSend.RunWorkerAsync(nextCommand)
            End If
        End SyncLock
    End Sub
    Private Sub UcExternalData1_ChangeDrawSpeed(HighSpeed As Boolean) Handles UcExternalData1.ChangeDrawSpeed
    End Sub
    Private Sub UcExternalData2_ChangeDrawSpeed(HighSpeed As Boolean) Handles UcExternalData2.ChangeDrawSpeed
    End Sub
    Private Sub UcExternalData3_ChangeDrawSpeed(HighSpeed As Boolean) Handles UcExternalData3.ChangeDrawSpeed
    End Sub
    Private Sub UcExternalData4_ChangeDrawSpeed(HighSpeed As Boolean) Handles UcExternalData4.ChangeDrawSpeed
    End Sub

#End Region

    ''' <summary>
    ''' Serves both TCP control instances; it plays the first Linked-type button whose source path
    ''' matches the requested file path, ignoring case.
    ''' </summary>
    Private Sub UcExternalCntrl_TCP1_PlayLinkCommand(cls As ucExternalCntrl_TCP.clsRemoteClipOption) Handles UcExternalCntrl_TCP1.PlayLinkCommand, UcExternalCntrl_TCP2.PlayLinkCommand
        If glob_ButtonPage Is Nothing = False Then
            ' When the button page exists but has no buttons, the request is dropped without a log
            ' entry.
            If glob_ButtonPage.MediaButtons Is Nothing OrElse glob_ButtonPage.MediaButtons.Length = 0 Then

            Else
                Dim ID As Int32 = 0
                For ID = 0 To glob_ButtonPage.MediaButtons.Length - 1
                    ' The paths are upper-cased but not trimmed, so surrounding spaces in either
                    ' path prevent a match.
                    If Not glob_ButtonPage.MediaButtons(ID) Is Nothing AndAlso glob_ButtonPage.MediaButtons(ID).SRC_Type = clsMediaButton.SRCTypes.Linked AndAlso glob_ButtonPage.MediaButtons(ID).SRC_Path.ToUpper = cls.FilePath.ToUpper Then
                        LOG.AddMSG("Process CMD: PlayLinkCommand, MediaButton Index " & ID.ToString, False)
                        PassButtonClick2Preview_LINK(ID)
                        Exit Sub
                    End If
                Next
                ' Logged as an error only after every button has been checked without a match.
                LOG.AddMSG("Requested Link could not be found in current buttonpage", True)
            End If
        End If
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if disposing the component
        ' container throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
