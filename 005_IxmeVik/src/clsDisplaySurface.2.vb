''' <summary>
''' Settings for one display output. Setters store values as given with no range checks, so zero
''' sizes and unset strings reach whatever reads them.
''' </summary>
Public Class clsDisplaySurface
    ''' <summary>
    ''' Defaults to "GFX" when never set.
    ''' </summary>
    Private _RenderOut As String = "GFX"
    ''' <summary>
    ''' Any string is stored as given, including Nothing, which replaces the "GFX" default so that
    ''' the getter returns Nothing rather than falling back to "GFX".
    ''' </summary>
    Property RenderToOutput As String
        Get
            Return _RenderOut
        End Get
        Set(value As String)
            _RenderOut = value
        End Set
    End Property
    Private myDisplayName As String = ""
    ''' <summary>
    ''' DisplayName reads as an empty string until set, but assigning Nothing stores Nothing, so an
    ''' empty check alone does not cover every case.
    ''' </summary>
    Property DisplayName As String
        Get
            Return myDisplayName
        End Get
        Set(value As String)
            myDisplayName = value
        End Set
    End Property
    Private myOutputW As Integer = 0
    ''' <summary>
    ''' Output_Width and Output_Height both read as 0 until set, and negative values are stored
    ''' unchanged, so setting -5 reads back as -5.
    ''' </summary>
    Property Output_Width As Integer
        Get
            Return myOutputW
        End Get
        Set(value As Integer)
            myOutputW = value
        End Set
    End Property
    Private myOutputH As Integer = 0
    Property Output_Height As Integer
        Get
            Return myOutputH
        End Get
        Set(value As Integer)
            myOutputH = value
        End Set
    End Property
    Private mySignH As Integer = 0
    ''' <summary>
    ''' Sign_Height and Sign_Width are kept apart from Output_Width and Output_Height, and no setter
    ''' checks that one size fits inside the other.
    ''' </summary>
    Property Sign_Height As Integer
        Get
            Return mySignH
        End Get
        Set(value As Integer)
            mySignH = value
        End Set
    End Property
    Private mySignW As Integer = 0
    Property Sign_Width As Integer
        Get
            Return mySignW
        End Get
        Set(value As Integer)
            mySignW = value
        End Set
    End Property
    ''' <summary>
    ''' Split sizes and the start offset start at 0 and are kept even while EnableSplit is False.
    ''' </summary>
    Private mySplitW As Integer = 0
    ''' <summary>
    ''' This setter stores the width whether or not EnableSplit is True, so a width set while
    ''' splitting is off stays in place once splitting is turned on.
    ''' </summary>
    Property SplitSectionWidth As Integer
        Get
            Return mySplitW
        End Get
        Set(value As Integer)
            mySplitW = value
        End Set
    End Property
    Private myEnableSplit As Boolean
    ''' <summary>
    ''' myEnableSplit has no initializer, so it takes the Boolean default of False.
    ''' </summary>
    Property EnableSplit As Boolean
        Get
            Return myEnableSplit
        End Get
        Set(value As Boolean)
            myEnableSplit = value
        End Set
    End Property
    Private mySplitH As Integer = 0
    Property SplitSectionHeight As Integer
        Get
            Return mySplitH
        End Get
        Set(value As Integer)
            mySplitH = value
        End Set
    End Property
    Private mySplitStartOffset As Integer = 0
    ''' <summary>
    ''' The offset is not compared with SplitSectionWidth or SplitSectionHeight, so an offset larger
    ''' than either section is accepted.
    ''' </summary>
    Property SplitStartOffset As Integer
        Get
            Return mySplitStartOffset
        End Get
        Set(value As Integer)
            mySplitStartOffset = value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to (0, 0) until set.
    ''' </summary>
    Private myWindowLocation As System.Drawing.Point
    ''' <summary>
    ''' Point is a structure, so the getter hands back a copy and a member of the result cannot be
    ''' assigned; to move the location, assign a whole new Point.
    ''' </summary>
    Property WindowLocation As System.Drawing.Point
        Get
            Return myWindowLocation
        End Get
        Set(value As System.Drawing.Point)
            myWindowLocation = value
        End Set
    End Property
    Private myIDColor As Integer
    ''' <summary>
    ''' myIDColor has no initializer and reads as 0 until set, and any Integer is stored without
    ''' conversion.
    ''' </summary>
    Property ID_Color As Integer
        Get
            Return myIDColor
        End Get
        Set(value As Integer)
            myIDColor = value
        End Set
    End Property
    Private myEnableChroma As Boolean
    ''' <summary>
    ''' EnableChroma and StretchContent both have no initializer, so each reads as False until set.
    ''' </summary>
    Property EnableChroma As Boolean
        Get
            Return myEnableChroma
        End Get
        Set(value As Boolean)
            myEnableChroma = value
        End Set
    End Property
    Private myStretch As Boolean
    Property StretchContent As Boolean
        Get
            Return myStretch
        End Get
        Set(value As Boolean)
            myStretch = value
        End Set
    End Property
    ''' <summary>
    ''' ExternalScalerPreset and ExternalScalerCom start as Nothing, unlike DisplayName, which
    ''' starts empty. Check for Nothing before use.
    ''' </summary>
    Private myScalerPST As String
    Property ExternalScalerPreset As String
        Get
            Return myScalerPST
        End Get
        Set(value As String)
            myScalerPST = value
        End Set
    End Property
    Private myScalerCom As String
    Property ExternalScalerCom As String
        Get
            Return myScalerCom
        End Get
        Set(value As String)
            myScalerCom = value
        End Set
    End Property

    Private myBGResize As Boolean = False
    Property bAllowBGResize As Boolean
        Get
            Return myBGResize
        End Get
        Set(value As Boolean)
            myBGResize = value
        End Set
    End Property

    ''' <summary>
    ''' If filled from Color.ToArgb, an opaque colour is negative; opaque white is -1.
    ''' </summary>
    Private myBGClrARGB As Integer
    ''' <summary>
    ''' Left unset, the value is 0, and Color.FromArgb(0) gives alpha 0, red 0, green 0 and blue 0,
    ''' which is a fully transparent black.
    ''' </summary>
    Property BGColor_ARGB As Integer
        Get
            Return myBGClrARGB
        End Get
        Set(value As Integer)
            myBGClrARGB = value
        End Set
    End Property

    Private myDestMonitor As Integer
    ''' <summary>
    ''' The monitor number reads as 0 until set and is not checked against how many monitors exist,
    ''' so any Integer, including a negative one, is kept.
    ''' </summary>
    Property DestinationMonitor As Integer
        Get
            Return myDestMonitor
        End Get
        Set(value As Integer)
            myDestMonitor = value
        End Set
    End Property

    ''' <summary>
    ''' Live capture, background resize and deinterlacing start off, while stretching live input
    ''' starts on.
    ''' </summary>
    Private myLive As Boolean = False
    Property bLiveCapture As Boolean
        Get
            Return myLive
        End Get
        Set(value As Boolean)
            myLive = value
        End Set
    End Property

    Private myStretchLive As Boolean = True
    ''' <summary>
    ''' bStretchLive keeps its own value even while bLiveCapture is False, so it reads True with
    ''' live capture off unless it is changed.
    ''' </summary>
    Property bStretchLive As Boolean
        Get
            Return myStretchLive
        End Get
        Set(value As Boolean)
            myStretchLive = value
        End Set
    End Property

    Private myDeInterlaceLive As Boolean = False
    ''' <summary>
    ''' bDeInterlaceLive, like bStretchLive, is stored apart from bLiveCapture and is never cleared
    ''' when live capture is switched off.
    ''' </summary>
    Property bDeInterlaceLive As Boolean
        Get
            Return myDeInterlaceLive
        End Get
        Set(value As Boolean)
            myDeInterlaceLive = value
        End Set
    End Property
End Class
