<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class diaShowBtnPgs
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
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.lstButtonPages = New System.Windows.Forms.ListBox()
        Me.cmenu_ButtonPage = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DeleteButtonPageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblFilter = New System.Windows.Forms.Label()
        Me.txtFilterNames = New System.Windows.Forms.TextBox()
        Me.pbxSearch = New System.Windows.Forms.PictureBox()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.cmenu_ButtonPage.SuspendLayout()
        CType(Me.pbxSearch, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.TableLayoutPanel1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TableLayoutPanel1.ForeColor = System.Drawing.Color.White
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(255, 364)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(175, 45)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.BackgroundImage = My.Resources.Resources.Knob_Valid_Green
        Me.OK_Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.OK_Button.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.OK_Button.FlatAppearance.BorderSize = 0
        Me.OK_Button.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.OK_Button.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.OK_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OK_Button.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OK_Button.Location = New System.Drawing.Point(3, 5)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(81, 34)
        Me.OK_Button.TabIndex = 2
        Me.OK_Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.BackgroundImage = My.Resources.Resources.Knob_Cancel
        Me.Cancel_Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Cancel_Button.FlatAppearance.BorderSize = 0
        Me.Cancel_Button.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.Cancel_Button.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.Cancel_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Cancel_Button.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cancel_Button.Location = New System.Drawing.Point(90, 5)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(82, 34)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lstButtonPages
        '
        Me.lstButtonPages.BackColor = System.Drawing.Color.Black
        Me.lstButtonPages.ContextMenuStrip = Me.cmenu_ButtonPage
        Me.lstButtonPages.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstButtonPages.ForeColor = System.Drawing.Color.White
        Me.lstButtonPages.FormattingEnabled = True
        Me.lstButtonPages.ItemHeight = 19
        Me.lstButtonPages.Location = New System.Drawing.Point(25, 69)
        Me.lstButtonPages.Name = "lstButtonPages"
        Me.lstButtonPages.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstButtonPages.Size = New System.Drawing.Size(405, 289)
        Me.lstButtonPages.TabIndex = 1
        '
        'cmenu_ButtonPage
        '
        Me.cmenu_ButtonPage.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeleteButtonPageToolStripMenuItem})
        Me.cmenu_ButtonPage.Name = "cmenu_ButtonPage"
        Me.cmenu_ButtonPage.Size = New System.Drawing.Size(176, 26)
        '
        'DeleteButtonPageToolStripMenuItem
        '
        Me.DeleteButtonPageToolStripMenuItem.Name = "DeleteButtonPageToolStripMenuItem"
        Me.DeleteButtonPageToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.DeleteButtonPageToolStripMenuItem.Text = "Delete Button Page"
        '
        'lblFilter
        '
        Me.lblFilter.AutoSize = True
        Me.lblFilter.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFilter.ForeColor = System.Drawing.Color.White
        Me.lblFilter.Location = New System.Drawing.Point(22, 18)
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.Size = New System.Drawing.Size(158, 16)
        Me.lblFilter.TabIndex = 6
        Me.lblFilter.Text = "Filter Button Page Names"
        '
        'txtFilterNames
        '
        Me.txtFilterNames.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFilterNames.Location = New System.Drawing.Point(25, 37)
        Me.txtFilterNames.Name = "txtFilterNames"
        Me.txtFilterNames.Size = New System.Drawing.Size(373, 26)
        Me.txtFilterNames.TabIndex = 5
        '
        'pbxSearch
        '
        Me.pbxSearch.BackgroundImage = My.Resources.Resources.search24
        Me.pbxSearch.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbxSearch.Location = New System.Drawing.Point(404, 39)
        Me.pbxSearch.Name = "pbxSearch"
        Me.pbxSearch.Size = New System.Drawing.Size(24, 24)
        Me.pbxSearch.TabIndex = 7
        Me.pbxSearch.TabStop = False
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnDelete.BackgroundImage = My.Resources.Resources.trashcan_red_32_32
        Me.btnDelete.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnDelete.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.btnDelete.FlatAppearance.BorderSize = 0
        Me.btnDelete.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnDelete.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnDelete.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDelete.Location = New System.Drawing.Point(25, 375)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(67, 35)
        Me.btnDelete.TabIndex = 8
        Me.btnDelete.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnDelete.Visible = False
        '
        'diaShowBtnPgs
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(454, 422)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.lblFilter)
        Me.Controls.Add(Me.pbxSearch)
        Me.Controls.Add(Me.txtFilterNames)
        Me.Controls.Add(Me.lstButtonPages)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "diaShowBtnPgs"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Existing Button Page"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.cmenu_ButtonPage.ResumeLayout(False)
        CType(Me.pbxSearch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents lstButtonPages As System.Windows.Forms.ListBox
    Friend WithEvents cmenu_ButtonPage As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DeleteButtonPageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents lblFilter As System.Windows.Forms.Label
    Friend WithEvents txtFilterNames As System.Windows.Forms.TextBox
    Friend WithEvents pbxSearch As System.Windows.Forms.PictureBox
    Friend WithEvents btnDelete As System.Windows.Forms.Button

End Class
