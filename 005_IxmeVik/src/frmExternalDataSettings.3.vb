' Event handlers on the external-data settings form test two FTP download settings, clear stored
' settings, pick RTD library files, choose COM ports and refresh the connection UI for each RTD
' slot. Each FTP test checks the host text, builds an ftp Uri, downloads the named file with the
' entered credentials and saves the text to a temp XML file, reporting each step to a list through
' a helper that adds INF or ERR prefixes. The four RTD slots are told apart by the sender's
' position in _btnLoadRTDLL, _lstCOM or _txtRTDConn, and that index also selects _lblCurrRTDDesc.
' Shared settings live in glob_RTDSettings, and the clear buttons persist them through
' SaveGlobRTDSettings.
Imports System.IO
Imports System.Net

Partial Public Class frmExternalDataSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' FTP test for the first slot, reporting in lstFTPTestResults1. b_xit carries a failure from
    ''' one guarded stage to the next, so each later stage runs only if every earlier one succeeded.
    ''' </summary>
    Private Sub btnFTP_Test_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFTP_Test1.Click
        ' Clearing first means the list shows only the current run's messages.
        lstFTPTestResults1.Items.Clear()
        ' Empty host text ends the test here, before any Uri or network work.
        If txtFTP_HostName1.Text = "" Then
            _FTPLstTestAddMSG(True, "HostName is NULL")
            Exit Sub
        End If
        Dim uriResource As Uri = Nothing
        Dim ftp_Req As FtpWebRequest
        Dim ftp_Resp As FtpWebResponse
        Dim responseStream As Stream
        Dim sr As StreamReader
        Dim wr As StreamWriter
        Dim b_xit As Boolean = False

        Try
            ' New Uri throws on relative or malformed text such as "myhost/file.xml", which is
            ' reported as a format error instead of escaping the handler.
            uriResource = New Uri(txtFTP_HostName1.Text)
        Catch ex As Exception
            _FTPLstTestAddMSG(True, "HostName is not formatted properly [ftp://]")
            b_xit = True
        End Try
        If b_xit = False Then
            If uriResource Is Nothing Then Exit Sub

            lstFTPTestResults1.Items.Add("INF: Setting HostName...")
            If uriResource.Scheme <> Uri.UriSchemeFtp Then
                _FTPLstTestAddMSG(True, "HostName is not formatted properly [ftp://]")
                Exit Sub
            End If
            Try
                _FTPLstTestAddMSG(False, "Creating WebRequest...")
                ' DirectCast holds because Create returns an FtpWebRequest for an ftp-scheme Uri,
                ' which the check above guarantees.
                ftp_Req = DirectCast(FtpWebRequest.Create(uriResource), FtpWebRequest)
            Catch ex As Exception
                _FTPLstTestAddMSG(True, "WebRequest " & ex.Message)
                uriResource = Nothing
                ftp_Req = Nothing
                b_xit = True
            End Try
            If b_xit = False Then


                ftp_Req.Credentials = New System.Net.NetworkCredential(txtFTP_Username1.Text, txtFTP_Password1.Text)
                ' With KeepAlive False the control connection closes once the response is closed,
                ' so a test leaves no session open. UseBinary transfers the bytes unchanged, and
                ' DownloadFile fetches the file named by the URI path.
                ftp_Req.KeepAlive = False
                ftp_Req.UseBinary = True
                ftp_Req.Method = WebRequestMethods.Ftp.DownloadFile
                Try
                    ' GetResponse is where connection, login and missing-file failures show up,
                    ' and the exception message becomes the error line.
                    ftp_Resp = DirectCast(ftp_Req.GetResponse(), FtpWebResponse)
                Catch ex As Exception
                    _FTPLstTestAddMSG(True, ex.Message)
                    ftp_Resp = Nothing
                    ftp_Req = Nothing
                    uriResource = Nothing
                    b_xit = True
                End Try
                If b_xit = False Then

                    ' The request is no longer needed once the response exists. The locals are
                    ' reset so the cleanup below can test each one for Nothing.
                    ftp_Req = Nothing
                    responseStream = Nothing
                    sr = Nothing
                    wr = Nothing

                    Try

                        responseStream = ftp_Resp.GetResponseStream()
                        'read the file contents

                        sr = New StreamReader(responseStream, System.Text.Encoding.UTF8)
                        ' StatusDescription is the server's reply text and ResponseUri is the
                        ' resource actually retrieved. Both are listed to help diagnose the
                        ' entered settings.
                        _FTPLstTestAddMSG(False, String.Format("Message from server: {0}", ftp_Resp.StatusDescription.ToString()))
                        _FTPLstTestAddMSG(False, String.Format("Resource: {0}", ftp_Resp.ResponseUri.ToString()))

                        ' The temp folder is created on demand so the write below does not fail on
                        ' a first run.
                        Dim sFilePath = Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData) + "\ObraVia\tmpStatCrew\"
                        If Not (System.IO.Directory.Exists(sFilePath)) Then    'if it doesn't exist
                            System.IO.Directory.CreateDirectory(sFilePath)     'create the directory
                        End If
                        sFilePath += "FTP1_Test.xml"
                        If sr IsNot Nothing Then
                            Try
                                ' A failed delete is only reported. The StreamWriter below opens
                                ' with append False, which replaces any existing content anyway.
                                If glob_FileExists(sFilePath) = True Then File.Delete(sFilePath)
                            Catch ex As Exception
                                _FTPLstTestAddMSG(True, "Could Not delete existing test XML")
                            End Try
                            wr = New StreamWriter(sFilePath, False)
                            ' ReadToEnd pulls the whole download into memory as UTF-8 text, then
                            ' writes it to the test file in one call.
                            wr.Write(sr.ReadToEnd)
                            ' SUCCESS is listed while the writer is still open, so the buffered
                            ' text reaches disk only when wr is closed in the cleanup below.
                            _FTPLstTestAddMSG(False, "SUCCESS")
                        End If

                    Catch ex As Exception
                        ' Any failure while reading, creating the folder or writing lands here,
                        ' including a locked target file. Every open object is closed and set to
                        ' Nothing in this branch, and b_xit is set so the success cleanup does not
                        ' run a second time.
                        _FTPLstTestAddMSG(True, "GetResponseStream " & ex.Message)
                        If sr IsNot Nothing Then
                            sr.Close()
                            sr.Dispose()
                            sr = Nothing
                        End If
                        If ftp_Resp IsNot Nothing Then
                            ftp_Resp.Close()
                            ftp_Resp = Nothing
                        End If
                        If wr IsNot Nothing Then
                            wr.Close()
                            wr.Dispose()
                            wr = Nothing
                        End If
                        If responseStream IsNot Nothing Then
                            responseStream.Close()
                            responseStream.Dispose()
                            responseStream = Nothing
                        End If
                        b_xit = True
                    End Try

                    ' Success-path cleanup: closing wr flushes the XML to disk, and closing
                    ' ftp_Resp ends the FTP session.
                    If b_xit = False Then
                        If sr IsNot Nothing Then
                            sr.Close()
                            sr.Dispose()
                            sr = Nothing
                        End If
                        If ftp_Resp IsNot Nothing Then
                            ftp_Resp.Close()
                            ftp_Resp = Nothing
                        End If
                        If wr IsNot Nothing Then
                            wr.Close()
                            wr.Dispose()
                            wr = Nothing
                        End If
                        If responseStream IsNot Nothing Then
                            responseStream.Close()
                            responseStream.Dispose()
                            responseStream = Nothing
                        End If
                    End If
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Same sequence as the first test, bound to the second slot's boxes, list and helper. It saves
    ''' to FTP2_Test.xml, so the two tests never overwrite each other's file.
    ''' </summary>
    Private Sub btnFTP_Test2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFTP_Test2.Click
        lstFTPTestResults2.Items.Clear()
        If txtFTP_HostName2.Text = "" Then
            _FTPLstTestAddMSG2(True, "HostName is NULL")
            Exit Sub
        End If
        Dim uriResource As Uri = Nothing
        Dim ftp_Req As FtpWebRequest
        Dim ftp_Resp As FtpWebResponse
        Dim responseStream As Stream
        Dim sr As StreamReader
        Dim wr As StreamWriter
        Dim b_xit As Boolean = False

        Try
            uriResource = New Uri(txtFTP_HostName2.Text)
        Catch ex As Exception
            _FTPLstTestAddMSG2(True, "HostName is not formatted properly [ftp://]")
            b_xit = True
        End Try
        If b_xit = False Then
            If uriResource Is Nothing Then Exit Sub

            lstFTPTestResults2.Items.Add("INF: Setting HostName...")
            If uriResource.Scheme <> Uri.UriSchemeFtp Then
                _FTPLstTestAddMSG2(True, "HostName is not formatted properly [ftp://]")
                Exit Sub
            End If
            Try
                _FTPLstTestAddMSG2(False, "Creating WebRequest...")
                ftp_Req = DirectCast(FtpWebRequest.Create(uriResource), FtpWebRequest)
            Catch ex As Exception
                _FTPLstTestAddMSG2(True, "WebRequest " & ex.Message)
                uriResource = Nothing
                ftp_Req = Nothing
                b_xit = True
            End Try
            If b_xit = False Then


                ftp_Req.Credentials = New System.Net.NetworkCredential(txtFTP_Username2.Text, txtFTP_Password2.Text)
                ftp_Req.KeepAlive = False
                ftp_Req.UseBinary = True
                ftp_Req.Method = WebRequestMethods.Ftp.DownloadFile
                Try
                    ftp_Resp = DirectCast(ftp_Req.GetResponse(), FtpWebResponse)
                Catch ex As Exception
                    _FTPLstTestAddMSG2(True, ex.Message)
                    ftp_Resp = Nothing
                    ftp_Req = Nothing
                    uriResource = Nothing
                    b_xit = True
                End Try
                If b_xit = False Then

                    ftp_Req = Nothing
                    responseStream = Nothing
                    sr = Nothing
                    wr = Nothing

                    Try

                        responseStream = ftp_Resp.GetResponseStream()
                        'read the file contents

                        sr = New StreamReader(responseStream, System.Text.Encoding.UTF8)
                        _FTPLstTestAddMSG2(False, String.Format("Message from server: {0}", ftp_Resp.StatusDescription.ToString()))
                        _FTPLstTestAddMSG2(False, String.Format("Resource: {0}", ftp_Resp.ResponseUri.ToString()))

                        Dim sFilePath = Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData) + "\ObraVia\tmpStatCrew\"
                        If Not (System.IO.Directory.Exists(sFilePath)) Then    'if it doesn't exist
                            System.IO.Directory.CreateDirectory(sFilePath)     'create the directory
                        End If
                        sFilePath += "FTP2_Test.xml"
                        If sr IsNot Nothing Then
                            Try
                                If glob_FileExists(sFilePath) = True Then File.Delete(sFilePath)
                            Catch ex As Exception
                                _FTPLstTestAddMSG2(True, "Could Not delete existing test XML")
                            End Try
                            wr = New StreamWriter(sFilePath, False)
                            wr.Write(sr.ReadToEnd)
                            _FTPLstTestAddMSG2(False, "SUCCESS")
                        End If

                    Catch ex As Exception
                        _FTPLstTestAddMSG2(True, "GetResponseStream " & ex.Message)
                        If sr IsNot Nothing Then
                            sr.Close()
                            sr.Dispose()
                            sr = Nothing
                        End If
                        If ftp_Resp IsNot Nothing Then
                            ftp_Resp.Close()
                            ftp_Resp = Nothing
                        End If
                        If wr IsNot Nothing Then
                            wr.Close()
                            wr.Dispose()
                            wr = Nothing
                        End If
                        If responseStream IsNot Nothing Then
                            responseStream.Close()
                            responseStream.Dispose()
                            responseStream = Nothing
                        End If
                        b_xit = True
                    End Try

                    If b_xit = False Then
                        If sr IsNot Nothing Then
                            sr.Close()
                            sr.Dispose()
                            sr = Nothing
                        End If
                        If ftp_Resp IsNot Nothing Then
                            ftp_Resp.Close()
                            ftp_Resp = Nothing
                        End If
                        If wr IsNot Nothing Then
                            wr.Close()
                            wr.Dispose()
                            wr = Nothing
                        End If
                        If responseStream IsNot Nothing Then
                            responseStream.Close()
                            responseStream.Dispose()
                            responseStream = Nothing
                        End If
                    End If
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Clearing the first FTP slot empties its three boxes, turns StatCrewUseFTP off and saves the
    ''' global settings at once, so the change persists without a separate save.
    ''' </summary>
    Private Sub btnClrURI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClrFTP1.Click
        txtFTP_HostName1.Text = ""
        txtFTP_Username1.Text = ""
        txtFTP_Password1.Text = ""
        glob_RTDSettings.StatCrewUseFTP = False
        SaveGlobRTDSettings()
    End Sub
    ''' <summary>
    ''' Same as the first clear. Both clear buttons set the same StatCrewUseFTP flag to False,
    ''' whichever slot is cleared.
    ''' </summary>
    Private Sub btnClrFTP2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClrFTP2.Click
        txtFTP_HostName2.Text = ""
        txtFTP_Username2.Text = ""
        txtFTP_Password2.Text = ""
        glob_RTDSettings.StatCrewUseFTP = False
        SaveGlobRTDSettings()
    End Sub
    ''' <summary>
    ''' Adds one line prefixed "ERR: " or "INF: " and selects it, which scrolls the list so the
    ''' newest message stays visible. For example, (True, "HostName is NULL") adds "ERR: HostName is
    ''' NULL".
    ''' </summary>
    Private Sub _FTPLstTestAddMSG(ByVal bError As Boolean, ByVal msg As String)
        Dim sHdr As String
        If bError = True Then
            sHdr = "ERR: "
        Else
            sHdr = "INF: "
        End If
        lstFTPTestResults1.Items.Add(sHdr & msg)
        lstFTPTestResults1.SelectedIndex = lstFTPTestResults1.Items.Count - 1
    End Sub
    ''' <summary>
    ''' Identical helper for the second slot's result list.
    ''' </summary>
    Private Sub _FTPLstTestAddMSG2(ByVal bError As Boolean, ByVal msg As String)
        Dim sHdr As String
        If bError = True Then
            sHdr = "ERR: "
        Else
            sHdr = "INF: "
        End If
        lstFTPTestResults2.Items.Add(sHdr & msg)
        lstFTPTestResults2.SelectedIndex = lstFTPTestResults2.Items.Count - 1
    End Sub
    ''' <summary>
    ''' One handler serves all four load buttons, and the sender's position in _btnLoadRTDLL picks
    ''' the slot. The array order must therefore match the RTD numbering: the button at index 2 sets
    ''' RTD_DLLPath(3) and _lblCurrRTDDesc(2).
    ''' </summary>
    Private Sub btnLoadRTDLL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadRTDLL1.Click, btnLoadRTDLL2.Click, btnLoadRTDLL4.Click, btnLoadRTDLL3.Click
        If _btnLoadRTDLL IsNot Nothing Then
            ' A button not found in the array gives -1, and the handler then does nothing. A null
            ' array is skipped by the check above.
            Dim nIndex As Integer = Array.IndexOf(_btnLoadRTDLL, DirectCast(sender, System.Windows.Forms.Button))
            If nIndex >= 0 Then
                Dim nRTD As Integer = nIndex + 1


                ' The dialog starts at C:\ and lists only .dll files. RestoreDirectory puts the
                ' process's current directory back after the dialog closes.
                OpenFileDialog1.AutoUpgradeEnabled = False
                OpenFileDialog1.ShowHelp = True
                OpenFileDialog1.InitialDirectory = "C:\"
                OpenFileDialog1.Filter = "RealTime Data Libraries|*.dll"
                OpenFileDialog1.RestoreDirectory = True
                Dim bExit As Boolean = False
                If Not Me Is Nothing And Me.IsDisposed = False Then
                    Dim dr2 As System.Windows.Forms.DialogResult = OpenFileDialog1.ShowDialog(Me)
                    ' Only OK or Yes counts as a choice, so Cancel leaves every setting untouched.
                    If dr2 = System.Windows.Forms.DialogResult.OK Or _
                        dr2 = System.Windows.Forms.DialogResult.Yes Then
                        Dim sFile = OpenFileDialog1.FileName
                        If sFile <> "" Then

                            'copy the dll to the media folder
                            Dim RTDFile = MediaDir & "RTD\"
                            ' The RTD subfolder of MediaDir is created if it is missing. If that
                            ' fails, the error is logged and nothing is assigned.
                            If System.IO.Directory.Exists(RTDFile) = False Then
                                Try
                                    System.IO.Directory.CreateDirectory(RTDFile)
                                Catch ex As Exception
                                    If LOG IsNot Nothing Then LOG.AddMSG("Could Not create DLL folder. " & ex.Message, True)
                                    bExit = True
                                End Try
                                If bExit = True Then Exit Sub
                            End If
                            ' The copy keeps the chosen file's name, so a DLL with the same name
                            ' as one already there replaces it (overwrite True).
                            RTDFile = RTDFile & OpenFileDialog1.SafeFileName
                            Try
                                ' The copy is skipped when the chosen file already is the target
                                ' path, because a file cannot be copied onto itself.
                                If sFile <> RTDFile Then System.IO.File.Copy(sFile, RTDFile, True)
                                ' The setting always points at the copy under MediaDir, not at the
                                ' file's original location.
                                glob_RTDSettings.RTD_DLLPath(nRTD) = RTDFile
                                LOG.AddMSG("Assigned RTD" & nRTD & " file. " & RTDFile, False)
                                ' The label shows only the file name. If the copy throws, these
                                ' lines are skipped, and the setting and label keep their previous
                                ' values.
                                _lblCurrRTDDesc(nIndex).Text = OpenFileDialog1.SafeFileName
                            Catch ex As Exception
                                If LOG IsNot Nothing Then LOG.AddMSG("Could Not copy DLL file. " & ex.Message, True)
                                bExit = True
                            End Try

                        End If
                    End If

                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shared by the four COM lists. The sender's index in _lstCOM also indexes _txtRTDConn, so
    ''' both arrays must list the slots in the same order.
    ''' </summary>
    Private Sub lstCOM_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstCOM1.SelectedIndexChanged, lstCOM2.SelectedIndexChanged, lstCOM4.SelectedIndexChanged, lstCOM3.SelectedIndexChanged
        If _lstCOM IsNot Nothing Then
            Dim nIndex As Integer = Array.IndexOf(_lstCOM, DirectCast(sender, System.Windows.Forms.ListBox))
            If nIndex >= 0 Then
                Dim lstCOM As System.Windows.Forms.ListBox = _lstCOM(nIndex)
                Dim sCOM As String = ""
                If lstCOM.SelectedIndex > -1 Then
                    sCOM = lstCOM.Items(lstCOM.SelectedIndex).ToString
                    ' Only items whose text contains "COM", in any case, bring up the prompt. On
                    ' confirmation the connection box gets the trimmed, upper-cased name, e.g. "
                    ' com3 " becomes "COM3".
                    If sCOM.Trim.ToUpper.Contains("COM") Then
                        'ask the user if they want to use the serial port selected.


                        Dim lResult As MsgBoxResult = MsgBox("Would you like to use " & sCOM & "?", MsgBoxStyle.YesNo, "Define COM Port")


                        ' Setting the text raises TextChanged on that box, which in turn refreshes
                        ' its slot through RefreshOnConnectUI.
                        If lResult = MsgBoxResult.Ok Or lResult = MsgBoxResult.Yes Then _txtRTDConn(nIndex).Text = sCOM.Trim.ToUpper
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Clears only the text box. Unlike the FTP clear buttons, nothing is saved here.
    ''' </summary>
    Private Sub btnXMLClr_URL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnXMLClr_URL1.Click
        txt_XMLURLPath1.Text = ""
    End Sub
    Private Sub btnXMLClr_URL2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnXMLClr_URL2.Click
        txt_XMLURLPath2.Text = ""
    End Sub
    ''' <summary>
    ''' Routes the box's zero-based slot index to RefreshOnConnectUI, so changes made in code, such
    ''' as a COM pick, also update that slot's UI.
    ''' </summary>
    Private Sub txtRTDConnection_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRTD1Connection.TextChanged, txtRTD2Connection.TextChanged, txtRTD4Connection.TextChanged, txtRTD3Connection.TextChanged
        If _txtRTDConn IsNot Nothing Then
            Dim nIndex As Integer = Array.IndexOf(_txtRTDConn, DirectCast(sender, System.Windows.Forms.TextBox))
            If nIndex >= 0 Then
                RefreshOnConnectUI(nIndex)
            End If
        End If
    End Sub
    ''' <summary>
    ''' KeyUp fires even for keys that change no text, so RefreshOnConnectUI can run more often than
    ''' TextChanged triggers it. It gets the same zero-based index.
    ''' </summary>
    Private Sub txtRTDConnection_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtRTD1Connection.KeyUp, txtRTD2Connection.KeyUp, txtRTD4Connection.KeyUp, txtRTD3Connection.KeyUp
        If _txtRTDConn IsNot Nothing Then
            Dim nIndex As Integer = Array.IndexOf(_txtRTDConn, DirectCast(sender, System.Windows.Forms.TextBox))
            If nIndex >= 0 Then
                RefreshOnConnectUI(nIndex)
            End If
        End If

    End Sub
    Private Sub rbtn_NOSource1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtn_NOSource1.CheckedChanged

    End Sub
End Class
