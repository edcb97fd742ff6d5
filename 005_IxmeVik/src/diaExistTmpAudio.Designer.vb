<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class diaExistTmpAudio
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
        Me.components = New System.ComponentModel.Container()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.CnxtMnu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtSelectedTemplatePath = New System.Windows.Forms.TextBox()
        Me.txtFilterNames = New System.Windows.Forms.TextBox()
        Me.lblFilter = New System.Windows.Forms.Label()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.pbxSearch = New System.Windows.Forms.PictureBox()
        Me.dgvFileList = New System.Windows.Forms.DataGridView()
        Me.tmrAutoClose = New System.Windows.Forms.Timer(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.CnxtMnu.SuspendLayout()
        CType(Me.pbxSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvFileList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.ForeColor = System.Drawing.Color.White
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(267, 365)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(175, 45)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.BackgroundImage = Global.IxmeVik.My.Resources.Resources.Knob_Cancel
        Me.Cancel_Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Cancel_Button.FlatAppearance.BorderSize = 0
        Me.Cancel_Button.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.Cancel_Button.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.Cancel_Button.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.Cancel_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Cancel_Button.Location = New System.Drawing.Point(95, 5)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(72, 35)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.BackgroundImage = Global.IxmeVik.My.Resources.Resources.Knob_Valid_Green
        Me.OK_Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.OK_Button.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.OK_Button.FlatAppearance.BorderSize = 0
        Me.OK_Button.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.OK_Button.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.OK_Button.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.OK_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OK_Button.Location = New System.Drawing.Point(10, 5)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 35)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CnxtMnu
        '
        Me.CnxtMnu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeleteToolStripMenuItem})
        Me.CnxtMnu.Name = "CnxtMnu"
        Me.CnxtMnu.Size = New System.Drawing.Size(108, 26)
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'txtSelectedTemplatePath
        '
        Me.txtSelectedTemplatePath.Font = New System.Drawing.Font("Arial", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSelectedTemplatePath.Location = New System.Drawing.Point(153, 11)
        Me.txtSelectedTemplatePath.Name = "txtSelectedTemplatePath"
        Me.txtSelectedTemplatePath.Size = New System.Drawing.Size(289, 17)
        Me.txtSelectedTemplatePath.TabIndex = 2
        Me.txtSelectedTemplatePath.Visible = False
        '
        'txtFilterNames
        '
        Me.txtFilterNames.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFilterNames.Location = New System.Drawing.Point(12, 37)
        Me.txtFilterNames.Name = "txtFilterNames"
        Me.txtFilterNames.Size = New System.Drawing.Size(400, 22)
        Me.txtFilterNames.TabIndex = 3
        '
        'lblFilter
        '
        Me.lblFilter.AutoSize = True
        Me.lblFilter.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFilter.ForeColor = System.Drawing.Color.White
        Me.lblFilter.Location = New System.Drawing.Point(9, 18)
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.Size = New System.Drawing.Size(138, 16)
        Me.lblFilter.TabIndex = 4
        Me.lblFilter.Text = "Filter Template Names"
        '
        'btnDelete
        '
        Me.btnDelete.AllowDrop = True
        Me.btnDelete.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnDelete.BackgroundImage = Global.IxmeVik.My.Resources.Resources.trash_48_closed
        Me.btnDelete.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnDelete.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.btnDelete.FlatAppearance.BorderSize = 0
        Me.btnDelete.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnDelete.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnDelete.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDelete.Location = New System.Drawing.Point(17, 364)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(48, 48)
        Me.btnDelete.TabIndex = 5
        Me.btnDelete.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnDelete.Visible = False
        '
        'pbxSearch
        '
        Me.pbxSearch.BackgroundImage = Global.IxmeVik.My.Resources.Resources.search24
        Me.pbxSearch.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbxSearch.Location = New System.Drawing.Point(418, 39)
        Me.pbxSearch.Name = "pbxSearch"
        Me.pbxSearch.Size = New System.Drawing.Size(24, 24)
        Me.pbxSearch.TabIndex = 8
        Me.pbxSearch.TabStop = False
        '
        'dgvFileList
        '
        Me.dgvFileList.AllowUserToAddRows = False
        Me.dgvFileList.AllowUserToDeleteRows = False
        Me.dgvFileList.AllowUserToResizeColumns = True
        Me.dgvFileList.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvFileList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.dgvFileList.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleHorizontal
        Me.dgvFileList.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.dgvFileList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFileList.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvFileList.EnableHeadersVisualStyles = False
        Me.dgvFileList.Location = New System.Drawing.Point(12, 69)
        Me.dgvFileList.Name = "dgvFileList"
        Me.dgvFileList.ReadOnly = True
        Me.dgvFileList.RowHeadersVisible = False
        Me.dgvFileList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvFileList.Size = New System.Drawing.Size(430, 290)
        Me.dgvFileList.TabIndex = 9
        '
        'tmrAutoClose
        '
        Me.tmrAutoClose.Interval = 1000
        '
        'diaExistTmpAudio
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(454, 422)
        Me.Controls.Add(Me.dgvFileList)
        Me.Controls.Add(Me.pbxSearch)
        Me.Controls.Add(Me.lblFilter)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.txtFilterNames)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.txtSelectedTemplatePath)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "diaExistTmpAudio"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Existing..."
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.CnxtMnu.ResumeLayout(False)
        CType(Me.pbxSearch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvFileList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents txtSelectedTemplatePath As System.Windows.Forms.TextBox
    Friend WithEvents CnxtMnu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtFilterNames As System.Windows.Forms.TextBox
    Friend WithEvents lblFilter As System.Windows.Forms.Label
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents pbxSearch As System.Windows.Forms.PictureBox
    Friend WithEvents dgvFileList As System.Windows.Forms.DataGridView
    Friend WithEvents tmrAutoClose As System.Windows.Forms.Timer
End Class
