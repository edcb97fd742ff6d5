''' <summary>
''' Holds a serializable description of one display layout: a named surface with its size, a window
''' background color packed into an ARGB integer, an output target name, live-view and scaler
''' settings, and an array of sections. Each section pairs a source rectangle with a destination
''' rectangle. cls3DLayoutContainer groups several layouts in one array so that they can be stored
''' together. Every class carries the Serializable attribute, because .NET serialization that honors
''' that attribute needs it on each class reachable from the root object. Apart from the
''' RenderToOutput setter, the types only hold data and contain no logic.
''' </summary>
<Serializable()> Public Class cls3DDisplayLayout
    ''' <summary>
    ''' A section only stores its source and destination rectangles. Nothing here checks that they
    ''' are non-empty or that their sizes match, so any scaling between rSRC and rDST is left to the
    ''' code that reads the section.
    ''' </summary>
    <Serializable()> Public Class clsSection
        Private _SectionName As String = ""
        Public Property SectionName() As String
            Get
                Return _SectionName
            End Get
            Set(value As String)
                _SectionName = value
            End Set
        End Property
        Private _rSRC As Rectangle
        Public Property rSRC() As Rectangle
            Get
                Return _rSRC
            End Get
            Set(value As Rectangle)
                _rSRC = value
            End Set
        End Property
        Private _rDST As Rectangle
        Public Property rDST() As Rectangle
            Get
                Return _rDST
            End Get
            Set(value As Rectangle)
                _rDST = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' The color is kept as a packed ARGB integer so that it serializes as a plain number;
    ''' Color.FromArgb(Integer) and Color.ToArgb convert between this value and a Color.
    ''' </summary>
    Private _ProgWinBGColor_ARGB As Integer = 0
    Public Property ProgramWindowBGColor_ARGB() As Integer
        Get
            Return _ProgWinBGColor_ARGB
        End Get
        Set(value As Integer)
            _ProgWinBGColor_ARGB = value
        End Set
    End Property
    Private _SurfaceName As String = ""
    Public Property SurfaceName() As String
        Get
            Return _SurfaceName
        End Get
        Set(value As String)
            _SurfaceName = value
        End Set
    End Property
    Private _SurfaceSize As Size
    Public Property SurfaceSize() As Size
        Get
            Return _SurfaceSize
        End Get
        Set(value As Size)
            _SurfaceSize = value
        End Set
    End Property
    ''' <summary>
    ''' The output name is "GFX" until a non-blank value is assigned.
    ''' </summary>
    Private _RenderOut As String = "GFX"
    Public Property RenderToOutput() As String
        Get
            Return _RenderOut
        End Get
        Set(value As String)
            ' Blank or whitespace-only values are ignored, so the output name keeps its previous
            ' value and this setter never empties it. Passing Nothing throws at Trim.
            If Not value.Trim = "" Then
                _RenderOut = value
            End If

        End Set
    End Property

    ''' <summary>
    ''' This is a public field with no initializer, so it stays Nothing until some code assigns an
    ''' array to it.
    ''' </summary>
    Public arSections() As clsSection
    Private myBGResize As Boolean = False
    Private myShowLive As Boolean = False
    ''' <summary>
    ''' Live stretching is the only live option that starts as True; background resize, show-live
    ''' and de-interlace all start as False.
    ''' </summary>
    Private myStretchLive As Boolean = True
    Private myDeInterlaceLive As Boolean = False
    Private myScalerDefPreset As String = ""
    Private myScalerCom As String = ""
    Public Property bAllowBGResize As Boolean
        Get
            Return myBGResize
        End Get
        Set(value As Boolean)
            myBGResize = value
        End Set
    End Property
    Public Property bShowLive As Boolean
        Get
            Return myShowLive
        End Get
        Set(value As Boolean)
            myShowLive = value
        End Set
    End Property
    Public Property bStretchLive As Boolean
        Get
            Return myStretchLive
        End Get
        Set(value As Boolean)
            myStretchLive = value
        End Set
    End Property
    Public Property bDeInterlaceLive As Boolean
        Get
            Return myDeInterlaceLive
        End Get
        Set(value As Boolean)
            myDeInterlaceLive = value
        End Set
    End Property

    Public Property sScalerDefaultPresetNumber As String
        Get
            Return myScalerDefPreset
        End Get
        Set(ByVal value As String)
            myScalerDefPreset = value
        End Set
    End Property

    Public Property sScalerCom As String
        Get
            Return myScalerCom
        End Get
        Set(ByVal value As String)
            myScalerCom = value
        End Set
    End Property

End Class

<Serializable()> Public Class cls3DLayoutContainer
    ''' <summary>
    ''' Like arSections, this array is Nothing until a caller assigns it.
    ''' </summary>
    Public Layouts() As cls3DDisplayLayout
End Class
