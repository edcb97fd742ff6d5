''' <summary>
''' Splash form whose Load handler runs no code when the form loads.
''' </summary>
Public NotInheritable Class SplashWorking

    Private Sub SplashWorking_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
    End Sub

End Class
