<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class diaRemoteBuilder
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
        Me.btnTestRemoteCommand = New System.Windows.Forms.Button()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnStopTest = New System.Windows.Forms.Button()
        Me.mygbox_TRANSITIONS = New IxmeVik.myGroupbox()
        Me.lstTransitions = New System.Windows.Forms.ListBox()
        Me.mygbox_Resize = New IxmeVik.myGroupbox()
        Me.rb_resize_ZoomCrop = New System.Windows.Forms.RadioButton()
        Me.rb_resize_Zoom = New System.Windows.Forms.RadioButton()
        Me.rb_resize_Stretch = New System.Windows.Forms.RadioButton()
        Me.mygbox_CLOSING = New IxmeVik.myGroupbox()
        Me.rbtn_AutoClose_FALSE = New System.Windows.Forms.RadioButton()
        Me.rbtn_AutoClose_TRUE = New System.Windows.Forms.RadioButton()
        Me.mygbox_Looping = New IxmeVik.myGroupbox()
        Me.rbtn_LoopFalse = New System.Windows.Forms.RadioButton()
        Me.rbtn_LoopTrue = New System.Windows.Forms.RadioButton()
        Me.mygboX_Layer = New IxmeVik.myGroupbox()
        Me.rbtn_BG = New System.Windows.Forms.RadioButton()
        Me.rbtn_FG = New System.Windows.Forms.RadioButton()
        Me.mygbox_SURFACES = New IxmeVik.myGroupbox()
        Me.btnRequestSurfaces = New System.Windows.Forms.Button()
        Me.lstSURFACES = New System.Windows.Forms.ListBox()
        Me.mygbox_CONTENT = New IxmeVik.myGroupbox()
        Me.btnRequestMedia = New System.Windows.Forms.Button()
        Me.lstMEDIA = New System.Windows.Forms.ListBox()
        Me.mygbx_MediaType = New IxmeVik.myGroupbox()
        Me.rbtn_AudioPL = New System.Windows.Forms.RadioButton()
        Me.rbtn_BugPL = New System.Windows.Forms.RadioButton()
        Me.rbtn_Clips = New System.Windows.Forms.RadioButton()
        Me.rbtn_VideoPL = New System.Windows.Forms.RadioButton()
        Me.rbtn_BUGS = New System.Windows.Forms.RadioButton()
        Me.rbtn_AUDIO = New System.Windows.Forms.RadioButton()
        Me.mygboxStopPlay = New IxmeVik.myGroupbox()
        Me.rbtn_PLAY = New System.Windows.Forms.RadioButton()
        Me.rbtn_STOP = New System.Windows.Forms.RadioButton()
        Me.mygbox_TargetServer = New IxmeVik.myGroupbox()
        Me.lstBackupServers = New System.Windows.Forms.ListBox()
        Me.lblBackupServer = New System.Windows.Forms.Label()
        Me.lblPrimaryServer = New System.Windows.Forms.Label()
        Me.lstPrimaryServers = New System.Windows.Forms.ListBox()
        Me.myGbx_HotKey = New IxmeVik.myGroupbox()
        Me.btnClearHotKey = New System.Windows.Forms.Button()
        Me.lblCntrl = New System.Windows.Forms.Label()
        Me.cbox_HotKeyValue = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.mygbox_TRANSITIONS.SuspendLayout()
        Me.mygbox_Resize.SuspendLayout()
        Me.mygbox_CLOSING.SuspendLayout()
        Me.mygbox_Looping.SuspendLayout()
        Me.mygboX_Layer.SuspendLayout()
        Me.mygbox_SURFACES.SuspendLayout()
        Me.mygbox_CONTENT.SuspendLayout()
        Me.mygbx_MediaType.SuspendLayout()
        Me.mygboxStopPlay.SuspendLayout()
        Me.mygbox_TargetServer.SuspendLayout()
        Me.myGbx_HotKey.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnTestRemoteCommand
        '
        Me.btnTestRemoteCommand.Enabled = False
        Me.btnTestRemoteCommand.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTestRemoteCommand.ForeColor = System.Drawing.Color.White
        Me.btnTestRemoteCommand.Location = New System.Drawing.Point(1053, 65)
        Me.btnTestRemoteCommand.Name = "btnTestRemoteCommand"
        Me.btnTestRemoteCommand.Size = New System.Drawing.Size(90, 210)
        Me.btnTestRemoteCommand.TabIndex = 5
        Me.btnTestRemoteCommand.Text = "Test Command"
        Me.btnTestRemoteCommand.UseVisualStyleBackColor = True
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
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(964, 375)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(189, 44)
        Me.TableLayoutPanel2.TabIndex = 6
        '
        'btnOK
        '
        Me.btnOK.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnOK.BackgroundImage = Global.IxmeVik.My.Resources.Resources.Knob_Valid_Green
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
        Me.btnCancel.BackgroundImage = Global.IxmeVik.My.Resources.Resources.Knob_Cancel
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
        'btnStopTest
        '
        Me.btnStopTest.Enabled = False
        Me.btnStopTest.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStopTest.ForeColor = System.Drawing.Color.White
        Me.btnStopTest.Location = New System.Drawing.Point(1053, 9)
        Me.btnStopTest.Name = "btnStopTest"
        Me.btnStopTest.Size = New System.Drawing.Size(90, 37)
        Me.btnStopTest.TabIndex = 8
        Me.btnStopTest.Text = "Stop Test"
        Me.btnStopTest.UseVisualStyleBackColor = True
        Me.btnStopTest.Visible = False
        '
        'mygbox_TRANSITIONS
        '
        Me.mygbox_TRANSITIONS.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.mygbox_TRANSITIONS.BackgroundPanelImage = Global.IxmeVik.My.Resources.Resources.Fade_d_l
        Me.mygbox_TRANSITIONS.Controls.Add(Me.lstTransitions)
        Me.mygbox_TRANSITIONS.DrawGroupBorder = True
        Me.mygbox_TRANSITIONS.ForeColor = System.Drawing.Color.White
        Me.mygbox_TRANSITIONS.GroupBorderColor = System.Drawing.Color.DimGray
        Me.mygbox_TRANSITIONS.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.mygbox_TRANSITIONS.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.mygbox_TRANSITIONS.Location = New System.Drawing.Point(769, 224)
        Me.mygbox_TRANSITIONS.Name = "mygbox_TRANSITIONS"
        Me.mygbox_TRANSITIONS.Size = New System.Drawing.Size(261, 110)
        Me.mygbox_TRANSITIONS.TabIndex = 27
        Me.mygbox_TRANSITIONS.TabStop = False
        Me.mygbox_TRANSITIONS.Text = "Transitions"
        Me.mygbox_TRANSITIONS.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.mygbox_TRANSITIONS.TextBorderColor = System.Drawing.Color.Black
        '
        'lstTransitions
        '
        Me.lstTransitions.BackColor = System.Drawing.Color.Black
        Me.lstTransitions.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstTransitions.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstTransitions.ForeColor = System.Drawing.Color.White
        Me.lstTransitions.FormattingEnabled = True
        Me.lstTransitions.ItemHeight = 16
        Me.lstTransitions.Location = New System.Drawing.Point(5, 19)
        Me.lstTransitions.Name = "lstTransitions"
        Me.lstTransitions.Size = New System.Drawing.Size(250, 66)
        Me.lstTransitions.TabIndex = 0
        '
        'mygbox_Resize
        '
        Me.mygbox_Resize.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.mygbox_Resize.BackgroundPanelImage = Global.IxmeVik.My.Resources.Resources.Fade_d_l
        Me.mygbox_Resize.Controls.Add(Me.rb_resize_ZoomCrop)
        Me.mygbox_Resize.Controls.Add(Me.rb_resize_Zoom)
        Me.mygbox_Resize.Controls.Add(Me.rb_resize_Stretch)
        Me.mygbox_Resize.DrawGroupBorder = True
        Me.mygbox_Resize.ForeColor = System.Drawing.Color.White
        Me.mygbox_Resize.GroupBorderColor = System.Drawing.Color.DimGray
        Me.mygbox_Resize.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.mygbox_Resize.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.mygbox_Resize.Location = New System.Drawing.Point(769, 172)
        Me.mygbox_Resize.Name = "mygbox_Resize"
        Me.mygbox_Resize.Size = New System.Drawing.Size(261, 46)
        Me.mygbox_Resize.TabIndex = 26
        Me.mygbox_Resize.TabStop = False
        Me.mygbox_Resize.Text = "Resize Method"
        Me.mygbox_Resize.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.mygbox_Resize.TextBorderColor = System.Drawing.Color.Black
        '
        'rb_resize_ZoomCrop
        '
        Me.rb_resize_ZoomCrop.AutoSize = True
        Me.rb_resize_ZoomCrop.Location = New System.Drawing.Point(143, 18)
        Me.rb_resize_ZoomCrop.Name = "rb_resize_ZoomCrop"
        Me.rb_resize_ZoomCrop.Size = New System.Drawing.Size(75, 18)
        Me.rb_resize_ZoomCrop.TabIndex = 2
        Me.rb_resize_ZoomCrop.Text = "ZoomCrop"
        Me.rb_resize_ZoomCrop.UseVisualStyleBackColor = True
        '
        'rb_resize_Zoom
        '
        Me.rb_resize_Zoom.AutoSize = True
        Me.rb_resize_Zoom.Location = New System.Drawing.Point(88, 18)
        Me.rb_resize_Zoom.Name = "rb_resize_Zoom"
        Me.rb_resize_Zoom.Size = New System.Drawing.Size(52, 18)
        Me.rb_resize_Zoom.TabIndex = 1
        Me.rb_resize_Zoom.Text = "Zoom"
        Me.rb_resize_Zoom.UseVisualStyleBackColor = True
        '
        'rb_resize_Stretch
        '
        Me.rb_resize_Stretch.AutoSize = True
        Me.rb_resize_Stretch.Checked = True
        Me.rb_resize_Stretch.Location = New System.Drawing.Point(22, 18)
        Me.rb_resize_Stretch.Name = "rb_resize_Stretch"
        Me.rb_resize_Stretch.Size = New System.Drawing.Size(60, 18)
        Me.rb_resize_Stretch.TabIndex = 0
        Me.rb_resize_Stretch.TabStop = True
        Me.rb_resize_Stretch.Text = "Stretch"
        Me.rb_resize_Stretch.UseVisualStyleBackColor = True
        '
        'mygbox_CLOSING
        '
        Me.mygbox_CLOSING.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.mygbox_CLOSING.BackgroundPanelImage = Global.IxmeVik.My.Resources.Resources.Fade_d_l
        Me.mygbox_CLOSING.Controls.Add(Me.rbtn_AutoClose_FALSE)
        Me.mygbox_CLOSING.Controls.Add(Me.rbtn_AutoClose_TRUE)
        Me.mygbox_CLOSING.DrawGroupBorder = True
        Me.mygbox_CLOSING.ForeColor = System.Drawing.Color.White
        Me.mygbox_CLOSING.GroupBorderColor = System.Drawing.Color.DimGray
        Me.mygbox_CLOSING.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.mygbox_CLOSING.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.mygbox_CLOSING.Location = New System.Drawing.Point(769, 119)
        Me.mygbox_CLOSING.Name = "mygbox_CLOSING"
        Me.mygbox_CLOSING.Size = New System.Drawing.Size(261, 47)
        Me.mygbox_CLOSING.TabIndex = 25
        Me.mygbox_CLOSING.TabStop = False
        Me.mygbox_CLOSING.Text = "Clip Closing"
        Me.mygbox_CLOSING.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.mygbox_CLOSING.TextBorderColor = System.Drawing.Color.Black
        '
        'rbtn_AutoClose_FALSE
        '
        Me.rbtn_AutoClose_FALSE.AutoSize = True
        Me.rbtn_AutoClose_FALSE.Location = New System.Drawing.Point(142, 19)
        Me.rbtn_AutoClose_FALSE.Name = "rbtn_AutoClose_FALSE"
        Me.rbtn_AutoClose_FALSE.Size = New System.Drawing.Size(79, 18)
        Me.rbtn_AutoClose_FALSE.TabIndex = 1
        Me.rbtn_AutoClose_FALSE.Text = "Keep Open"
        Me.rbtn_AutoClose_FALSE.UseVisualStyleBackColor = True
        '
        'rbtn_AutoClose_TRUE
        '
        Me.rbtn_AutoClose_TRUE.AutoSize = True
        Me.rbtn_AutoClose_TRUE.Checked = True
        Me.rbtn_AutoClose_TRUE.Location = New System.Drawing.Point(16, 19)
        Me.rbtn_AutoClose_TRUE.Name = "rbtn_AutoClose_TRUE"
        Me.rbtn_AutoClose_TRUE.Size = New System.Drawing.Size(85, 18)
        Me.rbtn_AutoClose_TRUE.TabIndex = 0
        Me.rbtn_AutoClose_TRUE.TabStop = True
        Me.rbtn_AutoClose_TRUE.Text = "Close at End"
        Me.rbtn_AutoClose_TRUE.UseVisualStyleBackColor = True
        '
        'mygbox_Looping
        '
        Me.mygbox_Looping.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.mygbox_Looping.BackgroundPanelImage = Global.IxmeVik.My.Resources.Resources.Fade_d_l
        Me.mygbox_Looping.Controls.Add(Me.rbtn_LoopFalse)
        Me.mygbox_Looping.Controls.Add(Me.rbtn_LoopTrue)
        Me.mygbox_Looping.DrawGroupBorder = True
        Me.mygbox_Looping.ForeColor = System.Drawing.Color.White
        Me.mygbox_Looping.GroupBorderColor = System.Drawing.Color.DimGray
        Me.mygbox_Looping.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.mygbox_Looping.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.mygbox_Looping.Location = New System.Drawing.Point(769, 65)
        Me.mygbox_Looping.Name = "mygbox_Looping"
        Me.mygbox_Looping.Size = New System.Drawing.Size(261, 47)
        Me.mygbox_Looping.TabIndex = 24
        Me.mygbox_Looping.TabStop = False
        Me.mygbox_Looping.Text = "Looping"
        Me.mygbox_Looping.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.mygbox_Looping.TextBorderColor = System.Drawing.Color.Black
        '
        'rbtn_LoopFalse
        '
        Me.rbtn_LoopFalse.AutoSize = True
        Me.rbtn_LoopFalse.Location = New System.Drawing.Point(142, 23)
        Me.rbtn_LoopFalse.Name = "rbtn_LoopFalse"
        Me.rbtn_LoopFalse.Size = New System.Drawing.Size(74, 18)
        Me.rbtn_LoopFalse.TabIndex = 1
        Me.rbtn_LoopFalse.Text = "Play Once"
        Me.rbtn_LoopFalse.UseVisualStyleBackColor = True
        '
        'rbtn_LoopTrue
        '
        Me.rbtn_LoopTrue.AutoSize = True
        Me.rbtn_LoopTrue.Checked = True
        Me.rbtn_LoopTrue.Location = New System.Drawing.Point(16, 19)
        Me.rbtn_LoopTrue.Name = "rbtn_LoopTrue"
        Me.rbtn_LoopTrue.Size = New System.Drawing.Size(49, 18)
        Me.rbtn_LoopTrue.TabIndex = 0
        Me.rbtn_LoopTrue.TabStop = True
        Me.rbtn_LoopTrue.Text = "Loop"
        Me.rbtn_LoopTrue.UseVisualStyleBackColor = True
        '
        'mygboX_Layer
        '
        Me.mygboX_Layer.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.mygboX_Layer.BackgroundPanelImage = Global.IxmeVik.My.Resources.Resources.Fade_d_l
        Me.mygboX_Layer.Controls.Add(Me.rbtn_BG)
        Me.mygboX_Layer.Controls.Add(Me.rbtn_FG)
        Me.mygboX_Layer.DrawGroupBorder = True
        Me.mygboX_Layer.ForeColor = System.Drawing.Color.White
        Me.mygboX_Layer.GroupBorderColor = System.Drawing.Color.DimGray
        Me.mygboX_Layer.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.mygboX_Layer.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.mygboX_Layer.Location = New System.Drawing.Point(769, 12)
        Me.mygboX_Layer.Name = "mygboX_Layer"
        Me.mygboX_Layer.Size = New System.Drawing.Size(261, 47)
        Me.mygboX_Layer.TabIndex = 23
        Me.mygboX_Layer.TabStop = False
        Me.mygboX_Layer.Text = "Layer"
        Me.mygboX_Layer.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.mygboX_Layer.TextBorderColor = System.Drawing.Color.Black
        '
        'rbtn_BG
        '
        Me.rbtn_BG.AutoSize = True
        Me.rbtn_BG.Location = New System.Drawing.Point(142, 23)
        Me.rbtn_BG.Name = "rbtn_BG"
        Me.rbtn_BG.Size = New System.Drawing.Size(114, 18)
        Me.rbtn_BG.TabIndex = 1
        Me.rbtn_BG.Text = "Background Layer"
        Me.rbtn_BG.UseVisualStyleBackColor = True
        '
        'rbtn_FG
        '
        Me.rbtn_FG.AutoSize = True
        Me.rbtn_FG.Checked = True
        Me.rbtn_FG.Location = New System.Drawing.Point(16, 23)
        Me.rbtn_FG.Name = "rbtn_FG"
        Me.rbtn_FG.Size = New System.Drawing.Size(112, 18)
        Me.rbtn_FG.TabIndex = 0
        Me.rbtn_FG.TabStop = True
        Me.rbtn_FG.Text = "Foreground Layer"
        Me.rbtn_FG.UseVisualStyleBackColor = True
        '
        'mygbox_SURFACES
        '
        Me.mygbox_SURFACES.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.mygbox_SURFACES.BackgroundPanelImage = Global.IxmeVik.My.Resources.Resources.Fade_d_l
        Me.mygbox_SURFACES.Controls.Add(Me.btnRequestSurfaces)
        Me.mygbox_SURFACES.Controls.Add(Me.lstSURFACES)
        Me.mygbox_SURFACES.DrawGroupBorder = True
        Me.mygbox_SURFACES.ForeColor = System.Drawing.Color.White
        Me.mygbox_SURFACES.GroupBorderColor = System.Drawing.Color.DimGray
        Me.mygbox_SURFACES.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.mygbox_SURFACES.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.mygbox_SURFACES.Location = New System.Drawing.Point(595, 5)
        Me.mygbox_SURFACES.Name = "mygbox_SURFACES"
        Me.mygbox_SURFACES.Size = New System.Drawing.Size(168, 329)
        Me.mygbox_SURFACES.TabIndex = 22
        Me.mygbox_SURFACES.TabStop = False
        Me.mygbox_SURFACES.Text = "Playout Zones"
        Me.mygbox_SURFACES.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.mygbox_SURFACES.TextBorderColor = System.Drawing.Color.Black
        '
        'btnRequestSurfaces
        '
        Me.btnRequestSurfaces.Enabled = False
        Me.btnRequestSurfaces.Location = New System.Drawing.Point(7, 114)
        Me.btnRequestSurfaces.Name = "btnRequestSurfaces"
        Me.btnRequestSurfaces.Size = New System.Drawing.Size(155, 23)
        Me.btnRequestSurfaces.TabIndex = 2
        Me.btnRequestSurfaces.Text = "Request Zones..."
        Me.btnRequestSurfaces.UseVisualStyleBackColor = True
        '
        'lstSURFACES
        '
        Me.lstSURFACES.BackColor = System.Drawing.Color.Black
        Me.lstSURFACES.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstSURFACES.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstSURFACES.ForeColor = System.Drawing.Color.White
        Me.lstSURFACES.FormattingEnabled = True
        Me.lstSURFACES.ItemHeight = 16
        Me.lstSURFACES.Location = New System.Drawing.Point(6, 19)
        Me.lstSURFACES.Name = "lstSURFACES"
        Me.lstSURFACES.Size = New System.Drawing.Size(156, 82)
        Me.lstSURFACES.TabIndex = 0
        '
        'mygbox_CONTENT
        '
        Me.mygbox_CONTENT.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.mygbox_CONTENT.BackgroundPanelImage = Global.IxmeVik.My.Resources.Resources.Fade_d_l
        Me.mygbox_CONTENT.Controls.Add(Me.btnRequestMedia)
        Me.mygbox_CONTENT.Controls.Add(Me.lstMEDIA)
        Me.mygbox_CONTENT.DrawGroupBorder = True
        Me.mygbox_CONTENT.ForeColor = System.Drawing.Color.White
        Me.mygbox_CONTENT.GroupBorderColor = System.Drawing.Color.DimGray
        Me.mygbox_CONTENT.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.mygbox_CONTENT.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.mygbox_CONTENT.Location = New System.Drawing.Point(383, 5)
        Me.mygbox_CONTENT.Name = "mygbox_CONTENT"
        Me.mygbox_CONTENT.Size = New System.Drawing.Size(206, 329)
        Me.mygbox_CONTENT.TabIndex = 21
        Me.mygbox_CONTENT.TabStop = False
        Me.mygbox_CONTENT.Text = "Media"
        Me.mygbox_CONTENT.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.mygbox_CONTENT.TextBorderColor = System.Drawing.Color.Black
        '
        'btnRequestMedia
        '
        Me.btnRequestMedia.Enabled = False
        Me.btnRequestMedia.Location = New System.Drawing.Point(9, 277)
        Me.btnRequestMedia.Name = "btnRequestMedia"
        Me.btnRequestMedia.Size = New System.Drawing.Size(191, 23)
        Me.btnRequestMedia.TabIndex = 1
        Me.btnRequestMedia.Text = "Request Media..."
        Me.btnRequestMedia.UseVisualStyleBackColor = True
        '
        'lstMEDIA
        '
        Me.lstMEDIA.BackColor = System.Drawing.Color.Black
        Me.lstMEDIA.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstMEDIA.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstMEDIA.ForeColor = System.Drawing.Color.White
        Me.lstMEDIA.FormattingEnabled = True
        Me.lstMEDIA.ItemHeight = 16
        Me.lstMEDIA.Location = New System.Drawing.Point(6, 19)
        Me.lstMEDIA.Name = "lstMEDIA"
        Me.lstMEDIA.Size = New System.Drawing.Size(194, 242)
        Me.lstMEDIA.TabIndex = 0
        '
        'mygbx_MediaType
        '
        Me.mygbx_MediaType.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.mygbx_MediaType.BackgroundPanelImage = Global.IxmeVik.My.Resources.Resources.Fade_d_l
        Me.mygbx_MediaType.Controls.Add(Me.rbtn_AudioPL)
        Me.mygbx_MediaType.Controls.Add(Me.rbtn_BugPL)
        Me.mygbx_MediaType.Controls.Add(Me.rbtn_Clips)
        Me.mygbx_MediaType.Controls.Add(Me.rbtn_VideoPL)
        Me.mygbx_MediaType.Controls.Add(Me.rbtn_BUGS)
        Me.mygbx_MediaType.Controls.Add(Me.rbtn_AUDIO)
        Me.mygbx_MediaType.DrawGroupBorder = True
        Me.mygbx_MediaType.ForeColor = System.Drawing.Color.White
        Me.mygbx_MediaType.GroupBorderColor = System.Drawing.Color.DimGray
        Me.mygbx_MediaType.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.mygbx_MediaType.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.mygbx_MediaType.Location = New System.Drawing.Point(233, 77)
        Me.mygbx_MediaType.Name = "mygbx_MediaType"
        Me.mygbx_MediaType.Size = New System.Drawing.Size(144, 257)
        Me.mygbx_MediaType.TabIndex = 20
        Me.mygbx_MediaType.TabStop = False
        Me.mygbx_MediaType.Text = "Media"
        Me.mygbx_MediaType.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.mygbx_MediaType.TextBorderColor = System.Drawing.Color.Black
        '
        'rbtn_AudioPL
        '
        Me.rbtn_AudioPL.AutoSize = True
        Me.rbtn_AudioPL.Location = New System.Drawing.Point(6, 187)
        Me.rbtn_AudioPL.Name = "rbtn_AudioPL"
        Me.rbtn_AudioPL.Size = New System.Drawing.Size(89, 18)
        Me.rbtn_AudioPL.TabIndex = 6
        Me.rbtn_AudioPL.Text = "Audio Playlist"
        Me.rbtn_AudioPL.UseVisualStyleBackColor = True
        '
        'rbtn_BugPL
        '
        Me.rbtn_BugPL.AutoSize = True
        Me.rbtn_BugPL.Location = New System.Drawing.Point(6, 155)
        Me.rbtn_BugPL.Name = "rbtn_BugPL"
        Me.rbtn_BugPL.Size = New System.Drawing.Size(80, 18)
        Me.rbtn_BugPL.TabIndex = 5
        Me.rbtn_BugPL.Text = "Bug Playlist"
        Me.rbtn_BugPL.UseVisualStyleBackColor = True
        '
        'rbtn_Clips
        '
        Me.rbtn_Clips.AutoSize = True
        Me.rbtn_Clips.Checked = True
        Me.rbtn_Clips.Location = New System.Drawing.Point(6, 27)
        Me.rbtn_Clips.Name = "rbtn_Clips"
        Me.rbtn_Clips.Size = New System.Drawing.Size(117, 18)
        Me.rbtn_Clips.TabIndex = 1
        Me.rbtn_Clips.TabStop = True
        Me.rbtn_Clips.Text = "Videos and Images"
        Me.rbtn_Clips.UseVisualStyleBackColor = True
        '
        'rbtn_VideoPL
        '
        Me.rbtn_VideoPL.AutoSize = True
        Me.rbtn_VideoPL.Location = New System.Drawing.Point(6, 123)
        Me.rbtn_VideoPL.Name = "rbtn_VideoPL"
        Me.rbtn_VideoPL.Size = New System.Drawing.Size(89, 18)
        Me.rbtn_VideoPL.TabIndex = 4
        Me.rbtn_VideoPL.Text = "Video Playlist"
        Me.rbtn_VideoPL.UseVisualStyleBackColor = True
        '
        'rbtn_BUGS
        '
        Me.rbtn_BUGS.AutoSize = True
        Me.rbtn_BUGS.Location = New System.Drawing.Point(6, 59)
        Me.rbtn_BUGS.Name = "rbtn_BUGS"
        Me.rbtn_BUGS.Size = New System.Drawing.Size(95, 18)
        Me.rbtn_BUGS.TabIndex = 2
        Me.rbtn_BUGS.Text = "Bug Templates"
        Me.rbtn_BUGS.UseVisualStyleBackColor = True
        '
        'rbtn_AUDIO
        '
        Me.rbtn_AUDIO.AutoSize = True
        Me.rbtn_AUDIO.Location = New System.Drawing.Point(6, 91)
        Me.rbtn_AUDIO.Name = "rbtn_AUDIO"
        Me.rbtn_AUDIO.Size = New System.Drawing.Size(57, 18)
        Me.rbtn_AUDIO.TabIndex = 3
        Me.rbtn_AUDIO.Text = "AUDIO"
        Me.rbtn_AUDIO.UseVisualStyleBackColor = True
        '
        'mygboxStopPlay
        '
        Me.mygboxStopPlay.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.mygboxStopPlay.BackgroundPanelImage = Global.IxmeVik.My.Resources.Resources.Fade_d_l
        Me.mygboxStopPlay.Controls.Add(Me.rbtn_PLAY)
        Me.mygboxStopPlay.Controls.Add(Me.rbtn_STOP)
        Me.mygboxStopPlay.DrawGroupBorder = True
        Me.mygboxStopPlay.ForeColor = System.Drawing.Color.White
        Me.mygboxStopPlay.GroupBorderColor = System.Drawing.Color.DimGray
        Me.mygboxStopPlay.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.mygboxStopPlay.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.mygboxStopPlay.Location = New System.Drawing.Point(233, 5)
        Me.mygboxStopPlay.Name = "mygboxStopPlay"
        Me.mygboxStopPlay.Size = New System.Drawing.Size(144, 68)
        Me.mygboxStopPlay.TabIndex = 19
        Me.mygboxStopPlay.TabStop = False
        Me.mygboxStopPlay.Text = "Command Type"
        Me.mygboxStopPlay.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.mygboxStopPlay.TextBorderColor = System.Drawing.Color.Black
        '
        'rbtn_PLAY
        '
        Me.rbtn_PLAY.AutoSize = True
        Me.rbtn_PLAY.Checked = True
        Me.rbtn_PLAY.Location = New System.Drawing.Point(6, 47)
        Me.rbtn_PLAY.Name = "rbtn_PLAY"
        Me.rbtn_PLAY.Size = New System.Drawing.Size(52, 18)
        Me.rbtn_PLAY.TabIndex = 1
        Me.rbtn_PLAY.TabStop = True
        Me.rbtn_PLAY.Text = "PLAY"
        Me.rbtn_PLAY.UseVisualStyleBackColor = True
        '
        'rbtn_STOP
        '
        Me.rbtn_STOP.AutoSize = True
        Me.rbtn_STOP.Location = New System.Drawing.Point(6, 23)
        Me.rbtn_STOP.Name = "rbtn_STOP"
        Me.rbtn_STOP.Size = New System.Drawing.Size(52, 18)
        Me.rbtn_STOP.TabIndex = 0
        Me.rbtn_STOP.Text = "STOP"
        Me.rbtn_STOP.UseVisualStyleBackColor = True
        '
        'mygbox_TargetServer
        '
        Me.mygbox_TargetServer.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.mygbox_TargetServer.BackgroundPanelImage = Global.IxmeVik.My.Resources.Resources.Fade_d_l
        Me.mygbox_TargetServer.Controls.Add(Me.lstBackupServers)
        Me.mygbox_TargetServer.Controls.Add(Me.lblBackupServer)
        Me.mygbox_TargetServer.Controls.Add(Me.lblPrimaryServer)
        Me.mygbox_TargetServer.Controls.Add(Me.lstPrimaryServers)
        Me.mygbox_TargetServer.DrawGroupBorder = True
        Me.mygbox_TargetServer.ForeColor = System.Drawing.Color.White
        Me.mygbox_TargetServer.GroupBorderColor = System.Drawing.Color.DimGray
        Me.mygbox_TargetServer.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.mygbox_TargetServer.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.mygbox_TargetServer.Location = New System.Drawing.Point(5, 5)
        Me.mygbox_TargetServer.Name = "mygbox_TargetServer"
        Me.mygbox_TargetServer.Size = New System.Drawing.Size(225, 329)
        Me.mygbox_TargetServer.TabIndex = 17
        Me.mygbox_TargetServer.TabStop = False
        Me.mygbox_TargetServer.Text = "Target Servers"
        Me.mygbox_TargetServer.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.mygbox_TargetServer.TextBorderColor = System.Drawing.Color.Black
        '
        'lstBackupServers
        '
        Me.lstBackupServers.BackColor = System.Drawing.Color.Black
        Me.lstBackupServers.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstBackupServers.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstBackupServers.ForeColor = System.Drawing.Color.White
        Me.lstBackupServers.FormattingEnabled = True
        Me.lstBackupServers.ItemHeight = 16
        Me.lstBackupServers.Location = New System.Drawing.Point(6, 180)
        Me.lstBackupServers.Name = "lstBackupServers"
        Me.lstBackupServers.Size = New System.Drawing.Size(210, 114)
        Me.lstBackupServers.TabIndex = 3
        '
        'lblBackupServer
        '
        Me.lblBackupServer.AutoSize = True
        Me.lblBackupServer.Location = New System.Drawing.Point(3, 163)
        Me.lblBackupServer.Name = "lblBackupServer"
        Me.lblBackupServer.Size = New System.Drawing.Size(139, 14)
        Me.lblBackupServer.TabIndex = 2
        Me.lblBackupServer.Text = "Backup Server [OPTIONAL]"
        '
        'lblPrimaryServer
        '
        Me.lblPrimaryServer.AutoSize = True
        Me.lblPrimaryServer.Location = New System.Drawing.Point(3, 19)
        Me.lblPrimaryServer.Name = "lblPrimaryServer"
        Me.lblPrimaryServer.Size = New System.Drawing.Size(138, 14)
        Me.lblPrimaryServer.TabIndex = 0
        Me.lblPrimaryServer.Text = "Primary Server [REQUIRED]"
        '
        'lstPrimaryServers
        '
        Me.lstPrimaryServers.BackColor = System.Drawing.Color.Black
        Me.lstPrimaryServers.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstPrimaryServers.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstPrimaryServers.ForeColor = System.Drawing.Color.White
        Me.lstPrimaryServers.FormattingEnabled = True
        Me.lstPrimaryServers.ItemHeight = 16
        Me.lstPrimaryServers.Location = New System.Drawing.Point(6, 36)
        Me.lstPrimaryServers.Name = "lstPrimaryServers"
        Me.lstPrimaryServers.Size = New System.Drawing.Size(210, 114)
        Me.lstPrimaryServers.TabIndex = 1
        '
        'myGbx_HotKey
        '
        Me.myGbx_HotKey.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.myGbx_HotKey.BackgroundPanelImage = Global.IxmeVik.My.Resources.Resources.Fade_d_l
        Me.myGbx_HotKey.Controls.Add(Me.btnClearHotKey)
        Me.myGbx_HotKey.Controls.Add(Me.lblCntrl)
        Me.myGbx_HotKey.Controls.Add(Me.cbox_HotKeyValue)
        Me.myGbx_HotKey.DrawGroupBorder = True
        Me.myGbx_HotKey.ForeColor = System.Drawing.Color.White
        Me.myGbx_HotKey.GroupBorderColor = System.Drawing.Color.DimGray
        Me.myGbx_HotKey.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.myGbx_HotKey.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.myGbx_HotKey.Location = New System.Drawing.Point(12, 352)
        Me.myGbx_HotKey.Name = "myGbx_HotKey"
        Me.myGbx_HotKey.Size = New System.Drawing.Size(402, 67)
        Me.myGbx_HotKey.TabIndex = 16
        Me.myGbx_HotKey.TabStop = False
        Me.myGbx_HotKey.Text = "Assign HotKey"
        Me.myGbx_HotKey.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.myGbx_HotKey.TextBorderColor = System.Drawing.Color.Black
        '
        'btnClearHotKey
        '
        Me.btnClearHotKey.BackgroundImage = Global.IxmeVik.My.Resources.Resources.Knob_Cancel
        Me.btnClearHotKey.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnClearHotKey.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnClearHotKey.FlatAppearance.BorderSize = 0
        Me.btnClearHotKey.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClearHotKey.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.btnClearHotKey.Location = New System.Drawing.Point(268, 19)
        Me.btnClearHotKey.Name = "btnClearHotKey"
        Me.btnClearHotKey.Size = New System.Drawing.Size(97, 42)
        Me.btnClearHotKey.TabIndex = 4
        Me.btnClearHotKey.Text = "Remove"
        Me.btnClearHotKey.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClearHotKey.UseVisualStyleBackColor = True
        '
        'lblCntrl
        '
        Me.lblCntrl.AutoSize = True
        Me.lblCntrl.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCntrl.Location = New System.Drawing.Point(16, 29)
        Me.lblCntrl.Name = "lblCntrl"
        Me.lblCntrl.Size = New System.Drawing.Size(72, 18)
        Me.lblCntrl.TabIndex = 2
        Me.lblCntrl.Text = "CNTRL +"
        '
        'cbox_HotKeyValue
        '
        Me.cbox_HotKeyValue.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbox_HotKeyValue.FormattingEnabled = True
        Me.cbox_HotKeyValue.Items.AddRange(New Object() {"NONE", "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z"})
        Me.cbox_HotKeyValue.Location = New System.Drawing.Point(91, 25)
        Me.cbox_HotKeyValue.Name = "cbox_HotKeyValue"
        Me.cbox_HotKeyValue.Size = New System.Drawing.Size(149, 26)
        Me.cbox_HotKeyValue.TabIndex = 0
        Me.cbox_HotKeyValue.Text = "NONE"
        '
        'diaRemoteBuilder
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1160, 431)
        Me.Controls.Add(Me.mygbox_TRANSITIONS)
        Me.Controls.Add(Me.mygbox_Resize)
        Me.Controls.Add(Me.mygbox_CLOSING)
        Me.Controls.Add(Me.mygbox_Looping)
        Me.Controls.Add(Me.mygboX_Layer)
        Me.Controls.Add(Me.mygbox_SURFACES)
        Me.Controls.Add(Me.mygbox_CONTENT)
        Me.Controls.Add(Me.mygbx_MediaType)
        Me.Controls.Add(Me.mygboxStopPlay)
        Me.Controls.Add(Me.mygbox_TargetServer)
        Me.Controls.Add(Me.myGbx_HotKey)
        Me.Controls.Add(Me.btnStopTest)
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.Controls.Add(Me.btnTestRemoteCommand)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "diaRemoteBuilder"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "RemoteBuilder"
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.mygbox_TRANSITIONS.ResumeLayout(False)
        Me.mygbox_Resize.ResumeLayout(False)
        Me.mygbox_Resize.PerformLayout()
        Me.mygbox_CLOSING.ResumeLayout(False)
        Me.mygbox_CLOSING.PerformLayout()
        Me.mygbox_Looping.ResumeLayout(False)
        Me.mygbox_Looping.PerformLayout()
        Me.mygboX_Layer.ResumeLayout(False)
        Me.mygboX_Layer.PerformLayout()
        Me.mygbox_SURFACES.ResumeLayout(False)
        Me.mygbox_CONTENT.ResumeLayout(False)
        Me.mygbx_MediaType.ResumeLayout(False)
        Me.mygbx_MediaType.PerformLayout()
        Me.mygboxStopPlay.ResumeLayout(False)
        Me.mygboxStopPlay.PerformLayout()
        Me.mygbox_TargetServer.ResumeLayout(False)
        Me.mygbox_TargetServer.PerformLayout()
        Me.myGbx_HotKey.ResumeLayout(False)
        Me.myGbx_HotKey.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
