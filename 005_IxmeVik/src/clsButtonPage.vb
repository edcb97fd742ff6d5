''' <summary>
''' Serializable page of media buttons with sixteen default tab names; the button array stays unset
''' until assigned.
''' </summary>
<Serializable()>
Public Class clsButtonPage
    Public ButtonPageVersion As Integer = 0
    Public ButtonPageName As String = ""
    Public TabNames() As String = {"Page1", "Page2", "Page3", "Page4", "Page5", "Page6", "Page7", "Page8", "Page9", "Page10", "Page11", "Page12", "Page13", "Page14", "Page15", "Page16"}
    Public MediaButtons() As clsMediaButton

End Class
