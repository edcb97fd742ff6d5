' Plays an animated PNG by stacking all of its frames into one tall bitmap and copying one
' frame-sized slice from it into a bitmap the caller supplies. The caller sets GIFPath, calls
' LoadGif to decode the file and build the strip, then calls GrabNextFrame or GrabFrameNumber for
' each frame to show. GrabNextFrame runs only while Ok2Run is True; that flag is changed by the
' AutoStart and KeepOpenAtEnd setters, ReStartGif and StopGif. The current frame index, the frame
' size in _GIFReSizeTo and GifState are shared by all of these methods, and GifState reports the
' result of the last load, stop or frame step.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Management
<Serializable()>
Public Class clsGifAnimator

    ''' <summary>
    ''' Index of the frame GrabNextFrame draws next for the play control; ReStartGif, RewindGif and
    ''' StopGif set it back to 0.
    ''' </summary>
    Private iCurrentFrame As Integer = 0
    ''' <summary>
    ''' Gate for GrabNextFrame, which draws nothing while it is False. It starts False, so playback
    ''' waits until AutoStart, KeepOpenAtEnd or ReStartGif turns it on.
    ''' </summary>
    Private Ok2Run As Boolean = False
    ''' <summary>
    ''' Decoder that holds the loaded frames; ClearExisting_RebuildNew disposes its frames and
    ''' replaces it before each load.
    ''' </summary>
    Private myPNG As New SprinterPublishing.APNG

    ''' <summary>
    ''' All frames stacked top to bottom, each one in a slice one frame tall. XmlIgnore leaves the
    ''' bitmap out of XML serialization.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore>
    Public bPNGFramesVertFilmStrip As System.Drawing.Bitmap


    ''' <summary>
    ''' LoadGif and StopGif set Loaded or NotInitialized, GrabNextFrame sets Playing, EndReached or
    ''' WaitingForOK, and RewindGif sets WaitingForOK.
    ''' </summary>
    Public Enum GifPlayingStates
        NotInitialized = 0
        Playing = 1
        EndReached = 2
        Loaded = 3
        WaitingForOK = 4
    End Enum


    Private _GifState As GifPlayingStates = GifPlayingStates.NotInitialized
    Private _BlockChildren As Boolean = False
    Private _AutoStart As Boolean = True
    Private _KeepOpen As Boolean = True
    Private _DataEvent As String = ""
    Private _LoopGif As Boolean = False
    Private _GifPath As String = ""


    Public ReadOnly Property GifState As GifPlayingStates
        Get
            Return _GifState
        End Get
    End Property

    Public Property BlockChildernUntilFinished() As Boolean
        Get
            Return _BlockChildren
        End Get
        Set(ByVal value As Boolean)
            _BlockChildren = value
        End Set
    End Property

    Public Property AutoStart() As Boolean
        Get
            Return _AutoStart
        End Get
        Set(ByVal value As Boolean)
            ' Also sets Ok2Run, so this setter starts or pauses GrabNextFrame.
            _AutoStart = value : Ok2Run = value
        End Set
    End Property
    Public Property KeepOpenAtEnd() As Boolean
        Get
            Return _KeepOpen
        End Get
        Set(ByVal value As Boolean)
            ' Writes the same Ok2Run flag as AutoStart, so whichever setter runs last decides it:
            ' AutoStart = True followed by KeepOpenAtEnd = False leaves playback paused.
            _KeepOpen = value : Ok2Run = value
        End Set
    End Property

    ''' <summary>
    ''' Reports 0 rather than failing when no decoder exists.
    ''' </summary>
    Public ReadOnly Property NumberOfFrames As Integer
        Get
            If Not myPNG Is Nothing Then
                Return myPNG.NumEmbeddedPNG
            Else
                Return 0
            End If

        End Get
    End Property


    Public Property DataEventSubscription As String
        Get
            Return _DataEvent
        End Get
        Set(ByVal value As String)
            ' Stored trimmed and lowercased so that DataEventCompare_PlayMe can match it without
            ' regard to case or surrounding spaces.
            _DataEvent = value.Trim.ToLower
        End Set
    End Property

    ''' <summary>
    ''' Returns True only when both strings are non-empty and equal after trimming and lowercasing,
    ''' so " Goal " matches "goal". Two empty strings never match.
    ''' </summary>
    Public Function DataEventCompare_PlayMe(ByVal sEventDescription As String) As Boolean
        If Not sEventDescription Is Nothing AndAlso sEventDescription.Trim.ToLower <> "" Then
            If Not _DataEvent Is Nothing AndAlso _DataEvent.Trim.ToLower <> "" Then
                If _DataEvent.Trim.ToLower = sEventDescription.Trim.ToLower Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function


    Public Sub ReStartGif()
        ' GifState is not changed here; the next GrabNextFrame call sets it.
        iCurrentFrame = 0 : Ok2Run = True
    End Sub
    ''' <summary>
    ''' Ok2Run is not changed, so playback resumes from frame 0 only if it was already allowed.
    ''' </summary>
    Public Sub RewindGif()
        iCurrentFrame = 0
        _GifState = GifPlayingStates.WaitingForOK
    End Sub
    Public Sub StopGif()
        Ok2Run = False : iCurrentFrame = 0
        ' A stopped animator reports Loaded only while a path is set and frames remain decoded;
        ' otherwise it reports NotInitialized.
        If _GifPath <> "" And NumberOfFrames > 0 Then
            _GifState = GifPlayingStates.Loaded
        Else
            _GifState = GifPlayingStates.NotInitialized
        End If
    End Sub

    Public Property LoopGif As Boolean
        Get
            Return _LoopGif
        End Get
        Set(ByVal value As Boolean)
            _LoopGif = value
        End Set
    End Property

    ''' <summary>
    ''' The setter only stores the path and does not load it, so LoadGif must be called afterwards.
    ''' </summary>
    Public Property GIFPath As String
        Get
            Return _GifPath
        End Get
        Set(ByVal value As String)

            ' A value is stored only when it names an existing file with the extension ".apng"
            ' (any case). Any other value leaves the previous path unchanged and raises no error.
            If value.Trim <> "" Then

                If IO.File.Exists(value) = True Then

                    Dim myGifFileInfo As IO.FileInfo = Nothing
                    Dim myGifFileError As Boolean = False
                    Try
                        myGifFileInfo = New IO.FileInfo(value)
                    Catch ex As Exception
                        myGifFileError = True
                    End Try

                    If myGifFileError = False AndAlso Not myGifFileInfo Is Nothing Then
                        'Looks good so far.
                        If myGifFileInfo.Extension.Trim.ToLower = ".apng" Then
                            _GifPath = value

                        End If
                    End If

                End If
            End If
        End Set
    End Property


    Private _GIFReSizeTo As Rectangle
    ''' <summary>
    ''' Frame size used for every slice of the strip. LoadGif overwrites it with the first frame's
    ''' size, so a value set before loading does not change the strip.
    ''' </summary>
    Public Property ResizeGIFTo() As Rectangle
        Get
            Return _GIFReSizeTo
        End Get
        Set(ByVal value As Rectangle)
            _GIFReSizeTo = value
        End Set
    End Property

    ''' <summary>
    ''' Returns an empty transparent-capable bitmap one frame wide and (iFrameCount + 1) frames
    ''' tall. iFrameCount is the last frame index. For 100x50 frames with last index 3, the bitmap
    ''' is 100 by 200.
    ''' </summary>
    Private Function GenerateFileStripBMP(ByVal iFrameCount As Integer) As System.Drawing.Bitmap

        Dim ParentCanvasWidth As Integer = -1
        Dim ParentCanvasHeight As Integer = -1
        Dim myBMP As System.Drawing.Bitmap = Nothing

        Try

            ParentCanvasWidth = Me._GIFReSizeTo.Width
            ParentCanvasHeight = Me._GIFReSizeTo.Height * (iFrameCount + 1)

        Catch ex As Exception
            ' Any exception while computing the size, such as an overflow in the multiplication,
            ' zeroes both sizes so that Nothing is returned.
            ParentCanvasHeight = 0 : ParentCanvasWidth = 0
        End Try


        myBMP = Nothing
        If ParentCanvasWidth > 0 And ParentCanvasHeight > 0 Then
            ' The 32-bit ARGB format keeps an alpha channel, so the transparent clear and the
            ' frames' own transparency survive in the strip.
            myBMP = New Bitmap(ParentCanvasWidth, ParentCanvasHeight, Imaging.PixelFormat.Format32bppArgb)
            Return myBMP
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Requires bPNGFramesVertFilmStrip to exist already. Frames 0 through iFrameCount are drawn
    ''' into their slices, each scaled to the first frame's size held in _GIFReSizeTo. It returns
    ''' False if any frame fails to draw.
    ''' </summary>
    Private Function PaintFileStrip(ByVal iFrameCount As Integer) As Boolean

        Dim bHasError As Boolean = False

        Dim g As Graphics = Graphics.FromImage(bPNGFramesVertFilmStrip)
        If Not g Is Nothing Then

            g.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
            g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
            g.InterpolationMode = Drawing2D.InterpolationMode.Low
            g.CompositingMode = Drawing2D.CompositingMode.SourceOver
            g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed
            ' Starting from transparent means any slice a frame does not fully cover stays
            ' see-through.
            g.Clear(Color.Transparent)


            Try


                ' One exception ends the loop for all remaining frames. The Graphics object is
                ' still disposed before the method returns.
                For i As Integer = 0 To iFrameCount

                    ' Slice i starts at i times the frame height: with 50-pixel frames, frame 2
                    ' fills rows 100 to 149.
                    Dim dRect As New Rectangle(0, i * Me._GIFReSizeTo.Height, Me._GIFReSizeTo.Width, Me._GIFReSizeTo.Height)
                    g.DrawImage(myPNG.ToBitmap(i), dRect)


                Next

            Catch ex As Exception
                bHasError = True
            End Try

            If Not g Is Nothing Then
                g.Dispose() : g = Nothing
            End If
            If bHasError = True Then
                Return False
            Else
                Return True
            End If

        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Loads the file at GIFPath and builds the strip, returning True and setting GifState to
    ''' Loaded only when every step succeeds. An empty path, a decode error or a file with no frames
    ''' clears both the path and the state.
    ''' </summary>
    Public Function LoadGif() As Boolean
        With Me
            If ._GifPath.Trim <> "" Then

                ' Releases the previous frames and strip before decoding, so a reload does not
                ' keep the old images.
                ClearExisting_RebuildNew()
                'Try loading the APNG
                Dim myLoadError As Boolean = False
                Try
                    myPNG.Load(._GifPath.Trim)
                Catch ex As Exception
                    myLoadError = True
                End Try

                If myLoadError = False And myPNG.NumEmbeddedPNG > 0 Then

                    Dim iLastFrame As Integer = myPNG.NumEmbeddedPNG - 1
                    ' A single frame is accepted and fills a strip one frame tall.
                    If iLastFrame >= 0 Then

                        ' Then, loop over them to extract information
                        Dim bHadNothing As Boolean = False

                        ' Every frame is checked before anything is built, because one missing or
                        ' zero-sized frame would leave the strip with a bad slice.
                        For i As Integer = 0 To iLastFrame
                            If myPNG.Item(i) Is Nothing Then
                                bHadNothing = True
                            ElseIf myPNG.Item(i).Width <= 0 Or myPNG.Item(i).Height <= 0 Then
                                bHadNothing = True
                            End If
                        Next


                        If bHadNothing = True Then
                            ' This exit keeps the current path and state.
                            Return False
                        Else

                            ' The first frame's size sets the slice size that the strip and both
                            ' grab methods use.
                            .ResizeGIFTo = New Rectangle(0, 0, myPNG(0).Width, myPNG(0).Height)


                            ' Passes the last index, so the strip has room for all NumEmbeddedPNG
                            ' frames.
                            bPNGFramesVertFilmStrip = Me.GenerateFileStripBMP(iLastFrame)
                            If Not bPNGFramesVertFilmStrip Is Nothing Then

                                ' A strip that fails to paint is treated like a failed load, and
                                ' the path is cleared.
                                If Me.PaintFileStrip(iLastFrame) = False Then
                                    ._GifState = clsGifAnimator.GifPlayingStates.NotInitialized
                                    ._GifPath = ""
                                    Return False
                                Else

                                    ._GifState = clsGifAnimator.GifPlayingStates.Loaded
                                    Return True
                                End If
                            Else
                                Return False

                            End If

                        End If

                    End If

                Else
                    ._GifState = clsGifAnimator.GifPlayingStates.NotInitialized
                    ._GifPath = ""

                    Return False
                End If

            Else
                ._GifState = clsGifAnimator.GifPlayingStates.NotInitialized
                ._GifPath = ""

                Return False
            End If
        End With
    End Function

    ''' <summary>
    ''' Disposes each frame of the current decoder and the strip, then makes sure a fresh decoder
    ''' exists for LoadGif to load into.
    ''' </summary>
    Private Sub ClearExisting_RebuildNew()

        Dim nNumReadFrames As Integer = -1
        Dim bIsErr As Boolean = False

        Try
            nNumReadFrames = myPNG.NumEmbeddedPNG
        Catch ex As Exception
            bIsErr = True
        End Try


        ' A decoder that reports no frames, or whose count cannot be read, is kept rather than
        ' replaced.
        If nNumReadFrames > 0 And bIsErr = False Then

            If nNumReadFrames > -1 Then

                Dim x As Integer = 0
                For x = 0 To nNumReadFrames - 1

                    myPNG.Item(x).Dispose()

                Next

            End If

            myPNG = Nothing

        End If

        If Not bPNGFramesVertFilmStrip Is Nothing Then
            bPNGFramesVertFilmStrip.Dispose()
            bPNGFramesVertFilmStrip = Nothing
        End If

        ' This guarantees that myPNG is not Nothing when LoadGif calls Load next.
        If myPNG Is Nothing Then
            myPNG = New SprinterPublishing.APNG
        End If

    End Sub

    ''' <summary>
    ''' Copies the slice for iFrameNumber into the caller's bitmap, whatever the values of Ok2Run
    ''' and iCurrentFrame, and changes no state. It returns False when the index is negative,
    ''' nothing is loaded, or drawing fails.
    ''' </summary>
    Public Function GrabFrameNumber(ByRef bmpRetPNGFrame As System.Drawing.Bitmap,
                           ByVal iFrameNumber As Integer,
                           Optional ByVal CalledByucPlayCntrl As Boolean = False) As Boolean
        If iFrameNumber >= 0 Then
            If Not bPNGFramesVertFilmStrip Is Nothing Then

                If Not myPNG Is Nothing Then
                    If myPNG.NumEmbeddedPNG > 0 Then
                        Dim bError As Boolean = False

                        Try

                            ' The target must be a bitmap the caller has already created; a
                            ' Nothing target raises an exception that is caught and reported as
                            ' False.
                            Dim g As Graphics = Graphics.FromImage(bmpRetPNGFrame)
                            If Not g Is Nothing Then

                                'Faster mode but slightly less smooth
                                g.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                                g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                                g.InterpolationMode = Drawing2D.InterpolationMode.Low
                                g.CompositingMode = Drawing2D.CompositingMode.SourceOver
                                g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed
                                g.Clear(System.Drawing.Color.Transparent)

                                'Specify where the current sprite section is on the sprite sheet and size to draw
                                Dim dRect As New Rectangle(0, iFrameNumber * _GIFReSizeTo.Height, _GIFReSizeTo.Width, _GIFReSizeTo.Height)
                                Dim sRect As New Rectangle(0, 0, _GIFReSizeTo.Width, _GIFReSizeTo.Height)
                                'Draw the SpriteSectionInstance of the sprite sheet on the canvas
                                g.DrawImage(bPNGFramesVertFilmStrip, sRect, dRect, GraphicsUnit.Pixel)

                                sRect = Nothing : dRect = Nothing

                                g.Dispose()
                                g = Nothing
                                bError = False
                            Else
                                bError = True
                            End If
                        Catch ex As Exception
                            bError = True
                        End Try
                        If bError = False Then

                            Return True
                        Else

                            Return False
                        End If
                    Else
                        Return False
                    End If

                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Draws the frame at iCurrentFrame into the caller's bitmap and moves playback forward only
    ''' when CalledByucPlayCntrl is True. It returns False and sets the caller's bitmap to Nothing
    ''' when nothing is loaded or Ok2Run is False.
    ''' </summary>
    Public Function GrabNextFrame(ByRef bmpRetPNGFrame As System.Drawing.Bitmap,
                           Optional ByVal CalledByucPlayCntrl As Boolean = False) As Boolean


        If Not Me.bPNGFramesVertFilmStrip Is Nothing Then

            If Ok2Run = True Then

                If Not myPNG Is Nothing Then
                    If myPNG.NumEmbeddedPNG > 0 Then

                        If CalledByucPlayCntrl = False Then
                            ' Every other caller jumps to the last frame, so the branches below
                            ' always give it that frame as a still image.
                            iCurrentFrame = myPNG.NumEmbeddedPNG - 1
                        End If


                        ' With 4 frames, play-control calls draw frames 0, 1 and 2, advancing to
                        ' 3. The fourth call falls through to the loop or end branch, which draws
                        ' frame 3.
                        If iCurrentFrame < myPNG.NumEmbeddedPNG - 1 Then
                            _GifState = clsGifAnimator.GifPlayingStates.Playing


                            Dim bError As Boolean = False

                            Try

                                Dim g As Graphics = Graphics.FromImage(bmpRetPNGFrame)
                                If Not g Is Nothing Then

                                    'Faster mode but slightly less smooth
                                    g.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                                    g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                                    g.InterpolationMode = Drawing2D.InterpolationMode.Low
                                    g.CompositingMode = Drawing2D.CompositingMode.SourceOver
                                    g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed
                                    g.Clear(System.Drawing.Color.Transparent)

                                    'Specify where the current sprite section is on the sprite sheet and size to draw
                                    Dim dRect As New Rectangle(0, iCurrentFrame * _GIFReSizeTo.Height, _GIFReSizeTo.Width, _GIFReSizeTo.Height)
                                    Dim sRect As New Rectangle(0, 0, _GIFReSizeTo.Width, _GIFReSizeTo.Height)
                                    'Draw the SpriteSectionInstance of the sprite sheet on the canvas
                                    g.DrawImage(bPNGFramesVertFilmStrip, sRect, dRect, GraphicsUnit.Pixel)

                                    sRect = Nothing : dRect = Nothing

                                    g.Dispose()
                                    g = Nothing

                                End If
                            Catch ex As Exception
                                bError = True

                            End Try
                            If bError = False And Not bmpRetPNGFrame Is Nothing Then

                                If CalledByucPlayCntrl = True Then
                                    'We were called by the user control so
                                    'if we r not, we wont change the cursor
                                    'position to avoid rollover effects
                                    'when a user moves a mouse over the
                                    'controls

                                    iCurrentFrame = iCurrentFrame + 1

                                End If

                                ' The frame counts as drawn only when no exception occurred and
                                ' the target still exists.
                                _GifState = clsGifAnimator.GifPlayingStates.Playing
                                Return True
                            Else

                                ' A drawing failure in this branch sets NotInitialized, while the
                                ' other failure paths set WaitingForOK.
                                _GifState = clsGifAnimator.GifPlayingStates.NotInitialized
                                Return False
                            End If

                        ElseIf _LoopGif = True Then


                            ' Every caller draws the last frame here. The play control then
                            ' restarts at frame 0, while other callers stay on the last frame.
                            iCurrentFrame = myPNG.NumEmbeddedPNG - 1

                            Dim bError As Boolean = False

                            Try

                                Dim g As Graphics = Graphics.FromImage(bmpRetPNGFrame)
                                If Not g Is Nothing Then

                                    'Faster mode but slightly less smooth
                                    g.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                                    g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                                    g.InterpolationMode = Drawing2D.InterpolationMode.Low
                                    g.CompositingMode = Drawing2D.CompositingMode.SourceOver
                                    ' Unlike the first branch, this one does not clear the target,
                                    ' so the last frame is blended over whatever the target bitmap
                                    ' already holds.
                                    g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed

                                    'Specify where the current sprite section is on the sprite sheet and size to draw
                                    Dim dRect As New Rectangle(0, iCurrentFrame * _GIFReSizeTo.Height, _GIFReSizeTo.Width, _GIFReSizeTo.Height)
                                    Dim sRect As New Rectangle(0, 0, _GIFReSizeTo.Width, _GIFReSizeTo.Height)
                                    'Draw the SpriteSectionInstance of the sprite sheet on the canvas
                                    g.DrawImage(bPNGFramesVertFilmStrip, sRect, dRect, GraphicsUnit.Pixel)


                                    g.Dispose()
                                    g = Nothing

                                End If
                            Catch ex As Exception
                                bError = True

                            End Try
                            ' The reset happens even when the draw failed, so the next
                            ' play-control call starts again at frame 0.
                            If CalledByucPlayCntrl = True Then
                                iCurrentFrame = 0
                            End If
                            If bError = False Then


                                _GifState = clsGifAnimator.GifPlayingStates.Playing
                                Return True
                            Else

                                _GifState = clsGifAnimator.GifPlayingStates.WaitingForOK
                                ' The parameter is ByRef, so on failure the caller's own variable
                                ' is set to Nothing.
                                bmpRetPNGFrame = Nothing
                                Return False
                            End If


                        Else

                            ' On success this branch returns True with EndReached still set.
                            ' iCurrentFrame stays on the last frame, so later calls keep drawing
                            ' it.
                            _GifState = clsGifAnimator.GifPlayingStates.EndReached

                            Dim bError As Boolean = False

                            Try

                                Dim g As Graphics = Graphics.FromImage(bmpRetPNGFrame)
                                If Not g Is Nothing Then

                                    'Faster mode but slightly less smooth
                                    g.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                                    g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                                    g.InterpolationMode = Drawing2D.InterpolationMode.Low
                                    g.CompositingMode = Drawing2D.CompositingMode.SourceOver
                                    ' As in the loop branch, the target is not cleared before the
                                    ' last frame is drawn.
                                    g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed

                                    'Specify where the current sprite section is on the sprite sheet and size to draw
                                    Dim dRect As New Rectangle(0, iCurrentFrame * _GIFReSizeTo.Height, _GIFReSizeTo.Width, _GIFReSizeTo.Height)
                                    Dim sRect As New Rectangle(0, 0, _GIFReSizeTo.Width, _GIFReSizeTo.Height)
                                    'Draw the SpriteSectionInstance of the sprite sheet on the canvas
                                    g.DrawImage(bPNGFramesVertFilmStrip, sRect, dRect, GraphicsUnit.Pixel)


                                    g.Dispose()
                                    g = Nothing

                                End If
                            Catch ex As Exception
                                bError = True

                            End Try
                            If bError = False Then


                                Return True
                            Else

                                _GifState = clsGifAnimator.GifPlayingStates.WaitingForOK
                                bmpRetPNGFrame = Nothing
                                Return False
                            End If

                        End If
                    Else
                        ' Each guard failure below sets WaitingForOK and sets the caller's bitmap
                        ' to Nothing.
                        _GifState = clsGifAnimator.GifPlayingStates.WaitingForOK
                        bmpRetPNGFrame = Nothing
                        Return False
                    End If

                Else
                    _GifState = clsGifAnimator.GifPlayingStates.WaitingForOK
                    bmpRetPNGFrame = Nothing
                    Return False
                End If

            Else
                ' Reached when Ok2Run is False, for example after StopGif or after setting
                ' AutoStart to False.
                _GifState = clsGifAnimator.GifPlayingStates.WaitingForOK
                bmpRetPNGFrame = Nothing
                Return False
            End If
        Else
            ' Reached when no strip exists because LoadGif has not succeeded.
            _GifState = clsGifAnimator.GifPlayingStates.WaitingForOK
            bmpRetPNGFrame = Nothing
            Return False
        End If

    End Function

End Class
