' Performs startup work for the main form, most of it on first launch. Transition and easing-curve
' name lists are read from cached files under local application data, or requested through the
' glob_Request functions and then written to those files. The installed capture card is found by
' enumerating mvp capture devices and matching three fixed names, which also sets the LaunchPad
' model, and its output resolution IDs are then probed into globCaptureCardCapabilities. Other
' helpers settle the system name, size a program window on a secondary display from the "GFX"
' layouts, and handle the license timer, trial end date and stored day count.
Imports System.IO
Imports IxmeVik.clsDecklinkCapabilities
Imports System.Management
Imports WebSocketSharp

Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

#Region "INIT Procedures"

    ''' <summary>
    ''' Returns True only when glob_Transitions ends up with more than one entry. If the cache file
    ''' exists, each non-blank line is appended to glob_Transitions. Otherwise
    ''' glob_RequestTransitions must fill the list, and it is then written to the cache file so
    ''' later launches use the read path. Entries are appended, not replacing what is already in
    ''' glob_Transitions.
    ''' </summary>
    Private Function LoadTransitions() As Boolean
        Dim TransitionsListPath As String = String.Empty

        Try
            ' If GetFolderPath throws, the path stays empty and the function returns False at the
            ' next check.
            TransitionsListPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\Launchpad\Transitions01052016.lst"

        Catch ex As Exception
            TransitionsListPath = String.Empty

        End Try

        If String.IsNullOrEmpty(TransitionsListPath) Then
            Return False

        End If

        If File.Exists(TransitionsListPath) Then
            Dim arData() As String = Nothing

            Try
                arData = File.ReadAllLines(TransitionsListPath)

            Catch ex As Exception
                LOG.AddMSG("Error Reading Transitions LIST file", True)
                arData = Nothing

            End Try

            If arData IsNot Nothing Then
                ' Counts raw lines, blanks included. A one-line file fails here. A two-line file
                ' with one blank line passes, but it adds only one entry, so the Count check below
                ' fails if the list started empty.
                If arData.Length > 1 Then
                    Dim tmpStr As String = String.Empty

                    For Each tmpStr In arData
                        If tmpStr.Trim <> "" Then
                            glob_Transitions.Add(tmpStr)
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
            ' Reached only when no cache file exists. The request has to populate glob_Transitions
            ' before anything is saved.
            If glob_RequestTransitions() Then
                ' Dont forget to check to make sure the new Global Transition List has been populated
                If glob_Transitions.Count > 1 Then
                    ' Delete any existing Transition list and save a copy of the new list

                    If File.Exists(TransitionsListPath) Then
                        Try
                            File.Delete(TransitionsListPath)

                        Catch ex As Exception
                            LOG.AddMSG("Attempted to delete transition LISt FAILED", True)
                            Return False

                        End Try

                    End If

                    ' Writes only non-blank entries, one per line, which is the format the read
                    ' branch above expects.
                    Dim myStream As New StreamWriter(TransitionsListPath)
                    Dim Ln As String = String.Empty

                    For Each Ln In glob_Transitions
                        If Ln.Trim <> "" Then
                            myStream.WriteLine(Ln)
                        End If
                    Next
                    myStream.Close()
                    myStream.Dispose()
                    myStream = Nothing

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
    ''' Same flow as LoadTransitions, applied to glob_EaseinCurves, the Curves.lst cache file and
    ''' glob_RequestEasingCurves. True only when more than one curve entry is present at the end.
    ''' </summary>
    Private Function LoadCurves() As Boolean
        Dim CurvesListPath As String = String.Empty

        Try
            CurvesListPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\Launchpad\Curves.lst"

        Catch ex As Exception
            CurvesListPath = String.Empty

        End Try

        If String.IsNullOrEmpty(CurvesListPath) Then
            Return False

        End If

        If File.Exists(CurvesListPath) Then
            Dim arData() As String = Nothing

            Try
                arData = File.ReadAllLines(CurvesListPath)

            Catch ex As Exception
                LOG.AddMSG("Error Reading Curves LIST file", True)
                arData = Nothing

            End Try

            ' A read failure has already been logged in the Catch, so this returns without another
            ' message.
            If arData Is Nothing Then
                Return False

            ElseIf arData IsNot Nothing Then

                If arData.Length > 1 Then
                    Dim tmpStr As String = String.Empty

                    For Each tmpStr In arData
                        If tmpStr.Trim <> "" Then
                            glob_EaseinCurves.Add(tmpStr)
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
                ' Dont forget to check to make sure the new Global Curve List has been populated
                If glob_EaseinCurves.Count > 1 Then
                    ' Delete any existing Curve list and save a copy of the new list

                    If File.Exists(CurvesListPath) Then
                        Try
                            File.Delete(CurvesListPath)

                        Catch ex As Exception
                            LOG.AddMSG("Attempted to delete Curve List FAILED", True)
                            Return False

                        End Try

                    End If

                    Dim myStream As New StreamWriter(CurvesListPath)
                    Dim Ln As String = String.Empty

                    For Each Ln In glob_EaseinCurves
                        If Ln.Trim <> "" Then
                            myStream.WriteLine(Ln)
                        End If
                    Next
                    myStream.Close()
                    myStream.Dispose()
                    myStream = Nothing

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


    ''' <summary>
    ''' Sets sDeviceName to the first of three known capture card names that the device list
    ''' contains, checked in the order written. The first two names set the model to PRO_3G and the
    ''' third to PRO_4k. With no match, sDeviceName becomes empty and the model is left alone. For
    ''' CG and MINI models the search is skipped: the SDI playout menu item is hidden and
    ''' sDeviceName is not touched.
    ''' </summary>
    Private Sub INIT_GetInstalledCaptureCards(ByRef sDeviceName As String)
        Me.Text = ">Searching For SDI Capture card..."
        ' Repaints the form title before the device enumeration, which blocks the UI thread.
        Me.Update()
        LOG.AddMSG("Searching For SDI Capture card...", False)

        If glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.CG Or
            glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.MINI Then

            SDIPlayoutConfigurationToolStripMenuItem.Visible = False
            Exit Sub

        End If

        ' Each INIT_GetDeviceIndexByName call enumerates all mvp capture devices again, so a card
        ' matching the third name costs three enumerations.
        If INIT_GetDeviceIndexByName("Decklink SDI (1)") >= 0 Then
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
            sDeviceName = ""

        End If

    End Sub



    ''' <summary>
    ''' Returns the zero-based position of the first device name equal to DeviceNameSearch, ignoring
    ''' case, or -1 when the list is empty or nothing matches. For example, "decklink quad (1)"
    ''' matches "DeckLink Quad (1)" at position 0 if that name is listed first.
    ''' </summary>
    Private Function INIT_GetDeviceIndexByName(ByVal DeviceNameSearch As String) As Integer
        Dim SearchID As Integer = -1
        Dim arry As List(Of String) = INIT_GetBMDCaptureDevices()

        ' No Devices
        If arry Is Nothing Then Return SearchID
        If arry.Count <= 0 Then Return SearchID

        Dim Search As String = DeviceNameSearch.ToLower

        For ID As Integer = 0 To arry.Count - 1
            If arry(ID).ToLower.CompareTo(Search) = 0 Then
                SearchID = ID
                Exit For
            End If

        Next
        Return SearchID
    End Function

    ''' <summary>
    ''' Indices whose name lookup returns False are left out, so a position in this list can differ
    ''' from the mvp device index. It returns an empty list, not Nothing, when no devices are
    ''' reported.
    ''' </summary>
    Private Function INIT_GetBMDCaptureDevices() As List(Of String)
        Dim DevList As New List(Of String)

        Dim NumCapt As Integer = mvp.GetNumCaptureDevices
        If NumCapt <= 0 Then Return DevList

        Dim i As Integer
        For i = 0 To NumCapt - 1
            Dim DeviceDisplayName As String = ""
            If mvp.GetCaptureDeviceName(CShort(i), DeviceDisplayName) Then
                DevList.Add(DeviceDisplayName)
            End If
        Next i

        Return DevList

    End Function

    ''' <summary>
    ''' Probes resolution IDs 0 through 56 on the named device. Each ID that reports a non-empty
    ''' description and a positive width and height is appended to globCaptureCardCapabilities, with
    ''' CapID set to the probe ID. The array is not cleared first, so calling this again appends the
    ''' same entries a second time.
    ''' </summary>
    Private Sub GetCaptureCardCapabilities(ByVal sDeviceName As String)
        Dim IDX As Integer = 0
        Dim sRecCnt As Integer
        Do
            If glob_Debug Then LOG.AddMSG("Testing Capture Card [" & sDeviceName & "] Capability ID #" & IDX.ToString, False)

            sRecCnt = 0
            If globCaptureCardCapabilities IsNot Nothing Then
                sRecCnt = globCaptureCardCapabilities.Length
            End If

            ' The count shown is the number of capabilities found before this ID is probed.
            splash_dspl("Searching Capture Capabilities; ID " & IDX & " Found " & sRecCnt.ToString)

            Dim DeviceDisplayName As String = sDeviceName
            Dim tmpDisplayName As String = ""
            Dim tmpHeight As Integer
            Dim tmpWidth As Integer
            Dim ScaleDen As Long
            Dim ScaleNum As Long

            mvp.getDecklinkVideoOutResolution(DeviceDisplayName, IDX, tmpWidth, tmpHeight, ScaleDen, ScaleNum, tmpDisplayName)

            If glob_Debug Then
                LOG.AddMSG("tmpDisplayName[" & tmpDisplayName & "], tmpWidth[" & tmpWidth & "], tmpHeight[" & tmpHeight & "]", False)
            End If


            If tmpDisplayName <> "" And tmpWidth > 0 And tmpHeight > 0 Then
                Dim ln As Integer
                If globCaptureCardCapabilities Is Nothing Then
                    ln = 0
                Else
                    ln = globCaptureCardCapabilities.Length
                End If

                ' ReDim Preserve with upper bound ln makes ln+1 slots and keeps the existing ones.
                ' For example, with 3 entries ln is 3, the array grows to 4 and the new capability
                ' goes at index 3.
                ReDim Preserve globCaptureCardCapabilities(ln)
                globCaptureCardCapabilities(ln) = New clsDecklinkCapabilities
                With globCaptureCardCapabilities(ln)
                    .CapDesc = tmpDisplayName
                    .CapHeight = tmpHeight
                    .CapWidth = tmpWidth
                    .CapID = IDX

                End With

            End If

            ' Pausing and pumping messages on each ID keeps the splash and form responsive. The 57
            ' IDs add at least about 5.7 seconds of sleep to startup.
            Threading.Thread.Sleep(100)
            Application.DoEvents()

            IDX = IDX + 1

        Loop Until IDX > 56

        If globCaptureCardCapabilities IsNot Nothing Then
            LOG.AddMSG("Total Capability IDs Found = " & globCaptureCardCapabilities.Length.ToString, False)
        End If

    End Sub
#End Region

#Region "Use All Read BG Pictures"

    ''' <summary>
    ''' Repaints the form and processes pending window messages so status text shows during blocking
    ''' startup work.
    ''' </summary>
    Private Sub refreshMe()
        Me.Update()
        Application.DoEvents()
    End Sub

#End Region

#Region "Use System Name For Web API Calls"
    ''' <summary>
    ''' A name already set in the settings is returned trimmed, with no other effect. Otherwise the
    ''' name is read from the sysname.bu file, and if that fails the user is prompted. A prompted
    ''' name is cleaned with CleanString4Paths and written to that file, with write errors ignored.
    ''' In both fallback cases the name is stored in the settings and saved. Returns empty without
    ''' prompting if the folder path cannot be resolved.
    ''' </summary>
    Private Function CheckForSystemName() As String
        Dim tmpSystemName As String = glob_ProgramSettings.SystemName

        tmpSystemName = tmpSystemName.Trim
        If String.IsNullOrEmpty(tmpSystemName) Then
            ' Check For Hidden File
            Dim tmpFilePath As String = String.Empty
            Dim tmpRead As String = ""
            Try
                tmpFilePath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\Launchpad\sysname.bu"

            Catch ex As Exception
                tmpFilePath = Nothing

            End Try

            If String.IsNullOrEmpty(tmpFilePath) Then
                Return String.Empty

            Else
                If File.Exists(tmpFilePath) Then
                    tmpRead = ""

                    Try
                        tmpRead = File.ReadAllText(tmpFilePath)

                    Catch ex As Exception
                        tmpRead = String.Empty

                    End Try
                    tmpRead = tmpRead.Trim
                    If Not String.IsNullOrEmpty(tmpRead) Then
                        tmpSystemName = tmpRead
                    End If

                End If

            End If

            If String.IsNullOrEmpty(tmpSystemName.Trim) Then
                ' The prompt box is placed at screen position 600, 0. A cancelled InputBox returns
                ' an empty string, which goes through the same cleanup and save steps.
                tmpSystemName = InputBox("It appears this system does not have a name." & vbNewLine &
                                        "Please enter a name in the box below. This will help identify this system in the future.",
                                        "Please Enter a System Name", "", 600, 0)
                tmpSystemName = CleanString4Paths(tmpSystemName.Trim)
                Try
                    File.WriteAllText(tmpFilePath, tmpSystemName.Trim, System.Text.Encoding.ASCII)

                Catch ex As Exception
                End Try

                glob_ProgramSettings.SystemName = tmpSystemName
                SaveGlobProgramSettings()

            Else
                glob_ProgramSettings.SystemName = tmpSystemName
                SaveGlobProgramSettings()

            End If

        End If
        Return tmpSystemName
    End Function

    ''' <summary>
    ''' Grows iWidth and iHeight to cover the right and bottom edges of every section's rDST in
    ''' layouts whose RenderToOutput matches OutputDesc, ignoring case and surrounding spaces. The
    ''' values passed in are the starting point and are only ever increased. For example, a section
    ''' at X 1920 with width 1920 raises iWidth to 3840. Returns False only for a blank OutputDesc.
    ''' </summary>
    Private Function CalculateRequiredProgramWindowSize(ByVal OutputDesc As String, ByRef iWidth As Integer, ByRef iHeight As Integer) As Boolean
        If OutputDesc.Trim = "" Then Return False

        If tmpLOCntnr IsNot Nothing Then
            If tmpLOCntnr.Layouts IsNot Nothing AndAlso tmpLOCntnr.Layouts.Count > 0 Then
                'Get Largest Dimensions
                Dim arID As Integer = 0
                For arID = 0 To tmpLOCntnr.Layouts.Count - 1
                    If tmpLOCntnr.Layouts(arID).RenderToOutput.Trim.ToUpper = OutputDesc.Trim.ToUpper Then
                        If tmpLOCntnr.Layouts(arID).arSections IsNot Nothing AndAlso tmpLOCntnr.Layouts(arID).arSections.Count > 0 Then
                            Dim secID As Integer = 0

                            For secID = 0 To tmpLOCntnr.Layouts(arID).arSections.Count - 1
                                If tmpLOCntnr.Layouts(arID).arSections(secID).rDST.X + tmpLOCntnr.Layouts(arID).arSections(secID).rDST.Width > iWidth Then
                                    iWidth = tmpLOCntnr.Layouts(arID).arSections(secID).rDST.X + tmpLOCntnr.Layouts(arID).arSections(secID).rDST.Width
                                End If

                                If tmpLOCntnr.Layouts(arID).arSections(secID).rDST.Y + tmpLOCntnr.Layouts(arID).arSections(secID).rDST.Height > iHeight Then
                                    iHeight = tmpLOCntnr.Layouts(arID).arSections(secID).rDST.Y + tmpLOCntnr.Layouts(arID).arSections(secID).rDST.Height
                                End If

                            Next
                        End If

                    End If

                Next

            End If

        End If
        Return True
    End Function

    ''' <summary>
    ''' On success Rec takes the X of the leftmost qualifying display, Y 0, and the size needed by
    ''' the "GFX" layouts. Rec is left unchanged when False is returned.
    ''' </summary>
    Private Function CalculateProgramWindowSize(ByRef Rec As Rectangle, ByRef bSecondMonitorFound As Boolean) As Boolean
        ' X starts at 32000 so that the first qualifying display's smaller X replaces it.
        Dim recPrmLocSize As New Rectangle(32000, 0, 0, 0)

        Dim d() As Display_Settings.Display = myMonitors.Displays
        If d Is Nothing Then
            LOG.AddMSG("CalculateProgramWindowSize myMonitors.Displays was NULL", True)
            bSecondMonitorFound = False
            Return False

        End If

        If d.Length <= 0 Then
            LOG.AddMSG("CalculateProgramWindowSize myMonitors.Displays LEN 0", True)
            bSecondMonitorFound = False
            Return False

        End If

        For Each tDisp In d
            If tDisp Is Nothing Then Continue For
            LOG.AddMSG(tDisp.DeviceName & " Size= " & tDisp.m_Size.ToString & " at Location " & tDisp.m_Location.ToString & " Attached= " & tDisp.Attached.ToString & " Primary= " & tDisp.Primary.ToString, False)

            ' A display qualifies only if it is not primary, its name does not contain "DISPLAYV",
            ' its X is positive and it is attached.
            If tDisp.Primary = False And tDisp.DeviceName.ToUpper.Contains("DISPLAYV") = False And tDisp.Location.X > 0 And tDisp.Attached = True Then
                If tDisp.m_Location.X < recPrmLocSize.X Then
                    recPrmLocSize.X = tDisp.m_Location.X
                End If
                ' Runs once for each qualifying display with the same accumulating size. Because
                ' the size only grows and the layouts are the same, calls after the first give the
                ' same result.
                CalculateRequiredProgramWindowSize("GFX", recPrmLocSize.Width, recPrmLocSize.Height)
                bSecondMonitorFound = True
            End If

        Next tDisp

        ' X still at its starting value means no display qualified.
        If recPrmLocSize.X = 32000 Then
            LOG.AddMSG("CalculateProgramWindowSize Failed recPrmLocSize.X = 32000", True)
            bSecondMonitorFound = False
            Return False
        Else
            Rec = recPrmLocSize
        End If

        Return True

    End Function

#End Region

#Region "Check License Validity"

#Region "Logic for Subsequent Launch"

    ''' <summary>
    ''' The timer is stopped and disposed first, so the check runs once. An invalid license shows a
    ''' modal message and then End terminates the process. A valid license triggers CallHome at most
    ''' once per calendar date, going by LastCallHomeDate.
    ''' </summary>
    Private Sub tmrLicenseCheck_Tick(sender As Object, e As EventArgs) Handles tmrLicenseCheck.Tick
        tmrLicenseCheck.Stop()
        tmrLicenseCheck.Enabled = False
        tmrLicenseCheck.Dispose()
        Dim bWasTrialLicense As Boolean = False

        If LicenseCheck(bWasTrialLicense) = False Then
            ' No Valid License found; Shut this down
            Dim message As String = "Software license file is INVALID." & vbNewLine &
                "Please contact ObraVia at " & vbNewLine &
                "www.obravia.example or " & vbNewLine &
                " 1-555-555-0100"
            Dim caption As String = "License Error"
            Using ModalMsgBox As New diaMsgBox(message, caption, True, True, , True, , , diaMsgBox.FontSize.Font_16)
                ModalMsgBox.ShowDialog(Me)
                ModalMsgBox.Close()

                ModalMsgBox.Dispose()

            End Using

            If Me Is Nothing Or Me.IsDisposed Then Exit Sub

            End

        Else
            If Now.Date <> glob_ProgramSettings.LastCallHomeDate Then
                myClsUnlock.CallHome()
            End If
        End If

    End Sub

    ''' <summary>
    ''' True when today is on or before EndDate. An end date equal to today gives Compare 0 and is
    ''' still valid. False once today is later, or when EndDate cannot be parsed as a date.
    ''' </summary>
    Private Function TrialPeriodValid(ByVal EndDate As String) As Boolean
        Try
            Dim dt As Date = DateTime.Parse(EndDate)
            LOG.AddMSG("TrialExpires D=" & dt.Day & " M=" & dt.Month & " Y=" & dt.Year, False)
            Dim tmpRet As Integer = Date.Compare(Now.Date, CDate(EndDate))
            LOG.AddMSG("Current date " & Now.Date, False)

            If tmpRet > 0 Then
                ' Tempered Date
                Return False

            Else
                Return True

            End If

        Catch ex As Exception
            LOG.AddMSG("Error Parsing License", False)
            Return False

        End Try
    End Function

#End Region

#Region "clsUnlock"

    ''' <summary>
    ''' Passes license generation errors to the log with the same True flag used for failures
    ''' elsewhere here.
    ''' </summary>
    Private Sub myClsUnlock_LicenseGenerationError(msg As String) Handles myClsUnlock.LicenseGenerationError
        LOG.AddMSG(msg, True)
    End Sub

    ''' <summary>
    ''' Defaults the folder when the path is empty, then appends the file name. Each call appends
    ''' again, so calling it twice would double the suffix.
    ''' </summary>
    Private Sub ReadProductTypeFromFile()
        If _ProductVersionPath = "" Then _ProductVersionPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\Launchpad"
        _ProductVersionPath = _ProductVersionPath & "\lpver.dll"

    End Sub

    ''' <summary>
    ''' Counts whole days from 1970-01-01 to today and compares the count with DayOfLastEXE. A
    ''' stored value above 255 that is larger than today's count deletes the license file, ignoring
    ''' errors, and returns True. For example, stored 19000 against today 18990 returns True.
    ''' Otherwise today's count is stored when the stored value is exactly 255 or above it, and
    ''' values below 255 are left unchanged.
    ''' </summary>
    Private Function IsDateInTheFuture(ByVal sDate As String) As Boolean
        Dim specifiedDate As New DateTime(1970, 1, 1)

        Dim resultOfDateSubtraction As TimeSpan

        Dim Dy As Integer = CInt(Now.Date.Year.ToString)
        Dim Mo As Integer = CInt(Now.Date.Month.ToString)
        Dim Da As Integer = CInt(Now.Date.Day.ToString)

        ' Built from today's date at midnight, so every call on the same day yields the same
        ' whole-day count.
        resultOfDateSubtraction = (New DateTime(Dy, Mo, Da)) - specifiedDate

        LOG.AddMSG("License Check - Span " & resultOfDateSubtraction.ToString, False)

        If glob_ProgramSettings.DayOfLastEXE > 255 Then ' It should be
            If glob_ProgramSettings.DayOfLastEXE > resultOfDateSubtraction.TotalDays Then
                LOG.AddMSG("LicenseCheck - Date Mismatch", True)
                Try
                    File.Delete(_LicensePath)

                Catch ex As Exception

                End Try
                Return True

            Else
                glob_ProgramSettings.DayOfLastEXE = resultOfDateSubtraction.TotalDays

            End If

        ElseIf glob_ProgramSettings.DayOfLastEXE = 255 Then
            glob_ProgramSettings.DayOfLastEXE = resultOfDateSubtraction.TotalDays

        End If

        Return False

    End Function


#End Region

#End Region

End Class
