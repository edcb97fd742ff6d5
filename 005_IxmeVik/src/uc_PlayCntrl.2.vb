' Properties for a playback user control that store their values in backing fields, several of
' which also update the control's display. The switcher mode, lock state, overlay flag, display
' name and ID color drive what the control shows, and the name label is painted by hand from the
' name and color. The two status functions return -1 while frmUI.aborting is set, otherwise they
' ask frmUI.mvp using _3DIndex, so _3DIndex should be set before any status is queried.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Threading
Imports Bulb

Partial Public Class uc_PlayCntrl
    Inherits System.Windows.Forms.UserControl

    Public Property _3DIndex() As Short
        Get
            Return my3DIndex
        End Get
        Set(value As Short)
            my3DIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Turning the mode on or off shows or hides all five live indicator pictures together, and
    ''' Update repaints the control right away.
    ''' </summary>
    Public Property SwitcherModeSupported As Boolean
        Get
            Return mySwitcherMode
        End Get
        Set(value As Boolean)
            mySwitcherMode = value
            If mySwitcherMode Then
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
            ' The old background is kept so it can be disposed once the new clone is assigned,
            ' which stops each toggle from leaking an image.
            Dim oldImage As Image = Me.picLock.BackgroundImage
            If myLocked Then
                Me.picLock.BackgroundImage = My.Resources.lock.Clone
            Else
                Me.picLock.BackgroundImage = My.Resources.lock_off_disabled.Clone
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
            ' Invalidate schedules a repaint, so lblDisplayName_Paint redraws the label with the
            ' new name.
            Me.lblDisplayName.Invalidate()
        End Set
    End Property
    Public Property ID_Color As Integer
        Get
            Return myID_Color
        End Get
        Set(value As Integer)
            myID_Color = value
            ' The color takes effect only when the label is repainted, which Invalidate schedules
            ' here.
            Me.lblDisplayName.Invalidate()
        End Set
    End Property
    Private Sub lblDisplayName_Paint(sender As Object, e As PaintEventArgs) Handles lblDisplayName.Paint
        ' myID_Color is read as packed ARGB, so for example &HFF0000FF gives opaque blue, and a
        ' value whose alpha byte is zero fills with a fully transparent color.
        Dim myColor As Color = Color.FromArgb(myID_Color)
        If IsNumeric(lblDisplayName.Width) Then
            e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
            e.Graphics.CompositingQuality = CompositingQuality.HighQuality
            e.Graphics.SmoothingMode = SmoothingMode.HighQuality
            Dim sb As New SolidBrush(myColor)
            ' Errors from the fill are swallowed so that the name text is still drawn.
            Try
                e.Graphics.FillRectangle(sb, New Rectangle(0, 0, lblDisplayName.Width, lblDisplayName.Height))
            Catch ex As Exception
            End Try
            sb.Dispose()
            Dim sf As StringFormat = StringFormat.GenericTypographic
            sf.Alignment = StringAlignment.Center
            Try
                ' The text is centered on x = half the label width and starts at the top edge, so
                ' a label 120 wide centers its text at x = 60.
                e.Graphics.DrawString(my_Display_Name, glob_Font_16_Bold, Brushes.White, lblDisplayName.Width / 2, 0, sf)
            Catch ex As Exception
            End Try
            sf.Dispose()
            sf = Nothing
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
            ' The stop button shows as a stop button only while the overlay is visible, and
            ' otherwise its type is None.
            If value Then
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
    Public Property BG_StopTo As StopClipMethod
        Get
            Return _BGStop2Level
        End Get
        Set(value As StopClipMethod)
            _BGStop2Level = value
        End Set
    End Property
    Public Property FG_StopTo As StopClipMethod
        Get
            Return _FGStop2Level
        End Get
        Set(value As StopClipMethod)
            _FGStop2Level = value
        End Set
    End Property
    Public Function GetCurrentClipStatus(LayerIndex As Short) As Short
        ' A result of -1 means no status because the application is aborting, and frmUI.mvp is not
        ' called in that case.
        If frmUI.aborting Then
            Return -1
        End If
        Return frmUI.mvp.getCurrentClipStatus(_3DIndex, LayerIndex)
    End Function
    ''' <summary>
    ''' Works like GetCurrentClipStatus, but returns the status of the next clip on the layer.
    ''' </summary>
    Public Function GetNextClipStatus(LayerIndex As Short) As Short
        If frmUI.aborting Then
            Return -1
        End If
        Return frmUI.mvp.getNextClipStatus(_3DIndex, LayerIndex)
    End Function

End Class
