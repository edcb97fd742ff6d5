' A user control for one playback channel that holds its labels, timers, preview panels and media
' buttons, and exposes properties that both store a value and update the matching visuals. Setting
' DisplayName or ID_Color invalidates the name label, whose Paint handler draws a vertical
' gradient from the ID colour to dark grey with the name centred on top. Clip status queries go to
' frmUI.mvp with _3DIndex as the channel key. SetLiveDesc updates the live label and LED, then
' shows or hides the five live input pictures from the LED state and the Blackmagic switcher
' settings.
Imports System.Drawing.Drawing2D

Partial Public Class uc_PlayCntrl
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents lblClipPositionBV As System.Windows.Forms.Label
    Friend WithEvents lblDisplayName As System.Windows.Forms.Label
    Friend WithEvents lblLoopBV As System.Windows.Forms.Label
    Friend WithEvents tmrDraw_FGOverlay As System.Windows.Forms.Timer
    Friend WithEvents tmr_FG_ClipPlaylist As System.Windows.Forms.Timer
    Friend WithEvents lblLoopNBV As System.Windows.Forms.Label
    Friend WithEvents lblClipPositionNBV As System.Windows.Forms.Label
    Friend WithEvents tmrBGClipProperties As System.Windows.Forms.Timer
    Public WithEvents pnl_NBVpreview As clsPreviewPNL
    Public WithEvents pnl_BVpreview As clsPreviewPNL
    Friend WithEvents gbox_BV As IxmeVik.myGroupbox
    Friend WithEvents gbox_NBV As IxmeVik.myGroupbox
    Friend WithEvents gbox_FGBug As IxmeVik.myGroupbox
    Friend WithEvents gbox_Live As IxmeVik.myGroupbox
    Friend WithEvents gbox_BGBug As IxmeVik.myGroupbox
    Friend WithEvents tmr_BG_ClipPlaylist As System.Windows.Forms.Timer
    Friend WithEvents tmr_BG_BugPlaylist As System.Windows.Forms.Timer
    Friend WithEvents pic_liveLED As System.Windows.Forms.PictureBox
    Friend WithEvents lblLiveSrcDesc As System.Windows.Forms.Label
    Friend WithEvents pnl_BVprogram As clsPreviewPNL
    Friend WithEvents pnl_NBVprogram As clsPreviewPNL
    Friend WithEvents pic_BVIcon As System.Windows.Forms.PictureBox
    Friend WithEvents pic_NBVIcon As System.Windows.Forms.PictureBox
    Friend WithEvents picLock As System.Windows.Forms.PictureBox
    Friend WithEvents tmrFGClipProperties As System.Windows.Forms.Timer
    Friend WithEvents tmrTOD_Date_VBLs As System.Windows.Forms.Timer
    Friend WithEvents cLblMBtn_PlayBV As IxmeVik.cLblMediaButton
    Friend WithEvents cLblMBtn_PlayNBV As IxmeVik.cLblMediaButton
    Friend WithEvents cLblMBtn_PauseBV As IxmeVik.cLblMediaButton
    Friend WithEvents cLblMBtn_PauseNBV As IxmeVik.cLblMediaButton
    Friend WithEvents cLblMBtn_StopBV As IxmeVik.cLblMediaButton
    Friend WithEvents cLblMBtn_StopNBV As IxmeVik.cLblMediaButton
    Friend WithEvents cLblMBtn_Stop_FGBug As IxmeVik.cLblMediaButton
    Friend WithEvents lblClipNameBV As IxmeVik.cSmoothLabel
    Friend WithEvents lblClipNameNBV As IxmeVik.cSmoothLabel
    Friend WithEvents tmrDraw_BGOverlay As System.Windows.Forms.Timer
    Friend WithEvents cLblMBtn_Stop_BGBug As IxmeVik.cLblMediaButton
    Friend WithEvents tmr_FG_BugPlaylist As System.Windows.Forms.Timer
    Friend WithEvents picLive_1 As System.Windows.Forms.PictureBox
    Friend WithEvents picLive_2 As System.Windows.Forms.PictureBox
    Friend WithEvents picLive_3 As System.Windows.Forms.PictureBox
    Friend WithEvents picLive_4 As System.Windows.Forms.PictureBox
    Friend WithEvents picLive_PGM As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' Backing field for _3DIndex, which is passed as the first argument to frmUI.mvp in
    ''' GetCurrentClipStatus and GetNextClipStatus, so it must be set before either is called.
    ''' </summary>
    Private my3DIndex As Short
    Public Property _3DIndex() As Short
        Get
            _3DIndex = my3DIndex
        End Get
        Set(ByVal value As Short)
            my3DIndex = value
        End Set
    End Property

    Private WithEvents LEDLive As Bulb.LedBulb

    Private Event MyPlaylistEvent As MyPlaylistEventEventHandler
    Public Event MasterPlayListUpdate As MasterPlayListUpdateEventHandler

    Public Property SwitcherModeSupported() As Boolean
        Get
            SwitcherModeSupported = mySwitcherMode
        End Get
        Set(ByVal value As Boolean)
            mySwitcherMode = value

            ' The five live input pictures are always switched together here, with no check of the
            ' LED or the Blackmagic settings, unlike getPicLiveInputButtonsVisible.
            If mySwitcherMode = True Then
                picLive_1.Visible = True
                picLive_2.Visible = True
                picLive_3.Visible = True
                picLive_4.Visible = True
                picLive_PGM.Visible = True
            Else
                picLive_1.Visible = False
                picLive_2.Visible = False
                picLive_3.Visible = False
                picLive_4.Visible = False
                picLive_PGM.Visible = False
            End If
            ' Update paints any already invalidated region at once instead of waiting for the next
            ' paint message.
            Me.Update()
        End Set
    End Property


    Public Property Locked() As Boolean
        Get
            Locked = myLocked
        End Get
        Set(ByVal value As Boolean)
            myLocked = value
            ' The previous image is kept so it can be disposed only after its replacement is
            ' assigned; the picture box therefore never shows a disposed image, and each state
            ' gets its own cloned copy.
            Dim oldImage As Image = picLock.BackgroundImage
            If myLocked = True Then
                picLock.BackgroundImage = My.Resources.lock.Clone
            Else
                picLock.BackgroundImage = My.Resources.lock_off_disabled.Clone
            End If
            If oldImage IsNot Nothing Then oldImage.Dispose()
        End Set
    End Property

    Public Property DisplayName() As String
        Get
            Return my_Display_Name
        End Get
        Set(ByVal Value As String)
            my_Display_Name = Value
            ' Only a repaint is requested; the name is drawn by lblDisplayName_Paint from
            ' my_Display_Name, not through the label's Text.
            lblDisplayName.Invalidate()
        End Set
    End Property

    Public Property ID_Color() As Integer
        Get
            Return myID_Color
        End Get
        Set(ByVal Value As Integer)
            myID_Color = Value
            ' The value is an ARGB integer read in lblDisplayName_Paint as the gradient's start
            ' colour.
            lblDisplayName.Invalidate()
        End Set
    End Property

    Private Sub lblDisplayName_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblDisplayName.Paint

        Dim ColStart As Color
        Dim ColEnd As Color
        ' FromArgb with one Integer takes alpha from the high byte, so a value whose top byte is
        ' zero gives a fully transparent start; for example &HFFFF0000 gives opaque red fading to
        ' the fixed dark grey.
        ColStart = Color.FromArgb(myID_Color)
        ColEnd = Color.FromArgb(255, 48, 48, 48)

        If Not IsNumeric(lblDisplayName.Width) Then
            Exit Sub
        End If

        ' Both points share the mid-width x, so the gradient runs straight down; for a label 200
        ' wide and 30 high it goes from (100,0) at the ID colour to (100,30) at grey.
        Dim PointStart = New Point(CInt(lblDisplayName.Width / 2), 0)
        Dim PointEnd = New Point(CInt(lblDisplayName.Width / 2), lblDisplayName.Height)

        e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        e.Graphics.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        Dim LGBrush = New LinearGradientBrush(PointStart, PointEnd, ColStart, ColEnd)

        ' The whole label is filled first so the text below is drawn over the gradient.
        e.Graphics.FillRectangle(LGBrush, New Rectangle(0, 0, lblDisplayName.Width, lblDisplayName.Height))

        Dim sFormat = StringFormat.GenericTypographic
        ' Centre alignment places the text horizontally around the x passed to DrawString, which
        ' is the mid-width point, starting at the top edge.
        sFormat.Alignment = StringAlignment.Center

        e.Graphics.DrawString(my_Display_Name, glob_Font_16_Bold, Brushes.White, CSng(lblDisplayName.Width / 2), 0, sFormat)

        ' The brush and string format are disposed at the end of each paint because a new brush is
        ' created on every repaint.
        LGBrush.Dispose()
        LGBrush = Nothing

        ColStart = Nothing
        ColEnd = Nothing

        PointStart = Nothing
        PointEnd = Nothing

        sFormat.Dispose()
        sFormat = Nothing

    End Sub

    Public Property OffsetX() As Integer
        Get
            OffsetX = myOffsetX
        End Get
        Set(ByVal value As Integer)
            myOffsetX = value
        End Set
    End Property
    Private myOverlayVisible As Boolean
    ''' <summary>
    ''' Besides storing the flag, this only shows or hides the stop button for the foreground bug.
    ''' </summary>
    Public Property OverLayVisible() As Boolean
        Get
            OverLayVisible = myOverlayVisible
        End Get
        Set(ByVal value As Boolean)
            myOverlayVisible = value
            If value = True Then
                cLblMBtn_Stop_FGBug.Visible = True
            Else
                cLblMBtn_Stop_FGBug.Visible = False
            End If
        End Set
    End Property

    Private myScaler As clsDisplaySurface.Scalers
    Public Property ExternalScaler() As clsDisplaySurface.Scalers
        Get
            ExternalScaler = myScaler
        End Get
        Set(ByVal value As clsDisplaySurface.Scalers)
            myScaler = value
        End Set
    End Property

    Private myScalerIP As String
    Public Property ExternalScalerIP() As String
        Get
            ExternalScalerIP = myScalerIP
        End Get
        Set(ByVal value As String)
            myScalerIP = value
        End Set
    End Property


    ''' <summary>
    ''' The stop method for the background layer is only stored here; FG_StopTo does the same for
    ''' the foreground layer.
    ''' </summary>
    Public Property BG_StopTo() As StopClipMethod
        Get
            Return _BGStop2Level
        End Get

        Set(ByVal value As StopClipMethod)
            _BGStop2Level = value
        End Set
    End Property
    Public Property FG_StopTo() As StopClipMethod
        Get
            Return _FGStop2Level
        End Get

        Set(ByVal value As StopClipMethod)
            _FGStop2Level = value
        End Set
    End Property

    ''' <summary>
    ''' When frmUI.aborting() is true, Exit Function returns the default Short, 0, without asking
    ''' frmUI.mvp.
    ''' </summary>
    Public Function GetCurrentClipStatus(ByVal LayerIndex As Short) As Short
        If frmUI.aborting() Then
            Exit Function
        End If
        Return frmUI.mvp.getCurrentClipStatus(_3DIndex, LayerIndex)
    End Function

    ''' <summary>
    ''' Same early exit as GetCurrentClipStatus: 0 while aborting, otherwise the next clip status
    ''' for this channel and layer.
    ''' </summary>
    Public Function GetNextClipStatus(ByVal LayerIndex As Short) As Short
        If frmUI.aborting() Then
            Exit Function
        End If
        Return frmUI.mvp.getNextClipStatus(_3DIndex, LayerIndex)
    End Function

    Public Property LiveInput_Source() As Live_Sources
        Get
            LiveInput_Source = _LiveSource
        End Get
        Set(ByVal value As Live_Sources)
            _LiveSource = value
        End Set
    End Property

    ''' <summary>
    ''' Order matters: the LED state is set and repainted before getPicLiveInputButtonsVisible reads
    ''' LEDLive.On, and the PGM background image is applied before the pictures may become visible.
    ''' </summary>
    Public Sub SetLiveDesc(ByVal sSRC As String, ByVal bCaptureState As Boolean)
        lblLiveSrcDesc.Text = sSRC
        LEDLive.On = bCaptureState
        LEDLive.Update()
        SetpicLiveBGImages("PGM")
        getPicLiveInputButtonsVisible(LEDLive.On)
    End Sub

    ''' <summary>
    ''' With bVisible true the pictures are shown only when the switcher mode is both supported and
    ''' enabled; otherwise their visibility is left as it was. With bVisible false they are always
    ''' hidden. Refresh then repaints the control at once.
    ''' </summary>
    Private Sub getPicLiveInputButtonsVisible(ByVal bVisible As Boolean)
        If bVisible Then
            If glob_BlackmagicSetings.IsSwitcherModeSupported And glob_BlackmagicSetings.EnableSwitcherMode Then
                picLive_1.Visible = True
                picLive_2.Visible = True
                picLive_3.Visible = True
                picLive_4.Visible = True
                picLive_PGM.Visible = True
            End If
        Else
            picLive_1.Visible = False
            picLive_2.Visible = False
            picLive_3.Visible = False
            picLive_4.Visible = False
            picLive_PGM.Visible = False
        End If
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Clicks on the live LED are ignored while the control is locked; otherwise ToggleLiveOnOff
    ''' handles the change.
    ''' </summary>
    Private Sub LEDLive_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LEDLive.Click
        If Locked Then Exit Sub
        ToggleLiveOnOff()
    End Sub
End Class
