''' <summary>
''' Carries the settings for one output surface as plain properties with no validation: output and
''' sign sizes, a split layout with its section size, start offset and enable flag, window position
''' and target monitor, colours held as integers, chroma and stretch flags, live-capture options,
''' and an optional external scaler picked from the nested Scalers enum together with its IP text.
''' Field initialisers set the defaults: output "DVI", sizes zero, background resize and live
''' capture off, live stretch on, live de-interlace off. No property reacts to another, so callers
''' must keep related values consistent.
''' </summary>
Public Class clsDisplaySurface
    Private _RenderOut As String = "DVI"
    Private myDisplayName As String = ""
    Private myOutputW As Integer = 0
    Private myOutputH As Integer = 0
    Private mySignH As Integer = 0
    Private mySignW As Integer = 0
    Private mySplitW As Integer = 0
    Private myEnableSplit As Boolean
    Private mySplitH As Integer = 0
    Private mySplitStartOffset As Integer = 0
    Private myWindowLocation As Drawing.Point
    Private myIDColor As Integer
    Private myEnableChroma As Boolean
    Private myStretch As Boolean
    Private myScaler As Scalers
    Private myScalerIP As String
    Private myBGResize As Boolean = False
    Private myBGClrARGB As Integer
    Private myDestMonitor As Integer
    Private myLive As Boolean = False
    Private myStretchLive As Boolean = True
    Private myDeInterlaceLive As Boolean = False

    Public Property RenderToOutput() As String
        Get
            Return _RenderOut
        End Get
        Set(value As String)
            _RenderOut = value
        End Set
    End Property
    Public Property DisplayName() As String
        Get
            Return myDisplayName
        End Get
        Set(value As String)
            myDisplayName = value
        End Set
    End Property

    Public Property Output_Width() As Integer
        Get
            Return myOutputW
        End Get
        Set(value As Integer)
            myOutputW = value
        End Set
    End Property

    Public Property Output_Height() As Integer
        Get
            Return myOutputH
        End Get
        Set(value As Integer)
            myOutputH = value
        End Set
    End Property

    Public Property Sign_Height() As Integer
        Get
            Return mySignH
        End Get
        Set(value As Integer)
            mySignH = value
        End Set
    End Property

    Public Property Sign_Width() As Integer
        Get
            Return mySignW
        End Get
        Set(value As Integer)
            mySignW = value
        End Set
    End Property

    Public Property SplitSectionWidth() As Integer
        Get
            Return mySplitW
        End Get
        Set(value As Integer)
            mySplitW = value
        End Set
    End Property

    Public Property EnableSplit() As Boolean
        Get
            Return myEnableSplit
        End Get
        Set(value As Boolean)
            myEnableSplit = value
        End Set
    End Property

    Public Property SplitSectionHeight() As Integer
        Get
            Return mySplitH
        End Get
        Set(value As Integer)
            mySplitH = value
        End Set
    End Property

    Public Property SplitStartOffset() As Integer
        Get
            Return mySplitStartOffset
        End Get
        Set(value As Integer)
            mySplitStartOffset = value
        End Set
    End Property

    Public Property WindowLocation() As Drawing.Point
        Get
            Return myWindowLocation
        End Get
        Set(value As Drawing.Point)
            myWindowLocation = value
        End Set
    End Property

    Public Property ID_Color() As Integer
        Get
            Return myIDColor
        End Get
        Set(value As Integer)
            myIDColor = value
        End Set
    End Property

    Public Property EnableChroma() As Boolean
        Get
            Return myEnableChroma
        End Get
        Set(value As Boolean)
            myEnableChroma = value
        End Set
    End Property

    Public Property StretchContent() As Boolean
        Get
            Return myStretch
        End Get
        Set(value As Boolean)
            myStretch = value
        End Set
    End Property

    Public Property ExternalScaler() As Scalers
        Get
            Return myScaler
        End Get
        Set(value As Scalers)
            myScaler = value
        End Set
    End Property

    Public Property ExternalScalerIP() As String
        Get
            Return myScalerIP
        End Get
        Set(value As String)
            myScalerIP = value
        End Set
    End Property

    Public Property bAllowBGResize() As Boolean
        Get
            Return myBGResize
        End Get
        Set(value As Boolean)
            myBGResize = value
        End Set
    End Property
    Public Property BGColor_ARGB() As Integer
        Get
            Return myBGClrARGB
        End Get
        Set(value As Integer)
            myBGClrARGB = value
        End Set
    End Property

    Public Property DestinationMonitor() As Integer
        Get
            Return myDestMonitor
        End Get
        Set(value As Integer)
            myDestMonitor = value
        End Set
    End Property


    Public Property bLiveCapture() As Boolean
        Get
            Return myLive
        End Get
        Set(value As Boolean)
            myLive = value
        End Set
    End Property


    Public Property bStretchLive() As Boolean
        Get
            Return myStretchLive
        End Get
        Set(value As Boolean)
            myStretchLive = value
        End Set
    End Property


    Public Property bDeInterlaceLive() As Boolean
        Get
            Return myDeInterlaceLive
        End Get
        Set(value As Boolean)
            myDeInterlaceLive = value
        End Set
    End Property


    Public Enum Scalers
        None = 0
        TVOne = 1
        AnalogWay_PLS300 = 2
    End Enum

End Class
