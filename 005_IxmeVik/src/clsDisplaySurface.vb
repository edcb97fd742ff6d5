''' <summary>
''' Settings holder for one display output. Setters store values as given, with no validation or
''' link between properties, so consumers must check combinations themselves.
''' </summary>
Public Class clsDisplaySurface

    ''' <summary>
    ''' Defaults to "GFX", and any string is accepted.
    ''' </summary>
    Private _RenderOut As String = "GFX"

    ''' <summary>
    ''' GET/SET Value of Output Rendering Chain
    ''' </summary>
    Public Property RenderToOutput() As String
        Get
            Return _RenderOut
        End Get
        Set(ByVal value As String)
            _RenderOut = value
        End Set
    End Property

    Private myDisplayName As String = ""
    Public Property DisplayName() As String
        Get
            Return myDisplayName
        End Get
        Set(value As String)
            myDisplayName = value
        End Set
    End Property

    Private myOutputW As Integer = 0
    ''' <summary>
    ''' Property denoting size of physical output to display smaller than box dimensions
    ''' </summary>
    Public Property Output_Width() As Integer
        Get
            Return myOutputW
        End Get
        Set(value As Integer)
            myOutputW = value
        End Set
    End Property

    Private myOutputH As Integer = 0
    ''' <summary>
    ''' Property denoting size of physical output to display smaller than box dimensions
    ''' </summary>
    Public Property Output_Height() As Integer
        Get
            Return myOutputH
        End Get
        Set(value As Integer)
            myOutputH = value
        End Set
    End Property

    Private mySignH As Integer = 0
    ''' <summary>
    ''' Property denoting size of physical output to display
    ''' </summary>
    Public Property Sign_Height() As Integer
        Get
            Return mySignH
        End Get
        Set(value As Integer)
            mySignH = value
        End Set
    End Property

    Private mySignW As Integer = 0
    ''' <summary>
    ''' Property denoting size of physical output to display
    ''' </summary>
    Public Property Sign_Width() As Integer
        Get
            Return mySignW
        End Get
        Set(value As Integer)
            mySignW = value
        End Set
    End Property

    ''' <summary>
    ''' Both split sizes default to 0. EnableSplit is a separate flag and is not derived from them.
    ''' </summary>
    Private mySplitW As Integer = 0
    ''' <summary>
    ''' Property denoting frame splitting for video switchoff. If 0 no split required
    ''' </summary>
    Public Property SplitSectionWidth() As Integer
        Get
            Return mySplitW
        End Get
        Set(value As Integer)
            mySplitW = value
        End Set
    End Property

    Private myEnableSplit As Boolean
    Public Property EnableSplit As Boolean
        Get
            Return myEnableSplit
        End Get
        Set(value As Boolean)
            myEnableSplit = value
        End Set
    End Property

    Private mySplitH As Integer = 0
    ''' <summary>
    ''' Property denoting frame splitting for video switchoff. If 0 no split required
    ''' </summary>
    Public Property SplitSectionHeight() As Integer
        Get
            Return mySplitH
        End Get
        Set(value As Integer)
            mySplitH = value
        End Set
    End Property

    Private mySplitStartOffset As Integer = 0
    ''' <summary>
    ''' Property denoting offset of first split frame if a window section is to be selected
    ''' </summary>
    Public Property SplitStartOffset() As Integer
        Get
            Return mySplitStartOffset
        End Get
        Set(value As Integer)
            mySplitStartOffset = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to (0,0) until set.
    ''' </summary>
    Private myWindowLocation As System.Drawing.Point
    ''' <summary>
    ''' Physical Location of Output Window to be displayed
    ''' </summary>
    Public Property WindowLocation As System.Drawing.Point
        Get
            Return myWindowLocation
        End Get
        Set(value As System.Drawing.Point)
            myWindowLocation = value
        End Set
    End Property

    Private myIDColor As Integer
    ''' <summary>
    ''' Property denoting color for background fill and chromakey
    ''' </summary>
    Public Property ID_Color() As Integer
        Get
            Return myIDColor
        End Get
        Set(value As Integer)
            myIDColor = value
        End Set
    End Property

    ''' <summary>
    ''' This flag is stored independently of ID_Color. The transparency condition in its summary is
    ''' not enforced here.
    ''' </summary>
    Private myEnableChroma As Boolean
    ''' <summary>
    ''' Flag to enable chroma keying (if ID_Color is not fully transparent)
    ''' </summary>
    Public Property EnableChroma() As Boolean
        Get
            Return myEnableChroma
        End Get
        Set(value As Boolean)
            myEnableChroma = value
        End Set
    End Property

    Private myStretch As Boolean
    Public Property StretchContent As Boolean
        Get
            Return myStretch
        End Get
        Set(value As Boolean)
            myStretch = value
        End Set
    End Property

    ''' <summary>
    ''' Both scaler strings default to Nothing, unlike DisplayName, which starts as "".
    ''' </summary>
    Private myScalerPST As String
    Public Property ExternalScalerPreset As String
        Get
            Return myScalerPST
        End Get
        Set(value As String)
            myScalerPST = value
        End Set
    End Property

    Private myScalerCom As String
    Public Property ExternalScalerCom As String
        Get
            Return myScalerCom
        End Get
        Set(value As String)
            myScalerCom = value
        End Set
    End Property

    Private myBGResize As Boolean = False
    Public Property bAllowBGResize As Boolean
        Get
            Return myBGResize
        End Get
        Set(value As Boolean)
            myBGResize = value
        End Set
    End Property

    ''' <summary>
    ''' Holds a packed ARGB integer. For example, opaque black &amp;HFF000000 is stored as
    ''' -16777216.
    ''' </summary>
    Private myBGClrARGB As Integer
    Public Property BGColor_ARGB As Integer
        Get
            Return myBGClrARGB
        End Get
        Set(value As Integer)
            myBGClrARGB = value
        End Set
    End Property

    Private myDestMonitor As Integer
    Public Property DestinationMonitor As Integer
        Get
            Return myDestMonitor
        End Get
        Set(value As Integer)
            myDestMonitor = value
        End Set
    End Property

    Private myLive As Boolean = False
    Public Property bLiveCapture As Boolean
        Get
            Return myLive
        End Get
        Set(value As Boolean)
            myLive = value
        End Set
    End Property

    ''' <summary>
    ''' Live stretching defaults to True, while live capture and deinterlacing default to False.
    ''' </summary>
    Private myStretchLive As Boolean = True
    Public Property bStretchLive As Boolean
        Get
            Return myStretchLive
        End Get
        Set(value As Boolean)
            myStretchLive = value
        End Set
    End Property

    Private myDeInterlaceLive As Boolean = False
    Public Property bDeInterlaceLive As Boolean
        Get
            Return myDeInterlaceLive
        End Get
        Set(value As Boolean)
            myDeInterlaceLive = value
        End Set
    End Property

End Class
