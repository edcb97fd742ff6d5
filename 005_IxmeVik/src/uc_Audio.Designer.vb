<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class uc_Audio
    Inherits System.Windows.Forms.UserControl

    'The user control overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(uc_Audio))
        Me.lblPrevDec = New System.Windows.Forms.Label()
        Me.tmrPosition = New System.Windows.Forms.Timer(Me.components)
        Me.tmrVolume = New System.Windows.Forms.Timer(Me.components)
        Me.gbox_Fade = New System.Windows.Forms.GroupBox()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.rbtn_Fade = New System.Windows.Forms.RadioButton()
        Me.lblFadeCutDec = New System.Windows.Forms.Label()
        Me.lblAudioOutput = New System.Windows.Forms.Label()
        Me.tmrPlaylist = New System.Windows.Forms.Timer(Me.components)
        Me.btnPL_Forward_OLD = New System.Windows.Forms.Button()
        Me.picStopML = New System.Windows.Forms.PictureBox()
        Me.picStopMO = New System.Windows.Forms.PictureBox()
        Me.picPauseML = New System.Windows.Forms.PictureBox()
        Me.picPauseMO = New System.Windows.Forms.PictureBox()
        Me.picPlayML = New System.Windows.Forms.PictureBox()
        Me.picPlayMO = New System.Windows.Forms.PictureBox()
        Me.picLock = New System.Windows.Forms.PictureBox()
        Me.cLblMBtn_Stop = New cLblMediaButton(Me.components)
        Me.cLblMBtn_Pause = New cLblMediaButton(Me.components)
        Me.cLblMBtn_Play = New cLblMediaButton(Me.components)
        Me.lblPosition = New cSmoothLabel()
        Me.lblNextClip = New cSmoothLabel()
        Me.lblProgDec = New cSmoothLabel()
        Me.UcVolumeSlider = New ucVolumeSlider()
        Me.btnPL_Forward = New cLblMediaButton(Me.components)
        Me.gbxAudio = New myGroupbox()
        Me.gbox_Fade.SuspendLayout()
        CType(Me.picStopML, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picStopMO, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picPauseML, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picPauseMO, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picPlayML, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picPlayMO, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLock, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbxAudio.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblPrevDec
        '
        Me.lblPrevDec.BackColor = System.Drawing.Color.Black
        Me.lblPrevDec.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrevDec.ForeColor = System.Drawing.Color.Gray
        Me.lblPrevDec.Location = New System.Drawing.Point(420, 254)
        Me.lblPrevDec.Name = "lblPrevDec"
        Me.lblPrevDec.Size = New System.Drawing.Size(39, 25)
        Me.lblPrevDec.TabIndex = 9
        Me.lblPrevDec.Text = "..."
        Me.lblPrevDec.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblPrevDec.Visible = False
        '
        'tmrPosition
        '
        Me.tmrPosition.Interval = 500
        '
        'tmrVolume
        '
        Me.tmrVolume.Interval = 20
        '
        'gbox_Fade
        '
        Me.gbox_Fade.Controls.Add(Me.RadioButton1)
        Me.gbox_Fade.Controls.Add(Me.rbtn_Fade)
        Me.gbox_Fade.Controls.Add(Me.lblFadeCutDec)
        Me.gbox_Fade.ForeColor = System.Drawing.Color.White
        Me.gbox_Fade.Location = New System.Drawing.Point(416, 114)
        Me.gbox_Fade.Name = "gbox_Fade"
        Me.gbox_Fade.Size = New System.Drawing.Size(56, 137)
        Me.gbox_Fade.TabIndex = 14
        Me.gbox_Fade.TabStop = False
        Me.gbox_Fade.Text = "Cut / Fade"
        Me.gbox_Fade.Visible = False
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Image = CType(resources.GetObject("RadioButton1.Image"), System.Drawing.Image)
        Me.RadioButton1.Location = New System.Drawing.Point(7, 78)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(44, 30)
        Me.RadioButton1.TabIndex = 4
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'rbtn_Fade
        '
        Me.rbtn_Fade.AutoSize = True
        Me.rbtn_Fade.Checked = True
        Me.rbtn_Fade.Image = CType(resources.GetObject("rbtn_Fade.Image"), System.Drawing.Image)
        Me.rbtn_Fade.Location = New System.Drawing.Point(7, 39)
        Me.rbtn_Fade.Name = "rbtn_Fade"
        Me.rbtn_Fade.Size = New System.Drawing.Size(44, 30)
        Me.rbtn_Fade.TabIndex = 3
        Me.rbtn_Fade.TabStop = True
        Me.rbtn_Fade.UseVisualStyleBackColor = True
        '
        'lblFadeCutDec
        '
        Me.lblFadeCutDec.AutoSize = True
        Me.lblFadeCutDec.Location = New System.Drawing.Point(6, 87)
        Me.lblFadeCutDec.Name = "lblFadeCutDec"
        Me.lblFadeCutDec.Size = New System.Drawing.Size(0, 14)
        Me.lblFadeCutDec.TabIndex = 2
        Me.lblFadeCutDec.Visible = False
        '
        'lblAudioOutput
        '
        Me.lblAudioOutput.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAudioOutput.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAudioOutput.ForeColor = System.Drawing.Color.Black
        Me.lblAudioOutput.Location = New System.Drawing.Point(376, 397)
        Me.lblAudioOutput.Name = "lblAudioOutput"
        Me.lblAudioOutput.Size = New System.Drawing.Size(186, 22)
        Me.lblAudioOutput.TabIndex = 18
        Me.lblAudioOutput.Text = "Audio"
        '
        'tmrPlaylist
        '
        Me.tmrPlaylist.Interval = 500
        '
        'btnPL_Forward_OLD
        '
        Me.btnPL_Forward_OLD.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnPL_Forward_OLD.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnPL_Forward_OLD.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnPL_Forward_OLD.FlatAppearance.BorderSize = 0
        Me.btnPL_Forward_OLD.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnPL_Forward_OLD.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnPL_Forward_OLD.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPL_Forward_OLD.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnPL_Forward_OLD.Image = Global.IxmeVik.My.Resources.Resources.FWD_1029
        Me.btnPL_Forward_OLD.Location = New System.Drawing.Point(187, 111)
        Me.btnPL_Forward_OLD.Margin = New System.Windows.Forms.Padding(0)
        Me.btnPL_Forward_OLD.Name = "btnPL_Forward_OLD"
        Me.btnPL_Forward_OLD.Size = New System.Drawing.Size(26, 26)
        Me.btnPL_Forward_OLD.TabIndex = 19
        Me.btnPL_Forward_OLD.UseVisualStyleBackColor = False
        Me.btnPL_Forward_OLD.Visible = False
        '
        'picStopML
        '
        Me.picStopML.BackColor = System.Drawing.Color.Transparent
        Me.picStopML.Image = CType(resources.GetObject("picStopML.Image"), System.Drawing.Image)
        Me.picStopML.Location = New System.Drawing.Point(267, 474)
        Me.picStopML.Name = "picStopML"
        Me.picStopML.Size = New System.Drawing.Size(69, 70)
        Me.picStopML.TabIndex = 8
        Me.picStopML.TabStop = False
        Me.picStopML.Visible = False
        '
        'picStopMO
        '
        Me.picStopMO.BackColor = System.Drawing.Color.Transparent
        Me.picStopMO.Image = CType(resources.GetObject("picStopMO.Image"), System.Drawing.Image)
        Me.picStopMO.Location = New System.Drawing.Point(267, 397)
        Me.picStopMO.Name = "picStopMO"
        Me.picStopMO.Size = New System.Drawing.Size(69, 70)
        Me.picStopMO.TabIndex = 7
        Me.picStopMO.TabStop = False
        Me.picStopMO.Visible = False
        '
        'picPauseML
        '
        Me.picPauseML.BackColor = System.Drawing.Color.Transparent
        Me.picPauseML.Image = CType(resources.GetObject("picPauseML.Image"), System.Drawing.Image)
        Me.picPauseML.Location = New System.Drawing.Point(192, 474)
        Me.picPauseML.Name = "picPauseML"
        Me.picPauseML.Size = New System.Drawing.Size(69, 70)
        Me.picPauseML.TabIndex = 5
        Me.picPauseML.TabStop = False
        Me.picPauseML.Visible = False
        '
        'picPauseMO
        '
        Me.picPauseMO.BackColor = System.Drawing.Color.Transparent
        Me.picPauseMO.Image = CType(resources.GetObject("picPauseMO.Image"), System.Drawing.Image)
        Me.picPauseMO.Location = New System.Drawing.Point(192, 397)
        Me.picPauseMO.Name = "picPauseMO"
        Me.picPauseMO.Size = New System.Drawing.Size(69, 70)
        Me.picPauseMO.TabIndex = 4
        Me.picPauseMO.TabStop = False
        Me.picPauseMO.Visible = False
        '
        'picPlayML
        '
        Me.picPlayML.BackColor = System.Drawing.Color.Transparent
        Me.picPlayML.Image = CType(resources.GetObject("picPlayML.Image"), System.Drawing.Image)
        Me.picPlayML.Location = New System.Drawing.Point(106, 474)
        Me.picPlayML.Name = "picPlayML"
        Me.picPlayML.Size = New System.Drawing.Size(80, 70)
        Me.picPlayML.TabIndex = 2
        Me.picPlayML.TabStop = False
        Me.picPlayML.Visible = False
        '
        'picPlayMO
        '
        Me.picPlayMO.BackColor = System.Drawing.Color.Transparent
        Me.picPlayMO.Image = CType(resources.GetObject("picPlayMO.Image"), System.Drawing.Image)
        Me.picPlayMO.Location = New System.Drawing.Point(106, 397)
        Me.picPlayMO.Name = "picPlayMO"
        Me.picPlayMO.Size = New System.Drawing.Size(80, 70)
        Me.picPlayMO.TabIndex = 1
        Me.picPlayMO.TabStop = False
        Me.picPlayMO.Visible = False
        '
        'picLock
        '
        Me.picLock.BackColor = System.Drawing.Color.Transparent
        Me.picLock.BackgroundImage = Global.IxmeVik.My.Resources.Resources.lock_off_disabled
        Me.picLock.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.picLock.Location = New System.Drawing.Point(100, -1)
        Me.picLock.Name = "picLock"
        Me.picLock.Size = New System.Drawing.Size(16, 16)
        Me.picLock.TabIndex = 39
        Me.picLock.TabStop = False
        '
        'cLblMBtn_Stop
        '
        Me.cLblMBtn_Stop.ButtonType = cLblMediaButton.MediaButtonType.StopButton
        Me.cLblMBtn_Stop.CurrentButtonState = cLblMediaButton.ButtonState.Normal
        Me.cLblMBtn_Stop.EnableHoverEffects = True
        Me.cLblMBtn_Stop.EnableShadows = True
        Me.cLblMBtn_Stop.Location = New System.Drawing.Point(126, 67)
        Me.cLblMBtn_Stop.MouseIsDown = False
        Me.cLblMBtn_Stop.Name = "cLblMBtn_Stop"
        Me.cLblMBtn_Stop.Size = New System.Drawing.Size(30, 30)
        Me.cLblMBtn_Stop.TabIndex = 45
        Me.cLblMBtn_Stop.UseRoundedCorners = True
        '
        'cLblMBtn_Pause
        '
        Me.cLblMBtn_Pause.ButtonType = cLblMediaButton.MediaButtonType.PauseButton
        Me.cLblMBtn_Pause.CurrentButtonState = cLblMediaButton.ButtonState.Normal
        Me.cLblMBtn_Pause.EnableHoverEffects = True
        Me.cLblMBtn_Pause.EnableShadows = True
        Me.cLblMBtn_Pause.Location = New System.Drawing.Point(67, 67)
        Me.cLblMBtn_Pause.MouseIsDown = False
        Me.cLblMBtn_Pause.Name = "cLblMBtn_Pause"
        Me.cLblMBtn_Pause.Size = New System.Drawing.Size(30, 30)
        Me.cLblMBtn_Pause.TabIndex = 44
        Me.cLblMBtn_Pause.UseRoundedCorners = True
        '
        'cLblMBtn_Play
        '
        Me.cLblMBtn_Play.ButtonType = cLblMediaButton.MediaButtonType.PlayButton
        Me.cLblMBtn_Play.CurrentButtonState = cLblMediaButton.ButtonState.Normal
        Me.cLblMBtn_Play.EnableHoverEffects = True
        Me.cLblMBtn_Play.EnableShadows = True
        Me.cLblMBtn_Play.Location = New System.Drawing.Point(8, 67)
        Me.cLblMBtn_Play.MouseIsDown = False
        Me.cLblMBtn_Play.Name = "cLblMBtn_Play"
        Me.cLblMBtn_Play.Size = New System.Drawing.Size(30, 30)
        Me.cLblMBtn_Play.TabIndex = 43
        Me.cLblMBtn_Play.UseRoundedCorners = True
        '
        'lblPosition
        '
        Me.lblPosition.BackColor = System.Drawing.Color.Black
        Me.lblPosition.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPosition.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblPosition.Location = New System.Drawing.Point(164, 19)
        Me.lblPosition.Name = "lblPosition"
        Me.lblPosition.Size = New System.Drawing.Size(52, 20)
        Me.lblPosition.TabIndex = 42
        Me.lblPosition.Text = "..."
        Me.lblPosition.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblNextClip
        '
        Me.lblNextClip.BackColor = System.Drawing.Color.Gray
        Me.lblNextClip.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNextClip.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblNextClip.Location = New System.Drawing.Point(4, 44)
        Me.lblNextClip.Name = "lblNextClip"
        Me.lblNextClip.Size = New System.Drawing.Size(212, 20)
        Me.lblNextClip.TabIndex = 41
        Me.lblNextClip.Text = "..."
        Me.lblNextClip.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblProgDec
        '
        Me.lblProgDec.BackColor = System.Drawing.Color.Black
        Me.lblProgDec.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgDec.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblProgDec.Location = New System.Drawing.Point(4, 19)
        Me.lblProgDec.Name = "lblProgDec"
        Me.lblProgDec.Size = New System.Drawing.Size(160, 20)
        Me.lblProgDec.TabIndex = 40
        Me.lblProgDec.Text = "..."
        Me.lblProgDec.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UcVolumeSlider
        '
        Me.UcVolumeSlider.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.UcVolumeSlider.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.UcVolumeSlider.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UcVolumeSlider.Location = New System.Drawing.Point(239, 9)
        Me.UcVolumeSlider.MediaVolumeLevel = 0.985R
        Me.UcVolumeSlider.Name = "UcVolumeSlider"
        Me.UcVolumeSlider.Size = New System.Drawing.Size(28, 92)
        Me.UcVolumeSlider.SystemVolumeLevel = 65000
        Me.UcVolumeSlider.TabIndex = 17
        '
        'btnPL_Forward
        '
        Me.btnPL_Forward.ButtonType = cLblMediaButton.MediaButtonType.SkipNextButton
        Me.btnPL_Forward.CurrentButtonState = cLblMediaButton.ButtonState.Normal
        Me.btnPL_Forward.EnableHoverEffects = True
        Me.btnPL_Forward.EnableShadows = True
        Me.btnPL_Forward.Location = New System.Drawing.Point(185, 67)
        Me.btnPL_Forward.MouseIsDown = False
        Me.btnPL_Forward.Name = "btnPL_Forward"
        Me.btnPL_Forward.Size = New System.Drawing.Size(30, 30)
        Me.btnPL_Forward.TabIndex = 46
        Me.btnPL_Forward.UseRoundedCorners = True
        '
        'gbxAudio
        '
        Me.gbxAudio.BackgroundPanelImage = Nothing
        Me.gbxAudio.Controls.Add(Me.picLock)
        Me.gbxAudio.Controls.Add(Me.btnPL_Forward_OLD)
        Me.gbxAudio.Controls.Add(Me.UcVolumeSlider)
        Me.gbxAudio.Controls.Add(Me.btnPL_Forward)
        Me.gbxAudio.Controls.Add(Me.lblProgDec)
        Me.gbxAudio.Controls.Add(Me.cLblMBtn_Stop)
        Me.gbxAudio.Controls.Add(Me.lblPosition)
        Me.gbxAudio.Controls.Add(Me.cLblMBtn_Pause)
        Me.gbxAudio.Controls.Add(Me.lblNextClip)
        Me.gbxAudio.Controls.Add(Me.cLblMBtn_Play)
        Me.gbxAudio.DrawGroupBorder = True
        Me.gbxAudio.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbxAudio.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbxAudio.GroupPanelShape = myGroupbox.PanelType.Squared
        Me.gbxAudio.Location = New System.Drawing.Point(0, 0)
        Me.gbxAudio.Name = "gbxAudio"
        Me.gbxAudio.Size = New System.Drawing.Size(275, 104)
        Me.gbxAudio.TabIndex = 47
        Me.gbxAudio.TabStop = False
        Me.gbxAudio.Text = "Audio Playback"
        Me.gbxAudio.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbxAudio.TextBorderColor = System.Drawing.Color.Black
        '
        'uc_Audio
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.gbxAudio)
        Me.Controls.Add(Me.lblAudioOutput)
        Me.Controls.Add(Me.gbox_Fade)
        Me.Controls.Add(Me.lblPrevDec)
        Me.Controls.Add(Me.picStopML)
        Me.Controls.Add(Me.picStopMO)
        Me.Controls.Add(Me.picPauseML)
        Me.Controls.Add(Me.picPauseMO)
        Me.Controls.Add(Me.picPlayML)
        Me.Controls.Add(Me.picPlayMO)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "uc_Audio"
        Me.Size = New System.Drawing.Size(275, 104)
        Me.gbox_Fade.ResumeLayout(False)
        Me.gbox_Fade.PerformLayout()
        CType(Me.picStopML, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picStopMO, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picPauseML, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picPauseMO, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picPlayML, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picPlayMO, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLock, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbxAudio.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents picPlayMO As PictureBox
    Friend WithEvents picPlayML As PictureBox
    Friend WithEvents picPauseMO As PictureBox
    Friend WithEvents picPauseML As PictureBox
    Friend WithEvents picStopML As PictureBox
    Friend WithEvents picStopMO As PictureBox
    Friend WithEvents tmrPosition As Windows.Forms.Timer
    Private WithEvents lblPrevDec As Label
    Friend WithEvents tmrVolume As Windows.Forms.Timer
    Friend WithEvents gbox_Fade As GroupBox
    Friend WithEvents lblFadeCutDec As Label
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents rbtn_Fade As RadioButton
    Friend WithEvents UcVolumeSlider As ucVolumeSlider
    Friend WithEvents lblAudioOutput As Label
    Friend WithEvents tmrPlaylist As Windows.Forms.Timer
    Private WithEvents btnPL_Forward_OLD As Button
    Friend WithEvents picLock As PictureBox
    Friend WithEvents lblProgDec As cSmoothLabel
    Friend WithEvents lblNextClip As cSmoothLabel
    Friend WithEvents lblPosition As cSmoothLabel
    Friend WithEvents cLblMBtn_Play As cLblMediaButton
    Friend WithEvents cLblMBtn_Pause As cLblMediaButton
    Friend WithEvents cLblMBtn_Stop As cLblMediaButton
    Friend WithEvents btnPL_Forward As cLblMediaButton
    Friend WithEvents gbxAudio As myGroupbox
End Class
