' Edits four numbered RTD connection slots and two XML data sources, all held in glob_RTDSettings.
' Load builds parallel control arrays where slot i maps to settings index i+1, fills the COM port
' lists and translator descriptions, copies stored values into the controls, and only then sets
' _uiReady so the radio handlers start reacting. The radio buttons write the chosen XML source
' type straight into glob_RTDSettings and redraw the matching group box. Typed connections, paths,
' credentials and refresh times are copied back only when Save runs SaveRTD, SaveStatCrew and
' SaveStatCrew2. Save then closes the four translators on frmUI, reinitialises its external data
' and XML sources, and closes this form.
Imports IxmeVik.clsRTDSettings

Partial Public Class frmExternalDataSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the RTD control arrays.
    ''' </summary>
    Private Sub BuildRTDControlArrays()

        'array containing checkboxes (enabling/disabling each RTD)
        _chkEnableRTD = New CheckBox() {chkEnableRTD1, chkEnableRTD2, chkEnableRTD3, chkEnableRTD4}

        'array containing the connection settings group boxes
        _gboxConnSettings = New Control() {gboxConn1Settings, gboxConn2Settings, gboxConn3Settings, gboxConn4Settings}

        'array containing textboxes for:
        '_txtRTDconn
        _txtRTDConn = New TextBox() {txtRTD1Connection, txtRTD2Connection, txtRTD3Connection, txtRTD4Connection}

        ' Every array here lists its controls in the same slot order, so position i in each array
        ' belongs to RTD i+1. Load, RefreshOnConnectUI, chkEnableRTD_CheckedChanged and SaveRTD
        ' all rely on that shared order when they index the arrays together.
        _txtRTDOnConnect = New TextBox() {txtRTD1_onConnectMessage, txtRTD2_onConnectMessage, txtRTD3_onConnectMessage, txtRTD4_onConnectMessage}

        'array containing labels or hints verifying the types of settings expected in the RTD settings textboxes
        _lblConnDesc = New Label() {lblConnection1Desc, lblConnection2Desc, lblConnection3Desc, lblConnection4Desc}
        _lblConnOnConnectDesc = New Label() {lblConnection1_onConnectDesc, lblConnection2_onConnectDesc, lblConnection3_onConnectDesc, lblConnection4_onConnectDesc}

        'listboxes showing the current COM ports available to be used by RTDs
        'these are not mutually exclusive, and only provide helpful information
        'the COM peripheral doesnt configured on a exclusive 1 to 1 channel.
        _lstCOM = New ListBox() {lstCOM1, lstCOM2, lstCOM3, lstCOM4}

        'array containing labels displaying the current loaded translator dlls
        _lblCurrRTDDesc = New Label() {lblCurrRTDDesc1, lblCurrRTDDesc2, lblCurrRTDDesc3, lblCurrRTDDesc4}

        'array containing the form buttons to load each respective rtd
        _btnLoadRTDLL = New Button() {btnLoadRTDLL1, btnLoadRTDLL2, btnLoadRTDLL3, btnLoadRTDLL4}

    End Sub

    ''' <summary>
    ''' Shows the on-connect message box and its label for slot i only when the connection text
    ''' looks like a network connection. Otherwise it hides and empties them.
    ''' </summary>
    Private Sub RefreshOnConnectUI(ByVal i As Integer)
        ' The controls are 0-based, but glob_RTDSettings is read with slot numbers 1 to 4.
        Dim index As Integer = i + 1
        Dim strEx As String = _txtRTDConn(i).Text.ToLower
        If strEx.Contains("tcp") Or strEx.Contains("s://") Then
            _lblConnOnConnectDesc(i).Visible = True
            _txtRTDOnConnect(i).Visible = True
            ' The box is refilled from settings only when it is empty, so text the user has
            ' already typed is not overwritten.
            If _txtRTDOnConnect(i).Text = "" Then
                _txtRTDOnConnect(i).Text = glob_RTDSettings.RTD_OnConnectMessage(index).Trim
            End If
        Else
            _lblConnOnConnectDesc(i).Visible = False
            ' Emptying the hidden box means SaveRTD stores an empty on-connect message for a
            ' non-network connection.
            _txtRTDOnConnect(i).Text = ""
            _txtRTDOnConnect(i).Visible = False
        End If
    End Sub

    Private Sub frmExternalDataSettings_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' Calls Update on frmUI once this window is disposed, so the main form repaints.
        frmUI.Update()
    End Sub

    Private Sub frmExternalDataSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Sets a fixed window size before the form is centred on its parent below.
        Me.Width = 1270
        Me.Height = 630

        gbox_extdata2.Visible = True
        gbox_extdata3.Visible = True
        gbox_extdata4.Visible = True
        gbox_StatCrew2.Visible = True

        ' All six info group boxes get the same size, and the ShowXMLGroupbox methods move them to
        ' the same point. This lets them stack, with one box visible per source at a time.
        Dim size As New Drawing.Size(555, 192)
        gbox_FTP_Info1.Size = size
        gbox_URL_Info1.Size = size
        gbox_Map_Info1.Size = size
        gbox_FTP_Info2.Size = size
        gbox_URL_Info2.Size = size
        gbox_Map_Info2.Size = size

        CenterToParent()

        ' Must run before LoadCOMPorts and the loop below, because both index the arrays built
        ' there.
        BuildRTDControlArrays()

        Call LoadCOMPorts()

        For i = 0 To 3
            Dim index As Integer = i + 1
            _lblConnDesc(i).Text = RTD_CONNECTION_HINT
            ' The default indexer of glob_RTDSettings holds the enabled flag for each slot.
            _chkEnableRTD(i).Checked = glob_RTDSettings(index)
            ' Set directly because CheckedChanged fires only when the value actually changes. A
            ' slot that stays unchecked would otherwise keep the designer's Enabled state.
            _gboxConnSettings(i).Enabled = _chkEnableRTD(i).Checked
            _txtRTDConn(i).Text = glob_RTDSettings.RTD_Connection(index).Trim
            RefreshOnConnectUI(i)
        Next

        ' Records the source type each stored path was saved under, before the group boxes are
        ' drawn. The ShowXMLGroupbox methods compare against this snapshot.
        _statCrewPathSrcType = glob_RTDSettings.StatCrewXMLSrcType
        _statCrew2PathSrcType = glob_RTDSettings.StatCrew2XMLSrcType
        ShowXMLGroupbox_1_BasedOnType()
        ShowXMLGroupbox_2_BasedOnType()

        SetupIris()

        ' Set last so that the Checked writes made during Load do not run the radio handlers.
        _uiReady = True

    End Sub

#Region "Private Functions"

    ' Source type that the stored StatCrewXMLPath belongs to.
    Private _statCrewPathSrcType As clsRTDSettings.XMLSrcType
    ''' <summary>
    ''' Holds the same snapshot for the second source. Both fields are assigned only in Load, so a
    ''' stored path is shown only while the radio matches the type it was saved under.
    ''' </summary>
    Private _statCrew2PathSrcType As clsRTDSettings.XMLSrcType

    ''' <summary>
    ''' Redraws the first XML source area from glob_RTDSettings.StatCrewXMLSrcType. It hides all
    ''' three info boxes, then sets the radios and fields, and shows at most one box at a common
    ''' location.
    ''' </summary>
    Private Sub ShowXMLGroupbox_1_BasedOnType()
        Dim gbox_loc As New Point(6, 105)
        gbox_FTP_Info1.Visible = False
        gbox_Map_Info1.Visible = False
        gbox_URL_Info1.Visible = False

        ' The Checked values written in each case match the type being shown. Any radio events
        ' they raise therefore resolve back to that same type.
        Select Case glob_RTDSettings.StatCrewXMLSrcType
            Case clsRTDSettings.XMLSrcType.NotSelected
                rbtn_MapSource1.Checked = False
                rbtn_FTPSource1.Checked = False
                rbtn_URLSource1.Checked = False
                rbtn_NOSource1.Checked = True
                txtFTP_HostName1.Text = ""
                txtFTP_Password1.Text = ""
                txtFTP_Username1.Text = ""
                txt_XMLURLPath1.Text = ""
                txt_XMLMapPath1.Text = ""
                gbox_FTP_Info1.Visible = False
                gbox_Map_Info1.Visible = False
                gbox_URL_Info1.Visible = False

            Case clsRTDSettings.XMLSrcType.MappedDrive
                rbtn_MapSource1.Checked = True
                rbtn_FTPSource1.Checked = False
                rbtn_URLSource1.Checked = False
                rbtn_NOSource1.Checked = False
                txtFTP_HostName1.Text = ""
                txtFTP_Password1.Text = ""
                txtFTP_Username1.Text = ""
                txt_XMLURLPath1.Text = ""
                ' For example, if the path was saved as URL and the user picks Mapped Drive, this
                ' box stays blank. Switching back to URL shows the stored path again, because
                ' glob_RTDSettings.StatCrewXMLPath is not changed until Save.
                txt_XMLMapPath1.Text = If(_statCrewPathSrcType = clsRTDSettings.XMLSrcType.MappedDrive, glob_RTDSettings.StatCrewXMLPath, "")
                gbox_Map_Info1.Location = gbox_loc
                gbox_Map_Info1.Visible = True

            Case clsRTDSettings.XMLSrcType.FTPServer
                rbtn_MapSource1.Checked = False
                rbtn_FTPSource1.Checked = True
                rbtn_URLSource1.Checked = False
                rbtn_NOSource1.Checked = False
                txtFTP_HostName1.Text = If(_statCrewPathSrcType = clsRTDSettings.XMLSrcType.FTPServer, glob_RTDSettings.StatCrewXMLPath, "")
                ' The FTP user name and password are filled from settings even when the snapshot
                ' type differs. Only the host field depends on the snapshot.
                txtFTP_Password1.Text = glob_RTDSettings.StatCrewFTP_PWD
                txtFTP_Username1.Text = glob_RTDSettings.StatCrewFTP_UN
                txt_XMLURLPath1.Text = ""
                txt_XMLMapPath1.Text = ""
                gbox_FTP_Info1.Location = gbox_loc
                gbox_FTP_Info1.Visible = True

            Case clsRTDSettings.XMLSrcType.URL
                rbtn_MapSource1.Checked = False
                rbtn_FTPSource1.Checked = False
                rbtn_URLSource1.Checked = True
                rbtn_NOSource1.Checked = False
                txtFTP_HostName1.Text = ""
                txtFTP_Password1.Text = ""
                txtFTP_Username1.Text = ""
                txt_XMLURLPath1.Text = If(_statCrewPathSrcType = clsRTDSettings.XMLSrcType.URL, glob_RTDSettings.StatCrewXMLPath, "")
                txt_XMLMapPath1.Text = ""
                gbox_URL_Info1.Location = gbox_loc
                gbox_URL_Info1.Visible = True

        End Select

        ' The definition path and refresh time are shown for every source type, including
        ' NotSelected.
        txt_XPathDef1.Text = glob_RTDSettings.StatCrewXPathDef
        txtStaCrewRefresh1.Text = glob_RTDSettings.StatCrewRefreshTimeInSeconds
    End Sub

    ''' <summary>
    ''' Does the same work as ShowXMLGroupbox_1_BasedOnType for the second source, using the
    ''' StatCrew2 settings and the controls ending in 2.
    ''' </summary>
    Private Sub ShowXMLGroupbox_2_BasedOnType()
        Dim gbox_loc As New Point(6, 105)
        gbox_FTP_Info2.Visible = False
        gbox_Map_Info2.Visible = False
        gbox_URL_Info2.Visible = False

        Select Case glob_RTDSettings.StatCrew2XMLSrcType
            Case clsRTDSettings.XMLSrcType.NotSelected
                rbtn_MapSource2.Checked = False
                rbtn_FTPSource2.Checked = False
                rbtn_URLSource2.Checked = False
                rbtn_NOSource2.Checked = True
                txtFTP_HostName2.Text = ""
                txtFTP_Password2.Text = ""
                txtFTP_Username2.Text = ""
                txt_XMLURLPath2.Text = ""
                txt_XMLMapPath2.Text = ""
                gbox_FTP_Info2.Visible = False
                gbox_Map_Info2.Visible = False
                gbox_URL_Info2.Visible = False

            Case clsRTDSettings.XMLSrcType.MappedDrive
                rbtn_MapSource2.Checked = True
                rbtn_FTPSource2.Checked = False
                rbtn_URLSource2.Checked = False
                rbtn_NOSource2.Checked = False
                txtFTP_HostName2.Text = ""
                txtFTP_Password2.Text = ""
                txtFTP_Username2.Text = ""
                txt_XMLURLPath2.Text = ""
                txt_XMLMapPath2.Text = If(_statCrew2PathSrcType = clsRTDSettings.XMLSrcType.MappedDrive, glob_RTDSettings.StatCrew2XMLPath, "")
                gbox_Map_Info2.Location = gbox_loc
                gbox_Map_Info2.Visible = True

            Case clsRTDSettings.XMLSrcType.FTPServer
                rbtn_MapSource2.Checked = False
                rbtn_FTPSource2.Checked = True
                rbtn_URLSource2.Checked = False
                rbtn_NOSource2.Checked = False
                txtFTP_HostName2.Text = If(_statCrew2PathSrcType = clsRTDSettings.XMLSrcType.FTPServer, glob_RTDSettings.StatCrew2XMLPath, "")
                txtFTP_Password2.Text = glob_RTDSettings.StatCrew2FTP_PWD
                txtFTP_Username2.Text = glob_RTDSettings.StatCrew2FTP_UN
                txt_XMLURLPath2.Text = ""
                txt_XMLMapPath2.Text = ""
                gbox_FTP_Info2.Location = gbox_loc
                gbox_FTP_Info2.Visible = True

            Case clsRTDSettings.XMLSrcType.URL
                rbtn_MapSource2.Checked = False
                rbtn_FTPSource2.Checked = False
                rbtn_URLSource2.Checked = True
                rbtn_NOSource2.Checked = False
                txtFTP_HostName2.Text = ""
                txtFTP_Password2.Text = ""
                txtFTP_Username2.Text = ""
                txt_XMLURLPath2.Text = If(_statCrew2PathSrcType = clsRTDSettings.XMLSrcType.URL, glob_RTDSettings.StatCrew2XMLPath, "")
                txt_XMLMapPath2.Text = ""
                gbox_URL_Info2.Location = gbox_loc
                gbox_URL_Info2.Visible = True

        End Select

        txt_XPathDef2.Text = glob_RTDSettings.StatCrew2XPathDef
        txtStaCrewRefresh2.Text = glob_RTDSettings.StatCrew2RefreshTimeInSeconds
    End Sub

#End Region

    Private Sub frmExternalDataSettings_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Me.StartPosition = FormStartPosition.CenterParent
    End Sub
    ''' <summary>
    ''' Picks a server name, preferring SystemFriendlyName over SystemName. If both are empty, it
    ''' logs the problem and turns off RTD1 and RTD2 shared memory in the settings. It then logs the
    ''' state of the warranty date.
    ''' </summary>
    Private Sub SetupIris()
        Dim irisServerName As String = String.Empty
        If Not String.IsNullOrEmpty(glob_ProgramSettings.SystemFriendlyName) Then
            irisServerName = glob_ProgramSettings.SystemFriendlyName
        ElseIf Not String.IsNullOrEmpty(glob_ProgramSettings.SystemName) Then
            irisServerName = glob_ProgramSettings.SystemName
        End If
        ' The shared memory flags change only in memory here. They are persisted only if Save
        ' later calls SaveGlobRTDSettings.
        If String.IsNullOrEmpty(irisServerName) Then
            If LOG IsNot Nothing Then LOG.AddMSG("SystemName is missing. Disabling Iris Share.", True)
            glob_RTDSettings.RTD1_SharedMemory = False
            glob_RTDSettings.RTD2_SharedMemory = False
        End If

        If String.IsNullOrEmpty(glob_ProgramSettings.SoftwareWarrantyDate) Then
            If LOG IsNot Nothing Then LOG.AddMSG("SoftwareWarrantyDate is NULL", False)
        Else
            ' Nothing for a Date is its default value. A failed parse resets warDate to that
            ' default, so the check below skips logging.
            Dim warDate As Date = Nothing
            Try
                warDate = Date.Parse(glob_ProgramSettings.SoftwareWarrantyDate)
            Catch ex As Exception
                warDate = Nothing
            End Try

            If warDate <> Nothing Then
                ' Now.Date drops the time of day, so a warranty date equal to today still counts
                ' as current. A past date logs nothing.
                If (warDate >= Now.Date) Then
                    If LOG IsNot Nothing Then LOG.AddMSG("SoftwareWarrantyDate is Current", False)
                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' One handler serves all four checkboxes. It enables or disables the matching connection group
    ''' box.
    ''' </summary>
    Private Sub chkEnableRTD_CheckedChanged(sender As Object, e As EventArgs) Handles chkEnableRTD1.CheckedChanged, chkEnableRTD2.CheckedChanged, chkEnableRTD3.CheckedChanged, chkEnableRTD4.CheckedChanged

        ' Guards against CheckedChanged firing before BuildRTDControlArrays has filled the array.
        If _chkEnableRTD IsNot Nothing Then
            ' Finds the slot from the sender's position in the array. A sender not in the array
            ' gives -1 and is ignored.
            Dim i As Integer = Array.IndexOf(_chkEnableRTD, sender)
            If (i < 0) Then Return
            _gboxConnSettings(i).Enabled = _chkEnableRTD(i).Checked
        End If

    End Sub

    ''' <summary>
    ''' Delegates to SaveRTD, which persists only the RTD slots and not the XML sources.
    ''' </summary>
    Private Sub btnSelect_Click(sender As Object, e As EventArgs)
        SaveRTD()
    End Sub

    ''' <summary>
    ''' Copies the four RTD slots from the controls into glob_RTDSettings and then persists them.
    ''' </summary>
    Private Sub SaveRTD()
        For i = 0 To 3
            Dim index As Integer = i + 1
            ' Writes the enabled flag through the default indexer, using the 1-based slot number.
            glob_RTDSettings(index) = _chkEnableRTD(i).Checked 'Enable Checkbox
            If _chkEnableRTD(i).Checked Then
                glob_RTDSettings.RTD_Connection(index) = _txtRTDConn(i).Text.Trim 'connection textbox
                glob_RTDSettings.RTD_OnConnectMessage(index) = _txtRTDOnConnect(i).Text.Trim 'onConnect textbox
            Else
                ' A disabled slot loses its connection, its on-connect message and its shared
                ' memory flag. Re-enabling it later starts from empty fields.
                glob_RTDSettings.RTD_Connection(index) = "" 'connection textbox
                glob_RTDSettings.RTD_OnConnectMessage(index) = "" 'onConnect textbox
                glob_RTDSettings.RTD_SharedMemory(index) = False
            End If
        Next
        ' Persists the settings after all four slots have been written.
        SaveGlobRTDSettings()
    End Sub


    ''' <summary>
    ''' Copies the first XML source's fields into glob_RTDSettings, according to the source type
    ''' already chosen by the radios. It then stores the definition path and a corrected refresh
    ''' time, and persists everything.
    ''' </summary>
    Private Sub SaveStatCrew()

        Select Case glob_RTDSettings.StatCrewXMLSrcType
            Case clsRTDSettings.XMLSrcType.NotSelected
                ' For NotSelected the definition path is emptied here. However, the textbox value
                ' written after the Select then replaces it.
                glob_RTDSettings.StatCrewXMLPath = String.Empty
                glob_RTDSettings.StatCrewXPathDef = String.Empty
                glob_RTDSettings.StatCrewFTP_UN = String.Empty
                glob_RTDSettings.StatCrewFTP_PWD = String.Empty
            Case clsRTDSettings.XMLSrcType.FTPServer
                ' If any FTP field is empty, the method leaves early. The definition path and
                ' refresh time are then not stored, and SaveGlobRTDSettings is not called for this
                ' source.
                If String.IsNullOrEmpty(txtFTP_HostName1.Text) OrElse String.IsNullOrEmpty(txtFTP_Username1.Text) OrElse String.IsNullOrEmpty(txtFTP_Password1.Text) Then
                    If LOG IsNot Nothing Then LOG.AddMSG("SaveStatCrew: FTP info missing.", True)
                    Exit Sub
                End If
                glob_RTDSettings.StatCrewXMLPath = txtFTP_HostName1.Text.Trim
                ' The user name and password are stored exactly as typed. Only the host is
                ' trimmed.
                glob_RTDSettings.StatCrewFTP_UN = txtFTP_Username1.Text
                glob_RTDSettings.StatCrewFTP_PWD = txtFTP_Password1.Text
            Case clsRTDSettings.XMLSrcType.MappedDrive
                If String.IsNullOrEmpty(txt_XMLMapPath1.Text) Then
                    If LOG IsNot Nothing Then LOG.AddMSG("SaveStatCrew: XML Path was NULL", True)
                    Exit Sub
                End If
                glob_RTDSettings.StatCrewXMLPath = txt_XMLMapPath1.Text.Trim
                glob_RTDSettings.StatCrewFTP_UN = String.Empty
                glob_RTDSettings.StatCrewFTP_PWD = String.Empty
            Case clsRTDSettings.XMLSrcType.URL
                If String.IsNullOrEmpty(txt_XMLURLPath1.Text) Then
                    If LOG IsNot Nothing Then LOG.AddMSG("SaveStatCrew: XML URL was NULL", True)
                    Exit Sub
                End If
                glob_RTDSettings.StatCrewXMLPath = txt_XMLURLPath1.Text.Trim
        End Select

        ' Runs for every source type that passed its check, and replaces whatever the Select
        ' stored.
        glob_RTDSettings.StatCrewXPathDef = txt_XPathDef1.Text.Trim

        ' Non-numeric text falls back to 30. For example, "abc" becomes "30" both in the box and
        ' in the settings.
        If Not IsNumeric(txtStaCrewRefresh1.Text.Trim) Then
            txtStaCrewRefresh1.Text = "30"
            glob_RTDSettings.StatCrewRefreshTimeInSeconds = txtStaCrewRefresh1.Text.Trim
        Else

            Dim refresh As Integer = 0
            Dim eFlag As Boolean = False
            Try
                ' Text such as "2.5" passes IsNumeric but fails TryParse, which leaves refresh at
                ' 0. The check below then turns it into 30.
                Integer.TryParse(txtStaCrewRefresh1.Text, refresh)
            Catch ex As Exception
                eFlag = True
            End Try

            If eFlag Then
                txtStaCrewRefresh1.Text = "30"
            Else
                ' Values below 1 become 30. For an FTP source, any value from 1 to 10 is raised to
                ' 10, so "5" becomes "10". Other source types keep "5".
                If refresh < 1 Then
                    txtStaCrewRefresh1.Text = "30"
                ElseIf refresh <= 10 Then
                    If rbtn_FTPSource1.Checked = True Then
                        txtStaCrewRefresh1.Text = "10"
                    End If
                End If
            End If

            ' Stores the corrected text shown in the box, so the box and the settings agree.
            glob_RTDSettings.StatCrewRefreshTimeInSeconds = txtStaCrewRefresh1.Text.Trim

        End If

        ' Each save method persists on its own, so SaveRTD's results are already written even if
        ' this method exits early.
        SaveGlobRTDSettings()

    End Sub

    ''' <summary>
    ''' Does the same work as SaveStatCrew for the second source, using the StatCrew2 settings and
    ''' the controls ending in 2.
    ''' </summary>
    Private Sub SaveStatCrew2()

        Select Case glob_RTDSettings.StatCrew2XMLSrcType
            Case clsRTDSettings.XMLSrcType.NotSelected
                glob_RTDSettings.StatCrew2XMLPath = String.Empty
                glob_RTDSettings.StatCrew2XPathDef = String.Empty
                glob_RTDSettings.StatCrew2FTP_UN = String.Empty
                glob_RTDSettings.StatCrew2FTP_PWD = String.Empty
            Case clsRTDSettings.XMLSrcType.FTPServer
                ' Logs the same messages as SaveStatCrew, so a log line alone does not show which
                ' source failed.
                If String.IsNullOrEmpty(txtFTP_HostName2.Text) OrElse String.IsNullOrEmpty(txtFTP_Username2.Text) OrElse String.IsNullOrEmpty(txtFTP_Password2.Text) Then
                    If LOG IsNot Nothing Then LOG.AddMSG("SaveStatCrew: FTP info missing.", True)
                    Exit Sub
                End If
                glob_RTDSettings.StatCrew2XMLPath = txtFTP_HostName2.Text.Trim
                glob_RTDSettings.StatCrew2FTP_UN = txtFTP_Username2.Text
                glob_RTDSettings.StatCrew2FTP_PWD = txtFTP_Password2.Text
            Case clsRTDSettings.XMLSrcType.MappedDrive
                If String.IsNullOrEmpty(txt_XMLMapPath2.Text) Then
                    If LOG IsNot Nothing Then LOG.AddMSG("SaveStatCrew: XML Path was NULL", True)
                    Exit Sub
                End If
                glob_RTDSettings.StatCrew2XMLPath = txt_XMLMapPath2.Text.Trim
                glob_RTDSettings.StatCrew2FTP_UN = String.Empty
                glob_RTDSettings.StatCrew2FTP_PWD = String.Empty
            Case clsRTDSettings.XMLSrcType.URL
                If String.IsNullOrEmpty(txt_XMLURLPath2.Text) Then
                    If LOG IsNot Nothing Then LOG.AddMSG("SaveStatCrew: XML URL was NULL", True)
                    Exit Sub
                End If
                glob_RTDSettings.StatCrew2XMLPath = txt_XMLURLPath2.Text.Trim
        End Select

        glob_RTDSettings.StatCrew2XPathDef = txt_XPathDef2.Text.Trim

        If Not IsNumeric(txtStaCrewRefresh2.Text.Trim) Then
            txtStaCrewRefresh2.Text = "30"
            glob_RTDSettings.StatCrew2RefreshTimeInSeconds = txtStaCrewRefresh2.Text.Trim
        Else

            Dim refresh As Integer = 0
            Dim eFlag As Boolean = False
            Try
                Integer.TryParse(txtStaCrewRefresh2.Text, refresh)
            Catch ex As Exception
                eFlag = True
            End Try

            If eFlag Then
                txtStaCrewRefresh2.Text = "30"
            Else
                If refresh < 1 Then
                    txtStaCrewRefresh2.Text = "30"
                ElseIf refresh <= 10 Then
                    If rbtn_FTPSource2.Checked = True Then
                        txtStaCrewRefresh2.Text = "10"
                    End If
                End If
            End If

            glob_RTDSettings.StatCrew2RefreshTimeInSeconds = txtStaCrewRefresh2.Text.Trim

        End If

        SaveGlobRTDSettings()

    End Sub

    ''' <summary>
    ''' Lets the user pick a definition file for the first source. The chosen path goes into both
    ''' the textbox and the settings.
    ''' </summary>
    Private Sub btnXPathBrowse_Click(sender As Object, e As EventArgs) Handles btnXPathBrowse1.Click
        Try
            Dim o As New OpenFileDialog
            o.ShowHelp = True
            o.AutoUpgradeEnabled = False
            o.InitialDirectory = "C:\"
            o.Filter = "Launchpad Definition Files|*.def"
            o.RestoreDirectory = True
            If Me Is Nothing Or Me.IsDisposed Then
                Exit Sub
            Else
                If o.ShowDialog(Me) = DialogResult.OK Then
                    txt_XPathDef1.Text = o.FileName
                    ' Unlike the XML path browse buttons, this writes to glob_RTDSettings at once,
                    ' before Save is pressed.
                    glob_RTDSettings.StatCrewXPathDef = o.FileName
                End If
            End If
            o.Dispose()
            o = Nothing
        Catch ex As Exception
            ' Any exception while showing the dialog empties the definition path box.
            txt_XPathDef1.Text = String.Empty
        End Try
    End Sub

    Private Sub btnXPathBrowse2_Click(sender As Object, e As EventArgs) Handles btnXPathBrowse2.Click
        Try
            Dim o As New OpenFileDialog
            o.ShowHelp = True
            o.AutoUpgradeEnabled = False
            o.InitialDirectory = "C:\"
            o.Filter = "Launchpad Definition Files|*.def"
            o.RestoreDirectory = True
            If Me Is Nothing Or Me.IsDisposed Then
                Exit Sub
            Else
                If o.ShowDialog(Me) = DialogResult.OK Then
                    txt_XPathDef2.Text = o.FileName
                    glob_RTDSettings.StatCrew2XPathDef = o.FileName
                End If
            End If
            o.Dispose()
            o = Nothing
        Catch ex As Exception
            txt_XPathDef2.Text = String.Empty
        End Try
    End Sub

    ''' <summary>
    ''' Clearing the definition also selects the NotSelected radio. Its handler then switches the
    ''' source type and blanks the source fields.
    ''' </summary>
    Private Sub btnXPathCLR_Click(sender As Object, e As EventArgs) Handles btnXPathCLR1.Click
        txt_XPathDef1.Text = ""
        rbtn_NOSource1.Checked = True
    End Sub

    Private Sub btnXPathCLR2_Click(sender As Object, e As EventArgs) Handles btnXPathCLR2.Click
        txt_XPathDef2.Text = ""
        rbtn_NOSource2.Checked = True
    End Sub

    ''' <summary>
    ''' Clears only the textbox. SaveStatCrew then refuses an empty Mapped Drive path and logs a
    ''' message.
    ''' </summary>
    Private Sub btnXMLClr_Click(sender As Object, e As EventArgs) Handles btnXMLClr1.Click
        txt_XMLMapPath1.Text = ""
    End Sub

    Private Sub btnXMLClr2_Click(sender As Object, e As EventArgs) Handles btnXMLClr2.Click
        txt_XMLMapPath2.Text = ""
    End Sub

    ''' <summary>
    ''' Fills only the textbox with the chosen XML or JSON file. The path reaches glob_RTDSettings
    ''' when SaveStatCrew runs.
    ''' </summary>
    Private Sub btnXMLBrowse_Click_1(sender As Object, e As EventArgs) Handles btnXMLBrowse1.Click
        Try
            Dim o As New OpenFileDialog
            o.ShowHelp = True
            o.InitialDirectory = "C:\"
            o.AutoUpgradeEnabled = False
            o.RestoreDirectory = True
            o.Filter = "XML And JSON Files|*.xml;*.json"
            If Me Is Nothing Or Me.IsDisposed Then
                Exit Sub
            Else
                If o.ShowDialog(Me) = DialogResult.OK Then
                    txt_XMLMapPath1.Text = o.FileName
                End If
            End If
            o.Dispose()
            o = Nothing
        Catch ex As Exception
            txt_XMLMapPath1.Text = ""
        End Try
    End Sub

    Private Sub btnXMLBrowse2_Click(sender As Object, e As EventArgs) Handles btnXMLBrowse2.Click
        Try
            Dim o As New OpenFileDialog
            o.ShowHelp = True
            o.InitialDirectory = "C:\"
            o.AutoUpgradeEnabled = False
            o.RestoreDirectory = True
            o.Filter = "XML And JSON Files|*.xml;*.json"
            If Me Is Nothing Or Me.IsDisposed Then
                Exit Sub
            Else
                If o.ShowDialog(Me) = DialogResult.OK Then
                    txt_XMLMapPath2.Text = o.FileName
                End If
            End If
            o.Dispose()
            o = Nothing
        Catch ex As Exception
            txt_XMLMapPath2.Text = ""
        End Try
    End Sub

    ''' <summary>
    ''' Shared by all four radios of the first source. It stores the source type of whichever radio
    ''' is now checked and redraws the info boxes.
    ''' </summary>
    Private Sub rbtn_MapSource_CheckedChanged(sender As Object, e As EventArgs) Handles rbtn_NOSource1.CheckedChanged, rbtn_MapSource1.CheckedChanged, rbtn_URLSource1.CheckedChanged, rbtn_FTPSource1.CheckedChanged
        ' Ignores the Checked changes made while Load is still filling the controls.
        If Not _uiReady Then Return
        If rbtn_MapSource1.Checked = True Then
            glob_RTDSettings.StatCrewXMLSrcType = clsRTDSettings.XMLSrcType.MappedDrive
            ShowXMLGroupbox_1_BasedOnType()
        ElseIf rbtn_FTPSource1.Checked = True Then
            glob_RTDSettings.StatCrewXMLSrcType = clsRTDSettings.XMLSrcType.FTPServer
            ShowXMLGroupbox_1_BasedOnType()
        ElseIf rbtn_URLSource1.Checked = True Then
            glob_RTDSettings.StatCrewXMLSrcType = clsRTDSettings.XMLSrcType.URL
            ShowXMLGroupbox_1_BasedOnType()
        ElseIf rbtn_NOSource1.Checked = True Then
            glob_RTDSettings.StatCrewXMLSrcType = clsRTDSettings.XMLSrcType.NotSelected
            ShowXMLGroupbox_1_BasedOnType()
        End If
    End Sub

    ''' <summary>
    ''' Does the same work for the second source's radios, using StatCrew2XMLSrcType.
    ''' </summary>
    Private Sub rbtn_MapSource2_CheckedChanged(sender As Object, e As EventArgs) Handles rbtn_MapSource2.CheckedChanged, rbtn_NOSource2.CheckedChanged, rbtn_FTPSource2.CheckedChanged, rbtn_URLSource2.CheckedChanged
        If Not _uiReady Then Return
        If rbtn_MapSource2.Checked = True Then
            glob_RTDSettings.StatCrew2XMLSrcType = clsRTDSettings.XMLSrcType.MappedDrive
            ShowXMLGroupbox_2_BasedOnType()
        ElseIf rbtn_FTPSource2.Checked = True Then
            glob_RTDSettings.StatCrew2XMLSrcType = clsRTDSettings.XMLSrcType.FTPServer
            ShowXMLGroupbox_2_BasedOnType()
        ElseIf rbtn_URLSource2.Checked = True Then
            glob_RTDSettings.StatCrew2XMLSrcType = clsRTDSettings.XMLSrcType.URL
            ShowXMLGroupbox_2_BasedOnType()
        ElseIf rbtn_NOSource2.Checked = True Then
            glob_RTDSettings.StatCrew2XMLSrcType = clsRTDSettings.XMLSrcType.NotSelected
            ShowXMLGroupbox_2_BasedOnType()
        End If
    End Sub

    ''' <summary>
    ''' Fills each COM list with the serial port names the system reports. It then appends the file
    ''' description of each slot's translator DLL to that slot's label.
    ''' </summary>
    Private Sub LoadCOMPorts()
        Dim coms() As String = Nothing
        Try
            coms = System.IO.Ports.SerialPort.GetPortNames
        Catch ex As Exception
            ' If the port names cannot be read, the lists stay empty and the method goes on to the
            ' DLL labels.
            coms = Nothing
        End Try

        If coms IsNot Nothing Then
            ' Every list receives the full set of port names.
            For Each lst As ListBox In _lstCOM
                For i As Integer = 0 To coms.Length - 1
                    lst.Items.Add(coms(i))
                Next
            Next
            coms = Nothing
        End If

        For i = 0 To 3
            Dim index As Integer = i + 1
            Dim strEx As String = glob_RTDSettings.RTD_DLLPath(index)
            ' A slot with no DLL path, or a path to a missing file, leaves its label unchanged.
            If Not strEx = "" And glob_FileExists(strEx) Then
                Dim fvi As FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(strEx)
                If fvi IsNot Nothing Then
                    ' The description is appended to the label's existing text. This relies on the
                    ' method running once per form, as Load calls it.
                    _lblCurrRTDDesc(i).Text = _lblCurrRTDDesc(i).Text & fvi.FileDescription
                End If
                fvi = Nothing
            End If
            strEx = Nothing
        Next

    End Sub

    ''' <summary>
    ''' Saves the RTD slots and both XML sources, then restarts the external data on frmUI with the
    ''' new settings.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        SaveRTD()

        SaveStatCrew()

        SaveStatCrew2()

        'Try to close all translators before init
        frmUI.UcExternalData1.CloseTranslator()
        frmUI.UcExternalData2.CloseTranslator()
        frmUI.UcExternalData3.CloseTranslator()
        frmUI.UcExternalData4.CloseTranslator()

        ' Runs only after all four translators have been closed, so the two Init calls start from
        ' closed translators. Because the saves came first, glob_RTDSettings already holds the
        ' edited values.
        frmUI.InitExternalData()

        frmUI.InitStatCrew()

        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without calling any save method. Source types picked with the radios are still
    ''' changed in glob_RTDSettings in memory.
    ''' </summary>
    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub
End Class
