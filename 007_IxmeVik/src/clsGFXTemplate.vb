''' <summary>
''' Serializable data holder that groups a canvas rectangle, wallpaper and intro-video strings, a
''' loop flag, a video rectangle and an array of graphic elements.
''' </summary>
<Serializable()> _
Public Class clsGFXTemplate
    Public ParentCanvas As Rectangle
    Public ParentCanvasWallPaper As String = ""
    Public BugIntroVideo As String = ""
    Public BugIntroVideoSampleFrame As String = ""
    Public BugIntroVideoLoop As Boolean = False
    Public BugIntroVideoRectangle As Rectangle
    Public GfxElements As clsGFXElement()
End Class
