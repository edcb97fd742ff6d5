''' <summary>
''' Turns each button click into a function-key press, so the five buttons run the same handling as
''' keys F1 through F5. Each handler builds a KeyEventArgs for its key and passes it to
''' frmUI.Process_Function_Keys with the key's numeric code and True.
''' </summary>
Public Class ucStopAll


    Private Sub btnHideAll_Live_Click(sender As Object, e As EventArgs) Handles btnHideAll_Live.Click
        Dim ev_K As New KeyEventArgs(Keys.F1)
        ' 112 equals Keys.F1. The numeric code and the event args must name the same key, as 113
        ' to 116 do for F2 to F5 below.
        frmUI.Process_Function_Keys(112, ev_K, True)
    End Sub

    Private Sub btnHideAll_BG_Clips_Click(sender As Object, e As EventArgs) Handles btnHideAll_BG_Clips.Click
        Dim ev_K As New KeyEventArgs(Keys.F2)
        frmUI.Process_Function_Keys(113, ev_K, True)
    End Sub

    Private Sub btnHideAll_BG_Tmp_Click(sender As Object, e As EventArgs) Handles btnHideAll_BG_Tmp.Click
        Dim ev_K As KeyEventArgs = Nothing
        Try
            ev_K = New KeyEventArgs(Keys.F3)
        Catch ex As Exception
            ev_K = Nothing
        End Try
        ' This reads as (ev_K Is Nothing) = False, so the call is skipped only when building the
        ' event args threw.
        If ev_K Is Nothing = False Then frmUI.Process_Function_Keys(114, ev_K, True)
    End Sub

    Private Sub btnHideAll_FG_Tmp_Click(sender As Object, e As EventArgs) Handles btnHideAll_FG_Tmp.Click
        Dim ev_K As KeyEventArgs = Nothing
        Try
            ev_K = New KeyEventArgs(Keys.F4)
        Catch ex As Exception
            ev_K = Nothing
        End Try
        If ev_K Is Nothing = False Then frmUI.Process_Function_Keys(115, ev_K, True)
    End Sub

    Private Sub btnHideAll_FG_Clips_Click(sender As Object, e As EventArgs) Handles btnHideAll_FG_Clips.Click
        Dim ev_K As KeyEventArgs = Nothing
        Try
            ev_K = New KeyEventArgs(Keys.F5)
        Catch ex As Exception
            ev_K = Nothing
        End Try
        If ev_K Is Nothing = False Then frmUI.Process_Function_Keys(116, ev_K, True)
    End Sub


    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
End Class
