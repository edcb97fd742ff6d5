Imports System.IO

Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

  Private Sub tmrGetPreviewVideoFormat_Tick(sender As Object, e As System.EventArgs) Handles tmrGetPreviewVideoFormat.Tick
    tmrGetPreviewVideoFormat.Enabled = False

    Dim iNumSources As Integer = mvp.getPreviewSignCount
    Dim subSignID As Short = 0
    Dim K As Short = 0
    Dim scSourceIDs As Short
    Dim iCurInputIdx = 1 'blackmagic uses input idx's 1-4 instead of our standard 0 to 3. So account for that by initilizing this to 1 instead of 0 and increase the value by 1, not 2 each time thru the for/next
    Dim lCurSourceFormat As String

    scSourceIDs = 10000
    For K = 0 To iNumSources - 1
      lCurSourceFormat = ""
      lCurSourceFormat = mvp.getVideoSignalFormat(scSourceIDs, subSignID)
      scSourceIDs = scSourceIDs + 1

      If lCurSourceFormat.Contains("Unknown") Then lCurSourceFormat = "No Source"
      If lCurSourceFormat.Trim = "" Then lCurSourceFormat = "No Source"
      lCurSourceFormat = lCurSourceFormat.Replace(",", " ") '--- or your INI won't save properly, as the INI reader uses commas for delimeters

      Select Case iCurInputIdx
        Case 4 : glob_BlackmagicSetings.Switcher_Input4_ShortDesc = lCurSourceFormat
        Case 3 : glob_BlackmagicSetings.Switcher_Input3_ShortDesc = lCurSourceFormat
        Case 2 : glob_BlackmagicSetings.Switcher_Input2_ShortDesc = lCurSourceFormat
        Case 1 : glob_BlackmagicSetings.Switcher_Input1_ShortDesc = lCurSourceFormat
      End Select

      iCurInputIdx = iCurInputIdx + 1
    Next

    tmrGetPreviewVideoFormat.Enabled = True

  End Sub


  Private Function CheckForSystemName() As String
    Dim sysname As String = glob_ProgramSettings.SystemName

    sysname = sysname.Trim
    If String.IsNullOrEmpty(sysname) Then
      'then let's try getting the system name in a more resilient manner
      Dim strBackupSystemNameStorageFilePath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\Launchpad\sysname.bu"

      If System.IO.File.Exists(strBackupSystemNameStorageFilePath) Then
        Dim tmpSysName As String = ""
        tmpSysName = System.IO.File.ReadAllText(strBackupSystemNameStorageFilePath)
        tmpSysName = tmpSysName.Trim
        If Not String.IsNullOrEmpty(tmpSysName) Then
          sysname = tmpSysName
        End If
      End If

      If String.IsNullOrEmpty(sysname.Trim) Then
        Dim sbTXT As New System.Text.StringBuilder
        sbTXT.Append("It appears this system does not have a name." & vbCrLf)
        sbTXT.Append("Please enter a name in the box below. This will help identify this system in the future.")
        sysname = InputBox(sbTXT.ToString, "Please Enter a System Name", "", 600 / 1, 0)
        sysname = CleanString4Paths(sysname.Trim)
        System.IO.File.WriteAllText(strBackupSystemNameStorageFilePath, sysname.Trim, System.Text.Encoding.ASCII)
        glob_ProgramSettings.SystemName = sysname
        SaveGlobProgramSettings()
      Else
        glob_ProgramSettings.SystemName = sysname
        SaveGlobProgramSettings()
      End If
    End If

    Return sysname

  End Function

  Private Function CalculateRequiredProgramWindowSize(ByVal OutputDesc As String, ByRef iWidth As Integer, ByRef iHeight As Integer) As Boolean
    If OutputDesc.Trim = "" Then Exit Function

    '------ LOOK THRU EACH SEGMENT

    If Not (tmpLOCntnr Is Nothing) AndAlso Not (tmpLOCntnr.Layouts Is Nothing) AndAlso Linq.Enumerable.Count(tmpLOCntnr.Layouts) > 0 Then
      Dim curLayout As Integer = 0
      For curLayout = 0 To Linq.Enumerable.Count(tmpLOCntnr.Layouts) - 1
        If tmpLOCntnr.Layouts(curLayout).RenderToOutput.Trim.ToUpper = OutputDesc.Trim.ToUpper Then
          '---- THIS IS CURRENT DVI LAYOUT
          If Not (tmpLOCntnr.Layouts(curLayout).arSections Is Nothing) AndAlso Linq.Enumerable.Count(tmpLOCntnr.Layouts(curLayout).arSections) > 0 Then
            Dim curSection As Integer = 0
            For curSection = 0 To Linq.Enumerable.Count(tmpLOCntnr.Layouts(curLayout).arSections) - 1

              If tmpLOCntnr.Layouts(curLayout).arSections(curSection).rDST.X + tmpLOCntnr.Layouts(curLayout).arSections(curSection).rDST.Width > iWidth Then
                iWidth = tmpLOCntnr.Layouts(curLayout).arSections(curSection).rDST.X + tmpLOCntnr.Layouts(curLayout).arSections(curSection).rDST.Width
              End If


              If tmpLOCntnr.Layouts(curLayout).arSections(curSection).rDST.Y + tmpLOCntnr.Layouts(curLayout).arSections(curSection).rDST.Height > iHeight Then
                iHeight = tmpLOCntnr.Layouts(curLayout).arSections(curSection).rDST.Y + tmpLOCntnr.Layouts(curLayout).arSections(curSection).rDST.Height
              End If

            Next

          End If
        End If

      Next

    End If

    Return True
  End Function

  Private Function CalculateProgramWindowSize(ByRef Rec As Rectangle, ByRef bSecondMonitorFound As Boolean) As Boolean
    Dim tmpMaxWindowSize As New Rectangle '--- unilaterally maximized window sixe (e.g. extends to upper left corner of secondary monitor) ((so assume y = 0))
    tmpMaxWindowSize.X = 32000 '---- e.g.  assume whole screen is one large desktop, then set this value to the lowest X value we find
    tmpMaxWindowSize.Y = 0

    Dim m As Display_Settings.Display
    Dim MList() As Display_Settings.Display = myMonitors.Displays
    If MList Is Nothing Then bSecondMonitorFound = False : Return False
    If MList.Length <= 0 Then bSecondMonitorFound = False : Return False

    For Each m In MList
      LOG.AddMSG(m.DeviceName & " Size= " & m.m_Size.ToString & " at Location " & m.m_Location.ToString & " Attached= " & m.Attached.ToString & " Primary= " & m.Primary.ToString, False)

      If Not m.Primary And Not m.DeviceName.ToUpper.Contains("DISPLAYV") And m.Location.X > 0 And m.Attached Then
        If m.m_Location.X < tmpMaxWindowSize.X Then tmpMaxWindowSize.X = m.m_Location.X
        CalculateRequiredProgramWindowSize("DVI", tmpMaxWindowSize.Width, tmpMaxWindowSize.Height)

        bSecondMonitorFound = True
      End If
    Next

    If tmpMaxWindowSize.X = 32000 Then bSecondMonitorFound = False : Return False
    Rec = tmpMaxWindowSize
    Return True

    '----------
  End Function




  Private Sub frmUI_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

  End Sub

#Region "License Stuff"

  Private Sub tmrLicenseCheck_Tick(sender As Object, e As EventArgs) Handles tmrLicenseCheck.Tick
    tmrLicenseCheck.Stop()
    tmrLicenseCheck.Enabled = False : tmrLicenseCheck.Dispose()

    If LicenseCheck() = False Then
      '------ Launch Update Window
      Dim result As DialogResult
      Dim DM As New diaMsgBox("Software license file is INVALID." & vbCrLf & "Please contact ObraVia at " & vbCrLf & "www.obravia.example or " & vbCrLf & " 1-555-555-0100", "License Error", True, True, False, True, False, 1)

      Try
        result = DM.ShowDialog(Me)
        DM.Close() : DM.Dispose()
      Finally
        If Not (DM Is Nothing) Then CType(DM, IDisposable).Dispose()
      End Try

      If Me Is Nothing Or Me.IsDisposed Then Exit Sub
      End
    Else
      '---- Once per day, call home
      If Now.Date = glob_ProgramSettings.LastCallHomeDate Then Exit Sub 'we already called home once today
      myClsUnlock.CallHome()
    End If


  End Sub


  Private Function TrialPeriodValid(ByVal EndDate As String) As Boolean
    'MM/VV/YYYY format
    Dim TL As Date
    Try
      TL = Date.Parse(EndDate)
      LOG.AddMSG("TrialExpires D=" & TL.Day & " M=" & TL.Month & " Y=" & TL.Year, False)
      Dim compResults As Integer = Date.Compare(Now.Date, CDate(EndDate))
      LOG.AddMSG("Current date " & Now.Date, False)

      '------ For License Issue repoted on 9-3-2016
      If compResults > 0 Then
        Return False 'Trial is expired
      Else
        Return True
      End If

    Catch ex As Exception
      LOG.AddMSG("Error Parsing License", False)
      Return False
    End Try

  End Function


  Private Sub myClsUnlock_LicenseGenerationError(msg As String) Handles myClsUnlock.LicenseGenerationError
    LOG.AddMSG(msg, True)
  End Sub
  Private Function LicenseCheck() As Boolean

    '------ If we have an unlocked version, save the key 
    If _LicensePath = "" Then _LicensePath = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\Launchpad"
    If _ProductVersionPath = "" Then _ProductVersionPath = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\Launchpad"
    If (Not Directory.Exists(_LicensePath)) Then Directory.CreateDirectory(_LicensePath)
    _LicensePath &= "\lpcfg32.dll"
    _ProductVersionPath &= "\lpver.dll" 'this holds the operating mode of the product: launchPad3M (mini) or launchPad3P (pro)

    Dim LicStr As String

    '------ Validate Warranty License
    If File.Exists(_LicensePath) = True Then

      '------ Read Warranty license
      LicStr = File.ReadAllText(_LicensePath)
      '------ Validate license is Warranty License
      If LicStr.Trim <> "" Then
        LicStr = LicStr.Trim
        If LicStr.Contains("/") = True Or LicStr.Contains("\") = True Or LicStr.Contains("-") = True Then
          glob_ProgramSettings.SoftwareTempLicense = LicStr.Trim.ToUpper()
          SaveGlobProgramSettings()
          Dim TD2 As New Date(1970, 1, 1)
          Dim dTD As Date = New Date(CInt(Now.Date.Year.ToString), CInt(Now.Date.Month.ToString), CInt(Now.Date.Day.ToString))
          Dim TSPN As TimeSpan = dTD - TD2
          LOG.AddMSG("License Check - Span " & TSPN.ToString, False)

          If glob_ProgramSettings.DayOfLastEXE > 255 Then
            'Then the program has been run sometime in the past
            If glob_ProgramSettings.DayOfLastEXE > TSPN.TotalDays Then
              LOG.AddMSG("LicenseCheck - Date Mismatch", True)
              File.Delete(_LicensePath)
              Return False
            Else : glob_ProgramSettings.DayOfLastEXE = TSPN.TotalDays
            End If
          ElseIf glob_ProgramSettings.DayOfLastEXE = 255 Then
            glob_ProgramSettings.DayOfLastEXE = TSPN.TotalDays
          End If
          If TrialPeriodValid(LicStr) = True Then
            Return True
          Else
            '---- Remove license file
            LOG.AddMSG("Trial Period invalid. License file will be removed.", True)
            File.Delete(_LicensePath)
            Return False
          End If '------ If Trail period valid
        Else
          'try to convert to an Int32. If Not an int 32 then there is a problem with the file.
          Dim iFinal As Integer = -1, bProblem As Boolean = False
          Try
            iFinal = CInt(LicStr)
          Catch ex As Exception
            LOG.AddMSG("Contents of license file are improperly formatted 0x01", True)
            bProblem = True
          End Try

          If bProblem = True Then
            LOG.AddMSG("Saved License Key is NOT valid - Removing License File", True)
            Try
              File.Delete(_LicensePath)
            Catch ex As Exception
              LOG.AddMSG("Tried to delete license file. " & ex.Message, True)
            End Try
          Else
            If iFinal <= 0 Then
              LOG.AddMSG("Contents of license file are improperly formatted 0x02", True)
            Else

              If myClsUnlock.Validate_UnlockAgainstAllMACs(iFinal) = True Then
                LOG.AddMSG("Saved License Key is valid", False)
                glob_ProgramSettings.SoftwareTempLicense = ""
                SaveGlobProgramSettings()
                Return True
              Else
                LOG.AddMSG("Saved License Key is NOT valid to this hardware- Removing License File", True)
                Try
                  File.Delete(_LicensePath)
                Catch ex As Exception
                  LOG.AddMSG("Tried to delete license file. " & ex.Message, True)
                End Try
                Return False
              End If
            End If
          End If
        End If
      Else
        LOG.AddMSG("License file is NULL - Removing License File", False)
        Try
          File.Delete(_LicensePath)
        Catch ex As Exception
          LOG.AddMSG("Tried to delete license file. " & ex.Message, True)
        End Try
        LOG.AddMSG("Contents of license file are null.", True)
        Return False
      End If
    Else
      LOG.AddMSG("License file does not exist", True)

      Dim arSystemMACs() As String = {}
      Dim strSystemFoundOfflineUnlockCode As String = ""
      Dim strSystemFoundProductVersionType As String = ""

      '---------------------------------------------------
      '------ This loop attempt to gawk for a valid license key online, given a couple system MACs (which connect to a known valid license on the loading computers MACs are NOT VALID licenses, so we cannot check just one, we must check all we can find for a valid license. if one does not come throgh it could still be buyer's valid license!)
      '---------------------------------------------------
      If myClsUnlock.GetMACs(arSystemMACs) AndAlso Not arSystemMACs Is Nothing AndAlso arSystemMACs.Length > 0 Then
        Dim strDeviceMAC As String = ""
        For Each strDeviceMAC In arSystemMACs
          If Not strDeviceMAC.Trim.ToUpper = "" Then

            LOG.AddMSG("Checking for license using system ID " & strDeviceMAC.Trim.ToUpper, False)

            strSystemFoundOfflineUnlockCode = ""
            strSystemFoundProductVersionType = ""
            If myClsUnlock.CheckLicenseOnline(strSystemFoundOfflineUnlockCode, strDeviceMAC.Trim.ToUpper, strSystemFoundProductVersionType) Then

              If Not strSystemFoundOfflineUnlockCode.Trim = "" Then
                Call File.WriteAllText(_LicensePath, strSystemFoundOfflineUnlockCode)

                If Not strSystemFoundProductVersionType.Trim = "" Then
                  Call File.WriteAllText(_ProductVersionPath, strSystemFoundProductVersionType)

                  If strSystemFoundProductVersionType.Trim.ToUpper.StartsWith("M") Then
                    glob_ProgramSettings.MiniMode = True
                  ElseIf strSystemFoundProductVersionType.Trim.ToUpper.StartsWith("P") Then
                    glob_ProgramSettings.MiniMode = False
                  Else
                    glob_ProgramSettings.MiniMode = True
                  End If

                End If

                glob_ProgramSettings.LastCallHomeDate = Now.Date.AddDays(-1) '--- set last callhome date to yesterday (so that next time it will appear to have not called home yet today)
                SaveGlobProgramSettings()

                If Me Is Nothing Or Me.IsDisposed Then Exit Function

                '------ Launch Update Window
                Dim DM As New diaMsgBox("An updated license has been downloaded. A restart is required.", "Reboot Required.", True, False, False, True, False, 1)
                Try
                  Call DM.ShowDialog(Me)
                  DM.Close() : DM.Dispose()
                Finally
                  If Not (DM Is Nothing) Then CType(DM, IDisposable).Dispose()
                End Try

                bConfirmFormClose = False : Call Me.Close()
                Exit Function

              End If

            Else : strSystemFoundOfflineUnlockCode = "ASK"

            End If

          End If
        Next

        '------------------------------------------
        '---------------------------------------------------
        '------ If the attempt to gawk for a valid license key online, given a couple system MACs (which connect to a known valid license on the loading computers MACs are NOT VALID licenses, so we cannot check just one, we must check all we can find for a valid license. if one does not come throgh it could still be buyer's valid license!) do not come up with a valid license, then we will ask the user for their license key
        strSystemFoundOfflineUnlockCode = "ASK"

        '------ Code inspecitons says GetMACs has a side effect of returning an empty array even if its is NULL, but I dont think that is possible
        '------ let's address that (just as he suggests) if I'm wrong. For now we'll throw a code inspeciton warning by explicitly referencing an array element from the NULL or possibly). But it is very unlikely it has not been set by a call to [GetMACs] 
        If (strSystemFoundOfflineUnlockCode = "ASK") Or (strSystemFoundOfflineUnlockCode = "") Then
          If Not (arSystemMACs Is Nothing) AndAlso arSystemMACs.Length >= 1 AndAlso Not (arSystemMACs(0) Is Nothing) Then

            LicStr = InputBox("Enter License Key." & vbNewLine & "System ID: " & arSystemMACs(0).Trim.ToUpper, "License Key Not Found", "", 640 \ 1, 0)
            If LicStr.Trim <> "" Then
              If IsNumeric(LicStr) Then
                Dim bNotAnInteger As Boolean = False 'we just converted the license key to an integer, but is it within range? It not, CINT sets to NULL and throws and exception. So let's live dangerously, and allow such exceptions to be thrown (should never happen). otherwise I sack a bunch of code (VS inspection) telling us to set this to NULL which will cause other problems, even if it never occurs
                Dim iFinal As Integer = 0
                Try
                  iFinal = CInt(LicStr.Trim.ToUpper) 'was able to parse this integer
                Catch ex As Exception
                  bNotAnInteger = True
                  Return False 'not a VALID License Key
                End Try

                If bNotAnInteger Then Exit Function
                If myClsUnlock.Validate_UnlockAgainstAllMACs(iFinal) Then
                  File.WriteAllText(_LicensePath, LicStr.Trim.ToUpper)
                  Return True
                Else
                  LOG.AddMSG("License Key is NOT valid", False)
                  Return False
                End If
              Else
                LOG.AddMSG("License Key was NOT numeric", False)
                Return False
              End If
            Else
              LOG.AddMSG("License Key was NULL", False)
              Return False
            End If
          End If
        End If

      End If


    End If

  End Function

#End Region


  Private Sub UpgradeReminder()
    If Not glob_ProgramSettings Is Nothing AndAlso Not glob_ProgramSettings.SoftwareWarrantyDate Is Nothing AndAlso glob_ProgramSettings.SoftwareWarrantyDate.Trim <> "" Then
      Dim b As Boolean = False
      Dim dtWarranty As Date
      Try
        dtWarranty = Date.Parse(glob_ProgramSettings.SoftwareWarrantyDate.Trim)

      Catch ex As Exception
        LOG.AddMSG("frmUI->UpgradeReminder-> Error while parsing SaoftwareWarrantyDate Program Setting", True)
        b = True
      End Try

      If Not b Then
        If Now > dtWarranty Then
          '------ WARRANTY HAS EXPIRED
          Dim SnoozeActive As Boolean = False
          If Not glob_ProgramSettings Is Nothing Then
            If glob_ProgramSettings.SnoozeRemindersUntil <> Nothing Then
              If glob_ProgramSettings.SnoozeRemindersUntil.ToString <> "1/1/0001 12:00:00 AM" Then
                'VALID SNOOZE TIME SAVED IN SETTINGS
                'is the snooze time exceeded?
                Dim bGotSnoozeDate As Boolean = False
                Dim dtSnooze As Date
                Try
                  dtSnooze = glob_ProgramSettings.SnoozeRemindersUntil
                Catch ex As Exception
                  LOG.AddMSG("frmUI->UpgradeReminder-> ERROR while reading SnoozeReminderUntil Value from program Settings", True)
                  bGotSnoozeDate = True
                End Try

                If Not bGotSnoozeDate Then
                  If Now > dtSnooze Then
                    'Snooze period has passed
                    SnoozeActive = True
                  Else
                    'snooze instruction still active!
                    SnoozeActive = False
                  End If
                Else
                  SnoozeActive = False
                  Exit Sub
                End If

              Else
                'No proper date saved in snooze field in program settings
                SnoozeActive = True
              End If
            Else
              SnoozeActive = True
            End If
          Else
            SnoozeActive = False
          End If

          If SnoozeActive Then
            Dim result As DialogResult = Windows.Forms.DialogResult.None

            Dim diaUpgrade As New diaUpdate
            Try
              result = diaUpgrade.ShowDialog(Me)
              diaUpgrade.Close() : diaUpgrade.Dispose()
            Finally
              If Not (diaUpgrade Is Nothing) Then CType(diaUpgrade, IDisposable).Dispose()
            End Try
            If result = Windows.Forms.DialogResult.OK Or result = Windows.Forms.DialogResult.Yes Then
              '------ 
              Dim sSyName As String = "NA"
              If Not glob_ProgramSettings Is Nothing Then sSyName = glob_ProgramSettings.SystemName.Trim
              Dim sURL As String = "http://www.obravia.example/upgraderequest.php?sys=" & Uri.EscapeDataString(sSyName)
              System.Diagnostics.Process.Start(sURL)
            End If
          End If
        End If
      End If
    End If
  End Sub

  Public Sub InitExternalData()
    If glob_RTDSettings.RTD1_Enabled = True Then
      LOG.AddMSG("Configuring RTD #1", False)
      Dim tmpOBJ_RealTimeDataTranslator_ConnectionID As String = glob_RTDSettings.RTD1_Connection
      Dim tmpOBJ_RealTimeDataTranslator_DLLPath As String = glob_RTDSettings.RTD1_DLLPath
      If tmpOBJ_RealTimeDataTranslator_ConnectionID <> "" Then
        UcExternalData1.CloseTranslator()
        LOG.AddMSG("Opening RTD1: " & glob_RTDSettings.RTD1_DLLPath & " ,RTS=" & glob_RTDSettings.RTD1_UseRTS.ToString & " ,DTR=" & glob_RTDSettings.RTD1_UseDTR.ToString, False)

        UcExternalData1.InitializeTranslator(tmpOBJ_RealTimeDataTranslator_ConnectionID, tmpOBJ_RealTimeDataTranslator_DLLPath, glob_RTDSettings.RTD1_UseDTR, glob_RTDSettings.RTD1_UseRTS)
      Else
        LOG.AddMSG("#1 External Data Port is set to active, but no COM port data has been saved.", False)
      End If
    Else
      LOG.AddMSG("RTD #1 is not in use", False)
      UcExternalData1.CloseTranslator()
    End If

    If glob_ProgramSettings.MiniMode = False Then
      If glob_RTDSettings.RTD2_Enabled = True Then
        LOG.AddMSG("Configuring RTD #2", False)
        Dim tmpOBJ_RealTimeDataTranslator_ConnectionID As String = glob_RTDSettings.RTD2_Connection
        Dim tmpOBJ_RealTimeDataTranslator_DLLPath As String = glob_RTDSettings.RTD2_DLLPath
        If tmpOBJ_RealTimeDataTranslator_ConnectionID <> "" And tmpOBJ_RealTimeDataTranslator_DLLPath <> "" Then
          UcExternalData2.CloseTranslator()
          LOG.AddMSG("Opening RTD2: " & glob_RTDSettings.RTD2_DLLPath & " ,RTS=" & glob_RTDSettings.RTD2_UseRTS.ToString & " ,DTR=" & glob_RTDSettings.RTD2_UseDTR.ToString, False)
          UcExternalData2.InitializeTranslator(tmpOBJ_RealTimeDataTranslator_ConnectionID, tmpOBJ_RealTimeDataTranslator_DLLPath, glob_RTDSettings.RTD2_UseDTR, glob_RTDSettings.RTD2_UseRTS)
        Else
          LOG.AddMSG("#2 External Data Port is set to active, but no COM port data has been saved.", False)
        End If
      Else
        LOG.AddMSG("RTD #2 is not in use", False)
        UcExternalData2.CloseTranslator()
      End If
    Else
      UcExternalData2.Visible = False
    End If


  End Sub

End Class
