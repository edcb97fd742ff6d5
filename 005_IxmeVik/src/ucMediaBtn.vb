Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms

Public Class ucMediaBtn
    ' Shared resources
    Private Shared _resourcesInitialized As Boolean = False
    ''' <summary>
    ''' Outer key is the icon name and inner key is the pixel size. All bitmaps belong to the class
    ''' and are disposed only in CleanupSharedResources.
    ''' </summary>
    Private Shared _sharedIconCache As Dictionary(Of String, Dictionary(Of Integer, Bitmap))
    ''' <summary>
    ''' Only "Image" and "Video" are filled here. An entry is Nothing when its resource failed to
    ''' load, so readers check for Nothing as well as the key.
    ''' </summary>
    Private Shared _sharedOverlayCache As Dictionary(Of String, Bitmap)
    ''' <summary>
    ''' Caption text format shared by all buttons: centred both ways, one line, trimmed with an
    ''' ellipsis.
    ''' </summary>
    Private Shared _sharedStringFormat As StringFormat

    ' Instance-specific properties
    Private _cachedThumbnail As Image
    ''' <summary>
    ''' Created lazily in lblDesc_Paint. It is disposed and cleared on every colour change so the
    ''' next paint picks up the new colour.
    ''' </summary>
    Private _cachedLabelBrush As SolidBrush

    ' Private members
    Private mySRCPath As String = ""
    Private MyThumbNailPath As String = ""
    Private myThumbNailLabel As String = ""
    Private myMediaType As SRCTypes = SRCTypes.None
    Private myLoopAlways As Boolean
    Private myShowBug As Boolean
    Private myRenderAudio As Boolean = True
    Private _ShowPropIcons As Boolean = True
    Private myResizeMethod As Integer = 0
    ''' <summary>
    ''' The same grey as the control's designer BackColor.
    ''' </summary>
    Private myChannelColor As Color = Color.FromArgb(255, 64, 64, 64)
    Private myUserColor As Color = Color.FromArgb(255, 64, 64, 64)
    ''' <summary>
    ''' True puts the channel colour on the caption and the user colour on the frame; False swaps
    ''' them. Changing this field alone neither repaints nor resets the caption brush.
    ''' </summary>
    Public UseDefaultStyle As Boolean = True

    ' Transition properties
    Private myTransitionName As String = ""
    Private myTransitionCurve As String = ""
    Private myTransitionDuration As Double = 0.5

    ' Public events
    Public Event clsMediaBtnUpdate_Transition(ByVal SrcTagNumber As String, ByVal TransitionName As String,
                                              ByVal TransitionCurve As String, ByVal TransitionDuration As Double)
    Public Event clsMediaBtnUpdate_Loop(ByVal SrcTagNumber As String, ByVal Loops As Boolean)
    Public Event clsMediaBtnUpdate_BugOverlay(ByVal SrcTagNumber As String, ByVal ShowBug As Boolean)

    ' Event handlers
    Public Event _MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event _MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event _DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event _Click(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event _MouseHover(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Set by a Ctrl mouse-down on a non-empty button and consumed by the next mouse move.
    ''' </summary>
    Private b_DnD_MouseDown As Boolean = False

    Private myLastClickTime As Date
    ''' <summary>
    ''' Set by DoubleClick so the MouseUp that follows it is ignored.
    ''' </summary>
    Private bDoubleClickFired As Boolean = False

    ''' <summary>
    ''' The values are not contiguous: 9 is unused and Playlist is 255.
    ''' </summary>
    Enum SRCTypes
        None = 0
        Video = 1
        Image = 2
        Template = 3
        Audio = 4
        Linked = 5
        VideoPlaylist = 6
        AudioPlaylist = 7
        BugPlaylist = 8
        Remote = 10
        ExternalCMD = 11
        StartProcess = 12
        Playlist = 255
    End Enum

    ' Initialize shared resources once
    Private Shared Sub InitializeSharedResources()
        ' Built once and shared by every button. CleanupSharedResources resets the flag.
        If Not _resourcesInitialized Then
            _sharedIconCache = New Dictionary(Of String, Dictionary(Of Integer, Bitmap))

            ' Pre-initialize empty dictionaries for each icon type
            _sharedIconCache("Background") = New Dictionary(Of Integer, Bitmap)
            _sharedIconCache("Foreground") = New Dictionary(Of Integer, Bitmap)
            _sharedIconCache("Mobius") = New Dictionary(Of Integer, Bitmap)
            _sharedIconCache("X1") = New Dictionary(Of Integer, Bitmap)
            _sharedIconCache("AudioOn") = New Dictionary(Of Integer, Bitmap)
            _sharedIconCache("AudioOff") = New Dictionary(Of Integer, Bitmap)
            _sharedIconCache("Empty") = New Dictionary(Of Integer, Bitmap)

            _sharedOverlayCache = New Dictionary(Of String, Bitmap)
            Try
                ' A resource that fails to load is stored as Nothing rather than stopping
                ' construction.
                _sharedOverlayCache("Image") = My.Resources.overlay_img
            Catch
                _sharedOverlayCache("Image") = Nothing
            End Try
            Try
                _sharedOverlayCache("Video") = My.Resources.overlay_video
            Catch
                _sharedOverlayCache("Video") = Nothing
            End Try

            _sharedStringFormat = New StringFormat
            _sharedStringFormat.Alignment = StringAlignment.Center
            _sharedStringFormat.LineAlignment = StringAlignment.Center
            _sharedStringFormat.FormatFlags = StringFormatFlags.NoWrap
            _sharedStringFormat.Trimming = StringTrimming.EllipsisCharacter

            _resourcesInitialized = True
        End If
    End Sub

    Public Sub New()
        ' Initialize the control
        InitializeComponent()
        ' The shared caches must exist before any paint uses GetCachedIcon or the overlay cache.
        InitializeSharedResources()

        ' This clears the designer placeholder text. The caption shown is drawn from
        ' myThumbNailLabel in lblDesc_Paint.
        lblDesc.Text = ""

        ' Set control styles for better performance
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or
                   ControlStyles.UserPaint Or
                   ControlStyles.ResizeRedraw Or
                   ControlStyles.OptimizedDoubleBuffer, True)

    End Sub

    ' Icon access uses the pre-initialized dictionary values
    Private Function GetCachedIcon(ByVal iconName As String, ByVal size As Integer) As Bitmap

        ' First check if the key exists at all
        If Not _sharedIconCache.ContainsKey(iconName) Then
            Return Nothing
        End If

        ' Then try to get the bitmap for this size
        Dim iconDict = _sharedIconCache(iconName)
        ' One bitmap is made per name and size on first request and reused after that. For
        ' example, a 96-pixel-wide thumbnail asks for 24-pixel icons.
        If iconDict.ContainsKey(size) Then
            Return iconDict(size)
        End If

        ' Create a new bitmap at the requested size
        Try
            Dim baseIcon As Bitmap = Nothing

            ' Get the appropriate base icon based on type
            Select Case iconName
                ' Names here must match the keys created in InitializeSharedResources. A key
                ' without a Case yields Nothing, caches nothing and is retried on every paint.
                Case "Background" : baseIcon = My.Resources._Background
                Case "Foreground" : baseIcon = My.Resources._Foreground
                Case "Mobius" : baseIcon = My.Resources.mobius32
                Case "X1" : baseIcon = My.Resources.x1_32
                Case "AudioOn" : baseIcon = My.Resources._AudioOn32
                Case "AudioOff" : baseIcon = My.Resources._AudioOff32
                Case "Empty" : baseIcon = My.Resources.Empty
            End Select

            If baseIcon IsNot Nothing Then
                ' Create a resized version and cache it
                Dim resizedIcon As New Bitmap(baseIcon, New Size(size, size))
                iconDict(size) = resizedIcon
                Return resizedIcon
            End If
        Catch ex As Exception
            ' Log error but don't crash
            Debug.Print($"Error creating icon {iconName} at size {size}: {ex.Message}")
        End Try

        ' Failures are not cached, so the next paint tries again.
        Return Nothing
    End Function

#Region "Properties"
    Public Property SRCPath() As String
        Get
            Return mySRCPath
        End Get
        Set(ByVal value As String)
            If mySRCPath <> value Then
                mySRCPath = value

                ' Optimize invalidation based on visibility
                ' Use direct Invalidate instead of Refresh to avoid forcing immediate paint
                If Me.Visible Then
                    Me.Invalidate()
                End If
            End If
        End Set
    End Property

    Public Property ThumbNailPath() As String
        Get
            Return MyThumbNailPath
        End Get
        Set(ByVal value As String)
            ' The value must not be Nothing because Trim is called on it. The thumbnail is rebuilt
            ' on every set, even when the path is unchanged.
            MyThumbNailPath = value.Trim()
            ' Call setThumbnail separately - it already handles invalidation
            setThumbnail()
        End Set
    End Property

    Public Property ThumbNailLabel() As String
        Get
            Return myThumbNailLabel
        End Get
        Set(ByVal value As String)
            ' The comparison trims and ignores case, so a change of only case or surrounding
            ' spaces is not stored. A stored value keeps its spaces.
            If value.Trim().ToLower <> myThumbNailLabel.Trim.ToLower Then
                myThumbNailLabel = value

                ' Only invalidate the label
                If Me.Visible Then
                    lblDesc.Invalidate()
                End If
            End If
        End Set
    End Property

    Public Property MediaType() As SRCTypes
        Get
            Return myMediaType
        End Get
        Set(ByVal value As SRCTypes)
            ' This only repaints. The baked-in type overlay and any default icon stay as they were
            ' until setThumbnail runs again, through ThumbNailPath or picbox_ThumbNail_Refresh.
            ' Set MediaType before ThumbNailPath.
            If myMediaType <> value Then
                myMediaType = value

                ' Only invalidate what's needed
                If Me.Visible Then
                    picbox_ThumbNail.Invalidate()
                End If
            End If
        End Set
    End Property

    ' The channel color depends on UseDefaultStyle
    Public Property ChannelColor() As Color
        Get
            ' In the non-default style the frame holds the channel colour, so the frame colour is
            ' returned.
            If UseDefaultStyle Then
                Return myChannelColor
            Else
                Return Gbox.FrameColor
            End If
        End Get
        Set(ByVal value As Color)
            ' The brush is reset in both styles because its colour depends on the style.
            If value <> myChannelColor Then
                myChannelColor = value
                InvalidateLabelBrush()
                If UseDefaultStyle Then
                    If Me.Visible Then
                        lblDesc.Invalidate()  ' Only invalidate label in default mode
                    End If
                Else
                    Gbox.FrameColor = myChannelColor  ' Update the colorized mode
                    If Me.Visible Then
                        Gbox.Invalidate(Gbox.Region)
                    End If
                End If
            End If
        End Set
    End Property

    Public Property UserColor() As Color
        Get
            Return myUserColor
        End Get
        Set(ByVal value As Color)
            If value <> myUserColor Then
                myUserColor = value
                InvalidateLabelBrush()
                If UseDefaultStyle Then
                    Gbox.FrameColor = myUserColor
                    If Me.Visible Then
                        Gbox.Invalidate(Gbox.Region)
                    End If
                Else
                    If Me.Visible Then
                        lblDesc.Invalidate()  ' Only invalidate label in user mode
                    End If
                End If
            End If
        End Set
    End Property

    Public Property LoopAlways() As Boolean
        Get
            Return myLoopAlways
        End Get
        Set(ByVal value As Boolean)
            If myLoopAlways <> value Then
                myLoopAlways = value

                ' Fire the correct event
                If Not myMediaType = SRCTypes.None Then
                    ' No loop event is raised for an empty button. The event fires only on a
                    ' change and carries the Tag as the source id.
                    RaiseEvent clsMediaBtnUpdate_Loop(Me.Tag, myLoopAlways)
                End If

                ' Only invalidate the thumbnail (where looping would be shown)
                If Me.Visible Then
                    picbox_ThumbNail.Invalidate()
                End If
            End If
        End Set
    End Property

    Public Property ShowBug As Boolean
        Get
            Return myShowBug
        End Get
        Set(ByVal value As Boolean)
            If myShowBug <> value Then
                ' Unlike LoopAlways, the bug event is raised on any change, even for an empty
                ' button.
                myShowBug = value
                ' Fire the correct event
                RaiseEvent clsMediaBtnUpdate_BugOverlay(Me.Tag, myShowBug)

                ' Only invalidate if visible
                If Me.Visible Then
                    picbox_ThumbNail.Invalidate()
                End If

            End If
        End Set
    End Property

    Public Property RenderAudio() As Boolean
        Get
            Return myRenderAudio
        End Get
        Set(ByVal value As Boolean)
            If myRenderAudio <> value Then
                myRenderAudio = value

                ' Only invalidate if visible
                If Me.Visible Then
                    picbox_ThumbNail.Invalidate()
                End If
            End If
        End Set
    End Property

    Public Property ShowPropertyIcons() As Boolean
        Get
            Return _ShowPropIcons
        End Get
        Set(ByVal value As Boolean)
            If _ShowPropIcons <> value Then
                _ShowPropIcons = value

                ' Only invalidate if visible
                If Me.Visible Then
                    picbox_ThumbNail.Invalidate()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored only; nothing in this control reads it.
    ''' </summary>
    Public Property ResizeMethod() As Integer
        Get
            Return myResizeMethod
        End Get
        Set(ByVal value As Integer)
            ' This doesn't affect the UI directly, no need to invalidate
            myResizeMethod = value
        End Set
    End Property

    Public Property TransitionName() As String
        Get
            Return myTransitionName
        End Get
        Set(ByVal value As String)
            ' Transition events fire on every set, even with an equal value. Each one carries all
            ' three current transition values.
            myTransitionName = value
            RaiseEvent clsMediaBtnUpdate_Transition(Me.Tag, myTransitionName, myTransitionCurve, myTransitionDuration)
        End Set
    End Property

    Public Property TransitionCurve() As String
        Get
            Return myTransitionCurve
        End Get
        Set(ByVal value As String)
            myTransitionCurve = value
            RaiseEvent clsMediaBtnUpdate_Transition(Me.Tag, myTransitionName, myTransitionCurve, myTransitionDuration)
        End Set
    End Property

    Public Property TransitionDuration() As Double
        Get
            Return myTransitionDuration
        End Get
        Set(ByVal value As Double)
            ' Zero or negative durations are ignored without raising an event.
            If value > 0 Then ' Only positive durations are accepted
                myTransitionDuration = value
                RaiseEvent clsMediaBtnUpdate_Transition(Me.Tag, myTransitionName, myTransitionCurve, myTransitionDuration)
            End If
        End Set
    End Property
#End Region

    ' If the thumbnail path exists display the thumb image of its not null.
    Private Sub setThumbnail()

        ' An empty or whitespace path, a missing file or a load failure all end in the default
        ' icon for the current type. If the file is missing, MyThumbNailPath is replaced by the
        ' found path, and the ThumbNailPath getter then returns that value.
        If Not String.IsNullOrWhiteSpace(MyThumbNailPath) Then
            ' Check if the thumbnail file exists
            If Not glob_FileExists(MyThumbNailPath) Then
                ' Try to find a thumbnail if the original wasn't found
                MyThumbNailPath = glob_FindThumbnailPath(MyThumbNailPath)
            End If

            ' At this point, either we have a valid thumbnail path or we need Default
            If glob_FileExists(MyThumbNailPath) Then
                Try
                    Using tn As Image = SafeImageFromFile(MyThumbNailPath)
                        ' The composite is baked at the PictureBox's current size (96 x 87 from
                        ' the designer) with the overlay stretched over it. Its clone becomes the
                        ' background; b itself is disposed by the Using.
                        Using b As New Bitmap(picbox_ThumbNail.Width, picbox_ThumbNail.Height, Imaging.PixelFormat.Format32bppRgb)
                            Using g As Graphics = Graphics.FromImage(b)

                                ' Draw the original image onto the bitmap
                                g.DrawImage(tn, 0, 0, picbox_ThumbNail.Width, picbox_ThumbNail.Height)

                                ' Draw the overlay image if it exists in cache
                                If myMediaType = SRCTypes.Image Then
                                    ' Only Image and Video types get an overlay. A Nothing entry,
                                    ' left by a failed resource load, is skipped.
                                    If _sharedOverlayCache.ContainsKey("Image") AndAlso _sharedOverlayCache("Image") IsNot Nothing Then
                                        g.DrawImage(_sharedOverlayCache("Image"), 0, 0, picbox_ThumbNail.Width, picbox_ThumbNail.Height)
                                    End If
                                ElseIf Me.myMediaType = SRCTypes.Video Then
                                    If _sharedOverlayCache.ContainsKey("Video") AndAlso _sharedOverlayCache("Video") IsNot Nothing Then
                                        g.DrawImage(_sharedOverlayCache("Video"), 0, 0, picbox_ThumbNail.Width, picbox_ThumbNail.Height)
                                    End If
                                End If

                                ' Set the combined image with both thumbnail and overlay as the background image
                                Dim oldBackground As Image = picbox_ThumbNail.BackgroundImage
                                picbox_ThumbNail.BackgroundImage = b.Clone
                                If oldBackground IsNot Nothing Then oldBackground.Dispose()
                                picbox_ThumbNail.BackgroundImageLayout = ImageLayout.Stretch
                                g.Dispose()
                            End Using
                            b.Dispose()
                        End Using
                        tn.Dispose()
                    End Using
                Catch ex As Exception
                    ' Log the error or handle it appropriately
                    If ex IsNot Nothing Then
                        Debug.Print(ex.Message)
                    End If
                    ' Any failure while loading or compositing falls back to the type's default
                    ' icon.
                    SetDefaultThumbnail()
                End Try
            Else
                SetDefaultThumbnail()
            End If
        Else
            SetDefaultThumbnail()
        End If

        ' Invalidate the picbox to redraw it
        picbox_ThumbNail.Invalidate()

    End Sub

    ' Helper method for setting default thumbnails
    Private Sub SetDefaultThumbnail()
        ' SetDefault Thumbnail for clipType ... 
        Dim oldBackground As Image = picbox_ThumbNail.BackgroundImage
        Try
            ' Linked uses the cached "Link" overlay when present, otherwise the Link resource.
            ' None and any type not listed get no image.
            If myMediaType = SRCTypes.Linked Then
                ' Use the cached resource for link thumbnails instead of loading each time
                If _sharedOverlayCache.ContainsKey("Link") AndAlso _sharedOverlayCache("Link") IsNot Nothing Then
                    picbox_ThumbNail.BackgroundImage = ScaleImageToThumbnailSize(_sharedOverlayCache("Link"))
                Else
                    ' Fallback to creating a default link icon if resource isn't found
                    picbox_ThumbNail.BackgroundImage = CreateDefaultLinkIcon()
                End If
            ElseIf myMediaType = SRCTypes.Video Then
                ' Use a default video thumbnail or create one
                picbox_ThumbNail.BackgroundImage = CreateDefaultVideoIcon()
            ElseIf myMediaType = SRCTypes.Image Then
                ' Use a default image thumbnail or create one
                picbox_ThumbNail.BackgroundImage = CreateDefaultImageIcon()
            ElseIf myMediaType = SRCTypes.Template Then
                picbox_ThumbNail.BackgroundImage = CreateDefaultTemplateIcon()
            ElseIf myMediaType = SRCTypes.Audio Then
                picbox_ThumbNail.BackgroundImage = CreateDefaultAudioIcon()
            ElseIf myMediaType = SRCTypes.VideoPlaylist Then
                picbox_ThumbNail.BackgroundImage = CreateDefaultImageVideoPlaylistIcon()
            ElseIf myMediaType = SRCTypes.AudioPlaylist Then
                picbox_ThumbNail.BackgroundImage = CreateDefaultAudioPlaylistIcon()
            ElseIf myMediaType = SRCTypes.BugPlaylist Then
                picbox_ThumbNail.BackgroundImage = CreateDefaultBugPlaylistIcon()
            ElseIf myMediaType = SRCTypes.Remote Then
                picbox_ThumbNail.BackgroundImage = CreateDefaultRemoteIcon()
            ElseIf myMediaType = SRCTypes.ExternalCMD Then
                picbox_ThumbNail.BackgroundImage = CreateDefaultExtCMDIcon()
            ElseIf myMediaType = SRCTypes.StartProcess Then
                picbox_ThumbNail.BackgroundImage = CreateDefaultProcessIcon()
            Else
                ' Default empty thumbnail
                picbox_ThumbNail.BackgroundImage = Nothing
            End If

            ' Ensure proper stretching
            picbox_ThumbNail.BackgroundImageLayout = ImageLayout.Stretch
            picbox_ThumbNail.Invalidate()
        Catch ex As Exception
            ' If building the default fails, the thumbnail is left empty.
            picbox_ThumbNail.BackgroundImage = Nothing
        End Try
        If oldBackground IsNot Nothing AndAlso oldBackground IsNot picbox_ThumbNail.BackgroundImage Then oldBackground.Dispose()
    End Sub

    ' Helper method to scale an image to the thumbnail size
    Private Function ScaleImageToThumbnailSize(ByVal sourceImage As Image) As Image
        ' The result is a new bitmap at the thumbnail's current size. Format32bppRgb has no alpha,
        ' so transparent areas of the source come out black. Returns Nothing on any failure.
        Try
            ' Create a new bitmap of the right size
            Dim scaledImage As New Bitmap(picbox_ThumbNail.Width, picbox_ThumbNail.Height, Imaging.PixelFormat.Format32bppRgb)

            ' Draw the source image onto the new bitmap at the exact size
            Using g As Graphics = Graphics.FromImage(scaledImage)
                g.DrawImage(sourceImage, 0, 0, picbox_ThumbNail.Width, picbox_ThumbNail.Height)
            End Using

            Return scaledImage
        Catch
            Return Nothing
        End Try
    End Function

    ' Create default link icon without caching
    Private Function CreateDefaultLinkIcon() As Image
        ' The default-icon builders all follow one pattern: scale the resource, use a black
        ' thumbnail-sized bitmap if it is Nothing, return Nothing on any exception.
        Try
            ' Try to create a link icon from resources
            Using linkRes As Image = My.Resources.Link
                If linkRes IsNot Nothing Then
                    Return ScaleImageToThumbnailSize(linkRes)
                Else
                    ' Create an empty thumbnail as last resort
                    Dim emptyBmp As New Bitmap(picbox_ThumbNail.Width, picbox_ThumbNail.Height)
                    Using g As Graphics = Graphics.FromImage(emptyBmp)
                        g.Clear(Color.Black)
                    End Using
                    Return emptyBmp
                End If
            End Using
        Catch
            Return Nothing
        End Try
    End Function


    ' Create default process icon without caching
    Private Function CreateDefaultProcessIcon() As Image
        ' StartProcess and ExternalCMD share the btnCommand picture.
        Try
            ' Try to create a process icon from resources
            Using res As Image = My.Resources.btnCommand
                If res IsNot Nothing Then
                    Return ScaleImageToThumbnailSize(res)
                Else
                    ' Create an empty thumbnail as last resort
                    Dim emptyBmp As New Bitmap(picbox_ThumbNail.Width, picbox_ThumbNail.Height)
                    Using g As Graphics = Graphics.FromImage(emptyBmp)
                        g.Clear(Color.Black)
                    End Using
                    Return emptyBmp
                End If
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    ' Create default template icon without caching
    Private Function CreateDefaultTemplateIcon() As Image
        Try
            ' Try to create a template icon from resources
            Using res As Image = My.Resources.Template
                If res IsNot Nothing Then
                    Return ScaleImageToThumbnailSize(res)
                Else
                    ' Create an empty thumbnail as last resort
                    Dim emptyBmp As New Bitmap(picbox_ThumbNail.Width, picbox_ThumbNail.Height)
                    Using g As Graphics = Graphics.FromImage(emptyBmp)
                        g.Clear(Color.Black)
                    End Using
                    Return emptyBmp
                End If
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    ' Create default remote icon without caching
    Private Function CreateDefaultRemoteIcon() As Image
        Try
            ' Try to create a remote icon from resources
            Using res As Image = My.Resources.RemoteButton
                If res IsNot Nothing Then
                    Return ScaleImageToThumbnailSize(res)
                Else
                    ' Create an empty thumbnail as last resort
                    Dim emptyBmp As New Bitmap(picbox_ThumbNail.Width, picbox_ThumbNail.Height)
                    Using g As Graphics = Graphics.FromImage(emptyBmp)
                        g.Clear(Color.Black)
                    End Using
                    Return emptyBmp
                End If
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    ' Create default extCMD icon without caching
    Private Function CreateDefaultExtCMDIcon() As Image
        Try
            ' Try to create a command icon from resources
            Using res As Image = My.Resources.btnCommand
                If res IsNot Nothing Then
                    Return ScaleImageToThumbnailSize(res)
                Else
                    ' Create an empty thumbnail as last resort
                    Dim emptyBmp As New Bitmap(picbox_ThumbNail.Width, picbox_ThumbNail.Height)
                    Using g As Graphics = Graphics.FromImage(emptyBmp)
                        g.Clear(Color.Black)
                    End Using
                    Return emptyBmp
                End If
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    ' Create default audio icon without caching
    Private Function CreateDefaultAudioIcon() As Image
        Try
            ' Try to create an audio icon from resources
            Using res As Image = My.Resources.Thumb_speaker
                If res IsNot Nothing Then
                    Return ScaleImageToThumbnailSize(res)
                Else
                    ' Create an empty thumbnail as last resort
                    Dim emptyBmp As New Bitmap(picbox_ThumbNail.Width, picbox_ThumbNail.Height)
                    Using g As Graphics = Graphics.FromImage(emptyBmp)
                        g.Clear(Color.Black)
                    End Using
                    Return emptyBmp
                End If
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    ' Create default bug playlist icon without caching
    Private Function CreateDefaultBugPlaylistIcon() As Image
        Try
            ' Try to create a bug playlist icon from resources
            Using res As Image = My.Resources.Bug_Playlist
                If res IsNot Nothing Then
                    Return ScaleImageToThumbnailSize(res)
                Else
                    ' Create an empty thumbnail as last resort
                    Dim emptyBmp As New Bitmap(picbox_ThumbNail.Width, picbox_ThumbNail.Height)
                    Using g As Graphics = Graphics.FromImage(emptyBmp)
                        g.Clear(Color.Black)
                    End Using
                    Return emptyBmp
                End If
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    ' Create default video playlist icon without caching
    Private Function CreateDefaultImageVideoPlaylistIcon() As Image
        Try
            ' Try to create a video playlist icon from resources
            Using res As Image = My.Resources.VideoPlaylist
                If res IsNot Nothing Then
                    Return ScaleImageToThumbnailSize(res)
                Else
                    ' Create an empty thumbnail as last resort
                    Dim emptyBmp As New Bitmap(picbox_ThumbNail.Width, picbox_ThumbNail.Height)
                    Using g As Graphics = Graphics.FromImage(emptyBmp)
                        g.Clear(Color.Black)
                    End Using
                    Return emptyBmp
                End If
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    ' Create default audio playlist icon without caching
    Private Function CreateDefaultAudioPlaylistIcon() As Image
        Try
            ' Try to create an audio playlist icon from resources
            Using res As Image = My.Resources.AudioPlaylist
                If res IsNot Nothing Then
                    Return ScaleImageToThumbnailSize(res)
                Else
                    ' Create an empty thumbnail as last resort
                    Dim emptyBmp As New Bitmap(picbox_ThumbNail.Width, picbox_ThumbNail.Height)
                    Using g As Graphics = Graphics.FromImage(emptyBmp)
                        g.Clear(Color.Black)
                    End Using
                    Return emptyBmp
                End If
            End Using
        Catch
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' The default video icon is the video overlay on its own.
    ''' </summary>
    Private Function CreateDefaultVideoIcon() As Image
        Try
            ' Try to create a video icon from resources
            Using res As Image = My.Resources.overlay_video
                If res IsNot Nothing Then
                    Return ScaleImageToThumbnailSize(res)
                Else
                    ' Create an empty thumbnail as last resort
                    Dim emptyBmp As New Bitmap(picbox_ThumbNail.Width, picbox_ThumbNail.Height)
                    Using g As Graphics = Graphics.FromImage(emptyBmp)
                        g.Clear(Color.Black)
                    End Using
                    Return emptyBmp
                End If
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    ' Create default image icon without caching
    Private Function CreateDefaultImageIcon() As Image
        Try
            ' Try to create an image icon from resources
            Using res As Image = My.Resources.overlay_img
                If res IsNot Nothing Then
                    Return ScaleImageToThumbnailSize(res)
                Else
                    ' Create an empty thumbnail as last resort
                    Dim emptyBmp As New Bitmap(picbox_ThumbNail.Width, picbox_ThumbNail.Height)
                    Using g As Graphics = Graphics.FromImage(emptyBmp)
                        g.Clear(Color.Black)
                    End Using
                    Return emptyBmp
                End If
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Invalidates the label's cached brush so a new one will be created during next paint.
    ''' </summary>
    Private Sub InvalidateLabelBrush()
        If _cachedLabelBrush IsNot Nothing Then
            ' Dispose of the existing brush so we create a brand-new one
            _cachedLabelBrush.Dispose()
            _cachedLabelBrush = Nothing
        End If
    End Sub

    Private Sub lblDesc_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles _
        lblDesc.Paint
        If e Is Nothing Then Exit Sub

        ' Draw the label background using the cached brush
        If _cachedLabelBrush Is Nothing Then
            ' The colour is fixed when the brush is created. A later change of UseDefaultStyle
            ' takes effect only after a colour setter calls InvalidateLabelBrush.
            Dim effectiveColor As Color = If(UseDefaultStyle, myChannelColor, myUserColor)
            _cachedLabelBrush = New SolidBrush(effectiveColor)
        End If

        Try
            ' The fill covers the label's whole surface. The caption sits in a box inset 2 pixels
            ' on each side, so a 110-pixel label gives 106 pixels of text.
            e.Graphics.FillRectangle(_cachedLabelBrush,
                                             New Rectangle(0, 0, lblDesc.Width, lblDesc.Height))
            e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
            e.Graphics.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            e.Graphics.DrawString(Me.myThumbNailLabel, glob_Font_12, Brushes.White, _
                                               New RectangleF(2, 0, lblDesc.Width - 4, lblDesc.Height), _sharedStringFormat)
        Catch ex As Exception

        End Try
    End Sub

    ' Helper property to calculate scaled icon width
    Private ReadOnly Property PropertyIconWidth As Integer
        Get
            ' If picbox_ThumbNail is nothing or has zero width, use a safe default
            If picbox_ThumbNail Is Nothing OrElse picbox_ThumbNail.Width < 4 Then
                ' Widths below 4 fall back to 8 pixels. Otherwise the icon is a quarter of the
                ' width, so 96 gives 24 and 98 gives 24 (CInt rounds 24.5 to even).
                Return 8
            End If

            ' Calculate proportional size based on the control width (same scaling factor)
            Return CInt(picbox_ThumbNail.Width / 4)
        End Get
    End Property

    Private Sub picbox_ThumbNail_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _
        picbox_ThumbNail.Paint

        ' Draw the property icons when enabled and the button holds media
        If Not _ShowPropIcons Then Return
        ' Empty buttons never show property icons.
        If MediaType = SRCTypes.None Then Return
        
        DrawPropertyIcons(e.Graphics)
    End Sub

    Private Sub DrawPropertyIcons(ByVal g As Graphics)
        ' Draw property icons
        Try
            Dim iconSize As Integer = PropertyIconWidth
            ' Adjust spacing based on the icon size
            Dim iconX As Integer() = {10, 10 + iconSize + 1, 10 + 2 * (iconSize + 1)}

            ' Draw bug property icons
            If MediaType = SRCTypes.Image Or
               MediaType = SRCTypes.Playlist Or
               MediaType = SRCTypes.Video Or
               MediaType = SRCTypes.VideoPlaylist Or
               MediaType = SRCTypes.BugPlaylist Or
               MediaType = SRCTypes.Template Then

                ' Use cached icon references instead of creating new Images
                Dim iconName As String = If(ShowBug, "Background", "Foreground")
                ' ShowBug True shows "Background" and False shows "Foreground". This icon appears
                ' for Image, Playlist, Video, VideoPlaylist, BugPlaylist and Template.
                Dim cachedIcon As Bitmap = GetCachedIcon(iconName, iconSize)
                If cachedIcon IsNot Nothing Then
                    ' DrawImageUnscaled keeps the cached bitmap's own size, which GetCachedIcon
                    ' has already scaled.
                    g.DrawImageUnscaled(cachedIcon, New Point(iconX(0), 0))
                End If

            End If

            ' Draw loop property icons
            If MediaType = SRCTypes.Image Or
               MediaType = SRCTypes.Playlist Or
               MediaType = SRCTypes.Video Or
               MediaType = SRCTypes.VideoPlaylist Then

                ' Use cached icon references
                Dim iconName As String = If(LoopAlways, "Mobius", "X1")
                ' The loop icon appears only for Image, Playlist, Video and VideoPlaylist.
                Dim cachedIcon As Bitmap = GetCachedIcon(iconName, iconSize)
                If cachedIcon IsNot Nothing Then
                    g.DrawImageUnscaled(cachedIcon, New Point(iconX(1), 0))
                End If

            End If

            ' Draw audio enabled icons
            If MediaType = SRCTypes.Playlist Or
               MediaType = SRCTypes.Video Or
               MediaType = SRCTypes.VideoPlaylist Then

                ' Use cached icon references
                Dim iconName As String = If(RenderAudio, "AudioOn", "AudioOff")
                ' The audio icon appears only for Playlist, Video and VideoPlaylist.
                Dim cachedIcon As Bitmap = GetCachedIcon(iconName, iconSize)
                If cachedIcon IsNot Nothing Then
                    g.DrawImageUnscaled(cachedIcon, New Point(iconX(2), 0))
                End If

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the composite, then repaints the whole control synchronously, unlike the property
    ''' setters, which only invalidate.
    ''' </summary>
    Public Sub picbox_ThumbNail_Refresh()
        setThumbnail()
        ' Do a complete refresh of the picbox after setting the thumbnail
        Me.Refresh()
    End Sub

    ' Clean up instance resources
    Private Sub CleanupInstanceResources()
        If _cachedThumbnail IsNot Nothing Then
            _cachedThumbnail.Dispose()
            _cachedThumbnail = Nothing
        End If

        If _cachedLabelBrush IsNot Nothing Then
            _cachedLabelBrush.Dispose()
            _cachedLabelBrush = Nothing
        End If
    End Sub

    ' Call this when the application closes to clean up shared resources
    Public Shared Sub CleanupSharedResources()
        ' These bitmaps are shared by every button. Call this only when no button will paint
        ' again, because Clear empties the name keys too. Until a new button's constructor
        ' rebuilds them, GetCachedIcon returns Nothing for every name.
        If _sharedIconCache IsNot Nothing Then
            For Each dict In _sharedIconCache
                If dict.Value IsNot Nothing Then
                    For Each bitmap In dict.Value
                        If bitmap.Value IsNot Nothing Then
                            bitmap.Value.Dispose()
                        End If
                    Next
                    dict.Value.Clear()
                End If
            Next
            _sharedIconCache.Clear()
        End If

        If _sharedOverlayCache IsNot Nothing Then
            For Each bitmap In _sharedOverlayCache
                If bitmap.Value IsNot Nothing Then
                    bitmap.Value.Dispose()
                End If
            Next
            _sharedOverlayCache.Clear()
        End If

        If _sharedStringFormat IsNot Nothing Then
            _sharedStringFormat.Dispose()
        End If

        ' Clearing the flag lets the next constructed button rebuild all shared caches.
        _resourcesInitialized = False
    End Sub

    Private Sub Gbox_MouseDown(sender As Object, e As MouseEventArgs) Handles Gbox.MouseDown
    End Sub

    Private Sub lblDesc_MouseDown(sender As Object, e As MouseEventArgs) Handles lblDesc.MouseDown
        ucMediaBtn_MouseDown(sender, e)
    End Sub

    Private Sub picbox_ThumbNail_MouseDown(sender As Object, e As MouseEventArgs) Handles picbox_ThumbNail.MouseDown
        ucMediaBtn_MouseDown(sender, e)
    End Sub

    ''' <summary>
    ''' All three parts of the button route here. Ctrl must be the only modifier held, since
    ''' ModifierKeys is compared for equality. Empty buttons never start a drag.
    ''' </summary>
    Private Sub ucMediaBtn_MouseDown(sender As Object, e As MouseEventArgs) Handles _
        MyBase.MouseDown
        ' If Ctrl by-passes initiates DragnDrop mode    
        If System.Windows.Forms.Control.ModifierKeys = Keys.Control Or
            System.Windows.Forms.Control.ModifierKeys = Keys.ControlKey Then
            If myMediaType = SRCTypes.None Then Return
            b_DnD_MouseDown = True
        End If
    End Sub

    Private Sub lblDesc_MouseMove(sender As Object, e As MouseEventArgs) Handles lblDesc.MouseMove
        ucMediaBtn_MouseMove(sender, e)
    End Sub

    Private Sub picbox_ThumbNail_MouseMove(sender As Object, e As MouseEventArgs) Handles picbox_ThumbNail.MouseMove
        ucMediaBtn_MouseMove(sender, e)
    End Sub

    Private Sub ucMediaBtn_MouseMove(sender As Object, e As MouseEventArgs) Handles _
        MyBase.MouseMove
        ' Reset Mouse Down status
        If b_DnD_MouseDown Then
            ' The drag starts on the first mouse move after a Ctrl press, so a plain click never
            ' begins one. The payload is the button's Tag as text, which drop targets parse as a
            ' button number. DoDragDrop blocks until the drop ends, and the flag is cleared below,
            ' so one press gives at most one drag.
            Me.DoDragDrop(CStr(Me.Tag), DragDropEffects.Copy)
        End If
        b_DnD_MouseDown = False

        RaiseEvent _MouseMove(sender, e)
    End Sub

    Private Sub lblDesc_DragEnter(sender As Object, e As DragEventArgs) Handles lblDesc.DragEnter
        ucMediaBtn_DragEnter(sender, e)
    End Sub

    Private Sub picbox_ThumbNail_DragEnter(sender As Object, e As DragEventArgs) Handles picbox_ThumbNail.DragEnter
        ucMediaBtn_DragEnter(sender, e)
    End Sub

    Private Sub ucMediaBtn_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles MyBase.DragEnter
        If e.Data.GetDataPresent(DataFormats.Text) Then
            ' KeyState 9 means the left mouse button (1) and Ctrl (8) are held together. Only that
            ' exact combination shows Copy; any other text drag shows Move.
            If e.KeyState = 9 Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.Move
            End If
        ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' Do NOTHING - user might be using picbox dimentional dirty-tricks
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub lblDesc_DragDrop(sender As Object, e As DragEventArgs) Handles lblDesc.DragDrop
        ucMediaBtn_DragDrop(sender, e)
    End Sub

    Private Sub picbox_ThumbNail_DragDrop(sender As Object, e As DragEventArgs) Handles picbox_ThumbNail.DragDrop
        ucMediaBtn_DragDrop(sender, e)
    End Sub

    Private Sub ucMediaBtn_DragDrop(sender As Object, e As DragEventArgs) Handles MyBase.DragDrop
        If e.Data.GetDataPresent(DataFormats.Text) Then
            ' Non-numeric text is ignored. A drop onto an empty button moves the source button
            ' into it. A drop onto a Linked button adds the source to its list. Every other target
            ' type ignores the drop, and negative numbers are skipped.
            If IsNumeric(e.Data.GetData(DataFormats.Text)) Then
                If myMediaType = SRCTypes.None Then
                    Dim iSrcNdx As Integer = -1 'Arriving/departing source button number
                    Try
                        iSrcNdx = CInt(e.Data.GetData(DataFormats.Text))
                    Catch ex As OverflowException
                    End Try
                    If iSrcNdx >= 0 Then
                        ' This is an Switch operation( move source button)
                        ' Target Source Media type empty, msg destination to 'move' to specific button.
                        My.Forms.frmUI.MoveButton(iSrcNdx, Me.Tag)
                    End If
                ElseIf myMediaType = SRCTypes.Linked Then
                    Dim iSrcNdx As Integer = -1 'Arriving/departing source button number
                    Try
                        iSrcNdx = CInt(e.Data.GetData(DataFormats.Text))
                    Catch ex As OverflowException
                    End Try
                    If iSrcNdx >= 0 Then
                        ' Add Media item to Link Buttton
                        My.Forms.frmUI.AddItemToLinkButton(iSrcNdx, Me.Tag)
                    End If
                End If
            End If

        ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' Dropped files are not handled here
        End If
    End Sub

    Private Sub picbox_ThumbNail_MouseHover(sender As Object, e As EventArgs) Handles picbox_ThumbNail.MouseHover
        Gbox.Highlighted_MouseOver = True
    End Sub

    Private Sub picbox_ThumbNail_MouseEnter(sender As Object, e As EventArgs) Handles picbox_ThumbNail.MouseEnter
        Gbox.Highlighted_MouseOver = True
        ' Refresh repaints at once so the highlight follows the pointer.
        If Me.Visible Then Me.Refresh()
    End Sub

    Private Sub picbox_ThumbNail_MouseLeave(sender As Object, e As EventArgs) Handles picbox_ThumbNail.MouseLeave
        Gbox.Highlighted_MouseOver = False
        ' Leaving also clears any search-result highlight.
        Gbox.Highlighted_SearchResult = False
        If Me.Visible Then Me.Refresh()
    End Sub

    Private Sub picbox_ThumbNail_MouseUp(sender As Object, e As MouseEventArgs) Handles picbox_ThumbNail.MouseUp
        ' The MouseUp that follows a double-click is swallowed once, so listeners never get a
        ' click for a double-click.
        If bDoubleClickFired Then
            bDoubleClickFired = False
            Return
        End If

        ' Trap ghost duplicate-click (MouseUp event firing multiple times)
        If e.Button = MouseButtons.Left Then
            ' Left-button MouseUps that arrive within the system double-click time of the last
            ' accepted one are dropped. myLastClickTime starts at Date.MinValue, so the first
            ' click always passes. Other buttons are neither filtered nor recorded.
            If Now < (myLastClickTime.AddMilliseconds(SystemInformation.DoubleClickTime)) Then
                'CLICK WAS FIRED FASTER THAN physical doubleclick-time.
                ' Skip/ignore ghost mousedown event-handler.
                Return
            End If
            myLastClickTime = Now
        End If
        RaiseEvent _MouseUp(sender, e)
    End Sub

    Private Sub picbox_ThumbNail_DoubleClick(sender As Object, e As EventArgs) Handles picbox_ThumbNail.DoubleClick
        bDoubleClickFired = True
        RaiseEvent _DoubleClick(sender, e)
    End Sub

    Private Sub picbox_ThumbNail_Click(sender As Object, e As EventArgs) Handles picbox_ThumbNail.Click
        RaiseEvent _Click(sender, e)
    End Sub

    Private Sub lblDesc_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lblDesc.DoubleClick
        ShowClipProperties()
    End Sub

    Public Sub ShowClipProperties()
        ' Empty and Linked buttons have no options dialog.
        If MediaType = SRCTypes.None _
            Or MediaType = SRCTypes.Linked _
            Or (Me Is Nothing) _
            Or Me.IsDisposed _
                Then Exit Sub
        ' A modal dialog owned by this button. It identifies the button by Tag and type, and
        ' MatchToButton must run before ShowDialog so the dialog shows this button's current
        ' values.
        Using frmSrcOptions = New diaMediaBtnOptions
            frmSrcOptions.iSelectedBtn = Me.Tag
            frmSrcOptions.SelectedType = Me.myMediaType
            frmSrcOptions.MatchToButton()
            frmSrcOptions.ShowDialog(Me)
            frmSrcOptions.Close()
            frmSrcOptions.Dispose()
        End Using
    End Sub

    Private Sub picbox_loop_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The toggle goes through the property so its update event and repaint happen.
        If LoopAlways Then LoopAlways = False Else LoopAlways = True
    End Sub

    Private Sub picbox_Bug_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The toggle goes through the property so its update event and repaint happen.
        If ShowBug Then ShowBug = False Else ShowBug = True
    End Sub

End Class
