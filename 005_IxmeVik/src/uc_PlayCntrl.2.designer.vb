Partial Class uc_PlayCntrl
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(uc_PlayCntrl))
        Me.tmrDraw_FGOverlay = New System.Windows.Forms.Timer(Me.components)
        Me.lblDisplayName = New System.Windows.Forms.Label()
        Me.tmr_FG_ClipPlaylist = New System.Windows.Forms.Timer(Me.components)
        Me.tmrBGClipProperties = New System.Windows.Forms.Timer(Me.components)
        Me.tmr_BG_ClipPlaylist = New System.Windows.Forms.Timer(Me.components)
        Me.tmr_BG_BugPlaylist = New System.Windows.Forms.Timer(Me.components)
        Me.picLock = New System.Windows.Forms.PictureBox()
        Me.tmrFGClipProperties = New System.Windows.Forms.Timer(Me.components)
        Me.tmrTOD_Date_VBLs = New System.Windows.Forms.Timer(Me.components)
        Me.tmrDraw_BGOverlay = New System.Windows.Forms.Timer(Me.components)
        Me.tmr_FG_BugPlaylist = New System.Windows.Forms.Timer(Me.components)
        Me.gbox_BGBug = New IxmeVik.myGroupbox()
        Me.cLblMBtn_Stop_BGBug = New IxmeVik.cLblMediaButton(Me.components)
        Me.gbox_Live = New IxmeVik.myGroupbox()
        Me.picLive_1 = New System.Windows.Forms.PictureBox()
        Me.picLive_2 = New System.Windows.Forms.PictureBox()
        Me.picLive_3 = New System.Windows.Forms.PictureBox()
        Me.picLive_4 = New System.Windows.Forms.PictureBox()
        Me.picLive_PGM = New System.Windows.Forms.PictureBox()
        Me.lblLiveSrcDesc = New System.Windows.Forms.Label()
        Me.pic_liveLED = New System.Windows.Forms.PictureBox()
        Me.gbox_FGBug = New IxmeVik.myGroupbox()
        Me.cLblMBtn_Stop_FGBug = New IxmeVik.cLblMediaButton(Me.components)
        Me.gbox_NBV = New IxmeVik.myGroupbox()
        Me.cLblMBtn_StopNBV = New IxmeVik.cLblMediaButton(Me.components)
        Me.cLblMBtn_PlayPauseNBV = New IxmeVik.cLblMediaButton(Me.components)
        Me.lblLoopNBV = New System.Windows.Forms.Label()
        Me.lblClipPositionNBV = New System.Windows.Forms.Label()
        Me.lblClipNameNBV = New IxmeVik.cSmoothLabel()
        Me.pic_NBVIcon = New System.Windows.Forms.PictureBox()
        Me.pnl_NBVprogram = New IxmeVik.clsPreviewPNL()
        Me.gbox_BV = New IxmeVik.myGroupbox()
        Me.cLblMBtn_PlayPauseBV = New IxmeVik.cLblMediaButton(Me.components)
        Me.cLblMBtn_StopBV = New IxmeVik.cLblMediaButton(Me.components)
        Me.lblLoopBV = New System.Windows.Forms.Label()
        Me.lblClipPositionBV = New System.Windows.Forms.Label()
        Me.lblClipNameBV = New IxmeVik.cSmoothLabel()
        Me.pic_BVIcon = New System.Windows.Forms.PictureBox()
        Me.pnl_BVprogram = New IxmeVik.clsPreviewPNL()
        CType(Me.picLock, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbox_BGBug.SuspendLayout()
        Me.gbox_Live.SuspendLayout()
        CType(Me.picLive_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLive_2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLive_3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLive_4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLive_PGM, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_liveLED, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbox_FGBug.SuspendLayout()
        Me.gbox_NBV.SuspendLayout()
        CType(Me.pic_NBVIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbox_BV.SuspendLayout()
        CType(Me.pic_BVIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tmrDraw_FGOverlay
        '
        Me.tmrDraw_FGOverlay.Interval = 25
        '
        'lblDisplayName
        '
        Me.lblDisplayName.AutoEllipsis = True
        Me.lblDisplayName.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblDisplayName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDisplayName.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblDisplayName.ForeColor = System.Drawing.Color.White
        Me.lblDisplayName.Location = New System.Drawing.Point(26, 3)
        Me.lblDisplayName.Name = "lblDisplayName"
        Me.lblDisplayName.Size = New System.Drawing.Size(119, 22)
        Me.lblDisplayName.TabIndex = 6
        Me.lblDisplayName.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'tmr_FG_ClipPlaylist
        '
        Me.tmr_FG_ClipPlaylist.Interval = 500
        '
        'tmrBGClipProperties
        '
        Me.tmrBGClipProperties.Interval = 500
        '
        'tmr_BG_ClipPlaylist
        '
        Me.tmr_BG_ClipPlaylist.Interval = 500
        '
        'tmr_BG_BugPlaylist
        '
        Me.tmr_BG_BugPlaylist.Interval = 500
        '
        'picLock
        '
        Me.picLock.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.picLock.BackgroundImage = My.Resources.Resources.lock_off_disabled
        Me.picLock.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.picLock.Location = New System.Drawing.Point(0, 0)
        Me.picLock.Name = "picLock"
        Me.picLock.Size = New System.Drawing.Size(22, 22)
        Me.picLock.TabIndex = 38
        Me.picLock.TabStop = False
        '
        'tmrFGClipProperties
        '
        Me.tmrFGClipProperties.Interval = 500
        '
        'tmrTOD_Date_VBLs
        '
        Me.tmrTOD_Date_VBLs.Interval = 30000
        '
        'tmrDraw_BGOverlay
        '
        Me.tmrDraw_BGOverlay.Interval = 25
        '
        'tmr_FG_BugPlaylist
        '
        Me.tmr_FG_BugPlaylist.Interval = 500
        '
        'gbox_BGBug
        '
        Me.gbox_BGBug.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.gbox_BGBug.BackgroundPanelImage = Nothing
        Me.gbox_BGBug.Controls.Add(Me.cLblMBtn_Stop_BGBug)
        Me.gbox_BGBug.DrawGroupBorder = True
        Me.gbox_BGBug.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_BGBug.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbox_BGBug.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_BGBug.Location = New System.Drawing.Point(0, 161)
        Me.gbox_BGBug.Name = "gbox_BGBug"
        Me.gbox_BGBug.Size = New System.Drawing.Size(145, 36)
        Me.gbox_BGBug.TabIndex = 38
        Me.gbox_BGBug.TabStop = False
        Me.gbox_BGBug.Text = "BG Template "
        Me.gbox_BGBug.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_BGBug.TextBorderColor = System.Drawing.Color.DimGray
        '
        'cLblMBtn_Stop_BGBug
        '
        Me.cLblMBtn_Stop_BGBug.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cLblMBtn_Stop_BGBug.ButtonType = IxmeVik.cLblMediaButton.MediaButtonType.None
        Me.cLblMBtn_Stop_BGBug.Location = New System.Drawing.Point(3, 14)
        Me.cLblMBtn_Stop_BGBug.MouseIsDown = False
        Me.cLblMBtn_Stop_BGBug.Name = "cLblMBtn_Stop_BGBug"
        Me.cLblMBtn_Stop_BGBug.Size = New System.Drawing.Size(140, 20)
        Me.cLblMBtn_Stop_BGBug.TabIndex = 25
        Me.cLblMBtn_Stop_BGBug.Text = ""
        Me.cLblMBtn_Stop_BGBug.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gbox_Live
        '
        Me.gbox_Live.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.gbox_Live.BackgroundPanelImage = Nothing
        Me.gbox_Live.Controls.Add(Me.picLive_1)
        Me.gbox_Live.Controls.Add(Me.picLive_2)
        Me.gbox_Live.Controls.Add(Me.picLive_3)
        Me.gbox_Live.Controls.Add(Me.picLive_4)
        Me.gbox_Live.Controls.Add(Me.picLive_PGM)
        Me.gbox_Live.Controls.Add(Me.lblLiveSrcDesc)
        Me.gbox_Live.Controls.Add(Me.pic_liveLED)
        Me.gbox_Live.DrawGroupBorder = True
        Me.gbox_Live.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.gbox_Live.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_Live.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbox_Live.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_Live.Location = New System.Drawing.Point(0, 26)
        Me.gbox_Live.Name = "gbox_Live"
        Me.gbox_Live.Size = New System.Drawing.Size(145, 36)
        Me.gbox_Live.TabIndex = 36
        Me.gbox_Live.TabStop = False
        Me.gbox_Live.Text = "Live Input"
        Me.gbox_Live.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_Live.TextBorderColor = System.Drawing.Color.DimGray
        '
        'picLive_1
        '
        Me.picLive_1.BackColor = System.Drawing.Color.Red
        Me.picLive_1.BackgroundImage = My.Resources.Resources._1_white_32
        Me.picLive_1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.picLive_1.Location = New System.Drawing.Point(4, 14)
        Me.picLive_1.Name = "picLive_1"
        Me.picLive_1.Size = New System.Drawing.Size(20, 20)
        Me.picLive_1.TabIndex = 6
        Me.picLive_1.TabStop = False
        Me.picLive_1.Visible = False
        '
        'picLive_2
        '
        Me.picLive_2.BackColor = System.Drawing.Color.Red
        Me.picLive_2.BackgroundImage = My.Resources.Resources._2_white_32
        Me.picLive_2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.picLive_2.Location = New System.Drawing.Point(26, 14)
        Me.picLive_2.Name = "picLive_2"
        Me.picLive_2.Size = New System.Drawing.Size(20, 20)
        Me.picLive_2.TabIndex = 5
        Me.picLive_2.TabStop = False
        Me.picLive_2.Visible = False
        '
        'picLive_3
        '
        Me.picLive_3.BackColor = System.Drawing.Color.Red
        Me.picLive_3.BackgroundImage = My.Resources.Resources._3_white_32
        Me.picLive_3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.picLive_3.Location = New System.Drawing.Point(48, 14)
        Me.picLive_3.Name = "picLive_3"
        Me.picLive_3.Size = New System.Drawing.Size(20, 20)
        Me.picLive_3.TabIndex = 4
        Me.picLive_3.TabStop = False
        Me.picLive_3.Visible = False
        '
        'picLive_4
        '
        Me.picLive_4.BackColor = System.Drawing.Color.Red
        Me.picLive_4.BackgroundImage = My.Resources.Resources._4_white_32
        Me.picLive_4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.picLive_4.Location = New System.Drawing.Point(70, 14)
        Me.picLive_4.Name = "picLive_4"
        Me.picLive_4.Size = New System.Drawing.Size(20, 20)
        Me.picLive_4.TabIndex = 3
        Me.picLive_4.TabStop = False
        Me.picLive_4.Visible = False
        '
        'picLive_PGM
        '
        Me.picLive_PGM.BackColor = System.Drawing.Color.Red
        Me.picLive_PGM.BackgroundImage = My.Resources.Resources.PGM_white_32
        Me.picLive_PGM.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.picLive_PGM.Location = New System.Drawing.Point(92, 14)
        Me.picLive_PGM.Name = "picLive_PGM"
        Me.picLive_PGM.Size = New System.Drawing.Size(20, 20)
        Me.picLive_PGM.TabIndex = 2
        Me.picLive_PGM.TabStop = False
        Me.picLive_PGM.Visible = False
        '
        'lblLiveSrcDesc
        '
        Me.lblLiveSrcDesc.Enabled = False
        Me.lblLiveSrcDesc.Location = New System.Drawing.Point(8, 15)
        Me.lblLiveSrcDesc.Name = "lblLiveSrcDesc"
        Me.lblLiveSrcDesc.Size = New System.Drawing.Size(1, 15)
        Me.lblLiveSrcDesc.TabIndex = 1
        Me.lblLiveSrcDesc.Text = ""
        Me.lblLiveSrcDesc.Visible = False
        '
        'pic_liveLED
        '
        Me.pic_liveLED.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.pic_liveLED.Location = New System.Drawing.Point(117, 14)
        Me.pic_liveLED.Name = "pic_liveLED"
        Me.pic_liveLED.Size = New System.Drawing.Size(20, 20)
        Me.pic_liveLED.TabIndex = 0
        Me.pic_liveLED.TabStop = False
        Me.pic_liveLED.Visible = False
        '
        'gbox_FGBug
        '
        Me.gbox_FGBug.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.gbox_FGBug.BackgroundPanelImage = Nothing
        Me.gbox_FGBug.Controls.Add(Me.cLblMBtn_Stop_FGBug)
        Me.gbox_FGBug.DrawGroupBorder = True
        Me.gbox_FGBug.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_FGBug.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbox_FGBug.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_FGBug.Location = New System.Drawing.Point(0, 198)
        Me.gbox_FGBug.Name = "gbox_FGBug"
        Me.gbox_FGBug.Size = New System.Drawing.Size(145, 36)
        Me.gbox_FGBug.TabIndex = 37
        Me.gbox_FGBug.TabStop = False
        Me.gbox_FGBug.Text = "FG Template"
        Me.gbox_FGBug.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_FGBug.TextBorderColor = System.Drawing.Color.DimGray
        '
        'cLblMBtn_Stop_FGBug
        '
        Me.cLblMBtn_Stop_FGBug.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cLblMBtn_Stop_FGBug.ButtonType = IxmeVik.cLblMediaButton.MediaButtonType.None
        Me.cLblMBtn_Stop_FGBug.Location = New System.Drawing.Point(3, 14)
        Me.cLblMBtn_Stop_FGBug.MouseIsDown = False
        Me.cLblMBtn_Stop_FGBug.Name = "cLblMBtn_Stop_FGBug"
        Me.cLblMBtn_Stop_FGBug.Size = New System.Drawing.Size(140, 20)
        Me.cLblMBtn_Stop_FGBug.TabIndex = 24
        Me.cLblMBtn_Stop_FGBug.Text = ""
        Me.cLblMBtn_Stop_FGBug.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gbox_NBV
        '
        Me.gbox_NBV.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.gbox_NBV.BackgroundPanelImage = Nothing
        Me.gbox_NBV.Controls.Add(Me.cLblMBtn_StopNBV)
        Me.gbox_NBV.Controls.Add(Me.cLblMBtn_PlayPauseNBV)
        Me.gbox_NBV.Controls.Add(Me.lblLoopNBV)
        Me.gbox_NBV.Controls.Add(Me.lblClipPositionNBV)
        Me.gbox_NBV.Controls.Add(Me.lblClipNameNBV)
        Me.gbox_NBV.Controls.Add(Me.pic_NBVIcon)
        Me.gbox_NBV.Controls.Add(Me.pnl_NBVprogram)
        Me.gbox_NBV.DrawGroupBorder = True
        Me.gbox_NBV.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_NBV.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbox_NBV.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_NBV.Location = New System.Drawing.Point(0, 237)
        Me.gbox_NBV.Name = "gbox_NBV"
        Me.gbox_NBV.Size = New System.Drawing.Size(145, 96)
        Me.gbox_NBV.TabIndex = 36
        Me.gbox_NBV.TabStop = False
        Me.gbox_NBV.Text = "Foreground Video Layer"
        Me.gbox_NBV.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_NBV.TextBorderColor = System.Drawing.Color.DimGray
        '
        'cLblMBtn_StopNBV
        '
        Me.cLblMBtn_StopNBV.ButtonType = IxmeVik.cLblMediaButton.MediaButtonType.None
        Me.cLblMBtn_StopNBV.Location = New System.Drawing.Point(116, 66)
        Me.cLblMBtn_StopNBV.MouseIsDown = False
        Me.cLblMBtn_StopNBV.Name = "cLblMBtn_StopNBV"
        Me.cLblMBtn_StopNBV.Size = New System.Drawing.Size(26, 26)
        Me.cLblMBtn_StopNBV.TabIndex = 33
        '
        'cLblMBtn_PlayPauseNBV
        '
        Me.cLblMBtn_PlayPauseNBV.BackColor = System.Drawing.Color.Transparent
        Me.cLblMBtn_PlayPauseNBV.ButtonType = IxmeVik.cLblMediaButton.MediaButtonType.None
        Me.cLblMBtn_PlayPauseNBV.Location = New System.Drawing.Point(91, 66)
        Me.cLblMBtn_PlayPauseNBV.MouseIsDown = False
        Me.cLblMBtn_PlayPauseNBV.Name = "cLblMBtn_PlayPauseNBV"
        Me.cLblMBtn_PlayPauseNBV.Size = New System.Drawing.Size(26, 26)
        Me.cLblMBtn_PlayPauseNBV.TabIndex = 32
        '
        'lblLoopNBV
        '
        Me.lblLoopNBV.BackColor = System.Drawing.Color.Transparent
        Me.lblLoopNBV.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblLoopNBV.ForeColor = System.Drawing.Color.Transparent
        Me.lblLoopNBV.Location = New System.Drawing.Point(117, 18)
        Me.lblLoopNBV.Margin = New System.Windows.Forms.Padding(0)
        Me.lblLoopNBV.Name = "lblLoopNBV"
        Me.lblLoopNBV.Size = New System.Drawing.Size(22, 22)
        Me.lblLoopNBV.TabIndex = 25
        Me.lblLoopNBV.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblClipPositionNBV
        '
        Me.lblClipPositionNBV.BackColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.lblClipPositionNBV.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.lblClipPositionNBV.ForeColor = System.Drawing.Color.White
        Me.lblClipPositionNBV.Location = New System.Drawing.Point(7, 78)
        Me.lblClipPositionNBV.Name = "lblClipPositionNBV"
        Me.lblClipPositionNBV.Size = New System.Drawing.Size(78, 14)
        Me.lblClipPositionNBV.TabIndex = 29
        Me.lblClipPositionNBV.Text = ""
        Me.lblClipPositionNBV.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblClipPositionNBV.Visible = False
        '
        'lblClipNameNBV
        '
        Me.lblClipNameNBV.BackColor = System.Drawing.Color.Transparent
        Me.lblClipNameNBV.Location = New System.Drawing.Point(7, 18)
        Me.lblClipNameNBV.Name = "lblClipNameNBV"
        Me.lblClipNameNBV.Size = New System.Drawing.Size(78, 14)
        Me.lblClipNameNBV.TabIndex = 34
        Me.lblClipNameNBV.Text = ""
        Me.lblClipNameNBV.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblClipNameNBV.Visible = False
        '
        'pic_NBVIcon
        '
        Me.pic_NBVIcon.BackgroundImage = My.Resources.Resources._Foreground
        Me.pic_NBVIcon.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pic_NBVIcon.InitialImage = Nothing
        Me.pic_NBVIcon.Location = New System.Drawing.Point(94, 17)
        Me.pic_NBVIcon.Name = "pic_NBVIcon"
        Me.pic_NBVIcon.Size = New System.Drawing.Size(24, 24)
        Me.pic_NBVIcon.TabIndex = 30
        Me.pic_NBVIcon.TabStop = False
        '
        'pnl_NBVprogram
        '
        Me.pnl_NBVprogram.BackColor = System.Drawing.Color.Black
        Me.pnl_NBVprogram.BackgroundImage = My.Resources.Resources.TransparentBG
        Me.pnl_NBVprogram.BackgroundImageSRC = ""
        Me.pnl_NBVprogram.Location = New System.Drawing.Point(2, 17)
        Me.pnl_NBVprogram.Name = "pnl_NBVprogram"
        Me.pnl_NBVprogram.Size = New System.Drawing.Size(86, 77)
        Me.pnl_NBVprogram.TabIndex = 18
        '
        'gbox_BV
        '
        Me.gbox_BV.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbox_BV.BackgroundPanelImage = CType(resources.GetObject("gbox_BV.BackgroundPanelImage"), System.Drawing.Image)
        Me.gbox_BV.Controls.Add(Me.cLblMBtn_PlayPauseBV)
        Me.gbox_BV.Controls.Add(Me.cLblMBtn_StopBV)
        Me.gbox_BV.Controls.Add(Me.lblLoopBV)
        Me.gbox_BV.Controls.Add(Me.lblClipPositionBV)
        Me.gbox_BV.Controls.Add(Me.lblClipNameBV)
        Me.gbox_BV.Controls.Add(Me.pic_BVIcon)
        Me.gbox_BV.Controls.Add(Me.pnl_BVprogram)
        Me.gbox_BV.DrawGroupBorder = True
        Me.gbox_BV.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_BV.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbox_BV.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_BV.Location = New System.Drawing.Point(0, 63)
        Me.gbox_BV.Name = "gbox_BV"
        Me.gbox_BV.Size = New System.Drawing.Size(145, 96)
        Me.gbox_BV.TabIndex = 35
        Me.gbox_BV.TabStop = False
        Me.gbox_BV.Text = "Background Video Layer"
        Me.gbox_BV.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_BV.TextBorderColor = System.Drawing.Color.DimGray
        '
        'cLblMBtn_PlayPauseBV
        '
        Me.cLblMBtn_PlayPauseBV.ButtonType = IxmeVik.cLblMediaButton.MediaButtonType.None
        Me.cLblMBtn_PlayPauseBV.Location = New System.Drawing.Point(91, 65)
        Me.cLblMBtn_PlayPauseBV.MouseIsDown = False
        Me.cLblMBtn_PlayPauseBV.Name = "cLblMBtn_PlayPauseBV"
        Me.cLblMBtn_PlayPauseBV.Size = New System.Drawing.Size(26, 26)
        Me.cLblMBtn_PlayPauseBV.TabIndex = 22
        '
        'cLblMBtn_StopBV
        '
        Me.cLblMBtn_StopBV.ButtonType = IxmeVik.cLblMediaButton.MediaButtonType.None
        Me.cLblMBtn_StopBV.Location = New System.Drawing.Point(120, 65)
        Me.cLblMBtn_StopBV.MouseIsDown = False
        Me.cLblMBtn_StopBV.Name = "cLblMBtn_StopBV"
        Me.cLblMBtn_StopBV.Size = New System.Drawing.Size(26, 26)
        Me.cLblMBtn_StopBV.TabIndex = 23
        '
        'lblLoopBV
        '
        Me.lblLoopBV.BackColor = System.Drawing.Color.Transparent
        Me.lblLoopBV.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblLoopBV.ForeColor = System.Drawing.Color.Transparent
        Me.lblLoopBV.Location = New System.Drawing.Point(121, 19)
        Me.lblLoopBV.Margin = New System.Windows.Forms.Padding(0)
        Me.lblLoopBV.Name = "lblLoopBV"
        Me.lblLoopBV.Size = New System.Drawing.Size(22, 22)
        Me.lblLoopBV.TabIndex = 8
        Me.lblLoopBV.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblClipPositionBV
        '
        Me.lblClipPositionBV.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblClipPositionBV.BackColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.lblClipPositionBV.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.lblClipPositionBV.ForeColor = System.Drawing.Color.White
        Me.lblClipPositionBV.Location = New System.Drawing.Point(7, 78)
        Me.lblClipPositionBV.Margin = New System.Windows.Forms.Padding(0)
        Me.lblClipPositionBV.Name = "lblClipPositionBV"
        Me.lblClipPositionBV.Size = New System.Drawing.Size(78, 14)
        Me.lblClipPositionBV.TabIndex = 4
        Me.lblClipPositionBV.Text = ""
        Me.lblClipPositionBV.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblClipPositionBV.Visible = False
        '
        'lblClipNameBV
        '
        Me.lblClipNameBV.BackColor = System.Drawing.Color.Transparent
        Me.lblClipNameBV.Location = New System.Drawing.Point(6, 18)
        Me.lblClipNameBV.Name = "lblClipNameBV"
        Me.lblClipNameBV.Size = New System.Drawing.Size(78, 14)
        Me.lblClipNameBV.TabIndex = 24
        Me.lblClipNameBV.Text = ""
        Me.lblClipNameBV.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblClipNameBV.Visible = False
        '
        'pic_BVIcon
        '
        Me.pic_BVIcon.BackgroundImage = My.Resources.Resources._Background
        Me.pic_BVIcon.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pic_BVIcon.Location = New System.Drawing.Point(94, 17)
        Me.pic_BVIcon.Name = "pic_BVIcon"
        Me.pic_BVIcon.Size = New System.Drawing.Size(24, 24)
        Me.pic_BVIcon.TabIndex = 20
        Me.pic_BVIcon.TabStop = False
        '
        'pnl_BVprogram
        '
        Me.pnl_BVprogram.BackColor = System.Drawing.Color.Black
        Me.pnl_BVprogram.BackgroundImage = My.Resources.Resources.TransparentBG
        Me.pnl_BVprogram.BackgroundImageSRC = ""
        Me.pnl_BVprogram.Location = New System.Drawing.Point(2, 17)
        Me.pnl_BVprogram.Name = "pnl_BVprogram"
        Me.pnl_BVprogram.Size = New System.Drawing.Size(86, 77)
        Me.pnl_BVprogram.TabIndex = 19
        '
        'uc_PlayCntrl
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Controls.Add(Me.gbox_BGBug)
        Me.Controls.Add(Me.picLock)
        Me.Controls.Add(Me.gbox_Live)
        Me.Controls.Add(Me.gbox_FGBug)
        Me.Controls.Add(Me.gbox_NBV)
        Me.Controls.Add(Me.gbox_BV)
        Me.Controls.Add(Me.lblDisplayName)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.Name = "uc_PlayCntrl"
        Me.Size = New System.Drawing.Size(149, 338)
        CType(Me.picLock, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbox_BGBug.ResumeLayout(False)
        Me.gbox_Live.ResumeLayout(False)
        CType(Me.picLive_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLive_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLive_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLive_4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLive_PGM, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_liveLED, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbox_FGBug.ResumeLayout(False)
        Me.gbox_NBV.ResumeLayout(False)
        CType(Me.pic_NBVIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbox_BV.ResumeLayout(False)
        CType(Me.pic_BVIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
