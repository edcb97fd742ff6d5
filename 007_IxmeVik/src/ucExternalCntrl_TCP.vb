Imports System.Text
Imports System.Net.Sockets
Imports System.Net
Imports System.IO.Ports
Imports System.Collections.Generic
Imports System.ComponentModel


Public Class ucExternalCntrl_TCP


#Region "Declarations"

    'This class takes serial data from a Hotkey controller and passes that data 
    'On to the player hotkey form...


    'The controller sends a string of data about 35 characters.
    'It sends it once at power-up and then 5 times at 1/2 second
    'intervals after a key is pressed and then returns to a screen saver mode.
    'so if any string is sent 4 times in a row only act on the 1st instance of that string
    'And keep the index of the last commands so that we can ignore a repeated command
    'until the command is not repeated or a different command is sent.

    'Protocol:

    'byte positions
    ' 0          STX  Start of message
    ' 1-3        CMD  Packet Command or Query

    ' 34         ETX  End of message

    'Possible Commands : ( Note: First character is always the STX )

    ' "PVI" PlayVideoImage( Must be double fx_Templates)
    '[I*HD.JPG*4*5*CF*T*T*F*T*S]
    '> Play Video InStant
    '> Iput 1: Computer Name
    '> Input 2: Surface index [1,2,3,4,5,6] or [-1]
    '> Input 3: BG / FG Flag . "BG" signifies Background Layer
    '>Input 4: Transistion Name : [Crossfade, Wipe_Down, Wipe_Up, Wipe_Right, Wipe_Left, Cut
    '>Input 5: Loop [True/False
    '>Input 6: Close [True/False
    '>Input 7: Start [TRue/False
    '>Input 8: Resize OPtion = S,Z,C

    'PVI command Please load the following command. It  is similar to PLP command but builds a
    'Playlist on the fly with two files. It will start playing as there are now two surfaces were are
    'information is present. This command gives freedom to quickly see and press the timers by sending
    'two commands with different file names to different surfaces and for each of these preplayed elements
    ' set the transition duration. When we now press the transitions, if the second element has a longer
    ' duration, it will play longer thereby avoiding a blank surface phenomenon. So FB configures the
    '2 surfaces [1,2] with different objects and sets the timer. When we invoke this step via the PVI
    'command, FB will also send us the timer value (usually a static value few mins from now. If you
    ' are loading the epxmix.jpg as the 2nd file it will play forever because that is usually the
    ' last image you are playing on the last playlist.

    ' when you send PVI, the board should check what is on 2 as well as preplayed image   in 3 at the time of the pvi.
    ' if only 1 is occupied, then the 2nd surface is read from the PVI command and both 1 and 2 are played.
    'If surface 3 is occupied without any information we don't make any changes to the pvi command but take over after the 5. The 3rd image will take overafter Seq_image duration.
    '       So your checksurfaces function  should check on 1, 2 and 5 and if it is has information and if information is audio(clip or image) or timer for clips, i don 't want you to change the PVI command and if the info is X:OAudio then change the 5th element of the PVI command to XL:OAudio

    'Surface changes:
    'iSTARTSURFACE= 1-9   .  surface 0 is also valid
    'iENDSURFACE=0-7      . 0 signifiesa  set image

    ' "PPV" PlayPreloadedVideo
    ' ) [{PPV+[1+TR]}]
    '> Play PreLoaded image
    '> Input 1: Surface ID
    '> Input 2: Background layer T/F


    ' PIB command Please load the following command.
    ' All Seq_images are loaded by a transition command. However, if you are loading bug templates, they do not load by a command but a population operation.
    ' All the existing commands will have to be modified to handle if the filetype is ".tmp" when used in conjunction of a TRAN command.
    ' So this would be a new command like PePL and PTMP. As I recall you decided to add this to the existing PePL command and not the PTMP command.

    ' Template Transition (Uses _tmp extension) It uses 2 parameters.
    ' Input 1: Template file name.
    ' Input 2: Surface ID (changes when roll-out is clicked)
    '
    '{PP[_3951_box.tmp*2*FG]}< String Pop(clear existing template and play new)
    ' "PBI" PlayBugInstant
    '[I*CMEFG.TMP*3*CF*FG]
    '> Play Bug instant
    '> Input 1: Template file name
    '> Input 2: Surface ID
    '> Input 3: Transistion Name : [Crossfade, Wipe_Down, Wipe_Up, Wipe_Right, Wipe_Left, Cut
    '> Input 4: Background (FG/BG)


    ' "PVP" PlayVideoPlaylist
    ' {[V*epkmix.jpg*6*FG*CF]}
    '> [V*%FILENAME*%ST.ARTSURFACE.[-1].*%LAYER.[FG/BG]*%TRAN]
    '> Play Video Playlist
    '> Input 1: Playlist file name
    '> Input 2: Start Surface ID
    '> Input 3: BG/FG flag
    '> Input 4: Transition Name: [Crossfade, Wipe_Down, Wipe_Up, Wipe_Right, Wispe_Left, Cut]
    '> Input 5: Looping (Y/N)  ..Y specifies Loop the Playlist
    '> Input 6: Resize [s,z,c]


    ' "PBP" PlayBugPlaylist
    ' {B*FBS1-2.plB*1*MF*CF}
    ' > Play Back Ground Playlist
    ' > Input 1: Playlist file name
    ' > Input 2: Start Surface ID
    ' > Input 3: Transition Name: [Crossfade, Wipe_Down, Wipe_Up, Wipe_Right, Wipe_Left, Cut]
    ' > Input 4: Looping (Y/N)

    ' "PAP" PlayAudioPlaylist
    ' {A*AudioList.plA*Y}
    ' Play Audio Playlist
    ' > Input 1: Playlist file name
    ' > Input 2: Fade (Y/N): Default will be No Fade
    ' > Input 3: Looping (Y/N)


    ' "DT5" D< Send time rxd from the serial device to all the channel buttons.
    '       From the standpoint of this command, it is critical that future
    ' Play_MasterPlayListSync
    ' {M*MPL_BB.mpl*1*50 }
    ' > Synchronize multiple surface with Playlist Names mentioned .
    ' > mentioned in the MPL file on the computer.
    ' > Input 1: MasterPlaylist file name
    ' > Input 2: Start Surface ID
    ' > Input 3: StartIndex : Values>=0. 0 means the first element in the MasterPlayListFile.

    ' "STP" Stop Playing All Videos
    '        'This is a simple command
    '[SVA]
    ' > Input 1: Surface Index

    ' "STV"  StopVideos (This includes both images and videos)
    ' "STV"    [SV*7*FG]
    ' > Input 1: Surface Index
    ' > Input 2: Background or Foreground layer


    ' "STB"  StopBugs
    '        'This is a simple command
    '[SB*3]
    ' > Input 1: Surface Index
    ' > Input 2: The Layer

    ' "STA" StopAudio
    ' This is a simple command
    ' [STA]


    ' Output Commands:

    'All output commands are not of raw numbers but of the form [D*#]  [D*2] for current display #2 or [V*#]

    ' "GSC" Get Surface Count {GSC}
    ' Responds with display count
    '[GSC[3]]

    ' "GSR" Get Surface Resolution {GSR*3}
    ' Responds with display resoulution
    '[GSR[3*1024*768]]
    '[GSR[SURFACEINDEX*W*H]
    ' NOTE: 1024 could be 1920   and  768 could be 1080


    ' "GSS" GetSurfaceSettings
    ' Command {GSS*#}
    ' Example- Message: {GSS*#}
    ' [GSS*#] = Answer-
    ' [GSS*#*lay.mpg*video.swf*disp1.tmp]
    ' [#*NONE*Crossfade*CF]
    ' [GSS*#*LayName*FileName*TempName*CurrentEffect*CurrentTimer]
    ' Example: [GSS*3*CALLER LAYER*CALLER_NIGHTLY.mov*Bug*Cut*0]

    ' "GSP" Send Error message back to the PlayList processor
    ' Command {GSP*List*A1*(E-1)(F2)(*%PlayList.Name*%type*%ErrorType)
    ' '> Play List Start Processing

    ' "GSP*1"

    ' "GSP*2*FB3_Preseason.plB"Playlist complete. 9 files processed
    '(Done reading playlist, opening SA_2011score.tmp

    ' "GSP*3*SA_2011score.tmp"
    'Opening Template SA_2011score.tmp.
    'File not found


    'Surface Changes:
    ' 1) Control was sent at the top of both v and b lists on PGB
    ' 2) Default destination for a V list command  is a PGV_A  etc.
    ' The system should make a decision based on the command

    'These messages lists and pictures a better but they don't fundamentally make a difference to 
    'The board programming.


    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _bgTCPWorker = New BackgroundWorker()
        _bgTCPWorker.WorkerReportsProgress = True
        _bgTCPWorker.WorkerSupportsCancellation = True

        _bgCMDQueueWorker = New BackgroundWorker()
        _bgCMDQueueWorker.WorkerReportsProgress = True
        _bgCMDQueueWorker.WorkerSupportsCancellation = True


    End Sub


    'TCP SErver Section Begin

    Private WithEvents server As TcpListener
    Dim client As System.Net.Sockets.TcpClient 'TCPSocket
    Private lstCMDQueue As New List(Of Byte())
    Private WithEvents _bgTCPWorker As BackgroundWorker
    Private WithEvents _bgCMDQueueWorker As BackgroundWorker

    Private myMediaDir As String = ""
    Public Property MediaDir() As String
        Get
            Return myMediaDir
        End Get
        Set(ByVal value As String)
            myMediaDir = value
        End Set
    End Property

    Private IListenOnCOM As Boolean
    Public Property ListenOnSerialPort() As Boolean
        Get
            Return IListenOnCOM
        End Get
        Set(ByVal value As Boolean)
            IListenOnCOM = value
            If IListenOnCOM = True Then
                If myPortName <> "" Then
                    tmrPortOpen.Enabled = IListenOnCOM
                End If
            End If
        End Set
    End Property

    Private myPortName As String = ""
    Public Sub SetSerialPortName(ByVal PortName As String)
        If PortName.ToUpper.Contains("COM") Then
            myPortName = PortName
            myComPort.PortName = PortName
        End If
    End Sub

    Private myTCPPort As Integer = 0
    Public Property TCPPort() As Integer
        Get
            Return myTCPPort
        End Get
        Set(ByVal value As Integer)
            myTCPPort = value
        End Set
    End Property

    Private IAmListening As Boolean
    'Controls whether the server should be listening for connections. (Set and forget)
    Public Property ServerListening() As Boolean
        Get
            Return IAmListening
        End Get
        Set(ByVal value As Boolean)
            IAmListening = value
            If IAmListening = True Then
                Try
                    _bgTCPWorker.RunWorkerAsync()
                    _bgCMDQueueWorker.RunWorkerAsync()

                Catch ex As Exception
                    Dim msg As String = ex.Message
                End Try
            Else
                _bgTCPWorker.CancelAsync()
                _bgCMDQueueWorker.CancelAsync()
                StopListening()
            End If
        End Set
    End Property

    Private Sub StopListening()
        If server IsNot Nothing Then
            server.Stop()
        End If
    End Sub

    Private Sub _bgTCPWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles _bgTCPWorker.DoWork
        Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)
        If worker.CancellationPending = True Then Exit Sub
        server = Nothing

        'Run the TCP SErver
        StartServer()
    End Sub

    Private Sub _bgCMDQueueWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles _bgCMDQueueWorker.DoWork
        If _bgCMDQueueWorker.CancellationPending = True Then Exit Sub
        If lstCMDQueue Is Nothing Then Exit Sub
        If lstCMDQueue.Count <= 0 Then Exit Sub

        'Loop through the queue and process each of them
        While _bgCMDQueueWorker.CancellationPending = False
            Dim bCMD As Byte() = Nothing
            SyncLock lstCMDQueue
                If lstCMDQueue.Count <= 0 Then Exit While
                bCMD = lstCMDQueue(0)
                lstCMDQueue.RemoveAt(0)
            End SyncLock
            Dim sReply As String = ""
            Try
                ProcessSetMessage(bCMD, sReply)

            Catch ex As Exception
                Dim emsg As String = ex.Message
                LOG.AddMSG("ProcessSetMessage->" + emsg, True)
            End Try
        End While
        e.Cancel = _bgCMDQueueWorker.CancellationPending
    End Sub

    Private Sub _bgCMDQueueWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles _bgCMDQueueWorker.RunWorkerCompleted
        'Pick up any command that arrived while the worker was finishing
        SyncLock lstCMDQueue
            If e.Cancelled = False And lstCMDQueue.Count > 0 And _bgCMDQueueWorker.IsBusy = False Then
                _bgCMDQueueWorker.RunWorkerAsync()
            End If
        End SyncLock
    End Sub

    'This function will call the appropriate processor to process the message sent with the 
    'Index of the topmost message.
    Private Function ProcessMessage(ByVal bCMD As Byte(), ByRef Reply As String) As Boolean

        LOG.AddMSG("ProcessMessage[" + System.Text.ASCIIEncoding.ASCII.GetString(bCMD) + "]", False)

        If bCMD Is Nothing Then Exit Function

        Dim sCMD As String = ""
        Dim sParam As String = ""
        If (bCMD(0) <> 0) And (bCMD(0) = STX) Then
            'Read 2nd and 3rd char and call appropriate function 
            If (bCMD(bCMD.Length - 1) <> 0) And (bCMD(bCMD.Length - 1) = ETX) Then
                If bCMD(1) <> 0 Then

                    Select Case bCMD(1)

                        Case 0

                        Case &H41 'A
                            'GSR - GetSurfaceResolution 
                            Return GET_Surfaces(Reply)

                        Case &H42 'B
                            ' GET_ImageListEnd
                            Return GET_ImagesAndVideos(Reply)

                        Case &H43 'C
                            'GET_Template_List
                            Return GET_BugList(Reply)

                        Case &H44 'D
                            'GET_AudioList
                            Return GET_AudioList(Reply)

                        Case &H45 'E
                            'GET_AudioPlayList
                            Return GET_AudioPlayList(Reply)

                        Case &H46 'F
                            'GET_BugPlayList
                            Return GET_BugPlayList(Reply)

                        Case &H47 'G
                            'GET_VideoImagePlayList
                            Return GET_VideoImagePlayList(Reply)
                        Case &H48 'H
                            'GET_CurrentVideoSources
                            Return GET_CurrentVideoSources(Reply)


                        Case Else
                            'If all else fails
                            SyncLock lstCMDQueue
                                lstCMDQueue.Add(bCMD)
                                If _bgCMDQueueWorker.IsBusy Then

                                Else
                                    _bgCMDQueueWorker.RunWorkerAsync()
                                End If
                            End SyncLock
                            Reply = "OK"
                            Return True

                    End Select
                Else
                    'Check if Image, Video or Audio 
                    'DSR*0*2976
                    Exit Function
                End If
            End If
        Else
            'Not a formal command
            SyncLock lstCMDQueue
                lstCMDQueue.Add(bCMD)
                If _bgCMDQueueWorker.IsBusy Then

                Else
                    _bgCMDQueueWorker.RunWorkerAsync()
                End If
            End SyncLock
            Reply = "OK"
            Return True

        End If



        sCMD = Nothing
        sParam = Nothing

    End Function

    'This function processes the queued commands
    Private Function ProcessSetMessage(ByVal bCMD As Byte(), ByRef Reply As String) As Boolean

        If bCMD Is Nothing Then Exit Function

        Dim sCMD As String = ""
        Dim sParam As String = ""
        If (bCMD(0) <> 0) And (bCMD(0) = STX) Then
            'Read 2nd and 3rd char and call appropriate function 
            If (bCMD(bCMD.Length - 1) <> 0) And (bCMD(bCMD.Length - 1) = ETX) Then
                If bCMD(1) <> 0 Then

                    Select Case bCMD(1)

                        Case 0

                        Case &H41 'A
                            Return GET_Surfaces(Reply)

                        Case &H42 'B
                            Return GET_ImagesAndVideos(Reply)

                        Case &H43 'C
                            Return GET_BugList(Reply)

                        Case &H44 'D
                            Return GET_AudioList(Reply)

                        Case &H45 'E
                            Return GET_AudioPlayList(Reply)

                        Case &H46 'F
                            Return GET_BugPlayList(Reply)

                        Case &H47 'G
                            Return GET_VideoImagePlayList(Reply)

                        Case &H48 'H
                            Return GET_CurrentVideoSources(Reply)

                        Case &H30 '0
                            Return ProcessPLAY_Video(bCMD, Reply)

                        Case &H39 '9
                            Return ProcessPLAY_PRELOADED_VIDEO(bCMD, Reply)

                        Case &H31 '1
                            Dim sMsg As String = "-"
                            Try
                                sMsg = System.Text.Encoding.ASCII.GetString(bCMD)
                            Catch ex As Exception
                                sMsg = "byte array parse error"
                            End Try
                            Return ProcessPLAY_Bug(bCMD, Reply)

                        Case &H32 '2
                            Dim sMsg As String = "-"
                            Try
                                sMsg = System.Text.Encoding.ASCII.GetString(bCMD)
                            Catch ex As Exception
                                sMsg = "byte array parse error"
                            End Try
                            Return ProcessPLAY_Audio(bCMD, Reply)

                        Case &H33 '3
                            Dim sMsg As String = "-"
                            Try
                                sMsg = System.Text.Encoding.ASCII.GetString(bCMD)
                            Catch ex As Exception
                                sMsg = "byte array parse error"
                            End Try
                            Return ProcessPLAY_VideoPlaylist(bCMD, Reply)

                        Case &H34 '4
                            Dim sMsg As String = "-"
                            Try
                                sMsg = System.Text.Encoding.ASCII.GetString(bCMD)
                            Catch ex As Exception
                                sMsg = "byte array parse error"
                            End Try
                            Return ProcessPLAY_BugPlaylist(bCMD, Reply)

                        Case &H35 '5
                            Dim sMsg As String = "-"
                            Try
                                sMsg = System.Text.Encoding.ASCII.GetString(bCMD)
                            Catch ex As Exception
                                sMsg = "byte array parse error"
                            End Try
                            Return ProcessPLAY_AudioPlaylist(bCMD, Reply)

                        Case &H40 '@
                            Dim sMsg As String = "-"
                            Try
                                sMsg = System.Text.Encoding.ASCII.GetString(bCMD)
                            Catch ex As Exception
                                sMsg = "byte array parse error"
                            End Try
                            Return ProcessPLAY_SynchMasterPlaylist(bCMD, Reply)

                        Case &H36 '6
                            Dim sMsg As String = "-"
                            Try
                                sMsg = System.Text.Encoding.ASCII.GetString(bCMD)
                            Catch ex As Exception
                                sMsg = "byte array parse error"
                            End Try
                            Return ProcessSTOP_Videos(bCMD, Reply)

                        Case &H37 '7
                            Dim sMsg As String = "-"
                            Try
                                sMsg = System.Text.Encoding.ASCII.GetString(bCMD)
                            Catch ex As Exception
                                sMsg = "byte array parse error"
                            End Try
                            Return ProcessSTOP_Bugs(bCMD, Reply)

                        Case &H38 '8
                            Dim sMsg As String = "-"
                            Try
                                sMsg = System.Text.Encoding.ASCII.GetString(bCMD)
                            Catch ex As Exception
                                sMsg = "byte array parse error"
                            End Try
                            Return ProcessSTOP_Audio(bCMD, Reply)

                        Case &H50 'P
                            Dim sMsg As String = "-"
                            Try
                                sMsg = System.Text.Encoding.ASCII.GetString(bCMD)
                            Catch ex As Exception
                                sMsg = "byte array parse error"
                            End Try
                            Return ProcessSET_Variable(bCMD, Reply)

                        Case &H51 'Q
                            Dim sMsg As String = "-"
                            Try
                                sMsg = System.Text.Encoding.ASCII.GetString(bCMD)
                            Catch ex As Exception
                                sMsg = "byte array parse error"
                            End Try
                            Return ProcessSET_BrightnessMode(bCMD, Reply)

                        Case &H52 'R
                            Dim sMsg As String = "-"
                            Try
                                sMsg = System.Text.Encoding.ASCII.GetString(bCMD)
                            Catch ex As Exception
                                sMsg = "byte array parse error"
                            End Try
                            Return ProcessSET_SelectedPlayer(bCMD, Reply)

                        Case &H53 'S
                            Dim sMsg As String = "-"
                            Try
                                sMsg = System.Text.Encoding.ASCII.GetString(bCMD)
                            Catch ex As Exception
                                sMsg = "byte array parse error"
                            End Try
                            Return ProcessSET_Hotkey(bCMD, Reply)

                        Case &H54 'T
                            Dim sMsg As String = "-"
                            Try
                                sMsg = System.Text.Encoding.ASCII.GetString(bCMD)
                            Catch ex As Exception
                                sMsg = "byte array parse error"
                            End Try
                            Return ProcessSET_ToggleLiveVideo(bCMD, Reply)

                        Case &H55 'U
                            Dim sMsg As String = "-"
                            Try
                                sMsg = System.Text.Encoding.ASCII.GetString(bCMD)
                            Catch ex As Exception
                                sMsg = "byte array parse error"
                            End Try
                            Return ProcessSET_SwitcherInput(bCMD, Reply)

                        Case Else
                            Return False

                    End Select
                End If
            End If
        Else
            'Not a formal command, check for a GPI trigger
            Dim bParseError As Boolean
            Dim sGPI As String = ""
            bParseError = False
            Try
                sGPI = System.Text.Encoding.ASCII.GetString(bCMD)
            Catch ex As Exception
                bParseError = True
            End Try

            If (bParseError = False) And (sGPI.Trim = "") = False Then
                If sGPI.ToUpper.Contains("GPI") Then
                    Dim iKey As Integer
                    Dim sParts() As String = sGPI.Split(" "c)
                    iKey = -1
                    If sParts.Length = 2 Then
                        'GPI #
                        If (sParts(0) IsNot Nothing) And (sParts(1) IsNot Nothing) Then
                            If (sParts(0).Trim.ToUpper = "GPI") And IsNumeric(sParts(1).Trim) Then
                                Try
                                    iKey = CInt(sParts(1).Trim)
                                Catch ex As Exception
                                    iKey = -1
                                End Try
                            End If
                        End If
                    ElseIf sParts.Length = 3 Then
                        'CC GPI #
                        If (sParts(0) IsNot Nothing) And (sParts(1) IsNot Nothing) And (sParts(2) IsNot Nothing) Then
                            If (sParts(0).Trim.ToUpper = "CC") And (sParts(1).Trim.ToUpper = "GPI") And IsNumeric(sParts(2).Trim) Then
                                Try
                                    iKey = CInt(sParts(2).Trim)
                                Catch ex As Exception
                                    iKey = -1
                                End Try
                            End If
                        End If
                    End If

                    If iKey <> -1 Then
                        Dim bKey As Byte = 255
                        'Numbers 0-9 are sent as the hotkey character
                        If (iKey >= 0) And (iKey <= 9) Then
                            bKey = CByte(Asc(iKey.ToString))
                            Dim bHotkeyCMD() As Byte = {STX, &H53, bKey, ETX}
                            Return ProcessSET_Hotkey(bHotkeyCMD, Reply)
                        End If
                        'Character codes A-Z
                        If (iKey >= 65) And (iKey <= 90) Then
                            bKey = CByte(iKey)
                            Dim bHotkeyCMD() As Byte = {STX, &H53, bKey, ETX}
                            Return ProcessSET_Hotkey(bHotkeyCMD, Reply)
                        End If
                    End If
                End If
            End If
        End If

        sCMD = Nothing
        sParam = Nothing

    End Function

    '* This Event is raised when a PlayVideoCommand is Raised.
    Public Delegate Sub dPlayVideoCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Event PlayVideoCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)

    Public Sub calldPlayVideoCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
        If Me.InvokeRequired Then
            Me.Invoke(New dPlayVideoCommand(AddressOf calldPlayVideoCommand), cls)
        Else
            RaiseEvent PlayVideoCommand(cls)
        End If
    End Sub

    ''* This Event is raised when a PlayPreLoadedVideoCommand is Raised.
    Public Delegate Sub dPlayPreLoadedVideoCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Event PlayPreLoadedVideoCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)

    Public Sub calldPlayPreLoadedVideoCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
        If Me.InvokeRequired Then
            Me.Invoke(New dPlayPreLoadedVideoCommand(AddressOf calldPlayPreLoadedVideoCommand), cls)
        Else
            RaiseEvent PlayPreLoadedVideoCommand(cls)
        End If
    End Sub

    ''* This Event is raised when a PlayBugCommand is Raised.
    Public Delegate Sub dPlayBugCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Event PlayBugCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)

    Public Sub calldPlayBugCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
        If Me.InvokeRequired Then
            Me.Invoke(New dPlayBugCommand(AddressOf calldPlayBugCommand), cls)
        Else
            RaiseEvent PlayBugCommand(cls)
        End If
    End Sub

    ''* This Event is raised when a PlayAudioCommand is Raised.
    Public Delegate Sub dPlayAudioCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Event PlayAudioCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)

    Public Sub calldPlayAudioCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
        If Me.InvokeRequired Then
            Me.Invoke(New dPlayAudioCommand(AddressOf calldPlayAudioCommand), cls)
        Else
            RaiseEvent PlayAudioCommand(cls)
        End If
    End Sub

    ''* This Event is raised when a SetVariableCommand is Raised.
    Public Delegate Sub dSetVBLCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Event SetVBLCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)

    Public Sub calldSetVBLCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
        If Me.InvokeRequired Then
            Me.Invoke(New dSetVBLCommand(AddressOf calldSetVBLCommand), cls)
        Else
            RaiseEvent SetVBLCommand(cls)
        End If
    End Sub

    ''* This Event is raised when a SetLiveVideoCommand is Raised.
    Public Delegate Sub dSetLiveVideoCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Event SetLiveVideoCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)

    Public Sub calldSetLiveVideoCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
        If Me.InvokeRequired Then
            Me.Invoke(New dSetLiveVideoCommand(AddressOf calldSetLiveVideoCommand), cls)
        Else
            RaiseEvent SetLiveVideoCommand(cls)
        End If
    End Sub

    ''* This Event is raised when a SetSwitcherInput is Raised.
    Public Delegate Sub dSetSwitcherInput(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Event SetSwitcherInput(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)

    Public Sub calldSetSwitcherInput(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
        If Me.InvokeRequired Then
            Me.Invoke(New dSetSwitcherInput(AddressOf calldSetSwitcherInput), cls)
        Else
            RaiseEvent SetSwitcherInput(cls)
        End If
    End Sub


    ''* This Event is raised when a SetBrightCommand is Raised.
    Public Delegate Sub dSetBrightCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Event SetBrightCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)

    Public Sub calldSetBrightnessCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
        If Me.InvokeRequired Then
            Me.Invoke(New dSetBrightCommand(AddressOf calldSetBrightnessCommand), cls)
        Else
            RaiseEvent SetBrightCommand(cls)
        End If
    End Sub

    ''* This Event is raised when a SetStats Plaeyr  Command is Raised.
    Public Delegate Sub dSetStatsPlayerCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Event SetStatsPlayerCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)

    Public Sub calledSetStatsPlayerCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
        If Me.InvokeRequired Then
            Me.Invoke(New dSetStatsPlayerCommand(AddressOf calledSetStatsPlayerCommand), cls)
        Else
            RaiseEvent SetStatsPlayerCommand(cls)
        End If
    End Sub

    ''* This Event is raised when a SetHotkey Command is Raised.
    Public Delegate Sub dSetHotkeyCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Event SetHotkeyCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)

    Public Sub calledSetHotkeyCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
        If Me.InvokeRequired Then
            Me.Invoke(New dSetHotkeyCommand(AddressOf calledSetHotkeyCommand), cls)
        Else
            RaiseEvent SetHotkeyCommand(cls)
        End If
    End Sub

    ''* This Event is raised when a PlayVideoPlaylistCommand is Raised.
    Public Delegate Sub dPlayVideoPlaylistCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Event PlayVideoPlaylistCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)

    Public Sub call_dPlayVideoPlaylistCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
        If Me.InvokeRequired Then
            Me.Invoke(New dPlayVideoPlaylistCommand(AddressOf call_dPlayVideoPlaylistCommand), cls)
        Else
            RaiseEvent PlayVideoPlaylistCommand(cls)
        End If
    End Sub

    ''* This Event is raised when a PlayBugPlaylistCommand is Raised.
    Public Delegate Sub dPlayBugPlaylistCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Event PlayBugPlaylistCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)

    Public Sub call_dPlayBugPlaylistCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
        If Me.InvokeRequired Then
            Me.Invoke(New dPlayBugPlaylistCommand(AddressOf call_dPlayBugPlaylistCommand), cls)
        Else
            RaiseEvent PlayBugPlaylistCommand(cls)
        End If
    End Sub

    ''* This Event is raised when a PlayAudioPlaylistCommand is Raised.
    Public Delegate Sub dPlayAudioPlaylistCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Event PlayAudioPlaylistCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)

    Public Sub call_dPlayAudioPlaylistCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
        If Me.InvokeRequired Then
            Me.Invoke(New dPlayAudioPlaylistCommand(AddressOf call_dPlayAudioPlaylistCommand), cls)
        Else
            RaiseEvent PlayAudioPlaylistCommand(cls)

        End If
    End Sub

    ''* This Event is raised when a Play_MasterPlayListSyncCommand is Raised.
    Public Delegate Sub dPlay_MasterPlayListSync(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Event Play_MasterPlayListSync(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)

    Public Sub call_dPlay_MasterPlayListSync(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
        If Me.InvokeRequired Then
            Me.Invoke(New dPlay_MasterPlayListSync(AddressOf call_dPlay_MasterPlayListSync), cls)
        Else
            RaiseEvent Play_MasterPlayListSync(cls)

        End If
    End Sub

    ''* This Event is raised when a StopVideoCommand is Raised.
    Public Delegate Sub dStopVideoCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Event StopVideoCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)

    Public Sub calldStopVideoCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
        If Me.InvokeRequired Then
            Me.Invoke(New dStopVideoCommand(AddressOf calldStopVideoCommand), cls)
        Else
            RaiseEvent StopVideoCommand(cls)

        End If
    End Sub

    ''* This Event is raised when a StopBugCommand is Raised.
    Public Delegate Sub dStopBugCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Event StopBugCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)

    Public Sub calldStopBugCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
        If Me.InvokeRequired Then
            Me.Invoke(New dStopBugCommand(AddressOf calldStopBugCommand), cls)
        Else
            RaiseEvent StopBugCommand(cls)
        End If
    End Sub

    ''* This Event is raised when a StopAudioCommand is Raised.
    Public Delegate Sub dStopAudioCommand()
    Public Event StopAudioCommand()

    Public Sub calldStopAudioCommand()

        If Me.InvokeRequired Then
            Me.Invoke(New dStopAudioCommand(AddressOf calldStopAudioCommand))

        Else
            RaiseEvent StopAudioCommand()
        End If
    End Sub

#End Region

#Region "GET"

    '(Complete)Implemented
    Private Function GET_Surfaces(ByRef sReply As String) As Boolean
        Dim sRes As String = ""
        If Displays IsNot Nothing Then
            If Displays.Length > 0 Then
                For i = 0 To Displays.Length - 1
                    If Displays(i) IsNot Nothing Then
                        Dim sRes1 As String = Displays(i).DisplayName
                        If i <> Displays.Length - 1 Then
                            sRes += sRes1 & "*"
                        Else
                            sRes += sRes1
                        End If
                    End If
                Next
                If sRes.Trim <> "" Then


                    sReply = sRes
                    Return True
                Else

                    sReply = "No Surfaces"
                    Return False

                End If
            Else

                sReply = "No Surfaces"
                Return False

            End If
        Else

            sReply = "No Surfaces"
            Return False
        End If
    End Function

    '(Complete)Implemented
    Private Function GET_ImagesAndVideos(ByRef sReply As String) As Boolean

        If MediaDir.EndsWith("\") = False Then
            MediaDir = MediaDir + "\"
        End If

        Dim dirinfo As New IO.DirectoryInfo(MediaDir)
        If IO.Directory.Exists(MediaDir) Then

            'Build the filter array
            Dim filters() As String = {"*.avi", "*.wmv", "*.mpg", "*.mov", "*.mp4", "*.bmp*", "*.jpg", "*.png", "*.mkv"}
            Dim fs As System.IO.FileInfo()
            Dim filteredfilelist As New List(Of String)
            Dim filterstring As String

            'read each file into the list but filter it
            For Each filterstring In filters
                fs = dirinfo.GetFiles(filterstring, IO.SearchOption.TopDirectoryOnly)
                If fs IsNot Nothing Then
                    For Each f As System.IO.FileInfo In fs
                        If f IsNot Nothing Then
                            filteredfilelist.Add(f.Name)
                        End If
                    Next
                End If
            Next

            'only return stuff if there's some stuff to return
            If filteredfilelist.Count > 0 Then
                filteredfilelist.Sort()
                For iCnt = 0 To filteredfilelist.Count - 1
                    If filteredfilelist(iCnt).Trim <> "" Then
                        If iCnt <> (filteredfilelist.Count - 1) Then
                            sReply += filteredfilelist(iCnt).Trim + "*"
                        Else
                            sReply += filteredfilelist(iCnt).Trim
                        End If
                    End If
                Next
                Return True
            Else
                sReply = "No Files" & vbCrLf
            End If
        Else
            sReply = "Directory Does Not Exist" & vbCrLf
            Return False
        End If

    End Function

    '(Complete)Implemented
    Private Function GET_BugList(ByRef sReply As String) As Boolean

        If MediaDir.EndsWith("\") = False Then
            MediaDir = MediaDir + "\"
        End If

        Dim dirinfo As New IO.DirectoryInfo(MediaDir + "Templates\")
        If IO.Directory.Exists(MediaDir + "Templates\") Then


            Dim fs As System.IO.FileInfo()
            Dim tmplateList As New List(Of String)

            '*.tmp
            fs = dirinfo.GetFiles("*.tmp", IO.SearchOption.TopDirectoryOnly)
            If fs IsNot Nothing Then
                For Each f As System.IO.FileInfo In fs
                    If f IsNot Nothing Then
                        tmplateList.Add(f.Name)
                    End If
                Next
            End If

            'only return stuff if there's stuff to return
            If tmplateList.Count > 0 Then
                tmplateList.Sort()
                For iCnt = 0 To tmplateList.Count - 1
                    If tmplateList(iCnt).Trim <> "" Then
                        If iCnt <> (tmplateList.Count - 1) Then
                            sReply += tmplateList(iCnt).Trim + "*"
                        Else
                            sReply += tmplateList(iCnt).Trim
                        End If
                    End If
                Next
                Return True
            Else
                sReply = "No Files" & vbCrLf
            End If
        Else
            sReply = "Directory Does Not Exist" & vbCrLf
            Return False
        End If

    End Function

    '(Complete)Implemented
    Private Function GET_AudioList(ByRef sReply As String) As Boolean

        If MediaDir.EndsWith("\") = False Then
            MediaDir = MediaDir + "\"
        End If

        Dim dirinfo As New IO.DirectoryInfo(MediaDir + "Audio\")
        If IO.Directory.Exists(MediaDir + "Audio\") Then

            'Build the filter array
            Dim filters() As String = {"*.mp3", "*.wav"}
            Dim fs As System.IO.FileInfo()
            Dim filteredfilelist As New List(Of String)
            Dim filterstring As String

            'read each file into the list but filter it
            For Each filterstring In filters
                fs = dirinfo.GetFiles(filterstring, IO.SearchOption.TopDirectoryOnly)
                If fs IsNot Nothing Then
                    For Each f As System.IO.FileInfo In fs
                        If f IsNot Nothing Then
                            filteredfilelist.Add(f.Name)
                        End If
                    Next
                End If
            Next

            'only return stuff if there's some stuff to return
            If filteredfilelist.Count > 0 Then
                filteredfilelist.Sort()
                For iCnt = 0 To filteredfilelist.Count - 1
                    If filteredfilelist(iCnt).Trim <> "" Then

                        If iCnt <> (filteredfilelist.Count - 1) Then
                            sReply += filteredfilelist(iCnt).Trim + "*"
                        Else
                            sReply += filteredfilelist(iCnt).Trim
                        End If

                    End If
                Next
                Return True
            Else
                sReply = "No Files" & vbCrLf
            End If
        Else
            sReply = "Directory Does Not Exist" & vbCrLf
            Return False
        End If

    End Function

    '(Complete)Implemented
    Private Function GET_AudioPlayList(ByRef sReply As String) As Boolean

        If MediaDir.EndsWith("\") = False Then
            MediaDir = MediaDir + "\"
        End If

        Dim dirinfo As New IO.DirectoryInfo(MediaDir + "PlayLists\")
        If IO.Directory.Exists(MediaDir) Then

            'Build the filter array
            Dim filters() As String = {"*.plA"}
            Dim fs As System.IO.FileInfo()
            Dim filteredfilelist As New List(Of String)
            Dim filterstring As String

            'read each file into the list but filter it
            For Each filterstring In filters
                fs = dirinfo.GetFiles(filterstring, IO.SearchOption.TopDirectoryOnly)
                If fs IsNot Nothing Then
                    For Each f As System.IO.FileInfo In fs
                        If f IsNot Nothing Then
                            filteredfilelist.Add(f.Name)
                        End If
                    Next
                End If
            Next

            'only return stuff if there's some stuff to return
            If filteredfilelist.Count > 0 Then
                filteredfilelist.Sort()
                For iCnt = 0 To filteredfilelist.Count - 1
                    If filteredfilelist(iCnt).Trim <> "" Then
                        If iCnt <> (filteredfilelist.Count - 1) Then
                            sReply += filteredfilelist(iCnt).Trim + "*"
                        Else
                            sReply += filteredfilelist(iCnt).Trim
                        End If
                    End If
                Next
                Return True
            Else
                sReply = "No Files" & vbCrLf
            End If
        Else
            sReply = "Directory Does Not Exist" & vbCrLf
            Return False
        End If

    End Function

    '(Complete)Implemented
    Private Function GET_BugPlayList(ByRef sReply As String) As Boolean

        If MediaDir.EndsWith("\") = False Then
            MediaDir = MediaDir + "\"
        End If

        Dim dirinfo As New IO.DirectoryInfo(MediaDir + "PlayLists\")
        If IO.Directory.Exists(MediaDir) Then

            'Build the filter array
            Dim filters() As String = {"*.plB"}
            Dim fs As System.IO.FileInfo()
            Dim filteredfilelist As New List(Of String)
            Dim filterstring As String

            'read each file into the list but filter it
            For Each filterstring In filters
                fs = dirinfo.GetFiles(filterstring, IO.SearchOption.TopDirectoryOnly)
                If fs IsNot Nothing Then
                    For Each f As System.IO.FileInfo In fs
                        If f IsNot Nothing Then
                            filteredfilelist.Add(f.Name)
                        End If
                    Next
                End If
            Next

            'only return stuff if there's some stuff to return
            If filteredfilelist.Count > 0 Then
                filteredfilelist.Sort()
                For iCnt = 0 To filteredfilelist.Count - 1
                    If filteredfilelist(iCnt).Trim <> "" Then
                        If iCnt <> (filteredfilelist.Count - 1) Then
                            sReply += filteredfilelist(iCnt).Trim + "*"
                        Else
                            sReply += filteredfilelist(iCnt).Trim
                        End If
                    End If
                Next
                Return True
            Else
                sReply = "No Files" & vbCrLf
            End If
        Else
            sReply = "Directory Does Not Exist" & vbCrLf
            Return False
        End If

    End Function

    '(Complete)Implemented
    Private Function GET_VideoImagePlayList(ByRef sReply As String) As Boolean

        If MediaDir.EndsWith("\") = False Then
            MediaDir = MediaDir + "\"
        End If

        Dim dirinfo As New IO.DirectoryInfo(MediaDir + "PlayLists\")
        If IO.Directory.Exists(MediaDir) Then

            'Build the filter array
            Dim filters() As String = {"*.plV"}
            Dim fs As System.IO.FileInfo()
            Dim filteredfilelist As New List(Of String)
            Dim filterstring As String

            'read each file into the list but filter it
            For Each filterstring In filters
                fs = dirinfo.GetFiles(filterstring, IO.SearchOption.TopDirectoryOnly)
                If fs IsNot Nothing Then
                    For Each f As System.IO.FileInfo In fs
                        If f IsNot Nothing Then
                            filteredfilelist.Add(f.Name)
                        End If
                    Next
                End If
            Next

            'only return stuff if there's some stuff to return
            If filteredfilelist.Count > 0 Then
                filteredfilelist.Sort()
                For iCnt = 0 To filteredfilelist.Count - 1
                    If filteredfilelist(iCnt).Trim <> "" Then
                        If iCnt <> (filteredfilelist.Count - 1) Then
                            sReply += filteredfilelist(iCnt).Trim + "*"
                        Else
                            sReply += filteredfilelist(iCnt).Trim
                        End If
                    End If
                Next
                Return True
            Else
                sReply = "No Files" & vbCrLf
            End If
        Else
            sReply = "Directory Does Not Exist" & vbCrLf
            Return False
        End If

    End Function

    '(Complete)Implemented
    Private Function GET_CurrentVideoSources(ByRef sReply As String) As Boolean
        If glob_BlackmagicSetings IsNot Nothing Then
            If glob_BlackmagicSetings.Switcher_SelectedInput IsNot Nothing Then
                If glob_BlackmagicSetings.Switcher_SelectedInput.Trim <> "" Then
                    'glob_BlackmagicSetings.Switcher_SelectedInput Parse the value to find out which number input is active 
                    'or if the command is blk or clr
                    'create a number array to hold the Character Value to be sent back

                    Dim IA(5) As String
                    IA(0) = "D"
                    IA(1) = "D"
                    IA(2) = "D"
                    IA(3) = "D"
                    IA(4) = "E"
                    IA(5) = "E"

                    If (glob_BlackmagicSetings.Switcher_Input1_ShortDesc.Contains("Source") = False) And (glob_BlackmagicSetings.Switcher_Input1_ShortDesc.Trim = "") = False Then
                        IA(0) = "E"
                    End If

                    If (glob_BlackmagicSetings.Switcher_Input2_ShortDesc.Contains("Source") = False) And (glob_BlackmagicSetings.Switcher_Input2_ShortDesc.Trim = "") = False Then
                        IA(1) = "E"
                    End If

                    If (glob_BlackmagicSetings.Switcher_Input3_ShortDesc.Contains("Source") = False) And (glob_BlackmagicSetings.Switcher_Input3_ShortDesc.Trim = "") = False Then
                        IA(2) = "E"
                    End If

                    If (glob_BlackmagicSetings.Switcher_Input4_ShortDesc.Contains("Source") = False) And (glob_BlackmagicSetings.Switcher_Input4_ShortDesc.Trim = "") = False Then
                        IA(3) = "E"
                    End If


                    If glob_BlackmagicSetings.Switcher_SelectedInput = glob_BlackmagicSetings.Switcher_Input1 Then
                        IA(0) = "S"
                    ElseIf glob_BlackmagicSetings.Switcher_SelectedInput = glob_BlackmagicSetings.Switcher_Input2 Then
                        IA(1) = "S"
                    ElseIf glob_BlackmagicSetings.Switcher_SelectedInput = glob_BlackmagicSetings.Switcher_Input3 Then
                        IA(2) = "S"
                    ElseIf glob_BlackmagicSetings.Switcher_SelectedInput = glob_BlackmagicSetings.Switcher_Input4 Then
                        IA(3) = "S"
                    ElseIf glob_BlackmagicSetings.Switcher_SelectedInput.ToUpper = "BLK" Then
                        IA(4) = "S"
                    ElseIf glob_BlackmagicSetings.Switcher_SelectedInput.ToUpper = "CLR" Then
                        IA(5) = "S"
                    End If

                    sReply = IA(0) & IA(1) & IA(2) & IA(3) & IA(4) & IA(5) & vbCrLf
                    Return True
                Else
                    sReply = "ERROR: NullValue or Not Numeric" & vbCrLf
                    Return False
                End If
            Else
                sReply = "ERROR: NullValue" & vbCrLf
                Return False
            End If
        Else
            sReply = "ERROR: NullValue" & vbCrLf
            Return False
        End If
    End Function

#End Region

#Region "CMD"

    'Returns True when the resolved file path lies inside the given folder
    Private Function IsInsideFolder(ByVal sBaseDir As String, ByVal sFullFileName As String) As Boolean
        Try
            Dim sBase As String = IO.Path.GetFullPath(sBaseDir)
            If sBase.EndsWith(IO.Path.DirectorySeparatorChar.ToString) = False Then
                sBase += IO.Path.DirectorySeparatorChar
            End If
            Dim sFull As String = IO.Path.GetFullPath(sFullFileName)
            Return sFull.StartsWith(sBase, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function

    'Once byte String has been read into a string array we 
    Private Function ProcessPLAY_Video(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean

        'Build the string
        Dim i As Integer
        Dim EndofCMD As Integer
        Dim sCMD As String = ""

        EndofCMD = Array.LastIndexOf(bMsg, ETX)
        If EndofCMD < 0 Then
            Return False
        End If
        For i = 2 To EndofCMD - 1
            sCMD += Chr(bMsg(i))
        Next

        'We have the text without the before and after markers.
        If sCMD <> "" Then
            Dim sCMDSplit() As String = Split(sCMD, "*")
            If sCMDSplit Is Nothing Then Return False
            'Check For COnstraints
            If sCMDSplit.Length >= 7 Then

                If sCMDSplit(0) IsNot Nothing And _
                   sCMDSplit(1) IsNot Nothing And _
                   sCMDSplit(2) IsNot Nothing And _
                   sCMDSplit(3) IsNot Nothing And _
                   sCMDSplit(4) IsNot Nothing And _
                   sCMDSplit(5) IsNot Nothing And _
                   sCMDSplit(6) IsNot Nothing Then


                    Dim myCls As New clsRemoteClipOption

                    'Setup the media dir if necessary
                    If MediaDir.EndsWith("\") = False Then
                        MediaDir = MediaDir + "\"
                    End If

                    'Check element [1] to make sure it's a NUMBER  VALID in the correct range
                    Dim sFullFileName As String = MediaDir + sCMDSplit(0)
                    If IsInsideFolder(MediaDir, sFullFileName) = False OrElse IO.File.Exists(sFullFileName) = False Then
                        sReply = "File could not be found"
                        Return False
                    End If


                    Dim sAllowedExtentions() As String = {".avi", ".wmv", ".mpg", ".mov", ".mp4", ".bmp", ".jpg", ".png", ".mkv"}
                    Dim oFileInfo As New System.IO.FileInfo(sFullFileName)
                    Dim bFoundExtention As Boolean = False

                    For Each sExt As String In sAllowedExtentions
                        If sExt.ToUpper = oFileInfo.Extension.ToUpper Then
                            bFoundExtention = True
                            Exit For
                        End If
                    Next
                    If bFoundExtention = False Then
                        sReply = "Incorrect file extention for playing videos or images"
                        Return False
                    Else
                        myCls.FilePath = sFullFileName
                    End If


                    sFullFileName = Nothing

                    Dim iSurface As Integer = 0
                    If IsNumeric(sCMDSplit(1)) And (sCMDSplit(1).Trim = "-1") = False Then
                        iSurface = CType(sCMDSplit(1), Integer)
                    Else
                        If (sCMDSplit(1).Trim = "") = False Then
                            'Maybe SUrfacename
                            iSurface = glob_GetIndexFromName(sCMDSplit(1))
                        Else
                            'Surfaceindex is missing
                            sReply = "Surfaceindex is missing"
                            Return False
                        End If
                    End If
                    myCls.shTargetSurface = CType(iSurface, Int16).ToString
                    iSurface = 0

                    ''Check element ([2] to make sure it is either "BG" or "FG"
                    Dim sLayer As String = sCMDSplit(2)
                    If sLayer.ToUpper.Trim = "BG" Then
                        myCls.BGLayer = True
                    ElseIf sLayer.ToUpper.Trim = "FG" Then
                        myCls.BGLayer = False
                    Else
                        'Method will be to default to FG
                        sLayer = "FG"
                    End If
                    sLayer = Nothing

                    'Check element [3] to make sure it's a VALID TRANSITIONManager.DAT--> if not set it to Crossfade
                    If (sCMDSplit(3).ToUpper.Trim = "") = False Then
                        If glob_Transitions IsNot Nothing Then
                            If glob_Transitions.Count > 0 Then
                                Dim sEachTrans As String = ""
                                Dim bTransitionFound As Boolean = False
                                For Each sEachTrans In glob_Transitions
                                    If sEachTrans = sCMDSplit(3) Then
                                        bTransitionFound = True
                                        Exit For
                                    End If
                                Next
                                If bTransitionFound = True Then
                                    myCls.TransitionName = sCMDSplit(3).Trim
                                Else
                                    'Default
                                    myCls.TransitionName = "Crossfade"
                                End If
                            Else
                                myCls.TransitionName = "Crossfade"
                            End If
                        Else
                            myCls.TransitionName = "Crossfade"
                        End If
                    Else
                        myCls.TransitionName = "Crossfade"
                    End If

                    'Check element [4] to make sure it's a "T" or "F" ->set it to "F" else set it to "F"
                    If sCMDSplit(4).ToUpper.Trim = "T" Then
                        myCls.Looping = True
                    ElseIf sCMDSplit(4).ToUpper.Trim = "F" Then
                        myCls.Looping = False
                    Else
                        myCls.Looping = False
                    End If

                    'Check element [5] to make sure it's a "T" or "F" ->set it to "T" else set it to AutoClose "T"
                    If sCMDSplit(5).ToUpper.Trim = "T" Then
                        myCls.AutoClose = True
                    ElseIf sCMDSplit(5).ToUpper.Trim = "F" Then
                        myCls.AutoClose = False
                    Else
                        myCls.AutoClose = True
                    End If

                    'Check element [6] to make sure it's a "T" or "F" -> Set it to "t" else set it to Start = "T" 
                    If sCMDSplit(6).ToUpper.Trim = "T" Then
                        myCls.AutoStart = True
                    ElseIf sCMDSplit(6).ToUpper.Trim = "F" Then
                        myCls.AutoStart = False
                    Else
                        myCls.AutoStart = True
                    End If

                    'Let's do the extra credit and the Play the AUDIO ON FG or Background depending on the BG setting
                    myCls.AudioEnabled = True

                    'Check element [7] for the resize option
                    myCls.ResizeOption = 0
                    If sCMDSplit.Length >= 8 Then
                        If sCMDSplit(7) IsNot Nothing Then
                            Dim sRS As String = sCMDSplit(7).ToUpper.Trim
                            If sRS = "S" Then
                                myCls.ResizeOption = 0
                            ElseIf sRS = "Z" Then
                                myCls.ResizeOption = 7
                            ElseIf sRS = "C" Then
                                myCls.ResizeOption = 6
                            End If
                        Else
                            myCls.ResizeOption = 7
                        End If
                    Else
                        myCls.ResizeOption = 7
                    End If

                    sReply = "OK"
                    calldPlayVideoCommand(myCls)
                    Return True
                Else
                    sReply = "Required Element was NULL"
                    Return False
                End If
            Else
                sReply = "Required Element was Missing"
                Return False
            End If
        End If

    End Function

    Private Function ProcessPLAY_PRELOADED_VIDEO(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean

        'Build the string
        Dim i As Integer
        Dim EndofCMD As Integer
        Dim sCMD As String = ""

        EndofCMD = Array.LastIndexOf(bMsg, ETX)
        If EndofCMD < 0 Then
            Return False
        End If
        For i = 2 To EndofCMD
            sCMD += Chr(bMsg(i))
        Next

        'We have the text without the before and after markers.

        If sCMD <> "" Then
            Dim sCMDSplit() As String = Split(sCMD, "*")
            If sCMDSplit Is Nothing Then Return False
            'Check For COnstraints
            If sCMDSplit.Length >= 2 Then

                If sCMDSplit(0) IsNot Nothing And _
                    sCMDSplit(1) IsNot Nothing Then


                    Dim myCls As New clsRemoteClipOption

                    'Setup the media dir if necessary
                    If MediaDir.EndsWith("\") = False Then
                        MediaDir = MediaDir + "\"
                    End If

                    'Check element [1] to make sure it's a NUMBER  VALID in the correct range

                    Dim iSurface As Integer = 0
                    If IsNumeric(sCMDSplit(0)) And (sCMDSplit(0).Trim = "-1") = False Then
                        iSurface = CType(sCMDSplit(0), Integer)
                    Else
                        If (sCMDSplit(0).Trim = "") = False Then
                            'Maybe SUrfacename
                            iSurface = glob_GetIndexFromName(sCMDSplit(0))
                        Else
                            'Surfaceindex is missing
                            sReply = "Surfaceindex is missing"
                            Return False
                        End If
                    End If
                    myCls.shTargetSurface = CType(iSurface, Int16).ToString
                    iSurface = 0


                    ''Check element ([2] to make sure it is either "BG" or "FG"
                    Dim sLayer As String = sCMDSplit(1)
                    If sLayer.ToUpper.Trim = "BG" Then
                        myCls.BGLayer = True
                    ElseIf sLayer.ToUpper.Trim = "FG" Then
                        myCls.BGLayer = False
                    Else
                        'Method will be to default to FG
                        sLayer = "FG"
                    End If
                    sLayer = Nothing

                    sReply = "OK"
                    calldPlayPreLoadedVideoCommand(myCls)
                    Return True
                Else
                    sReply = "Required Element was NULL"
                    Return False
                End If
            Else
                sReply = "Required Element was Missing"
                Return False
            End If
        End If

    End Function

    Private Function ProcessPLAY_Bug(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean

        'Build the string
        Dim i As Integer
        Dim EndofCMD As Integer
        Dim sCMD As String = ""

        EndofCMD = Array.LastIndexOf(bMsg, ETX)
        If EndofCMD < 0 Then
            Return False
        End If
        For i = 2 To EndofCMD
            sCMD += Chr(bMsg(i))
        Next

        'We have the text without the before and after markers.

        If sCMD <> "" Then
            Dim sCMDSplit() As String = Split(sCMD, "*")
            If sCMDSplit.Length >= 3 Then

                If sCMDSplit(0) IsNot Nothing And _
                   sCMDSplit(1) IsNot Nothing And _
                   sCMDSplit(2) IsNot Nothing Then

                    Dim myCls As New clsRemoteClipOption

                    'Setup the media dir if necessary
                    If MediaDir.EndsWith("\") = False Then
                        MediaDir = MediaDir + "\"
                    End If

                    'Check element [1] to make sure it's a NUMBER  VALID in the correct range
                    Dim sFullFileName As String = MediaDir + "Templates\" + sCMDSplit(0)
                    If IsInsideFolder(MediaDir + "Templates\", sFullFileName) = False OrElse IO.File.Exists(sFullFileName) = False Then
                        sReply = "File could not be found"
                        Return False
                    End If

                    Dim oFileInfo As New System.IO.FileInfo(sFullFileName)
                    If oFileInfo.Extension.ToUpper <> ".TMP" Then
                        sReply = "Incorrect file extention for playing bugs"
                        Return False
                    Else
                        myCls.FilePath = sFullFileName
                    End If
                    sFullFileName = Nothing

                    Dim iSurface As Integer = 0
                    If IsNumeric(sCMDSplit(1)) And (sCMDSplit(1).Trim = "-1") = False Then
                        iSurface = CType(sCMDSplit(1), Integer)
                    Else
                        If (sCMDSplit(1).Trim = "") = False Then
                            'Maybe SUrfacename
                            iSurface = glob_GetIndexFromName(sCMDSplit(1))
                        Else
                            'Surfaceindex is missing
                            sReply = "Surfaceindex is missing"
                            Return False
                        End If
                    End If
                    myCls.shTargetSurface = CType(iSurface, Int16).ToString
                    iSurface = 0

                    'Check element [2] to make sure it's a VALID TRANSITIONManager.DAT--> if not set it to Crossfade
                    If (sCMDSplit(2).ToUpper.Trim = "") = False Then
                        If glob_Transitions IsNot Nothing Then
                            If glob_Transitions.Count > 0 Then
                                Dim sEachTrans As String = ""
                                Dim bTransitionFound As Boolean = False
                                For Each sEachTrans In glob_Transitions
                                    If sEachTrans = sCMDSplit(2) Then
                                        bTransitionFound = True
                                        Exit For
                                    End If
                                Next
                                If bTransitionFound = True Then
                                    myCls.TransitionName = sCMDSplit(2).Trim
                                Else
                                    'Default
                                    myCls.TransitionName = "Crossfade"
                                End If
                            Else
                                myCls.TransitionName = "Crossfade"
                            End If
                        Else
                            myCls.TransitionName = "Crossfade"
                        End If
                    Else
                        myCls.TransitionName = "Crossfade"
                    End If

                    'Check last optional element to see if it was passed
                    If sCMDSplit.Length > 3 Then
                        If sCMDSplit(3) <> "" Then
                            If String.IsNullOrEmpty(sCMDSplit(3)) = False Then
                                If sCMDSplit(3).Trim.ToUpper = "BG" Then
                                    'Background
                                    myCls.BGLayer = True

                                ElseIf sCMDSplit(3).Trim.ToUpper = "FG" Then
                                    'Foreground
                                    myCls.BGLayer = False

                                Else
                                    myCls.BGLayer = False
                                End If
                            Else
                                myCls.BGLayer = False
                            End If
                        Else
                            myCls.BGLayer = False
                        End If

                    Else
                        myCls.BGLayer = False
                    End If


                    myCls.AutoStart = True
                    sReply = "OK"
                    calldPlayBugCommand(myCls)
                    myCls = Nothing

                    Return True
                Else
                    sReply = "Required Element was NULL"
                    Return False
                End If
            Else
                sReply = "Required Element was Missing"
                Return False
            End If

        End If

    End Function

    Private Function ProcessPLAY_Audio(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean

        'Build the string
        Dim i As Integer
        Dim EndofCMD As Integer
        Dim sCMD As String = ""

        EndofCMD = Array.LastIndexOf(bMsg, ETX)
        If EndofCMD < 0 Then
            Return False
        End If
        For i = 2 To EndofCMD - 1
            sCMD += Chr(bMsg(i))
        Next

        'We have the text without the before and after markers.

        If sCMD <> "" Then
            Dim sCMDSplit() As String = Split(sCMD.ToUpper, "*")
            'Check For COnstraints
            If sCMDSplit.Length >= 3 Then

                If sCMDSplit(0) IsNot Nothing And _
                   sCMDSplit(1) IsNot Nothing And _
                   sCMDSplit(2) IsNot Nothing Then

                    Dim myCls As New clsRemoteClipOption

                    'Setup the media dir if necessary
                    If MediaDir.EndsWith("\") = False Then
                        MediaDir = MediaDir + "\"
                    End If

                    'Check element [1] to make sure it's a NUMBER  VALID in the correct range
                    Dim sFullFileName As String = MediaDir + "Audio\" + sCMDSplit(0)
                    If IsInsideFolder(MediaDir + "Audio\", sFullFileName) = False OrElse IO.File.Exists(sFullFileName) = False Then
                        sReply = "File could not be found"
                        Return False
                    End If

                    Dim sAllowedExtentions() As String = {".mp3", ".wav"}
                    Dim oFileInfo As New System.IO.FileInfo(sFullFileName)
                    Dim bFoundExtention As Boolean = False
                    For Each sExt As String In sAllowedExtentions
                        If sExt.ToUpper = oFileInfo.Extension.ToUpper Then
                            bFoundExtention = True
                            Exit For
                        End If
                    Next
                    If bFoundExtention = False Then
                        sReply = "Incorrect file extention for playing videos or images"
                        Return False
                    Else
                        myCls.FilePath = sFullFileName
                    End If


                    sFullFileName = Nothing

                    'Check element [1] for the fade flag


                    If sCMDSplit(1).ToUpper.Trim = "T" Then
                        myCls.TransitionName = "T"
                    ElseIf sCMDSplit(1).ToUpper.Trim = "F" Then
                        myCls.TransitionName = "F"
                    Else
                        sReply = "Fade should be 'T' or 'F'"
                        Return False
                    End If

                    If sCMDSplit(2).ToUpper.Trim = "T" Then
                        myCls.Looping = True
                    ElseIf sCMDSplit(2).ToUpper.Trim = "F" Then
                        myCls.Looping = False
                    Else
                        sReply = "Loop should be 'T' or 'F'"
                        Return False
                    End If

                    sReply = "OK"
                    calldPlayAudioCommand(myCls)
                    myCls = Nothing
                    Return True
                Else
                    sReply = "Required Element was NULL"
                    Return False
                End If
            Else
                sReply = "Required Element was Missing"
                Return False
            End If
        End If
    End Function

    Private Function ProcessPLAY_VideoPlaylist(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean

        'Build the string
        Dim i As Integer
        Dim EndofCMD As Integer
        Dim sCMD As String = ""

        EndofCMD = Array.LastIndexOf(bMsg, ETX)
        If EndofCMD < 0 Then
            Return False
        End If
        For i = 2 To EndofCMD
            sCMD += Chr(bMsg(i))
        Next

        'We have the text without the before and after markers.

        If sCMD <> "" Then
            Dim sCMDSplit() As String = Split(sCMD, "*")
            'Check For COnstraints
            If sCMDSplit.Length >= 3 Then

                If sCMDSplit(0) IsNot Nothing And _
                   sCMDSplit(1) IsNot Nothing And _
                   sCMDSplit(2) IsNot Nothing Then

                    Dim myCls As New clsRemoteClipOption

                    'Setup the media dir if necessary
                    If MediaDir.EndsWith("\") = False Then
                        MediaDir = MediaDir + "\"
                    End If

                    'Check element [1] to make sure it's a NUMBER  VALID in the correct range
                    Dim sFullFileName As String = MediaDir + "PlayLists\" + sCMDSplit(0)
                    If IsInsideFolder(MediaDir + "PlayLists\", sFullFileName) = False OrElse IO.File.Exists(sFullFileName) = False Then
                        sReply = "File could not be found"
                        Return False
                    End If

                    Dim sAllowedExtentions() As String = {".plV"}
                    Dim oFileInfo As New System.IO.FileInfo(sFullFileName)
                    Dim bFoundExtention As Boolean = False

                    For Each sExt As String In sAllowedExtentions
                        If sExt.ToUpper = oFileInfo.Extension.ToUpper Then
                            bFoundExtention = True
                            Exit For
                        End If
                    Next
                    If bFoundExtention = False Then
                        sReply = "Incorrect file extention for playing videos or images"
                        Return False
                    Else
                        myCls.FilePath = sFullFileName
                    End If


                    sFullFileName = Nothing

                    ''Check element [1] to make sure it's a NUMBER -YES

                    Dim iSurface As Integer = 0
                    If IsNumeric(sCMDSplit(1)) And (sCMDSplit(1).Trim = "-1") = False Then
                        iSurface = CType(sCMDSplit(1), Integer)
                    Else
                        If (sCMDSplit(1).Trim = "") = False Then
                            'Maybe SUrfacename
                            iSurface = glob_GetIndexFromName(sCMDSplit(1))
                        Else
                            'Surfaceindex is missing
                            sReply = "Surfaceindex is missing"
                            Return False
                        End If
                    End If
                    myCls.shTargetSurface = CType(iSurface, Int16).ToString
                    iSurface = 0

                    'Check element [2] to make sure it is either "BG" or "FG"
                    Dim sLayer As String = sCMDSplit(2)
                    If sLayer.ToUpper.Trim = "BG" Then
                        myCls.BGLayer = True
                    ElseIf sLayer.ToUpper.Trim = "FG" Then
                        myCls.BGLayer = False
                    Else
                        'Method will be to default to FG
                        sLayer = "FG"
                    End If
                    sLayer = Nothing

                    'Check element [3] for the transition--> if not set it to Crossfade
                    If sCMDSplit.Length >= 4 Then
                        If sCMDSplit(3) IsNot Nothing Then
                            If sCMDSplit(3).Trim <> "" Then
                                myCls.TransitionName = sCMDSplit(3).Trim
                            Else
                                myCls.TransitionName = "CrossFade" 'Default to crossfade
                            End If
                        Else
                            myCls.TransitionName = "CrossFade" 'Default to crossfade
                        End If
                    End If


                    'Check element [4] to make sure it's a "T" or "F" ->set it to "F" else set it to "F"
                    If sCMDSplit.Length >= 5 Then
                        If sCMDSplit(4) IsNot Nothing Then
                            If sCMDSplit(4).Trim <> "" Then
                                If sCMDSplit(4).Trim.ToUpper = "T" Then
                                    myCls.Looping = True
                                ElseIf sCMDSplit(4).Trim.ToUpper = "F" Then
                                    myCls.Looping = False
                                Else
                                    myCls.Looping = False
                                End If
                            Else
                                myCls.Looping = False
                            End If
                        Else
                            myCls.Looping = False
                        End If
                    End If

                    'Check element [5] to make sure it's a "S" or "Z" or "C"
                    If sCMDSplit.Length >= 6 Then
                        If sCMDSplit(5) IsNot Nothing Then
                            If sCMDSplit(5).Trim <> "" Then
                                If sCMDSplit(5).Trim.ToUpper = "S" Then
                                    myCls.ResizeOption = 0
                                ElseIf sCMDSplit(5).Trim.ToUpper = "Z" Then
                                    myCls.ResizeOption = 7
                                ElseIf sCMDSplit(5).Trim.ToUpper = "C" Then
                                    myCls.ResizeOption = 6
                                Else
                                    myCls.ResizeOption = 0
                                End If
                            Else
                                myCls.ResizeOption = 0
                            End If
                        Else
                            myCls.ResizeOption = 0
                        End If
                    End If

                    sReply = "OK"
                    call_dPlayVideoPlaylistCommand(myCls)
                    myCls = Nothing
                    Return True

                Else
                    sReply = "Required Element was NULL"
                    Return False
                End If
            Else
                sReply = "Required Element was Missing"
                Return False
            End If
        End If

    End Function

    Private Function ProcessPLAY_BugPlaylist(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean

        'Build the string
        Dim i As Integer
        Dim EndofCMD As Integer
        Dim sCMD As String = ""

        EndofCMD = Array.LastIndexOf(bMsg, ETX)
        If EndofCMD < 0 Then
            Return False
        End If
        For i = 2 To EndofCMD
            sCMD += Chr(bMsg(i))
        Next

        'We have the text without the before and after markers.

        If sCMD <> "" Then
            Dim sCMDSplit() As String = Split(sCMD, "*")
            'Check For COnstraints
            If sCMDSplit.Length >= 2 Then

                If sCMDSplit(0) IsNot Nothing And _
                       sCMDSplit(1) IsNot Nothing Then

                    Dim myCls As New clsRemoteClipOption

                    'Setup the media dir if necessary
                    If MediaDir.EndsWith("\") = False Then
                        MediaDir = MediaDir + "\"
                    End If

                    'Check element [1] to make sure it's a NUMBER  VALID in the correct range
                    Dim sFullFileName As String = MediaDir + "PlayLists\" + sCMDSplit(0)
                    If IsInsideFolder(MediaDir + "PlayLists\", sFullFileName) = False OrElse IO.File.Exists(sFullFileName) = False Then
                        sReply = "File could not be found"
                        Return False
                    End If

                    Dim sAllowedExtentions() As String = {".plB"}
                    Dim oFileInfo As New System.IO.FileInfo(sFullFileName)
                    Dim bFoundExtention As Boolean = False

                    For Each sExt As String In sAllowedExtentions
                        If sExt.ToUpper = oFileInfo.Extension.ToUpper Then
                            bFoundExtention = True
                            Exit For
                        End If
                    Next
                    If bFoundExtention = False Then
                        sReply = "Incorrect file extention for playing Bug Playlist"
                        Return False
                    Else
                        myCls.FilePath = sFullFileName
                    End If
                    sFullFileName = Nothing

                    ''Check element [1] to make sure it's a NUMBER -YES

                    Dim iSurface As Integer = 0
                    If IsNumeric(sCMDSplit(1)) And (sCMDSplit(1).Trim = "-1") = False Then
                        iSurface = CType(sCMDSplit(1), Integer)
                    Else
                        If (sCMDSplit(1).Trim = "") = False Then
                            'Maybe SUrfacename
                            iSurface = glob_GetIndexFromName(sCMDSplit(1))
                        Else
                            'Surfaceindex is missing
                            sReply = "Surfaceindex is missing"
                            Return False
                        End If
                    End If
                    myCls.shTargetSurface = CType(iSurface, Int16).ToString
                    iSurface = 0

                    'Check element [2] for the transition--> if not set it to Crossfade
                    If sCMDSplit.Length >= 3 Then
                        If sCMDSplit(2) IsNot Nothing Then
                            If sCMDSplit(2).Trim <> "" Then
                                myCls.TransitionName = sCMDSplit(2).Trim
                            Else
                                myCls.TransitionName = "CrossFade" 'Default to crossfade
                            End If
                        Else
                            myCls.TransitionName = "CrossFade" 'Default to crossfade
                        End If
                    Else
                        myCls.TransitionName = "CrossFade" 'Default to crossfade
                    End If

                    'Check element [3] to make sure it's a "T" or "F" ->set it to "F" else set it to "F"
                    If sCMDSplit.Length >= 4 Then
                        If sCMDSplit(3) IsNot Nothing Then
                            If sCMDSplit(3).Trim <> "" Then
                                If sCMDSplit(3).Trim.ToUpper = "T" Then
                                    myCls.Looping = True
                                ElseIf sCMDSplit(3).Trim.ToUpper = "F" Then
                                    myCls.Looping = False
                                Else
                                    myCls.Looping = False
                                End If
                            Else
                                myCls.Looping = False
                            End If
                        Else
                            myCls.Looping = False
                        End If
                    Else
                        myCls.Looping = False
                    End If

                    'Check element [4] to make sure it is either "BG" or "FG"
                    If sCMDSplit.Length > 4 Then
                        If sCMDSplit(4) <> Nothing Then
                            If String.IsNullOrEmpty(sCMDSplit(4)) = False Then
                                If sCMDSplit(4).Trim.ToUpper = "BG" Then
                                    'Background
                                    myCls.BGLayer = True

                                ElseIf sCMDSplit(4).Trim.ToUpper = "FG" Then
                                    'Foreground
                                    myCls.BGLayer = False

                                Else
                                    myCls.BGLayer = False
                                End If
                            Else
                                myCls.BGLayer = False
                            End If
                        Else
                            myCls.BGLayer = False
                        End If
                    Else
                        myCls.BGLayer = False
                    End If
                    sReply = "OK"
                    call_dPlayBugPlaylistCommand(myCls)
                    myCls = Nothing
                    Return True
                Else
                    sReply = "Required Element was NULL"
                    Return False
                End If
            Else
                sReply = "Required Element was Missing"
                Return False
            End If
        End If

    End Function

    Private Function ProcessPLAY_AudioPlaylist(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean

        'Build the string
        Dim i As Integer
        Dim EndofCMD As Integer
        Dim sCMD As String = ""

        EndofCMD = Array.LastIndexOf(bMsg, ETX)
        If EndofCMD < 0 Then
            Return False
        End If
        For i = 2 To EndofCMD
            sCMD += Chr(bMsg(i))
        Next

        'We have the text without the before and after markers.

        If sCMD <> "" Then
            Dim sCMDSplit() As String = Split(sCMD.ToUpper, "*")
            'Check For COnstraints
            If sCMDSplit.Length >= 2 Then

                If sCMDSplit(0) IsNot Nothing And _
                       sCMDSplit(1) IsNot Nothing Then

                    Dim myCls As New clsRemoteClipOption

                    'Setup the media dir if necessary
                    If MediaDir.EndsWith("\") = False Then
                        MediaDir = MediaDir + "\"
                    End If

                    'Check element [1] to make sure it's a NUMBER  VALID in the correct range
                    Dim sFullFileName As String = MediaDir + "PlayLists\" + sCMDSplit(0)
                    If IsInsideFolder(MediaDir + "PlayLists\", sFullFileName) = False OrElse IO.File.Exists(sFullFileName) = False Then
                        sReply = "File could not be found"
                        Return False
                    End If

                    Dim sAllowedExtentions() As String = {".plA"}
                    Dim oFileInfo As New System.IO.FileInfo(sFullFileName)
                    Dim bFoundExtention As Boolean = False

                    For Each sExt As String In sAllowedExtentions
                        If sExt.ToUpper = oFileInfo.Extension.ToUpper Then
                            bFoundExtention = True
                            Exit For
                        End If
                    Next
                    If bFoundExtention = False Then
                        sReply = "Incorrect file extention for playing Bug Playlist"
                        Return False
                    Else
                        myCls.FilePath = sFullFileName
                    End If
                    sFullFileName = Nothing

                    'Check element [1] for the looping flag
                    If (sCMDSplit(1).Trim = "") = False Then
                        If sCMDSplit(1).Trim.ToUpper = "T" Then
                            myCls.Looping = True
                        ElseIf sCMDSplit(1).Trim.ToUpper = "F" Then
                            myCls.Looping = False
                        Else
                            myCls.Looping = False
                        End If
                    Else
                        myCls.Looping = False
                    End If

                    sReply = "OK"
                    call_dPlayAudioPlaylistCommand(myCls)
                    myCls = Nothing
                    Return True
                Else
                    sReply = "Required Element was NULL"
                    Return False
                End If
            Else
                sReply = "Required Element was Missing"
                Return False
            End If
        End If

    End Function

    Private Function ProcessPLAY_SynchMasterPlaylist(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean

        'Build the string
        Dim i As Integer
        Dim EndofCMD As Integer
        Dim sCMD As String = ""

        EndofCMD = Array.LastIndexOf(bMsg, ETX)
        If EndofCMD < 0 Then
            Return False
        End If
        For i = 2 To EndofCMD - 1
            sCMD += Chr(bMsg(i))
        Next

        'We have the text without the before and after markers.

        If sCMD <> "" Then
            Dim sCMDSplit() As String = Split(sCMD.ToUpper, "*")
            'Check For COnstraints
            If sCMDSplit.Length >= 3 Then

                If sCMDSplit(0) IsNot Nothing And _
                       sCMDSplit(1) IsNot Nothing And _
                       sCMDSplit(2) IsNot Nothing Then

                    Dim myCls As New clsRemoteClipOption

                    'Setup the media dir if necessary
                    If MediaDir.EndsWith("\") = False Then
                        MediaDir = MediaDir + "\"
                    End If

                    'Check element [1] to make sure it's a NUMBER  VALID in the correct range
                    If IsNumeric(sCMDSplit(1)) Then
                        myCls.shTargetSurface = sCMDSplit(1)
                    Else
                        sReply = "ERROR"
                        Return False
                    End If

                    'Check element [2] to make sure it's a NUMBER (start index)
                    If IsNumeric(sCMDSplit(2)) Then
                        myCls.TargetVariable = sCMDSplit(2)
                    Else
                        sReply = "ERROR"
                        Return False
                    End If

                    sReply = "OK"
                    call_dPlay_MasterPlayListSync(myCls)
                    myCls = Nothing
                    Return True
                Else
                    sReply = "Required Element was NULL"
                    Return False
                End If
            Else
                sReply = "Required Element was Missing"
                Return False
            End If
        End If

    End Function

    Private Function ProcessSTOP_ALL(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean

        'Build the string
        Dim i As Integer
        Dim EndofCMD As Integer
        Dim sCMD As String = ""

        EndofCMD = Array.LastIndexOf(bMsg, ETX)
        If EndofCMD < 0 Then
            Return False
        End If
        For i = 2 To EndofCMD
            sCMD += Chr(bMsg(i))
        Next

        'We have the text without the before and after markers.

        If sCMD <> "" Then
            Dim sCMDSplit() As String = Split(sCMD.ToUpper, "*")
            'Check For COnstraints
            If sCMDSplit.Length >= 1 Then

                If sCMDSplit(0) IsNot Nothing Then

                    Dim myCls As New clsRemoteClipOption

                    'Check element [1] to make sure it's a NUMBER  VALID in the correct range
                    Dim iSurface As Integer = 0
                    If IsNumeric(sCMDSplit(1)) And (sCMDSplit(1).Trim = "-1") = False Then
                        iSurface = CType(sCMDSplit(1), Integer)
                    Else
                        If (sCMDSplit(1).Trim = "") = False Then
                            'Maybe SUrfacename
                            iSurface = glob_GetIndexFromName(sCMDSplit(1))
                        Else
                            'Surfaceindex is missing
                            sReply = "Surfaceindex is missing"
                            Return False
                        End If
                    End If
                    myCls.shTargetSurface = CType(iSurface, Int16).ToString
                    iSurface = 0


                    sReply = "OK"
                    calldStopVideoCommand(myCls)
                    myCls = Nothing
                    Return True
                Else
                    sReply = "Required Element was NULL"
                    Return False
                End If
            Else
                sReply = "Required Element was Missing"
                Return False
            End If
        End If

    End Function

    Private Function ProcessSTOP_Videos(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean

        'Build the string
        Dim i As Integer
        Dim EndofCMD As Integer
        Dim sCMD As String = ""

        EndofCMD = Array.LastIndexOf(bMsg, ETX)
        If EndofCMD < 0 Then
            Return False
        End If
        For i = 2 To EndofCMD - 1
            sCMD += Chr(bMsg(i))
        Next

        'We have the text without the before and after markers.

        If sCMD <> "" Then
            Dim sCMDSplit() As String = Split(sCMD.ToUpper, "*")
            'Check For COnstraints
            If sCMDSplit.Length >= 2 Then

                If sCMDSplit(0) IsNot Nothing Then

                    Dim myCls As New clsRemoteClipOption

                    'Check element [0] to make sure it's a NUMBER  VALID in the correct range
                    Dim iSurface As Integer = 0
                    If IsNumeric(sCMDSplit(0)) And (sCMDSplit(0).Trim = "-1") = False Then
                        iSurface = CType(sCMDSplit(0), Integer)
                    Else
                        If (sCMDSplit(0).Trim = "") = False Then
                            'Maybe SUrfacename
                            iSurface = glob_GetIndexFromName(sCMDSplit(0))
                        Else
                            'Surfaceindex is missing
                            sReply = "Surfaceindex is missing"
                            Return False
                        End If
                    End If
                    myCls.shTargetSurface = CType(iSurface, Int16).ToString
                    iSurface = 0

                    ''Check element ([1] to make sure it is either "BG" or "FG"
                    Dim sLayer As String = sCMDSplit(1)
                    If sLayer.ToUpper.Trim = "BG" Then
                        myCls.BGLayer = True
                    ElseIf sLayer.ToUpper.Trim = "FG" Then
                        myCls.BGLayer = False
                    Else
                        sReply = "Layer should be 'FG' or 'BG'"
                        Return False
                    End If
                    sLayer = Nothing

                    sReply = "OK"
                    calldStopVideoCommand(myCls)
                    myCls = Nothing
                    Return True
                Else
                    sReply = "Required Element was NULL"
                    Return False
                End If
            Else
                sReply = "Required Element was Missing"
                Return False
            End If


        End If

    End Function

    Private Function ProcessSTOP_Bugs(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean

        'Build the string
        Dim i As Integer
        Dim EndofCMD As Integer
        Dim sCMD As String = ""

        EndofCMD = Array.LastIndexOf(bMsg, ETX)
        If EndofCMD < 0 Then
            Return False
        End If
        For i = 2 To EndofCMD - 1
            sCMD += Chr(bMsg(i))
        Next

        'We have the text without the before and after markers.

        If sCMD <> "" Then
            Dim sCMDSplit() As String = Split(sCMD.ToUpper, "*")
            'Check For COnstraints
            If sCMDSplit.Length >= 1 Then

                If sCMDSplit(0) IsNot Nothing Then

                    Dim myCls As New clsRemoteClipOption

                    'Check element [0] to make sure it's a NUMBER  VALID in the correct range
                    Dim iSurface As Integer = 0
                    If IsNumeric(sCMDSplit(0)) And (sCMDSplit(0).Trim = "-1") = False Then
                        iSurface = CType(sCMDSplit(0), Integer)
                    Else
                        If (sCMDSplit(0).Trim = "") = False Then
                            'Maybe SUrfacename
                            iSurface = glob_GetIndexFromName(sCMDSplit(0))
                        Else
                            'Surfaceindex is missing
                            sReply = "Surfaceindex is missing"
                            Return False
                        End If
                    End If
                    myCls.shTargetSurface = CType(iSurface, Int16).ToString
                    iSurface = 0

                    ''Check element ([1] to make sure it is either "BG" or "FG"
                    Dim sLayer As String = "FG"
                    If sCMDSplit.Length >= 2 Then sLayer = sCMDSplit(1)
                    If sLayer.ToUpper.Trim = "BG" Then
                        myCls.BGLayer = True
                    ElseIf sLayer.ToUpper.Trim = "FG" Then
                        myCls.BGLayer = False
                    Else
                        sReply = "Layer should be 'FG' or 'BG'"
                        Return False
                    End If
                    sLayer = Nothing

                    sReply = "OK"
                    calldStopBugCommand(myCls)
                    myCls = Nothing
                    Return True
                Else
                    sReply = "Required Element was NULL"
                    Return False
                End If
            Else
                sReply = "Required Element was Missing"
                Return False
            End If


        End If

    End Function

    Private Function ProcessSTOP_Audio(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean

        'Build the string
        Dim EndofCMD As Integer
        Dim sCMD As String = ""

        EndofCMD = Array.LastIndexOf(bMsg, ETX)
        If EndofCMD < 0 Then
            Return False
        End If

        sReply = "OK"
        calldStopAudioCommand()
        Return True

    End Function

    Private Function ProcessSET_Variable(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean

        'Build the string
        Dim i As Integer
        Dim EndofCMD As Integer
        Dim sCMD As String = ""

        EndofCMD = Array.LastIndexOf(bMsg, ETX)
        If EndofCMD < 0 Then
            Return False
        End If
        For i = 2 To EndofCMD
            sCMD += Chr(bMsg(i))
        Next

        'We have the text without the before and after markers.

        If sCMD <> "" Then
            Dim sCMDSplit() As String = Split(sCMD, "*")
            'Check For COnstraints
            If sCMDSplit.Length >= 3 Then

                If sCMDSplit(0) IsNot Nothing And _
                   sCMDSplit(1) IsNot Nothing And _
                   sCMDSplit(2) IsNot Nothing Then

                    Dim myCls As New clsRemoteClipOption

                    'Check element [0] to make sure it's a NUMBER
                    If IsNumeric(sCMDSplit(0)) Then
                        myCls.TargetVariable = sCMDSplit(0).Trim.ToUpper
                    Else
                        sReply = "Variable passed is NOT numeric"
                        LOG.AddMSG("ProcessSetVariable->Destination variable was not numeric", True)
                        Return False
                    End If

                    'Element [1] is the value
                    myCls.VariableValue = sCMDSplit(1).Trim

                    'Element [2] is the description
                    myCls.VariableDescription = sCMDSplit(2).Trim

                    sReply = "OK"
                    calldSetVBLCommand(myCls)
                    Return True
                Else
                    sReply = "Required Element was NULL"
                    Return False
                End If
            Else
                sReply = "Required Element was Missing"
                Return False
            End If
        End If


    End Function

    Private Function ProcessSET_SelectedPlayer(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean

        'Build the string
        Dim i As Integer
        Dim EndofCMD As Integer
        Dim sCMD As String = ""

        EndofCMD = Array.LastIndexOf(bMsg, ETX)
        If EndofCMD < 0 Then
            Return False
        End If
        For i = 2 To EndofCMD
            sCMD += Chr(bMsg(i))
        Next

        'We have the text without the before and after markers.

        If sCMD <> "" Then
            Dim sCMDSplit() As String = Split(sCMD, "*")
            'Check For COnstraints
            If sCMDSplit.Length >= 2 Then

                If sCMDSplit(0) IsNot Nothing And _
                   sCMDSplit(1) IsNot Nothing Then

                    Dim myCls As New clsRemoteClipOption

                    'Check element [0] to make sure it's either "H" or "G"
                    If String.IsNullOrEmpty(sCMDSplit(0)) = False Then
                        If sCMDSplit(0).Trim.ToUpper = "H" Then
                            myCls.HeadShotTeam = "H"
                        ElseIf sCMDSplit(0).Trim.ToUpper = "G" Then
                            myCls.HeadShotTeam = "G"
                        Else
                            sReply = "TeamName must not be H or G"
                            Return False
                        End If
                    Else
                        sReply = "TeamName must not be NULL"
                        Return False
                    End If


                    'Check element [1] to make sure it's is not ""
                    If String.IsNullOrEmpty(sCMDSplit(1)) = False Then
                        myCls.HeadShotName = sCMDSplit(1).Trim
                    Else
                        sReply = "PlayerName must not be NULL"
                        Return False
                    End If


                    sReply = "OK"
                    calledSetStatsPlayerCommand(myCls)
                    Return True
                Else
                    sReply = "Required Element was NULL"
                    Return False
                End If
            Else
                sReply = "Required Element was Missing"
                Return False
            End If
        End If


    End Function

    Private Function ProcessSET_Hotkey(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean

        'Build the string
        Dim EndofCMD As Integer
        Dim sCMD As String = ""

        EndofCMD = Array.LastIndexOf(bMsg, ETX)
        If EndofCMD < 0 Then
            sReply = "ERROR"
            Return False
        End If

        Dim ch As Char = "!"
        Dim bConvError As Boolean = False
        If bMsg.Length > 2 Then
            Try
                ch = Chr(bMsg(2))
            Catch ex2 As Exception
                bConvError = True
            End Try
        Else
            sReply = "ERROR"
            Return False
        End If

        If (bConvError = False) And (ch <> "!") And (ch.ToString = "") = False Then

            Dim myCls As New clsRemoteClipOption

            'Check if character was not null and was in allowed characters
            myCls.Hotkey = ch.ToString.Trim.ToUpper


            sReply = "OK"
            calledSetHotkeyCommand(myCls)
            Return True
        End If

        sReply = "ERROR"
        Return False

    End Function

    Private Function ProcessSET_ToggleLiveVideo(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean

        'Build the string
        Dim i As Integer
        Dim EndofCMD As Integer
        Dim sCMD As String = ""

        EndofCMD = Array.LastIndexOf(bMsg, ETX)
        If EndofCMD < 0 Then
            Return False
        End If
        For i = 2 To EndofCMD - 1
            sCMD += Chr(bMsg(i))
        Next

        If sCMD <> "" Then

            Dim myCls As New clsRemoteClipOption

            'Check element [0] to make sure it's a NUMBER  VALID in the correct range
            Dim iSurface As Integer = 0
            If IsNumeric(sCMD) And (sCMD.Trim = "-1") = False Then
                iSurface = CType(sCMD, Integer)
            Else
                If (sCMD.Trim = "") = False Then
                    'Maybe SUrfacename
                    iSurface = glob_GetIndexFromName(sCMD)
                Else
                    'Surfaceindex is missing
                    sReply = "Surfaceindex is missing"
                    Return False
                End If
            End If
            myCls.shTargetSurface = CType(iSurface, Int16).ToString
            iSurface = 0

            sReply = "OK"
            calldSetLiveVideoCommand(myCls)
            Return True

        End If


        Return False

    End Function

    Private Function ProcessSET_SwitcherInput(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean

        'Build the string
        Dim i As Integer
        Dim EndofCMD As Integer
        Dim sCMD As String = ""

        EndofCMD = Array.LastIndexOf(bMsg, ETX)
        If EndofCMD < 0 Then
            Return False
        End If
        For i = 2 To EndofCMD - 1
            sCMD += Chr(bMsg(i))
        Next

        'We have the text without the before and after markers.

        'split accordign to the *
        Dim sInput As String = ""
        Dim sTrans As String = ""
        Dim curparts As String() = Nothing

        'if the delimiter is there
        If (sCMD.Contains("*")) Then
            'split it
            curparts = sCMD.Split(New [Char]() {"*"c})

            'we need two
            If curparts.Length = 2 Then


                'grab the input
                sInput = curparts(0).Trim
                sTrans = curparts(1).Trim

                'should both be numbers
                If IsNumeric(sInput) And IsNumeric(sTrans) Then

                    'cool. setup the command
                    Dim myCls As New clsRemoteClipOption
                    Select Case sTrans
                        Case "1"
                            myCls.TransitionName = "Cut"
                        Case "2"
                            myCls.TransitionName = "Crossfade"
                        Case "3"
                            myCls.TransitionName = "Wipe_Up"
                        Case "4"
                            myCls.TransitionName = "Wipe_Right"
                        Case "5"
                            myCls.TransitionName = "Wipe_Down"
                        Case "6"
                            myCls.TransitionName = "Wipe_Left"
                    End Select

                    Dim iInputNumb As Integer = 0
                    Dim bPositionConversionError As Boolean = False
                    Try
                        iInputNumb = CInt(sInput)
                    Catch ex As Exception
                        bPositionConversionError = True
                    End Try

                    If (bPositionConversionError) Or (iInputNumb > 6) Or (iInputNumb < 1) Then
                        sReply = "ERROR:Not Numeric or out of range"
                        Return False
                    End If

                    myCls.shTargetSurface = CType(iInputNumb, Int16).ToString
                    sReply = "OK"
                    calldSetSwitcherInput(myCls)

                    Return True

                End If

            End If

        Else
            'search with no delimiter
            If IsNumeric(sCMD) Then
                Dim myCls As New clsRemoteClipOption

                Dim iInputNumb As Integer = 0
                Dim bPositionConversionError As Boolean = False
                Try
                    iInputNumb = CInt(sCMD)
                Catch ex As Exception
                    bPositionConversionError = True
                End Try

                If (bPositionConversionError) Or (iInputNumb > 6) Or (iInputNumb < 1) Then
                    sReply = "ERROR:Not Numeric or out of range"
                    Return False
                End If

                myCls.shTargetSurface = CType(iInputNumb, Int16).ToString
                myCls.TransitionName = "Cut"
                sReply = "OK"
                calldSetSwitcherInput(myCls)

                Return True
            End If

        End If

        Return False

    End Function

    Private Function ProcessSET_BrightnessMode(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean

        'Build the string
        Dim i As Integer
        Dim EndofCMD As Integer
        Dim sCMD As String = ""

        EndofCMD = Array.LastIndexOf(bMsg, ETX)
        If EndofCMD < 0 Then
            Return False
        End If
        For i = 2 To EndofCMD - 1
            sCMD += Chr(bMsg(i))
        Next

        sCMD = sCMD.Trim
        If (sCMD = "") = False Then
            'check if numeric

            If IsNumeric(sCMD) Then
                'The command is either 1, 2 , 3
                Dim myCls As New clsRemoteClipOption

                Select Case sCMD
                    Case "1"
                        myCls.BrightnessMode = clsRemoteClipOption.BrightnessModes._Daytime
                        sReply = "OK"
                    Case "2"
                        myCls.BrightnessMode = clsRemoteClipOption.BrightnessModes._NightTime
                        sReply = "OK"
                    Case "3"
                        myCls.BrightnessMode = clsRemoteClipOption.BrightnessModes._BlackOut
                        sReply = "OK"
                    Case Else
                        myCls.BrightnessMode = clsRemoteClipOption.BrightnessModes._NONE
                        sReply = "ERROR"
                End Select

                If sReply = "OK" Then
                    calldSetBrightnessCommand(myCls)
                End If

                Return True
            End If
        End If


    End Function

#End Region

#Region "Thread Logic Begin"

    <Serializable()> _
    Public Class clsRemoteClipOption
        Public shTargetSurface As String = ""
        Public sTargetSurfaceName As String = ""

        Public FilePath As String = ""
        Public sCMD As String = ""

        Public BGLayer As Boolean
        Public AudioEnabled As Boolean
        Public Looping As Boolean

        Public TransitionName As String = "Crossfade"
        Public TransitionCurve As String = "InCubic"
        Public TransitionDuration As Double = 0.5


        Public AutoStart As Boolean
        Public AutoClose As Boolean

        Public AutoRewind As Boolean

        Public ResizeOption As Integer

        Public TargetVariable As String = "1"
        Public VariableValue As String = ""
        Public VariableDescription As String = ""

        Public BrightnessMode As BrightnessModes = BrightnessModes._NONE

        Public HeadShotName As String = ""
        Public HeadShotTeam As String = ""

        Public Hotkey As String = ""

        Public Enum BrightnessModes
            _NONE = 0
            _Daytime = 1
            _NightTime = 2
            _BlackOut = 3

        End Enum
    End Class


    Public Class IntPredicate
        Private i As Integer
        Public Sub New(ByVal compareval As Byte)
            Me.i = compareval
        End Sub

        Public Function CompareTo(ByVal val As Byte) As Boolean
            If val = i Then
                Return True
            End If
            Return False
        End Function
    End Class


    'lists the state of the serial port
    Public Enum ReadState
        Created
        StartFound
        InPacket
        EndReached
    End Enum

    'Set up some constants
    Const STX = &H5B     '[ start of message 
    Const ETX = &H5D     '] end of message
    Const ACK = &H6      'response ready
    Const NAK = &H15    'abort, blank command
    Const SEP = &H2A      '* delimeter of paramters
    Const CR = &HD ' 13 ' Carriage Return

    Private MyCMD() As Byte
    Private b_queue() As Byte


#End Region

#Region "COM PORT"

    Private myBytes(75) As Byte        'the packet byte array
    Dim rs As ReadState = ReadState.Created     'the read state
    Dim iNextBytePos As Integer = 255           'where the next byte is put into the array

    Private Sub tmrPortOpen_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrPortOpen.Tick

        Dim bError As Boolean = False
        tmrPortOpen.Enabled = False
        Try
            If Me.myComPort.IsOpen = False Then
                Me.myComPort.Open()
            End If

        Catch ex As Exception
            Dim msg As String = ex.Message
            bError = True

        End Try

        If bError = True Then LOG.AddMSG("tmrPortOpen->Serial port could not be opened", True)
        tmrPortOpen.Enabled = True

    End Sub


    'we have a hit event handler on the background thread
    Private Sub myComPort_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles myComPort.DataReceived
        Dim myBuf() As Byte
        Dim bytesRead As Integer
        Dim i As Integer

        ReDim myBuf(myComPort.BytesToRead) 		'read
        bytesRead = 0
        bytesRead = myComPort.Read(myBuf, 0, myBuf.Length)

        For i = 0 To bytesRead - 1
            PassByte(myBuf(i))
        Next

        i = 0
        myBuf = Nothing
        bytesRead = 0
    End Sub


    Public Sub PassByte(ByVal bPass As Byte)
        Select Case bPass
            Case STX      'we've found a start of packet char
                rs = ReadState.StartFound
                ReDim myBytes(75)
                myBytes(0) = bPass
                rs = ReadState.InPacket
                iNextBytePos = 1
            Case ETX, CR
                If iNextBytePos = 255 Then Exit Sub
                myBytes(iNextBytePos) = bPass
                rs = ReadState.EndReached

                ValidatePacket(myBytes)

            Case Else
                If (rs = ReadState.InPacket) And (rs <> ReadState.EndReached) Then
                    If iNextBytePos <> 35 Then
                        myBytes(iNextBytePos) = bPass
                        iNextBytePos += 1
                    End If
                End If
        End Select
        bPass = Nothing
    End Sub

    'we've been tagged that the packet is finished, see if it is valid
    Private Sub ValidatePacket(ByVal b() As Byte)
        Dim iLastChar As Integer
        Dim iCarriagereturn As Integer
        iLastChar = Array.FindLastIndex(b, AddressOf ETXFound)
        iCarriagereturn = Array.FindLastIndex(b, AddressOf CarriageReturnFound)

        'Process ETX
        If iLastChar > 0 Then
            Dim MyMessage() As Byte
            ReDim MyMessage(iLastChar)
            Dim bByteIndex As Integer = 0
            For bByteIndex = 0 To iLastChar
                MyMessage(bByteIndex) = b(bByteIndex)
            Next
            Dim sReply As String = ""
            ProcessMessage(MyMessage, sReply)
        Else

            'Process CarriageReturn
            If iCarriagereturn > 0 Then
                Dim MyMessage() As Byte
                ReDim MyMessage(iCarriagereturn)
                Dim bByteIndex As Integer = 0
                For bByteIndex = 0 To iCarriagereturn
                    MyMessage(bByteIndex) = b(bByteIndex)
                Next
                Dim sReply As String = ""
                ProcessMessage(MyMessage, sReply)
            End If

        End If


        iLastChar = 0
        iCarriagereturn = 0
    End Sub

    'lambda function for validating the end char
    Private Function ETXFound(ByVal b As Byte) As Boolean
        If b = ETX Then Return True
    End Function

    'lambda function for validating the end char
    Private Function CarriageReturnFound(ByVal b As Byte) As Boolean
        If b = CR Then Return True
    End Function

#End Region

#Region "Callbacks(Set)"


#End Region

#Region "TCP Logic Begin"

#Region "Server"


    Private Sub StartServer()

        'Create the TCPListener object, passing it the configured TCP port.
        Dim TCPLocalIPAddress As System.Net.IPAddress = System.Net.IPAddress.Any
        server = New TcpListener(TCPLocalIPAddress, TCPPort)

        server.Start()
        WaitForClientConnect()
    End Sub

    Private Sub WaitForClientConnect()

        If IAmListening = False OrElse server Is Nothing Then Exit Sub
        Dim state As Object = New Object()
        server.BeginAcceptTcpClient(New AsyncCallback(AddressOf OnClientConnect), state)
    End Sub 'WaitForClientConnect

    Private Sub OnClientConnect(ByVal ar As IAsyncResult)

        LOG.AddMSG("OnClientConnect()", False)


        Try
            Dim _ByteBuffer() As Byte = Nothing

            'Get the socket that handles the client request.
            Dim client As TcpClient = _
                server.EndAcceptTcpClient(ar)
            Dim counter As Integer
            Dim ByteCount As Integer
            Dim stream As NetworkStream = client.GetStream()

            stream.ReadTimeout = 3000
            counter = 0
            ByteCount = 0
            While counter >= 0
                'Blocking operation waiting on the client.

                Try
                    counter = stream.ReadByte()
                Catch ex As Exception
                    counter = -1
                End Try

                If counter >= 0 Then
                    'Increase Byte array size by 1
                    ReDim Preserve _ByteBuffer(ByteCount)
                    _ByteBuffer(ByteCount) = CByte(counter)
                    If counter = ETX Or counter = CR Then
                        If _ByteBuffer IsNot Nothing Then

                            Dim sReply As String = ""
                            Try
                                'ACTION
                                If ProcessMessage(_ByteBuffer, sReply) Then
                                    Dim sendBytes As [Byte]() = Encoding.UTF8.GetBytes(sReply & vbCrLf)
                                    stream.Write(sendBytes, 0, sendBytes.Length)
                                Else
                                    'ERROR 
                                    Dim sendBytes As [Byte]() = Encoding.UTF8.GetBytes("ERROR " & sReply & vbCrLf)
                                    stream.Write(sendBytes, 0, sendBytes.Length)
                                End If
                            Catch ex As Exception
                                Dim msg As String = ex.Message
                            End Try

                            'Reinit the index pointer
                            ByteCount = 0
                            stream.Flush()
                        End If
                        stream.Flush()
                        stream.Close()
                    Else
                        ByteCount += 1
                    End If
                Else
                    'Reinit the index pointer
                    ByteCount = 0
                    _ByteBuffer = Nothing
                    stream.Flush()
                    stream.Close()
                End If


            End While  'While counter >= 0

            stream.Dispose()
            stream = Nothing
            client.Close()
            client = Nothing

        Catch ex As Exception

            Dim msg As String = ex.Message

            If client IsNot Nothing Then
                client.Close()
                client = Nothing
            End If

        End Try

        WaitForClientConnect() 'WaitForClientConnect


    End Sub

#End Region


#End Region


End Class
