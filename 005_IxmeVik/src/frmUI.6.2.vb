Partial Public Class frmUI
    Inherits Form

#Region "Constructor"



#End Region

#Region "Methods"

#Region "EventHandlers"


#End Region

#Region "Private"

    ''' <summary>
    ''' Returns True only in two cases: the license file holds a date-like string that is not in the
    ''' future and passes TrialPeriodValid, or it holds a positive integer key that myClsUnlock
    ''' accepts against this machine's MAC addresses. bReboot is passed ByRef to
    ''' GetLicenseFromServer, which sets it True after it downloads a license and asks for a
    ''' restart; this method never sets it itself. Numeric keys that fail to parse or fail
    ''' validation, failed trials and empty files all delete the license file, so the next run goes
    ''' through the download path.
    ''' </summary>
    Private Function LicenseCheck(ByRef bReboot As Boolean) As Boolean

        Dim bError As Boolean = False
        ' Both paths are built only while the fields are still empty, and both resolve to the same
        ' folder under the local application data directory.
        If _LicensePath = "" Then
            Try
                _LicensePath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & _
                                         "\ObraVia\Launchpad"
            Catch ex As Exception
                bError = True
            End Try
            If bError Then
                LOG.AddMSG("Error getting SpecialFolder Path", False)
                Return False
            End If
        End If
        If _ProductVersionPath = "" Then
            Try
                _ProductVersionPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & _
                                         "\ObraVia\Launchpad"
            Catch ex As Exception
                bError = True
            End Try
            If bError Then
                LOG.AddMSG("Error getting SpecialFolder Path", False)
                Return False
            End If
        End If


        ' Only the license folder is created, but since both paths share that folder this also
        ' covers the product code file that GetLicenseFromServer may write.
        If Not IO.Directory.Exists(_LicensePath) Then
            Try
                IO.Directory.CreateDirectory(_LicensePath)
            Catch ex As Exception
                bError = True
            End Try
            If bError Then
                LOG.AddMSG("Error creating directory " & _LicensePath, False)
                Return False
            End If
        End If
        ' From here on, both fields hold full file paths, and GetLicenseFromServer uses them as
        ' the targets for the downloaded license and product code.
        _LicensePath &= "\" & "lpcfg32.dll"
        _ProductVersionPath &= "\" & "lpver.dll"


        ' With no file, the online lookup runs and may write the file and set bReboot, but this
        ' call still returns False. A downloaded license only takes effect after the restart that
        ' GetLicenseFromServer requests.
        If Not IO.File.Exists(_LicensePath) Then
            LOG.AddMSG("License file does not exist", True)
            GetLicenseFromServer(bReboot)
            Return False
        End If

        Dim sKeyFile As String = String.Empty
        ' A read failure leaves the string empty, so an unreadable file is handled like an empty
        ' one and deleted in the final Else branch.
        Try
            sKeyFile = IO.File.ReadAllText(_LicensePath).Trim()
        Catch exs As Exception
            sKeyFile = String.Empty
        End Try

        If Not sKeyFile.Trim = "" Then

            'check to see if its a date or a key.
            If sKeyFile.Contains("/") Or sKeyFile.Contains("\") Or sKeyFile.Contains("-") Then

                ' Any slash, backslash or dash sends the content down the trial-date path rather
                ' than the numeric-key path, so text like "-5" lands here too. The value is
                ' upper-cased and saved as the temporary license before it is validated, so it
                ' stays recorded even when the trial check then fails.
                glob_ProgramSettings.SoftwareTempLicense = sKeyFile.Trim.ToUpper
                SaveGlobProgramSettings()
                ' A date that is still ahead returns False but keeps the file, so the same check
                ' repeats on the next launch.
                If IsDateInTheFuture(sKeyFile) Then
                    Return False
                Else
                    ' Only a failed trial removes the file. This Delete is not wrapped in a Try,
                    ' unlike the other deletions, so an I/O error here propagates to the caller.
                    If TrialPeriodValid(sKeyFile) Then
                        Return True
                    Else
                        LOG.AddMSG("Trial Period invalid. License file will be removed.", True)

                        IO.File.Delete(_LicensePath)
                        Return False
                    End If
                End If



            Else
                ' The key starts at -1 so that it would fail the positive check below if
                ' conversion never assigned it. CInt rounds fractional text and throws for values
                ' outside Int32, such as "2147483648", which then deletes the file.
                Dim iKey As Integer = -1
                Dim bErrorConverting As Boolean = False

                Try
                    iKey = CInt(sKeyFile)
                Catch ex As Exception
                    LOG.AddMSG("Contents of license file are improperly formatted 0x01", True)
                    bErrorConverting = True
                End Try
                If bErrorConverting Then
                    LOG.AddMSG("Saved License Key is NOT valid - Removing License File", True)
                    Try
                        IO.File.Delete(_LicensePath)
                    Catch ex As Exception
                        LOG.AddMSG("Tried to delete license file. " & ex.Message, True)
                    End Try
                    Return False
                End If
                ' Zero reaches this test, because negative text already went to the date branch.
                ' It is rejected, but unlike a conversion failure the file is left in place.
                If iKey <= 0 Then
                    LOG.AddMSG("Contents of license file are improperly formatted 0x02", True)
                    Return False
                End If
                ' A hardware-valid key clears SoftwareTempLicense, so a permanent key replaces any
                ' trial value stored earlier by the date branch.
                If myClsUnlock.Validate_UnlockAgainstAllMACs(iKey) Then
                    LOG.AddMSG("Saved License Key is valid", False)
                    glob_ProgramSettings.SoftwareTempLicense = ""
                    SaveGlobProgramSettings()

                    Return True
                Else
                    LOG.AddMSG("Saved License Key is NOT valid to this hardware- Removing License File", True)
                    Try
                        IO.File.Delete(_LicensePath)
                    Catch ex As Exception
                        LOG.AddMSG("Tried to delete license file. " & ex.Message, True)
                    End Try
                    Return False
                End If
            End If
        Else
            ' Empty or unreadable content is treated as corrupt, and the file is removed so the
            ' next call takes the missing-file path and tries the server.
            LOG.AddMSG("License file is NULL - Removing License File", False)
            Try
                IO.File.Delete(_LicensePath)
            Catch ex As Exception
                LOG.AddMSG("Tried to delete license file. " & ex.Message, True)
            End Try
            LOG.AddMSG("Contents of license file are null.", True)
            Return False
        End If
    End Function
    ''' <summary>
    ''' Tries each non-empty MAC address in turn with CheckLicenseOnline. The first address that
    ''' returns content has that content written to the license file; the optional product code is
    ''' also written and its first character mapped to a model. The method then prompts for a
    ''' restart, sets bCloseLaunchPad and returns True. If no address yields content, the user is
    ''' asked for a numeric key, with the first MAC shown as the system ID. Every other outcome
    ''' returns False, including when GetMACs fails or returns no addresses.
    ''' </summary>
    Private Function GetLicenseFromServer(ByRef bCloseLaunchPad As Boolean) As Boolean
        Dim Current_MACAddresses() As String = Nothing
        Dim sensitivecontent As String = ""
        Dim Download_productcode As String = ""

        ' GetMACs fills the array ByRef. When it reports failure, everything is skipped and the
        ' method returns False.
        If myClsUnlock.GetMACs(Current_MACAddresses) Then
            If Not Current_MACAddresses Is Nothing AndAlso Current_MACAddresses.Length > 0 Then
                Dim sMAC As String = ""
                For Each singleMAC As String In Current_MACAddresses
                    sMAC = singleMAC
                    If sMAC Is Nothing Then Continue For
                    If String.IsNullOrEmpty(sMAC) Then Continue For
                    ' Each address is trimmed and upper-cased before it is logged and sent, so the
                    ' lookup does not depend on how GetMACs formats case or spacing.
                    LOG.AddMSG("Checking for license using system ID " & sMAC.ToString.Trim.ToUpper, False)
                    ' Both outputs are reset for each address so that values from an earlier
                    ' address can never be written for this one.
                    sensitivecontent = String.Empty
                    Download_productcode = String.Empty

                    If myClsUnlock.CheckLicenseOnline(sensitivecontent, sMAC.ToString.Trim.ToUpper, Download_productcode) Then
                        ' A successful call with empty content moves on to the next address
                        ' without writing anything.
                        If Not String.IsNullOrEmpty(sensitivecontent) Then

                            'write the license file to the path.
                            Try
                                ' A write failure is only logged. The method still updates
                                ' settings, shows the restart prompt and returns True.
                                IO.File.WriteAllText(_LicensePath, sensitivecontent)
                            Catch ex As Exception
                                LOG.AddMSG("Error Writing License File to Path [" & _LicensePath & "]", True)
                            End Try

                            ' The product code is optional. When it is blank, the file is not
                            ' written and LaunchPadVersion keeps its current value.
                            If Not String.IsNullOrEmpty(Download_productcode.Trim()) Then
                                'write the product code file to the path.
                                Try
                                    IO.File.WriteAllText(_ProductVersionPath, Download_productcode)
                                Catch ex As Exception
                                    LOG.AddMSG("Error Writing Product Code to Path [" & _ProductVersionPath & "]", True)
                                End Try

                                ' Only the first character of the trimmed, upper-cased code
                                ' matters: M gives MINI, P gives PRO_3G, 4 gives PRO_4k, C gives
                                ' CG, and anything else gives NotSet. For example, " c12" becomes
                                ' "C12" and selects CG.
                                If Download_productcode.Trim.ToUpper.StartsWith("M") Then
                                    glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.MINI

                                ElseIf Download_productcode.Trim.ToUpper.StartsWith("P") Then
                                    glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.PRO_3G

                                ElseIf Download_productcode.Trim.ToUpper.StartsWith("4") Then
                                    glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.PRO_4k

                                ElseIf Download_productcode.Trim.ToUpper.StartsWith("C") Then
                                    glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.CG


                                Else
                                    glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.NotSet

                                End If
                            End If
                            ' LastCallHomeDate is backdated to the start of yesterday before the
                            ' settings are persisted together with any model change.
                            glob_ProgramSettings.LastCallHomeDate = Now.Date.AddDays(-1)
                            SaveGlobProgramSettings()
                            ' The restart dialog needs a live owner form. If the form was disposed
                            ' during the online check, the method returns False even though the
                            ' files and settings were already written.
                            If Me Is Nothing Or Me.IsDisposed Then
                                Return False
                            End If
                            'Prompt to restart.
                            Using diaMyMsg As New diaMsgBox("An updated license has been downloaded. A restart is required.", "Reboot Required.", True, False, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                                ' ShowDialog blocks until the user dismisses the message, so the
                                ' close flag below is set only after the restart notice has been
                                ' seen.
                                diaMyMsg.ShowDialog(Me)
                                diaMyMsg.Close()
                                diaMyMsg.Dispose()
                            End Using

                            ' True in bCloseLaunchPad tells the caller to shut down so the new
                            ' license is read on the next start.
                            bCloseLaunchPad = True
                            Return True

                        End If


                    Else
                        ' A failed lookup is only logged, and the loop continues with the next
                        ' address.
                        LOG.AddMSG("myClsUnlock.CheckLicenseOnline FAILED", True)
                        sensitivecontent = "ASK"
                    End If
                Next
                ' Because the value is set to ASK unconditionally here, the prompt's condition
                ' reduces to the array having a non-null first entry. Execution reaches this point
                ' only when no address produced content.
                sensitivecontent = "ASK"
                If ((sensitivecontent = "ASK") Or (sensitivecontent = "")) AndAlso
                   (Current_MACAddresses IsNot Nothing AndAlso Current_MACAddresses.Length >= 1 AndAlso Current_MACAddresses(0) IsNot Nothing) Then


                    ' InputBox returns an empty string on Cancel, which the check below treats the
                    ' same as an empty key. The last two arguments set the box's screen position.
                    Dim sUserInputKey As String = InputBox("Enter License Key." & vbNewLine & "System ID: " & Current_MACAddresses(0).Trim().ToUpper, "License Key Not Found", "", 640, 0)
                    If Not sUserInputKey.Trim = "" Then

                        ' IsNumeric accepts text such as "12.5". CInt then rounds it, with
                        ' banker's rounding giving 12, while values outside the Int32 range throw
                        ' and return False.
                        If IsNumeric(sUserInputKey) Then
                            Dim iNumValueInput As Integer = 0
                            Dim bValueError As Boolean = False
                            Try
                                iNumValueInput = CInt(sUserInputKey.Trim.ToUpper)
                            Catch ex As Exception
                                bValueError = True
                            End Try

                            If bValueError Then Return False

                            If myClsUnlock.Validate_UnlockAgainstAllMACs(iNumValueInput) Then
                                Dim bErrorWriteFile As Boolean = False
                                Try
                                    ' The text is stored as typed, trimmed and upper-cased, not as
                                    ' the rounded number. LicenseCheck later parses it again with
                                    ' CInt.
                                    IO.File.WriteAllText(_LicensePath, sUserInputKey.Trim.ToUpper)
                                Catch ex As Exception
                                    bErrorWriteFile = True
                                End Try
                                ' True here means only that the validated key was saved. Unlike
                                ' the download path, bCloseLaunchPad is left unchanged and no
                                ' restart is requested.
                                If bErrorWriteFile = False Then
                                    Return True
                                Else
                                    Return False
                                End If


                            Else
                                LOG.AddMSG("License Key is NOT valid", False)
                                Return False
                            End If
                        Else
                            ' Non-numeric input is logged and falls through to the final Return
                            ' False.
                            LOG.AddMSG("License Key was NOT numeric", False)
                        End If
                    Else
                        LOG.AddMSG("License Key was NULL", False)
                    End If

                End If
            End If
        End If
        Return False

    End Function
    ''' <summary>
    ''' Does nothing unless a warranty date is stored and parses. Once the current time is past that
    ''' date, it shows the upgrade dialog unless a snooze time is set and still ahead. OK or Yes
    ''' opens the upgrade request page in the default browser, with the system name as a query
    ''' value.
    ''' </summary>
    Private Sub UpgradeReminder()
        If Not glob_ProgramSettings Is Nothing AndAlso
            Not glob_ProgramSettings.SoftwareWarrantyDate Is Nothing AndAlso
            Not glob_ProgramSettings.SoftwareWarrantyDate.Trim = "" Then
            Dim dtLic As DateTime
            Dim bLicError As Boolean = False
            Try
                ' Date.Parse uses the current culture's date format, and a failure only logs and
                ' skips the reminder.
                dtLic = Date.Parse(glob_ProgramSettings.SoftwareWarrantyDate.Trim)
            Catch ex As Exception
                LOG.AddMSG("frmUI->UpgradeReminder-> Error while parsing SaoftwareWarrantyDate Program Setting", True)
                bLicError = True
            End Try


            If bLicError = False Then

                ' The comparison uses Now with its time part. A warranty date stored without a
                ' time parses to midnight, so reminders start on the warranty day itself, while
                ' InitExternalData still treats that same day as current.
                If Date.Compare(Now, dtLic) > 0 Then 'PAST THE WARRANTY DATE

                    Dim bRemindGranted As Boolean = False
                    If Not glob_ProgramSettings Is Nothing Then
                        ' An unset snooze, which is the default DateTime tested both as Nothing
                        ' and by its text form, allows the reminder.
                        If Not glob_ProgramSettings.SnoozeRemindersUntil = Nothing Then
                            If Not glob_ProgramSettings.SnoozeRemindersUntil.ToString = "1/1/0001 12:00:00 AM" Then

                                Dim dtUntilWhen As DateTime
                                Dim bParseError As Boolean = False
                                Try
                                    dtUntilWhen = glob_ProgramSettings.SnoozeRemindersUntil
                                Catch ex As Exception
                                    LOG.AddMSG("frmUI->UpgradeReminder-> ERROR while reading SnoozeReminderUntil Value from program Settings", True)
                                    bParseError = True
                                End Try
                                If bParseError = False Then
                                    ' The reminder is granted only when the current time is
                                    ' strictly after the snooze time. Otherwise the user's snooze
                                    ' suppresses it.
                                    If Date.Compare(Now, dtUntilWhen) > 0 Then
                                        bRemindGranted = True
                                    Else
                                        'NOT OK TO REMIND BECAUSE USER CHOOSE TO SNOOZE THE REMINDER
                                        bRemindGranted = False
                                    End If
                                Else
                                    ' If the snooze value cannot be read, the method leaves
                                    ' without reminding rather than risk ignoring a snooze.
                                    bRemindGranted = False
                                    Exit Sub
                                End If
                            Else
                                bRemindGranted = True
                            End If
                        Else
                            bRemindGranted = True
                        End If
                    Else
                        bRemindGranted = False
                    End If



                    'we are passed the warranty date so check to see if are are clear to annoy the user
                    If bRemindGranted Then
                        'SHOW DIALOG AND PROMPT USER ABOUT UPGRADE
                        Dim dres As DialogResult = DialogResult.None

                        Using diaUPD As New diaUpdate
                            dres = diaUPD.ShowDialog(Me)

                            diaUPD.Close()
                            diaUPD.Dispose()
                        End Using

                        ' Either OK or Yes from the dialog counts as acceptance.
                        If dres = Windows.Forms.DialogResult.OK Or dres = Windows.Forms.DialogResult.Yes Then
                            'Launch browser to sign in and purchase update.
                            Dim sysName As String = "NA"
                            If Not glob_ProgramSettings Is Nothing Then
                                ' SystemName is appended to the query as is, and "NA" is used when
                                ' settings are missing. Any failure from Process.Start is
                                ' swallowed, so a missing browser produces no message.
                                sysName = glob_ProgramSettings.SystemName.Trim
                            End If

                            Dim sURL As String = "http://www.obravia.com/upgraderequest.php?sys=" & sysName
                            Try

                                System.Diagnostics.Process.Start(sURL)
                            Catch ex As Exception

                            End Try

                        End If
                    End If


                End If

            End If

        End If

    End Sub


    ''' <summary>
    ''' Computes two gates that only control shared-memory setup: a Windows version string
    ''' containing 10 or 11, and a warranty date of today or later. Each of the two RTD slots is
    ''' then handled the same way. A disabled slot has its translator closed, a slot with missing
    ''' settings is only logged, and a configured slot has its translator closed and reinitialized
    ''' with its port, DLL path and DTR/RTS flags. Nothing runs when glob_RTDSettings is Nothing.
    ''' </summary>
    Public Sub InitExternalData()

        If Not glob_RTDSettings Is Nothing Then
            Dim bWinVerOK As Boolean = False
            Dim sWinVer As String = glob_GetWindowsVersion()
            LOG.AddMSG("OS Version is [ " & sWinVer & " ]", False)
            ' This is a substring test, so a string such as "Windows 10 Pro" passes, as does any
            ' string that merely contains those digits.
            If Not String.IsNullOrEmpty(sWinVer) AndAlso (sWinVer.Trim.Contains("10") Or sWinVer.Trim.Contains("11")) Then bWinVerOK = True


            Dim bDateOK As Boolean = False
            ' An empty warranty date leaves bDateOK False, which blocks shared memory for both
            ' slots but does not stop the translators from opening.
            If String.IsNullOrEmpty(glob_ProgramSettings.SoftwareWarrantyDate) Then
                LOG.AddMSG("SoftwareWarrantyDate is NULL", False)

            Else
                Dim dtWar As DateTime = DateTime.MinValue

                Try
                    dtWar = Date.Parse(glob_ProgramSettings.SoftwareWarrantyDate)
                Catch ex As Exception
                    ' An unparsable date falls back to MinValue, which the next test treats the
                    ' same as having no date.
                    dtWar = DateTime.MinValue
                End Try

                If Date.Compare(dtWar, DateTime.MinValue) <> 0 Then
                    ' Comparing against today's date with >= means a warranty that ends today
                    ' still counts as current.
                    If Date.Compare(dtWar, Now.Date) >= 0 Then
                        LOG.AddMSG("SoftwareWarrantyDate is Current", False)
                        bDateOK = True
                    End If
                End If
            End If


            If glob_RTDSettings.RTD1_Enabled Then
                LOG.AddMSG("Configuring RTD #1", False)

                Dim sPort1 As String = glob_RTDSettings.RTD1_Connection
                Dim sDLLPath1 As String = glob_RTDSettings.RTD1_DLLPath
                Dim sOnConnect1 As String = glob_RTDSettings.RTD1_OnConnectMessage

                ' Slot 1 is skipped only when the port is empty, whereas slot 2 also requires a
                ' DLL path.
                If sPort1 = "" Then
                    LOG.AddMSG("#1 External Data Port is set to active, but no COM port data has been saved.", False)
                Else
                    'initialize the translator for port 1
                    UcExternalData1.CloseTranslator()
                    ' The translator is closed just before this point, so running the method again
                    ' after a settings change replaces the existing connection.
                    LOG.AddMSG("Opening RTD1: " & glob_RTDSettings.RTD1_DLLPath _
                                & " ,RTS=" & glob_RTDSettings.RTD1_UseRTS.ToString _
                                & " ,DTR=" & glob_RTDSettings.RTD1_UseDTR.ToString _
                                & " ,onConnect=" & sOnConnect1, False)

                    Me.UcExternalData1._ConMeth.OnConnectMessage = sOnConnect1
                    Me.UcExternalData1.InitializeTranslator(sPort1, sDLLPath1, glob_RTDSettings.RTD1_UseDTR, glob_RTDSettings.RTD1_UseRTS)

                    ' Shared memory needs the slot option and both gates. Each slot uses its own
                    ' fixed name, so the two slots never share a block.
                    If glob_RTDSettings.RTD1_SharedMemory And bWinVerOK And bDateOK Then
                        LOG.AddMSG("ConfigureSharedMemory(LaunchPadRTD1", False)
                        UcExternalData1.ConfigureSharedMemory("LaunchPadRTD1")
                    End If
                End If
            Else 'RTD#1 is not enabled
                LOG.AddMSG("RTD #1 is not in use", False)
                ' Closing here makes turning a slot off stop any translator started by an earlier
                ' call.
                UcExternalData1.CloseTranslator()

            End If

            If glob_RTDSettings.RTD2_Enabled Then
                LOG.AddMSG("Configuring RTD #2", False)

                Dim sPort2 As String = glob_RTDSettings.RTD2_Connection
                Dim sDLLPath2 As String = glob_RTDSettings.RTD2_DLLPath
                Dim sOnConnect2 As String = glob_RTDSettings.RTD2_OnConnectMessage

                If sPort2 = "" Or sDLLPath2 = "" Then
                    LOG.AddMSG("#2 External Data Port is set to active, but no COM port data has been saved.", False)

                Else
                    'initialize the translator for port 2
                    UcExternalData2.CloseTranslator()
                    LOG.AddMSG("Opening RTD2: " & glob_RTDSettings.RTD2_DLLPath _
                               & " ,RTS=" & glob_RTDSettings.RTD2_UseRTS.ToString _
                               & " ,DTR=" & glob_RTDSettings.RTD2_UseDTR.ToString _
                               & " ,onConnect=" & sOnConnect2, False)
                    Me.UcExternalData2._ConMeth.OnConnectMessage = sOnConnect2
                    Me.UcExternalData2.InitializeTranslator(sPort2, sDLLPath2, glob_RTDSettings.RTD2_UseDTR, glob_RTDSettings.RTD2_UseRTS)



                    If glob_RTDSettings.RTD2_SharedMemory And bWinVerOK And bDateOK Then
                        LOG.AddMSG("ConfigureSharedMemory(LaunchPadRTD2", False)
                        UcExternalData2.ConfigureSharedMemory("LaunchPadRTD2")
                    End If
                End If

            Else  'rtd2 is not enabled
                LOG.AddMSG("RTD #2 is not in use", False)
                UcExternalData2.CloseTranslator()
            End If

        End If

    End Sub
    ''' <summary>
    ''' Configures the two XML parser controls from the RTD settings. For each one, the timer is
    ''' stopped first. A NotUsed source clears the control; otherwise the source type, credentials,
    ''' path and XPath definition are copied, the refresh time is clamped, and the timer is
    ''' restarted. The early Exit Sub for parser 2 comes last, so it skips only parser 2's setup.
    ''' </summary>
    Public Sub InitStatCrew()

        ' The second parser control is made visible even when it ends up unused and cleared.
        UcStatCrew2.Visible = True
        If glob_RTDSettings.StatCrewXMLSrcType = clsRTDSettings.XMLSourceType.NotUsed Then
            LOG.AddMSG("XML Parser #1 - Not in use", False)
            UcStatCrew1.StopTimer()
            UcStatCrew1.ClearAll()
        Else
            LOG.AddMSG("Loading XML Parser #1", False)
            UcStatCrew1.StopTimer()

            With Me.UcStatCrew1
                ' CType converts between the two enums by their underlying numeric values, so both
                ' enums must keep matching values.
                ._srctype = CType(glob_RTDSettings.StatCrewXMLSrcType, ucStatCrew.XMLSrcType)
                ._FTPPassword = glob_RTDSettings.StatCrewFTP_PWD
                ._FTPUsername = glob_RTDSettings.StatCrewFTP_Un
                ._HTTPUsername = glob_RTDSettings.StatCrewHTTP_Un
                ._HTTPPassword = glob_RTDSettings.StatCrewHTTP_PWD
                .XMLSrcPath = glob_RTDSettings.StatCrewXMLPath
                .XPathDefinitionFile = glob_RTDSettings.StatCrewXPathDef
                LOG.AddMSG("XML Parser #1 SRCType = " & UcStatCrew1._srctype.ToString, False)
                LOG.AddMSG("XML Parser #1 XMLPath = " & glob_RTDSettings.StatCrewXMLPath, False)
                LOG.AddMSG("XML Parser #1 XML Def File = " & glob_RTDSettings.StatCrewXPathDef, False)

                ' A non-numeric stored value is overwritten with "30" on the settings object
                ' itself. It is not saved here.
                If Not IsNumeric(glob_RTDSettings.StatCrewRefreshTimeInSeconds) Then

                    glob_RTDSettings.StatCrewRefreshTimeInSeconds = "30"
                End If
                Dim ts1 As Integer = CInt(glob_RTDSettings.StatCrewRefreshTimeInSeconds)
                ' Values from 1 to 120 seconds are accepted. For example, 120 is kept, while 0 or
                ' 300 falls back to 30.
                If ts1 >= 1 And ts1 < 121 Then
                    UcStatCrew1.RefreshTime = ts1
                Else
                    ts1 = 30
                    UcStatCrew1.RefreshTime = ts1
                End If

                UcStatCrew1.StartTimer()
            End With
        End If


        'SECOND STATCREW
        If glob_RTDSettings.StatCrew2XMLSrcType = clsRTDSettings.XMLSourceType.NotUsed Then
            LOG.AddMSG("XML Parser #2 - Not in use", False)
            UcStatCrew2.StopTimer()
            UcStatCrew2.ClearAll()
            Exit Sub
        End If
        LOG.AddMSG("Loading XML Parser #2", False)

        UcStatCrew2.StopTimer()

        With Me.UcStatCrew2

            ._srctype = CType(glob_RTDSettings.StatCrew2XMLSrcType, ucStatCrew.XMLSrcType)
            ._FTPPassword = glob_RTDSettings.StatCrew2FTP_PWD
            ._FTPUsername = glob_RTDSettings.StatCrew2FTP_Un
            ._HTTPUsername = glob_RTDSettings.StatCrew2HTTP_Un
            ._HTTPPassword = glob_RTDSettings.StatCrew2HTTP_PWD

            .XMLSrcPath = glob_RTDSettings.StatCrew2XMLPath
            .XPathDefinitionFile = glob_RTDSettings.StatCrew2XPathDef
            LOG.AddMSG("XML Parser #2 SRCType = " & UcStatCrew2._srctype.ToString, False)
            LOG.AddMSG("XML Parser #2 XML Path = " & glob_RTDSettings.StatCrew2XMLPath, False)
            LOG.AddMSG("XML Parser #2 XML Def File = " & glob_RTDSettings.StatCrew2XPathDef, False)

            ' Same normalization as parser 1: a non-numeric setting is replaced with "30" in
            ' memory before conversion.
            If Not IsNumeric(glob_RTDSettings.StatCrew2RefreshTimeInSeconds) Then
                glob_RTDSettings.StatCrew2RefreshTimeInSeconds = "30"
            End If

            Dim ts2 As Integer = CInt(glob_RTDSettings.StatCrew2RefreshTimeInSeconds)
            ' Same 1 to 120 range as parser 1, with 30 used for anything outside it.
            If ts2 >= 1 And ts2 < 121 Then
                UcStatCrew2.RefreshTime = ts2
            Else
                ts2 = 30
                UcStatCrew2.RefreshTime = ts2
            End If

            UcStatCrew2.StartTimer()
        End With
    End Sub

#End Region


    ''' <summary>
    ''' Finds the default button size by creating and disposing a throwaway ucMediaBtn, then works
    ''' out how many buttons fit across Panel1 minus a scroll bar. It resizes Panel1 through Panel10
    ''' to that row width and fills each panel with the same number of buttons, numbered
    ''' consecutively across panels. iMaxButtonIndex ends as the total button count.
    ''' </summary>
    Private Sub Setup_4_AddUCMediaBtns_NEW()
        Dim myButton As New ucMediaBtn
        Dim defSize As Size = myButton.Size
        myButton.Dispose()

        ' A zero width would make the division below meaningless, so no buttons are created.
        If defSize.Width <= 0 Then Exit Sub


        ' With Panel1 at 1017 pixels, a 17-pixel scroll bar and 100-pixel buttons, 1000 / 100
        ' gives 10 per row. Max keeps at least one button when the panel is narrower than a
        ' button. btnPages is then Floor(150 / 10) = 15 rows, and with 7 per row it would be 21
        ' rows, or 147 buttons.
        Dim ButtonsPerX As Integer = Math.Max(1, CInt(Math.Floor(((Panel1.Width - SystemInformation.VerticalScrollBarWidth) / defSize.Width))))
        Dim btnPages As Integer = CInt(Math.Floor(150 / ButtonsPerX))

        ' This is the pixel width of one full row, 10 × 100 = 1000 in the example, and it is
        ' applied to all ten panels.
        Dim iButtonsThatFit As Integer = (ButtonsPerX * defSize.Width)

        ' Panel names are built as text from Panel1 to Panel10, and they must exist as direct
        ' children of the form for the lookups by name to find them.
        For x As Integer = 1 To 10
            Dim sPanelName As String = "Panel" & x.ToString
            AdjustPanelSize_Location(sPanelName, iButtonsThatFit)

        Next

        Dim iButtonsPerBtnPage As Integer = ButtonsPerX * btnPages

        Dim ButtonCounter As Integer = 0
        Dim btnSetNumb As Integer = 0
        Dim btnX As Integer = 0
        '10 button pages
        btnSetNumb = 1
        Do While btnSetNumb <= 10
            log_dspl("Adding ButtonPage #" & btnSetNumb.ToString)

            For btnX = 1 To iButtonsPerBtnPage
                '-------------------------------------------------------
                Dim btn = New ucMediaBtn
                ' Name and both Tags carry the global index. In the 150-per-panel example, panel 1
                ' holds 0 to 149 and panel 2 holds 150 to 299.
                btn.Name = "Button" & ButtonCounter

                btn.Tag = ButtonCounter
                btn.picbox_ThumbNail.Tag = ButtonCounter
                If Not glob_ProgramSettings Is Nothing Then
                    btn.UseDefaultStyle = glob_ProgramSettings.MediaBTN_DefaultStyle
                End If

                Add_ucMediaButtonToPanel("Panel" & btnSetNumb.ToString, btn)
                ButtonCounter += 1
            Next
            btnSetNumb += 1
        Loop
        ' The total count is one past the last index assigned.
        iMaxButtonIndex = ButtonCounter

        Refresh_PanelByName("Panel1")

    End Sub
    ''' <summary>
    ''' Matches the name after trimming and ignoring case, searches only the form's top-level
    ''' controls, and refreshes the first match. An unknown name does nothing.
    ''' </summary>
    Private Sub Refresh_PanelByName(sPanelName As String)
        If String.IsNullOrEmpty(sPanelName.Trim) Then Return
        For Each ctrl As Control In Me.Controls
            If ctrl Is Nothing Then Continue For
            If ctrl.Name.Trim.ToLower = sPanelName.Trim.ToLower Then
                ctrl.Refresh()
                Return
            End If

        Next
    End Sub

    ''' <summary>
    ''' Me.Controls(name) returns Nothing for an unknown panel, so Controls.Add then throws. The
    ''' Catch logs it, and the button is neither placed nor wired to handlers.
    ''' </summary>
    Private Sub Add_ucMediaButtonToPanel(sPanelName As String, ByRef btn As ucMediaBtn)
        If String.IsNullOrEmpty(sPanelName.Trim) Then Exit Sub
        If btn Is Nothing Then Exit Sub

        btn.Margin = New Padding(0, 1, 1, 1)
        Try
            CType(Me.Controls(sPanelName), Panel).Controls.Add(btn)

            ' The same form-level handlers serve every button, and they are attached only after
            ' the button has been placed successfully.
            AddHandler btn._MouseUp, AddressOf myMouseUp
            AddHandler btn._DoubleClick, AddressOf myMouseDblClick
            AddHandler btn.clsMediaBtnUpdate_Loop, AddressOf UpdateClsMediaBtn_Loop
            AddHandler btn.clsMediaBtnUpdate_BugOverlay, AddressOf UpdateClsMediaBtn_ShowBug
            AddHandler btn.clsMediaBtnUpdate_Transition, AddressOf UpdateClsMediaBtn_Transition
        Catch ex As Exception
            LOG.AddMSG("Add_ucMediaButtonToPanel Failed to find control " & sPanelName, True)
        End Try


    End Sub


#End Region


End Class
