''' <summary>
''' Marked Serializable so a whole template, including its GfxElements array, can be serialized as
''' one object graph.
''' </summary>
<Serializable()>
Public Class clsGFXTemplate

    'Define what the presentation canvas on the server will be
    Public ParentCanvas As Rectangle
    Public ParentCanvasWallPaper as string = ""

    Public BugIntroVideo As String = ""
    Public BugIntroVideoSampleFrame As String = ""
    Public BugIntroVideoLoop As Boolean = False
    Public BugIntroVideoRectangle As Rectangle

    'Overlays on top of the Canvas for effect
    Public GfxElements() As clsGFXElement
    Public ScalerPreset As String = ""
    Public TemplateName As String
End Class
