Imports System.IO
Imports System.Net
Imports System.Management

''' <summary>
''' Groups three jobs around the machine's network adapter addresses: an offline check of an unlock
''' key against a sum of address characters, a synchronous license query posted to a web endpoint,
''' and a background check-in whose text result is parsed on the completion side and announced
''' through WarrantyUpdate. GetMACs feeds both the offline check and the check-in, while
''' CheckLicenseOnline takes a single address from its caller.
''' </summary>
Public Class clsUnlock

    Public Event LicenseGenerationError(ByVal msg As String)
    ''' <summary>
    ''' Raised only from the RunWorkerCompleted handler, with the six values parsed out of the
    ''' worker's result string; for a "0 RECORDS FOUND" error the license argument carries "[ERROR]
    ''' 0 RECORDS" and the other five are empty.
    ''' </summary>
    Public Event WarrantyUpdate(sHardwareDate As String, sSoftwareDate As String, sLicense As String, sOrg As String, sSysName As String, sSysFriendlyName As String)

    ''' <summary>
    ''' The key is the sum of the character codes of an upper-cased address, and the result is True
    ''' if any adapter address sums to iKey. Example: an address "0A" gives Asc("0") 48 plus
    ''' Asc("A") 65, which is 113. Two addresses holding the same characters in another order give
    ''' the same sum.
    ''' </summary>
    Public Function Validate_UnlockAgainstAllMACs(ByVal iKey As Integer) As Boolean
        Dim bReturn As Boolean = False

        ' Non-positive keys are rejected before any adapter query is made.
        If iKey <= 0 Then
            Return False
        End If


        Dim sMACs() As String = Nothing
        ' Addresses arrive either with ':', '-' and '.' removed (WMI path) or as PhysicalAddress
        ' text (fallback path), so the sum covers the hex digits only.
        If Me.GetMACs(sMACs) = True Then
            If sMACs IsNot Nothing Then
                For Each sMac As String In sMACs
                    If sMac IsNot Nothing And sMac.Trim <> "" Then
                        'test for MAC
                        ' ---------------------------------
                        'break apart MAC into an int, call function
                        Dim iTest As Integer = 0
                        ' Upper-casing makes the sum independent of how the adapter reports hex
                        ' letters; 'a' counts 97 but 'A' counts 65.
                        Dim sTest As String = sMac.Trim.ToUpper
                        For Each chStr As Char In sTest
                            Dim iV As Integer = Asc(chStr)
                            iTest = iTest + iV
                        Next
                        ' There is no early exit, but once a match sets bReturn it stays True for
                        ' the rest of the loop.
                        If iTest = iKey Then
                            bReturn = True
                        End If
                    End If
                Next
            End If

        End If

        Return bReturn
    End Function


    ''' <summary>
    ''' Fills returnMACs by reference and reports whether an array was produced. The WMI
    ''' Win32_NetworkAdapter query is preferred; if it throws, the addresses come from
    ''' NetworkInterface instead. On the WMI path, when no adapter passes the filters, returnMACs is
    ''' left as the caller passed it and False is returned.
    ''' </summary>
    Public Function GetMACs(ByRef returnMACs() As String) As Boolean
        Dim bReturn As Boolean = False
        ' Create a ManagementObjectSearcher object.
        Dim searcher As ManagementObjectSearcher = Nothing
        Try
            ' Constructing an empty searcher probes whether System.Management can be used at all;
            ' if it cannot, the method returns False without trying the network-interface fallback
            ' below.
            searcher = New ManagementObjectSearcher()
        Catch ex As Exception
            searcher = Nothing
        End Try

        If searcher Is Nothing Then
            Return False
        End If

        Dim collection As ManagementObjectCollection = Nothing
        Dim dev As ManagementObject = Nothing
        Try
            ' Same probe for ManagementObject; this instance is also the value dev keeps if the
            ' adapter collection turns out to be empty.
            dev = New ManagementObject()
        Catch ex As Exception
            dev = Nothing
        End Try
        If dev Is Nothing Then
            Return False
        End If

        Dim bErrFound As Boolean = False
        Try
            ' Get the "Win32_NetworkAdapter" WMI class.
            searcher = New ManagementObjectSearcher("Select * From Win32_NetworkAdapter")
            ' An exception from building or running the query switches to the fallback branch
            ' below.
            collection = searcher.Get()
        Catch ex As Exception
            bErrFound = True
        End Try
        If bErrFound = True Then
            ' Without WMI (as under Mono) the adapters' addresses come from the network interfaces.
            returnMACs = (From nic In NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
                          Let sAddr As String = nic.GetPhysicalAddress().ToString Where sAddr <> "" Select sAddr).ToArray
            ' True only when at least one non-empty physical address was found; PhysicalAddress
            ' text is plain hex digits without separators, so these entries skip the cleanup loop
            ' further down.
            Return returnMACs.Length > 0
        End If

        ' Loop through the collection.
        Dim sA() As String = Nothing
        Dim iAidx As Integer = 0

        ' dev is reused as the loop variable, so the Dispose below acts on the last adapter
        ' visited, or on the probe object when the collection is empty.
        For Each dev In collection
            If dev IsNot Nothing Then
                ' Adapters whose MACAddress or Description property is Nothing are skipped.
                If dev("MACAddress") IsNot Nothing Then
                    If dev("Description") IsNot Nothing Then
                        ' The test is a substring match on the upper-cased description, so any
                        ' description containing the letters RAS in sequence anywhere is excluded.
                        If dev("Description").ToString.Trim.ToUpper.Contains("RAS") = False Then
                            ' The array grows one slot per accepted adapter, but iAidx advances
                            ' only after a successful assignment; if ToString throws, the slot is
                            ' reused by the next accepted adapter or stays Nothing, which the
                            ' cleanup loop tolerates.
                            ReDim Preserve sA(iAidx)
                            Try
                                sA(iAidx) = dev("MACAddress").ToString.Trim

                                iAidx = iAidx + 1
                            Catch ex As Exception

                            End Try
                        End If
                    End If

                End If
            End If
        Next

        searcher.Dispose()
        searcher = Nothing
        dev.Dispose()
        dev = Nothing

        'process each element of the array, remove : characters
        Dim sMac As String = ""
        ' sA is still Nothing when no adapter passed the filters, which leads to the False branch.
        If sA IsNot Nothing Then
            Dim x As Integer
            For x = 0 To sA.Length - 1
                If sA(x) IsNot Nothing Then
                    ' Separators are stripped in three passes, e.g. "00:1A-2B.3C" becomes
                    ' "001A2B3C"; letter case is kept as reported.
                    sMac = sA(x).Replace(":", "")
                    sMac = sMac.Replace("-", "")
                    sMac = sMac.Replace(".", "")
                    sA(x) = sMac
                End If
            Next
            x = 0
            sMac = Nothing

            returnMACs = sA
            bReturn = True
        Else
            bReturn = False
        End If

        Return bReturn
    End Function

    ''' <summary>
    ''' Posts "id=&lt;address&gt;&amp;name=&lt;system name&gt;" to license-check.php under the
    ''' license URL and parses the reply with IsLicenseFound. Returns True whenever the response was
    ''' read without an exception, even if no license line was present; sLicense changes only when a
    ''' non-blank license value was parsed, and sProdVersion only when a non-blank version was
    ''' parsed. Any earlier failure is logged and returns False.
    ''' </summary>
    Public Function CheckLicenseOnline(ByRef sLicense As String, ByVal sMAC As String, ByRef sProdVersion As String) As Boolean
        If LOG IsNot Nothing Then
            LOG.AddMSG("Checking of License Online", False)
        End If

        Dim b As Boolean = False
        ' A blank address returns False before any network activity.
        If sMAC.Trim = "" Then
            Return b
        End If

        'open up a URL, and post a formatted request!

        'build up the URL/uri to post
        Dim sURL As String = "http://www.obravia.com/lic"
        ' The built-in base URL is replaced by URL_License when settings exist and the value is
        ' non-empty; the page name is appended with its own leading slash.
        If glob_ProgramSettings IsNot Nothing Then
            If glob_ProgramSettings.URL_License <> "" Then
                sURL = glob_ProgramSettings.URL_License
            End If
        End If
        Dim sURI As String = sURL & "/license-check.php"

        ' This sets the process-wide protocol to TLS 1.2 only, affecting every later request in
        ' the process; the check-in and version fetch set it again themselves.
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        Dim req As WebRequest = Nothing
        Dim bErrFound As Boolean = False

        Dim sErr As String = String.Empty
        Try
            req = WebRequest.Create(sURI)
        Catch ex As Exception
            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                sErr = ex.Message
            End If
            bErrFound = True
        End Try
        If bErrFound = True Then
            If LOG IsNot Nothing Then
                LOG.AddMSG(sErr, True)
            End If
            Return b
        End If

        ' Failures while assigning credentials are logged but do not stop the request; sErr is
        ' cleared afterwards so later checks only see new errors.
        req.PreAuthenticate = True
        Dim myCreds As New NetworkCredential("<LICENSE_USER>", "<LICENSE_PASSWORD>")
        Try
            req.Credentials = myCreds
        Catch ex As Exception
            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                sErr = ex.Message
            End If

        End Try
        If String.IsNullOrEmpty(sErr) = False Then
            If LOG IsNot Nothing Then
                LOG.AddMSG(sErr, True)
            End If
            sErr = String.Empty
        End If

        'provide a POST
        req.Method = "POST"

        Dim sPCName As String = String.Empty
        ' An all-blank system name is sent as EMPTY, so the name field is never empty in the form
        ' body.
        sPCName = glob_ProgramSettings.SystemName.Trim.ToUpper
        If sPCName.Trim = "" Then sPCName = "EMPTY"

        ' Both values are concatenated as they are, e.g. id=001A2B3C&name=DESK01; an '&' or '='
        ' inside the system name would therefore alter the form fields.
        Dim StrData As String = "id=" & sMAC.Trim.ToUpper & "&name=" & sPCName

        Dim arData() As Byte = Nothing
        Try
            arData = System.Text.Encoding.UTF8.GetBytes(StrData)
        Catch ex As Exception
            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                sErr = ex.Message
            End If
            bErrFound = True
        End Try
        If bErrFound = True Then
            If LOG IsNot Nothing Then
                LOG.AddMSG(sErr, True)
            End If
            sErr = String.Empty
            Return b
        End If


        Try
            ' ContentLength must equal the byte count written below, which is the UTF-8 byte count
            ' rather than the character count.
            req.ContentLength = arData.Length
            req.ContentType = "application/x-www-form-urlencoded"
        Catch ex As Exception
            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                sErr = ex.Message
            End If
        End Try
        If String.IsNullOrEmpty(sErr) = False Then
            If LOG IsNot Nothing Then
                LOG.AddMSG(sErr, True)
            End If
            sErr = String.Empty
        End If

        Dim dataStream As Stream = Nothing
        Try
            'try to open a stream
            dataStream = req.GetRequestStream()
        Catch ex As Exception
            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                sErr = ex.Message
            End If
            req = Nothing
            StrData = Nothing
            arData = Nothing
            bErrFound = True
        End Try
        If bErrFound = True Then
            If String.IsNullOrEmpty(sErr) = False Then
                If LOG IsNot Nothing Then
                    LOG.AddMSG(sErr, True)
                End If
                sErr = String.Empty
            End If
            Return b
        End If

        'write the string (and binary) data here
        Try
            ' A write failure is logged, yet the method still tries to read a response.
            dataStream.Write(arData, 0, arData.Length)
        Catch ex As Exception
            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                sErr = ex.Message
            End If
        End Try
        If String.IsNullOrEmpty(sErr) = False Then
            If LOG IsNot Nothing Then
                LOG.AddMSG(sErr, True)
            End If
            sErr = String.Empty
        End If
        dataStream.Close()


        'open and READ the response
        Try
            ' GetResponse throws WebException for non-success HTTP statuses, which lands in the
            ' Catch below and returns False; the status text is echoed to the console.
            Dim response As WebResponse = req.GetResponse()
            Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)

            ' Get the stream containing content returned by the server.
            dataStream = response.GetResponseStream()
            ' Open the stream using a StreamReader for easy access.
            Dim reader As New StreamReader(dataStream)
            ' Read the content.
            Dim responseFromServer As String = reader.ReadToEnd()

            'clean up
            reader.Close()
            reader.Dispose()

            dataStream.Close()
            dataStream = Nothing

            response.Close()

            req = Nothing

            'verify a license has been found
            Dim sLic As String = ""
            Dim sPV As String = ""
            ' IsLicenseFound only fills its ByRef strings, so empty sLic and sPV mean no usable
            ' line was found.
            IsLicenseFound(responseFromServer, sLic, sPV)
            If sPV.Trim <> "" Then sProdVersion = sPV
            If sLic.Trim <> "" Then
                sLicense = sLic
                b = True
            End If

        Catch ex As Exception
            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                sErr = "clsUnlock->CheckLicenseOnline->GettingResponse " & ex.Message.ToString
            End If
            dataStream.Close()
            req = Nothing
            StrData = Nothing
            arData = Nothing
            bErrFound = True
        End Try
        If bErrFound = True Then
            If String.IsNullOrEmpty(sErr) = False Then
                If LOG IsNot Nothing Then
                    LOG.AddMSG(sErr, True)
                End If
                sErr = String.Empty
            End If
            Return b
        End If

        If dataStream IsNot Nothing Then dataStream.Close()
        ' Reached only when the response was read, so True here does not by itself mean a license
        ' was found.
        b = True

        Return b
    End Function

    ''' <summary>
    ''' Splits the check-in reply into lines at "&lt;br&gt;" and line breaks and reads KEY=VALUE
    ''' pieces. Each trimmed line is tested against the keywords in a fixed ElseIf order, so a line
    ''' containing several keywords feeds only the first match. True is returned as soon as a line
    ''' containing FRIEND has a non-blank value, so fields on later lines are never read; without
    ''' one the result is False, though earlier ByRef values stay set. Example:
    ''' "HARDWARE_EXPIRES=2100-01-25&lt;br&gt;LICENSE=PLUS&lt;br&gt;FRIEND=Lobby" gives True.
    ''' </summary>
    Private Function IsWarrantyFound(ByVal sRsp As String, ByRef sHardware As String, ByRef sSoftware As String, ByRef sLicense As String, ByRef sOrg As String, ByRef sSysname As String, ByRef sSysFname As String) As Boolean
        'parse the response for Warranty expiration
        ' ---------------------------------------------------
        If sRsp.Trim = "" Then Return False
        ' Any occurrence of ERROR in the reply, even inside a value, rejects the whole reply.
        If sRsp.Trim.ToUpper.Contains("ERROR") Then Return False
        sRsp.Trim.Replace("<BR>", vbCrLf)
        Dim sA As String() = sRsp.Trim.Replace("<br>", vbCrLf).Trim().Split(vbNewLine)
        sRsp = Nothing
        If sA Is Nothing Then Return False
        If sA.Length <= 0 Then Return False

        Dim s As String = ""
        For Each s In sA
            If s.Trim.ToUpper.Contains("HARDWARE_EXPIRES") Then

                Dim labels() As String = s.Trim.ToUpper.Split("=")
                ' A value containing '=' gives more than two pieces and is ignored, as is a blank
                ' value.
                If labels IsNot Nothing AndAlso labels.Length = 2 AndAlso labels(1) IsNot Nothing AndAlso labels(1).Trim <> "" Then
                    sHardware = labels(1).Trim.ToUpper    '2100-01-25
                End If

            ElseIf s.Trim.ToUpper.Contains("SOFTWARE_EXPIRES") Then

                Dim labels() As String = s.Trim.ToUpper.Split("=")
                If labels IsNot Nothing AndAlso labels.Length = 2 AndAlso labels(1) IsNot Nothing AndAlso labels(1).Trim <> "" Then
                    sSoftware = labels(1).Trim.ToUpper    '2100-01-25
                End If

            ElseIf s.Trim.ToUpper.Contains("LICENSE") Then

                Dim labels() As String = s.Trim.ToUpper.Split("=")
                If labels IsNot Nothing AndAlso labels.Length = 2 AndAlso labels(1) IsNot Nothing AndAlso labels(1).Trim <> "" Then
                    sLicense = labels(1).Trim.ToUpper  'EVALUATION / LITE / STANDARD / PLUS
                End If

            ElseIf s.Trim.ToUpper.Contains("ORG") Then

                Dim labels() As String = s.Trim.Split("=")
                If labels IsNot Nothing AndAlso labels.Length = 2 AndAlso labels(1) IsNot Nothing AndAlso labels(1).Trim <> "" Then
                    sOrg = labels(1).Trim
                End If

            ElseIf s.Trim.ToUpper.Contains("SYSNAME") Then

                Dim labels() As String = s.Trim.Split("=")
                If labels IsNot Nothing AndAlso labels.Length = 2 AndAlso labels(1) IsNot Nothing AndAlso labels(1).Trim <> "" Then
                    sSysname = labels(1).Trim
                End If

            ElseIf s.Trim.ToUpper.Contains("FRIEND") Then

                Dim labels() As String = s.Trim.Split("=")
                If labels IsNot Nothing AndAlso labels.Length = 2 AndAlso labels(1) IsNot Nothing AndAlso labels(1).Trim <> "" Then
                    sSysFname = labels(1).Trim
                    Return True
                End If

            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Parses the license-check reply after upper-casing all of it, so values come back upper-case.
    ''' LICENSE and VERSION are tested independently rather than by ElseIf, so a line containing
    ''' both words is tried for both, and a later matching line overwrites an earlier value. A reply
    ''' containing ERROR anywhere leaves both ByRef arguments untouched.
    ''' </summary>
    Private Sub IsLicenseFound(ByVal sRsp As String, ByRef sLicense As String, ByRef sProductVersion As String)
        'parse the response for license and version
        ' ---------------------------------------------------
        If sRsp.Trim = "" Then Return
        If sRsp.Trim.ToUpper.Contains("ERROR") Then Return
        Dim sA As String() = sRsp.Trim.ToUpper.Replace("<BR>", vbCrLf).Trim.ToUpper.Split(vbNewLine)
        sRsp = Nothing
        If sA Is Nothing Then Return
        If sA.Length <= 0 Then Return

        Dim s As String = ""
        For Each s In sA

            If s.Trim.ToUpper.Contains("LICENSE") Then

                Dim labels() As String = s.Trim.ToUpper.Split("=")
                If (labels IsNot Nothing) AndAlso (labels.Length = 2) AndAlso (labels(1) IsNot Nothing) AndAlso (labels(1).Trim <> "") Then
                    sLicense = labels(1).Trim.ToUpper
                End If

            End If

            If s.Trim.ToUpper.Contains("VERSION") Then

                Dim labels() As String = s.Trim.ToUpper.Split("=")
                If labels IsNot Nothing AndAlso labels.Length = 2 AndAlso labels(1) IsNot Nothing AndAlso labels(1).Trim <> "" Then
                    sProductVersion = labels(1).Trim.ToUpper
                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' One worker instance per object, so at most one check-in runs at a time; CallHome ignores
    ''' calls while it is busy.
    ''' </summary>
    Private WithEvents bgCheckInWorker As New System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' Starts the check-in without waiting; its outcome arrives later through WarrantyUpdate or the
    ''' log.
    ''' </summary>
    Public Sub CallHome()
        If bgCheckInWorker.IsBusy = False And bgCheckInWorker.CancellationPending = False Then
            bgCheckInWorker.RunWorkerAsync()
        End If
    End Sub

    ''' <summary>
    ''' Tries each address in turn, posting its id and Application.ProductVersion to check-in.php.
    ''' The loop stops at the first reply that IsWarrantyFound accepts, or at the first failure to
    ''' create a request or open its stream. e.Result keeps only the last outcome, either
    ''' "[SUCCESS],Hardware=...,SysFName=..." or an "[ERROR]..." text, and stays Nothing if no
    ''' address produced one.
    ''' </summary>
    Private Sub bgCheckInWorker_DoWork(sender As System.Object,
        e As System.ComponentModel.DoWorkEventArgs) Handles bgCheckInWorker.DoWork
        'THIS IS ON THE BACKGROUND THREAD
        'DO NO TOUCH THE UI in this block

        'gets the MACs, then checks in for each
        Dim sMACs(-1) As String
        ' The return value is ignored; when GetMACs leaves the argument alone, sMACs stays the
        ' zero-length array declared above and the loop does nothing.
        GetMACs(sMACs)
        If sMACs Is Nothing Then Return
        Dim sMAC As String = ""
        For Each sMAC In sMACs
            If String.IsNullOrEmpty(sMAC) = False Then

                'check-in once for each MAC address we have
                '-----------------------------------------------

                'open up a URL, and post a formatted request!

                'build up the URL/uri to post
                Dim sURL As String = "http://www.obravia.com/lic"
                If glob_ProgramSettings IsNot Nothing Then
                    If glob_ProgramSettings.URL_License <> "" Then
                        sURL = glob_ProgramSettings.URL_License
                    End If
                End If
                Dim sURI As String = sURL & "/check-in.php"
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
                Dim req As WebRequest = Nothing
                Dim bErrFound As Boolean = False
                Try
                    req = WebRequest.Create(sURI)
                Catch ex As Exception
                    If ex.Message IsNot Nothing Then
                        e.Result = "[ERROR] Web Error: Creating Request" & ex.Message.ToString
                    End If
                    bErrFound = True
                End Try
                If bErrFound = True Then
                    ' A failure to create the request ends the attempts for all remaining
                    ' addresses, not just this one.
                    Exit For
                End If
                If req Is Nothing Then Exit For

                req.PreAuthenticate = True
                Dim myCreds As New NetworkCredential("<LICENSE_USER>", "<LICENSE_PASSWORD>")
                req.Credentials = myCreds

                req.Method = "POST"

                'wrap multiple values
                Dim StrData As String = "id=" & sMAC.Trim.ToUpper & "&version=" & Application.ProductVersion

                Dim arData() As Byte
                arData = System.Text.Encoding.UTF8.GetBytes(StrData)
                req.ContentType = "application/x-www-form-urlencoded"
                req.ContentLength = arData.Length

                Dim dataStream As Stream = Nothing
                Try
                    dataStream = req.GetRequestStream()
                Catch ex As Exception
                    req = Nothing
                    StrData = Nothing
                    arData = Nothing
                    If ex.Message IsNot Nothing Then
                        e.Result = "[ERROR] Web Error Getting Stream" & ex.Message.ToString
                    Else
                        e.Result = "[ERROR] Web Error Getting Stream"
                    End If
                    bErrFound = True
                End Try
                If bErrFound = True Then
                    Exit For
                End If
                If dataStream Is Nothing Then Exit For

                'write the string (and binary) data here
                Try
                    ' A write failure is ignored silently, and the response is still requested.
                    dataStream.Write(arData, 0, arData.Length)
                Catch ex As Exception

                End Try

                dataStream.Close()
                '---------------------------------------------

                Try
                    Dim response As WebResponse = req.GetResponse()
                    Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)

                    ' Get the stream containing content returned by the server.
                    dataStream = response.GetResponseStream()
                    ' Open the stream using a StreamReader for easy access.
                    Dim reader As New StreamReader(dataStream)
                    ' Read the content.
                    Dim responseFromServer As String = reader.ReadToEnd

                    'clean up
                    reader.Close()
                    reader.Dispose()

                    dataStream.Close()
                    response.Close()

                    req = Nothing

                    'verify a Warranty Expiration date has been found
                    Dim sHard As String = ""
                    Dim sSoft As String = ""
                    Dim sLic As String = ""
                    Dim sOrg As String = ""
                    Dim sSysName As String = ""
                    Dim sSysFName As String = ""

                    ' A rejected reply stores its upper-cased text as an error and the loop moves
                    ' on, so a later address can overwrite that result.
                    If IsWarrantyFound(responseFromServer, sHard, sSoft, sLic, sOrg, sSysName, sSysFName) = True Then

                        Dim sV As String = ""
                        ' Example:
                        ' "[SUCCESS],Hardware=2100-01-25,Software=2100-01-25,License=PLUS,Org=Acme,SysName=PC1,SysFName=Lobby";
                        ' a comma inside Org or either name would add extra pieces when the
                        ' completion handler splits on commas.
                        sV = sV & "[SUCCESS],Hardware=" & sHard.ToUpper & ",Software=" & sSoft.ToUpper & ",License=" & sLic.ToUpper & ",Org=" & sOrg & ",SysName=" & sSysName & ",SysFName=" & sSysFName
                        e.Result = sV
                        sV = Nothing

                        'check current version
                        CheckCurrentVersion()

                        Exit For
                    Else
                        e.Result = "[ERROR] - " & responseFromServer.Trim.ToUpper
                    End If

                Catch ex As Exception
                    dataStream.Close()
                    req = Nothing
                    StrData = Nothing
                    arData = Nothing
                    If ex.Message IsNot Nothing Then
                        e.Result = "[ERROR] Web Error: Reading Response" & ex.Message.ToString
                    Else
                        e.Result = "[ERROR] Web Error: Reading Response"
                    End If
                End Try

                dataStream.Close()

            End If
        Next sMAC

    End Sub

    ''' <summary>
    ''' Fetches current_version.txt by GET under URL_Version, or under the built-in base, and stores
    ''' the trimmed body in CurrentReleaseVersion. Returns True whenever that body is non-blank; no
    ''' comparison with the local version takes place here. A blank body clears the stored value and
    ''' returns False.
    ''' </summary>
    Private Function CheckCurrentVersion() As Boolean
        'check for new version. IF this is greater than local version,
        '   then return TRUE a new version has been found

        'build up the URL/uri to post
        Dim sURL As String = "http://www.obravia.com/"
        If glob_ProgramSettings IsNot Nothing Then
            If glob_ProgramSettings.URL_Version <> "" Then
                sURL = glob_ProgramSettings.URL_Version
            End If
        End If
        Dim sURI As String = sURL & "/" & "current_version.txt"
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        Dim req As WebRequest = Nothing
        Dim bErrFound As Boolean = False
        Try
            req = WebRequest.Create(sURI)
        Catch ex As Exception
            bErrFound = True
        End Try
        ' When the request cannot be created or the read fails, False is returned and
        ' CurrentReleaseVersion is left as it was, unlike the blank-body case, which clears it.
        If bErrFound = True Then Return False

        If req Is Nothing Then Return False

        req.Method = "GET"

        Dim dataStream As Stream = Nothing
        Dim sData As String = ""
        Try
            Dim response As WebResponse = req.GetResponse()
            Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)

            dataStream = response.GetResponseStream()
            Dim reader As New StreamReader(dataStream)
            sData = reader.ReadToEnd
            reader.Close()
            reader.Dispose()
            dataStream.Close()
            response.Close()
            req = Nothing

        Catch ex As Exception
            If dataStream IsNot Nothing Then dataStream.Close()
            req = Nothing
            bErrFound = True
        End Try
        If bErrFound = True Then Return False

        'write to file current version number.....
        '-----------------------------------------
        dataStream.Close()
        If sData IsNot Nothing Then
            If sData.Trim <> "" Then
                glob_ProgramSettings.CurrentReleaseVersion = sData.Trim
            Else
                glob_ProgramSettings.CurrentReleaseVersion = ""
                Return False
            End If

            Return True

        Else
            glob_ProgramSettings.CurrentReleaseVersion = ""
            Return False
        End If

    End Function


    ''' <summary>
    ''' Promotes a downloaded image only when the download finished without cancellation or error
    ''' and the temporary file exists with more than 10 bytes. The copy overwrites the live file,
    ''' and copy errors are swallowed, leaving the previous live image in place.
    ''' </summary>
    Private Sub GetUpgradeImageComplete(ByVal s As Object, ByVal h As System.ComponentModel.AsyncCompletedEventArgs)
        If h Is Nothing Then Return
        If h.Cancelled = True Then Return
        If h.Error IsNot Nothing Then Return
        Dim sDnld As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\Launchpad\tmpupgrade.jpg"
        Dim sLive As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\Launchpad\upgrade.jpg"
        If glob_FileExists(sDnld) = False Then Return 'any file here ?
        Dim fInfo As FileInfo = New FileInfo(sDnld)
        If fInfo IsNot Nothing Then
            If fInfo.Length > 10 Then
                'avail
                Try
                    File.Copy(sDnld, sLive, True)
                Catch ex As Exception

                End Try
            End If
            fInfo = Nothing
        End If


    End Sub

    ''' <summary>
    ''' Runs on the thread that started the worker and turns the worker's result string into log
    ''' entries and WarrantyUpdate events. It returns early when no result was set, e.g. when
    ''' GetMACs supplied no addresses.
    ''' </summary>
    Private Sub bgCheckInWorker_RunWorkerCompleted(sender As System.Object,
        e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgCheckInWorker.RunWorkerCompleted
        'THIS IS ON THE FOREGROUND/Main UI THREAD
        If e Is Nothing Then Return
        If e.Result Is Nothing Then Return

        If e.Error IsNot Nothing Then
            Try
                If LOG IsNot Nothing Then LOG.AddMSG("CallHome BGWorker e.ERROR: [" & e.Result.ToString & "]", False)
            Catch ex As Exception

            End Try

        Else
            If LOG IsNot Nothing Then LOG.AddMSG("CallHome BGWorker Result: [" & e.Result.ToString & "]", False)

            Dim line As String = e.Result.ToString

            Dim hard As String = String.Empty
            Dim soft As String = String.Empty

            Dim lic As String = String.Empty
            Dim org As String = String.Empty

            Dim sysname As String = String.Empty
            Dim sysFname As String = String.Empty

            ' Only errors containing "0 RECORDS FOUND" raise an event; every other error is only
            ' logged above.
            If line.Trim.ToUpper.Contains("[ERROR]") Then
                If line.Trim.ToUpper.Contains("0 RECORDS FOUND") Then
                    RaiseEvent WarrantyUpdate(hard, soft, "[ERROR] 0 RECORDS", "", "", "")
                End If
            Else
                ' The result must contain both a comma and "[SUCCESS]"; the split pieces are
                ' matched by substring in the order HARDWARE, SOFTWARE, LICENSE, ORG, SYSNAME,
                ' SYSFNAME, so "SysName=ORGPC" lands in org because ORG is tested first.
                If (line <> "") And (line.Contains(",")) And (line.Contains("[SUCCESS]")) Then
                    Dim arr() As String = line.Split(",")
                    If arr IsNot Nothing Then
                        If arr.Length > 2 Then
                            For Each s As String In arr
                                If s.ToUpper.Contains("HARDWARE") Then
                                    Dim labels() As String = s.ToUpper.Split("=")
                                    ' A piece whose value contains '=' is skipped, leaving that
                                    ' field empty.
                                    If (labels IsNot Nothing) AndAlso (labels.Length = 2) Then
                                        hard = labels(1).ToUpper.Trim()  '2100-01-25
                                    End If
                                ElseIf s.ToUpper.Contains("SOFTWARE") Then
                                    Dim labels() As String = s.ToUpper.Split("=")
                                    If (labels IsNot Nothing) AndAlso (labels.Length = 2) Then
                                        soft = labels(1).ToUpper.Trim()  '2100-01-25
                                    End If
                                ElseIf s.ToUpper.Contains("LICENSE") Then
                                    Dim labels() As String = s.ToUpper.Split("=")
                                    If (labels IsNot Nothing) AndAlso (labels.Length = 2) Then
                                        lic = labels(1).ToUpper.Trim()  'EVALUATION / LITE / STANDARD / PLUS
                                    End If
                                ElseIf s.ToUpper.Contains("ORG") Then
                                    Dim labels() As String = s.Trim.Split("=")
                                    If (labels IsNot Nothing) AndAlso (labels.Length = 2) Then
                                        org = labels(1).Trim
                                    End If
                                ElseIf s.ToUpper.Contains("SYSNAME") Then
                                    Dim labels() As String = s.Trim.Split("=")
                                    If (labels IsNot Nothing) AndAlso (labels.Length = 2) Then
                                        sysname = labels(1).Trim
                                    End If
                                ElseIf s.ToUpper.Contains("SYSFNAME") Then
                                    Dim labels() As String = s.Trim.Split("=")
                                    If (labels IsNot Nothing) AndAlso (labels.Length = 2) Then
                                        sysFname = labels(1).Trim
                                    End If

                                End If
                            Next
                        End If

                        ' Raised for every success string that reaches here, even when it split
                        ' into two pieces or fewer and all six fields are still empty.
                        RaiseEvent WarrantyUpdate(hard, soft, lic, org, sysname, sysFname)
                    End If
                End If
            End If
        End If

    End Sub


End Class
