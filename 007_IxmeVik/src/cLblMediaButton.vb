''' <summary>
''' Label that stores which media control it stands for (stop, pause, play or none) and whether the
''' mouse is held on it. The mouse handlers set and clear the flag and then call Update; the shown
''' code does not read either value itself.
''' </summary>
Public Class cLblMediaButton
    Inherits System.Windows.Forms.Label

    Public Enum MediaButtonType
        None
        StopButton
        PauseButton
        PlayButton
    End Enum

#Region "Data"
    Private _MyButtonType As MediaButtonType = MediaButtonType.None
    Private _MyMouseIsDown As Boolean = False

#End Region

    Public Property ButtonType() As cLblMediaButton.MediaButtonType
        Get
            Return Me._MyButtonType
        End Get
        Set(ByVal value As cLblMediaButton.MediaButtonType)
            Me._MyButtonType = value
        End Set
    End Property
    Public Property MouseIsDown() As Boolean
        Get
            Return Me._MyMouseIsDown
        End Get
        Set(ByVal value As Boolean)
            Me._MyMouseIsDown = value
        End Set
    End Property

    ''' <summary>
    ''' Update immediately paints any region that is already invalidated, instead of waiting for the
    ''' message queue.
    ''' </summary>
    Private Sub cLblMediaButton_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        _MyMouseIsDown = True
        Me.Update()
    End Sub
    Private Sub cLblMediaButton_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        _MyMouseIsDown = False
        Me.Update()
    End Sub

End Class
