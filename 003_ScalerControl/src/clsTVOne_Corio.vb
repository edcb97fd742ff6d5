''' <summary>
''' The settings ScalerControl takes from its one JSON argument: where the scaler is, the login,
''' and which window goes where (top-left corner and size, as text).
''' </summary>
Public Class clsTVOne_Corio
    Public Property IP As String = ""
    Public Property WindowName As String = ""
    Public Property sUsername As String = ""
    Public Property sPassword As String = ""
    Public Property sX As String = ""
    Public Property sY As String = ""
    Public Property sWidth As String = ""
    Public Property sHeight As String = ""
    Public Property pset As String = ""
End Class
