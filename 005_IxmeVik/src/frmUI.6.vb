Imports System.IO

Partial Public Class frmUI
    Inherits System.Windows.Forms.Form


#Region "Program SHUTDOWN"
    ''' <summary>
    ''' Runs the shutdown scripts through a clsScripts instance built on MediaDir, so the scripts
    ''' are looked up relative to the current media directory at close time rather than at startup.
    ''' </summary>
    Private Sub frmUI_Close_Scripts()
        'Kick off shutdown scripts

        Dim myscripts As New clsScripts(MediaDir)

        myscripts.RunShutdownScripts()
    End Sub
    ''' <summary>
    ''' Disables the form's periodic timers, including the register-key watcher's read timer, so
    ''' that no Tick handler fires into controls that later shutdown steps stop or dispose.
    ''' </summary>
    Private Sub frmUI_Close_Timers()

        tmrGetPreviewVideoFormat.Enabled = False
        tmrLicenseCheck.Enabled = False
        tmrMouseHide.Enabled = False
        tmr1SecondHeatbeat.Enabled = False
        UcRegKeyWatcher1.tmrReadKeys.Enabled = False

    End Sub

    ''' <summary>
    ''' Closes the translator on each of the four external-data controls; these are called
    ''' unconditionally, so all four controls must still exist when this runs.
    ''' </summary>
    Private Sub frmUI_Close_RTD()

        UcExternalData1.CloseTranslator()
        UcExternalData2.CloseTranslator()
        UcExternalData3.CloseTranslator()
        UcExternalData4.CloseTranslator()

    End Sub
    ''' <summary>
    ''' Each stats control is checked for Nothing before its timers are touched, because either one
    ''' may not have been created; only its XML-load and block-move timers are disabled here.
    ''' </summary>
    Private Sub frmUI_Close_Stats()
        If UcStatCrew1 IsNot Nothing Then
            UcStatCrew1.tmrLoadXML.Enabled = False
            UcStatCrew1.tmrBlockMove.Enabled = False
        End If
        If UcStatCrew2 IsNot Nothing Then
            UcStatCrew2.tmrLoadXML.Enabled = False
            UcStatCrew2.tmrBlockMove.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Clearing ServerListening on both TCP control instances is the only step taken to stop the
    ''' external-control servers.
    ''' </summary>
    Private Sub frmUI_Close_TCPServer()

        UcExternalCntrl_TCP1.ServerListening = False
        UcExternalCntrl_TCP2.ServerListening = False

    End Sub
    ''' <summary>
    ''' Stops playback on every play control in turn: clip and bug playlists on both background and
    ''' foreground layers, then the videos, then hides the bugs, and finally halts timers,
    ''' countdowns and background workers so nothing restarts the layers.
    ''' </summary>
    Private Sub frmUI_Stop_PlayControls()


        Dim i As Int16 = 0
        Dim MinID As Int16 = 0

        If ucPlayCntrl IsNot Nothing Then

            ' MinID holds the last valid index, so the For loop runs from 0 to Length - 1
            ' inclusive; an empty array gives -1 and the loop body never runs.
            MinID = ucPlayCntrl.Length - 1

            For i = 0 To MinID
                ' The try block wraps one control at a time, so an exception on one control is
                ' logged and the loop still moves on to the next control.
                Try
                    If ucPlayCntrl(i) IsNot Nothing Then
                        ' Playlists are stopped before the videos and bugs themselves, so a
                        ' playlist cannot advance to its next item after the video has been
                        ' stopped.
                        ucPlayCntrl(i).StopPlayList(_3DLayers.BG_ClipLayer)
                        ucPlayCntrl(i).StopPlayList(_3DLayers.FG_ClipLayer)

                        ucPlayCntrl(i).StopPlayList(_3DLayers.BG_Bug)
                        ucPlayCntrl(i).StopPlayList(_3DLayers.FG_Bug)

                        ucPlayCntrl(i).StopBGV(True)
                        ucPlayCntrl(i).StopFGV(True)

                        ucPlayCntrl(i).Hide_BGBug(True)
                        ucPlayCntrl(i).Hide_FGBug(True)

                        With ucPlayCntrl(i)

                            ' The Enabled flags are cleared here and the same timers get Stop()
                            ' calls again further down, so each timer ends up both disabled and
                            ' stopped.
                            .tmrTOD_Date_VBLs.Enabled = False
                            .tmrFGClipProperties.Enabled = False
                            .tmrDraw_FGOverlay.Enabled = False
                            .tmrDraw_BGOverlay.Enabled = False
                            .tmrBGClipProperties.Enabled = False
                            ._PlayListCountdown_BGBug.Stop()
                            ._PlayListCountdown_BGVideo.Stop()
                            ._PlayListCountdown_FGBug.Stop()
                            ._PlayListCountdown_FGVideo.Stop()


                        End With

                        ' CancelAsync only requests cancellation; each worker stops only once its
                        ' own DoWork code checks for a pending cancellation, so they may still be
                        ' running when this method returns.
                        ucPlayCntrl(i).db_BG_bgWorker.CancelAsync()
                        ucPlayCntrl(i).db_FG_bgWorker.CancelAsync()

                        ucPlayCntrl(i).tmrBGClipProperties.Stop()
                        ucPlayCntrl(i).tmrFGClipProperties.Stop()

                        ucPlayCntrl(i).tmrDraw_BGOverlay.Stop()
                        ucPlayCntrl(i).tmrDraw_FGOverlay.Stop()

                        ucPlayCntrl(i).tmrTOD_Date_VBLs.Stop()

                    End If
                Catch ex As Exception
                    ' Messages are written only when the text is non-empty and LOG exists, since
                    ' the log may already be gone during shutdown.
                    If Not String.IsNullOrEmpty(ex.Message) Then
                        If LOG IsNot Nothing Then
                            LOG.AddMSG("Closing Form, frmUI_Close_PlayControls: " & ex.Message, False)
                        End If
                    End If
                End Try
                ' The 100 ms pause and the DoEvents call after each control let queued window
                ' messages and stop requests be handled before the next control is stopped; with N
                ' controls this adds at least N × 100 ms to shutdown.
                System.Threading.Thread.Sleep(100)
                Application.DoEvents()

            Next i

        End If

    End Sub
    ''' <summary>
    ''' Cuts the LIVE layer clips on the playout object, but only when output settings exist and
    ''' report an installed card; all closeClip errors are swallowed, so every ID is still
    ''' attempted.
    ''' </summary>
    Private Sub frmUI_Close_Live()


        If glob_OutputSettings IsNot Nothing Then

            If glob_OutputSettings.IsCardInstalled Then


                Dim MinID As Int16 = 0

                ' In in-line mode four extra sign IDs are closed: the loop starts at 10000 and
                ' ends after 10003, because the Until test runs after the increment (10003 + 1 =
                ' 10004 > 10003).
                If glob_OutputSettings.AreAnyDevicesIn_InLineMode = True Then

                    Dim iSignID As Int32 = 0
                    iSignID = 10000

                    Do
                        'CUT!
                        Try
                            Me.mvp.closeClip(iSignID, _3DLayers.LIVE)
                        Catch ex As Exception

                        End Try

                        iSignID += 1

                    Loop Until iSignID > 10003


                End If

                MinID = 0

                If ucPlayCntrl IsNot Nothing Then

                    ' Each play control's index is also used as its LIVE clip ID, so controls 0
                    ' through Length - 1 are closed by index.
                    MinID = ucPlayCntrl.Length - 1

                    For i As Short = 0 To MinID

                        Try
                            mvp.closeClip(i, _3DLayers.LIVE)
                        Catch ex As Exception

                        End Try

                    Next

                End If

            End If

        End If

    End Sub
    ''' <summary>
    ''' The audio is stopped before the control is disposed, so playback has ended before its
    ''' resources are released.
    ''' </summary>
    Private Sub frmUI_Close_AudioControls()

        Uc_Audio1.StopAudio()
        Uc_Audio1.Dispose()

    End Sub
#End Region

    ''' <summary>
    ''' Fills glob_Transitions either from a cached list file under the local application data
    ''' folder or, when that file is missing, from glob_RequestTransitions, and then writes the
    ''' result to the file for later runs; it returns True only when the global list ends up with
    ''' more than one entry.
    ''' </summary>
    Private Function LoadTransitions() As Boolean

        Dim TransitionFile As String = String.Empty

        Try
            TransitionFile = System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData) + "\ObraVia\Launchpad\Transitions01052016.lst"
        Catch ex As Exception
            TransitionFile = String.Empty
        End Try

        ' Returning False on an empty path keeps both the read branch and the write branch from
        ' using an invalid file name.
        If String.IsNullOrEmpty(TransitionFile) Then Return False

        'Open List of Transitions (if it exists)
        'else: get a list from the DB

        If glob_FileExists(TransitionFile) Then

            Dim myTransitions() As String = Nothing

            Try
                myTransitions = File.ReadAllLines(TransitionFile)
            Catch ex As Exception
                LOG.AddMSG("Error Reading Transitions LIST file", True)
                myTransitions = Nothing
            End Try

            If myTransitions IsNot Nothing Then

                ' The file must hold at least two lines. Blank lines are then skipped, so a file
                ' with "A" and an empty line passes this test but adds only one name, and the
                ' count check below returns False if the list was empty beforehand.
                If myTransitions.Length > 1 Then

                    Dim transName As String = String.Empty
                    For Each transName In myTransitions

                        If Not transName.Trim = "" Then
                            ' Names are appended to whatever glob_Transitions already holds; the
                            ' count test below therefore includes entries added before this call.
                            glob_Transitions.Add(transName)
                        End If
                    Next

                    If glob_Transitions.Count > 1 Then
                        Return True
                    Else
                        LOG.AddMSG("GlobalTransition list was created, but returned 1 or fewer items", True)
                        Return False
                    End If
                Else
                    LOG.AddMSG("Transition list was read, but returned 1 or fewer items", True)
                    LOG.AddMSG("", True)
                    Return False
                End If
            Else
                LOG.AddMSG("Transition list was read, but returned NULL array", True)
                Return False
            End If

        Else

            If glob_RequestTransitions() Then

                If glob_Transitions.Count > 1 Then

                    ' Any existing file is deleted first. If the delete fails the method returns
                    ' False even though the list in memory is already filled.
                    If glob_FileExists(TransitionFile) Then
                        Try
                            System.IO.File.Delete(TransitionFile)
                        Catch ex As Exception
                            LOG.AddMSG("Attempted to delete transition LISt FAILED", True)
                            Return False
                        End Try
                    End If

                    Dim WriteList As New System.IO.StreamWriter(TransitionFile)

                    Dim LineToWrite As String = String.Empty

                    For Each Ln As String In glob_Transitions
                        LineToWrite = Ln
                        ' Blank names are not written, so the next read of the cache sees only
                        ' real entries.
                        If Not LineToWrite.Trim = "" Then WriteList.WriteLine(LineToWrite)
                    Next Ln

                    ' Closing the writer flushes the lines to disk; without it the cache file
                    ' could be left empty or cut short.
                    WriteList.Close()
                    WriteList.Dispose()
                    WriteList = Nothing

                    Return True
                Else
                    LOG.AddMSG("GlobalTransition list was retrurned by control, but returned 1 or fewer items", True)
                    Return False
                End If

            Else
                LOG.AddMSG("glob_RequestTransitionsAndCurves() FAILED", True)
                Return False
            End If

        End If

    End Function

    ''' <summary>
    ''' Mirrors LoadTransitions for the easing curves: it reads the cached curve list into
    ''' glob_EaseinCurves, or requests the curves and writes the cache, and succeeds only with more
    ''' than one curve.
    ''' </summary>
    Private Function LoadCurves() As Boolean

        Dim CurveFile As String = String.Empty

        Try
            CurveFile = System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData) + "\ObraVia\Launchpad\Curves.lst"
        Catch ex As Exception
            CurveFile = String.Empty
        End Try

        If String.IsNullOrEmpty(CurveFile) Then Return False

        'Open List of Curves (if it exists)
        'else: get a list from the DB

        If glob_FileExists(CurveFile) Then

            Dim myCurves() As String = Nothing

            Try
                myCurves = File.ReadAllLines(CurveFile)
            Catch ex As Exception
                LOG.AddMSG("Error Reading Curves LIST file", True)
                myCurves = Nothing
            End Try

            ' An unreadable file returns here, so the NULL-array branch further down is never
            ' reached.
            If myCurves Is Nothing Then Return False

            If myCurves IsNot Nothing Then

                ' Same two-line minimum as the transitions file; blank lines are dropped, and
                ' names are appended to any curves already in the list.
                If myCurves.Length > 1 Then

                    'Use the Curve list as it is setup in the flat file
                    'filtering may have resulted in some disabled curves to be removed.
                    Dim curveName As String

                    For Each curveName In myCurves

                        If Not curveName.Trim = "" Then
                            glob_EaseinCurves.Add(curveName)
                        End If
                    Next

                    If glob_EaseinCurves.Count > 1 Then
                        Return True
                    Else
                        LOG.AddMSG("GlobalCurve list was created, but returned 1 or fewer items", True)
                        Return False
                    End If
                Else
                    LOG.AddMSG("Curve list was read, but returned 1 or fewer items", True)
                    LOG.AddMSG("", True)
                    Return False
                End If
            Else
                LOG.AddMSG("Curve list was read, but returned NULL array", True)
                Return False
            End If

        Else

            If glob_RequestEasingCurves() Then

                ' The cache is written only when the request returned more than one curve, so a
                ' short list is never saved as the cache file.
                If glob_EaseinCurves.Count > 1 Then

                    If glob_FileExists(CurveFile) Then
                        Try
                            System.IO.File.Delete(CurveFile)
                        Catch ex As Exception
                            LOG.AddMSG("Attempted to delete Curve List FAILED", True)
                            Return False
                        End Try
                    End If

                    Dim WriteList As New System.IO.StreamWriter(CurveFile)

                    Dim LineToWrite As String

                    For Each Curve As String In glob_EaseinCurves
                        LineToWrite = Curve
                        If Not LineToWrite.Trim = "" Then WriteList.WriteLine(LineToWrite)
                    Next Curve

                    WriteList.Close()
                    WriteList.Dispose()
                    WriteList = Nothing

                    Return True
                Else
                    LOG.AddMSG("GlobalCurve list was retrurned by control, but returned 1 or fewer items", True)
                    Return False
                End If

            Else
                LOG.AddMSG("glob_RequestEasingCurves() FAILED", True)
                Return False
            End If

        End If

    End Function

#Region "DeckLink"

    ''' <summary>
    ''' Picks the capture device by probing three known device names in a fixed order; the first
    ''' name found sets both sDeviceName and the LaunchPad model. CG and MINI models skip the probe,
    ''' hide the SDI playout menu and leave sDeviceName unchanged.
    ''' </summary>
    Private Sub INIT_GetInstalledCaptureCards(ByRef sDeviceName As String)


        Text = ">Searching For SDI Capture card..."
        Update()
        LOG.AddMSG("Searching For SDI Capture card...", False)

        If glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.CG Or glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.MINI Then
            'Dont bother checking for Deck Link card. We already know that the TYPE is
            'not DECK_LINK

            SDIPlayoutConfigurationToolStripMenuItem.Visible = False
            Exit Sub

        End If


        ' Order matters here: the first name found wins, so a system reporting more than one of
        ' these names is treated as the earliest match. Each probe enumerates the devices again,
        ' so up to three enumerations run.
        If INIT_GetDeviceIndexByName("Decklink SDI (1)") >= 0 Then
            'Gen 1 Deck Link Card
            LOG.AddMSG("GEN 1 Decklink Installed", False)
            sDeviceName = "Decklink SDI (1)"
            glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.PRO_3G
        ElseIf INIT_GetDeviceIndexByName("Decklink Quad (1)") >= 0 Then
            LOG.AddMSG("GEN 2 Decklink Installed", False)
            sDeviceName = "Decklink Quad (1)"
            glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.PRO_3G
        ElseIf INIT_GetDeviceIndexByName("DeckLink 8K Pro (1)") >= 0 Then
            LOG.AddMSG("GEN 3 Decklink Installed", False)
            sDeviceName = "DeckLink 8K Pro (1)"
            glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.PRO_4k
        Else
            LOG.AddMSG("No Capture Card Installed!", False)
            ' When no name matches, the model setting is left as it was and the caller receives an
            ' empty device name.
            sDeviceName = ""
        End If

    End Sub

    ''' <summary>
    ''' Returns the zero-based position of the first enumerated capture device whose name equals the
    ''' search text, ignoring case, or -1 when there is no device or no match. For example,
    ''' "decklink quad (1)" matches "Decklink Quad (1)".
    ''' </summary>
    Private Function INIT_GetDeviceIndexByName(ByVal DeviceNameSearch As String) As Integer

        Dim retVal As Integer = -1

        Dim myCaptureDevices As List(Of String) = INIT_GetBMDCaptureDevices()
        If myCaptureDevices Is Nothing Then Return retVal
        If myCaptureDevices.Count <= 0 Then Return retVal

        Dim sName As String = DeviceNameSearch.ToLower

        Dim iC As Integer = 0

        For iC = 0 To myCaptureDevices.Count - 1
            ' Both sides are lowercased and CompareTo must return 0, so this is an exact
            ' whole-name match; a partial name such as "Decklink" does not match.
            If myCaptureDevices(iC).ToLower.CompareTo(sName) = 0 Then
                retVal = iC
                Exit For
            End If
        Next

        Return retVal

    End Function

    ''' <summary>
    ''' Asks the playout object for the device count and then for each device name by index; a name
    ''' is added only when GetCaptureDeviceName reports success, so list positions can differ from
    ''' device indices if some lookups fail.
    ''' </summary>
    Private Function INIT_GetBMDCaptureDevices() As List(Of String)

        Dim retVal As New List(Of String)

        Dim lNumDevices As Integer = mvp.GetNumCaptureDevices
        If lNumDevices <= 0 Then Return retVal

        Dim i As Integer = 0
        Dim sTemp As String = ""

        For i = 0 To lNumDevices - 1

            sTemp = ""

            If mvp.GetCaptureDeviceName(i, sTemp) Then
                retVal.Add(sTemp)
            End If

        Next

        Return retVal

    End Function

    ''' <summary>
    ''' Probes output resolution IDs 0 through LoopLIMIT on the given device, 57 probes in all, and
    ''' appends an entry to globCaptureCardCapabilities for each ID that returns a description and a
    ''' positive width and height.
    ''' </summary>
    Private Sub GetCaptureCardCapabilities(ByVal sDeviceName As String)

        Dim LoopLIMIT As Int32 = 56
        Dim I As Int32 = 0
        Dim iCount As Int32 = 0

        Do

            If glob_Debug Then
                LOG.AddMSG("Testing Capture Card [" & sDeviceName & "] Capability ID #" & I.ToString, False)
            End If

            iCount = 0
            If globCaptureCardCapabilities IsNot Nothing Then
                iCount = globCaptureCardCapabilities.Length
            End If
            ' The splash text shows the current ID and how many capabilities have been found so
            ' far, so progress is visible during the long probe.
            splash_dspl("Searching Capture Capabilities; ID " & I & " Found " & iCount.ToString)

            Dim sDevice As String = sDeviceName
            Dim tmpDesc As String = ""
            Dim tmpWidth As Integer
            Dim tmpHeight As Integer
            Dim tmpTimeLineRate As Long
            Dim tmpFrameDuration As Long

            mvp.getDecklinkVideoOutResolution(sDevice, I, tmpWidth, tmpHeight, tmpTimeLineRate, tmpFrameDuration, tmpDesc)

            If glob_Debug Then
                LOG.AddMSG("tmpDisplayName[" & tmpDesc & "], tmpWidth[" & tmpWidth & "], tmpHeight[" & tmpHeight & "]", False)
            End If

            ' A probe counts as valid only when all three values are set; an ID that returns a
            ' description but zero width, for instance, is skipped.
            If tmpDesc <> "" And tmpWidth > 0 And tmpHeight > 0 Then

                Dim iLen As Integer = 0
                If globCaptureCardCapabilities Is Nothing Then
                    iLen = 0
                Else
                    iLen = globCaptureCardCapabilities.Length
                End If

                ' ReDim Preserve with upper bound iLen grows the array by exactly one element: on
                ' the first hit iLen is 0, giving one element, and the new slot is filled at index
                ' iLen.
                ReDim Preserve globCaptureCardCapabilities(iLen)
                globCaptureCardCapabilities(iLen) = New clsDecklinkCapabilities

                With globCaptureCardCapabilities(iLen)

                    .CapDesc = tmpDesc
                    .CapHeight = tmpHeight
                    .CapWidth = tmpWidth
                    ' CapID keeps the probed ID rather than the array position, because skipped
                    ' IDs make the two differ; for example, if IDs 0 and 1 fail and ID 2 succeeds,
                    ' element 0 has CapID 2.
                    .CapID = I

                End With

            End If
            ' Each probe waits 100 ms and pumps messages, so the full scan adds about 5.7 seconds
            ' (57 × 100 ms) on top of the probe calls while keeping the splash screen responsive.
            System.Threading.Thread.Sleep(100)
            Application.DoEvents()
            I += 1

        Loop Until I > LoopLIMIT


        If globCaptureCardCapabilities IsNot Nothing Then
            LOG.AddMSG("Total Capability IDs Found = " & globCaptureCardCapabilities.Length.ToString, False)
        End If

    End Sub
#End Region


    ''' <summary>
    ''' Repaints the form at once and handles pending messages, so status text set just before
    ''' becomes visible during long startup work.
    ''' </summary>
    Private Sub refreshMe()
        Update()
        Application.DoEvents()
    End Sub

#Region "Check ENV variable for SystemName"

    ''' <summary>
    ''' Resolves the system name in priority order: the saved program setting, then the sysname.bu
    ''' file under the local application data folder, then a prompt to the user. Whatever is found
    ''' is stored back into the program settings and saved; an empty string is returned if the
    ''' folder path cannot be built.
    ''' </summary>
    Private Function CheckForSystemName() As String


        ' SystemName must not be Nothing here, because Trim is called on it directly.
        Dim sSysName As String = glob_ProgramSettings.SystemName

        'Trim it to remove spaces at beginning and end
        sSysName = sSysName.Trim

        If String.IsNullOrEmpty(sSysName) Then

            Dim SystemNamePath As String = String.Empty

            Try
                SystemNamePath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData) + "\ObraVia\Launchpad\sysname.bu"
            Catch ex As Exception
                SystemNamePath = Nothing
            End Try

            If String.IsNullOrEmpty(SystemNamePath) Then
                'File system cant find files. Something wrong.
                Return String.Empty
            End If

            If glob_FileExists(SystemNamePath) Then

                'read in the system name file
                Dim sTmp As String = ""
                Try
                    ' A read error is treated like an empty file, which falls through to the
                    ' prompt below.
                    sTmp = File.ReadAllText(SystemNamePath)
                Catch ex As Exception
                    sTmp = String.Empty
                End Try
                'Let's trim it so the is no spaces at the beginning or the end.
                sTmp = sTmp.Trim
                If Not String.IsNullOrEmpty(sTmp) Then
                    sSysName = sTmp
                    'ok, we are good. Just continues otherwise pop up a
                    'message box and ask for a system name
                End If
            End If

            If String.IsNullOrEmpty(sSysName.Trim) Then
                ' The InputBox reply is passed through both cleaning helpers before it is stored,
                ' so the saved name has the characters and reserved names removed that those
                ' helpers strip.
                sSysName = InputBox("It appears this system does not have a name." & vbCrLf & _
                                             "Please enter a name in the box below. This will help identify this system in the future.", "Please Enter a System Name", "", 600, 0)

                'STRIP BAD chars like , / . - ~ ` etc
                sSysName = CleanString4Paths(sSysName.Trim)
                'STRIP BAD FILE system names like CON where possible
                sSysName = CleanStrings4ReservedNames(sSysName)

                Try
                    ' The name is written to the file as ASCII; a failed write is ignored, and the
                    ' name is still saved to the program settings below.
                    System.IO.File.WriteAllText(SystemNamePath, sSysName.Trim, System.Text.Encoding.ASCII)
                Catch ex As Exception

                End Try

                glob_ProgramSettings.SystemName = sSysName
                SaveGlobProgramSettings()

            Else
                ' A name that came from the file is copied into the settings, so the next start
                ' finds it in the first check and skips the file.
                glob_ProgramSettings.SystemName = sSysName
                SaveGlobProgramSettings()
            End If


        End If

        Return sSysName

    End Function
#End Region


    ''' <summary>
    ''' Grows iWidth and iHeight to the largest right and bottom section edges among the layouts
    ''' whose RenderToOutput matches OutputDesc (trimmed, case-insensitive). The values only
    ''' increase, so the caller's starting values act as minimums; it returns False only for a blank
    ''' OutputDesc.
    ''' </summary>
    Private Function CalculateRequiredProgramWindowSize(ByVal OutputDesc As String, ByRef iWidth As Integer, ByRef iHeight As Integer) As Boolean

        If OutputDesc.Trim = "" Then Return False

        'Loop thru all Layouts and Sections looking for the display size to be used for the Window size

        If tmpLOCntnr IsNot Nothing Then

            If tmpLOCntnr.Layouts IsNot Nothing Then

                If tmpLOCntnr.Layouts.Count > 0 Then

                    Dim IID_Layout As Integer = 0
                    Dim IID_Section As Integer = 0

                    For IID_Layout = 0 To tmpLOCntnr.Layouts.Count - 1

                        'if layout is not set to this output, then there is nothing to do here


                        If tmpLOCntnr.Layouts(IID_Layout).RenderToOutput.Trim.ToUpper = OutputDesc.Trim.ToUpper Then

                            If tmpLOCntnr.Layouts(IID_Layout).arSections IsNot Nothing Then

                                If tmpLOCntnr.Layouts(IID_Layout).arSections.Count > 0 Then

                                    For IID_Section = 0 To tmpLOCntnr.Layouts(IID_Layout).arSections.Count - 1

                                        ' Right edge is X + Width. For sections at (0,0,1920,1080)
                                        ' and (1920,0,1280,720) the width becomes 3200 and the
                                        ' height 1080.
                                        If (tmpLOCntnr.Layouts(IID_Layout).arSections(IID_Section).rDST.X + tmpLOCntnr.Layouts(IID_Layout).arSections(IID_Section).rDST.Width) > iWidth Then
                                            iWidth = tmpLOCntnr.Layouts(IID_Layout).arSections(IID_Section).rDST.X + tmpLOCntnr.Layouts(IID_Layout).arSections(IID_Section).rDST.Width
                                        End If

                                        If (tmpLOCntnr.Layouts(IID_Layout).arSections(IID_Section).rDST.Y + tmpLOCntnr.Layouts(IID_Layout).arSections(IID_Section).rDST.Height) > iHeight Then
                                            iHeight = tmpLOCntnr.Layouts(IID_Layout).arSections(IID_Section).rDST.Y + tmpLOCntnr.Layouts(IID_Layout).arSections(IID_Section).rDST.Height
                                        End If

                                    Next

                                End If

                            End If

                        End If

                    Next

                End If

            End If

        End If

        ' True is returned even when there is no layout container or no layout matches; in that
        ' case the sizes are left unchanged.
        Return True

    End Function

    ''' <summary>
    ''' Finds the attached, non-primary display to the right of the origin whose device name does
    ''' not contain "DISPLAYV", and builds a rectangle from the lowest such X and the GFX layout
    ''' extents; returns False and clears bSecondMonitorFound when none qualifies or there is no
    ''' display list.
    ''' </summary>
    Private Function CalculateProgramWindowSize(ByRef Rec As Rectangle, ByRef bSecondMonitorFound As Boolean) As Boolean



        ' X starts at 32000 as a marker value that any qualifying display's X replaces; Width and
        ' Height start at 0 so the layout scan sets them.
        Dim recPrmLocSize As New Rectangle(32000, 0, 0, 0)

        Dim current_display As Display_Settings.Display

        If myMonitors.Displays IsNot Nothing Then

            If myMonitors.Displays.Length > 0 Then

                For Each current_display In myMonitors.Displays

                    If Not current_display Is Nothing Then

                        LOG.AddMSG(current_display.DeviceName & " Size= " & current_display.m_Size.ToString & " at Location " & current_display.m_Location.ToString & " Attached= " & current_display.Attached.ToString & " Primary= " & current_display.Primary.ToString, False)

                        'Check to see if this is the monitor we expect
                        If Not current_display.Primary And Not current_display.DeviceName.ToUpper.Contains("DISPLAYV") And current_display.Location.X > 0 And current_display.Attached Then
                            'This is secondary Monitor

                            'Allright, we found a monitor ON Location that is not PRIMARY
                            'Save location
                            If current_display.m_Location.X < recPrmLocSize.X Then
                                ' Keeps the smallest X among qualifying displays, so with monitors
                                ' at X 1920 and 3840 the window goes to 1920.
                                recPrmLocSize.X = current_display.m_Location.X
                            End If

                            'Calculate the required Width and Height
                            'Loop thru ALL layouts
                            'Loop thru ALL sections
                            'May have to mess with SCALE TO FIT setting, but try it like this first
                            CalculateRequiredProgramWindowSize("GFX", recPrmLocSize.Width, recPrmLocSize.Height)

                            ' The flag is only ever set to True here; the success path does not
                            ' reset it first, so the caller's initial value stands when no display
                            ' qualifies.
                            bSecondMonitorFound = True

                        End If

                    End If

                Next

                ' X still at 32000 means no display passed the tests, so the rectangle is not
                ' handed back.
                If recPrmLocSize.X = 32000 Then
                    LOG.AddMSG("CalculateProgramWindowSize Failed recPrmLocSize.X = 32000", True)
                    bSecondMonitorFound = False
                    Return False
                End If

                Rec = recPrmLocSize

                Return True
            Else
                LOG.AddMSG("CalculateProgramWindowSize myMonitors.Displays LEN 0", True)
                bSecondMonitorFound = False
                Return False
            End If
        Else
            LOG.AddMSG("CalculateProgramWindowSize myMonitors.Displays was NULL", True)
            bSecondMonitorFound = False
            Return False
        End If

    End Function


#Region "LICENSE Memebers"

    ''' <summary>
    ''' The timer is stopped and disposed on its first tick, so the license check runs once. If
    ''' LicenseCheck fails, a dialog is shown and the program ends; otherwise CallHome runs when the
    ''' last call-home date is not today.
    ''' </summary>
    Private Sub tmrLicenseCheck_Tick(sender As Object, e As EventArgs) Handles tmrLicenseCheck.Tick

        tmrLicenseCheck.Stop()
        tmrLicenseCheck.Enabled = False
        tmrLicenseCheck.Dispose()

        Dim bLicenseNeedsToExpire As Boolean = False
        If Not LicenseCheck(bLicenseNeedsToExpire) Then
            'Message about no license
            Dim sMessage As String = "Software license file is INVALID." & vbCrLf & "Please contact ObraVia at " & vbCrLf & "www.vendor.example or " & vbCrLf & " 1-555-555-0100"
            Dim sCaption As String = "License Error"

            ' ShowDialog blocks until the user closes the box; the Using block disposes the dialog
            ' afterwards in any case.
            Using msgDialog As New diaMsgBox(sMessage, sCaption, True, True, False, True, False, 1,
                                     diaMsgBox.FontSize.Font_16)
                msgDialog.ShowDialog(Me)
                msgDialog.Close()
                msgDialog.Dispose()
            End Using

            If Me Is Nothing Then Exit Sub
            ' If the form was disposed while the dialog was open, the handler returns; otherwise
            ' the End statement that follows terminates the whole application at once.
            If Me.IsDisposed Then Exit Sub
            End

        Else
            'Here is where we want to check to see if we already phoned home today
            If Now.Date <> glob_ProgramSettings.LastCallHomeDate Then
                myClsUnlock.CallHome()
            End If


        End If

    End Sub

    ''' <summary>
    ''' Returns True while today is on or before the parsed end date and False once it has passed;
    ''' for example, an end date equal to today gives a compare result of 0 and returns True. A date
    ''' that cannot be parsed returns False.
    ''' </summary>
    Private Function TrialPeriodValid(ByVal EndDate As String) As Boolean
        'returns a true or false

        Try
            Dim endDT As DateTime = DateTime.Parse(EndDate)
            LOG.AddMSG("TrialExpires D=" & endDT.Day & " M=" & endDT.Month & " Y=" & endDT.Year, False)

            Dim dRetval As Integer = DateTime.Compare(Now.Date, EndDate)
            LOG.AddMSG("Current date " & Now.Date, False)

            If dRetval > 0 Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception

            TrialPeriodValid = False
            LOG.AddMSG("Error Parsing License", False)
        End Try


    End Function

    ''' <summary>
    ''' License generation errors raised by the unlock object are passed to the log as is.
    ''' </summary>
    Private Sub myClsUnlock_LicenseGenerationError(ByVal msg As String) Handles myClsUnlock.LicenseGenerationError
        LOG.AddMSG(msg, True)
    End Sub
#End Region

    'This must happen AFTER program setting are created
    Private Sub ReadProductTypeFromFile()

        ' A path set earlier is kept, and the folder under local application data is used only
        ' when it is empty. The method only builds the path; nothing is read here.
        If _ProductVersionPath = "" Then _ProductVersionPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\Launchpad"

        ' The file name is appended to whatever path is held, so this should run once per start.
        _ProductVersionPath = _ProductVersionPath & "\lpver.dll"

    End Sub


    ''' <summary>
    ''' Counts whole days from 1970-01-01 to today and compares that count with DayOfLastEXE. If the
    ''' stored day is later than today, the license file is deleted and True is returned; otherwise
    ''' the stored day is updated to today and False is returned.
    ''' </summary>
    Private Function IsDateInTheFuture(sDate As String) As Boolean

        Dim origin As DateTime = New DateTime(1970, 1, 1)
        ' The TimeSpan is today's midnight minus the origin, so TotalDays is a whole number that
        ' rises by one each day.
        Dim diff As TimeSpan = New DateTime(Now.Date.Year.ToString, Now.Date.Month.ToString, Now.Date.Day.ToString) - origin

        LOG.AddMSG("License Check - Span " & diff.ToString, False)

        ' The comparison and update run only when the stored value is above Byte.MaxValue (255). A
        ' value equal to 255 is replaced with today's count, and lower values are left untouched.
        If glob_ProgramSettings.DayOfLastEXE > Byte.MaxValue Then

            'Ok, the value is correct,
            If glob_ProgramSettings.DayOfLastEXE > diff.TotalDays Then
                'Uh-oh, last time, we were running a day in the future.
                'Thats weird. Someone probably messed with the system date.
                'Lets delete the LICENSE file
                LOG.AddMSG("LicenseCheck - Date Mismatch", True)

                Try
                    ' A failed delete is ignored, and the method still reports True.
                    System.IO.File.Delete(_LicensePath)
                Catch ex As Exception

                End Try

                Return True
            Else
                'Yes, its all good!
                'the date is ok
                'save the DayOfLastEXE
                glob_ProgramSettings.DayOfLastEXE = diff.TotalDays
            End If

        ElseIf glob_ProgramSettings.DayOfLastEXE = Byte.MaxValue Then

            'Ok, the value is correct,
            glob_ProgramSettings.DayOfLastEXE = diff.TotalDays

        End If

        Return False

    End Function


End Class
