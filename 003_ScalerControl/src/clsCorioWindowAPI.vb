''' <summary>
''' One scaler window's place: its centre and size on the canvas, as the scaler reports and takes
''' them (text).
''' </summary>
Public Class clsCorioWindowAPI
    Public Property CanXCentre As String = ""
    Public Property CanYCentre As String = ""
    Public Property CanWidth As String = ""
    Public Property CanHeight As String = ""
End Class
