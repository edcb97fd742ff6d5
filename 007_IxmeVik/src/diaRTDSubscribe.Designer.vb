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
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.tab_Data = New System.Windows.Forms.TabControl()
        Me.tab_RTD1 = New System.Windows.Forms.TabPage()
        Me.btnRemoveRTD1_Subscription = New System.Windows.Forms.Button()
        Me.cbox_Data1 = New System.Windows.Forms.ComboBox()
        Me.tab_RTD2 = New System.Windows.Forms.TabPage()
        Me.btnRemoveRTD2_Subscription = New System.Windows.Forms.Button()
        Me.cbox_Data2 = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.tab_Data.SuspendLayout()
        Me.tab_RTD1.SuspendLayout()
        Me.tab_RTD2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(115, 146)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 31)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.ForeColor = System.Drawing.Color.White
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 25)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.ForeColor = System.Drawing.Color.White
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 25)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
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
        'diaRTDSubscribe
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(273, 191)
        Me.Controls.Add(Me.tab_Data)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "diaRTDSubscribe"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Subscribe"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.tab_Data.ResumeLayout(False)
        Me.tab_RTD1.ResumeLayout(False)
        Me.tab_RTD2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents tab_Data As System.Windows.Forms.TabControl
    Friend WithEvents tab_RTD1 As System.Windows.Forms.TabPage
    Friend WithEvents btnRemoveRTD1_Subscription As System.Windows.Forms.Button
    Friend WithEvents cbox_Data1 As System.Windows.Forms.ComboBox
    Friend WithEvents tab_RTD2 As System.Windows.Forms.TabPage
    Friend WithEvents btnRemoveRTD2_Subscription As System.Windows.Forms.Button
    Friend WithEvents cbox_Data2 As System.Windows.Forms.ComboBox
End Class
