<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class diaRTDSubscribe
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tab_Data = New System.Windows.Forms.TabControl()
        Me.tab_RTD1 = New System.Windows.Forms.TabPage()
        Me.btnRemoveRTD1_Subscription = New System.Windows.Forms.Button()
        Me.cbox_Data1 = New System.Windows.Forms.ComboBox()
        Me.tab_RTD2 = New System.Windows.Forms.TabPage()
        Me.btnRemoveRTD2_Subscription = New System.Windows.Forms.Button()
        Me.cbox_Data2 = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.tab_Data.SuspendLayout()
        Me.tab_RTD1.SuspendLayout()
        Me.tab_RTD2.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'tab_Data
        '
        Me.tab_Data.Appearance = System.Windows.Forms.TabAppearance.Buttons
        Me.tab_Data.Controls.Add(Me.tab_RTD1)
        Me.tab_Data.Controls.Add(Me.tab_RTD2)
        Me.tab_Data.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tab_Data.Location = New System.Drawing.Point(8, 12)
        Me.tab_Data.Name = "tab_Data"
        Me.tab_Data.SelectedIndex = 0
        Me.tab_Data.Size = New System.Drawing.Size(256, 109)
        Me.tab_Data.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.tab_Data.TabIndex = 22
        '
        'tab_RTD1
        '
        Me.tab_RTD1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tab_RTD1.Controls.Add(Me.btnRemoveRTD1_Subscription)
        Me.tab_RTD1.Controls.Add(Me.cbox_Data1)
        Me.tab_RTD1.ForeColor = System.Drawing.Color.White
        Me.tab_RTD1.Location = New System.Drawing.Point(4, 26)
        Me.tab_RTD1.Name = "tab_RTD1"
        Me.tab_RTD1.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_RTD1.Size = New System.Drawing.Size(248, 79)
        Me.tab_RTD1.TabIndex = 0
        Me.tab_RTD1.Text = "RTD1"
        '
        'btnRemoveRTD1_Subscription
        '
        Me.btnRemoveRTD1_Subscription.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRemoveRTD1_Subscription.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRemoveRTD1_Subscription.ForeColor = System.Drawing.Color.Red
        Me.btnRemoveRTD1_Subscription.Location = New System.Drawing.Point(219, 6)
        Me.btnRemoveRTD1_Subscription.Name = "btnRemoveRTD1_Subscription"
        Me.btnRemoveRTD1_Subscription.Size = New System.Drawing.Size(23, 22)
        Me.btnRemoveRTD1_Subscription.TabIndex = 21
        Me.btnRemoveRTD1_Subscription.Text = "X"
        Me.btnRemoveRTD1_Subscription.UseVisualStyleBackColor = True
        '
        'cbox_Data1
        '
        Me.cbox_Data1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_Data1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_Data1.ForeColor = System.Drawing.Color.White
        Me.cbox_Data1.FormattingEnabled = True
        Me.cbox_Data1.Location = New System.Drawing.Point(3, 6)
        Me.cbox_Data1.Name = "cbox_Data1"
        Me.cbox_Data1.Size = New System.Drawing.Size(213, 22)
        Me.cbox_Data1.TabIndex = 20
        Me.cbox_Data1.Visible = False
        '
        'tab_RTD2
        '
        Me.tab_RTD2.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tab_RTD2.Controls.Add(Me.btnRemoveRTD2_Subscription)
        Me.tab_RTD2.Controls.Add(Me.cbox_Data2)
        Me.tab_RTD2.ForeColor = System.Drawing.Color.White
        Me.tab_RTD2.Location = New System.Drawing.Point(4, 26)
        Me.tab_RTD2.Name = "tab_RTD2"
        Me.tab_RTD2.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_RTD2.Size = New System.Drawing.Size(248, 79)
        Me.tab_RTD2.TabIndex = 4
        Me.tab_RTD2.Text = "RTD2"
        '
        'btnRemoveRTD2_Subscription
        '
        Me.btnRemoveRTD2_Subscription.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRemoveRTD2_Subscription.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRemoveRTD2_Subscription.ForeColor = System.Drawing.Color.Red
        Me.btnRemoveRTD2_Subscription.Location = New System.Drawing.Point(219, 6)
        Me.btnRemoveRTD2_Subscription.Name = "btnRemoveRTD2_Subscription"
        Me.btnRemoveRTD2_Subscription.Size = New System.Drawing.Size(23, 22)
        Me.btnRemoveRTD2_Subscription.TabIndex = 22
        Me.btnRemoveRTD2_Subscription.Text = "X"
        Me.btnRemoveRTD2_Subscription.UseVisualStyleBackColor = True
        '
        'cbox_Data2
        '
        Me.cbox_Data2.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_Data2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_Data2.ForeColor = System.Drawing.Color.White
        Me.cbox_Data2.FormattingEnabled = True
        Me.cbox_Data2.Location = New System.Drawing.Point(3, 6)
        Me.cbox_Data2.Name = "cbox_Data2"
        Me.cbox_Data2.Size = New System.Drawing.Size(213, 22)
        Me.cbox_Data2.TabIndex = 21
        Me.cbox_Data2.Visible = False
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.btnOK, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btnCancel, 1, 0)
        Me.TableLayoutPanel2.ForeColor = System.Drawing.Color.White
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(75, 134)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(189, 44)
        Me.TableLayoutPanel2.TabIndex = 23
        '
        'btnOK
        '
        Me.btnOK.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnOK.BackgroundImage = My.Resources.Resources.Knob_Valid_Green
        Me.btnOK.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnOK.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.btnOK.FlatAppearance.BorderSize = 0
        Me.btnOK.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnOK.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOK.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.Location = New System.Drawing.Point(13, 5)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(67, 34)
        Me.btnOK.TabIndex = 0
        Me.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnCancel.BackgroundImage = My.Resources.Resources.Knob_Cancel
        Me.btnCancel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.btnCancel.FlatAppearance.BorderSize = 0
        Me.btnCancel.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnCancel.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(101, 5)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 34)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'diaRTDSubscribe
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(273, 190)
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.Controls.Add(Me.tab_Data)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "diaRTDSubscribe"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Subscribe"
        Me.tab_Data.ResumeLayout(False)
        Me.tab_RTD1.ResumeLayout(False)
        Me.tab_RTD2.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
