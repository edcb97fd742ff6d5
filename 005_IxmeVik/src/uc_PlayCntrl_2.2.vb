' Holds the public properties and query methods of a playback control, whose setters store a
' backing field and then mirror the new value onto child controls: the live indicators, the lock
' icon, the display-name label and a stop button. Some properties only store a value for other
' code to read. The clip status and file name queries forward to frmUI.mvp with _3DIndex and a
' layer index, so _3DIndex should be set before they are called.
Imports System.ComponentModel
Imports System.Threading

Imports System.Data.SqlClient
Imports MvpLib.EnumDeclarations
Imports PC_VolumeControl
Imports Bulb


Imports System.Windows
Imports System.Windows.Media.Animation

Partial Public Class uc_PlayCntrl_2
    Inherits System.Windows.Forms.UserControl

#Region "Declarations / properties"

    ''' <summary>
    ''' Passed as the first argument of each clip status and file name query below, so it selects
    ''' which target those queries address.
    ''' </summary>
    Public Property _3DIndex As Short
        Get
            Return my3DIndex
        End Get
        Set(value As Short)
            my3DIndex = value
        End Set
    End Property

    Public Event MasterPlayListUpdate As MasterPlayListUpdateEventHandler

    Public Property SwitcherModeSupported As Boolean
        Get
            Return mySwitcherMode
        End Get
        Set(value As Boolean)
            mySwitcherMode = value
            ' All five live pictures are shown or hidden together, and Update forces an immediate
            ' repaint instead of waiting for the message loop.
            If mySwitcherMode Then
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
            Update()
        End Set
    End Property

    Public Property Locked As Boolean
        Get
            Return myLocked
        End Get
        Set(value As Boolean)
            myLocked = value
            ' The previous image is kept so it can be disposed after the swap, which releases the
            ' bitmap being replaced on each assignment.
            Dim oldImage As System.Drawing.Image = Me.picLock.BackgroundImage
            If myLocked Then
                Me.picLock.BackgroundImage = My.Resources.lock
            Else
                Me.picLock.BackgroundImage = My.Resources.lock_off_disabled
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
            ' Invalidate rather than setting Text, because the label's face is drawn by
            ' lblDisplayName_Paint from this field and ID_Color.
            lblDisplayName.Invalidate()
        End Set
    End Property

    Public Property ID_Color As Integer
        Get
            Return myID_Color

        End Get
        Set(value As Integer)
            myID_Color = value
            lblDisplayName.Invalidate()
        End Set
    End Property

    Private Sub lblDisplayName_Paint(sender As Object, e As PaintEventArgs) Handles lblDisplayName.Paint
        ' The integer is read as packed ARGB, so &HFF0000FF gives opaque blue, while a value with
        ' a zero top byte, such as &H0000FF, gives a fully transparent fill.
        Dim display_name_background_color As Color = Color.FromArgb(myID_Color)
        If IsNumeric(Me.lblDisplayName.Width) Then
            e.Graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
            e.Graphics.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            Dim brush As New SolidBrush(display_name_background_color)

            Try
                e.Graphics.FillRectangle(brush, New Rectangle(0, 0, lblDisplayName.Width, lblDisplayName.Height))
            Catch ex As Exception

            End Try

            brush.Dispose()

            ' Centered alignment with an x anchor of half the width centers the text horizontally;
            ' for a 120-pixel label the anchor is x = 60, drawn from the top edge.
            Dim textFormat As StringFormat = StringFormat.GenericTypographic
            textFormat.Alignment = StringAlignment.Center

            Try
                e.Graphics.DrawString(my_Display_Name, glob_Font_16_Bold, Brushes.White, lblDisplayName.Width / 2, 0, textFormat)
            Catch ex As Exception

            End Try

            textFormat.Dispose()
            textFormat = Nothing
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
            ' True gives the foreground stop button its stop type; false sets it to None.
            If value = True Then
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

    ''' <summary>
    ''' Only stores the method; nothing in these members acts on it.
    ''' </summary>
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

    Public Function GetCurrentClipStatus(ByVal LayerIndex As Short) As Short
        ' Returns -1 without calling into frmUI.mvp while frmUI.aborting is set, so callers should
        ' treat -1 as no status.
        If frmUI.aborting Then Return -1
        Return frmUI.mvp.getCurrentClipStatus(_3DIndex, LayerIndex)
    End Function

    Public Function GetNextClipStatus(ByVal LayerIndex As Short) As Short
        If frmUI.aborting Then Return -1
        Return frmUI.mvp.getNextClipStatus(_3DIndex, LayerIndex)
    End Function

    Public Function GetNextClipFileName(ByVal LayerIndex As Short) As String
        ' An empty string stands for no file name while aborting, mirroring the -1 returned by the
        ' status queries.
        If frmUI.aborting Then Return ""
        Return frmUI.mvp.getNextClipFileName(_3DIndex, LayerIndex)
    End Function

    Public Function GetCurrentClipFileName(ByVal LayerIndex As Short) As String
        If frmUI.aborting Then Return ""
        Return frmUI.mvp.getClipFileName(_3DIndex, LayerIndex)
    End Function

    Public Property LiveInput_Source As Live_Sources
        Get
            Return _LiveSource
        End Get
        Set(value As Live_Sources)
            _LiveSource = value
        End Set
    End Property

    ''' <summary>
    ''' The LED state is set before it is read back, so the live input buttons' visibility follows
    ''' the bCaptureState passed in, after the live pictures get their PGM background.
    ''' </summary>
    Public Sub SetLiveDesc(sSRC As String, bCaptureState As Boolean)
        Me.lblLiveSrcDesc.Text = sSRC
        Me.LEDLive.On = bCaptureState
        LEDLive.Update()
        SetpicLiveBGImages("PGM")
        getPicLiveInputButtonsVisible(LEDLive.On)
    End Sub

#End Region

End Class
