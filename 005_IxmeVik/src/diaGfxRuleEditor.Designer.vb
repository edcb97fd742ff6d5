<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class diaGfxRuleEditor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(diaGfxRuleEditor))
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.tab_DataParamA = New System.Windows.Forms.TabControl()
        Me.tab_RTD1_A = New System.Windows.Forms.TabPage()
        Me.cbox_Data1_A = New System.Windows.Forms.ComboBox()
        Me.tab_RTD2_A = New System.Windows.Forms.TabPage()
        Me.cbox_Data2_A = New System.Windows.Forms.ComboBox()
        Me.tab_RTD3_A = New System.Windows.Forms.TabPage()
        Me.cbox_Data3_A = New System.Windows.Forms.ComboBox()
        Me.tab_RTD4_A = New System.Windows.Forms.TabPage()
        Me.cbox_Data4_A = New System.Windows.Forms.ComboBox()
        Me.tab_StatCrew_A = New System.Windows.Forms.TabPage()
        Me.cbox_SCFields_A = New System.Windows.Forms.ComboBox()
        Me.tab_StatCrew2_A = New System.Windows.Forms.TabPage()
        Me.cbox_SCFields2_A = New System.Windows.Forms.ComboBox()
        Me.tab_UsrVBLs_A = New System.Windows.Forms.TabPage()
        Me.cbox_UsrVbls_A = New System.Windows.Forms.ComboBox()
        Me.tab_DateTime_A = New System.Windows.Forms.TabPage()
        Me.cbox_DateTimeA = New System.Windows.Forms.ComboBox()
        Me.tab_DataParamB = New System.Windows.Forms.TabControl()
        Me.tab_RTD1_B = New System.Windows.Forms.TabPage()
        Me.cbox_Data1_B = New System.Windows.Forms.ComboBox()
        Me.tab_RTD2_B = New System.Windows.Forms.TabPage()
        Me.cbox_Data2_B = New System.Windows.Forms.ComboBox()
        Me.tab_RTD3_B = New System.Windows.Forms.TabPage()
        Me.tab_RTD4_B = New System.Windows.Forms.TabPage()
        Me.tab_StatCrew_B = New System.Windows.Forms.TabPage()
        Me.cbox_SCFields_B = New System.Windows.Forms.ComboBox()
        Me.tab_StatCrew2_B = New System.Windows.Forms.TabPage()
        Me.cbox_SCFields2_B = New System.Windows.Forms.ComboBox()
        Me.tab_UsrVBLs_B = New System.Windows.Forms.TabPage()
        Me.cbox_UsrVbls_B = New System.Windows.Forms.ComboBox()
        Me.tab_DateTimes_B = New System.Windows.Forms.TabPage()
        Me.cbox_DateTimeB = New System.Windows.Forms.ComboBox()
        Me.gbox_ParamB = New IxmeVik.myGroupbox()
        Me.rbtn_User = New System.Windows.Forms.RadioButton()
        Me.rbtn_DynDataSrc = New System.Windows.Forms.RadioButton()
        Me.txtUserValue = New System.Windows.Forms.TextBox()
        Me.gbox_ParamA = New IxmeVik.myGroupbox()
        Me.gbox_Operators = New IxmeVik.myGroupbox()
        Me.lstOperators = New System.Windows.Forms.ListBox()
        Me.lblOperatorDesc = New System.Windows.Forms.Label()
        Me.gbox_Rslt_ERROR = New IxmeVik.myGroupbox()
        Me.lblRsltError = New System.Windows.Forms.Label()
        Me.lstError = New System.Windows.Forms.ListBox()
        Me.gbox_Result = New IxmeVik.myGroupbox()
        Me.gbox_Rslt_ELSE = New IxmeVik.myGroupbox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lstELSE = New System.Windows.Forms.ListBox()
        Me.gbox_Rslt_Then = New IxmeVik.myGroupbox()
        Me.lblThenRslt = New System.Windows.Forms.Label()
        Me.lstTHEN = New System.Windows.Forms.ListBox()
        Me.btnRemoveRule = New System.Windows.Forms.Button()
        Me.cbox_Data3_B = New System.Windows.Forms.ComboBox()
        Me.cbox_Data4_B = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.tab_DataParamA.SuspendLayout()
        Me.tab_RTD1_A.SuspendLayout()
        Me.tab_RTD2_A.SuspendLayout()
        Me.tab_RTD3_A.SuspendLayout()
        Me.tab_RTD4_A.SuspendLayout()
        Me.tab_StatCrew_A.SuspendLayout()
        Me.tab_StatCrew2_A.SuspendLayout()
        Me.tab_UsrVBLs_A.SuspendLayout()
        Me.tab_DateTime_A.SuspendLayout()
        Me.tab_DataParamB.SuspendLayout()
        Me.tab_RTD1_B.SuspendLayout()
        Me.tab_RTD2_B.SuspendLayout()
        Me.tab_RTD3_B.SuspendLayout()
        Me.tab_RTD4_B.SuspendLayout()
        Me.tab_StatCrew_B.SuspendLayout()
        Me.tab_StatCrew2_B.SuspendLayout()
        Me.tab_UsrVBLs_B.SuspendLayout()
        Me.tab_DateTimes_B.SuspendLayout()
        Me.gbox_ParamB.SuspendLayout()
        Me.gbox_ParamA.SuspendLayout()
        Me.gbox_Operators.SuspendLayout()
        Me.gbox_Rslt_ERROR.SuspendLayout()
        Me.gbox_Result.SuspendLayout()
        Me.gbox_Rslt_ELSE.SuspendLayout()
        Me.gbox_Rslt_Then.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.btnCancel, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btnOK, 0, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(944, 438)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(228, 47)
        Me.TableLayoutPanel2.TabIndex = 1
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnCancel.BackgroundImage = My.Resources.Resources.Knob_Cancel
        Me.btnCancel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.btnCancel.FlatAppearance.BorderSize = 0
        Me.btnCancel.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnCancel.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnCancel.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.ForeColor = System.Drawing.Color.White
        Me.btnCancel.Location = New System.Drawing.Point(134, 5)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(73, 37)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnOK
        '
        Me.btnOK.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnOK.BackColor = System.Drawing.Color.Transparent
        Me.btnOK.BackgroundImage = My.Resources.Resources.Knob_Valid_Green
        Me.btnOK.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnOK.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.btnOK.FlatAppearance.BorderSize = 0
        Me.btnOK.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnOK.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnOK.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOK.ForeColor = System.Drawing.Color.White
        Me.btnOK.Location = New System.Drawing.Point(18, 4)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(78, 38)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        Me.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'tab_DataParamA
        '
        Me.tab_DataParamA.Appearance = System.Windows.Forms.TabAppearance.Buttons
        Me.tab_DataParamA.Controls.Add(Me.tab_RTD1_A)
        Me.tab_DataParamA.Controls.Add(Me.tab_RTD2_A)
        Me.tab_DataParamA.Controls.Add(Me.tab_RTD3_A)
        Me.tab_DataParamA.Controls.Add(Me.tab_RTD4_A)
        Me.tab_DataParamA.Controls.Add(Me.tab_StatCrew_A)
        Me.tab_DataParamA.Controls.Add(Me.tab_StatCrew2_A)
        Me.tab_DataParamA.Controls.Add(Me.tab_UsrVBLs_A)
        Me.tab_DataParamA.Controls.Add(Me.tab_DateTime_A)
        Me.tab_DataParamA.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tab_DataParamA.Location = New System.Drawing.Point(6, 19)
        Me.tab_DataParamA.Name = "tab_DataParamA"
        Me.tab_DataParamA.SelectedIndex = 0
        Me.tab_DataParamA.Size = New System.Drawing.Size(400, 100)
        Me.tab_DataParamA.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.tab_DataParamA.TabIndex = 22
        '
        'tab_RTD1_A
        '
        Me.tab_RTD1_A.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tab_RTD1_A.Controls.Add(Me.cbox_Data1_A)
        Me.tab_RTD1_A.ForeColor = System.Drawing.Color.White
        Me.tab_RTD1_A.Location = New System.Drawing.Point(4, 26)
        Me.tab_RTD1_A.Name = "tab_RTD1_A"
        Me.tab_RTD1_A.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_RTD1_A.Size = New System.Drawing.Size(392, 70)
        Me.tab_RTD1_A.TabIndex = 0
        Me.tab_RTD1_A.Text = "RTD1"
        '
        'cbox_Data1_A
        '
        Me.cbox_Data1_A.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_Data1_A.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_Data1_A.ForeColor = System.Drawing.Color.White
        Me.cbox_Data1_A.FormattingEnabled = True
        Me.cbox_Data1_A.Location = New System.Drawing.Point(3, 6)
        Me.cbox_Data1_A.Name = "cbox_Data1_A"
        Me.cbox_Data1_A.Size = New System.Drawing.Size(383, 22)
        Me.cbox_Data1_A.TabIndex = 20
        Me.cbox_Data1_A.Visible = False
        '
        'tab_RTD2_A
        '
        Me.tab_RTD2_A.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tab_RTD2_A.Controls.Add(Me.cbox_Data2_A)
        Me.tab_RTD2_A.Location = New System.Drawing.Point(4, 26)
        Me.tab_RTD2_A.Name = "tab_RTD2_A"
        Me.tab_RTD2_A.Size = New System.Drawing.Size(392, 70)
        Me.tab_RTD2_A.TabIndex = 4
        Me.tab_RTD2_A.Text = "RTD2"
        '
        'cbox_Data2_A
        '
        Me.cbox_Data2_A.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_Data2_A.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_Data2_A.ForeColor = System.Drawing.Color.White
        Me.cbox_Data2_A.FormattingEnabled = True
        Me.cbox_Data2_A.Location = New System.Drawing.Point(3, 6)
        Me.cbox_Data2_A.Name = "cbox_Data2_A"
        Me.cbox_Data2_A.Size = New System.Drawing.Size(383, 22)
        Me.cbox_Data2_A.TabIndex = 21
        Me.cbox_Data2_A.Visible = False
        '
        'tab_RTD3_A
        '
        Me.tab_RTD3_A.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tab_RTD3_A.Controls.Add(Me.cbox_Data3_A)
        Me.tab_RTD3_A.Location = New System.Drawing.Point(4, 26)
        Me.tab_RTD3_A.Name = "tab_RTD3_A"
        Me.tab_RTD3_A.Size = New System.Drawing.Size(392, 70)
        Me.tab_RTD3_A.TabIndex = 7
        Me.tab_RTD3_A.Text = "RTD3"
        '
        'cbox_Data3_A
        '
        Me.cbox_Data3_A.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_Data3_A.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_Data3_A.ForeColor = System.Drawing.Color.White
        Me.cbox_Data3_A.FormattingEnabled = True
        Me.cbox_Data3_A.Location = New System.Drawing.Point(3, 6)
        Me.cbox_Data3_A.Name = "cbox_Data3_A"
        Me.cbox_Data3_A.Size = New System.Drawing.Size(383, 22)
        Me.cbox_Data3_A.TabIndex = 22
        Me.cbox_Data3_A.Visible = False
        '
        'tab_RTD4_A
        '
        Me.tab_RTD4_A.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tab_RTD4_A.Controls.Add(Me.cbox_Data4_A)
        Me.tab_RTD4_A.Location = New System.Drawing.Point(4, 26)
        Me.tab_RTD4_A.Name = "tab_RTD4_A"
        Me.tab_RTD4_A.Size = New System.Drawing.Size(392, 70)
        Me.tab_RTD4_A.TabIndex = 8
        Me.tab_RTD4_A.Text = "RTD4"
        '
        'cbox_Data4_A
        '
        Me.cbox_Data4_A.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_Data4_A.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_Data4_A.ForeColor = System.Drawing.Color.White
        Me.cbox_Data4_A.FormattingEnabled = True
        Me.cbox_Data4_A.Location = New System.Drawing.Point(3, 6)
        Me.cbox_Data4_A.Name = "cbox_Data4_A"
        Me.cbox_Data4_A.Size = New System.Drawing.Size(383, 22)
        Me.cbox_Data4_A.TabIndex = 23
        Me.cbox_Data4_A.Visible = False
        '
        'tab_StatCrew_A
        '
        Me.tab_StatCrew_A.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tab_StatCrew_A.Controls.Add(Me.cbox_SCFields_A)
        Me.tab_StatCrew_A.ForeColor = System.Drawing.Color.White
        Me.tab_StatCrew_A.Location = New System.Drawing.Point(4, 26)
        Me.tab_StatCrew_A.Name = "tab_StatCrew_A"
        Me.tab_StatCrew_A.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_StatCrew_A.Size = New System.Drawing.Size(392, 70)
        Me.tab_StatCrew_A.TabIndex = 1
        Me.tab_StatCrew_A.Text = "XML Stats"
        '
        'cbox_SCFields_A
        '
        Me.cbox_SCFields_A.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_SCFields_A.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_SCFields_A.ForeColor = System.Drawing.Color.White
        Me.cbox_SCFields_A.FormattingEnabled = True
        Me.cbox_SCFields_A.Location = New System.Drawing.Point(3, 6)
        Me.cbox_SCFields_A.Name = "cbox_SCFields_A"
        Me.cbox_SCFields_A.Size = New System.Drawing.Size(383, 22)
        Me.cbox_SCFields_A.TabIndex = 22
        Me.cbox_SCFields_A.Visible = False
        '
        'tab_StatCrew2_A
        '
        Me.tab_StatCrew2_A.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tab_StatCrew2_A.Controls.Add(Me.cbox_SCFields2_A)
        Me.tab_StatCrew2_A.Location = New System.Drawing.Point(4, 26)
        Me.tab_StatCrew2_A.Name = "tab_StatCrew2_A"
        Me.tab_StatCrew2_A.Size = New System.Drawing.Size(392, 70)
        Me.tab_StatCrew2_A.TabIndex = 5
        Me.tab_StatCrew2_A.Text = "XML Src 2"
        '
        'cbox_SCFields2_A
        '
        Me.cbox_SCFields2_A.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_SCFields2_A.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_SCFields2_A.ForeColor = System.Drawing.Color.White
        Me.cbox_SCFields2_A.FormattingEnabled = True
        Me.cbox_SCFields2_A.Location = New System.Drawing.Point(3, 6)
        Me.cbox_SCFields2_A.Name = "cbox_SCFields2_A"
        Me.cbox_SCFields2_A.Size = New System.Drawing.Size(383, 22)
        Me.cbox_SCFields2_A.TabIndex = 23
        Me.cbox_SCFields2_A.Visible = False
        '
        'tab_UsrVBLs_A
        '
        Me.tab_UsrVBLs_A.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tab_UsrVBLs_A.Controls.Add(Me.cbox_UsrVbls_A)
        Me.tab_UsrVBLs_A.ForeColor = System.Drawing.Color.White
        Me.tab_UsrVBLs_A.Location = New System.Drawing.Point(4, 26)
        Me.tab_UsrVBLs_A.Name = "tab_UsrVBLs_A"
        Me.tab_UsrVBLs_A.Size = New System.Drawing.Size(392, 70)
        Me.tab_UsrVBLs_A.TabIndex = 2
        Me.tab_UsrVBLs_A.Text = "Other Sources"
        '
        'cbox_UsrVbls_A
        '
        Me.cbox_UsrVbls_A.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_UsrVbls_A.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_UsrVbls_A.ForeColor = System.Drawing.Color.White
        Me.cbox_UsrVbls_A.FormattingEnabled = True
        Me.cbox_UsrVbls_A.Location = New System.Drawing.Point(3, 6)
        Me.cbox_UsrVbls_A.Name = "cbox_UsrVbls_A"
        Me.cbox_UsrVbls_A.Size = New System.Drawing.Size(383, 22)
        Me.cbox_UsrVbls_A.TabIndex = 0
        Me.cbox_UsrVbls_A.Visible = False
        '
        'tab_DateTime_A
        '
        Me.tab_DateTime_A.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tab_DateTime_A.Controls.Add(Me.cbox_DateTimeA)
        Me.tab_DateTime_A.Location = New System.Drawing.Point(4, 26)
        Me.tab_DateTime_A.Name = "tab_DateTime_A"
        Me.tab_DateTime_A.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_DateTime_A.Size = New System.Drawing.Size(392, 70)
        Me.tab_DateTime_A.TabIndex = 6
        Me.tab_DateTime_A.Text = "DateTime"
        '
        'cbox_DateTimeA
        '
        Me.cbox_DateTimeA.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_DateTimeA.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_DateTimeA.ForeColor = System.Drawing.Color.White
        Me.cbox_DateTimeA.FormattingEnabled = True
        Me.cbox_DateTimeA.Location = New System.Drawing.Point(3, 6)
        Me.cbox_DateTimeA.Name = "cbox_DateTimeA"
        Me.cbox_DateTimeA.Size = New System.Drawing.Size(383, 22)
        Me.cbox_DateTimeA.TabIndex = 2
        '
        'tab_DataParamB
        '
        Me.tab_DataParamB.Appearance = System.Windows.Forms.TabAppearance.Buttons
        Me.tab_DataParamB.Controls.Add(Me.tab_RTD1_B)
        Me.tab_DataParamB.Controls.Add(Me.tab_RTD2_B)
        Me.tab_DataParamB.Controls.Add(Me.tab_RTD3_B)
        Me.tab_DataParamB.Controls.Add(Me.tab_RTD4_B)
        Me.tab_DataParamB.Controls.Add(Me.tab_StatCrew_B)
        Me.tab_DataParamB.Controls.Add(Me.tab_StatCrew2_B)
        Me.tab_DataParamB.Controls.Add(Me.tab_UsrVBLs_B)
        Me.tab_DataParamB.Controls.Add(Me.tab_DateTimes_B)
        Me.tab_DataParamB.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tab_DataParamB.Location = New System.Drawing.Point(99, 19)
        Me.tab_DataParamB.Name = "tab_DataParamB"
        Me.tab_DataParamB.SelectedIndex = 0
        Me.tab_DataParamB.Size = New System.Drawing.Size(400, 100)
        Me.tab_DataParamB.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.tab_DataParamB.TabIndex = 23
        Me.tab_DataParamB.Visible = False
        '
        'tab_RTD1_B
        '
        Me.tab_RTD1_B.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tab_RTD1_B.Controls.Add(Me.cbox_Data1_B)
        Me.tab_RTD1_B.ForeColor = System.Drawing.Color.White
        Me.tab_RTD1_B.Location = New System.Drawing.Point(4, 26)
        Me.tab_RTD1_B.Name = "tab_RTD1_B"
        Me.tab_RTD1_B.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_RTD1_B.Size = New System.Drawing.Size(392, 70)
        Me.tab_RTD1_B.TabIndex = 0
        Me.tab_RTD1_B.Text = "RTD1"
        '
        'cbox_Data1_B
        '
        Me.cbox_Data1_B.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_Data1_B.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_Data1_B.ForeColor = System.Drawing.Color.White
        Me.cbox_Data1_B.FormattingEnabled = True
        Me.cbox_Data1_B.Location = New System.Drawing.Point(3, 6)
        Me.cbox_Data1_B.Name = "cbox_Data1_B"
        Me.cbox_Data1_B.Size = New System.Drawing.Size(383, 22)
        Me.cbox_Data1_B.TabIndex = 20
        Me.cbox_Data1_B.Visible = False
        '
        'tab_RTD2_B
        '
        Me.tab_RTD2_B.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tab_RTD2_B.Controls.Add(Me.cbox_Data2_B)
        Me.tab_RTD2_B.Location = New System.Drawing.Point(4, 26)
        Me.tab_RTD2_B.Name = "tab_RTD2_B"
        Me.tab_RTD2_B.Size = New System.Drawing.Size(392, 70)
        Me.tab_RTD2_B.TabIndex = 4
        Me.tab_RTD2_B.Text = "RTD2"
        '
        'cbox_Data2_B
        '
        Me.cbox_Data2_B.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_Data2_B.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_Data2_B.ForeColor = System.Drawing.Color.White
        Me.cbox_Data2_B.FormattingEnabled = True
        Me.cbox_Data2_B.Location = New System.Drawing.Point(3, 6)
        Me.cbox_Data2_B.Name = "cbox_Data2_B"
        Me.cbox_Data2_B.Size = New System.Drawing.Size(383, 22)
        Me.cbox_Data2_B.TabIndex = 21
        Me.cbox_Data2_B.Visible = False
        '
        'tab_RTD3_B
        '
        Me.tab_RTD3_B.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tab_RTD3_B.Controls.Add(Me.cbox_Data3_B)
        Me.tab_RTD3_B.Location = New System.Drawing.Point(4, 26)
        Me.tab_RTD3_B.Name = "tab_RTD3_B"
        Me.tab_RTD3_B.Size = New System.Drawing.Size(392, 70)
        Me.tab_RTD3_B.TabIndex = 7
        Me.tab_RTD3_B.Text = "RTD3"
        '
        'tab_RTD4_B
        '
        Me.tab_RTD4_B.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tab_RTD4_B.Controls.Add(Me.cbox_Data4_B)
        Me.tab_RTD4_B.Location = New System.Drawing.Point(4, 26)
        Me.tab_RTD4_B.Name = "tab_RTD4_B"
        Me.tab_RTD4_B.Size = New System.Drawing.Size(392, 70)
        Me.tab_RTD4_B.TabIndex = 8
        Me.tab_RTD4_B.Text = "RTD4"
        '
        'tab_StatCrew_B
        '
        Me.tab_StatCrew_B.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tab_StatCrew_B.Controls.Add(Me.cbox_SCFields_B)
        Me.tab_StatCrew_B.ForeColor = System.Drawing.Color.White
        Me.tab_StatCrew_B.Location = New System.Drawing.Point(4, 26)
        Me.tab_StatCrew_B.Name = "tab_StatCrew_B"
        Me.tab_StatCrew_B.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_StatCrew_B.Size = New System.Drawing.Size(392, 70)
        Me.tab_StatCrew_B.TabIndex = 1
        Me.tab_StatCrew_B.Text = "XML Stats"
        '
        'cbox_SCFields_B
        '
        Me.cbox_SCFields_B.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_SCFields_B.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_SCFields_B.ForeColor = System.Drawing.Color.White
        Me.cbox_SCFields_B.FormattingEnabled = True
        Me.cbox_SCFields_B.Location = New System.Drawing.Point(3, 6)
        Me.cbox_SCFields_B.Name = "cbox_SCFields_B"
        Me.cbox_SCFields_B.Size = New System.Drawing.Size(383, 22)
        Me.cbox_SCFields_B.TabIndex = 22
        Me.cbox_SCFields_B.Visible = False
        '
        'tab_StatCrew2_B
        '
        Me.tab_StatCrew2_B.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tab_StatCrew2_B.Controls.Add(Me.cbox_SCFields2_B)
        Me.tab_StatCrew2_B.Location = New System.Drawing.Point(4, 26)
        Me.tab_StatCrew2_B.Name = "tab_StatCrew2_B"
        Me.tab_StatCrew2_B.Size = New System.Drawing.Size(392, 70)
        Me.tab_StatCrew2_B.TabIndex = 5
        Me.tab_StatCrew2_B.Text = "XML Src 2"
        '
        'cbox_SCFields2_B
        '
        Me.cbox_SCFields2_B.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_SCFields2_B.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_SCFields2_B.ForeColor = System.Drawing.Color.White
        Me.cbox_SCFields2_B.FormattingEnabled = True
        Me.cbox_SCFields2_B.Location = New System.Drawing.Point(3, 6)
        Me.cbox_SCFields2_B.Name = "cbox_SCFields2_B"
        Me.cbox_SCFields2_B.Size = New System.Drawing.Size(383, 22)
        Me.cbox_SCFields2_B.TabIndex = 23
        Me.cbox_SCFields2_B.Visible = False
        '
        'tab_UsrVBLs_B
        '
        Me.tab_UsrVBLs_B.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tab_UsrVBLs_B.Controls.Add(Me.cbox_UsrVbls_B)
        Me.tab_UsrVBLs_B.ForeColor = System.Drawing.Color.White
        Me.tab_UsrVBLs_B.Location = New System.Drawing.Point(4, 26)
        Me.tab_UsrVBLs_B.Name = "tab_UsrVBLs_B"
        Me.tab_UsrVBLs_B.Size = New System.Drawing.Size(392, 70)
        Me.tab_UsrVBLs_B.TabIndex = 2
        Me.tab_UsrVBLs_B.Text = "Other Sources"
        '
        'cbox_UsrVbls_B
        '
        Me.cbox_UsrVbls_B.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_UsrVbls_B.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_UsrVbls_B.ForeColor = System.Drawing.Color.White
        Me.cbox_UsrVbls_B.FormattingEnabled = True
        Me.cbox_UsrVbls_B.Location = New System.Drawing.Point(3, 6)
        Me.cbox_UsrVbls_B.Name = "cbox_UsrVbls_B"
        Me.cbox_UsrVbls_B.Size = New System.Drawing.Size(383, 22)
        Me.cbox_UsrVbls_B.TabIndex = 0
        Me.cbox_UsrVbls_B.Visible = False
        '
        'tab_DateTimes_B
        '
        Me.tab_DateTimes_B.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tab_DateTimes_B.Controls.Add(Me.cbox_DateTimeB)
        Me.tab_DateTimes_B.Location = New System.Drawing.Point(4, 26)
        Me.tab_DateTimes_B.Name = "tab_DateTimes_B"
        Me.tab_DateTimes_B.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_DateTimes_B.Size = New System.Drawing.Size(392, 70)
        Me.tab_DateTimes_B.TabIndex = 6
        Me.tab_DateTimes_B.Text = "DateTime"
        '
        'cbox_DateTimeB
        '
        Me.cbox_DateTimeB.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_DateTimeB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_DateTimeB.ForeColor = System.Drawing.Color.White
        Me.cbox_DateTimeB.FormattingEnabled = True
        Me.cbox_DateTimeB.Location = New System.Drawing.Point(6, 3)
        Me.cbox_DateTimeB.Name = "cbox_DateTimeB"
        Me.cbox_DateTimeB.Size = New System.Drawing.Size(383, 22)
        Me.cbox_DateTimeB.TabIndex = 3
        '
        'gbox_ParamB
        '
        Me.gbox_ParamB.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbox_ParamB.BackgroundPanelImage = CType(resources.GetObject("gbox_ParamB.BackgroundPanelImage"), System.Drawing.Image)
        Me.gbox_ParamB.Controls.Add(Me.rbtn_User)
        Me.gbox_ParamB.Controls.Add(Me.rbtn_DynDataSrc)
        Me.gbox_ParamB.Controls.Add(Me.txtUserValue)
        Me.gbox_ParamB.Controls.Add(Me.tab_DataParamB)
        Me.gbox_ParamB.DrawGroupBorder = True
        Me.gbox_ParamB.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_ParamB.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbox_ParamB.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_ParamB.Location = New System.Drawing.Point(677, 18)
        Me.gbox_ParamB.Name = "gbox_ParamB"
        Me.gbox_ParamB.Size = New System.Drawing.Size(506, 209)
        Me.gbox_ParamB.TabIndex = 25
        Me.gbox_ParamB.TabStop = False
        Me.gbox_ParamB.Text = "Compare to"
        Me.gbox_ParamB.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_ParamB.TextBorderColor = System.Drawing.Color.Black
        '
        'rbtn_User
        '
        Me.rbtn_User.AutoSize = True
        Me.rbtn_User.Location = New System.Drawing.Point(8, 136)
        Me.rbtn_User.Name = "rbtn_User"
        Me.rbtn_User.Size = New System.Drawing.Size(75, 18)
        Me.rbtn_User.TabIndex = 26
        Me.rbtn_User.Text = "Text Value"
        Me.rbtn_User.UseVisualStyleBackColor = True
        '
        'rbtn_DynDataSrc
        '
        Me.rbtn_DynDataSrc.AutoSize = True
        Me.rbtn_DynDataSrc.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.rbtn_DynDataSrc.Checked = True
        Me.rbtn_DynDataSrc.Location = New System.Drawing.Point(8, 45)
        Me.rbtn_DynDataSrc.Name = "rbtn_DynDataSrc"
        Me.rbtn_DynDataSrc.Size = New System.Drawing.Size(85, 18)
        Me.rbtn_DynDataSrc.TabIndex = 25
        Me.rbtn_DynDataSrc.TabStop = True
        Me.rbtn_DynDataSrc.Text = "Data Source"
        Me.rbtn_DynDataSrc.UseVisualStyleBackColor = False
        '
        'txtUserValue
        '
        Me.txtUserValue.Location = New System.Drawing.Point(99, 134)
        Me.txtUserValue.Name = "txtUserValue"
        Me.txtUserValue.Size = New System.Drawing.Size(400, 20)
        Me.txtUserValue.TabIndex = 24
        Me.txtUserValue.Text = "EMPTY"
        Me.txtUserValue.Visible = False
        '
        'gbox_ParamA
        '
        Me.gbox_ParamA.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbox_ParamA.BackgroundPanelImage = CType(resources.GetObject("gbox_ParamA.BackgroundPanelImage"), System.Drawing.Image)
        Me.gbox_ParamA.Controls.Add(Me.tab_DataParamA)
        Me.gbox_ParamA.DrawGroupBorder = True
        Me.gbox_ParamA.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_ParamA.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbox_ParamA.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_ParamA.Location = New System.Drawing.Point(12, 18)
        Me.gbox_ParamA.Name = "gbox_ParamA"
        Me.gbox_ParamA.Size = New System.Drawing.Size(416, 209)
        Me.gbox_ParamA.TabIndex = 26
        Me.gbox_ParamA.TabStop = False
        Me.gbox_ParamA.Text = "IF Values"
        Me.gbox_ParamA.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_ParamA.TextBorderColor = System.Drawing.Color.Black
        '
        'gbox_Operators
        '
        Me.gbox_Operators.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbox_Operators.BackgroundPanelImage = CType(resources.GetObject("gbox_Operators.BackgroundPanelImage"), System.Drawing.Image)
        Me.gbox_Operators.Controls.Add(Me.lstOperators)
        Me.gbox_Operators.Controls.Add(Me.lblOperatorDesc)
        Me.gbox_Operators.DrawGroupBorder = True
        Me.gbox_Operators.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_Operators.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbox_Operators.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_Operators.Location = New System.Drawing.Point(434, 18)
        Me.gbox_Operators.Name = "gbox_Operators"
        Me.gbox_Operators.Size = New System.Drawing.Size(237, 209)
        Me.gbox_Operators.TabIndex = 27
        Me.gbox_Operators.TabStop = False
        Me.gbox_Operators.Text = "Operators"
        Me.gbox_Operators.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_Operators.TextBorderColor = System.Drawing.Color.Black
        '
        'lstOperators
        '
        Me.lstOperators.BackColor = System.Drawing.Color.Black
        Me.lstOperators.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstOperators.ForeColor = System.Drawing.Color.White
        Me.lstOperators.FormattingEnabled = True
        Me.lstOperators.ItemHeight = 14
        Me.lstOperators.Items.AddRange(New Object() {"LESSTHAN", "LESSTHAN_EQUALTO", "GREATERTHAN", "GREATERTHAN_EQUALTO", "EQUALTO", "NOT_EQUALTO", "STARTS_WITH", "ENDS_WITH", "NUMBER_SPAN", "IS_AN_IMAGE_FILE", "SHOW_FRAME_NUMBER", "CALC_PERCENTAGE", "CALC_SUM", "CALC_DIFFERENCE", "CALC_DAYSUNTIL", "STARTS_WITH", "CALC_SUBSTRING"})
        Me.lstOperators.Location = New System.Drawing.Point(6, 19)
        Me.lstOperators.Name = "lstOperators"
        Me.lstOperators.Size = New System.Drawing.Size(225, 100)
        Me.lstOperators.TabIndex = 26
        '
        'lblOperatorDesc
        '
        Me.lblOperatorDesc.Location = New System.Drawing.Point(6, 122)
        Me.lblOperatorDesc.Name = "lblOperatorDesc"
        Me.lblOperatorDesc.Size = New System.Drawing.Size(189, 84)
        Me.lblOperatorDesc.TabIndex = 25
        Me.lblOperatorDesc.Text = "Determine how the two values are compared"
        '
        'gbox_Rslt_ERROR
        '
        Me.gbox_Rslt_ERROR.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbox_Rslt_ERROR.BackgroundPanelImage = CType(resources.GetObject("gbox_Rslt_ERROR.BackgroundPanelImage"), System.Drawing.Image)
        Me.gbox_Rslt_ERROR.Controls.Add(Me.lblRsltError)
        Me.gbox_Rslt_ERROR.Controls.Add(Me.lstError)
        Me.gbox_Rslt_ERROR.DrawGroupBorder = True
        Me.gbox_Rslt_ERROR.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_Rslt_ERROR.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbox_Rslt_ERROR.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_Rslt_ERROR.Location = New System.Drawing.Point(659, 12)
        Me.gbox_Rslt_ERROR.Name = "gbox_Rslt_ERROR"
        Me.gbox_Rslt_ERROR.Size = New System.Drawing.Size(136, 163)
        Me.gbox_Rslt_ERROR.TabIndex = 2
        Me.gbox_Rslt_ERROR.TabStop = False
        Me.gbox_Rslt_ERROR.Text = "ERROR Result"
        Me.gbox_Rslt_ERROR.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_Rslt_ERROR.TextBorderColor = System.Drawing.Color.Black
        '
        'lblRsltError
        '
        Me.lblRsltError.Location = New System.Drawing.Point(10, 78)
        Me.lblRsltError.Name = "lblRsltError"
        Me.lblRsltError.Size = New System.Drawing.Size(120, 63)
        Me.lblRsltError.TabIndex = 3
        Me.lblRsltError.Text = "Use this value if an Error occurs"
        '
        'lstError
        '
        Me.lstError.BackColor = System.Drawing.Color.Black
        Me.lstError.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstError.ForeColor = System.Drawing.Color.White
        Me.lstError.FormattingEnabled = True
        Me.lstError.ItemHeight = 14
        Me.lstError.Items.AddRange(New Object() {"HIDE", "SHOW"})
        Me.lstError.Location = New System.Drawing.Point(6, 19)
        Me.lstError.Name = "lstError"
        Me.lstError.Size = New System.Drawing.Size(120, 44)
        Me.lstError.TabIndex = 2
        '
        'gbox_Result
        '
        Me.gbox_Result.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbox_Result.BackgroundPanelImage = CType(resources.GetObject("gbox_Result.BackgroundPanelImage"), System.Drawing.Image)
        Me.gbox_Result.Controls.Add(Me.gbox_Rslt_ERROR)
        Me.gbox_Result.Controls.Add(Me.gbox_Rslt_ELSE)
        Me.gbox_Result.Controls.Add(Me.gbox_Rslt_Then)
        Me.gbox_Result.DrawGroupBorder = True
        Me.gbox_Result.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_Result.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbox_Result.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_Result.Location = New System.Drawing.Point(12, 233)
        Me.gbox_Result.Name = "gbox_Result"
        Me.gbox_Result.Size = New System.Drawing.Size(1019, 199)
        Me.gbox_Result.TabIndex = 28
        Me.gbox_Result.TabStop = False
        Me.gbox_Result.Text = "Results"
        Me.gbox_Result.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_Result.TextBorderColor = System.Drawing.Color.Black
        '
        'gbox_Rslt_ELSE
        '
        Me.gbox_Rslt_ELSE.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbox_Rslt_ELSE.BackgroundPanelImage = CType(resources.GetObject("gbox_Rslt_ELSE.BackgroundPanelImage"), System.Drawing.Image)
        Me.gbox_Rslt_ELSE.Controls.Add(Me.Label1)
        Me.gbox_Rslt_ELSE.Controls.Add(Me.lstELSE)
        Me.gbox_Rslt_ELSE.DrawGroupBorder = True
        Me.gbox_Rslt_ELSE.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_Rslt_ELSE.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbox_Rslt_ELSE.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_Rslt_ELSE.Location = New System.Drawing.Point(435, 12)
        Me.gbox_Rslt_ELSE.Name = "gbox_Rslt_ELSE"
        Me.gbox_Rslt_ELSE.Size = New System.Drawing.Size(136, 163)
        Me.gbox_Rslt_ELSE.TabIndex = 1
        Me.gbox_Rslt_ELSE.TabStop = False
        Me.gbox_Rslt_ELSE.Text = "ELSE Result"
        Me.gbox_Rslt_ELSE.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_Rslt_ELSE.TextBorderColor = System.Drawing.Color.Black
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(10, 78)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 63)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "If the test condition is FALSE then use these values."
        '
        'lstELSE
        '
        Me.lstELSE.BackColor = System.Drawing.Color.Black
        Me.lstELSE.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstELSE.ForeColor = System.Drawing.Color.White
        Me.lstELSE.FormattingEnabled = True
        Me.lstELSE.ItemHeight = 14
        Me.lstELSE.Items.AddRange(New Object() {"HIDE", "SHOW"})
        Me.lstELSE.Location = New System.Drawing.Point(6, 19)
        Me.lstELSE.Name = "lstELSE"
        Me.lstELSE.Size = New System.Drawing.Size(120, 44)
        Me.lstELSE.TabIndex = 1
        '
        'gbox_Rslt_Then
        '
        Me.gbox_Rslt_Then.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbox_Rslt_Then.BackgroundPanelImage = CType(resources.GetObject("gbox_Rslt_Then.BackgroundPanelImage"), System.Drawing.Image)
        Me.gbox_Rslt_Then.Controls.Add(Me.lblThenRslt)
        Me.gbox_Rslt_Then.Controls.Add(Me.lstTHEN)
        Me.gbox_Rslt_Then.DrawGroupBorder = True
        Me.gbox_Rslt_Then.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_Rslt_Then.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbox_Rslt_Then.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_Rslt_Then.Location = New System.Drawing.Point(211, 12)
        Me.gbox_Rslt_Then.Name = "gbox_Rslt_Then"
        Me.gbox_Rslt_Then.Size = New System.Drawing.Size(136, 163)
        Me.gbox_Rslt_Then.TabIndex = 0
        Me.gbox_Rslt_Then.TabStop = False
        Me.gbox_Rslt_Then.Text = "THEN Result"
        Me.gbox_Rslt_Then.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_Rslt_Then.TextBorderColor = System.Drawing.Color.Black
        '
        'lblThenRslt
        '
        Me.lblThenRslt.Location = New System.Drawing.Point(7, 78)
        Me.lblThenRslt.Name = "lblThenRslt"
        Me.lblThenRslt.Size = New System.Drawing.Size(120, 63)
        Me.lblThenRslt.TabIndex = 1
        Me.lblThenRslt.Text = "If the test condition is TRUE then use these values."
        '
        'lstTHEN
        '
        Me.lstTHEN.BackColor = System.Drawing.Color.Black
        Me.lstTHEN.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstTHEN.ForeColor = System.Drawing.Color.White
        Me.lstTHEN.FormattingEnabled = True
        Me.lstTHEN.ItemHeight = 14
        Me.lstTHEN.Items.AddRange(New Object() {"HIDE", "SHOW"})
        Me.lstTHEN.Location = New System.Drawing.Point(10, 19)
        Me.lstTHEN.Name = "lstTHEN"
        Me.lstTHEN.Size = New System.Drawing.Size(120, 44)
        Me.lstTHEN.TabIndex = 0
        '
        'btnRemoveRule
        '
        Me.btnRemoveRule.BackgroundImage = My.Resources.Resources.Knob_Cancel
        Me.btnRemoveRule.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnRemoveRule.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.btnRemoveRule.FlatAppearance.BorderSize = 0
        Me.btnRemoveRule.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(110, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.btnRemoveRule.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.btnRemoveRule.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRemoveRule.ForeColor = System.Drawing.Color.White
        Me.btnRemoveRule.Location = New System.Drawing.Point(447, 442)
        Me.btnRemoveRule.Name = "btnRemoveRule"
        Me.btnRemoveRule.Size = New System.Drawing.Size(126, 35)
        Me.btnRemoveRule.TabIndex = 30
        Me.btnRemoveRule.Text = "Remove Rule"
        Me.btnRemoveRule.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRemoveRule.UseVisualStyleBackColor = True
        '
        'cbox_Data3_B
        '
        Me.cbox_Data3_B.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_Data3_B.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_Data3_B.ForeColor = System.Drawing.Color.White
        Me.cbox_Data3_B.FormattingEnabled = True
        Me.cbox_Data3_B.Location = New System.Drawing.Point(3, 6)
        Me.cbox_Data3_B.Name = "cbox_Data3_B"
        Me.cbox_Data3_B.Size = New System.Drawing.Size(383, 22)
        Me.cbox_Data3_B.TabIndex = 22
        Me.cbox_Data3_B.Visible = False
        '
        'cbox_Data4_B
        '
        Me.cbox_Data4_B.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_Data4_B.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_Data4_B.ForeColor = System.Drawing.Color.White
        Me.cbox_Data4_B.FormattingEnabled = True
        Me.cbox_Data4_B.Location = New System.Drawing.Point(3, 6)
        Me.cbox_Data4_B.Name = "cbox_Data4_B"
        Me.cbox_Data4_B.Size = New System.Drawing.Size(383, 22)
        Me.cbox_Data4_B.TabIndex = 23
        Me.cbox_Data4_B.Visible = False
        '
        'diaGfxRuleEditor
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1184, 497)
        Me.Controls.Add(Me.btnRemoveRule)
        Me.Controls.Add(Me.gbox_Result)
        Me.Controls.Add(Me.gbox_Operators)
        Me.Controls.Add(Me.gbox_ParamA)
        Me.Controls.Add(Me.gbox_ParamB)
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "diaGfxRuleEditor"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "RuleEditor"
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.tab_DataParamA.ResumeLayout(False)
        Me.tab_RTD1_A.ResumeLayout(False)
        Me.tab_RTD2_A.ResumeLayout(False)
        Me.tab_RTD3_A.ResumeLayout(False)
        Me.tab_RTD4_A.ResumeLayout(False)
        Me.tab_StatCrew_A.ResumeLayout(False)
        Me.tab_StatCrew2_A.ResumeLayout(False)
        Me.tab_UsrVBLs_A.ResumeLayout(False)
        Me.tab_DateTime_A.ResumeLayout(False)
        Me.tab_DataParamB.ResumeLayout(False)
        Me.tab_RTD1_B.ResumeLayout(False)
        Me.tab_RTD2_B.ResumeLayout(False)
        Me.tab_RTD3_B.ResumeLayout(False)
        Me.tab_RTD4_B.ResumeLayout(False)
        Me.tab_StatCrew_B.ResumeLayout(False)
        Me.tab_StatCrew2_B.ResumeLayout(False)
        Me.tab_UsrVBLs_B.ResumeLayout(False)
        Me.tab_DateTimes_B.ResumeLayout(False)
        Me.gbox_ParamB.ResumeLayout(False)
        Me.gbox_ParamB.PerformLayout()
        Me.gbox_ParamA.ResumeLayout(False)
        Me.gbox_Operators.ResumeLayout(False)
        Me.gbox_Rslt_ERROR.ResumeLayout(False)
        Me.gbox_Result.ResumeLayout(False)
        Me.gbox_Rslt_ELSE.ResumeLayout(False)
        Me.gbox_Rslt_Then.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents tab_DataParamA As System.Windows.Forms.TabControl
    Friend WithEvents tab_RTD1_A As System.Windows.Forms.TabPage
    Friend WithEvents cbox_Data1_A As System.Windows.Forms.ComboBox
    Friend WithEvents tab_RTD2_A As System.Windows.Forms.TabPage
    Friend WithEvents cbox_Data2_A As System.Windows.Forms.ComboBox
    Friend WithEvents tab_StatCrew_A As System.Windows.Forms.TabPage
    Friend WithEvents cbox_SCFields_A As System.Windows.Forms.ComboBox
    Friend WithEvents tab_UsrVBLs_A As System.Windows.Forms.TabPage
    Friend WithEvents cbox_UsrVbls_A As System.Windows.Forms.ComboBox
    Friend WithEvents tab_DataParamB As System.Windows.Forms.TabControl
    Friend WithEvents tab_RTD1_B As System.Windows.Forms.TabPage
    Friend WithEvents cbox_Data1_B As System.Windows.Forms.ComboBox
    Friend WithEvents tab_RTD2_B As System.Windows.Forms.TabPage
    Friend WithEvents cbox_Data2_B As System.Windows.Forms.ComboBox
    Friend WithEvents tab_StatCrew_B As System.Windows.Forms.TabPage
    Friend WithEvents cbox_SCFields_B As System.Windows.Forms.ComboBox
    Friend WithEvents tab_UsrVBLs_B As System.Windows.Forms.TabPage
    Friend WithEvents cbox_UsrVbls_B As System.Windows.Forms.ComboBox
    Friend WithEvents gbox_ParamB As myGroupbox
    Friend WithEvents gbox_ParamA As myGroupbox
    Friend WithEvents gbox_Result As myGroupbox
    Friend WithEvents gbox_Rslt_ERROR As myGroupbox
    Friend WithEvents gbox_Operators As myGroupbox
    Friend WithEvents gbox_Rslt_ELSE As myGroupbox
    Friend WithEvents gbox_Rslt_Then As myGroupbox
    Friend WithEvents rbtn_User As System.Windows.Forms.RadioButton
    Friend WithEvents rbtn_DynDataSrc As System.Windows.Forms.RadioButton
    Friend WithEvents txtUserValue As System.Windows.Forms.TextBox
    Friend WithEvents lblOperatorDesc As System.Windows.Forms.Label
    Friend WithEvents lblRsltError As System.Windows.Forms.Label
    Friend WithEvents lstError As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lstELSE As System.Windows.Forms.ListBox
    Friend WithEvents lblThenRslt As System.Windows.Forms.Label
    Friend WithEvents lstTHEN As System.Windows.Forms.ListBox
    Friend WithEvents lstOperators As System.Windows.Forms.ListBox
    Friend WithEvents btnRemoveRule As System.Windows.Forms.Button
    Friend WithEvents tab_StatCrew2_A As System.Windows.Forms.TabPage
    Friend WithEvents tab_StatCrew2_B As System.Windows.Forms.TabPage
    Friend WithEvents cbox_SCFields2_A As System.Windows.Forms.ComboBox
    Friend WithEvents cbox_SCFields2_B As System.Windows.Forms.ComboBox
    Friend WithEvents tab_DateTime_A As System.Windows.Forms.TabPage
    Friend WithEvents tab_DateTimes_B As System.Windows.Forms.TabPage
    Friend WithEvents cbox_DateTimeA As System.Windows.Forms.ComboBox
    Friend WithEvents cbox_DateTimeB As System.Windows.Forms.ComboBox
    Friend WithEvents tab_RTD3_A As System.Windows.Forms.TabPage
    Friend WithEvents cbox_Data3_A As System.Windows.Forms.ComboBox
    Friend WithEvents tab_RTD4_A As System.Windows.Forms.TabPage
    Friend WithEvents cbox_Data4_A As System.Windows.Forms.ComboBox
    Friend WithEvents tab_RTD3_B As System.Windows.Forms.TabPage
    Friend WithEvents tab_RTD4_B As System.Windows.Forms.TabPage
    Friend WithEvents cbox_Data3_B As System.Windows.Forms.ComboBox
    Friend WithEvents cbox_Data4_B As System.Windows.Forms.ComboBox
End Class
