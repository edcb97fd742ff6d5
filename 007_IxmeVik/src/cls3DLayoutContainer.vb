''' <summary>
''' Wraps an array of layouts so the whole set serializes together.
''' </summary>
<Serializable()> Public Class cls3DLayoutContainer
    Public Layouts() As cls3DDisplayLayout
End Class
