<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Global.System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1726")> _
Partial Class diaExternalDataOverride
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.gbox_DataFields = New IxmeVik.myGroupbox()
        Me.dgvRTDValues = New System.Windows.Forms.DataGridView()
        Me.colIndex = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDesc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRealValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colManual = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Clear = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.btnReload = New System.Windows.Forms.Button()
        Me.gbox_DataFields.SuspendLayout()
        CType(Me.dgvRTDValues, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbox_DataFields
        '
        Me.gbox_DataFields.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbox_DataFields.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.gbox_DataFields.Controls.Add(Me.dgvRTDValues)
        Me.gbox_DataFields.DrawGroupBorder = True
        Me.gbox_DataFields.ForeColor = System.Drawing.Color.White
        Me.gbox_DataFields.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_DataFields.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.gbox_DataFields.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_DataFields.Location = New System.Drawing.Point(14, 15)
        Me.gbox_DataFields.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.gbox_DataFields.Name = "gbox_DataFields"
        Me.gbox_DataFields.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.gbox_DataFields.Size = New System.Drawing.Size(625, 454)
        Me.gbox_DataFields.TabIndex = 8
        Me.gbox_DataFields.TabStop = False
        Me.gbox_DataFields.Text = "Data Fields"
        Me.gbox_DataFields.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_DataFields.TextBorderColor = System.Drawing.Color.Black
        '
        'dgvRTDValues
        '
        Me.dgvRTDValues.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvRTDValues.BackgroundColor = System.Drawing.Color.Black
        Me.dgvRTDValues.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvRTDValues.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.dgvRTDValues.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvRTDValues.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colIndex, Me.colDesc, Me.colRealValue, Me.colManual, Me.Clear})
        Me.dgvRTDValues.Location = New System.Drawing.Point(6, 22)
        Me.dgvRTDValues.Name = "dgvRTDValues"
        Me.dgvRTDValues.RowHeadersVisible = False
        Me.dgvRTDValues.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.DarkGray
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        Me.dgvRTDValues.RowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvRTDValues.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvRTDValues.Size = New System.Drawing.Size(613, 425)
        Me.dgvRTDValues.TabIndex = 0
        '
        'colIndex
        '
        Me.colIndex.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colIndex.HeaderText = "Index"
        Me.colIndex.MinimumWidth = 55
        Me.colIndex.Name = "colIndex"
        Me.colIndex.ReadOnly = True
        Me.colIndex.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colIndex.Width = 55
        '
        'colDesc
        '
        Me.colDesc.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colDesc.HeaderText = "Description"
        Me.colDesc.MinimumWidth = 100
        Me.colDesc.Name = "colDesc"
        Me.colDesc.ReadOnly = True
        Me.colDesc.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colRealValue
        '
        Me.colRealValue.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colRealValue.HeaderText = "Real Value"
        Me.colRealValue.MinimumWidth = 100
        Me.colRealValue.Name = "colRealValue"
        Me.colRealValue.ReadOnly = True
        Me.colRealValue.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colManual
        '
        Me.colManual.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colManual.HeaderText = "Manual Override"
        Me.colManual.MinimumWidth = 155
        Me.colManual.Name = "colManual"
        Me.colManual.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Clear
        '
        Me.Clear.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Red
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.Red
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.White
        Me.Clear.DefaultCellStyle = DataGridViewCellStyle2
        Me.Clear.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Clear.HeaderText = "Clear"
        Me.Clear.Name = "Clear"
        Me.Clear.Width = 44
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel2.ForeColor = System.Drawing.Color.White
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(563, 477)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(87, 55)
        Me.TableLayoutPanel2.TabIndex = 9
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
        Me.OK_Button.Location = New System.Drawing.Point(4, 6)
        Me.OK_Button.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(78, 43)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnReload
        '
        Me.btnReload.Visible = False
        Me.btnReload.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnReload.BackgroundImage = My.Resources.Resources.loop_48
        Me.btnReload.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.btnReload.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.btnReload.FlatAppearance.BorderSize = 0
        Me.btnReload.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnReload.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnReload.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnReload.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnReload.Location = New System.Drawing.Point(20, 483)
        Me.btnReload.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnReload.Name = "btnReload"
        Me.btnReload.Size = New System.Drawing.Size(32, 32)
        Me.btnReload.TabIndex = 11
        Me.btnReload.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'diaExternalDataOverride
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(651, 532)
        Me.Controls.Add(Me.btnReload)
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.Controls.Add(Me.gbox_DataFields)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "diaExternalDataOverride"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "External Data Override"
        Me.gbox_DataFields.ResumeLayout(False)
        CType(Me.dgvRTDValues, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
