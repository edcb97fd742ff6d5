<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class diaMediaButtonSchedule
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
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.myGbxScheduleOptions = New IxmeVik.myGroupbox()
        Me.lblExeTime = New System.Windows.Forms.Label()
        Me.lblUntil = New System.Windows.Forms.Label()
        Me.lblDates = New System.Windows.Forms.Label()
        Me.dtPicker_Time = New System.Windows.Forms.DateTimePicker()
        Me.dtPicker_End = New System.Windows.Forms.DateTimePicker()
        Me.dtPicker_Start = New System.Windows.Forms.DateTimePicker()
        Me.myGbxRecur = New IxmeVik.myGroupbox()
        Me.chkSaturday = New System.Windows.Forms.CheckBox()
        Me.chkFriday = New System.Windows.Forms.CheckBox()
        Me.chkThursday = New System.Windows.Forms.CheckBox()
        Me.chkWednesday = New System.Windows.Forms.CheckBox()
        Me.chkTuesday = New System.Windows.Forms.CheckBox()
        Me.chkMonday = New System.Windows.Forms.CheckBox()
        Me.chKSunday = New System.Windows.Forms.CheckBox()
        Me.chkItemIsScheduled = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.myGbxScheduleOptions.SuspendLayout()
        Me.myGbxRecur.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(333, 405)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(228, 51)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.BackgroundImage = My.Resources.Resources.Knob_Cancel
        Me.Cancel_Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Cancel_Button.FlatAppearance.BorderSize = 0
        Me.Cancel_Button.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.Cancel_Button.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.Cancel_Button.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.Cancel_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Cancel_Button.ForeColor = System.Drawing.Color.White
        Me.Cancel_Button.Location = New System.Drawing.Point(134, 5)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(73, 40)
        Me.Cancel_Button.TabIndex = 3
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.BackColor = System.Drawing.Color.Transparent
        Me.OK_Button.BackgroundImage = My.Resources.Resources.Knob_Valid_Green
        Me.OK_Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.OK_Button.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.OK_Button.FlatAppearance.BorderSize = 0
        Me.OK_Button.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.OK_Button.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.OK_Button.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.OK_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OK_Button.ForeColor = System.Drawing.Color.White
        Me.OK_Button.Location = New System.Drawing.Point(18, 5)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(78, 41)
        Me.OK_Button.TabIndex = 2
        Me.OK_Button.Text = "OK"
        Me.OK_Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.OK_Button.UseVisualStyleBackColor = False
        '
        'myGbxScheduleOptions
        '
        Me.myGbxScheduleOptions.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.myGbxScheduleOptions.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.myGbxScheduleOptions.Controls.Add(Me.lblExeTime)
        Me.myGbxScheduleOptions.Controls.Add(Me.lblUntil)
        Me.myGbxScheduleOptions.Controls.Add(Me.lblDates)
        Me.myGbxScheduleOptions.Controls.Add(Me.dtPicker_Time)
        Me.myGbxScheduleOptions.Controls.Add(Me.dtPicker_End)
        Me.myGbxScheduleOptions.Controls.Add(Me.dtPicker_Start)
        Me.myGbxScheduleOptions.DrawGroupBorder = True
        Me.myGbxScheduleOptions.Enabled = False
        Me.myGbxScheduleOptions.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.myGbxScheduleOptions.ForeColor = System.Drawing.Color.White
        Me.myGbxScheduleOptions.GroupBorderColor = System.Drawing.Color.DimGray
        Me.myGbxScheduleOptions.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.myGbxScheduleOptions.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.myGbxScheduleOptions.Location = New System.Drawing.Point(12, 51)
        Me.myGbxScheduleOptions.Name = "myGbxScheduleOptions"
        Me.myGbxScheduleOptions.Size = New System.Drawing.Size(538, 165)
        Me.myGbxScheduleOptions.TabIndex = 2
        Me.myGbxScheduleOptions.TabStop = False
        Me.myGbxScheduleOptions.Text = "Schedule Parameters"
        Me.myGbxScheduleOptions.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.myGbxScheduleOptions.TextBorderColor = System.Drawing.Color.Black
        '
        'lblExeTime
        '
        Me.lblExeTime.AutoSize = True
        Me.lblExeTime.Location = New System.Drawing.Point(78, 59)
        Me.lblExeTime.Name = "lblExeTime"
        Me.lblExeTime.Size = New System.Drawing.Size(67, 16)
        Me.lblExeTime.TabIndex = 9
        Me.lblExeTime.Text = "Run Time:"
        '
        'lblUntil
        '
        Me.lblUntil.AutoSize = True
        Me.lblUntil.Location = New System.Drawing.Point(269, 27)
        Me.lblUntil.Name = "lblUntil"
        Me.lblUntil.Size = New System.Drawing.Size(34, 16)
        Me.lblUntil.TabIndex = 8
        Me.lblUntil.Text = "Unitl"
        '
        'lblDates
        '
        Me.lblDates.AutoSize = True
        Me.lblDates.Location = New System.Drawing.Point(6, 28)
        Me.lblDates.Name = "lblDates"
        Me.lblDates.Size = New System.Drawing.Size(154, 16)
        Me.lblDates.TabIndex = 7
        Me.lblDates.Text = "Valid Date Range: FROM"
        '
        'dtPicker_Time
        '
        Me.dtPicker_Time.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtPicker_Time.Location = New System.Drawing.Point(163, 52)
        Me.dtPicker_Time.Name = "dtPicker_Time"
        Me.dtPicker_Time.Size = New System.Drawing.Size(100, 22)
        Me.dtPicker_Time.TabIndex = 6
        '
        'dtPicker_End
        '
        Me.dtPicker_End.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtPicker_End.Location = New System.Drawing.Point(303, 19)
        Me.dtPicker_End.Name = "dtPicker_End"
        Me.dtPicker_End.Size = New System.Drawing.Size(100, 22)
        Me.dtPicker_End.TabIndex = 5
        '
        'dtPicker_Start
        '
        Me.dtPicker_Start.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtPicker_Start.Location = New System.Drawing.Point(163, 20)
        Me.dtPicker_Start.Name = "dtPicker_Start"
        Me.dtPicker_Start.Size = New System.Drawing.Size(100, 22)
        Me.dtPicker_Start.TabIndex = 4
        '
        'myGbxRecur
        '
        Me.myGbxRecur.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.myGbxRecur.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.myGbxRecur.Controls.Add(Me.chkSaturday)
        Me.myGbxRecur.Controls.Add(Me.chkFriday)
        Me.myGbxRecur.Controls.Add(Me.chkThursday)
        Me.myGbxRecur.Controls.Add(Me.chkWednesday)
        Me.myGbxRecur.Controls.Add(Me.chkTuesday)
        Me.myGbxRecur.Controls.Add(Me.chkMonday)
        Me.myGbxRecur.Controls.Add(Me.chKSunday)
        Me.myGbxRecur.DrawGroupBorder = True
        Me.myGbxRecur.Enabled = False
        Me.myGbxRecur.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.myGbxRecur.ForeColor = System.Drawing.Color.White
        Me.myGbxRecur.GroupBorderColor = System.Drawing.Color.DimGray
        Me.myGbxRecur.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.myGbxRecur.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.myGbxRecur.Location = New System.Drawing.Point(10, 222)
        Me.myGbxRecur.Name = "myGbxRecur"
        Me.myGbxRecur.Size = New System.Drawing.Size(540, 52)
        Me.myGbxRecur.TabIndex = 10
        Me.myGbxRecur.TabStop = False
        Me.myGbxRecur.Text = "Recurrence"
        Me.myGbxRecur.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.myGbxRecur.TextBorderColor = System.Drawing.Color.Black
        '
        'chkSaturday
        '
        Me.chkSaturday.AutoSize = True
        Me.chkSaturday.Location = New System.Drawing.Point(455, 20)
        Me.chkSaturday.Name = "chkSaturday"
        Me.chkSaturday.Size = New System.Drawing.Size(79, 20)
        Me.chkSaturday.TabIndex = 14
        Me.chkSaturday.Text = "Saturday"
        Me.chkSaturday.UseVisualStyleBackColor = True
        '
        'chkFriday
        '
        Me.chkFriday.AutoSize = True
        Me.chkFriday.Location = New System.Drawing.Point(393, 20)
        Me.chkFriday.Name = "chkFriday"
        Me.chkFriday.Size = New System.Drawing.Size(63, 20)
        Me.chkFriday.TabIndex = 13
        Me.chkFriday.Text = "Friday"
        Me.chkFriday.UseVisualStyleBackColor = True
        '
        'chkThursday
        '
        Me.chkThursday.AutoSize = True
        Me.chkThursday.Location = New System.Drawing.Point(315, 20)
        Me.chkThursday.Name = "chkThursday"
        Me.chkThursday.Size = New System.Drawing.Size(80, 20)
        Me.chkThursday.TabIndex = 12
        Me.chkThursday.Text = "Thursday"
        Me.chkThursday.UseVisualStyleBackColor = True
        '
        'chkWednesday
        '
        Me.chkWednesday.AutoSize = True
        Me.chkWednesday.Location = New System.Drawing.Point(224, 20)
        Me.chkWednesday.Name = "chkWednesday"
        Me.chkWednesday.Size = New System.Drawing.Size(96, 20)
        Me.chkWednesday.TabIndex = 11
        Me.chkWednesday.Text = "Wednesday"
        Me.chkWednesday.UseVisualStyleBackColor = True
        '
        'chkTuesday
        '
        Me.chkTuesday.AutoSize = True
        Me.chkTuesday.Location = New System.Drawing.Point(149, 20)
        Me.chkTuesday.Name = "chkTuesday"
        Me.chkTuesday.Size = New System.Drawing.Size(76, 20)
        Me.chkTuesday.TabIndex = 10
        Me.chkTuesday.Text = "Tuesday"
        Me.chkTuesday.UseVisualStyleBackColor = True
        '
        'chkMonday
        '
        Me.chkMonday.AutoSize = True
        Me.chkMonday.Location = New System.Drawing.Point(77, 20)
        Me.chkMonday.Name = "chkMonday"
        Me.chkMonday.Size = New System.Drawing.Size(73, 20)
        Me.chkMonday.TabIndex = 9
        Me.chkMonday.Text = "Monday"
        Me.chkMonday.UseVisualStyleBackColor = True
        '
        'chKSunday
        '
        Me.chKSunday.AutoSize = True
        Me.chKSunday.Location = New System.Drawing.Point(7, 20)
        Me.chKSunday.Name = "chKSunday"
        Me.chKSunday.Size = New System.Drawing.Size(71, 20)
        Me.chKSunday.TabIndex = 8
        Me.chKSunday.Text = "Sunday"
        Me.chKSunday.UseVisualStyleBackColor = True
        '
        'chkItemIsScheduled
        '
        Me.chkItemIsScheduled.AutoSize = True
        Me.chkItemIsScheduled.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkItemIsScheduled.ForeColor = System.Drawing.Color.White
        Me.chkItemIsScheduled.Location = New System.Drawing.Point(183, 13)
        Me.chkItemIsScheduled.Name = "chkItemIsScheduled"
        Me.chkItemIsScheduled.Size = New System.Drawing.Size(131, 20)
        Me.chkItemIsScheduled.TabIndex = 11
        Me.chkItemIsScheduled.Text = "Item is Scheduled"
        Me.chkItemIsScheduled.UseVisualStyleBackColor = True
        '
        'diaMediaButtonSchedule
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(562, 457)
        Me.Controls.Add(Me.chkItemIsScheduled)
        Me.Controls.Add(Me.myGbxRecur)
        Me.Controls.Add(Me.myGbxScheduleOptions)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "diaMediaButtonSchedule"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Media Button Schedule"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.myGbxScheduleOptions.ResumeLayout(False)
        Me.myGbxScheduleOptions.PerformLayout()
        Me.myGbxRecur.ResumeLayout(False)
        Me.myGbxRecur.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents myGbxScheduleOptions As myGroupbox
    Friend WithEvents lblExeTime As System.Windows.Forms.Label
    Friend WithEvents lblUntil As System.Windows.Forms.Label
    Friend WithEvents lblDates As System.Windows.Forms.Label
    Friend WithEvents dtPicker_Time As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtPicker_End As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtPicker_Start As System.Windows.Forms.DateTimePicker
    Friend WithEvents myGbxRecur As myGroupbox
    Friend WithEvents chkSaturday As CheckBox
    Friend WithEvents chkFriday As CheckBox
    Friend WithEvents chkThursday As CheckBox
    Friend WithEvents chkWednesday As CheckBox
    Friend WithEvents chkTuesday As CheckBox
    Friend WithEvents chkMonday As CheckBox
    Friend WithEvents chKSunday As CheckBox
    Friend WithEvents chkItemIsScheduled As CheckBox
End Class
