' Startup helpers for the main form: they check remote servers over TCP, gate admin features
' behind a password, and set up the DVI and SDI video outputs. The layout data flows from
' ReadLayoutToLayoutContainer, which deserializes the layout file into the shared tmpLOCntnr and
' normalizes its SDI output names. SetupDVIOutputConnector and AddPGMWindows then scan tmpLOCntnr
' for DVI layouts, size the shared _PgmWindow and register it through mvp. So the layout must be
' read first, or those calls see Nothing or whatever tmpLOCntnr held before.
' setupSDIOutputConnectors works from glob_BlackmagicSetings instead, sizing _SDI1Form and
' _SDI2Form and registering each with mvp.
Imports IntegratedSoftware.DisplaySettings
Imports IntegratedSoftware.DisplaySettings.DISPLAY_DEVICE
Imports IntegratedSoftware.DisplaySettings.DEVMODE
Imports IntegratedSoftware.DisplaySettings.DisplayDevices
Imports System.Threading
Imports Microsoft.Win32
Imports System.IO
Imports System.ServiceProcess
Imports System.Management
Imports System.Runtime.InteropServices
Imports System.Xml.Serialization

Partial Class frmUI
    Inherits System.Windows.Forms.Form

    'Program Window and Preview construction

#Region "Project: LaunchPad3 Related: Test_Remote_Servers - Background process to test if remotes are connected business/networking"
    ''' <summary>
    ''' Checks every non-null server against one shared port parsed from RemoteTCPPort and shows one
    ''' blocking dialog per server that fails. An empty setting, or one that yields no positive
    ''' port, skips all testing silently.
    ''' </summary>
    Private Sub Test_Remote_Servers()
        If glob_RemoteServersCollection IsNot Nothing Then
            If glob_RemoteServersCollection.Servers IsNot Nothing Then
                If glob_RemoteServersCollection.Servers.Length > 0 Then
                    For Each sServer As clsRemoteServerCollection.clsRemoteServer In glob_RemoteServersCollection.Servers
                        If sServer IsNot Nothing Then
                            '****IP ADDRESS******
                            'Test the TCP port to see if the remote server is:
                            '1.  ON the Network (via ping test)
                            '2.  IF ON the Network (by checking if the TCP Port is connected)
                            Dim bIPAddressOnLine As Boolean = True
                            ' Both flags start True, so if TestRemoteServer leaves them unchanged
                            ' no warning is shown.
                            Dim bIPAddressResponded As Boolean = True
                            Dim tcpPort As Integer = 0
                            If Not glob_ProgramSettings.RemoteTCPPort.Trim() = "" Then
                                ' The prefix check is case-sensitive, so "tcp:1001" yields no
                                ' port. Any text with exactly one colon and a numeric part after
                                ' it passes, e.g. "TCP:1001" splits to {"TCP","1001"} giving 1001,
                                ' while "TCP:1001:2" splits into three terms and leaves the port
                                ' at 0.
                                If glob_ProgramSettings.RemoteTCPPort.Trim().Contains("TCP:") Then
                                    Dim terms() As String = glob_ProgramSettings.RemoteTCPPort.Trim().Split(":"c)
                                    If terms.Length = 2 Then
                                        If IsNumeric(terms(1)) Then
                                            Try
                                                ' IsNumeric accepts values CInt cannot hold, e.g.
                                                ' "99999999999" overflows, lands in the Catch and
                                                ' leaves the port at 0.
                                                tcpPort = CInt(terms(1))
                                            Catch ex As Exception
                                                tcpPort = 0
                                            End Try
                                        End If
                                    End If
                                End If
                                ' A negative entry such as "TCP:-5" passes IsNumeric but is
                                ' rejected here, so that server goes untested.
                                If tcpPort > 0 Then
                                    ' The two Boolean arguments are filled in by reference. Being
                                    ' offline is checked first, so a server that is both offline
                                    ' and unresponsive gets only the offline message.
                                    TestRemoteServer(sServer.ServerIPAddress, tcpPort, bIPAddressOnLine, bIPAddressResponded)
                                    If bIPAddressOnLine = False Then
                                        'Figure out why:
                                        Dim msg As String = "ATTENTION: Your remote server [" & sServer.ServerIPAddress.Trim() & "] is offline." & vbCrLf &
                                                "Remote buttons will not work" & vbCrLf &
                                                "Please ensure it is powered on and is on the network."

                                        ' The dialog is shown modally, then closed and disposed
                                        ' before the loop moves on to the next server.
                                        Dim msgbox As New diaMsgBox(msg, "Remote Server Offline", True, False, False, False, False, 1.0)
                                        msgbox.ShowDialog(Me)
                                        msgbox.Close()
                                        msgbox.Dispose()
                                        msgbox = Nothing
                                    ElseIf bIPAddressResponded = False Then
                                        Dim msg As String = "ATTENTION: Your remote server [" & sServer.ServerIPAddress.Trim() & "] is not open for connections." & vbCrLf &
                                                "Remote buttons will not work" & vbCrLf &
                                                "Please open System Settings and ensure External Control Options are set to TCP:1001 or another port."

                                        Dim msgbox As New diaMsgBox(msg, "Remote Server Offline", True, False, False, False, False, 1.0)
                                        msgbox.ShowDialog(Me)
                                        msgbox.Close()
                                        msgbox.Dispose()
                                        msgbox = Nothing
                                    End If
                                End If 'If tcpPort > 0 Then
                            End If 'If Not glob_ProgramSettings.RemoteTCPPort.Trim() = "" Then
                        End If
                    Next
                End If
            End If
        End If
    End Sub
#End Region

#Region "Project: LaunchPad3 Related: AdminLogin - Main Form/menu business/networking"
    ''' <summary>
    ''' Runs only when an admin password is stored. It locks features first, so a cancelled dialog,
    ''' a blank entry, a decryption failure or a mismatch all leave them locked. Only an exact match
    ''' with the decrypted stored password unlocks them.
    ''' </summary>
    Private Sub AdminLogin()
        'Admin logins are done to DISABLE Certain software features..

        If Not glob_ProgramSettings.AdminPassword.Trim() = "" Then
            'FOR NOW LOCK, FORCE THE PASSWORD
            glob_AdminFeaturesLocked = True
            AdminLoginToolStripMenuItem.Visible = True

            Dim res As DialogResult = DialogResult.None
            Dim sPass As String = ""
            Using diaMsgBox As New diaMsgBox("To access admin features, enter Admin Password in the box below", "Admin LogIn", True, True, True, True, False, 1.0)
                res = diaMsgBox.ShowDialog(Me)
                ' The typed text is read before End Using, because the dialog is disposed on
                ' leaving the block.
                sPass = diaMsgBox.txtPassword.Text
                diaMsgBox.Close()
                diaMsgBox.Dispose()
            End Using

            ' The blank check trims the entry, but the comparison below uses it untrimmed, so
            ' "secret " does not match a stored "secret".
            If (res = DialogResult.OK Or res = DialogResult.Yes) AndAlso Not sPass.Trim() = "" Then
                'process password
                Dim crypt As New clsEncrypt("launchpad")
                Dim bDecryptError As Boolean = False
                Dim sDecPass As String = ""
                Try
                    ' Only the stored setting is decrypted; the typed password is compared in
                    ' plain text. A stored value that fails to decrypt throws, and that counts as
                    ' a failed login.
                    sDecPass = crypt.DecryptData(glob_ProgramSettings.AdminPassword)
                Catch ex As Exception
                    bDecryptError = True
                End Try
                If Not bDecryptError Then
                    ' A stored password that decrypts to an empty string can never unlock, even
                    ' though the setting itself was non-blank.
                    If Not sDecPass = "" Then
                        If sDecPass = sPass Then
                            glob_AdminFeaturesLocked = False
                        End If
                    End If
                End If
            End If

            Dim msgStr As String = ""
            If glob_AdminFeaturesLocked Then
                msgStr = "Admin LogIn Failed"
            Else
                msgStr = "Admin LogIn Success!"
            End If
            Using diaMsgBox As New diaMsgBox(msgStr, "Login", True, False, False, True, False, 1.0)
                diaMsgBox.ShowDialog(Me)
                If diaMsgBox IsNot Nothing Then
                    diaMsgBox.Close()
                    diaMsgBox.Dispose()
                End If
            End Using

            ' Only the locked case changes menu state. On success the items keep whatever Enabled
            ' value they already had.
            If glob_AdminFeaturesLocked = True Then
                'lock down the features they shouldnt see.
                'settings and button menu
                SettingsToolStripMenuItem.Enabled = False
                NewButtonPageToolStripMenuItem.Enabled = False
                SaveButtonsToolStripMenuItem.Enabled = False
                SaveButtonPageAsToolStripMenuItem.Enabled = False
            Else
                'nothing can be locked
            End If
        Else
        End If
    End Sub

#End Region

#Region "Project: LaunchPad3 Related: SetupDVIOutputConnector - Main Form/menu business/networking"
    ''' <summary>
    ''' Returns False with sErrorMSG untouched when no layout renders to DVI, so callers can tell
    ''' "nothing to do" apart from a failure by checking the message. It returns True only when a
    ''' second display was found and _PgmWindow was moved onto it.
    ''' </summary>
    Private Function SetupDVIOutputConnector(ByRef sErrorMSG As String) As Boolean
        SetupDVIOutputConnector = False

        'Adding DVI 1st or 2nd Display (if any)
        Dim DVIFound As Boolean = False
        Dim iCount As Integer = 0
        If tmpLOCntnr IsNot Nothing Then
            If tmpLOCntnr.Layouts IsNot Nothing Then
                If tmpLOCntnr.Layouts.Length > 0 Then
                    For iCount = 0 To tmpLOCntnr.Layouts.Length - 1
                        If tmpLOCntnr.Layouts(iCount) IsNot Nothing Then
                            ' The match is case-insensitive ("dvi" counts). Every non-null layout
                            ' must have a non-null RenderToOutput, or ToUpper throws here.
                            If tmpLOCntnr.Layouts(iCount).RenderToOutput.ToUpper() = "DVI" Then
                                DVIFound = True
                            End If
                        End If
                    Next
                Else

                End If
            End If
        End If

        If DVIFound Then
            'Resize DVI program window
            LOG.AddMSG("ProgramWindow.Show", False)
            ' The window is shown at 2x2 pixels in the corner and stays that way until the real
            ' rectangle is calculated below.
            _PgmWindow.Show()
            _PgmWindow.BackColor = Color.Black
            _PgmWindow.Size = New Size(2, 2)
            _PgmWindow.Location = New Point(2, 2)

            'Will refresh the mainform expanded and pgm window
            refreshMe()

            LOG.AddMSG("Calculating DVI Program Window Size and Location..", False)
            Me.Text = ">Calculating DVI Program Window Size and Location"
            refreshMe()

            'Calculate the size and location of the pgm window
            Dim rectTemp As New Rectangle
            Dim Use2ndDisplay As Boolean = False
            ' CalculateProgramWindowSize fills rectTemp and Use2ndDisplay by reference. Its own
            ' True result is not enough: the window is only placed when a second display was also
            ' reported.
            If CalculateProgramWindowSize(rectTemp, Use2ndDisplay) Then
                LOG.AddMSG("Calculation of DVI program windows location and or size returned TRUE", False)
                LOG.AddMSG("2nd DVI Monitor found = " & Use2ndDisplay.ToString(), False)
                If Use2ndDisplay Then
                    LOG.AddMSG("DVI Program form size has been calculated to be " & rectTemp.Size.ToString() & " Location = " & rectTemp.Location.ToString(), False)
                    If System.Diagnostics.Debugger.IsAttached Then
                        Dim res As MsgBoxResult = MsgBoxResult.No
                        If res = MsgBoxResult.No Then
                            _PgmWindow.Location = rectTemp.Location
                            _PgmWindow.Size = rectTemp.Size
                        End If
                    Else
                        _PgmWindow.Location = rectTemp.Location
                        _PgmWindow.Size = rectTemp.Size
                    End If
                    SetupDVIOutputConnector = True
                Else
                    LOG.AddMSG("2nd Monitor was not connected.", True)
                    sErrorMSG = ">Second Monitor not found."
                    ' Without a second display the tiny window is hidden again and the caller gets
                    ' the error text.
                    _PgmWindow.Hide()
                    Return False
                End If
            Else
                LOG.AddMSG("Error during calculation of DVI program windows location and or size. DVI Layouts will NOT be loaded.", True)
                sErrorMSG = ">Error during calculation of DVI program windows location and or size"
                Return False
            End If
        End If
    End Function
#End Region

#Region "Project: LaunchPad3 Related: setupSDIOutputConnectors - Main Form/menu business/networking"
    ''' <summary>
    ''' Returns True if at least one SDI channel was configured and False otherwise, since nothing
    ''' assigns the result when neither channel qualifies. MiniMode returns early, so the inner
    ''' MiniMode check below always passes.
    ''' </summary>
    Private Function setupSDIOutputConnectors(ByRef sErrorMSG As String) As Boolean
        If glob_ProgramSettings.MiniMode Then
            Return False
        End If

        LOG.AddMSG("Adding SDI Outputs", False)
        Me.Text = ">Adding SDI Outputs..."
        refreshMe()

        If Not glob_ProgramSettings.MiniMode Then
            If glob_BlackmagicSetings IsNot Nothing Then
                ' A channel qualifies when its capability ID is zero or more and its description
                ' is non-empty. In VB a Nothing description compares equal to "", so it is skipped
                ' as well. The result of ReSizeSDI_PgmForm is not checked, so AddSDI1 still runs
                ' when the resolution query fails, and the form keeps its previous size.
                If glob_BlackmagicSetings.LaunchPad3_SDI1_CapabiltityID >= 0 And Not glob_BlackmagicSetings.LaunchPad3_SDI1_OutputDescription = "" Then
                    'Resize SDI 1 Program Form
                    ReSizeSDI_PgmForm(1)

                    'Add the SDI1 output
                    AddSDI1()
                    setupSDIOutputConnectors = True
                End If
                If glob_BlackmagicSetings.LaunchPad3_SDI2_CapabiltityID >= 0 And Not glob_BlackmagicSetings.LaunchPad3_SDI2_OutputDescription = "" Then
                    'Resize SDI 2 Program Form
                    ReSizeSDI_PgmForm(2)

                    'Add the SDI2 Output
                    AddSDI2()
                    setupSDIOutputConnectors = True
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Has no declared return type, so it returns Object. It gives False for a channel other than 1
    ''' or 2, for a failed query or for a zero size, and Nothing when it succeeds. On success the
    ''' form takes the output's exact pixel size (e.g. 1920x1080) and stays hidden.
    ''' </summary>
    Private Function ReSizeSDI_PgmForm(ByVal iSDIChannel As Integer)
        Dim bGetDecklinkVideoOutResolutionSucceed As Boolean = False
        Dim OutputDescription As String = ""
        Dim CapabilityID As Integer = -1
        If iSDIChannel = 1 Then
            OutputDescription = glob_BlackmagicSetings.LaunchPad3_SDI1_OutputDescription
            CapabilityID = glob_BlackmagicSetings.LaunchPad3_SDI1_CapabiltityID
        Else
            If iSDIChannel = 2 Then
                OutputDescription = glob_BlackmagicSetings.LaunchPad3_SDI2_OutputDescription
                CapabilityID = glob_BlackmagicSetings.LaunchPad3_SDI2_CapabiltityID
            Else
                Return False
            End If
        End If

        Dim SDIw As Integer = 0
        Dim SDIh As Integer = 0
        Dim strResolution As String = ""
        Dim fptr As Int64 = 1
        Dim frate As Int64 = 1

        'Try to see if we can get a SDI resolution from the Callback Function on the decklink SDK
        'This can crash the app.
        bGetDecklinkVideoOutResolutionSucceed = True
        Try
            ' SDIw and SDIh start at 0. If the call leaves either of them there, the size check
            ' below returns False. Any exception thrown by the call counts as a failed query.
            mvp.getDecklinkVideoOutResolution(OutputDescription, CapabilityID, SDIw, SDIh, fptr, frate, strResolution)
        Catch ex As Exception
            bGetDecklinkVideoOutResolutionSucceed = False
        End Try

        'Depending on BM boards or hd mode with camesys, chnage the form suze of the form
        If bGetDecklinkVideoOutResolutionSucceed Then
            If SDIw > 0 And SDIh > 0 Then
                If iSDIChannel = 1 Then
                    ' The labels "SDI A" and "SDI B" match the names ReadLayoutToLayoutContainer
                    ' writes into the layouts.
                    CalculateRequiredProgramWindowSize("SDI A", SDIw, SDIh)

                    _SDI1Form.Width = SDIw
                    _SDI1Form.Height = SDIh
                    _SDI1Form.Hide()

                    'FORGET SHOWING IT.  IF WE DO, THE APP GETS FOCUS ON STARTUP AND WE LOSE IT!!
                ElseIf iSDIChannel = 2 Then
                    CalculateRequiredProgramWindowSize("SDI B", SDIw, SDIh)

                    _SDI2Form.Width = SDIw
                    _SDI2Form.Height = SDIh
                    _SDI2Form.Hide()

                    'FORGET SHOWING IT.  IF WE DO, THE APP GETS FOCUS ON STARTUP AND WE LOSE IT!!
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Registers the SDI 1 form's window handle, passed as a 64-bit integer, with the configured
    ''' description, capability ID and key-and-fill flag. The short result code is only logged. The
    ''' function never assigns a return value, so it always returns False.
    ''' </summary>
    Private Function AddSDI1() As Boolean
        LOG.AddMSG("Enabling SDI#1 out using " & glob_BlackmagicSetings.LaunchPad3_SDI1_OutputDescription & " Capability ID #" & glob_BlackmagicSetings.LaunchPad3_SDI1_CapabiltityID.ToString() & " Use KeyFill = " & glob_BlackmagicSetings.LaunchPad3_SDI1_KeyAndFill.ToString(), False)
        Dim osdireturn As Short = mvp.AddDecklinkVideoOut(_SDI1Form.Handle.ToInt64(), glob_BlackmagicSetings.LaunchPad3_SDI1_OutputDescription, glob_BlackmagicSetings.LaunchPad3_SDI1_CapabiltityID, glob_BlackmagicSetings.LaunchPad3_SDI1_KeyAndFill)
        LOG.AddMSG("Adding SDI#1 Output -> fx(AddVideoOut) returned " & osdireturn.ToString(), False)
    End Function
    ''' <summary>
    ''' Same as AddSDI1, but for the SDI 2 form and settings.
    ''' </summary>
    Private Function AddSDI2() As Boolean
        LOG.AddMSG("Enabling SDI#2 out using " & glob_BlackmagicSetings.LaunchPad3_SDI2_OutputDescription & " Capability ID #" & glob_BlackmagicSetings.LaunchPad3_SDI2_CapabiltityID.ToString() & " Use KeyFill = " & glob_BlackmagicSetings.LaunchPad3_SDI2_KeyAndFill.ToString(), False)
        Dim sdi2return As Short = mvp.AddDecklinkVideoOut(_SDI2Form.Handle.ToInt64(), glob_BlackmagicSetings.LaunchPad3_SDI2_OutputDescription, glob_BlackmagicSetings.LaunchPad3_SDI2_CapabiltityID, glob_BlackmagicSetings.LaunchPad3_SDI2_KeyAndFill)
        LOG.AddMSG("Adding SDI#2 Output -> fx(AddVideoOut) returned " & sdi2return.ToString(), False)
    End Function
#End Region

#Region "Main Form handlers business/networking"
    ''' <summary>
    ''' Replaces tmpLOCntnr only when deserialization succeeds. A missing file or a failed parse
    ''' returns False and leaves the previous container in place. After loading, the layouts are
    ''' normalized before anything else reads them.
    ''' </summary>
    Private Function ReadLayoutToLayoutContainer(Optional ByVal FilePath As String = "") As Boolean
        'READ the LAYOUTONLY portions of the glob_Layoutscontainer file
        'This just populates, but does not apply
        If FilePath = "" Then
            ' MediaDir is concatenated directly, so it must already end with a path separator.
            FilePath = MediaDir & "DisplayLayouts\3DLayout.dlt"
        End If
        ' The existence check uses the path as given, while the reader below uses a trimmed copy,
        ' so a path with stray spaces fails here first.
        If Not IO.File.Exists(FilePath) Then
            LOG.AddMSG("File path: " & FilePath & " Could not be found.", False)
            Return False
        End If

        Dim objStreamReader As StreamReader = Nothing
        Dim x As XmlSerializer = Nothing
        Dim err As Boolean = False
        Try
            x = New XmlSerializer(GetType(cls3DLayoutContainer))
            objStreamReader = New StreamReader(FilePath.Trim())
            tmpLOCntnr = CType(x.Deserialize(objStreamReader), cls3DLayoutContainer)
            objStreamReader.Close()
            x = Nothing
            objStreamReader.Dispose()
            objStreamReader = Nothing
        Catch ex As Exception
            If objStreamReader IsNot Nothing Then
                ' The reader is disposed here as well, so a failed parse does not leave the file
                ' open.
                objStreamReader.Dispose()
                objStreamReader = Nothing
            End If
            If ex.Message IsNot Nothing Then
                LOG.AddMSG("modGlobals->glob_Load3DLayout-> Deserialization Failed " & ex.Message.ToString(), True)
            Else
                LOG.AddMSG("modGlobals->glob_Load3DLayout-> Deserialization Failed ", True)
            End If
            err = True
        End Try
        If err Then Return False
        'DeSerialize the DataStructure
        If tmpLOCntnr Is Nothing Then
            LOG.AddMSG("glob_Load3DLayout->Deserialize failed", True)
            Return False
        End If
        LOG.AddMSG("glob_Load3DLayout->DeSerialization Worked", False)

        'SANITY CHECKS ON THIS LayoutCntnr
        'Fix ALL "SDI 1" and "SDI 2" to the more accurate "SDI A" and "SDI B"
        'Also set them to NOT DEinterlace as they blur the 2 fields together.
        If tmpLOCntnr.Layouts IsNot Nothing Then
            If tmpLOCntnr.Layouts.Length > 0 Then
                Dim iCount As Integer = 0
                For iCount = 0 To tmpLOCntnr.Layouts.Length - 1
                    ' Renaming is case-insensitive, e.g. "sdi1" becomes "SDI A", and values
                    ' already named "SDI A" are left as they are. Every element must be non-null
                    ' with a non-null RenderToOutput, since unlike SetupDVIOutputConnector nothing
                    ' checks for Nothing here.
                    If tmpLOCntnr.Layouts(iCount).RenderToOutput.ToUpper() = "SDI1" Then
                        tmpLOCntnr.Layouts(iCount).RenderToOutput = "SDI A"
                    ElseIf (tmpLOCntnr.Layouts(iCount).RenderToOutput.ToUpper() = "SDI2") Then
                        tmpLOCntnr.Layouts(iCount).RenderToOutput = "SDI B"
                    End If
                    ' Applied to every layout, not only SDI ones.
                    tmpLOCntnr.Layouts(iCount).bDeInterlaceLive = False
                Next
            Else

            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Has no declared return type. It returns True whenever the layout array is non-empty, even if
    ''' no layout is DVI. Each DVI layout calls AddDVI_PGMWindow, and every call registers the same
    ''' _PgmWindow, so two DVI layouts register that one window twice.
    ''' </summary>
    Private Function AddPGMWindows()
        'Adds a DVI program window for each DVI layout

        'tmplContainer is Filled in Tools->ToolsPlayMode
        If tmpLOCntnr IsNot Nothing Then
            If tmpLOCntnr.Layouts IsNot Nothing Then
                If tmpLOCntnr.Layouts.Length > 0 Then
                    For Each lO As cls3DDisplayLayout In tmpLOCntnr.Layouts
                        If lO.RenderToOutput.ToUpper() = "DVI" Then
                            AddDVI_PGMWindow()
                        End If
                    Next
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function
#End Region

#Region "Project: LaunchPad3 Related: AddDVI_PGMWindow - Main Form/menu business/networking"
    ''' <summary>
    ''' Registers _PgmWindow with mvp, with VSync forced off and the configured frame rate. The
    ''' returned handle is only logged.
    ''' </summary>
    Private Sub AddDVI_PGMWindow()
        Dim pgmhandle As Short = 0
        Dim VSYNCHFPS As Double = 59.94

        If glob_ProgramSettings Is Nothing Then
            Exit Sub
        End If

        'Add DVI Windowsas Program Windows.   This is always the same...
        Try
            ' If reading the setting throws, the rate falls back to 59.94.
            VSYNCHFPS = glob_ProgramSettings.VSynch_DesiredFrameRate
        Catch ex As Exception
            VSYNCHFPS = 59.94
        End Try

        LOG.AddMSG("AddDVI_PGMWindow -> AddProgramWindow Handle: " & _PgmWindow.Handle.ToInt64() & ". VSynch: FALSE (Forced) FrameRate: " & VSYNCHFPS.ToString(), False)

        ' Reading Handle makes WinForms create the window handle if it does not exist yet. On
        ' failure the only visible signal is the warning placed in the form's title bar.
        If Not _PgmWindow.Handle = IntPtr.Zero Then
            pgmhandle = mvp.AddProgramWindow2(_PgmWindow.Handle.ToInt64(), False, VSYNCHFPS)
            LOG.AddMSG("AddDVI_PGMWindow -> AddProgramWindow Handle: " & pgmhandle.ToString(), False)
        Else
            LOG.AddMSG("AddDVI_PGMWindow -> AddProgramWindow Handle: .Handle was equal to Intptr.Zero", True)

            Me.Text = ">Form Program Window Handle was invalid! RESTART"
            Exit Sub
        End If

    End Sub
#End Region

End Class
