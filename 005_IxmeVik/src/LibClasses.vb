Imports System.Windows.Forms
Imports System.Drawing

''' <summary>
''' Instances are serialized by field, so renaming or retyping a private field changes what
''' saved buttons restore into.
''' </summary>
<Serializable()> _
Public Class clsMediaButton 'this contains all the variables and methods for each button in media balance

    Public ButtonSchedule As New clsSchedule 'schedule object contains scheduling information
    Private myUserClrSwatch As Integer = -255 'Integer of the colour swatch to display on the media button


    'Checklists are an array of the media button guids that it can fire. by operating one fires the others So if media button one has media button 3 and 5 in its checklist then clicking button 1 will bring button 1 and 3 and 5 into preview. It will also force all files to willing on show as well. Button 1 takes main button focus however.
    Private myLinkedGUIDList As List(Of String) 'Dynamic sized text array


    'each media button has a unique GUID (globally unique identifier code - same concept as a fingerprint) This ensures that this unique button can be identified as it moves around the app. If it was identified by something like button PositionNumber then you could have five different botton one's moving around the app when in fact they are not the same button
    Private myGUID As String = "" 'text string to hold the GUID

    'ButtonPath is the unique string that is required to fire or show the material called by that button.
    'Playlist material has a second parameter appended to it that is played as file index.

    Public myPlayItems() As String 'Dynamic sized text array, each entry holds a text path to a material

    Private myTransitionName As String = "Crossfade"
    Private myTransitionCurve As String = "InCubic"
    Private myTransitionDuration As Double = 0.5

    Private myClipResizeOption As Integer = 0 'Option to resize material to full screensize or some other method

    Private myButtonItemNumber As Integer = 0   'holds the buttons position in the layout panel

    Private myVideoDestination As String = "" 'holds the index path of where the video is to be played to, based upon the destination. aka: 2,1,1 might indicate DestinationIndex of layer 2, MasterIndex 1(layer 1) PlayerIndex 1 in the layer (player 1) It is of the form ... master, layer , player

    Private mySRCPath As String = "" 'holds path for the button source
    Private mySRCType As SRCTypes = SRCTypes.None 'holds type of source
    Private myImageDelay As Integer = 0 'holds auto fire delay value in seconds if set

    Private myThumbnailPath As String = "" 'holds path to the thumbnail

    Private myDescription As String = "" 'holds the button description string

    Private myBGColor As Integer = 0 'color of the background

    'Other button flags
    Private myLoop As Boolean = True     'flag if material should loop or not
    Private myShowBug As Boolean = True     'flag if material should be shown on the bug layer or not
    Private myRenderAudio As Boolean = True 'flag if material should render audio or not
    Private myAutoCloseAtEnd As Boolean = True  'flag if material should disappear when material has finished playing
    Private myAutoStart As Boolean = True   'flag if material should start automatically when lanched


    Public Property UserSelectedColorSwatch() As Integer
        Get
            Return myUserClrSwatch
        End Get
        Set(value As Integer)
            myUserClrSwatch = value
        End Set
    End Property

    Public Sub AddPlayListItem(Path As String)
        'adds a new item onto the end of the playlist parameter

        If myPlayItems Is Nothing OrElse myPlayItems.Length = 0 Then
            ReDim myPlayItems(0)
            myPlayItems(0) = Path
        Else
            ' Grows the array by one: with three items (bounds 0 to 2) the new upper bound is
            ' 3, so the path lands at index 3.
            ReDim Preserve myPlayItems(myPlayItems.Length)
            myPlayItems(myPlayItems.Length - 1) = Path
        End If

    End Sub

    Public Property TransitionName() As String
        Get
            Return myTransitionName
        End Get
        Set(value As String)
            'default to Crossfade
            If value = "" Then
                myTransitionName = "Crossfade"
                Exit Property
            End If
            myTransitionName = value
        End Set
    End Property

    Public Property TransitionCurve() As String
        Get
            Return myTransitionCurve
        End Get
        Set(value As String)
            'default to InCubic
            If value = "" Then
                myTransitionCurve = "InCubic"
                Exit Property
            End If
            myTransitionCurve = value
        End Set
    End Property

    Public Property TransitionDuration() As Double
        Get
            Return myTransitionDuration
        End Get
        Set(value As Double)
            ' Zero cannot be stored and always becomes half a second. Negative values are
            ' stored unchanged.
            If value = 0 Then
                'default to 1/2 of a second
                myTransitionDuration = 0.5
                Exit Property
            End If
            myTransitionDuration = value
        End Set
    End Property

    Public Property ResizeMethod() As Integer
        Get
            Return myClipResizeOption
        End Get
        Set(value As Integer)
            myClipResizeOption = value
        End Set
    End Property

    Public Property ButtonItemNumber() As Integer
        Get
            Return myButtonItemNumber
        End Get
        Set(value As Integer)
            myButtonItemNumber = value
        End Set
    End Property


    Public Property VideoDestination() As String
        Get
            Return myVideoDestination
        End Get
        Set(value As String)
            myVideoDestination = value
        End Set
    End Property

    Public Property SRC_Path() As String
        Get
            Return mySRCPath
        End Get
        Set(value As String)
            mySRCPath = value
        End Set
    End Property

    Public Property SRC_Type() As SRCTypes
        Get
            Return mySRCType
        End Get
        Set(value As SRCTypes)
            mySRCType = value
        End Set
    End Property


    Public Property ImageDelay() As Integer
        Get
            Return myImageDelay
        End Get
        Set(value As Integer)
            myImageDelay = value
        End Set
    End Property

    Public Property ThumbnailPath() As String
        Get
            Return myThumbnailPath
        End Get
        Set(value As String)
            myThumbnailPath = value
        End Set
    End Property

    Public Property ButtonDescription() As String
        Get
            Return myDescription
        End Get
        Set(value As String)
            myDescription = value
        End Set
    End Property

    Public Property BGColor() As Integer
        Get
            Return myBGColor
        End Get
        Set(value As Integer)
            myBGColor = value
        End Set
    End Property

    Public Property LoopMedia() As Boolean
        Get
            Return myLoop
        End Get
        Set(value As Boolean)
            myLoop = value
        End Set
    End Property

    Public Property ShowOnBackgroundLayer() As Boolean
        Get
            Return myShowBug
        End Get
        Set(value As Boolean)
            myShowBug = value
        End Set
    End Property

    Public Property RenderAudio() As Boolean
        Get
            Return myRenderAudio
        End Get
        Set(value As Boolean)
            myRenderAudio = value
        End Set
    End Property

    Public Property AutoCloseAtEnd() As Boolean
        Get
            Return myAutoCloseAtEnd
        End Get
        Set(value As Boolean)
            myAutoCloseAtEnd = value
        End Set
    End Property

    Public Property AutoStart() As Boolean
        Get
            Return myAutoStart
        End Get
        Set(value As Boolean)
            myAutoStart = value
        End Set
    End Property

    Public Property LinkedGUIDList() As List(Of String)
        Get
            ' Returns Nothing until a list is assigned, because the field has no initializer.
            Return myLinkedGUIDList
        End Get
        Set(value As List(Of String))
            ' Stores the caller's list object itself, so later changes the caller makes to
            ' that list are seen through this property.
            myLinkedGUIDList = value
        End Set
    End Property

    Public Property ButtonGUID() As String
        Get
            Return myGUID
        End Get
        Set(value As String)
            myGUID = value
        End Set
    End Property


    ''' <summary>
    ''' Must stay serializable because ButtonSchedule is a field of the serializable button, and
    ''' serializing the button also serializes its schedule.
    ''' </summary>
    <Serializable()> _
    Public Class clsSchedule
        Private _bs As Boolean = False
        Private _dle As Integer = 0
        Private _rp As Integer = 0
        Private _sd As Date
        Private _ed As Date
        Private _et As Date

        Public Property IsScheduled() As Boolean
            Get
                Return _bs
            End Get
            Set(value As Boolean)
                _bs = value
            End Set
        End Property

        Public Property DayOfLastExecution() As Integer
            Get
                Return _dle
            End Get
            Set(value As Integer)
                _dle = value
            End Set
        End Property

        Public Property RecurPattern() As Integer
            Get
                Return _rp
            End Get
            Set(value As Integer)
                _rp = value
            End Set
        End Property

        Public Property StartDate() As Date
            Get
                Return _sd
            End Get
            Set(value As Date)
                ' The time of day is dropped, so a value of 14:30 on any day is stored as
                ' midnight of that day. If it is never set, it stays Date.MinValue.
                _sd = New Date _
                    (value.Year, value.Month, value.Day)
            End Set
        End Property

        Public Property EndDate() As Date
            Get
                Return _ed
            End Get
            Set(value As Date)
                ' As with StartDate, only the calendar day is kept.
                _ed = New Date _
                    (value.Year, value.Month, value.Day)
            End Set
        End Property

        Public Property ExecueTime() As Date
            Get
                Return _et
            End Get
            Set(value As Date)
                ' Unlike the two dates, the full value is kept, time included.
                _et = value
            End Set
        End Property

    End Class

    Public Enum SRCTypes
        None
        Video
        Image
        Template
        Audio
        Linked 'multiple linked sources to fire
        VideoPlaylist
        AudioPlaylist
        BugPlaylist
        ''' <summary>
        ''' Numbering jumps here. The local types run 0 to 8, 9 is unused, and the remote types
        ''' run from 10 to 16. Serialized buttons store the number, so new members belong at the
        ''' end.
        ''' </summary>
        RemoteClip = 10
        RemoteBug
        RemoteAudio
        ExternalTcpCmd
        RemoteVideoPlaylist
        RemoteBugPlaylist
        RemoteAudioPlaylist
        StartProcess
    End Enum


    'hot key letter trigger
    Private myHotKey As String = ""
    Public Property HotKeyChar() As String
        Get
            ' Trimming and upper-casing again changes nothing for values set through the
            ' setter. It still applies to a value restored straight into the field.
            Return myHotKey.Trim.ToUpper()
        End Get
        Set(value As String)
            ' The key is stored trimmed and upper-cased, so "a " and "A" give the same
            ' trigger. Assigning Nothing throws, because Trim is called on it.
            myHotKey = value.Trim.ToUpper()
        End Set
    End Property

    'real time data 1 subscription
    Private _RTD1_Sub As String = "NOTSET"
    Public Property RTD1_Subscription() As String
        Get
            Return _RTD1_Sub
        End Get
        Set(value As String)
            _RTD1_Sub = value
        End Set
    End Property

    'real time data 2 subscription
    Private _RTD2_Sub As String = "NOTSET"
    Public Property RTD2_Subscription() As String
        Get
            Return _RTD2_Sub
        End Get
        Set(value As String)
            _RTD2_Sub = value
        End Set
    End Property

    Public Enum StopClipMethod
        Cut
        FadeToTransparent
        FadeToBlack
    End Enum

    'How to remove the current video when stopped
    Private _ClipStop As StopClipMethod = StopClipMethod.FadeToBlack
    Public Property ClipStopMethod() As StopClipMethod
        Get
            Return _ClipStop
        End Get
        Set(value As StopClipMethod)
            _ClipStop = value
        End Set
    End Property


    'remote server command parameter
    Private _remCMD As String = ""
    Public Property Remote_Command() As String
        Get
            Return _remCMD.Trim()
        End Get
        Set(value As String)
            ' The command is trimmed on the way in and again on the way out. Assigning Nothing
            ' throws.
            _remCMD = value.Trim()
        End Set
    End Property


    'holds the layer to be activated by the remote server command
    Private _remSurface As Integer = -1
    Public Property Remote_SurfaceIndex() As Integer
        Get
            Return _remSurface
        End Get
        Set(value As Integer)
            _remSurface = value
        End Set
    End Property

    Private _remSurfaceName As String = ""
    Public Property Remote_SurfaceName() As String
        Get
            Return _remSurfaceName
        End Get
        Set(value As String)
            _remSurfaceName = value
        End Set
    End Property

    'Holds the primary and backup server IP assocaited with this button
    Private _remPrimaryIP As String = ""
    Public Property Remote_PrimaryIP() As String
        Get
            Return _remPrimaryIP
        End Get
        Set(value As String)
            ' Trimmed on set only. Assigning Nothing throws.
            _remPrimaryIP = value.Trim()
        End Set
    End Property

    Private _remBackupIP As String = ""
    Public Property Remote_BackupIP() As String
        Get
            Return _remBackupIP
        End Get
        Set(value As String)
            ' Same rule as the primary address: trimmed on set, and Nothing throws.
            _remBackupIP = value.Trim()
        End Set
    End Property


End Class

''' <summary>
''' Inherits Panel, so all normal panel behaviour applies. The two widths are only stored here.
''' </summary>
Public Class clsMySidePanel
    'This is a call to extend the normal windows forms panel object in .net
    'to expand or to retract

    Inherits Panel


    Dim _ShrunkWidth As Integer = 16 'Width when collapsed, the default value
    ''' <summary>
    ''' Category, Description and Browsable make the property appear in the designer's
    ''' Properties grid under Appearance.
    ''' </summary>
    <System.ComponentModel.Category("Appearance"), _
    System.ComponentModel.Description("Width of panel when shrunk"), _
    System.ComponentModel.Browsable(True)> _
    Public Property ShrunkWidth() As Integer
        Get
            Return _ShrunkWidth
        End Get
        Set(ByVal value As Integer)
            ' Only the value is stored. Width is not changed here, and Update repaints only
            ' areas that are already invalidated.
            _ShrunkWidth = value
            Me.Update()
        End Set
    End Property

    Private _ExpandedWidth As Integer = 200 'Width when expanded, the default value
    <System.ComponentModel.Category("Appearance"), _
    System.ComponentModel.Description("Width of panel when expanded"), _
    System.ComponentModel.Browsable(True)> _
    Public Property ExpandedWidth() As Integer
        Get
            Return _ExpandedWidth
        End Get
        Set(ByVal value As Integer)
            ' As with ShrunkWidth, setting this does not resize the panel.
            _ExpandedWidth = value
            Me.Update()
        End Set
    End Property


End Class
