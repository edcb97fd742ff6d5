Partial Class frmExternalDataSettings
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExternalDataSettings))
        Me.gbox_extdata1 = New IxmeVik.myGroupbox()
        Me.chkIris1_Enable = New System.Windows.Forms.CheckBox()
        Me.gboxConn1Settings = New IxmeVik.myGroupbox()
        Me.lblConnection1_onConnectDesc = New System.Windows.Forms.Label()
        Me.txtRTD1_onConnectMessage = New System.Windows.Forms.TextBox()
        Me.lblConnection1 = New System.Windows.Forms.Label()
        Me.lblConnection1Desc = New System.Windows.Forms.Label()
        Me.lstCOM1 = New System.Windows.Forms.ListBox()
        Me.txtRTD1Connection = New System.Windows.Forms.TextBox()
        Me.lblCurrRTDDesc1 = New System.Windows.Forms.Label()
        Me.btnLoadRTDLL1 = New System.Windows.Forms.Button()
        Me.chkEnableRTD1 = New System.Windows.Forms.CheckBox()
        Me.gbox_StatCrew1 = New IxmeVik.myGroupbox()
        Me.rbtn_NOSource1 = New System.Windows.Forms.RadioButton()
        Me.gbox_URL_Info1 = New IxmeVik.myGroupbox()
        Me.txt_XMLURLPath1 = New System.Windows.Forms.TextBox()
        Me.btnXMLClr_URL1 = New System.Windows.Forms.Button()
        Me.lblURL_Desc1 = New System.Windows.Forms.Label()
        Me.rbtn_URLSource1 = New System.Windows.Forms.RadioButton()
        Me.btnXPathCLR1 = New System.Windows.Forms.Button()
        Me.gbox_Map_Info1 = New IxmeVik.myGroupbox()
        Me.txt_XMLMapPath1 = New System.Windows.Forms.TextBox()
        Me.btnXMLClr1 = New System.Windows.Forms.Button()
        Me.lblXML_Desc1 = New System.Windows.Forms.Label()
        Me.btnXMLBrowse1 = New System.Windows.Forms.Button()
        Me.rbtn_MapSource1 = New System.Windows.Forms.RadioButton()
        Me.gbox_FTP_Info1 = New IxmeVik.myGroupbox()
        Me.btnClrFTP1 = New System.Windows.Forms.Button()
        Me.lstFTPTestResults1 = New System.Windows.Forms.ListBox()
        Me.btnFTP_Test1 = New System.Windows.Forms.Button()
        Me.txtFTP_Password1 = New System.Windows.Forms.TextBox()
        Me.lblFTP_UnPs1 = New System.Windows.Forms.Label()
        Me.txtFTP_Username1 = New System.Windows.Forms.TextBox()
        Me.lblHost_Desc1 = New System.Windows.Forms.Label()
        Me.txtFTP_HostName1 = New System.Windows.Forms.TextBox()
        Me.rbtn_FTPSource1 = New System.Windows.Forms.RadioButton()
        Me.lblXpathDef_Desc1 = New System.Windows.Forms.Label()
        Me.lblXMLDelay_Desc1 = New System.Windows.Forms.Label()
        Me.btnXPathBrowse1 = New System.Windows.Forms.Button()
        Me.txtStaCrewRefresh1 = New System.Windows.Forms.TextBox()
        Me.lblSCRefsh_Desc1 = New System.Windows.Forms.Label()
        Me.txt_XPathDef1 = New System.Windows.Forms.TextBox()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.gbox_extdata2 = New IxmeVik.myGroupbox()
        Me.chkIris2_Enable = New System.Windows.Forms.CheckBox()
        Me.gboxConn2Settings = New IxmeVik.myGroupbox()
        Me.lblConnection2_onConnectDesc = New System.Windows.Forms.Label()
        Me.txtRTD2_onConnectMessage = New System.Windows.Forms.TextBox()
        Me.lblConnection2Desc = New System.Windows.Forms.Label()
        Me.lblConnection2 = New System.Windows.Forms.Label()
        Me.lstCOM2 = New System.Windows.Forms.ListBox()
        Me.txtRTD2Connection = New System.Windows.Forms.TextBox()
        Me.lblCurrRTDDesc2 = New System.Windows.Forms.Label()
        Me.btnLoadRTDLL2 = New System.Windows.Forms.Button()
        Me.chkEnableRTD2 = New System.Windows.Forms.CheckBox()
        Me.gbox_StatCrew2 = New IxmeVik.myGroupbox()
        Me.rbtn_NOSource2 = New System.Windows.Forms.RadioButton()
        Me.gbox_URL_Info2 = New IxmeVik.myGroupbox()
        Me.txt_XMLURLPath2 = New System.Windows.Forms.TextBox()
        Me.btnXMLClr_URL2 = New System.Windows.Forms.Button()
        Me.lblURL_Desc2 = New System.Windows.Forms.Label()
        Me.rbtn_URLSource2 = New System.Windows.Forms.RadioButton()
        Me.gbox_FTP_Info2 = New IxmeVik.myGroupbox()
        Me.btnClrFTP2 = New System.Windows.Forms.Button()
        Me.lstFTPTestResults2 = New System.Windows.Forms.ListBox()
        Me.btnFTP_Test2 = New System.Windows.Forms.Button()
        Me.txtFTP_Password2 = New System.Windows.Forms.TextBox()
        Me.lblFTP_UnPs2 = New System.Windows.Forms.Label()
        Me.txtFTP_Username2 = New System.Windows.Forms.TextBox()
        Me.lblHost_Desc2 = New System.Windows.Forms.Label()
        Me.txtFTP_HostName2 = New System.Windows.Forms.TextBox()
        Me.gbox_Map_Info2 = New IxmeVik.myGroupbox()
        Me.txt_XMLMapPath2 = New System.Windows.Forms.TextBox()
        Me.btnXMLClr2 = New System.Windows.Forms.Button()
        Me.lblXML_Desc2 = New System.Windows.Forms.Label()
        Me.btnXMLBrowse2 = New System.Windows.Forms.Button()
        Me.btnXPathCLR2 = New System.Windows.Forms.Button()
        Me.rbtn_MapSource2 = New System.Windows.Forms.RadioButton()
        Me.rbtn_FTPSource2 = New System.Windows.Forms.RadioButton()
        Me.lblXpathDef_Desc2 = New System.Windows.Forms.Label()
        Me.lblXMLDelay_Desc2 = New System.Windows.Forms.Label()
        Me.btnXPathBrowse2 = New System.Windows.Forms.Button()
        Me.txtStaCrewRefresh2 = New System.Windows.Forms.TextBox()
        Me.lblSCRefsh_Desc2 = New System.Windows.Forms.Label()
        Me.txt_XPathDef2 = New System.Windows.Forms.TextBox()
        Me.tabDataSettings = New System.Windows.Forms.TabControl()
        Me.tab_RTD = New System.Windows.Forms.TabPage()
        Me.gbox_extdata4 = New IxmeVik.myGroupbox()
        Me.chkIris4_Enable = New System.Windows.Forms.CheckBox()
        Me.gboxConn4Settings = New IxmeVik.myGroupbox()
        Me.lblConnection4_onConnectDesc = New System.Windows.Forms.Label()
        Me.txtRTD4_onConnectMessage = New System.Windows.Forms.TextBox()
        Me.lblConnection4Desc = New System.Windows.Forms.Label()
        Me.lblConnection4 = New System.Windows.Forms.Label()
        Me.lstCOM4 = New System.Windows.Forms.ListBox()
        Me.txtRTD4Connection = New System.Windows.Forms.TextBox()
        Me.lblCurrRTDDesc4 = New System.Windows.Forms.Label()
        Me.btnLoadRTDLL4 = New System.Windows.Forms.Button()
        Me.chkEnableRTD4 = New System.Windows.Forms.CheckBox()
        Me.gbox_extdata3 = New IxmeVik.myGroupbox()
        Me.chkIris3_Enable = New System.Windows.Forms.CheckBox()
        Me.gboxConn3Settings = New IxmeVik.myGroupbox()
        Me.lblConnection3_onConnectDesc = New System.Windows.Forms.Label()
        Me.txtRTD3_onConnectMessage = New System.Windows.Forms.TextBox()
        Me.lblConnection3Desc = New System.Windows.Forms.Label()
        Me.lblConnection3 = New System.Windows.Forms.Label()
        Me.lstCOM3 = New System.Windows.Forms.ListBox()
        Me.txtRTD3Connection = New System.Windows.Forms.TextBox()
        Me.lblCurrRTDDesc3 = New System.Windows.Forms.Label()
        Me.btnLoadRTDLL3 = New System.Windows.Forms.Button()
        Me.chkEnableRTD3 = New System.Windows.Forms.CheckBox()
        Me.tab_XML = New System.Windows.Forms.TabPage()
        Me.gbox_extdata1.SuspendLayout()
        Me.gboxConn1Settings.SuspendLayout()
        Me.gbox_StatCrew1.SuspendLayout()
        Me.gbox_URL_Info1.SuspendLayout()
        Me.gbox_Map_Info1.SuspendLayout()
        Me.gbox_FTP_Info1.SuspendLayout()
        Me.gbox_extdata2.SuspendLayout()
        Me.gboxConn2Settings.SuspendLayout()
        Me.gbox_StatCrew2.SuspendLayout()
        Me.gbox_URL_Info2.SuspendLayout()
        Me.gbox_FTP_Info2.SuspendLayout()
        Me.gbox_Map_Info2.SuspendLayout()
        Me.tabDataSettings.SuspendLayout()
        Me.tab_RTD.SuspendLayout()
        Me.gbox_extdata4.SuspendLayout()
        Me.gboxConn4Settings.SuspendLayout()
        Me.gbox_extdata3.SuspendLayout()
        Me.gboxConn3Settings.SuspendLayout()
        Me.tab_XML.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbox_extdata1
        '
        Me.gbox_extdata1.BackgroundPanelImage = Nothing
        Me.gbox_extdata1.Controls.Add(Me.chkIris1_Enable)
        Me.gbox_extdata1.Controls.Add(Me.gboxConn1Settings)
        Me.gbox_extdata1.Controls.Add(Me.lblCurrRTDDesc1)
        Me.gbox_extdata1.Controls.Add(Me.btnLoadRTDLL1)
        Me.gbox_extdata1.Controls.Add(Me.chkEnableRTD1)
        Me.gbox_extdata1.DrawGroupBorder = True
        Me.gbox_extdata1.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_extdata1.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbox_extdata1.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_extdata1.Location = New System.Drawing.Point(6, 15)
        Me.gbox_extdata1.Name = "gbox_extdata1"
        Me.gbox_extdata1.Size = New System.Drawing.Size(585, 223)
        Me.gbox_extdata1.TabIndex = 6
        Me.gbox_extdata1.TabStop = False
        Me.gbox_extdata1.Text = "RealTime Connection #1"
        Me.gbox_extdata1.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_extdata1.TextBorderColor = System.Drawing.Color.Black
        '
        'chkIris1_Enable
        '
        Me.chkIris1_Enable.AutoSize = True
        Me.chkIris1_Enable.Location = New System.Drawing.Point(9, 199)
        Me.chkIris1_Enable.Name = "chkIris1_Enable"
        Me.chkIris1_Enable.Size = New System.Drawing.Size(149, 18)
        Me.chkIris1_Enable.TabIndex = 11
        Me.chkIris1_Enable.Text = "Enable Iris Cloud on RTD1"
        Me.chkIris1_Enable.UseVisualStyleBackColor = True
        Me.chkIris1_Enable.Visible = False
        '
        'gboxConn1Settings
        '
        Me.gboxConn1Settings.BackgroundPanelImage = Nothing
        Me.gboxConn1Settings.Controls.Add(Me.lblConnection1_onConnectDesc)
        Me.gboxConn1Settings.Controls.Add(Me.txtRTD1_onConnectMessage)
        Me.gboxConn1Settings.Controls.Add(Me.lblConnection1)
        Me.gboxConn1Settings.Controls.Add(Me.lblConnection1Desc)
        Me.gboxConn1Settings.Controls.Add(Me.lstCOM1)
        Me.gboxConn1Settings.Controls.Add(Me.txtRTD1Connection)
        Me.gboxConn1Settings.DrawGroupBorder = True
        Me.gboxConn1Settings.Enabled = False
        Me.gboxConn1Settings.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gboxConn1Settings.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gboxConn1Settings.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gboxConn1Settings.Location = New System.Drawing.Point(6, 76)
        Me.gboxConn1Settings.Name = "gboxConn1Settings"
        Me.gboxConn1Settings.Size = New System.Drawing.Size(568, 115)
        Me.gboxConn1Settings.TabIndex = 16
        Me.gboxConn1Settings.TabStop = False
        Me.gboxConn1Settings.Text = "Settings"
        Me.gboxConn1Settings.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gboxConn1Settings.TextBorderColor = System.Drawing.Color.Black
        '
        'lblConnection1_onConnectDesc
        '
        Me.lblConnection1_onConnectDesc.AutoSize = True
        Me.lblConnection1_onConnectDesc.Location = New System.Drawing.Point(105, 69)
        Me.lblConnection1_onConnectDesc.Name = "lblConnection1_onConnectDesc"
        Me.lblConnection1_onConnectDesc.Size = New System.Drawing.Size(143, 14)
        Me.lblConnection1_onConnectDesc.TabIndex = 17
        Me.lblConnection1_onConnectDesc.Text = "onConnect Message (ASCII)"
        Me.lblConnection1_onConnectDesc.Visible = False
        '
        'txtRTD1_onConnectMessage
        '
        Me.txtRTD1_onConnectMessage.Location = New System.Drawing.Point(108, 86)
        Me.txtRTD1_onConnectMessage.Name = "txtRTD1_onConnectMessage"
        Me.txtRTD1_onConnectMessage.Size = New System.Drawing.Size(454, 20)
        Me.txtRTD1_onConnectMessage.TabIndex = 16
        Me.txtRTD1_onConnectMessage.Visible = False
        '
        'lblConnection1
        '
        Me.lblConnection1.AutoSize = True
        Me.lblConnection1.Location = New System.Drawing.Point(105, 11)
        Me.lblConnection1.Name = "lblConnection1"
        Me.lblConnection1.Size = New System.Drawing.Size(99, 14)
        Me.lblConnection1.TabIndex = 14
        Me.lblConnection1.Text = "Connection Method"
        '
        'lblConnection1Desc
        '
        Me.lblConnection1Desc.AutoSize = True
        Me.lblConnection1Desc.Location = New System.Drawing.Point(117, 50)
        Me.lblConnection1Desc.Name = "lblConnection1Desc"
        Me.lblConnection1Desc.Size = New System.Drawing.Size(16, 14)
        Me.lblConnection1Desc.TabIndex = 15
        Me.lblConnection1Desc.Text = "..."
        '
        'lstCOM1
        '
        Me.lstCOM1.FormattingEnabled = True
        Me.lstCOM1.ItemHeight = 14
        Me.lstCOM1.Location = New System.Drawing.Point(6, 32)
        Me.lstCOM1.Name = "lstCOM1"
        Me.lstCOM1.Size = New System.Drawing.Size(90, 74)
        Me.lstCOM1.TabIndex = 8
        '
        'txtRTD1Connection
        '
        Me.txtRTD1Connection.Location = New System.Drawing.Point(108, 27)
        Me.txtRTD1Connection.Name = "txtRTD1Connection"
        Me.txtRTD1Connection.Size = New System.Drawing.Size(454, 20)
        Me.txtRTD1Connection.TabIndex = 13
        '
        'lblCurrRTDDesc1
        '
        Me.lblCurrRTDDesc1.Location = New System.Drawing.Point(8, 49)
        Me.lblCurrRTDDesc1.Name = "lblCurrRTDDesc1"
        Me.lblCurrRTDDesc1.Size = New System.Drawing.Size(429, 21)
        Me.lblCurrRTDDesc1.TabIndex = 12
        Me.lblCurrRTDDesc1.Text = "Current Source = "
        '
        'btnLoadRTDLL1
        '
        Me.btnLoadRTDLL1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLoadRTDLL1.ForeColor = System.Drawing.Color.White
        Me.btnLoadRTDLL1.Location = New System.Drawing.Point(460, 13)
        Me.btnLoadRTDLL1.Name = "btnLoadRTDLL1"
        Me.btnLoadRTDLL1.Size = New System.Drawing.Size(105, 39)
        Me.btnLoadRTDLL1.TabIndex = 11
        Me.btnLoadRTDLL1.Text = "Load New Library"
        Me.btnLoadRTDLL1.UseVisualStyleBackColor = True
        '
        'chkEnableRTD1
        '
        Me.chkEnableRTD1.AutoSize = True
        Me.chkEnableRTD1.Location = New System.Drawing.Point(10, 19)
        Me.chkEnableRTD1.Name = "chkEnableRTD1"
        Me.chkEnableRTD1.Size = New System.Drawing.Size(167, 18)
        Me.chkEnableRTD1.TabIndex = 10
        Me.chkEnableRTD1.Text = "Enable RealTime Data Source"
        Me.chkEnableRTD1.UseVisualStyleBackColor = True
        '
        'gbox_StatCrew1
        '
        Me.gbox_StatCrew1.BackgroundPanelImage = Nothing
        Me.gbox_StatCrew1.Controls.Add(Me.rbtn_NOSource1)
        Me.gbox_StatCrew1.Controls.Add(Me.gbox_URL_Info1)
        Me.gbox_StatCrew1.Controls.Add(Me.rbtn_URLSource1)
        Me.gbox_StatCrew1.Controls.Add(Me.btnXPathCLR1)
        Me.gbox_StatCrew1.Controls.Add(Me.gbox_Map_Info1)
        Me.gbox_StatCrew1.Controls.Add(Me.rbtn_MapSource1)
        Me.gbox_StatCrew1.Controls.Add(Me.gbox_FTP_Info1)
        Me.gbox_StatCrew1.Controls.Add(Me.rbtn_FTPSource1)
        Me.gbox_StatCrew1.Controls.Add(Me.lblXpathDef_Desc1)
        Me.gbox_StatCrew1.Controls.Add(Me.lblXMLDelay_Desc1)
        Me.gbox_StatCrew1.Controls.Add(Me.btnXPathBrowse1)
        Me.gbox_StatCrew1.Controls.Add(Me.txtStaCrewRefresh1)
        Me.gbox_StatCrew1.Controls.Add(Me.lblSCRefsh_Desc1)
        Me.gbox_StatCrew1.Controls.Add(Me.txt_XPathDef1)
        Me.gbox_StatCrew1.DrawGroupBorder = True
        Me.gbox_StatCrew1.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_StatCrew1.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbox_StatCrew1.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_StatCrew1.Location = New System.Drawing.Point(7, 18)
        Me.gbox_StatCrew1.Name = "gbox_StatCrew1"
        Me.gbox_StatCrew1.Size = New System.Drawing.Size(585, 371)
        Me.gbox_StatCrew1.TabIndex = 7
        Me.gbox_StatCrew1.TabStop = False
        Me.gbox_StatCrew1.Text = "XML-JSON Connection #1"
        Me.gbox_StatCrew1.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_StatCrew1.TextBorderColor = System.Drawing.Color.Black
        '
        'rbtn_NOSource1
        '
        Me.rbtn_NOSource1.AutoSize = True
        Me.rbtn_NOSource1.Checked = False
        Me.rbtn_NOSource1.Location = New System.Drawing.Point(384, 81)
        Me.rbtn_NOSource1.Name = "rbtn_NOSource1"
        Me.rbtn_NOSource1.Size = New System.Drawing.Size(53, 18)
        Me.rbtn_NOSource1.TabIndex = 26
        Me.rbtn_NOSource1.TabStop = True
        Me.rbtn_NOSource1.Text = "NONE"
        Me.rbtn_NOSource1.UseVisualStyleBackColor = True
        '
        'gbox_URL_Info1
        '
        Me.gbox_URL_Info1.BackgroundPanelImage = Nothing
        Me.gbox_URL_Info1.Controls.Add(Me.txt_XMLURLPath1)
        Me.gbox_URL_Info1.Controls.Add(Me.btnXMLClr_URL1)
        Me.gbox_URL_Info1.Controls.Add(Me.lblURL_Desc1)
        Me.gbox_URL_Info1.DrawGroupBorder = True
        Me.gbox_URL_Info1.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_URL_Info1.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbox_URL_Info1.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_URL_Info1.Location = New System.Drawing.Point(399, 115)
        Me.gbox_URL_Info1.Name = "gbox_URL_Info1"
        Me.gbox_URL_Info1.Size = New System.Drawing.Size(110, 193)
        Me.gbox_URL_Info1.TabIndex = 25
        Me.gbox_URL_Info1.TabStop = False
        Me.gbox_URL_Info1.Text = "URL Connection Information"
        Me.gbox_URL_Info1.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_URL_Info1.TextBorderColor = System.Drawing.Color.Black
        Me.gbox_URL_Info1.Visible = False
        '
        'txt_XMLURLPath1
        '
        Me.txt_XMLURLPath1.BackColor = System.Drawing.Color.White
        Me.txt_XMLURLPath1.Location = New System.Drawing.Point(9, 40)
        Me.txt_XMLURLPath1.Name = "txt_XMLURLPath1"
        Me.txt_XMLURLPath1.Size = New System.Drawing.Size(527, 20)
        Me.txt_XMLURLPath1.TabIndex = 8
        '
        'btnXMLClr_URL1
        '
        Me.btnXMLClr_URL1.Location = New System.Drawing.Point(9, 66)
        Me.btnXMLClr_URL1.Name = "btnXMLClr_URL1"
        Me.btnXMLClr_URL1.Size = New System.Drawing.Size(75, 23)
        Me.btnXMLClr_URL1.TabIndex = 19
        Me.btnXMLClr_URL1.Text = "Clear"
        Me.btnXMLClr_URL1.UseVisualStyleBackColor = True
        '
        'lblURL_Desc1
        '
        Me.lblURL_Desc1.AutoSize = True
        Me.lblURL_Desc1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblURL_Desc1.Location = New System.Drawing.Point(6, 23)
        Me.lblURL_Desc1.Name = "lblURL_Desc1"
        Me.lblURL_Desc1.Size = New System.Drawing.Size(226, 14)
        Me.lblURL_Desc1.TabIndex = 18
        Me.lblURL_Desc1.Text = "URL to the XML file which is the data source."
        '
        'rbtn_URLSource1
        '
        Me.rbtn_URLSource1.AutoSize = True
        Me.rbtn_URLSource1.Location = New System.Drawing.Point(278, 80)
        Me.rbtn_URLSource1.Name = "rbtn_URLSource1"
        Me.rbtn_URLSource1.Size = New System.Drawing.Size(90, 18)
        Me.rbtn_URLSource1.TabIndex = 24
        Me.rbtn_URLSource1.Text = "Get from URL"
        Me.rbtn_URLSource1.UseVisualStyleBackColor = True
        '
        'btnXPathCLR1
        '
        Me.btnXPathCLR1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnXPathCLR1.ForeColor = System.Drawing.Color.White
        Me.btnXPathCLR1.Location = New System.Drawing.Point(524, 42)
        Me.btnXPathCLR1.Name = "btnXPathCLR1"
        Me.btnXPathCLR1.Size = New System.Drawing.Size(50, 23)
        Me.btnXPathCLR1.TabIndex = 23
        Me.btnXPathCLR1.Text = "Clear"
        Me.btnXPathCLR1.UseVisualStyleBackColor = True
        '
        'gbox_Map_Info1
        '
        Me.gbox_Map_Info1.BackgroundPanelImage = Nothing
        Me.gbox_Map_Info1.Controls.Add(Me.txt_XMLMapPath1)
        Me.gbox_Map_Info1.Controls.Add(Me.btnXMLClr1)
        Me.gbox_Map_Info1.Controls.Add(Me.lblXML_Desc1)
        Me.gbox_Map_Info1.Controls.Add(Me.btnXMLBrowse1)
        Me.gbox_Map_Info1.DrawGroupBorder = True
        Me.gbox_Map_Info1.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_Map_Info1.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbox_Map_Info1.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_Map_Info1.Location = New System.Drawing.Point(221, 115)
        Me.gbox_Map_Info1.Name = "gbox_Map_Info1"
        Me.gbox_Map_Info1.Size = New System.Drawing.Size(137, 193)
        Me.gbox_Map_Info1.TabIndex = 22
        Me.gbox_Map_Info1.TabStop = False
        Me.gbox_Map_Info1.Text = "Mapped Drive  Connection Information"
        Me.gbox_Map_Info1.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_Map_Info1.TextBorderColor = System.Drawing.Color.Black
        Me.gbox_Map_Info1.Visible = False
        '
        'txt_XMLMapPath1
        '
        Me.txt_XMLMapPath1.BackColor = System.Drawing.Color.White
        Me.txt_XMLMapPath1.Enabled = False
        Me.txt_XMLMapPath1.Location = New System.Drawing.Point(9, 40)
        Me.txt_XMLMapPath1.Name = "txt_XMLMapPath1"
        Me.txt_XMLMapPath1.Size = New System.Drawing.Size(526, 20)
        Me.txt_XMLMapPath1.TabIndex = 8
        '
        'btnXMLClr1
        '
        Me.btnXMLClr1.Location = New System.Drawing.Point(97, 66)
        Me.btnXMLClr1.Name = "btnXMLClr1"
        Me.btnXMLClr1.Size = New System.Drawing.Size(75, 23)
        Me.btnXMLClr1.TabIndex = 19
        Me.btnXMLClr1.Text = "Clear"
        Me.btnXMLClr1.UseVisualStyleBackColor = True
        '
        'lblXML_Desc1
        '
        Me.lblXML_Desc1.AutoSize = True
        Me.lblXML_Desc1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblXML_Desc1.Location = New System.Drawing.Point(6, 23)
        Me.lblXML_Desc1.Name = "lblXML_Desc1"
        Me.lblXML_Desc1.Size = New System.Drawing.Size(227, 14)
        Me.lblXML_Desc1.TabIndex = 18
        Me.lblXML_Desc1.Text = "Path to the XML file which is the data source."
        '
        'btnXMLBrowse1
        '
        Me.btnXMLBrowse1.Location = New System.Drawing.Point(9, 66)
        Me.btnXMLBrowse1.Name = "btnXMLBrowse1"
        Me.btnXMLBrowse1.Size = New System.Drawing.Size(75, 23)
        Me.btnXMLBrowse1.TabIndex = 9
        Me.btnXMLBrowse1.Text = "Browse..."
        Me.btnXMLBrowse1.UseVisualStyleBackColor = True
        '
        'rbtn_MapSource1
        '
        Me.rbtn_MapSource1.AutoSize = True
        Me.rbtn_MapSource1.Location = New System.Drawing.Point(126, 80)
        Me.rbtn_MapSource1.Name = "rbtn_MapSource1"
        Me.rbtn_MapSource1.Size = New System.Drawing.Size(136, 18)
        Me.rbtn_MapSource1.TabIndex = 21
        Me.rbtn_MapSource1.Text = "Get from Mapped Drive"
        Me.rbtn_MapSource1.UseVisualStyleBackColor = True
        '
        'gbox_FTP_Info1
        '
        Me.gbox_FTP_Info1.BackgroundPanelImage = Nothing
        Me.gbox_FTP_Info1.Controls.Add(Me.btnClrFTP1)
        Me.gbox_FTP_Info1.Controls.Add(Me.lstFTPTestResults1)
        Me.gbox_FTP_Info1.Controls.Add(Me.btnFTP_Test1)
        Me.gbox_FTP_Info1.Controls.Add(Me.txtFTP_Password1)
        Me.gbox_FTP_Info1.Controls.Add(Me.lblFTP_UnPs1)
        Me.gbox_FTP_Info1.Controls.Add(Me.txtFTP_Username1)
        Me.gbox_FTP_Info1.Controls.Add(Me.lblHost_Desc1)
        Me.gbox_FTP_Info1.Controls.Add(Me.txtFTP_HostName1)
        Me.gbox_FTP_Info1.DrawGroupBorder = True
        Me.gbox_FTP_Info1.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_FTP_Info1.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbox_FTP_Info1.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_FTP_Info1.Location = New System.Drawing.Point(6, 105)
        Me.gbox_FTP_Info1.Name = "gbox_FTP_Info1"
        Me.gbox_FTP_Info1.Size = New System.Drawing.Size(177, 193)
        Me.gbox_FTP_Info1.TabIndex = 20
        Me.gbox_FTP_Info1.TabStop = False
        Me.gbox_FTP_Info1.Text = "FTP Connection Information"
        Me.gbox_FTP_Info1.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_FTP_Info1.TextBorderColor = System.Drawing.Color.Black
        Me.gbox_FTP_Info1.Visible = False
        '
        'btnClrFTP1
        '
        Me.btnClrFTP1.ForeColor = System.Drawing.Color.White
        Me.btnClrFTP1.Location = New System.Drawing.Point(487, 40)
        Me.btnClrFTP1.Name = "btnClrFTP1"
        Me.btnClrFTP1.Size = New System.Drawing.Size(52, 23)
        Me.btnClrFTP1.TabIndex = 16
        Me.btnClrFTP1.Text = "Clear"
        Me.btnClrFTP1.UseVisualStyleBackColor = True
        '
        'lstFTPTestResults1
        '
        Me.lstFTPTestResults1.FormattingEnabled = True
        Me.lstFTPTestResults1.ItemHeight = 14
        Me.lstFTPTestResults1.Location = New System.Drawing.Point(9, 109)
        Me.lstFTPTestResults1.Name = "lstFTPTestResults1"
        Me.lstFTPTestResults1.Size = New System.Drawing.Size(530, 74)
        Me.lstFTPTestResults1.TabIndex = 15
        '
        'btnFTP_Test1
        '
        Me.btnFTP_Test1.ForeColor = System.Drawing.Color.White
        Me.btnFTP_Test1.Location = New System.Drawing.Point(487, 81)
        Me.btnFTP_Test1.Name = "btnFTP_Test1"
        Me.btnFTP_Test1.Size = New System.Drawing.Size(52, 23)
        Me.btnFTP_Test1.TabIndex = 14
        Me.btnFTP_Test1.Text = "Test"
        Me.btnFTP_Test1.UseVisualStyleBackColor = True
        '
        'txtFTP_Password1
        '
        Me.txtFTP_Password1.Location = New System.Drawing.Point(173, 83)
        Me.txtFTP_Password1.Name = "txtFTP_Password1"
        Me.txtFTP_Password1.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtFTP_Password1.Size = New System.Drawing.Size(145, 20)
        Me.txtFTP_Password1.TabIndex = 13
        '
        'lblFTP_UnPs1
        '
        Me.lblFTP_UnPs1.AutoSize = True
        Me.lblFTP_UnPs1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFTP_UnPs1.Location = New System.Drawing.Point(6, 66)
        Me.lblFTP_UnPs1.Name = "lblFTP_UnPs1"
        Me.lblFTP_UnPs1.Size = New System.Drawing.Size(258, 14)
        Me.lblFTP_UnPs1.TabIndex = 12
        Me.lblFTP_UnPs1.Text = "Username                                                   Password"
        '
        'txtFTP_Username1
        '
        Me.txtFTP_Username1.Location = New System.Drawing.Point(9, 83)
        Me.txtFTP_Username1.Name = "txtFTP_Username1"
        Me.txtFTP_Username1.Size = New System.Drawing.Size(158, 20)
        Me.txtFTP_Username1.TabIndex = 11
        '
        'lblHost_Desc1
        '
        Me.lblHost_Desc1.AutoSize = True
        Me.lblHost_Desc1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHost_Desc1.Location = New System.Drawing.Point(6, 23)
        Me.lblHost_Desc1.Name = "lblHost_Desc1"
        Me.lblHost_Desc1.Size = New System.Drawing.Size(239, 14)
        Me.lblHost_Desc1.TabIndex = 10
        Me.lblHost_Desc1.Text = "FTP Server HostName (i.e. 'ftpserver.example')"
        '
        'txtFTP_HostName1
        '
        Me.txtFTP_HostName1.Location = New System.Drawing.Point(9, 40)
        Me.txtFTP_HostName1.Name = "txtFTP_HostName1"
        Me.txtFTP_HostName1.Size = New System.Drawing.Size(460, 20)
        Me.txtFTP_HostName1.TabIndex = 9
        '
        'rbtn_FTPSource1
        '
        Me.rbtn_FTPSource1.AutoSize = True
        Me.rbtn_FTPSource1.Location = New System.Drawing.Point(22, 80)
        Me.rbtn_FTPSource1.Name = "rbtn_FTPSource1"
        Me.rbtn_FTPSource1.Size = New System.Drawing.Size(88, 18)
        Me.rbtn_FTPSource1.TabIndex = 19
        Me.rbtn_FTPSource1.Text = "Get from FTP"
        Me.rbtn_FTPSource1.UseVisualStyleBackColor = True
        '
        'lblXpathDef_Desc1
        '
        Me.lblXpathDef_Desc1.AutoSize = True
        Me.lblXpathDef_Desc1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblXpathDef_Desc1.Location = New System.Drawing.Point(6, 22)
        Me.lblXpathDef_Desc1.Name = "lblXpathDef_Desc1"
        Me.lblXpathDef_Desc1.Size = New System.Drawing.Size(386, 14)
        Me.lblXpathDef_Desc1.TabIndex = 16
        Me.lblXpathDef_Desc1.Text = "The .def file is used to translate the XML file to a usable format. It is required" & _
            "."
        '
        'lblXMLDelay_Desc1
        '
        Me.lblXMLDelay_Desc1.AutoSize = True
        Me.lblXMLDelay_Desc1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblXMLDelay_Desc1.Location = New System.Drawing.Point(44, 330)
        Me.lblXMLDelay_Desc1.Name = "lblXMLDelay_Desc1"
        Me.lblXMLDelay_Desc1.Size = New System.Drawing.Size(290, 14)
        Me.lblXMLDelay_Desc1.TabIndex = 18
        Me.lblXMLDelay_Desc1.Text = "Time delay between checking the source file for changes."
        '
        'btnXPathBrowse1
        '
        Me.btnXPathBrowse1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnXPathBrowse1.ForeColor = System.Drawing.Color.White
        Me.btnXPathBrowse1.Location = New System.Drawing.Point(472, 42)
        Me.btnXPathBrowse1.Name = "btnXPathBrowse1"
        Me.btnXPathBrowse1.Size = New System.Drawing.Size(50, 23)
        Me.btnXPathBrowse1.TabIndex = 15
        Me.btnXPathBrowse1.Text = "..."
        Me.btnXPathBrowse1.UseVisualStyleBackColor = True
        '
        'txtStaCrewRefresh1
        '
        Me.txtStaCrewRefresh1.Location = New System.Drawing.Point(9, 316)
        Me.txtStaCrewRefresh1.Name = "txtStaCrewRefresh1"
        Me.txtStaCrewRefresh1.Size = New System.Drawing.Size(32, 20)
        Me.txtStaCrewRefresh1.TabIndex = 12
        Me.txtStaCrewRefresh1.Text = "30"
        '
        'lblSCRefsh_Desc1
        '
        Me.lblSCRefsh_Desc1.AutoSize = True
        Me.lblSCRefsh_Desc1.Location = New System.Drawing.Point(44, 316)
        Me.lblSCRefsh_Desc1.Name = "lblSCRefsh_Desc1"
        Me.lblSCRefsh_Desc1.Size = New System.Drawing.Size(139, 14)
        Me.lblSCRefsh_Desc1.TabIndex = 13
        Me.lblSCRefsh_Desc1.Text = "Refresh Time (in Seconds) "
        '
        'txt_XPathDef1
        '
        Me.txt_XPathDef1.Enabled = False
        Me.txt_XPathDef1.Location = New System.Drawing.Point(6, 42)
        Me.txt_XPathDef1.Name = "txt_XPathDef1"
        Me.txt_XPathDef1.Size = New System.Drawing.Size(460, 20)
        Me.txt_XPathDef1.TabIndex = 14
        '
        'btnExit
        '
        Me.btnExit.BackgroundImage = My.Resources.Resources.Knob_Cancel
        Me.btnExit.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnExit.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.btnExit.FlatAppearance.BorderSize = 0
        Me.btnExit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnExit.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExit.ForeColor = System.Drawing.Color.White
        Me.btnExit.Location = New System.Drawing.Point(1150, 533)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(80, 35)
        Me.btnExit.TabIndex = 18
        Me.btnExit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.BackgroundImage = My.Resources.Resources.Knob_Valid_Green
        Me.btnSave.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnSave.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.btnSave.FlatAppearance.BorderSize = 0
        Me.btnSave.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnSave.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnSave.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.ForeColor = System.Drawing.Color.White
        Me.btnSave.Location = New System.Drawing.Point(1074, 533)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(80, 35)
        Me.btnSave.TabIndex = 19
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.AutoUpgradeEnabled = False
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        Me.OpenFileDialog1.InitialDirectory = """C:\"""
        Me.OpenFileDialog1.RestoreDirectory = True
        Me.OpenFileDialog1.ShowHelp = True
        '
        'gbox_extdata2
        '
        Me.gbox_extdata2.BackgroundPanelImage = Nothing
        Me.gbox_extdata2.Controls.Add(Me.chkIris2_Enable)
        Me.gbox_extdata2.Controls.Add(Me.gboxConn2Settings)
        Me.gbox_extdata2.Controls.Add(Me.lblCurrRTDDesc2)
        Me.gbox_extdata2.Controls.Add(Me.btnLoadRTDLL2)
        Me.gbox_extdata2.Controls.Add(Me.chkEnableRTD2)
        Me.gbox_extdata2.DrawGroupBorder = True
        Me.gbox_extdata2.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_extdata2.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbox_extdata2.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_extdata2.Location = New System.Drawing.Point(614, 15)
        Me.gbox_extdata2.Name = "gbox_extdata2"
        Me.gbox_extdata2.Size = New System.Drawing.Size(585, 223)
        Me.gbox_extdata2.TabIndex = 20
        Me.gbox_extdata2.TabStop = False
        Me.gbox_extdata2.Text = "RealTime Connection #2"
        Me.gbox_extdata2.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_extdata2.TextBorderColor = System.Drawing.Color.Black
        '
        'chkIris2_Enable
        '
        Me.chkIris2_Enable.AutoSize = True
        Me.chkIris2_Enable.Location = New System.Drawing.Point(9, 199)
        Me.chkIris2_Enable.Name = "chkIris2_Enable"
        Me.chkIris2_Enable.Size = New System.Drawing.Size(149, 18)
        Me.chkIris2_Enable.TabIndex = 17
        Me.chkIris2_Enable.Text = "Enable Iris Cloud on RTD2"
        Me.chkIris2_Enable.UseVisualStyleBackColor = True
        Me.chkIris2_Enable.Visible = False
        '
        'gboxConn2Settings
        '
        Me.gboxConn2Settings.BackgroundPanelImage = Nothing
        Me.gboxConn2Settings.Controls.Add(Me.lblConnection2_onConnectDesc)
        Me.gboxConn2Settings.Controls.Add(Me.txtRTD2_onConnectMessage)
        Me.gboxConn2Settings.Controls.Add(Me.lblConnection2Desc)
        Me.gboxConn2Settings.Controls.Add(Me.lblConnection2)
        Me.gboxConn2Settings.Controls.Add(Me.lstCOM2)
        Me.gboxConn2Settings.Controls.Add(Me.txtRTD2Connection)
        Me.gboxConn2Settings.DrawGroupBorder = True
        Me.gboxConn2Settings.Enabled = False
        Me.gboxConn2Settings.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gboxConn2Settings.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gboxConn2Settings.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gboxConn2Settings.Location = New System.Drawing.Point(6, 76)
        Me.gboxConn2Settings.Name = "gboxConn2Settings"
        Me.gboxConn2Settings.Size = New System.Drawing.Size(568, 115)
        Me.gboxConn2Settings.TabIndex = 16
        Me.gboxConn2Settings.TabStop = False
        Me.gboxConn2Settings.Text = "Settings"
        Me.gboxConn2Settings.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gboxConn2Settings.TextBorderColor = System.Drawing.Color.Black
        '
        'lblConnection2_onConnectDesc
        '
        Me.lblConnection2_onConnectDesc.AutoSize = True
        Me.lblConnection2_onConnectDesc.Location = New System.Drawing.Point(105, 69)
        Me.lblConnection2_onConnectDesc.Name = "lblConnection2_onConnectDesc"
        Me.lblConnection2_onConnectDesc.Size = New System.Drawing.Size(143, 14)
        Me.lblConnection2_onConnectDesc.TabIndex = 18
        Me.lblConnection2_onConnectDesc.Text = "onConnect Message (ASCII)"
        Me.lblConnection2_onConnectDesc.Visible = False
        '
        'txtRTD2_onConnectMessage
        '
        Me.txtRTD2_onConnectMessage.Location = New System.Drawing.Point(108, 86)
        Me.txtRTD2_onConnectMessage.Name = "txtRTD2_onConnectMessage"
        Me.txtRTD2_onConnectMessage.Size = New System.Drawing.Size(454, 20)
        Me.txtRTD2_onConnectMessage.TabIndex = 17
        Me.txtRTD2_onConnectMessage.Visible = False
        '
        'lblConnection2Desc
        '
        Me.lblConnection2Desc.AutoSize = True
        Me.lblConnection2Desc.Location = New System.Drawing.Point(117, 50)
        Me.lblConnection2Desc.Name = "lblConnection2Desc"
        Me.lblConnection2Desc.Size = New System.Drawing.Size(16, 14)
        Me.lblConnection2Desc.TabIndex = 15
        Me.lblConnection2Desc.Text = "..."
        '
        'lblConnection2
        '
        Me.lblConnection2.AutoSize = True
        Me.lblConnection2.Location = New System.Drawing.Point(105, 11)
        Me.lblConnection2.Name = "lblConnection2"
        Me.lblConnection2.Size = New System.Drawing.Size(99, 14)
        Me.lblConnection2.TabIndex = 14
        Me.lblConnection2.Text = "Connection Method"
        '
        'lstCOM2
        '
        Me.lstCOM2.FormattingEnabled = True
        Me.lstCOM2.ItemHeight = 14
        Me.lstCOM2.Location = New System.Drawing.Point(6, 32)
        Me.lstCOM2.Name = "lstCOM2"
        Me.lstCOM2.Size = New System.Drawing.Size(90, 74)
        Me.lstCOM2.TabIndex = 8
        '
        'txtRTD2Connection
        '
        Me.txtRTD2Connection.Location = New System.Drawing.Point(108, 27)
        Me.txtRTD2Connection.Name = "txtRTD2Connection"
        Me.txtRTD2Connection.Size = New System.Drawing.Size(454, 20)
        Me.txtRTD2Connection.TabIndex = 13
        '
        'lblCurrRTDDesc2
        '
        Me.lblCurrRTDDesc2.Location = New System.Drawing.Point(8, 49)
        Me.lblCurrRTDDesc2.Name = "lblCurrRTDDesc2"
        Me.lblCurrRTDDesc2.Size = New System.Drawing.Size(452, 21)
        Me.lblCurrRTDDesc2.TabIndex = 12
        Me.lblCurrRTDDesc2.Text = "Current Source = "
        '
        'btnLoadRTDLL2
        '
        Me.btnLoadRTDLL2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLoadRTDLL2.ForeColor = System.Drawing.Color.White
        Me.btnLoadRTDLL2.Location = New System.Drawing.Point(466, 13)
        Me.btnLoadRTDLL2.Name = "btnLoadRTDLL2"
        Me.btnLoadRTDLL2.Size = New System.Drawing.Size(105, 39)
        Me.btnLoadRTDLL2.TabIndex = 11
        Me.btnLoadRTDLL2.Text = "Load New Library"
        Me.btnLoadRTDLL2.UseVisualStyleBackColor = True
        '
        'chkEnableRTD2
        '
        Me.chkEnableRTD2.AutoSize = True
        Me.chkEnableRTD2.Location = New System.Drawing.Point(10, 19)
        Me.chkEnableRTD2.Name = "chkEnableRTD2"
        Me.chkEnableRTD2.Size = New System.Drawing.Size(167, 18)
        Me.chkEnableRTD2.TabIndex = 10
        Me.chkEnableRTD2.Text = "Enable RealTime Data Source"
        Me.chkEnableRTD2.UseVisualStyleBackColor = True
        '
        'gbox_StatCrew2
        '
        Me.gbox_StatCrew2.BackgroundPanelImage = Nothing
        Me.gbox_StatCrew2.Controls.Add(Me.rbtn_NOSource2)
        Me.gbox_StatCrew2.Controls.Add(Me.gbox_URL_Info2)
        Me.gbox_StatCrew2.Controls.Add(Me.rbtn_URLSource2)
        Me.gbox_StatCrew2.Controls.Add(Me.gbox_FTP_Info2)
        Me.gbox_StatCrew2.Controls.Add(Me.gbox_Map_Info2)
        Me.gbox_StatCrew2.Controls.Add(Me.btnXPathCLR2)
        Me.gbox_StatCrew2.Controls.Add(Me.rbtn_MapSource2)
        Me.gbox_StatCrew2.Controls.Add(Me.rbtn_FTPSource2)
        Me.gbox_StatCrew2.Controls.Add(Me.lblXpathDef_Desc2)
        Me.gbox_StatCrew2.Controls.Add(Me.lblXMLDelay_Desc2)
        Me.gbox_StatCrew2.Controls.Add(Me.btnXPathBrowse2)
        Me.gbox_StatCrew2.Controls.Add(Me.txtStaCrewRefresh2)
        Me.gbox_StatCrew2.Controls.Add(Me.lblSCRefsh_Desc2)
        Me.gbox_StatCrew2.Controls.Add(Me.txt_XPathDef2)
        Me.gbox_StatCrew2.DrawGroupBorder = True
        Me.gbox_StatCrew2.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_StatCrew2.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbox_StatCrew2.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_StatCrew2.Location = New System.Drawing.Point(608, 18)
        Me.gbox_StatCrew2.Name = "gbox_StatCrew2"
        Me.gbox_StatCrew2.Size = New System.Drawing.Size(585, 371)
        Me.gbox_StatCrew2.TabIndex = 27
        Me.gbox_StatCrew2.TabStop = False
        Me.gbox_StatCrew2.Text = "XML-JSON Connection #2"
        Me.gbox_StatCrew2.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_StatCrew2.TextBorderColor = System.Drawing.Color.Black
        '
        'rbtn_NOSource2
        '
        Me.rbtn_NOSource2.AutoSize = True
        Me.rbtn_NOSource2.Checked = False
        Me.rbtn_NOSource2.Location = New System.Drawing.Point(384, 81)
        Me.rbtn_NOSource2.Name = "rbtn_NOSource2"
        Me.rbtn_NOSource2.Size = New System.Drawing.Size(53, 18)
        Me.rbtn_NOSource2.TabIndex = 26
        Me.rbtn_NOSource2.TabStop = True
        Me.rbtn_NOSource2.Text = "NONE"
        Me.rbtn_NOSource2.UseVisualStyleBackColor = True
        '
        'gbox_URL_Info2
        '
        Me.gbox_URL_Info2.BackgroundPanelImage = Nothing
        Me.gbox_URL_Info2.Controls.Add(Me.txt_XMLURLPath2)
        Me.gbox_URL_Info2.Controls.Add(Me.btnXMLClr_URL2)
        Me.gbox_URL_Info2.Controls.Add(Me.lblURL_Desc2)
        Me.gbox_URL_Info2.DrawGroupBorder = True
        Me.gbox_URL_Info2.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_URL_Info2.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbox_URL_Info2.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_URL_Info2.Location = New System.Drawing.Point(257, 101)
        Me.gbox_URL_Info2.Name = "gbox_URL_Info2"
        Me.gbox_URL_Info2.Size = New System.Drawing.Size(166, 187)
        Me.gbox_URL_Info2.TabIndex = 25
        Me.gbox_URL_Info2.TabStop = False
        Me.gbox_URL_Info2.Text = "URL Connection Information"
        Me.gbox_URL_Info2.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_URL_Info2.TextBorderColor = System.Drawing.Color.Black
        Me.gbox_URL_Info2.Visible = False
        '
        'txt_XMLURLPath2
        '
        Me.txt_XMLURLPath2.BackColor = System.Drawing.Color.White
        Me.txt_XMLURLPath2.Location = New System.Drawing.Point(9, 40)
        Me.txt_XMLURLPath2.Name = "txt_XMLURLPath2"
        Me.txt_XMLURLPath2.Size = New System.Drawing.Size(522, 20)
        Me.txt_XMLURLPath2.TabIndex = 8
        '
        'btnXMLClr_URL2
        '
        Me.btnXMLClr_URL2.Location = New System.Drawing.Point(9, 66)
        Me.btnXMLClr_URL2.Name = "btnXMLClr_URL2"
        Me.btnXMLClr_URL2.Size = New System.Drawing.Size(75, 23)
        Me.btnXMLClr_URL2.TabIndex = 19
        Me.btnXMLClr_URL2.Text = "Clear"
        Me.btnXMLClr_URL2.UseVisualStyleBackColor = True
        '
        'lblURL_Desc2
        '
        Me.lblURL_Desc2.AutoSize = True
        Me.lblURL_Desc2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblURL_Desc2.Location = New System.Drawing.Point(6, 23)
        Me.lblURL_Desc2.Name = "lblURL_Desc2"
        Me.lblURL_Desc2.Size = New System.Drawing.Size(226, 14)
        Me.lblURL_Desc2.TabIndex = 18
        Me.lblURL_Desc2.Text = "URL to the XML file which is the data source."
        '
        'rbtn_URLSource2
        '
        Me.rbtn_URLSource2.AutoSize = True
        Me.rbtn_URLSource2.Location = New System.Drawing.Point(278, 80)
        Me.rbtn_URLSource2.Name = "rbtn_URLSource2"
        Me.rbtn_URLSource2.Size = New System.Drawing.Size(90, 18)
        Me.rbtn_URLSource2.TabIndex = 24
        Me.rbtn_URLSource2.Text = "Get from URL"
        Me.rbtn_URLSource2.UseVisualStyleBackColor = True
        '
        'gbox_FTP_Info2
        '
        Me.gbox_FTP_Info2.BackgroundPanelImage = Nothing
        Me.gbox_FTP_Info2.Controls.Add(Me.btnClrFTP2)
        Me.gbox_FTP_Info2.Controls.Add(Me.lstFTPTestResults2)
        Me.gbox_FTP_Info2.Controls.Add(Me.btnFTP_Test2)
        Me.gbox_FTP_Info2.Controls.Add(Me.txtFTP_Password2)
        Me.gbox_FTP_Info2.Controls.Add(Me.lblFTP_UnPs2)
        Me.gbox_FTP_Info2.Controls.Add(Me.txtFTP_Username2)
        Me.gbox_FTP_Info2.Controls.Add(Me.lblHost_Desc2)
        Me.gbox_FTP_Info2.Controls.Add(Me.txtFTP_HostName2)
        Me.gbox_FTP_Info2.DrawGroupBorder = True
        Me.gbox_FTP_Info2.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_FTP_Info2.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbox_FTP_Info2.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_FTP_Info2.Location = New System.Drawing.Point(6, 105)
        Me.gbox_FTP_Info2.Name = "gbox_FTP_Info2"
        Me.gbox_FTP_Info2.Size = New System.Drawing.Size(99, 183)
        Me.gbox_FTP_Info2.TabIndex = 20
        Me.gbox_FTP_Info2.TabStop = False
        Me.gbox_FTP_Info2.Text = "FTP Connection Information"
        Me.gbox_FTP_Info2.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_FTP_Info2.TextBorderColor = System.Drawing.Color.Black
        Me.gbox_FTP_Info2.Visible = False
        '
        'btnClrFTP2
        '
        Me.btnClrFTP2.ForeColor = System.Drawing.Color.White
        Me.btnClrFTP2.Location = New System.Drawing.Point(487, 40)
        Me.btnClrFTP2.Name = "btnClrFTP2"
        Me.btnClrFTP2.Size = New System.Drawing.Size(52, 23)
        Me.btnClrFTP2.TabIndex = 16
        Me.btnClrFTP2.Text = "Clear"
        Me.btnClrFTP2.UseVisualStyleBackColor = True
        '
        'lstFTPTestResults2
        '
        Me.lstFTPTestResults2.FormattingEnabled = True
        Me.lstFTPTestResults2.ItemHeight = 14
        Me.lstFTPTestResults2.Location = New System.Drawing.Point(9, 109)
        Me.lstFTPTestResults2.Name = "lstFTPTestResults2"
        Me.lstFTPTestResults2.Size = New System.Drawing.Size(460, 74)
        Me.lstFTPTestResults2.TabIndex = 15
        '
        'btnFTP_Test2
        '
        Me.btnFTP_Test2.ForeColor = System.Drawing.Color.White
        Me.btnFTP_Test2.Location = New System.Drawing.Point(487, 81)
        Me.btnFTP_Test2.Name = "btnFTP_Test2"
        Me.btnFTP_Test2.Size = New System.Drawing.Size(52, 23)
        Me.btnFTP_Test2.TabIndex = 14
        Me.btnFTP_Test2.Text = "Test"
        Me.btnFTP_Test2.UseVisualStyleBackColor = True
        '
        'txtFTP_Password2
        '
        Me.txtFTP_Password2.Location = New System.Drawing.Point(173, 83)
        Me.txtFTP_Password2.Name = "txtFTP_Password2"
        Me.txtFTP_Password2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtFTP_Password2.Size = New System.Drawing.Size(145, 20)
        Me.txtFTP_Password2.TabIndex = 13
        '
        'lblFTP_UnPs2
        '
        Me.lblFTP_UnPs2.AutoSize = True
        Me.lblFTP_UnPs2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFTP_UnPs2.Location = New System.Drawing.Point(6, 66)
        Me.lblFTP_UnPs2.Name = "lblFTP_UnPs2"
        Me.lblFTP_UnPs2.Size = New System.Drawing.Size(258, 14)
        Me.lblFTP_UnPs2.TabIndex = 12
        Me.lblFTP_UnPs2.Text = "Username                                                   Password"
        '
        'txtFTP_Username2
        '
        Me.txtFTP_Username2.Location = New System.Drawing.Point(9, 83)
        Me.txtFTP_Username2.Name = "txtFTP_Username2"
        Me.txtFTP_Username2.Size = New System.Drawing.Size(158, 20)
        Me.txtFTP_Username2.TabIndex = 11
        '
        'lblHost_Desc2
        '
        Me.lblHost_Desc2.AutoSize = True
        Me.lblHost_Desc2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHost_Desc2.Location = New System.Drawing.Point(6, 23)
        Me.lblHost_Desc2.Name = "lblHost_Desc2"
        Me.lblHost_Desc2.Size = New System.Drawing.Size(239, 14)
        Me.lblHost_Desc2.TabIndex = 10
        Me.lblHost_Desc2.Text = "FTP Server HostName (i.e. 'ftpserver.example')"
        '
        'txtFTP_HostName2
        '
        Me.txtFTP_HostName2.Location = New System.Drawing.Point(9, 40)
        Me.txtFTP_HostName2.Name = "txtFTP_HostName2"
        Me.txtFTP_HostName2.Size = New System.Drawing.Size(460, 20)
        Me.txtFTP_HostName2.TabIndex = 9
        '
        'gbox_Map_Info2
        '
        Me.gbox_Map_Info2.BackgroundPanelImage = Nothing
        Me.gbox_Map_Info2.Controls.Add(Me.txt_XMLMapPath2)
        Me.gbox_Map_Info2.Controls.Add(Me.btnXMLClr2)
        Me.gbox_Map_Info2.Controls.Add(Me.lblXML_Desc2)
        Me.gbox_Map_Info2.Controls.Add(Me.btnXMLBrowse2)
        Me.gbox_Map_Info2.DrawGroupBorder = True
        Me.gbox_Map_Info2.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_Map_Info2.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbox_Map_Info2.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_Map_Info2.Location = New System.Drawing.Point(140, 101)
        Me.gbox_Map_Info2.Name = "gbox_Map_Info2"
        Me.gbox_Map_Info2.Size = New System.Drawing.Size(89, 187)
        Me.gbox_Map_Info2.TabIndex = 22
        Me.gbox_Map_Info2.TabStop = False
        Me.gbox_Map_Info2.Text = "Mapped Drive  Connection Information"
        Me.gbox_Map_Info2.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_Map_Info2.TextBorderColor = System.Drawing.Color.Black
        Me.gbox_Map_Info2.Visible = False
        '
        'txt_XMLMapPath2
        '
        Me.txt_XMLMapPath2.BackColor = System.Drawing.Color.White
        Me.txt_XMLMapPath2.Enabled = False
        Me.txt_XMLMapPath2.Location = New System.Drawing.Point(9, 40)
        Me.txt_XMLMapPath2.Name = "txt_XMLMapPath2"
        Me.txt_XMLMapPath2.Size = New System.Drawing.Size(517, 20)
        Me.txt_XMLMapPath2.TabIndex = 8
        '
        'btnXMLClr2
        '
        Me.btnXMLClr2.Location = New System.Drawing.Point(91, 62)
        Me.btnXMLClr2.Name = "btnXMLClr2"
        Me.btnXMLClr2.Size = New System.Drawing.Size(75, 23)
        Me.btnXMLClr2.TabIndex = 19
        Me.btnXMLClr2.Text = "Clear"
        Me.btnXMLClr2.UseVisualStyleBackColor = True
        '
        'lblXML_Desc2
        '
        Me.lblXML_Desc2.AutoSize = True
        Me.lblXML_Desc2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblXML_Desc2.Location = New System.Drawing.Point(6, 23)
        Me.lblXML_Desc2.Name = "lblXML_Desc2"
        Me.lblXML_Desc2.Size = New System.Drawing.Size(227, 14)
        Me.lblXML_Desc2.TabIndex = 18
        Me.lblXML_Desc2.Text = "Path to the XML file which is the data source."
        '
        'btnXMLBrowse2
        '
        Me.btnXMLBrowse2.Location = New System.Drawing.Point(9, 62)
        Me.btnXMLBrowse2.Name = "btnXMLBrowse2"
        Me.btnXMLBrowse2.Size = New System.Drawing.Size(75, 23)
        Me.btnXMLBrowse2.TabIndex = 9
        Me.btnXMLBrowse2.Text = "Browse..."
        Me.btnXMLBrowse2.UseVisualStyleBackColor = True
        '
        'btnXPathCLR2
        '
        Me.btnXPathCLR2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnXPathCLR2.ForeColor = System.Drawing.Color.White
        Me.btnXPathCLR2.Location = New System.Drawing.Point(520, 39)
        Me.btnXPathCLR2.Name = "btnXPathCLR2"
        Me.btnXPathCLR2.Size = New System.Drawing.Size(50, 23)
        Me.btnXPathCLR2.TabIndex = 23
        Me.btnXPathCLR2.Text = "Clear"
        Me.btnXPathCLR2.UseVisualStyleBackColor = True
        '
        'rbtn_MapSource2
        '
        Me.rbtn_MapSource2.AutoSize = True
        Me.rbtn_MapSource2.Location = New System.Drawing.Point(126, 80)
        Me.rbtn_MapSource2.Name = "rbtn_MapSource2"
        Me.rbtn_MapSource2.Size = New System.Drawing.Size(136, 18)
        Me.rbtn_MapSource2.TabIndex = 21
        Me.rbtn_MapSource2.Text = "Get from Mapped Drive"
        Me.rbtn_MapSource2.UseVisualStyleBackColor = True
        '
        'rbtn_FTPSource2
        '
        Me.rbtn_FTPSource2.AutoSize = True
        Me.rbtn_FTPSource2.Location = New System.Drawing.Point(22, 80)
        Me.rbtn_FTPSource2.Name = "rbtn_FTPSource2"
        Me.rbtn_FTPSource2.Size = New System.Drawing.Size(88, 18)
        Me.rbtn_FTPSource2.TabIndex = 19
        Me.rbtn_FTPSource2.Text = "Get from FTP"
        Me.rbtn_FTPSource2.UseVisualStyleBackColor = True
        '
        'lblXpathDef_Desc2
        '
        Me.lblXpathDef_Desc2.AutoSize = True
        Me.lblXpathDef_Desc2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblXpathDef_Desc2.Location = New System.Drawing.Point(6, 22)
        Me.lblXpathDef_Desc2.Name = "lblXpathDef_Desc2"
        Me.lblXpathDef_Desc2.Size = New System.Drawing.Size(386, 14)
        Me.lblXpathDef_Desc2.TabIndex = 16
        Me.lblXpathDef_Desc2.Text = "The .def file is used to translate the XML file to a usable format. It is required" & _
            "."
        '
        'lblXMLDelay_Desc2
        '
        Me.lblXMLDelay_Desc2.AutoSize = True
        Me.lblXMLDelay_Desc2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblXMLDelay_Desc2.Location = New System.Drawing.Point(44, 330)
        Me.lblXMLDelay_Desc2.Name = "lblXMLDelay_Desc2"
        Me.lblXMLDelay_Desc2.Size = New System.Drawing.Size(290, 14)
        Me.lblXMLDelay_Desc2.TabIndex = 18
        Me.lblXMLDelay_Desc2.Text = "Time delay between checking the source file for changes."
        '
        'btnXPathBrowse2
        '
        Me.btnXPathBrowse2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnXPathBrowse2.ForeColor = System.Drawing.Color.White
        Me.btnXPathBrowse2.Location = New System.Drawing.Point(467, 39)
        Me.btnXPathBrowse2.Name = "btnXPathBrowse2"
        Me.btnXPathBrowse2.Size = New System.Drawing.Size(50, 23)
        Me.btnXPathBrowse2.TabIndex = 15
        Me.btnXPathBrowse2.Text = "..."
        Me.btnXPathBrowse2.UseVisualStyleBackColor = True
        '
        'txtStaCrewRefresh2
        '
        Me.txtStaCrewRefresh2.Location = New System.Drawing.Point(9, 316)
        Me.txtStaCrewRefresh2.Name = "txtStaCrewRefresh2"
        Me.txtStaCrewRefresh2.Size = New System.Drawing.Size(32, 20)
        Me.txtStaCrewRefresh2.TabIndex = 12
        Me.txtStaCrewRefresh2.Text = "30"
        '
        'lblSCRefsh_Desc2
        '
        Me.lblSCRefsh_Desc2.AutoSize = True
        Me.lblSCRefsh_Desc2.Location = New System.Drawing.Point(44, 316)
        Me.lblSCRefsh_Desc2.Name = "lblSCRefsh_Desc2"
        Me.lblSCRefsh_Desc2.Size = New System.Drawing.Size(136, 14)
        Me.lblSCRefsh_Desc2.TabIndex = 13
        Me.lblSCRefsh_Desc2.Text = "Refresh Time (in Seconds)"
        '
        'txt_XPathDef2
        '
        Me.txt_XPathDef2.Enabled = False
        Me.txt_XPathDef2.Location = New System.Drawing.Point(6, 39)
        Me.txt_XPathDef2.Name = "txt_XPathDef2"
        Me.txt_XPathDef2.Size = New System.Drawing.Size(455, 20)
        Me.txt_XPathDef2.TabIndex = 14
        '
        'tabDataSettings
        '
        Me.tabDataSettings.Controls.Add(Me.tab_RTD)
        Me.tabDataSettings.Controls.Add(Me.tab_XML)
        Me.tabDataSettings.Location = New System.Drawing.Point(12, 12)
        Me.tabDataSettings.Name = "tabDataSettings"
        Me.tabDataSettings.SelectedIndex = 0
        Me.tabDataSettings.Size = New System.Drawing.Size(1218, 515)
        Me.tabDataSettings.TabIndex = 28
        '
        'tab_RTD
        '
        Me.tab_RTD.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tab_RTD.Controls.Add(Me.gbox_extdata4)
        Me.tab_RTD.Controls.Add(Me.gbox_extdata3)
        Me.tab_RTD.Controls.Add(Me.gbox_extdata1)
        Me.tab_RTD.Controls.Add(Me.gbox_extdata2)
        Me.tab_RTD.Location = New System.Drawing.Point(4, 23)
        Me.tab_RTD.Name = "tab_RTD"
        Me.tab_RTD.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_RTD.Size = New System.Drawing.Size(1210, 488)
        Me.tab_RTD.TabIndex = 0
        Me.tab_RTD.Text = "Realtime Data Connections"
        '
        'gbox_extdata4
        '
        Me.gbox_extdata4.BackgroundPanelImage = Nothing
        Me.gbox_extdata4.Controls.Add(Me.chkIris4_Enable)
        Me.gbox_extdata4.Controls.Add(Me.gboxConn4Settings)
        Me.gbox_extdata4.Controls.Add(Me.lblCurrRTDDesc4)
        Me.gbox_extdata4.Controls.Add(Me.btnLoadRTDLL4)
        Me.gbox_extdata4.Controls.Add(Me.chkEnableRTD4)
        Me.gbox_extdata4.DrawGroupBorder = True
        Me.gbox_extdata4.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_extdata4.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbox_extdata4.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_extdata4.Location = New System.Drawing.Point(614, 253)
        Me.gbox_extdata4.Name = "gbox_extdata4"
        Me.gbox_extdata4.Size = New System.Drawing.Size(585, 223)
        Me.gbox_extdata4.TabIndex = 22
        Me.gbox_extdata4.TabStop = False
        Me.gbox_extdata4.Text = "RealTime Connection #4"
        Me.gbox_extdata4.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_extdata4.TextBorderColor = System.Drawing.Color.Black
        '
        'chkIris4_Enable
        '
        Me.chkIris4_Enable.AutoSize = True
        Me.chkIris4_Enable.Location = New System.Drawing.Point(9, 199)
        Me.chkIris4_Enable.Name = "chkIris4_Enable"
        Me.chkIris4_Enable.Size = New System.Drawing.Size(149, 18)
        Me.chkIris4_Enable.TabIndex = 17
        Me.chkIris4_Enable.Text = "Enable Iris Cloud on RTD4"
        Me.chkIris4_Enable.UseVisualStyleBackColor = True
        Me.chkIris4_Enable.Visible = False
        '
        'gboxConn4Settings
        '
        Me.gboxConn4Settings.BackgroundPanelImage = Nothing
        Me.gboxConn4Settings.Controls.Add(Me.lblConnection4_onConnectDesc)
        Me.gboxConn4Settings.Controls.Add(Me.txtRTD4_onConnectMessage)
        Me.gboxConn4Settings.Controls.Add(Me.lblConnection4Desc)
        Me.gboxConn4Settings.Controls.Add(Me.lblConnection4)
        Me.gboxConn4Settings.Controls.Add(Me.lstCOM4)
        Me.gboxConn4Settings.Controls.Add(Me.txtRTD4Connection)
        Me.gboxConn4Settings.DrawGroupBorder = True
        Me.gboxConn4Settings.Enabled = False
        Me.gboxConn4Settings.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gboxConn4Settings.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gboxConn4Settings.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gboxConn4Settings.Location = New System.Drawing.Point(6, 76)
        Me.gboxConn4Settings.Name = "gboxConn4Settings"
        Me.gboxConn4Settings.Size = New System.Drawing.Size(568, 115)
        Me.gboxConn4Settings.TabIndex = 16
        Me.gboxConn4Settings.TabStop = False
        Me.gboxConn4Settings.Text = "Settings"
        Me.gboxConn4Settings.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gboxConn4Settings.TextBorderColor = System.Drawing.Color.Black
        '
        'lblConnection4_onConnectDesc
        '
        Me.lblConnection4_onConnectDesc.AutoSize = True
        Me.lblConnection4_onConnectDesc.Location = New System.Drawing.Point(105, 69)
        Me.lblConnection4_onConnectDesc.Name = "lblConnection4_onConnectDesc"
        Me.lblConnection4_onConnectDesc.Size = New System.Drawing.Size(143, 14)
        Me.lblConnection4_onConnectDesc.TabIndex = 18
        Me.lblConnection4_onConnectDesc.Text = "onConnect Message (ASCII)"
        Me.lblConnection4_onConnectDesc.Visible = False
        '
        'txtRTD4_onConnectMessage
        '
        Me.txtRTD4_onConnectMessage.Location = New System.Drawing.Point(108, 86)
        Me.txtRTD4_onConnectMessage.Name = "txtRTD4_onConnectMessage"
        Me.txtRTD4_onConnectMessage.Size = New System.Drawing.Size(454, 20)
        Me.txtRTD4_onConnectMessage.TabIndex = 17
        Me.txtRTD4_onConnectMessage.Visible = False
        '
        'lblConnection4Desc
        '
        Me.lblConnection4Desc.AutoSize = True
        Me.lblConnection4Desc.Location = New System.Drawing.Point(117, 50)
        Me.lblConnection4Desc.Name = "lblConnection4Desc"
        Me.lblConnection4Desc.Size = New System.Drawing.Size(16, 14)
        Me.lblConnection4Desc.TabIndex = 15
        Me.lblConnection4Desc.Text = "..."
        '
        'lblConnection4
        '
        Me.lblConnection4.AutoSize = True
        Me.lblConnection4.Location = New System.Drawing.Point(105, 11)
        Me.lblConnection4.Name = "lblConnection4"
        Me.lblConnection4.Size = New System.Drawing.Size(99, 14)
        Me.lblConnection4.TabIndex = 14
        Me.lblConnection4.Text = "Connection Method"
        '
        'lstCOM4
        '
        Me.lstCOM4.FormattingEnabled = True
        Me.lstCOM4.ItemHeight = 14
        Me.lstCOM4.Location = New System.Drawing.Point(6, 32)
        Me.lstCOM4.Name = "lstCOM4"
        Me.lstCOM4.Size = New System.Drawing.Size(90, 74)
        Me.lstCOM4.TabIndex = 8
        '
        'txtRTD4Connection
        '
        Me.txtRTD4Connection.Location = New System.Drawing.Point(108, 27)
        Me.txtRTD4Connection.Name = "txtRTD4Connection"
        Me.txtRTD4Connection.Size = New System.Drawing.Size(454, 20)
        Me.txtRTD4Connection.TabIndex = 13
        '
        'lblCurrRTDDesc4
        '
        Me.lblCurrRTDDesc4.Location = New System.Drawing.Point(8, 49)
        Me.lblCurrRTDDesc4.Name = "lblCurrRTDDesc4"
        Me.lblCurrRTDDesc4.Size = New System.Drawing.Size(452, 21)
        Me.lblCurrRTDDesc4.TabIndex = 12
        Me.lblCurrRTDDesc4.Text = "Current Source = "
        '
        'btnLoadRTDLL4
        '
        Me.btnLoadRTDLL4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLoadRTDLL4.ForeColor = System.Drawing.Color.White
        Me.btnLoadRTDLL4.Location = New System.Drawing.Point(466, 13)
        Me.btnLoadRTDLL4.Name = "btnLoadRTDLL4"
        Me.btnLoadRTDLL4.Size = New System.Drawing.Size(105, 39)
        Me.btnLoadRTDLL4.TabIndex = 11
        Me.btnLoadRTDLL4.Text = "Load New Library"
        Me.btnLoadRTDLL4.UseVisualStyleBackColor = True
        '
        'chkEnableRTD4
        '
        Me.chkEnableRTD4.AutoSize = True
        Me.chkEnableRTD4.Location = New System.Drawing.Point(10, 19)
        Me.chkEnableRTD4.Name = "chkEnableRTD4"
        Me.chkEnableRTD4.Size = New System.Drawing.Size(167, 18)
        Me.chkEnableRTD4.TabIndex = 10
        Me.chkEnableRTD4.Text = "Enable RealTime Data Source"
        Me.chkEnableRTD4.UseVisualStyleBackColor = True
        '
        'gbox_extdata3
        '
        Me.gbox_extdata3.BackgroundPanelImage = Nothing
        Me.gbox_extdata3.Controls.Add(Me.chkIris3_Enable)
        Me.gbox_extdata3.Controls.Add(Me.gboxConn3Settings)
        Me.gbox_extdata3.Controls.Add(Me.lblCurrRTDDesc3)
        Me.gbox_extdata3.Controls.Add(Me.btnLoadRTDLL3)
        Me.gbox_extdata3.Controls.Add(Me.chkEnableRTD3)
        Me.gbox_extdata3.DrawGroupBorder = True
        Me.gbox_extdata3.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_extdata3.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbox_extdata3.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_extdata3.Location = New System.Drawing.Point(3, 253)
        Me.gbox_extdata3.Name = "gbox_extdata3"
        Me.gbox_extdata3.Size = New System.Drawing.Size(585, 223)
        Me.gbox_extdata3.TabIndex = 21
        Me.gbox_extdata3.TabStop = False
        Me.gbox_extdata3.Text = "RealTime Connection #3"
        Me.gbox_extdata3.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_extdata3.TextBorderColor = System.Drawing.Color.Black
        '
        'chkIris3_Enable
        '
        Me.chkIris3_Enable.AutoSize = True
        Me.chkIris3_Enable.Location = New System.Drawing.Point(9, 199)
        Me.chkIris3_Enable.Name = "chkIris3_Enable"
        Me.chkIris3_Enable.Size = New System.Drawing.Size(149, 18)
        Me.chkIris3_Enable.TabIndex = 17
        Me.chkIris3_Enable.Text = "Enable Iris Cloud on RTD3"
        Me.chkIris3_Enable.UseVisualStyleBackColor = True
        Me.chkIris3_Enable.Visible = False
        '
        'gboxConn3Settings
        '
        Me.gboxConn3Settings.BackgroundPanelImage = Nothing
        Me.gboxConn3Settings.Controls.Add(Me.lblConnection3_onConnectDesc)
        Me.gboxConn3Settings.Controls.Add(Me.txtRTD3_onConnectMessage)
        Me.gboxConn3Settings.Controls.Add(Me.lblConnection3Desc)
        Me.gboxConn3Settings.Controls.Add(Me.lblConnection3)
        Me.gboxConn3Settings.Controls.Add(Me.lstCOM3)
        Me.gboxConn3Settings.Controls.Add(Me.txtRTD3Connection)
        Me.gboxConn3Settings.DrawGroupBorder = True
        Me.gboxConn3Settings.Enabled = False
        Me.gboxConn3Settings.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gboxConn3Settings.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gboxConn3Settings.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gboxConn3Settings.Location = New System.Drawing.Point(6, 76)
        Me.gboxConn3Settings.Name = "gboxConn3Settings"
        Me.gboxConn3Settings.Size = New System.Drawing.Size(568, 115)
        Me.gboxConn3Settings.TabIndex = 16
        Me.gboxConn3Settings.TabStop = False
        Me.gboxConn3Settings.Text = "Settings"
        Me.gboxConn3Settings.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gboxConn3Settings.TextBorderColor = System.Drawing.Color.Black
        '
        'lblConnection3_onConnectDesc
        '
        Me.lblConnection3_onConnectDesc.AutoSize = True
        Me.lblConnection3_onConnectDesc.Location = New System.Drawing.Point(105, 69)
        Me.lblConnection3_onConnectDesc.Name = "lblConnection3_onConnectDesc"
        Me.lblConnection3_onConnectDesc.Size = New System.Drawing.Size(143, 14)
        Me.lblConnection3_onConnectDesc.TabIndex = 18
        Me.lblConnection3_onConnectDesc.Text = "onConnect Message (ASCII)"
        Me.lblConnection3_onConnectDesc.Visible = False
        '
        'txtRTD3_onConnectMessage
        '
        Me.txtRTD3_onConnectMessage.Location = New System.Drawing.Point(108, 86)
        Me.txtRTD3_onConnectMessage.Name = "txtRTD3_onConnectMessage"
        Me.txtRTD3_onConnectMessage.Size = New System.Drawing.Size(454, 20)
        Me.txtRTD3_onConnectMessage.TabIndex = 17
        Me.txtRTD3_onConnectMessage.Visible = False
        '
        'lblConnection3Desc
        '
        Me.lblConnection3Desc.AutoSize = True
        Me.lblConnection3Desc.Location = New System.Drawing.Point(117, 50)
        Me.lblConnection3Desc.Name = "lblConnection3Desc"
        Me.lblConnection3Desc.Size = New System.Drawing.Size(16, 14)
        Me.lblConnection3Desc.TabIndex = 15
        Me.lblConnection3Desc.Text = "..."
        '
        'lblConnection3
        '
        Me.lblConnection3.AutoSize = True
        Me.lblConnection3.Location = New System.Drawing.Point(105, 11)
        Me.lblConnection3.Name = "lblConnection3"
        Me.lblConnection3.Size = New System.Drawing.Size(99, 14)
        Me.lblConnection3.TabIndex = 14
        Me.lblConnection3.Text = "Connection Method"
        '
        'lstCOM3
        '
        Me.lstCOM3.FormattingEnabled = True
        Me.lstCOM3.ItemHeight = 14
        Me.lstCOM3.Location = New System.Drawing.Point(6, 32)
        Me.lstCOM3.Name = "lstCOM3"
        Me.lstCOM3.Size = New System.Drawing.Size(90, 74)
        Me.lstCOM3.TabIndex = 8
        '
        'txtRTD3Connection
        '
        Me.txtRTD3Connection.Location = New System.Drawing.Point(108, 27)
        Me.txtRTD3Connection.Name = "txtRTD3Connection"
        Me.txtRTD3Connection.Size = New System.Drawing.Size(454, 20)
        Me.txtRTD3Connection.TabIndex = 13
        '
        'lblCurrRTDDesc3
        '
        Me.lblCurrRTDDesc3.Location = New System.Drawing.Point(8, 49)
        Me.lblCurrRTDDesc3.Name = "lblCurrRTDDesc3"
        Me.lblCurrRTDDesc3.Size = New System.Drawing.Size(452, 21)
        Me.lblCurrRTDDesc3.TabIndex = 12
        Me.lblCurrRTDDesc3.Text = "Current Source = "
        '
        'btnLoadRTDLL3
        '
        Me.btnLoadRTDLL3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLoadRTDLL3.ForeColor = System.Drawing.Color.White
        Me.btnLoadRTDLL3.Location = New System.Drawing.Point(466, 13)
        Me.btnLoadRTDLL3.Name = "btnLoadRTDLL3"
        Me.btnLoadRTDLL3.Size = New System.Drawing.Size(105, 39)
        Me.btnLoadRTDLL3.TabIndex = 11
        Me.btnLoadRTDLL3.Text = "Load New Library"
        Me.btnLoadRTDLL3.UseVisualStyleBackColor = True
        '
        'chkEnableRTD3
        '
        Me.chkEnableRTD3.AutoSize = True
        Me.chkEnableRTD3.Location = New System.Drawing.Point(10, 19)
        Me.chkEnableRTD3.Name = "chkEnableRTD3"
        Me.chkEnableRTD3.Size = New System.Drawing.Size(167, 18)
        Me.chkEnableRTD3.TabIndex = 10
        Me.chkEnableRTD3.Text = "Enable RealTime Data Source"
        Me.chkEnableRTD3.UseVisualStyleBackColor = True
        '
        'tab_XML
        '
        Me.tab_XML.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tab_XML.Controls.Add(Me.gbox_StatCrew1)
        Me.tab_XML.Controls.Add(Me.gbox_StatCrew2)
        Me.tab_XML.Location = New System.Drawing.Point(4, 23)
        Me.tab_XML.Name = "tab_XML"
        Me.tab_XML.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_XML.Size = New System.Drawing.Size(1210, 488)
        Me.tab_XML.TabIndex = 1
        Me.tab_XML.Text = "XML-JSON Connections"
        '
        'frmExternalDataSettings
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1241, 580)
        Me.Controls.Add(Me.tabDataSettings)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnExit)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExternalDataSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "External Data Settings"
        Me.gbox_extdata1.ResumeLayout(False)
        Me.gbox_extdata1.PerformLayout()
        Me.gboxConn1Settings.ResumeLayout(False)
        Me.gboxConn1Settings.PerformLayout()
        Me.gbox_StatCrew1.ResumeLayout(False)
        Me.gbox_StatCrew1.PerformLayout()
        Me.gbox_URL_Info1.ResumeLayout(False)
        Me.gbox_URL_Info1.PerformLayout()
        Me.gbox_Map_Info1.ResumeLayout(False)
        Me.gbox_Map_Info1.PerformLayout()
        Me.gbox_FTP_Info1.ResumeLayout(False)
        Me.gbox_FTP_Info1.PerformLayout()
        Me.gbox_extdata2.ResumeLayout(False)
        Me.gbox_extdata2.PerformLayout()
        Me.gboxConn2Settings.ResumeLayout(False)
        Me.gboxConn2Settings.PerformLayout()
        Me.gbox_StatCrew2.ResumeLayout(False)
        Me.gbox_StatCrew2.PerformLayout()
        Me.gbox_URL_Info2.ResumeLayout(False)
        Me.gbox_URL_Info2.PerformLayout()
        Me.gbox_FTP_Info2.ResumeLayout(False)
        Me.gbox_FTP_Info2.PerformLayout()
        Me.gbox_Map_Info2.ResumeLayout(False)
        Me.gbox_Map_Info2.PerformLayout()
        Me.tabDataSettings.ResumeLayout(False)
        Me.tab_RTD.ResumeLayout(False)
        Me.gbox_extdata4.ResumeLayout(False)
        Me.gbox_extdata4.PerformLayout()
        Me.gboxConn4Settings.ResumeLayout(False)
        Me.gboxConn4Settings.PerformLayout()
        Me.gbox_extdata3.ResumeLayout(False)
        Me.gbox_extdata3.PerformLayout()
        Me.gboxConn3Settings.ResumeLayout(False)
        Me.gboxConn3Settings.PerformLayout()
        Me.tab_XML.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
