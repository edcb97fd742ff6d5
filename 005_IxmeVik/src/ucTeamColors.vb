''' <summary>
''' Defines a class that adds no members or behavior here.
''' </summary>
Public Class ucTeamColors

End Class
