<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class diaLinkedProperties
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
        Me.btnRemoveSelected = New System.Windows.Forms.Button()
        Me.lvLinkedItems = New System.Windows.Forms.ListView()
        Me.gbox_HotKey = New System.Windows.Forms.GroupBox()
        Me.btnClearHotKey = New System.Windows.Forms.Button()
        Me.lblCntrl = New System.Windows.Forms.Label()
        Me.cbox_HotKeyValue = New System.Windows.Forms.ComboBox()
        Me.gbox_UserColor = New System.Windows.Forms.GroupBox()
        Me.lblUserSelectedColor = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.gbox_HotKey.SuspendLayout()
        Me.gbox_UserColor.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.ForeColor = System.Drawing.Color.White
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(619, 477)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(62, 43)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.BackgroundImage = My.Resources.Resources.Knob_Valid_Green
        Me.OK_Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.OK_Button.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.OK_Button.FlatAppearance.BorderSize = 0
        Me.OK_Button.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.OK_Button.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.OK_Button.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.OK_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(56, 37)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnRemoveSelected
        '
        Me.btnRemoveSelected.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnRemoveSelected.BackgroundImage = My.Resources.Resources.Knob_Cancel
        Me.btnRemoveSelected.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnRemoveSelected.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.btnRemoveSelected.FlatAppearance.BorderSize = 0
        Me.btnRemoveSelected.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnRemoveSelected.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnRemoveSelected.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnRemoveSelected.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRemoveSelected.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRemoveSelected.ForeColor = System.Drawing.Color.White
        Me.btnRemoveSelected.Location = New System.Drawing.Point(253, 331)
        Me.btnRemoveSelected.Name = "btnRemoveSelected"
        Me.btnRemoveSelected.Size = New System.Drawing.Size(184, 37)
        Me.btnRemoveSelected.TabIndex = 7
        Me.btnRemoveSelected.Text = "Remove Selected"
        Me.btnRemoveSelected.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRemoveSelected.Visible = False
        '
        'lvLinkedItems
        '
        Me.lvLinkedItems.BackColor = System.Drawing.Color.Black
        Me.lvLinkedItems.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvLinkedItems.ForeColor = System.Drawing.Color.White
        Me.lvLinkedItems.Location = New System.Drawing.Point(3, 1)
        Me.lvLinkedItems.MultiSelect = False
        Me.lvLinkedItems.Name = "lvLinkedItems"
        Me.lvLinkedItems.Size = New System.Drawing.Size(680, 324)
        Me.lvLinkedItems.TabIndex = 8
        Me.lvLinkedItems.UseCompatibleStateImageBehavior = False
        Me.lvLinkedItems.View = System.Windows.Forms.View.Details
        '
        'gbox_HotKey
        '
        Me.gbox_HotKey.Controls.Add(Me.btnClearHotKey)
        Me.gbox_HotKey.Controls.Add(Me.lblCntrl)
        Me.gbox_HotKey.Controls.Add(Me.cbox_HotKeyValue)
        Me.gbox_HotKey.ForeColor = System.Drawing.Color.White
        Me.gbox_HotKey.Location = New System.Drawing.Point(3, 414)
        Me.gbox_HotKey.Name = "gbox_HotKey"
        Me.gbox_HotKey.Size = New System.Drawing.Size(338, 55)
        Me.gbox_HotKey.TabIndex = 9
        Me.gbox_HotKey.TabStop = False
        Me.gbox_HotKey.Text = "HotKey Setting"
        '
        'btnClearHotKey
        '
        Me.btnClearHotKey.BackgroundImage = My.Resources.Resources.Knob_Cancel
        Me.btnClearHotKey.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnClearHotKey.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClearHotKey.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClearHotKey.Location = New System.Drawing.Point(238, 13)
        Me.btnClearHotKey.Name = "btnClearHotKey"
        Me.btnClearHotKey.Size = New System.Drawing.Size(91, 32)
        Me.btnClearHotKey.TabIndex = 4
        Me.btnClearHotKey.Text = "Remove"
        Me.btnClearHotKey.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClearHotKey.UseVisualStyleBackColor = True
        '
        'lblCntrl
        '
        Me.lblCntrl.AutoSize = True
        Me.lblCntrl.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCntrl.Location = New System.Drawing.Point(8, 23)
        Me.lblCntrl.Name = "lblCntrl"
        Me.lblCntrl.Size = New System.Drawing.Size(72, 18)
        Me.lblCntrl.TabIndex = 2
        Me.lblCntrl.Text = "CNTRL +"
        '
        'cbox_HotKeyValue
        '
        Me.cbox_HotKeyValue.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbox_HotKeyValue.FormattingEnabled = True
        Me.cbox_HotKeyValue.Location = New System.Drawing.Point(83, 19)
        Me.cbox_HotKeyValue.Name = "cbox_HotKeyValue"
        Me.cbox_HotKeyValue.Size = New System.Drawing.Size(149, 26)
        Me.cbox_HotKeyValue.TabIndex = 0
        '
        'gbox_UserColor
        '
        Me.gbox_UserColor.Controls.Add(Me.lblUserSelectedColor)
        Me.gbox_UserColor.ForeColor = System.Drawing.Color.White
        Me.gbox_UserColor.Location = New System.Drawing.Point(347, 414)
        Me.gbox_UserColor.Name = "gbox_UserColor"
        Me.gbox_UserColor.Size = New System.Drawing.Size(340, 55)
        Me.gbox_UserColor.TabIndex = 10
        Me.gbox_UserColor.TabStop = False
        Me.gbox_UserColor.Text = "User Defined ID Color"
        '
        'lblUserSelectedColor
        '
        Me.lblUserSelectedColor.BackColor = System.Drawing.Color.White
        Me.lblUserSelectedColor.ForeColor = System.Drawing.Color.Black
        Me.lblUserSelectedColor.Location = New System.Drawing.Point(48, 16)
        Me.lblUserSelectedColor.Name = "lblUserSelectedColor"
        Me.lblUserSelectedColor.Size = New System.Drawing.Size(234, 31)
        Me.lblUserSelectedColor.TabIndex = 0
        Me.lblUserSelectedColor.Text = "Set Color ID"
        Me.lblUserSelectedColor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'diaLinkedProperties
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(686, 524)
        Me.Controls.Add(Me.gbox_UserColor)
        Me.Controls.Add(Me.gbox_HotKey)
        Me.Controls.Add(Me.lvLinkedItems)
        Me.Controls.Add(Me.btnRemoveSelected)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "diaLinkedProperties"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Linked Button Items"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.gbox_HotKey.ResumeLayout(False)
        Me.gbox_HotKey.PerformLayout()
        Me.gbox_UserColor.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents btnRemoveSelected As System.Windows.Forms.Button
    Friend WithEvents lvLinkedItems As System.Windows.Forms.ListView
    Friend WithEvents gbox_HotKey As System.Windows.Forms.GroupBox
    Friend WithEvents btnClearHotKey As System.Windows.Forms.Button
    Friend WithEvents lblCntrl As System.Windows.Forms.Label
    Friend WithEvents cbox_HotKeyValue As System.Windows.Forms.ComboBox
    Friend WithEvents gbox_UserColor As System.Windows.Forms.GroupBox
    Friend WithEvents lblUserSelectedColor As System.Windows.Forms.Label
End Class
