''' <summary>
''' Holds one display layout: surface name and size, output name, a background colour, live-video
''' options, scaler settings and an array of named sections, each with two rectangles. Every value
''' sits in a private field behind a plain get/set property, and only RenderToOutput filters its
''' input. The class and its nested section class are marked Serializable, so a layout and its
''' sections can be written and read as one object graph, as cls3DLayoutContainer does for a set of
''' layouts.
''' </summary>
<Serializable()> Public Class cls3DDisplayLayout

#Region "Data"
    ''' <summary>
    ''' Colour held as a single ARGB integer; 0 until set.
    ''' </summary>
    Private _ProgWinBGColor_ARGB As Integer = 0
    Private _SurfaceName As String = ""
    Private _SurfaceSize As Size
    Private _RenderOut As String = "DVI"
    Private myBGResize As Boolean = False
    Private myShowLive As Boolean = False
    ''' <summary>
    ''' Stretching is the only live option that starts enabled.
    ''' </summary>
    Private myStretchLive As Boolean = True
    Private myDeInterlaceLive As Boolean = False
    Private myScalerIndex As Integer = 0
    Private myScalerCom As String = ""
#End Region

#Region "Properties"
    Public Property ProgramWindowBGColor_ARGB() As Integer
        Get
            Return _ProgWinBGColor_ARGB
        End Get
        Set(ByVal value As Integer)
            _ProgWinBGColor_ARGB = value
        End Set
    End Property
    Public Property SurfaceName() As String
        Get
            Return Me._SurfaceName
        End Get
        Set(ByVal value As String)
            Me._SurfaceName = value
        End Set
    End Property
    Public Property SurfaceSize() As Size
        Get
            Return Me._SurfaceSize
        End Get
        Set(ByVal value As Size)
            Me._SurfaceSize = value
        End Set
    End Property
    Public Property RenderToOutput() As String
        Get
            Return _RenderOut
        End Get
        Set(ByVal value As String)
            ' An empty or whitespace-only value is ignored, so the previous output name, initially
            ' "DVI", stays.
            If value.Trim = "" Then Exit Property
            _RenderOut = value
        End Set
    End Property
    Public Property bAllowBGResize() As Boolean
        Get
            Return myBGResize
        End Get
        Set(ByVal value As Boolean)
            myBGResize = value
        End Set
    End Property
    Public Property bShowLive() As Boolean
        Get
            Return myShowLive
        End Get
        Set(ByVal value As Boolean)
            myShowLive = value
        End Set
    End Property
    Public Property bStretchLive() As Boolean
        Get
            Return myStretchLive
        End Get
        Set(ByVal value As Boolean)
            myStretchLive = value
        End Set
    End Property
    Public Property bDeInterlaceLive() As Boolean
        Get
            Return myDeInterlaceLive
        End Get
        Set(ByVal value As Boolean)
            myDeInterlaceLive = value
        End Set
    End Property
    Public Property iScalerIndex() As Integer
        Get
            Return myScalerIndex
        End Get
        Set(ByVal value As Integer)
            myScalerIndex = value
        End Set
    End Property
    Public Property sScalerCom() As String
        Get
            Return myScalerCom
        End Get
        Set(ByVal value As String)
            myScalerCom = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Public field that stays Nothing until a caller assigns an array; its elements are serialized
    ''' with the layout, which requires clsSection to be Serializable too.
    ''' </summary>
    Public arSections() As clsSection

    ''' <summary>
    ''' One named section holding the rectangles rSRC and rDST. Rectangle is a structure, so the
    ''' getters return copies, and changing a returned value does not change the section.
    ''' </summary>
    <Serializable()> Public Class clsSection
#Region "Data"
        Private _SectionName As String = ""
        Private _rSRC As Rectangle
        Private _rDST As Rectangle
#End Region

        Public Property SectionName() As String
            Get
                Return Me._SectionName
            End Get
            Set(ByVal value As String)
                Me._SectionName = value
            End Set
        End Property

        Public Property rSRC() As Rectangle
            Get
                Return _rSRC
            End Get
            Set(ByVal value As Rectangle)
                _rSRC = value
            End Set
        End Property
        Public Property rDST() As Rectangle
            Get
                Return _rDST
            End Get
            Set(ByVal value As Rectangle)
                _rDST = value
            End Set
        End Property
    End Class

End Class
