Imports System.Net
Imports System.IO
Imports System.Text
''' <summary>
''' Checks a license key against the machine's network adapter MAC addresses, asks a web service for
''' a license by MAC, and runs a background check-in whose reply is parsed and raised through
''' WarrantyUpdate.
''' </summary>
Public Class clsUnlock

    Public Event LicenseGenerationError(ByVal msg As String)
    ''' <summary>
    ''' Raised from RunWorkerCompleted with the six values parsed from the check-in result string;
    ''' in the '0 RECORDS FOUND' error case the license argument is '[ERROR] 0 RECORDS' and the last
    ''' three are empty.
    ''' </summary>
    Public Event WarrantyUpdate(ByVal sHardwareDate As String, ByVal sSoftwareDate As String, ByVal sLicense As String, ByVal sOrg As String, ByVal sSysName As String, ByVal sSysFriendlyName As String)

    ''This function checks All MACs on the system to see if they match
    ''a Given KeyVal to see if the License is Valid
    Public Function Validate_UnlockAgainstAllMACs(ByVal iKey As Integer) As Boolean

        ' The key is a plain sum of character codes: for each non-blank MAC from GetMACs, trimmed
        ' and upper-cased, the Asc values of its characters are added and compared with iKey, and
        ' a match on any single MAC makes the result True. Example: a MAC of "0A" gives 48 + 65 =
        ' 113, so iKey 113 validates.
        Dim bReturnValue As Boolean = False

        ' Zero or negative keys are rejected without enumerating adapters, because the
        ' character-code sum of any non-blank MAC is always positive.
        If iKey > 0 Then

            Dim macs() As String = Nothing

            If GetMACs(macs) AndAlso macs IsNot Nothing Then

                For Each sMAC As String In macs

                    If sMAC IsNot Nothing And Not sMAC.Trim = "" Then

                        Dim iMACKey As Integer = 0

                        ' Upper-casing makes the sum independent of hex letter case, and GetMACs
                        ' has already removed separators, so "00-1a" and "001A" produce the same
                        ' key.
                        For Each sCharacter As Char In sMAC.Trim.ToUpper

                            iMACKey += Asc(sCharacter)

                        Next

                        ' The loop does not stop on a match; later MACs cannot undo it because the
                        ' flag is only ever set to True.
                        If iMACKey = iKey Then

                            bReturnValue = True

                        End If

                    End If

                Next

            End If

        End If

        Return bReturnValue

    End Function

    ''' <summary>
    ''' Queries WMI Win32_NetworkAdapter, keeps the MACAddress of each adapter that has both a MAC
    ''' and a Description, skips any adapter whose Description contains "RAS", strips separators and
    ''' returns the list through returnMACs. It returns True only when at least one MAC was
    ''' collected; on every False path returnMACs is left as the caller passed it.
    ''' </summary>
    Public Function GetMACs(ByRef returnMACs() As String) As Boolean

        Dim bReturnValue As Boolean = False
        Dim objMOS As System.Management.ManagementObjectSearcher = Nothing
        Dim objMOC As System.Management.ManagementObjectCollection = Nothing

        Dim objMO As System.Management.ManagementObject = Nothing

        ' Building a parameterless searcher and an empty ManagementObject first acts as a probe:
        ' if System.Management cannot create them, the method returns False before running any
        ' query.
        Try
            objMOS = New System.Management.ManagementObjectSearcher
        Catch ex As Exception
            objMOS = Nothing
        End Try

        If objMOS Is Nothing Then
            Return False
        End If


        Try
            objMO = New System.Management.ManagementObject
        Catch ex As Exception
            objMO = Nothing
        End Try

        If objMO Is Nothing Then
            Return False
        End If

        Dim bError As Boolean = False

        ' A failure while creating the query or enumerating its results returns False with
        ' returnMACs untouched.
        Try
            objMOS = New System.Management.ManagementObjectSearcher("Select * From Win32_NetworkAdapter")
            objMOC = objMOS.Get
        Catch ex As Exception
            bError = True
        End Try

        If bError Then Return bReturnValue

        ' sFound stays Nothing until the first accepted adapter, which is how the method later
        ' tells "none found" apart from a real list.
        Dim sFound() As String = Nothing
        Dim iFoundCnt As Integer = 0

        ' objMO is reused as the loop variable, so the instance disposed after the loop is the
        ' last adapter enumerated, or the probe object when the query returns no adapters.
        For Each objMO In objMOC

            ' The Description test is case-insensitive because it is upper-cased before the "RAS"
            ' check.
            If objMO.Item("MACAddress") IsNot Nothing AndAlso
                objMO.Item("Description") IsNot Nothing AndAlso
                Not objMO.Item("Description").ToString.Trim.ToUpper.Contains("RAS") Then

                ' The array grows by one slot per accepted adapter; if reading the MAC throws, the
                ' slot stays Nothing and iFoundCnt does not advance, so the next accepted adapter
                ' overwrites it, and a trailing Nothing slot is skipped by the check below.
                ReDim Preserve sFound(iFoundCnt)

                Try
                    sFound(iFoundCnt) = objMO.Item("MACAddress").ToString.Trim
                    iFoundCnt += 1

                Catch ex As Exception
                    Continue For
                End Try

            End If

        Next

        objMOS.Dispose()
        objMOS = Nothing

        objMO.Dispose()
        objMO = Nothing

        Dim newMac As String = ""
        Dim iIndex As Integer = 0

        If sFound IsNot Nothing Then

            For iIndex = 0 To sFound.Length - 1

                If sFound(iIndex) IsNot Nothing Then

                    ' Colon, hyphen and dot separators are all removed, so "00:1A:2B:3C:4D:5E"
                    ' becomes "001A2B3C4D5E", the form both key validation and the web calls use.
                    newMac = sFound(iIndex).Replace(":", "")
                    newMac = newMac.Replace("-", "")
                    newMac = newMac.Replace(".", "")
                    sFound(iIndex) = newMac

                End If
            Next
            iIndex = Nothing
            newMac = Nothing
            returnMACs = sFound
            bReturnValue = True
        Else
            bReturnValue = False
        End If

        Return bReturnValue

    End Function

    ''' <summary>
    ''' Posts the trimmed, upper-case MAC and the upper-case system name as a form body, reads the
    ''' reply and parses it with IsLicenseFound. sLicense and sProdVersion are overwritten only when
    ''' a non-blank value is parsed. It returns False on a blank MAC or when creating the request,
    ''' encoding the body, opening the request stream or reading the response fails; a reply read
    ''' without error returns True whether or not it held a license.
    ''' </summary>
    Public Function CheckLicenseOnline(ByRef sLicense As String, ByVal sMAC As String, ByRef sProdVersion As String) As Boolean
        LOG.AddMSG("Checking of License Online", False)
        Dim bResults As Boolean = False

        ' A blank MAC returns False before any network work is started.
        If sMAC.Trim = "" Then Return bResults

        'Generate post objects
        Dim url As String = "http://www.obravia.com/lic/license-check.php"
        Dim objWebRequest As WebRequest = Nothing
        Dim bError As Boolean = False
        ' sErrMsg carries the last caught exception message to the next check; it is cleared after
        ' logging so a later check does not log the same message twice.
        Dim sErrMsg As String = String.Empty

        Try
            objWebRequest = WebRequest.Create(url)
        Catch ex As Exception
            If Not ex Is Nothing AndAlso Not ex.Message Is Nothing Then
                sErrMsg = ex.Message
            End If
            bError = True
        End Try

        If bError Then
            LOG.AddMSG(sErrMsg, True)
            Return bResults
        End If

        'Authentication
        objWebRequest.PreAuthenticate = True

        'Create an object that holds a set of credentials
        Dim cred As New NetworkCredential("license", "YOUR_PASSWORD")

        'Define credentails
        Try
            ' A failure to set credentials is only logged; the request still proceeds without
            ' them.
            objWebRequest.Credentials = cred
        Catch ex As Exception
            If Not ex Is Nothing AndAlso Not ex.Message Is Nothing Then
                sErrMsg = ex.Message
            End If
        End Try

        If Not String.IsNullOrEmpty(sErrMsg) Then
            LOG.AddMSG(sErrMsg, True)
            sErrMsg = String.Empty
        End If

        'Set the web request to the POST method.
        objWebRequest.Method = "POST"

        Dim sSN As String = String.Empty
        ' An empty system name is sent as "EMPTY" so the name field of the form is never blank.
        sSN = glob_ProgramSettings.SystemName.Trim.ToUpper
        If sSN.Trim = "" Then sSN = "EMPTY"

        'Create the data to send
        Dim sDataToSend As String = "id=" & sMAC.Trim.ToUpper & "&name=" & sSN

        'Convert data to be readable to the form
        Dim byteArray As Byte() = Nothing
        Try

            byteArray = Encoding.UTF8.GetBytes(sDataToSend)
        Catch ex As Exception
            If Not ex Is Nothing AndAlso Not ex.Message Is Nothing Then
                sErrMsg = ex.Message
            End If
            bError = True
        End Try

        If bError Then
            LOG.AddMSG(sErrMsg, True)
            sErrMsg = String.Empty
            Return bResults
        End If

        'Set the content type & length of the object
        'and submit it to the server
        Try
            ' ContentLength must equal the byte count written below, which is the UTF-8 length of
            ' the body rather than its character count, and it has to be set before the request
            ' stream is opened.
            objWebRequest.ContentLength = byteArray.Length
            objWebRequest.ContentType = "application/x-www-form-urlencoded"
        Catch ex As Exception
            If Not ex Is Nothing AndAlso Not ex.Message Is Nothing Then
                sErrMsg = ex.Message
            End If
        End Try

        If Not String.IsNullOrEmpty(sErrMsg) Then
            LOG.AddMSG(sErrMsg, True)
            sErrMsg = String.Empty
        End If

        'get the requestStream and write our object to it
        Dim stream As Stream = Nothing
        Try
            ' Opening the request stream starts the connection, so a network or DNS failure
            ' usually surfaces here and ends the call with False.
            stream = objWebRequest.GetRequestStream()
        Catch ex As Exception
            If Not ex Is Nothing AndAlso Not ex.Message Is Nothing Then
                sErrMsg = ex.Message
            End If
            objWebRequest = Nothing
            sDataToSend = Nothing
            byteArray = Nothing
            bError = True
        End Try

        If bError Then
            If Not String.IsNullOrEmpty(sErrMsg) Then
                LOG.AddMSG(sErrMsg, True)
                sErrMsg = String.Empty
            End If
            Return bResults
        End If

        Try
            ' A failed write is logged but not treated as fatal, so the response is still
            ' requested.
            stream.Write(byteArray, 0, byteArray.Length)
        Catch ex As Exception
            If Not ex Is Nothing AndAlso Not ex.Message Is Nothing Then
                sErrMsg = ex.Message
            End If
        End Try

        If Not String.IsNullOrEmpty(sErrMsg) Then
            LOG.AddMSG(sErrMsg, True)
            sErrMsg = String.Empty
        End If

        ' Closing the request stream completes the body before GetResponse is called.
        stream.Close()

        'Get response and close the stream

        Try

            ' For an HTTP request, GetResponse throws a WebException on a non-success status code,
            ' which lands in the Catch below and makes the method return False.
            Dim objResponse As WebResponse = objWebRequest.GetResponse()
            Console.WriteLine(CType(objResponse, HttpWebResponse).StatusDescription)

            stream = objResponse.GetResponseStream()
            Dim reader As New StreamReader(stream)
            Dim s As String = reader.ReadToEnd()
            reader.Close()
            reader.Dispose()
            stream.Close()
            stream = Nothing
            objResponse.Close()
            objWebRequest = Nothing

            Dim sFoundLicense As String = ""
            Dim sFoundVersion As String = ""

            ' Example: a reply "license=abc<br>version=1.2" yields sLicense "ABC" and sProdVersion
            ' "1.2", because IsLicenseFound upper-cases the whole reply before splitting it.
            Call IsLicenseFound(s, sFoundLicense, sFoundVersion)
            If Not sFoundVersion.Trim = "" Then
                sProdVersion = sFoundVersion
            End If

            ' Only a non-blank license replaces the caller's value; the path below still returns
            ' True when no license was parsed, leaving sLicense as passed in.
            If Not sFoundLicense.Trim = "" Then
                sLicense = sFoundLicense
                bResults = True
            End If

        Catch ex As Exception
            If Not ex Is Nothing AndAlso Not ex.Message Is Nothing Then
                sErrMsg = "clsUnlock->CheckLicenseOnline->GettingResponse " & ex.Message.ToString
            End If

            stream.Close()
            objWebRequest = Nothing
            sDataToSend = Nothing
            byteArray = Nothing
            bError = True

        End Try

        If bError Then
            If Not String.IsNullOrEmpty(sErrMsg) Then
                LOG.AddMSG(sErrMsg, True)
                sErrMsg = String.Empty
            End If
            Return bResults
        End If

        If Not stream Is Nothing Then stream.Close()

        bResults = True
        Return bResults


    End Function

    ''The following function checks the incoming HTML response against
    ''our prefered keywords and if found returns True along with
    ''the appropriate Hardware, Software expiration and License text from server
    ''given in the call

    Private Function IsWarrantyFound(ByVal sRsp As String,
                                     ByRef sHardware As String,
                                     ByRef sSoftware As String,
                                     ByRef sLicense As String,
                                     ByRef sOrg As String,
                                     ByRef sSysname As String,
                                     ByRef sSysFname As String) As Boolean

        ' Parses the check-in reply line by line, filling the ByRef fields from "KEY=value" lines,
        ' and returns True only on reaching a line containing FRIEND with a non-blank value. Every
        ' other field must therefore come on earlier lines, and any field that never appears keeps
        ' the caller's value. A reply containing "ERROR" anywhere, in any case, is rejected before
        ' parsing.
        If sRsp.Trim = "" Then Return False

        If sRsp.Trim.ToUpper.Contains("ERROR") Then Return False

        sRsp.Trim.Replace("<BR>", vbCrLf)

        ' Only lower-case "<br>" becomes a line break here; splitting on vbCr leaves the vbLf at
        ' the start of each following line, which the Trim calls below remove.
        Dim sRspLines() As String = sRsp.Trim.Replace("<br>", vbCrLf).Trim.Split(vbCr)
        sRsp = Nothing

        If sRspLines Is Nothing Then Return False
        If sRspLines.Length <= 0 Then Return False

        For Each sLine In sRspLines

            ' The ElseIf order decides which field a line fills: a line is taken by the first
            ' keyword it contains, so a line holding both LICENSE and ORG fills the license.
            ' Hardware, software and license values are upper-cased, while org and system names
            ' keep their case.
            If sLine.Trim.ToUpper.Contains("HARDWARE_EXPIRES") Then

                ' Only a line with exactly one "=" is accepted; a value that itself contains "="
                ' splits into three tokens and is ignored.
                Dim sWarrantyTokens() As String = sLine.Trim.ToUpper.Split("=")

                If Not sWarrantyTokens Is Nothing Then
                    If sWarrantyTokens.Length = 2 Then
                        If Not sWarrantyTokens(1) Is Nothing Then
                            If Not sWarrantyTokens(1).Trim = "" Then
                                sHardware = sWarrantyTokens(1).Trim.ToUpper
                            End If
                        End If
                    End If
                End If

            ElseIf sLine.Trim.ToUpper.Contains("SOFTWARE_EXPIRES") Then

                Dim sWarrantyTokens() As String = sLine.Trim.ToUpper.Split("=")
                If Not sWarrantyTokens Is Nothing Then
                    If sWarrantyTokens.Length = 2 Then
                        If Not sWarrantyTokens(1) Is Nothing Then
                            If Not sWarrantyTokens(1).Trim = "" Then
                                sSoftware = sWarrantyTokens(1).Trim.ToUpper
                            End If
                        End If
                    End If
                End If

            ElseIf sLine.Trim.ToUpper.Contains("LICENSE") Then

                Dim sWarrantyTokens() As String = sLine.Trim.ToUpper.Split("=")
                If Not sWarrantyTokens Is Nothing Then
                    If sWarrantyTokens.Length = 2 Then
                        If Not sWarrantyTokens(1) Is Nothing Then
                            If Not sWarrantyTokens(1).Trim = "" Then
                                sLicense = sWarrantyTokens(1).Trim.ToUpper
                            End If
                        End If
                    End If
                End If

            ElseIf sLine.Trim.ToUpper.Contains("ORG") Then

                Dim sWarrantyTokens() As String = sLine.Trim.Split("=")
                If Not sWarrantyTokens Is Nothing Then
                    If sWarrantyTokens.Length = 2 Then
                        If Not sWarrantyTokens(1) Is Nothing Then
                            If Not sWarrantyTokens(1).Trim = "" Then
                                sOrg = sWarrantyTokens(1).Trim
                            End If
                        End If
                    End If
                End If

            ElseIf sLine.Trim.ToUpper.Contains("SYSNAME") Then

                Dim sWarrantyTokens() As String = sLine.Trim.Split("=")
                If Not sWarrantyTokens Is Nothing Then
                    If sWarrantyTokens.Length = 2 Then
                        If Not sWarrantyTokens(1) Is Nothing Then
                            If Not sWarrantyTokens(1).Trim = "" Then
                                sSysname = sWarrantyTokens(1).Trim
                            End If
                        End If
                    End If
                End If

            ElseIf sLine.Trim.ToUpper.Contains("FRIEND") Then

                ' A non-blank friendly name ends parsing immediately with True; without it the
                ' method returns False even when every other field was filled.
                Dim sWarrantyTokens() As String = sLine.Trim.Split("=")
                If Not sWarrantyTokens Is Nothing Then
                    If sWarrantyTokens.Length = 2 Then
                        If Not sWarrantyTokens(1) Is Nothing Then
                            If Not sWarrantyTokens(1).Trim = "" Then
                                sSysFname = sWarrantyTokens(1).Trim
                                Return True
                            End If
                        End If
                    End If
                End If
            End If

        Next

        Return False

    End Function
    ''' <summary>
    ''' Upper-cases the whole reply, breaks it at "&lt;BR&gt;" markers and takes the value of any
    ''' single-"=" line containing LICENSE or VERSION. Both tests run on every line, so one line can
    ''' set both, and a later matching line overwrites an earlier one. Nothing is assigned when the
    ''' reply is blank or contains "ERROR".
    ''' </summary>
    Private Sub IsLicenseFound(ByVal sRsp As String, ByRef sLicense As String, ByRef sProductVersion As String)

        If sRsp.Trim = "" Then Exit Sub
        If sRsp.Trim.ToUpper.Contains("ERROR") Then Exit Sub


        ' Upper-casing before the Replace makes "<br>", "<Br>" and "<BR>" all act as breaks; the
        ' vbLf left by splitting on vbCr is removed by the Trim calls below.
        Dim sRspLines() As String = sRsp.Trim.ToUpper.Replace("<BR>", vbCrLf).Trim.ToUpper.Split(vbCr)
        sRsp = Nothing

        If sRspLines Is Nothing Then Exit Sub
        If sRspLines.Length <= 0 Then Exit Sub

        For Each sLine In sRspLines

            If sLine.Trim.ToUpper.Contains("LICENSE") Then

                Dim sWarrantyTokens() As String = sLine.Trim.ToUpper.Split("=")

                If Not sWarrantyTokens Is Nothing Then
                    If sWarrantyTokens.Length = 2 Then
                        If Not sWarrantyTokens(1) Is Nothing Then
                            If Not sWarrantyTokens(1).Trim = "" Then
                                sLicense = sWarrantyTokens(1).Trim.ToUpper
                            End If
                        End If
                    End If
                End If
            End If

            If sLine.Trim.ToUpper.Contains("VERSION") Then

                Dim sWarrantyTokens() As String = sLine.Trim.ToUpper.Split("=")

                If Not sWarrantyTokens Is Nothing Then
                    If sWarrantyTokens.Length = 2 Then
                        If Not sWarrantyTokens(1) Is Nothing Then
                            If Not sWarrantyTokens(1).Trim = "" Then
                                sProductVersion = sWarrantyTokens(1).Trim.ToUpper
                            End If
                        End If
                    End If
                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' One worker per instance; each CallHome run reports back through RunWorkerCompleted.
    ''' </summary>
    Private WithEvents bgCheckInWorker As New System.ComponentModel.BackgroundWorker

    Public Sub CallHome()

        ' The worker starts only when it is idle and no cancellation is pending, so a CallHome
        ' during a running check-in is dropped rather than queued.
        If Not bgCheckInWorker.IsBusy = True And bgCheckInWorker.CancellationPending = False Then
            bgCheckInWorker.RunWorkerAsync()
        End If


    End Sub

    'Do the call home here
    'report back the hardware date, software date 
    'and the license
    Private Sub bgCheckInWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgCheckInWorker.DoWork

        ''NOTE: In this version we are calling Home once per NIC Card, thus we need for 
        ''get the MAC and for each nic call home

        'For this version we are using all mac addresses to register the mac address to allow
        ' more than one wifi card to work

        Dim macs(-1) As String

        ' macs starts as an empty array; GetMACs leaves it unchanged on failure, so the loop below
        ' then runs zero times.
        Call GetMACs(macs)

        If macs Is Nothing Then Exit Sub

        ' Each MAC is posted in turn. The loop exits on the first reply that IsWarrantyFound
        ' accepts, and also when creating the request or opening its stream fails, leaving
        ' e.Result describing that failure; a reply that does not parse sets an [ERROR] result and
        ' moves on, so the last MAC tried decides the outcome.
        For Each sMAC In macs

            If Not String.IsNullOrEmpty(sMAC) Then

                'Generate post objects
                Dim url As String = "http://www.obravia.com/lic/check-in.php"
                Dim objWebRequest As WebRequest = Nothing
                Dim bError As Boolean = False

                Try
                    objWebRequest = WebRequest.Create(url)
                Catch ex As Exception
                    If Not ex.Message Is Nothing Then
                        e.Result = "[ERROR] Web Error: Creating Request" & ex.Message.ToString
                    End If

                    bError = True
                End Try

                ' A failure here stops the whole loop rather than moving to the next MAC.
                If bError OrElse objWebRequest Is Nothing Then
                    Exit For
                End If

                'Authentication
                objWebRequest.PreAuthenticate = True

                'Create an object that holds a set of credentials
                Dim cred As New NetworkCredential("license", "YOUR_PASSWORD")

                'Define credentails
                objWebRequest.Credentials = cred

                'Set the web request to the POST method.
                objWebRequest.Method = "POST"

                'Create the data to send
                Dim sDataToSend As String = "id=" & sMAC.Trim.ToUpper & "&version=" & Application.ProductVersion

                'Convert data to be readable to the form
                Dim byteArray As Byte() = Encoding.UTF8.GetBytes(sDataToSend)

                'Set the content type & length of the object
                'and submit it to the server
                objWebRequest.ContentType = "application/x-www-form-urlencoded"
                ' The length is the UTF-8 byte count of the body and must be set before
                ' GetRequestStream below.
                objWebRequest.ContentLength = byteArray.Length

                'get the requestStream and write our object to it
                Dim stream As Stream = Nothing

                Try
                    stream = objWebRequest.GetRequestStream()
                Catch ex As Exception
                    objWebRequest = Nothing
                    sDataToSend = Nothing
                    byteArray = Nothing
                    If Not ex.Message Is Nothing Then
                        e.Result = "[ERROR] Web Error Getting Stream" & ex.Message.ToString
                    Else
                        e.Result = "[ERROR] Web Error Getting Stream"
                    End If

                    bError = True
                End Try

                If bError OrElse stream Is Nothing Then
                    Exit For
                End If

                Try
                    stream.Write(byteArray, 0, byteArray.Length)
                Catch ex As Exception

                End Try

                stream.Close()

                'Get response and close the stream

                Try

                    ' A non-success HTTP status throws here and is turned into an "[ERROR] Web
                    ' Error: Reading Response" result by the Catch.
                    Dim objResponse As WebResponse = objWebRequest.GetResponse()
                    Console.WriteLine(CType(objResponse, HttpWebResponse).StatusDescription)

                    stream = objResponse.GetResponseStream()
                    Dim reader As New StreamReader(stream)
                    Dim s As String = reader.ReadToEnd()
                    reader.Close()
                    reader.Dispose()
                    stream.Close()

                    objResponse.Close()
                    objWebRequest = Nothing

                    Dim sHardware As String = ""
                    Dim sSoftware As String = ""
                    Dim sLicense As String = ""
                    Dim sOrg As String = ""
                    Dim sSysname As String = ""
                    Dim sSysFname As String = ""
                    If IsWarrantyFound(s, sHardware, sSoftware, sLicense, sOrg, sSysname, sSysFname) Then
                        Dim slResult As String = ""
                        ' Builds a comma-separated "[SUCCESS],Key=value" string that
                        ' RunWorkerCompleted splits back into fields, so a value must contain
                        ' neither "," nor "=" to come through intact.
                        slResult &= "[SUCCESS],Hardware=" & sHardware.ToUpper & ",Software=" & sSoftware.ToUpper & ",License=" & sLicense.ToUpper & ",Org=" & sOrg & ",SysName=" & sSysname & ",SysFName=" & sSysFname
                        e.Result = slResult
                        slResult = Nothing
                        'Get the current release version
                        Call CheckCurrentVersion()
                        Exit For
                    End If

                    'If nothing found in the response then CallHome Failed
                    e.Result = "[ERROR] - " & s.Trim.ToUpper


                Catch ex As Exception
                    stream.Close()
                    objWebRequest = Nothing
                    sDataToSend = Nothing
                    byteArray = Nothing

                    If Not ex.Message Is Nothing Then
                        e.Result = "[ERROR] Web Error: Reading Response" & ex.Message.ToString
                    Else
                        e.Result = "[ERROR] Web Error: Reading Response"
                    End If
                End Try

                stream.Close()

            End If

        Next
    End Sub

    ''' <summary>
    ''' GETs a plain-text version file and stores its trimmed content in
    ''' glob_ProgramSettings.CurrentReleaseVersion, returning True only for non-blank content. A
    ''' blank body clears the setting and returns False, while a network or read failure returns
    ''' False and leaves the setting unchanged.
    ''' </summary>
    Private Function CheckCurrentVersion() As Boolean
        Dim url As String = "http://www.obravia.com/current_version.txt"
        Dim objWebRequest As WebRequest = Nothing
        Dim bError As Boolean = False

        Try
            objWebRequest = WebRequest.Create(url)
        Catch ex As Exception
            bError = True
        End Try

        If bError Then Return False
        If objWebRequest Is Nothing Then Return False

        'Set the web request to the GET method.
        objWebRequest.Method = "GET"

        Dim stream As Stream = Nothing
        Dim sVersion As String = ""

        Try
            Dim objResponse As WebResponse = objWebRequest.GetResponse()
            Console.WriteLine(CType(objResponse, HttpWebResponse).StatusDescription)

            stream = objResponse.GetResponseStream()
            Dim reader As New StreamReader(stream)
            sVersion = reader.ReadToEnd()
            reader.Close()
            reader.Dispose()
            stream.Close()
            objResponse.Close()
            objWebRequest = Nothing
        Catch ex As Exception
            If stream IsNot Nothing Then stream.Close()
            objWebRequest = Nothing
            bError = True
        End Try

        If bError Then Return False

        stream.Close()

        If sVersion Is Nothing Then
            glob_ProgramSettings.CurrentReleaseVersion = ""
            Return False
        End If

        If sVersion.Trim = "" Then
            glob_ProgramSettings.CurrentReleaseVersion = ""
            Return False
        End If

        glob_ProgramSettings.CurrentReleaseVersion = sVersion.Trim

        Return True

    End Function

    ''' <summary>
    ''' Matches the AsyncCompletedEventHandler signature. After a download that was neither
    ''' cancelled nor failed, it copies tmpupgrade.jpg over upgrade.jpg in the local application
    ''' data folder.
    ''' </summary>
    Private Sub GetUpgradeImageComplete(ByVal s As Object, ByVal h As System.ComponentModel.AsyncCompletedEventArgs)

        If h Is Nothing Then Exit Sub
        If h.Cancelled Then
            Exit Sub
        End If
        If h.Error IsNot Nothing Then
            Exit Sub
        End If

        'Otherwise copy tmpupgrade.jpg to upgrade.jpg
        Dim sTmpUpgradeFilename As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\Launchpad\tmpupgrade.jpg"
        Dim sUpgradeFilename As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\Launchpad\upgrade.jpg"

        If File.Exists(sTmpUpgradeFilename) Then
            Dim newFi As New FileInfo(sTmpUpgradeFilename)
            If Not newFi Is Nothing Then
                ' A file of 10 bytes or fewer is not copied, and a copy error is ignored, so in
                ' both cases the existing upgrade.jpg stays in place.
                If newFi.Length > 10 Then
                    Try
                        File.Copy(sTmpUpgradeFilename, sUpgradeFilename, True)
                    Catch ex As Exception

                    End Try
                End If
                newFi = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs after DoWork returns; it logs the result string and turns it back into WarrantyUpdate
    ''' arguments.
    ''' </summary>
    Private Sub bgCheckInWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgCheckInWorker.RunWorkerCompleted

        LOG.AddMSG("CallHome BGWorker Result: [" & e.Result.ToString & "]", False)
        Dim sResult As String = e.Result.ToString

        Dim sHardware As String = String.Empty
        Dim sSoftware As String = String.Empty
        Dim sLicense As String = String.Empty
        Dim sOrg As String = String.Empty
        Dim sSysname As String = String.Empty
        Dim sSysFname As String = String.Empty

        ' An [ERROR] result raises WarrantyUpdate only in the "0 RECORDS FOUND" case, which
        ' matches because DoWork upper-cases the server text it appends; every other error is only
        ' logged.
        If sResult.Trim.ToUpper.Contains("[ERROR]") Then

            If sResult.Trim.ToUpper.Contains("0 RECORDS FOUND") Then
                RaiseEvent WarrantyUpdate(sHardware, sSoftware, "[ERROR] 0 RECORDS", "", "", "")
            End If

        ElseIf Not sResult = "" And sResult.Contains(",") And sResult.Contains("[SUCCESS]") Then

            ' Example:
            ' "[SUCCESS],Hardware=h1,Software=s1,License=l1,Org=Lab,SysName=Pc1,SysFName=Front"
            ' splits into seven tokens; the "[SUCCESS]" token matches no keyword, and
            ' "Hardware=h1" gives sHardware "H1".
            Dim resultTokens() As String = sResult.Split(",")

            If Not resultTokens Is Nothing Then

                ' More than two tokens are required for any parsing, but WarrantyUpdate below is
                ' raised either way, with empty strings for any field not found.
                If resultTokens.Length > 2 Then
                    For Each sToken In resultTokens
                        ' Keyword order matters: SYSNAME is tested before SYSFNAME, and
                        ' "SysFName=" does not contain SYSNAME, so it reaches its own branch. A
                        ' token is routed by the first keyword it contains anywhere, including in
                        ' its value.
                        If sToken.ToUpper.Contains("HARDWARE") Then
                            Dim warrantyTokens() As String = sToken.ToUpper.Split("=")
                            If Not warrantyTokens Is Nothing Then
                                If warrantyTokens.Length = 2 Then
                                    ' Hardware, software and license come out upper-cased; org and
                                    ' names keep the case the server sent, as in IsWarrantyFound.
                                    sHardware = warrantyTokens(1).ToUpper.Trim
                                End If
                            End If
                        ElseIf sToken.ToUpper.Contains("SOFTWARE") Then
                            Dim warrantyTokens() As String = sToken.ToUpper.Split("=")
                            If Not warrantyTokens Is Nothing Then
                                If warrantyTokens.Length = 2 Then
                                    sSoftware = warrantyTokens(1).ToUpper.Trim
                                End If
                            End If
                        ElseIf sToken.ToUpper.Contains("LICENSE") Then
                            Dim warrantyTokens() As String = sToken.ToUpper.Split("=")
                            If Not warrantyTokens Is Nothing Then
                                If warrantyTokens.Length = 2 Then
                                    sLicense = warrantyTokens(1).ToUpper.Trim
                                End If
                            End If
                        ElseIf sToken.ToUpper.Contains("ORG") Then
                            Dim warrantyTokens() As String = sToken.Trim.Split("=")
                            If Not warrantyTokens Is Nothing Then
                                If warrantyTokens.Length = 2 Then
                                    sOrg = warrantyTokens(1).Trim
                                End If
                            End If

                        ElseIf sToken.ToUpper.Contains("SYSNAME") Then
                            Dim warrantyTokens() As String = sToken.Trim.Split("=")
                            If Not warrantyTokens Is Nothing Then
                                If warrantyTokens.Length = 2 Then
                                    sSysname = warrantyTokens(1).Trim
                                End If
                            End If

                        ElseIf sToken.ToUpper.Contains("SYSFNAME") Then
                            Dim warrantyTokens() As String = sToken.Trim.Split("=")
                            If Not warrantyTokens Is Nothing Then
                                If warrantyTokens.Length = 2 Then
                                    sSysFname = warrantyTokens(1).Trim
                                End If
                            End If

                        End If
                    Next
                End If
                ' Subscribers receive the fields in the same order as the WarrantyUpdate
                ' declaration: hardware, software, license, org, system name, friendly name.
                RaiseEvent WarrantyUpdate(sHardware, sSoftware, sLicense, sOrg, sSysname, sSysFname)
            End If
        End If

    End Sub

End Class
