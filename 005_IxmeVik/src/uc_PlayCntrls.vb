' A Windows Forms user control (partial class) that acts as one playback channel's panel and wraps
' the shared `frmUI.mvp` player object. Its properties mostly store values in backing fields. Some
' setters also refresh the panel: the live indicator images, the lock icon, the custom-painted
' name label and the overlay stop button. The clip status queries forward this control's
' `_3DIndex` and a layer index to the player. They first check the shared `frmUI.aborting` flag.
Imports MV.MVPLAY25Lib

Imports MV.MVPLAY25Lib.EnumResolverType
Imports MvLib.MvControlEnum.TransitionModes
Imports MvLib.MvControlEnum.MvScreenType
Imports System.Threading
Imports System.ComponentModel
Imports System.Net.WebRequestMethods

Partial Public Class uc_PlayCntrl
    Inherits System.Windows.Forms.UserControl



    ''' <summary>
    ''' `_3DIndex` is the channel number sent as the first argument of every `mvp` status query
    ''' below, so it must be set before those queries run.
    ''' </summary>
    Public Property _3DIndex() As Int16
        Get
            _3DIndex = my3DIndex
        End Get
        Set(ByVal value As Int16)
            my3DIndex = value
        End Set
    End Property

    Private Event MyPlaylistEvent As MyPlaylistEventEventHandler

    Public Property SwitcherModeSupported As Boolean
        Get
            Return mySwitcherMode
        End Get
        Set(value As Boolean)
            mySwitcherMode = value
            ' Switcher mode controls the four numbered live images and the PGM image together.
            ' `Update` then repaints at once instead of waiting for the message loop.
            If mySwitcherMode = True Then
                Me.picLive_1.Visible = True
                Me.picLive_2.Visible = True
                Me.picLive_3.Visible = True
                Me.picLive_4.Visible = True
                Me.picLive_PGM.Visible = True
            Else
                Me.picLive_1.Visible = False
                Me.picLive_2.Visible = False
                Me.picLive_3.Visible = False
                Me.picLive_4.Visible = False
                Me.picLive_PGM.Visible = False

            End If

            Me.Update()


        End Set
    End Property

    Public Property Locked As Boolean
        Get
            Return myLocked
        End Get
        Set(value As Boolean)
            myLocked = value
            ' The previous image is saved before it is replaced and disposed afterwards. `Clone`
            ' gives the picture box its own bitmap, so each toggle releases the one it replaces.
            Dim oldImage As System.Drawing.Image = picLock.BackgroundImage
            If myLocked = True Then
                picLock.BackgroundImage = My.Resources.lock.Clone
            Else
                picLock.BackgroundImage = My.Resources.lock_off_disabled.Clone
            End If
            If oldImage IsNot Nothing Then oldImage.Dispose()
        End Set
    End Property

    Public Property DisplayName As String
        Get
            Return my_Display_Name
        End Get
        Set(value As String)
            my_Display_Name = value
            ' The label's text is never set here. `Refresh` raises `lblDisplayName_Paint`, which
            ' draws `my_Display_Name` itself.
            lblDisplayName.Refresh()
        End Set
    End Property

    Public Property ID_Color As Integer
        Get
            Return myID_Color
        End Get
        Set(value As Integer)
            myID_Color = value
            ' A colour change also goes through `Refresh`, because the paint handler reads
            ' `myID_Color` on every paint.
            lblDisplayName.Refresh()
        End Set
    End Property

    Private Sub lblDisplayName_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblDisplayName.Paint
        ' The integer is read as ARGB with the top byte as alpha. For example, &HFF0000FF paints
        ' opaque blue, while a value whose top byte is zero fills with a fully transparent colour.
        Dim myColor As System.Drawing.Color = Drawing.Color.FromArgb(Me.myID_Color)
        Dim brush As Brush
        If IsNumeric(lblDisplayName.Width) = True Then
            e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
            e.Graphics.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

            brush = New SolidBrush(myColor)
            Try
                ' The colour fills the whole label as the name's background. Any drawing exception
                ' is swallowed so painting carries on to the text.
                e.Graphics.FillRectangle(brush, New Rectangle(0, 0, lblDisplayName.Width, lblDisplayName.Height))
            Catch ex As Exception

            End Try
            brush.Dispose()

            Dim Format As Drawing.StringFormat
            Format = StringFormat.GenericTypographic
            Format.Alignment = StringAlignment.Center
            Try
                ' Centre alignment anchored at half the width centres the name. For a label 200
                ' pixels wide, the anchor is x = 100 and the text spreads evenly around it.
                e.Graphics.DrawString(Me.my_Display_Name, glob_Font_16_Bold, Drawing.Brushes.White, lblDisplayName.Width / 2, 0, Format)
            Catch ex As Exception

            End Try
            Format.Dispose()
            Format = Nothing
        End If

    End Sub
    Public Property OffsetX As Integer
        Get
            Return myOffsetX
        End Get
        Set(value As Integer)
            myOffsetX = value
        End Set
    End Property
    Public Property OverLayVisible As Boolean
        Get
            Return myOverlayVisible
        End Get
        Set(value As Boolean)
            myOverlayVisible = value
            If value = True Then
                ' The overlay flag decides the stop button's type: a Stop button while the overlay
                ' is visible, otherwise `None`.
                cLblMBtn_Stop_FGBug.ButtonType = cLblMediaButton.MediaButtonType.StopButton
            Else
                cLblMBtn_Stop_FGBug.ButtonType = cLblMediaButton.MediaButtonType.None
            End If

        End Set
    End Property
    Public Property ExternalScalerPreset As String
        Get
            Return myScalerIP
        End Get
        Set(value As String)
            myScalerIP = value
        End Set
    End Property

    Public Overloads Property BG_StopTo() As StopClipMethod
        Get
            Return _BGStop2Level
        End Get
        Set(ByVal value As StopClipMethod)
            _BGStop2Level = value
        End Set
    End Property
    Public Overloads Property FG_StopTo() As StopClipMethod
        Get
            Return _FGStop2Level
        End Get
        Set(ByVal value As StopClipMethod)
            _FGStop2Level = value
        End Set
    End Property
    Public Function GetCurrentClipStatus(ByVal LayerIndex As Short) As Short
        ' While the form is aborting, -1 is returned without calling the player, so callers must
        ' treat -1 as "no status".
        If frmUI.aborting Then Return -1
        Return frmUI.mvp.getCurrentClipStatus(_3DIndex, LayerIndex)
    End Function
    Public Function GetNextClipStatus(ByVal LayerIndex As Short) As Short
        If frmUI.aborting Then Return -1
        Return frmUI.mvp.getNextClipStatus(_3DIndex, LayerIndex)
    End Function
    Public Property LiveInput_Source() As Live_Sources
        Get
            Return _LiveSource
        End Get
        Set(ByVal value As Live_Sources)
            _LiveSource = value
        End Set
    End Property


    Public Sub SetLiveDesc(ByVal sSRC As String, ByVal bCaptureState As Boolean)

        ' Shows the source text and capture LED first, then switches the live images to PGM.
        ' Button visibility follows the LED state that was just set.
        lblLiveSrcDesc.Text = sSRC
        LEDLive.On = bCaptureState
        LEDLive.Update()

        Me.SetpicLiveBGImages("PGM")
        getPicLiveInputButtonsVisible(LEDLive.On)

    End Sub


End Class
