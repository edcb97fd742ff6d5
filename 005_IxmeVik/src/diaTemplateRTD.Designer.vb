<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class diaTemplateRTD
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(diaTemplateRTD))
        Me.tab_Data = New System.Windows.Forms.TabControl()
        Me.tab_RTD1 = New System.Windows.Forms.TabPage()
        Me.btnAddDynamicText1 = New System.Windows.Forms.Button()
        Me.cbox_Data1 = New System.Windows.Forms.ComboBox()
        Me.tab_RTD2 = New System.Windows.Forms.TabPage()
        Me.btnAddDynamicText2 = New System.Windows.Forms.Button()
        Me.cbox_Data2 = New System.Windows.Forms.ComboBox()
        Me.tab_RTD3 = New System.Windows.Forms.TabPage()
        Me.btnAddDynamicText3 = New System.Windows.Forms.Button()
        Me.cbox_Data3 = New System.Windows.Forms.ComboBox()
        Me.tab_RTD4 = New System.Windows.Forms.TabPage()
        Me.btnAddDynamicText4 = New System.Windows.Forms.Button()
        Me.cbox_Data4 = New System.Windows.Forms.ComboBox()
        Me.tab_StatCrew = New System.Windows.Forms.TabPage()
        Me.lblAddPlayerPic = New System.Windows.Forms.Label()
        Me.btnAddStatCrewPlayerHeadshot_GUEST = New System.Windows.Forms.Button()
        Me.btnAddStatCrewPlayerHeadshot_HOME = New System.Windows.Forms.Button()
        Me.btnAddStatCrewObj = New System.Windows.Forms.Button()
        Me.cbox_SCFields = New System.Windows.Forms.ComboBox()
        Me.tab_StatCrew2 = New System.Windows.Forms.TabPage()
        Me.btnAddStatCrewObj2 = New System.Windows.Forms.Button()
        Me.cbox_SCFields2 = New System.Windows.Forms.ComboBox()
        Me.tp_UsrVBLs = New System.Windows.Forms.TabPage()
        Me.btnAddUsrVBL = New System.Windows.Forms.Button()
        Me.cbox_UsrVbls = New System.Windows.Forms.ComboBox()
        Me.tab_DateTime = New System.Windows.Forms.TabPage()
        Me.lblDateHelp = New System.Windows.Forms.Label()
        Me.btnAddDateTime = New System.Windows.Forms.Button()
        Me.cbox_DateTime = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.tab_Data.SuspendLayout()
        Me.tab_RTD1.SuspendLayout()
        Me.tab_RTD2.SuspendLayout()
        Me.tab_RTD3.SuspendLayout()
        Me.tab_RTD4.SuspendLayout()
        Me.tab_StatCrew.SuspendLayout()
        Me.tab_StatCrew2.SuspendLayout()
        Me.tp_UsrVBLs.SuspendLayout()
        Me.tab_DateTime.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tab_Data
        '
        Me.tab_Data.Appearance = System.Windows.Forms.TabAppearance.Buttons
        Me.tab_Data.Controls.Add(Me.tab_RTD1)
        Me.tab_Data.Controls.Add(Me.tab_RTD2)
        Me.tab_Data.Controls.Add(Me.tab_RTD3)
        Me.tab_Data.Controls.Add(Me.tab_RTD4)
        Me.tab_Data.Controls.Add(Me.tab_StatCrew)
        Me.tab_Data.Controls.Add(Me.tab_StatCrew2)
        Me.tab_Data.Controls.Add(Me.tp_UsrVBLs)
        Me.tab_Data.Controls.Add(Me.tab_DateTime)
        Me.tab_Data.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.tab_Data.Location = New System.Drawing.Point(3, 6)
        Me.tab_Data.Name = "tab_Data"
        Me.tab_Data.SelectedIndex = 0
        Me.tab_Data.Size = New System.Drawing.Size(554, 174)
        Me.tab_Data.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.tab_Data.TabIndex = 22
        '
        'tab_RTD1
        '
        Me.tab_RTD1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tab_RTD1.Controls.Add(Me.btnAddDynamicText1)
        Me.tab_RTD1.Controls.Add(Me.cbox_Data1)
        Me.tab_RTD1.ForeColor = System.Drawing.Color.White
        Me.tab_RTD1.Location = New System.Drawing.Point(4, 26)
        Me.tab_RTD1.Name = "tab_RTD1"
        Me.tab_RTD1.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_RTD1.Size = New System.Drawing.Size(546, 144)
        Me.tab_RTD1.TabIndex = 0
        Me.tab_RTD1.Text = "RTD #1"
        '
        'btnAddDynamicText1
        '
        Me.btnAddDynamicText1.BackgroundImage = Global.IxmeVik.My.Resources.Resources.add
        Me.btnAddDynamicText1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnAddDynamicText1.FlatAppearance.BorderSize = 0
        Me.btnAddDynamicText1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddDynamicText1.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddDynamicText1.ForeColor = System.Drawing.Color.White
        Me.btnAddDynamicText1.Location = New System.Drawing.Point(509, 6)
        Me.btnAddDynamicText1.Name = "btnAddDynamicText1"
        Me.btnAddDynamicText1.Size = New System.Drawing.Size(24, 24)
        Me.btnAddDynamicText1.TabIndex = 21
        Me.btnAddDynamicText1.UseVisualStyleBackColor = True
        Me.btnAddDynamicText1.Visible = False
        '
        'cbox_Data1
        '
        Me.cbox_Data1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_Data1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_Data1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbox_Data1.ForeColor = System.Drawing.Color.White
        Me.cbox_Data1.FormattingEnabled = True
        Me.cbox_Data1.Location = New System.Drawing.Point(3, 6)
        Me.cbox_Data1.Name = "cbox_Data1"
        Me.cbox_Data1.Size = New System.Drawing.Size(500, 24)
        Me.cbox_Data1.TabIndex = 20
        Me.cbox_Data1.Visible = False
        '
        'tab_RTD2
        '
        Me.tab_RTD2.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tab_RTD2.Controls.Add(Me.btnAddDynamicText2)
        Me.tab_RTD2.Controls.Add(Me.cbox_Data2)
        Me.tab_RTD2.ForeColor = System.Drawing.Color.White
        Me.tab_RTD2.Location = New System.Drawing.Point(4, 26)
        Me.tab_RTD2.Name = "tab_RTD2"
        Me.tab_RTD2.Size = New System.Drawing.Size(546, 144)
        Me.tab_RTD2.TabIndex = 4
        Me.tab_RTD2.Text = "RTD #2"
        '
        'btnAddDynamicText2
        '
        Me.btnAddDynamicText2.BackgroundImage = Global.IxmeVik.My.Resources.Resources.add
        Me.btnAddDynamicText2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnAddDynamicText2.FlatAppearance.BorderSize = 0
        Me.btnAddDynamicText2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddDynamicText2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnAddDynamicText2.ForeColor = System.Drawing.Color.White
        Me.btnAddDynamicText2.Location = New System.Drawing.Point(509, 6)
        Me.btnAddDynamicText2.Name = "btnAddDynamicText2"
        Me.btnAddDynamicText2.Size = New System.Drawing.Size(24, 24)
        Me.btnAddDynamicText2.TabIndex = 22
        Me.btnAddDynamicText2.UseVisualStyleBackColor = True
        Me.btnAddDynamicText2.Visible = False
        '
        'cbox_Data2
        '
        Me.cbox_Data2.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_Data2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_Data2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbox_Data2.ForeColor = System.Drawing.Color.White
        Me.cbox_Data2.FormattingEnabled = True
        Me.cbox_Data2.Location = New System.Drawing.Point(3, 6)
        Me.cbox_Data2.Name = "cbox_Data2"
        Me.cbox_Data2.Size = New System.Drawing.Size(500, 24)
        Me.cbox_Data2.TabIndex = 21
        Me.cbox_Data2.Visible = False
        '
        'tab_RTD3
        '
        Me.tab_RTD3.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tab_RTD3.Controls.Add(Me.btnAddDynamicText3)
        Me.tab_RTD3.Controls.Add(Me.cbox_Data3)
        Me.tab_RTD3.ForeColor = System.Drawing.Color.White
        Me.tab_RTD3.Location = New System.Drawing.Point(4, 26)
        Me.tab_RTD3.Name = "tab_RTD3"
        Me.tab_RTD3.Size = New System.Drawing.Size(546, 144)
        Me.tab_RTD3.TabIndex = 6
        Me.tab_RTD3.Text = "RTD #3"
        '
        'btnAddDynamicText3
        '
        Me.btnAddDynamicText3.BackgroundImage = Global.IxmeVik.My.Resources.Resources.add
        Me.btnAddDynamicText3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnAddDynamicText3.FlatAppearance.BorderSize = 0
        Me.btnAddDynamicText3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddDynamicText3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnAddDynamicText3.ForeColor = System.Drawing.Color.White
        Me.btnAddDynamicText3.Location = New System.Drawing.Point(509, 6)
        Me.btnAddDynamicText3.Name = "btnAddDynamicText3"
        Me.btnAddDynamicText3.Size = New System.Drawing.Size(24, 24)
        Me.btnAddDynamicText3.TabIndex = 23
        Me.btnAddDynamicText3.UseVisualStyleBackColor = True
        Me.btnAddDynamicText3.Visible = False
        '
        'cbox_Data3
        '
        Me.cbox_Data3.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_Data3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_Data3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbox_Data3.ForeColor = System.Drawing.Color.White
        Me.cbox_Data3.FormattingEnabled = True
        Me.cbox_Data3.Location = New System.Drawing.Point(3, 6)
        Me.cbox_Data3.Name = "cbox_Data3"
        Me.cbox_Data3.Size = New System.Drawing.Size(500, 24)
        Me.cbox_Data3.TabIndex = 22
        Me.cbox_Data3.Visible = False
        '
        'tab_RTD4
        '
        Me.tab_RTD4.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tab_RTD4.Controls.Add(Me.btnAddDynamicText4)
        Me.tab_RTD4.Controls.Add(Me.cbox_Data4)
        Me.tab_RTD4.ForeColor = System.Drawing.Color.White
        Me.tab_RTD4.Location = New System.Drawing.Point(4, 26)
        Me.tab_RTD4.Name = "tab_RTD4"
        Me.tab_RTD4.Size = New System.Drawing.Size(546, 144)
        Me.tab_RTD4.TabIndex = 7
        Me.tab_RTD4.Text = "RTD #4"
        '
        'btnAddDynamicText4
        '
        Me.btnAddDynamicText4.BackgroundImage = Global.IxmeVik.My.Resources.Resources.add
        Me.btnAddDynamicText4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnAddDynamicText4.FlatAppearance.BorderSize = 0
        Me.btnAddDynamicText4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddDynamicText4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnAddDynamicText4.ForeColor = System.Drawing.Color.White
        Me.btnAddDynamicText4.Location = New System.Drawing.Point(509, 6)
        Me.btnAddDynamicText4.Name = "btnAddDynamicText4"
        Me.btnAddDynamicText4.Size = New System.Drawing.Size(24, 24)
        Me.btnAddDynamicText4.TabIndex = 24
        Me.btnAddDynamicText4.UseVisualStyleBackColor = True
        Me.btnAddDynamicText4.Visible = False
        '
        'cbox_Data4
        '
        Me.cbox_Data4.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_Data4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_Data4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbox_Data4.ForeColor = System.Drawing.Color.White
        Me.cbox_Data4.FormattingEnabled = True
        Me.cbox_Data4.Location = New System.Drawing.Point(3, 6)
        Me.cbox_Data4.Name = "cbox_Data4"
        Me.cbox_Data4.Size = New System.Drawing.Size(500, 24)
        Me.cbox_Data4.TabIndex = 22
        Me.cbox_Data4.Visible = False
        '
        'tab_StatCrew
        '
        Me.tab_StatCrew.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tab_StatCrew.Controls.Add(Me.lblAddPlayerPic)
        Me.tab_StatCrew.Controls.Add(Me.btnAddStatCrewPlayerHeadshot_GUEST)
        Me.tab_StatCrew.Controls.Add(Me.btnAddStatCrewPlayerHeadshot_HOME)
        Me.tab_StatCrew.Controls.Add(Me.btnAddStatCrewObj)
        Me.tab_StatCrew.Controls.Add(Me.cbox_SCFields)
        Me.tab_StatCrew.ForeColor = System.Drawing.Color.White
        Me.tab_StatCrew.Location = New System.Drawing.Point(4, 26)
        Me.tab_StatCrew.Name = "tab_StatCrew"
        Me.tab_StatCrew.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_StatCrew.Size = New System.Drawing.Size(546, 144)
        Me.tab_StatCrew.TabIndex = 1
        Me.tab_StatCrew.Text = "XML Src #1"
        '
        'lblAddPlayerPic
        '
        Me.lblAddPlayerPic.AutoSize = True
        Me.lblAddPlayerPic.ForeColor = System.Drawing.Color.White
        Me.lblAddPlayerPic.Location = New System.Drawing.Point(160, 60)
        Me.lblAddPlayerPic.Name = "lblAddPlayerPic"
        Me.lblAddPlayerPic.Size = New System.Drawing.Size(91, 14)
        Me.lblAddPlayerPic.TabIndex = 26
        Me.lblAddPlayerPic.Text = "Add Player Image"
        '
        'btnAddStatCrewPlayerHeadshot_GUEST
        '
        Me.btnAddStatCrewPlayerHeadshot_GUEST.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.btnAddStatCrewPlayerHeadshot_GUEST.ForeColor = System.Drawing.Color.White
        Me.btnAddStatCrewPlayerHeadshot_GUEST.Image = CType(resources.GetObject("btnAddStatCrewPlayerHeadshot_GUEST.Image"), System.Drawing.Image)
        Me.btnAddStatCrewPlayerHeadshot_GUEST.Location = New System.Drawing.Point(79, 50)
        Me.btnAddStatCrewPlayerHeadshot_GUEST.Name = "btnAddStatCrewPlayerHeadshot_GUEST"
        Me.btnAddStatCrewPlayerHeadshot_GUEST.Size = New System.Drawing.Size(75, 34)
        Me.btnAddStatCrewPlayerHeadshot_GUEST.TabIndex = 25
        Me.btnAddStatCrewPlayerHeadshot_GUEST.Text = "Guest"
        Me.btnAddStatCrewPlayerHeadshot_GUEST.UseVisualStyleBackColor = True
        '
        'btnAddStatCrewPlayerHeadshot_HOME
        '
        Me.btnAddStatCrewPlayerHeadshot_HOME.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.btnAddStatCrewPlayerHeadshot_HOME.ForeColor = System.Drawing.Color.White
        Me.btnAddStatCrewPlayerHeadshot_HOME.Image = CType(resources.GetObject("btnAddStatCrewPlayerHeadshot_HOME.Image"), System.Drawing.Image)
        Me.btnAddStatCrewPlayerHeadshot_HOME.Location = New System.Drawing.Point(4, 50)
        Me.btnAddStatCrewPlayerHeadshot_HOME.Name = "btnAddStatCrewPlayerHeadshot_HOME"
        Me.btnAddStatCrewPlayerHeadshot_HOME.Size = New System.Drawing.Size(75, 34)
        Me.btnAddStatCrewPlayerHeadshot_HOME.TabIndex = 24
        Me.btnAddStatCrewPlayerHeadshot_HOME.Text = "Home"
        Me.btnAddStatCrewPlayerHeadshot_HOME.UseVisualStyleBackColor = True
        '
        'btnAddStatCrewObj
        '
        Me.btnAddStatCrewObj.BackgroundImage = Global.IxmeVik.My.Resources.Resources.add
        Me.btnAddStatCrewObj.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnAddStatCrewObj.FlatAppearance.BorderSize = 0
        Me.btnAddStatCrewObj.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddStatCrewObj.ForeColor = System.Drawing.Color.White
        Me.btnAddStatCrewObj.Location = New System.Drawing.Point(509, 6)
        Me.btnAddStatCrewObj.Name = "btnAddStatCrewObj"
        Me.btnAddStatCrewObj.Size = New System.Drawing.Size(24, 24)
        Me.btnAddStatCrewObj.TabIndex = 23
        Me.btnAddStatCrewObj.Text = "+"
        Me.btnAddStatCrewObj.UseVisualStyleBackColor = True
        Me.btnAddStatCrewObj.Visible = False
        '
        'cbox_SCFields
        '
        Me.cbox_SCFields.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_SCFields.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_SCFields.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbox_SCFields.ForeColor = System.Drawing.Color.White
        Me.cbox_SCFields.FormattingEnabled = True
        Me.cbox_SCFields.Location = New System.Drawing.Point(3, 6)
        Me.cbox_SCFields.Name = "cbox_SCFields"
        Me.cbox_SCFields.Size = New System.Drawing.Size(500, 24)
        Me.cbox_SCFields.TabIndex = 22
        '
        'tab_StatCrew2
        '
        Me.tab_StatCrew2.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tab_StatCrew2.Controls.Add(Me.btnAddStatCrewObj2)
        Me.tab_StatCrew2.Controls.Add(Me.cbox_SCFields2)
        Me.tab_StatCrew2.ForeColor = System.Drawing.Color.White
        Me.tab_StatCrew2.Location = New System.Drawing.Point(4, 26)
        Me.tab_StatCrew2.Name = "tab_StatCrew2"
        Me.tab_StatCrew2.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_StatCrew2.Size = New System.Drawing.Size(546, 144)
        Me.tab_StatCrew2.TabIndex = 5
        Me.tab_StatCrew2.Text = "XML Src #2"
        '
        'btnAddStatCrewObj2
        '
        Me.btnAddStatCrewObj2.BackgroundImage = Global.IxmeVik.My.Resources.Resources.add
        Me.btnAddStatCrewObj2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnAddStatCrewObj2.FlatAppearance.BorderSize = 0
        Me.btnAddStatCrewObj2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddStatCrewObj2.ForeColor = System.Drawing.Color.White
        Me.btnAddStatCrewObj2.Location = New System.Drawing.Point(509, 6)
        Me.btnAddStatCrewObj2.Name = "btnAddStatCrewObj2"
        Me.btnAddStatCrewObj2.Size = New System.Drawing.Size(24, 24)
        Me.btnAddStatCrewObj2.TabIndex = 24
        Me.btnAddStatCrewObj2.UseVisualStyleBackColor = True
        Me.btnAddStatCrewObj2.Visible = False
        '
        'cbox_SCFields2
        '
        Me.cbox_SCFields2.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_SCFields2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_SCFields2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbox_SCFields2.ForeColor = System.Drawing.Color.White
        Me.cbox_SCFields2.FormattingEnabled = True
        Me.cbox_SCFields2.Location = New System.Drawing.Point(3, 6)
        Me.cbox_SCFields2.Name = "cbox_SCFields2"
        Me.cbox_SCFields2.Size = New System.Drawing.Size(500, 24)
        Me.cbox_SCFields2.TabIndex = 23
        '
        'tp_UsrVBLs
        '
        Me.tp_UsrVBLs.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tp_UsrVBLs.Controls.Add(Me.btnAddUsrVBL)
        Me.tp_UsrVBLs.Controls.Add(Me.cbox_UsrVbls)
        Me.tp_UsrVBLs.ForeColor = System.Drawing.Color.White
        Me.tp_UsrVBLs.Location = New System.Drawing.Point(4, 26)
        Me.tp_UsrVBLs.Name = "tp_UsrVBLs"
        Me.tp_UsrVBLs.Size = New System.Drawing.Size(546, 144)
        Me.tp_UsrVBLs.TabIndex = 2
        Me.tp_UsrVBLs.Text = "Other Sources"
        '
        'btnAddUsrVBL
        '
        Me.btnAddUsrVBL.BackgroundImage = Global.IxmeVik.My.Resources.Resources.add
        Me.btnAddUsrVBL.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnAddUsrVBL.FlatAppearance.BorderSize = 0
        Me.btnAddUsrVBL.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddUsrVBL.ForeColor = System.Drawing.Color.White
        Me.btnAddUsrVBL.Location = New System.Drawing.Point(509, 6)
        Me.btnAddUsrVBL.Name = "btnAddUsrVBL"
        Me.btnAddUsrVBL.Size = New System.Drawing.Size(24, 24)
        Me.btnAddUsrVBL.TabIndex = 1
        Me.btnAddUsrVBL.UseVisualStyleBackColor = True
        '
        'cbox_UsrVbls
        '
        Me.cbox_UsrVbls.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_UsrVbls.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_UsrVbls.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbox_UsrVbls.ForeColor = System.Drawing.Color.White
        Me.cbox_UsrVbls.FormattingEnabled = True
        Me.cbox_UsrVbls.Location = New System.Drawing.Point(3, 6)
        Me.cbox_UsrVbls.Name = "cbox_UsrVbls"
        Me.cbox_UsrVbls.Size = New System.Drawing.Size(500, 24)
        Me.cbox_UsrVbls.TabIndex = 0
        '
        'tab_DateTime
        '
        Me.tab_DateTime.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tab_DateTime.Controls.Add(Me.lblDateHelp)
        Me.tab_DateTime.Controls.Add(Me.btnAddDateTime)
        Me.tab_DateTime.Controls.Add(Me.cbox_DateTime)
        Me.tab_DateTime.ForeColor = System.Drawing.Color.White
        Me.tab_DateTime.Location = New System.Drawing.Point(4, 26)
        Me.tab_DateTime.Name = "tab_DateTime"
        Me.tab_DateTime.Size = New System.Drawing.Size(546, 144)
        Me.tab_DateTime.TabIndex = 3
        Me.tab_DateTime.Text = "DateTime"
        '
        'lblDateHelp
        '
        Me.lblDateHelp.Location = New System.Drawing.Point(2, 37)
        Me.lblDateHelp.Name = "lblDateHelp"
        Me.lblDateHelp.Size = New System.Drawing.Size(240, 30)
        Me.lblDateHelp.TabIndex = 3
        Me.lblDateHelp.Text = "NOTE : Date & Time formats are set in Windows Control Panel under ""Region"""
        '
        'btnAddDateTime
        '
        Me.btnAddDateTime.BackgroundImage = Global.IxmeVik.My.Resources.Resources.add
        Me.btnAddDateTime.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnAddDateTime.FlatAppearance.BorderSize = 0
        Me.btnAddDateTime.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddDateTime.ForeColor = System.Drawing.Color.White
        Me.btnAddDateTime.Location = New System.Drawing.Point(509, 6)
        Me.btnAddDateTime.Name = "btnAddDateTime"
        Me.btnAddDateTime.Size = New System.Drawing.Size(24, 24)
        Me.btnAddDateTime.TabIndex = 2
        Me.btnAddDateTime.UseVisualStyleBackColor = True
        '
        'cbox_DateTime
        '
        Me.cbox_DateTime.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_DateTime.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_DateTime.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbox_DateTime.ForeColor = System.Drawing.Color.White
        Me.cbox_DateTime.FormattingEnabled = True
        Me.cbox_DateTime.Location = New System.Drawing.Point(3, 6)
        Me.cbox_DateTime.Name = "cbox_DateTime"
        Me.cbox_DateTime.Size = New System.Drawing.Size(500, 24)
        Me.cbox_DateTime.TabIndex = 1
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.ForeColor = System.Drawing.Color.White
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(378, 191)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(189, 44)
        Me.TableLayoutPanel1.TabIndex = 23
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.BackgroundImage = Global.IxmeVik.My.Resources.Resources.Knob_Valid_Green
        Me.OK_Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.OK_Button.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.OK_Button.FlatAppearance.BorderSize = 0
        Me.OK_Button.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.OK_Button.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.OK_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OK_Button.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OK_Button.Location = New System.Drawing.Point(13, 5)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 34)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.OK_Button.Visible = False
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.BackgroundImage = Global.IxmeVik.My.Resources.Resources.Knob_Cancel
        Me.Cancel_Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Cancel_Button.FlatAppearance.BorderSize = 0
        Me.Cancel_Button.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.Cancel_Button.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.Cancel_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Cancel_Button.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cancel_Button.Location = New System.Drawing.Point(101, 5)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(80, 34)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'diaTemplateRTD
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(567, 236)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.tab_Data)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "diaTemplateRTD"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Dynamic Data Objects"
        Me.tab_Data.ResumeLayout(False)
        Me.tab_RTD1.ResumeLayout(False)
        Me.tab_RTD2.ResumeLayout(False)
        Me.tab_RTD3.ResumeLayout(False)
        Me.tab_RTD4.ResumeLayout(False)
        Me.tab_StatCrew.ResumeLayout(False)
        Me.tab_StatCrew.PerformLayout()
        Me.tab_StatCrew2.ResumeLayout(False)
        Me.tp_UsrVBLs.ResumeLayout(False)
        Me.tab_DateTime.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tab_Data As System.Windows.Forms.TabControl
    Friend WithEvents tab_RTD1 As System.Windows.Forms.TabPage
    Friend WithEvents btnAddDynamicText1 As System.Windows.Forms.Button
    Friend WithEvents cbox_Data1 As System.Windows.Forms.ComboBox
    Friend WithEvents tab_RTD2 As System.Windows.Forms.TabPage
    Friend WithEvents btnAddDynamicText2 As System.Windows.Forms.Button
    Friend WithEvents cbox_Data2 As System.Windows.Forms.ComboBox
    Friend WithEvents tab_StatCrew As System.Windows.Forms.TabPage
    Friend WithEvents lblAddPlayerPic As System.Windows.Forms.Label
    Friend WithEvents btnAddStatCrewPlayerHeadshot_GUEST As System.Windows.Forms.Button
    Friend WithEvents btnAddStatCrewPlayerHeadshot_HOME As System.Windows.Forms.Button
    Friend WithEvents btnAddStatCrewObj As System.Windows.Forms.Button
    Friend WithEvents cbox_SCFields As System.Windows.Forms.ComboBox
    Friend WithEvents tab_StatCrew2 As System.Windows.Forms.TabPage
    Friend WithEvents btnAddStatCrewObj2 As System.Windows.Forms.Button
    Friend WithEvents cbox_SCFields2 As System.Windows.Forms.ComboBox
    Friend WithEvents tp_UsrVBLs As System.Windows.Forms.TabPage
    Friend WithEvents btnAddUsrVBL As System.Windows.Forms.Button
    Friend WithEvents cbox_UsrVbls As System.Windows.Forms.ComboBox
    Friend WithEvents tab_DateTime As System.Windows.Forms.TabPage
    Friend WithEvents lblDateHelp As System.Windows.Forms.Label
    Friend WithEvents btnAddDateTime As System.Windows.Forms.Button
    Friend WithEvents cbox_DateTime As System.Windows.Forms.ComboBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents tab_RTD3 As System.Windows.Forms.TabPage
    Friend WithEvents tab_RTD4 As System.Windows.Forms.TabPage
    Friend WithEvents btnAddDynamicText3 As System.Windows.Forms.Button
    Friend WithEvents cbox_Data3 As System.Windows.Forms.ComboBox
    Friend WithEvents btnAddDynamicText4 As System.Windows.Forms.Button
    Friend WithEvents cbox_Data4 As System.Windows.Forms.ComboBox
End Class
