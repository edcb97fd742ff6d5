' Plays an animated PNG one frame per call into a bitmap the caller supplies, and keeps a small
' playing state that callers can poll. GIFPath accepts only existing files with an .apng
' extension. LoadGif loads that file into the APNG object and marks it Loaded. GrabNextFrame then
' copies one frame-sized band from the bPNGFrames strip. Ok2Run, written by AutoStart,
' KeepOpenAtEnd, ReStartGif and StopGif, controls whether frames are produced, and only calls
' passing CalledByucPlayCntrl as True move the frame index. GrabNextFrame_OLD instead builds a new
' bitmap from the APNG's own frames.
Imports System
<Serializable> _
Public Class clsGifAnimator

#Region "Public Enum GifPlayingStates"
    ''' <summary>
    ''' GrabNextFrame sets Playing, EndReached, WaitingForOK and NotInitialized. LoadGif and StopGif
    ''' choose between Loaded and NotInitialized, and RewindGif sets WaitingForOK.
    ''' </summary>
    Public Enum GifPlayingStates As Integer
        NotInitialized = 0
        Playing = 1
        EndReached = 2
        Loaded = 3
        WaitingForOK = 4
    End Enum
#End Region
#Region "Private Variables"


    ''' <summary>
    ''' Zero-based index of the frame the next play-control call draws. Only calls with
    ''' CalledByucPlayCntrl True advance or wrap it, and ReStartGif, RewindGif and StopGif set it
    ''' back to 0.
    ''' </summary>
    Private iCurrentFrame As Integer = 0
    ''' <summary>
    ''' Starts False even though _AutoStart defaults to True, because field initializers do not run
    ''' the AutoStart setter. A new instance therefore yields no frames until AutoStart or
    ''' KeepOpenAtEnd is set True or ReStartGif is called.
    ''' </summary>
    Private Ok2Run As Boolean = False
    ''' <summary>
    ''' Holds the loaded file's embedded frames. NumberOfFrames and both grab methods read their
    ''' frame count from it, and LoadGif disposes and replaces it.
    ''' </summary>
    Private myPNG As New SprinterPublishing.APNG
    ''' <summary>
    ''' Vertical strip of frames, each ResizeGIFTo.Width by ResizeGIFTo.Height, with frame n
    ''' starting at row n times the height. This class only ever disposes and clears it, so it must
    ''' be assigned after LoadGif before GrabNextFrame can draw. XmlIgnore keeps it out of XML
    ''' serialization.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public bPNGFrames As System.Drawing.Bitmap

    Private _GifState As GifPlayingStates = GifPlayingStates.NotInitialized
    Private _BlockChildren As Boolean = False
    Private _AutoStart As Boolean = True
    Private _KeepOpen As Boolean = True
    Private _DataEvent As String = ""
    Private _LoopGif As Boolean = False
#End Region
#Region "Public Properties"
    Private _GifPath As String = ""


    Public ReadOnly Property GifState() As GifPlayingStates
        Get
            Return _GifState  '' for now
        End Get
    End Property
    Public Property BlockChildernUntilFinished As Boolean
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
            _AutoStart = value
            Ok2Run = value
        End Set
    End Property
    Public Property KeepOpenAtEnd As Boolean
        Get
            Return _KeepOpen
        End Get
        Set(ByVal value As Boolean)
            _KeepOpen = value
            ' KeepOpenAtEnd overwrites Ok2Run just as AutoStart does, so whichever of these
            ' setters, ReStartGif or StopGif ran last decides whether frames are produced.
            Ok2Run = value
        End Set
    End Property


    Public ReadOnly Property NumberOfFrames() As Integer
        Get
            If Not (myPNG Is Nothing) Then
                Return myPNG.NumEmbeddedPNG
            End If
            Return 0
        End Get
    End Property
    Public Property DataEventSubscription As String
        Get
            Return _DataEvent
        End Get
        Set(ByVal value As String)
            ' Stored trimmed and lower-cased so DataEventCompare_PlayMe can compare without regard
            ' to case or surrounding spaces. Trim is called directly, so a Nothing value raises
            ' NullReferenceException.
            _DataEvent = value.Trim.ToLower
        End Set
    End Property
    ''' <summary>
    ''' Returns True only when both the given event text and the stored subscription are non-blank
    ''' and equal after trimming and lower-casing. For example, a subscription set to "  Goal " is
    ''' stored as "goal" and matches "GOAL", while a blank subscription matches nothing.
    ''' </summary>
    Public Function DataEventCompare_PlayMe(ByVal sEventDescription As String) As Boolean
        If sEventDescription Is Nothing Then
            Return False
        End If
        If sEventDescription.Trim.ToLower = "" Then
            Return False
        End If
        If _DataEvent Is Nothing Then
            Return False
        End If
        If _DataEvent.Trim.ToLower = "" Then
            Return False
        End If
        If _DataEvent.Trim.ToLower = sEventDescription.Trim.ToLower Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Rewinds and re-enables playback but leaves _GifState as it is; the next GrabNextFrame call
    ''' updates the state.
    ''' </summary>
    Public Sub ReStartGif()
        iCurrentFrame = 0
        Ok2Run = True
    End Sub
    ''' <summary>
    ''' Unlike ReStartGif, this leaves Ok2Run alone, so a stopped animation stays stopped after
    ''' rewinding.
    ''' </summary>
    Public Sub RewindGif()
        iCurrentFrame = 0
        _GifState = GifPlayingStates.WaitingForOK
    End Sub
    ''' <summary>
    ''' Disables playback and rewinds, then reports Loaded only if a path is set and the APNG object
    ''' holds frames. NumberOfFrames returns 0 when myPNG is Nothing, so the non-short-circuit And
    ''' needs no Nothing check.
    ''' </summary>
    Public Sub StopGif()
        Ok2Run = False
        iCurrentFrame = 0
        If _GifPath <> "" And NumberOfFrames > 0 Then
            _GifState = GifPlayingStates.Loaded
        Else
            _GifState = GifPlayingStates.NotInitialized
        End If
    End Sub

    Public Property LoopGif() As Boolean
        Get
            Return _LoopGif
        End Get
        Set(ByVal value As Boolean)
            _LoopGif = value
        End Set
    End Property

    Public Property GIFPath() As String
        Get
            Return _GifPath
        End Get
        Set(ByVal value As String)
            ' A blank value, a file that does not exist, or one whose extension is not .apng in
            ' any letter case is ignored without error and the previous path is kept. Read GIFPath
            ' back to see whether the value took.
            If value.Trim <> "" Then
                If System.IO.File.Exists(value) Then
                    Dim bOk As Boolean
                    Dim myFileInfo As System.IO.FileInfo = Nothing
                    ' bOk works as an error flag here: it turns True only if FileInfo cannot be
                    ' built for the path, which skips the extension check.
                    bOk = False
                    Try
                        myFileInfo = New System.IO.FileInfo(value)
                    Catch ex As Exception
                        bOk = True
                    Finally
                    End Try
                    If bOk = False Then
                        If myFileInfo Is Nothing Then
                            bOk = True
                        End If
                    End If

                    If bOk = False Then
                        If myFileInfo.Extension.Trim.ToLower = ".apng" Then
                            _GifPath = value
                        End If
                    End If

                End If  '' If System.IO.File.Exists(value) Then
            End If  ''If value.Trim <> "" Then
        End Set
    End Property

    Private _GIFReSizeTo As Rectangle
    ''' <summary>
    ''' Size of one frame. It sets both the band read from bPNGFrames and the region drawn at the
    ''' top-left of the target bitmap. LoadGif refuses to load unless width and height are both
    ''' positive.
    ''' </summary>
    Public Property ResizeGIFTo() As System.Drawing.Rectangle
        Get
            Return _GIFReSizeTo
        End Get
        Set(ByVal value As System.Drawing.Rectangle)
            _GIFReSizeTo = value
        End Set
    End Property

    ''' <summary>
    ''' Reloads the APNG file named by GIFPath. Earlier frames and the bPNGFrames strip are disposed
    ''' first. It returns True with Loaded only when loading raised no exception and found at least
    ''' one frame. Every failure sets NotInitialized, clears the path and returns False, so GIFPath
    ''' has to be set again before another try.
    ''' </summary>
    Public Function LoadGif() As Boolean
        Dim myS As Stopwatch = New Stopwatch
        myS.Start()

        If _GifPath.Trim <> "" And _GIFReSizeTo.Width > 0 And _GIFReSizeTo.Height > 0 Then
            Dim bOK As Boolean
            Dim nNumReadFrames As Integer = -1
            Dim bIsErr As Boolean = False
            bOK = False
            ' Reading the old frame count may throw. In that case nNumReadFrames stays -1 and
            ' bIsErr is True, so the old frames are not disposed and the existing object is reused
            ' for Load.
            Try
                nNumReadFrames = myPNG.NumEmbeddedPNG
            Catch ex As Exception
                bIsErr = True
            End Try
            If nNumReadFrames > -1 Or bIsErr = False Then
                If nNumReadFrames > -1 Then
                    For i As Integer = 0 To nNumReadFrames - 1
                        myPNG.Item(i).Dispose()
                    Next
                End If
                myPNG = Nothing
            End If

            ' The strip is released here but not rebuilt.
            If Not (bPNGFrames Is Nothing) Then
                bPNGFrames.Dispose()
                bPNGFrames = Nothing
            End If

            If myPNG Is Nothing Then
                myPNG = New SprinterPublishing.APNG
            End If
            ' bOK is an error flag again: True means Load threw.
            bOK = False
            Try
                myPNG.Load(_GifPath.Trim)
            Catch ex As Exception
                bOK = True
            End Try
            If bOK = False And myPNG.NumEmbeddedPNG > 0 Then
                Dim ii As Integer = myPNG.NumEmbeddedPNG - 1
                If ii > 0 Then
                    If bOK = True Then
                        _GifState = GifPlayingStates.NotInitialized
                        _GifPath = ""
                        Return False
                    End If
                End If
                _GifState = GifPlayingStates.Loaded
                Return True
            End If
            _GifState = GifPlayingStates.NotInitialized
            _GifPath = ""
            Return False
        End If
        ' Reached when the path is blank or ResizeGIFTo has a zero or negative side. For a 0 by
        ' 100 size the path is cleared even if the file itself is valid.
        _GifState = GifPlayingStates.NotInitialized
        _GifPath = ""
        Return False
    End Function

    ''' <summary>
    ''' Draws one frame into the bitmap the caller passes in, which must already exist; parts beyond
    ''' its edges are clipped. Returns True when a frame was drawn. Calls with CalledByucPlayCntrl
    ''' False always draw the last frame and leave iCurrentFrame untouched.
    ''' </summary>
    Public Function GrabNextFrame(ByRef bmpRetPNGFrame As Bitmap, Optional ByVal CalledByucPlayCntrl As Boolean = False) As Boolean
        Dim myS As Stopwatch = New Stopwatch
        myS.Start()
        ' Each of the four guards below sets WaitingForOK, sets the caller's variable to Nothing
        ' and returns False. The bitmap it referred to is not disposed, so the caller needs its
        ' own reference to release it.
        If bPNGFrames Is Nothing Then
            _GifState = GifPlayingStates.WaitingForOK
            bmpRetPNGFrame = Nothing
            Return False
        End If
        If Not Ok2Run Then
            _GifState = GifPlayingStates.WaitingForOK
            bmpRetPNGFrame = Nothing
            Return False
        End If
        If myPNG Is Nothing Then
            _GifState = GifPlayingStates.WaitingForOK
            bmpRetPNGFrame = Nothing
            Return False
        End If
        If myPNG.NumEmbeddedPNG <= 0 Then
            _GifState = GifPlayingStates.WaitingForOK
            bmpRetPNGFrame = Nothing
            Return False
        End If
        ' Callers other than the play control always get the last frame, for example to show a
        ' still image, without moving the play control's frame.
        Dim iDrawFrame As Integer = iCurrentFrame
        If CalledByucPlayCntrl = False Then
            iDrawFrame = myPNG.NumEmbeddedPNG - 1
        End If
        ' Play-control trace for 5 frames: calls with iCurrentFrame 0 to 3 draw that frame here
        ' and advance. The call at 4 takes the Else branch, which draws frame 4 and, with looping,
        ' wraps to 0.
        If iDrawFrame < Me.myPNG.NumEmbeddedPNG - 1 Then
            _GifState = GifPlayingStates.Playing
            Dim bError As Boolean = False
            Dim destinationRect As Rectangle
            Dim bmpgfx As System.Drawing.Graphics
            Try
                ' If the caller passed Nothing, FromImage throws, the Catch sets bError, and the
                ' call ends as NotInitialized returning False.
                bmpgfx = System.Drawing.Graphics.FromImage(bmpRetPNGFrame)
                If Not bmpgfx Is Nothing Then
                    With bmpgfx
                        .CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighSpeed
                        .SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                        .InterpolationMode = Drawing2D.InterpolationMode.Low
                        .CompositingMode = Drawing2D.CompositingMode.SourceOver
                        .PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed

                    End With
                    ' Clearing first matters because SourceOver blends onto existing pixels, so
                    ' transparent areas would otherwise show the previous frame.
                    bmpgfx.Clear(Color.Transparent)
                    ' The source band is frame iCurrentFrame of the strip: with a 200 by 100 frame
                    ' size, frame 3 is read from y = 300 to 399. Source and destination are the
                    ' same size, so nothing is scaled.
                    Dim sourceRect2Draw As New Rectangle(0, iCurrentFrame * Me._GIFReSizeTo.Height, _GIFReSizeTo.Width, _GIFReSizeTo.Height)
                    destinationRect = New Rectangle(0, 0, _GIFReSizeTo.Width, _GIFReSizeTo.Height)
                    bmpgfx.DrawImage(bPNGFrames, destinationRect, sourceRect2Draw, GraphicsUnit.Pixel)
                    destinationRect = Nothing
                    sourceRect2Draw = Nothing
                    bmpgfx.Dispose()
                    bmpgfx = Nothing
                End If
            Catch ex As Exception
                bError = True
            End Try
            If bError = False Then
                If Not bmpRetPNGFrame Is Nothing Then
                    If CalledByucPlayCntrl = True Then
                        ' Only the play control advances, so other callers can grab a frame
                        ' without disturbing playback.
                        iCurrentFrame = iCurrentFrame + 1
                    End If
                    _GifState = GifPlayingStates.Playing
                    Return True
                End If
            End If
            ' Reached when drawing threw. Unlike the guards, this path leaves the caller's
            ' variable unchanged.
            _GifState = GifPlayingStates.NotInitialized
            Return False
        Else  '' If iCurrentFrame < Me.myPNG.NumEmbeddedPNG - 1 Then
            ' With looping on, the last frame is drawn; the play control then wraps to frame 0,
            ' while other callers leave its frame as it was.
            If _LoopGif Then
                ' The last index is drawn before wrapping, so with looping the last frame is shown
                ' once per cycle rather than skipped.
                iDrawFrame = myPNG.NumEmbeddedPNG - 1
                Dim bError As Boolean = False

                Dim bmpgfx As System.Drawing.Graphics
                Dim destinationRect As Rectangle
                Dim sourceRect2Draw As Rectangle
                Try
                    bmpgfx = System.Drawing.Graphics.FromImage(bmpRetPNGFrame)
                    If Not bmpgfx Is Nothing Then
                        With bmpgfx
                            .CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighSpeed
                            .SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                            .InterpolationMode = Drawing2D.InterpolationMode.Low
                            .CompositingMode = Drawing2D.CompositingMode.SourceOver
                            .PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed

                        End With
                        sourceRect2Draw = New Rectangle(0, iDrawFrame * Me._GIFReSizeTo.Height, _GIFReSizeTo.Width, _GIFReSizeTo.Height)
                        destinationRect = New Rectangle(0, 0, _GIFReSizeTo.Width, _GIFReSizeTo.Height)
                        bmpgfx.DrawImage(bPNGFrames, destinationRect, sourceRect2Draw, GraphicsUnit.Pixel)
                        bmpgfx.Dispose()
                        bmpgfx = Nothing
                    End If
                Catch ex As Exception
                    bError = True
                End Try
                ' The wrap to frame 0 happens whether or not drawing succeeded, so the next
                ' play-control call starts over either way.
                If CalledByucPlayCntrl = True Then iCurrentFrame = 0
                If Not bError Then
                    _GifState = GifPlayingStates.Playing
                    Return True
                Else
                    _GifState = GifPlayingStates.WaitingForOK
                    bmpRetPNGFrame = Nothing
                    Return False
                End If
            Else
                ' Without looping, EndReached is set and iCurrentFrame is not moved, so every
                ' later call redraws the last frame and returns True. Neither this branch nor the
                ' looping one clears the target first, so the last frame is blended over whatever
                ' the bitmap already holds.
                _GifState = GifPlayingStates.EndReached
                Dim bError As Boolean = False
                Dim bmpgfx As System.Drawing.Graphics
                Dim destinationRect As Rectangle
                Dim sourceRect2Draw As Rectangle
                Try
                    bmpgfx = System.Drawing.Graphics.FromImage(bmpRetPNGFrame)
                    If Not bmpgfx Is Nothing Then
                        With bmpgfx
                            .CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighSpeed
                            .SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                            .InterpolationMode = Drawing2D.InterpolationMode.Low
                            .CompositingMode = Drawing2D.CompositingMode.SourceOver
                            .PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed

                        End With
                        sourceRect2Draw = New Rectangle(0, iDrawFrame * Me._GIFReSizeTo.Height, _GIFReSizeTo.Width, _GIFReSizeTo.Height)
                        destinationRect = New Rectangle(0, 0, _GIFReSizeTo.Width, _GIFReSizeTo.Height)
                        bmpgfx.DrawImage(bPNGFrames, destinationRect, sourceRect2Draw, GraphicsUnit.Pixel)
                        bmpgfx.Dispose()
                        bmpgfx = Nothing
                    End If
                Catch ex As Exception
                    bError = True
                End Try
                If Not bError Then
                    Return True
                Else

                    _GifState = GifPlayingStates.WaitingForOK
                    bmpRetPNGFrame = Nothing
                    Return False
                End If

            End If
        End If
    End Function

    ''' <summary>
    ''' Older variant that needs no bPNGFrames strip. Each success stores a new Bitmap copied from
    ''' myPNG.ToBitmap in the caller's variable, and the caller then owns it. It also takes a frame
    ''' to jump to and a stop frame to approach in larger steps, and it requires more than one
    ''' embedded frame.
    ''' </summary>
    Public Function GrabNextFrame_OLD(ByRef bmpPNGFrame As Bitmap, Optional ByVal CalledByucPlayCntrl As Boolean = False, Optional ByVal iGrabFrameNumber As Int32 = -1, Optional ByVal iStopAtFrameNumber As Int32 = -1) As Boolean
        ' A requested frame past the end is clamped to NumEmbeddedPNG, one beyond the last index,
        ' which sends a play-control call straight to the end-of-animation branch.
        If iGrabFrameNumber >= 0 Then
            If myPNG.NumEmbeddedPNG > iGrabFrameNumber Then
                iCurrentFrame = iGrabFrameNumber
            Else
                iGrabFrameNumber = myPNG.NumEmbeddedPNG
                iCurrentFrame = iGrabFrameNumber
            End If
        End If
        ' A stop frame beyond the frame count is lowered to the count.
        If iStopAtFrameNumber >= 0 Then
            If myPNG.NumEmbeddedPNG < iStopAtFrameNumber Then
                iStopAtFrameNumber = myPNG.NumEmbeddedPNG
            End If
        End If


        ' Non-play-control callers bypass Ok2Run. A file with a single frame always ends here with
        ' WaitingForOK and False.
        If (Ok2Run = True Or CalledByucPlayCntrl = False) And myPNG.NumEmbeddedPNG > 1 Then
            If CalledByucPlayCntrl = False Then
                ' Unlike GrabNextFrame, this moves iCurrentFrame itself to the last frame.
                iCurrentFrame = myPNG.NumEmbeddedPNG - 1
            End If
            If iCurrentFrame <= Me.myPNG.NumEmbeddedPNG - 1 Then
                _GifState = GifPlayingStates.Playing
                Dim bError As Boolean = False

                Try
                    bmpPNGFrame = New Bitmap(myPNG.ToBitmap(iCurrentFrame))
                Catch ex As Exception
                    bError = True
                End Try
                If Not bError Then
                    If Not bmpPNGFrame Is Nothing Then

                        If CalledByucPlayCntrl = True Then

                            ' The step shrinks as the stop frame nears: a gap of 100 or more moves
                            ' 20 frames, 75 to 99 moves 15, 50 to 74 moves 10, 25 to 49 moves 5,
                            ' and anything less moves 1. From frame 10 toward stop 130, in a file
                            ' of at least 131 frames, the index goes 10, 30, 50, 65, 75, 85, 90.
                            If iStopAtFrameNumber >= 0 Then
                                If iCurrentFrame < iStopAtFrameNumber Then
                                    If iStopAtFrameNumber - iCurrentFrame >= 100 Then
                                        iCurrentFrame = iCurrentFrame + 20
                                    ElseIf iStopAtFrameNumber - iCurrentFrame >= 75 And iStopAtFrameNumber - iCurrentFrame < 100 Then
                                        iCurrentFrame = iCurrentFrame + 15
                                    ElseIf iStopAtFrameNumber - iCurrentFrame >= 50 And iStopAtFrameNumber - iCurrentFrame < 75 Then
                                        iCurrentFrame = iCurrentFrame + 10
                                    ElseIf iStopAtFrameNumber - iCurrentFrame >= 25 And iStopAtFrameNumber - iCurrentFrame < 50 Then
                                        iCurrentFrame = iCurrentFrame + 5
                                    Else
                                        iCurrentFrame = iCurrentFrame + 1
                                    End If

                                    ' A large step may overshoot the last frame, so the index is
                                    ' pulled back to the last index.
                                    If iCurrentFrame >= myPNG.NumEmbeddedPNG Then
                                        iCurrentFrame = myPNG.NumEmbeddedPNG - 1
                                    End If
                                Else
                                    ' Once the index reaches the stop frame it is held there.
                                    If iCurrentFrame >= iStopAtFrameNumber Then
                                        iCurrentFrame = iStopAtFrameNumber
                                    End If

                                End If
                            Else
                                ' Without a stop frame the index moves one frame per call.
                                iCurrentFrame = iCurrentFrame + 1
                            End If

                        End If
                        bError = False
                        Try
                        Catch ex As Exception
                        End Try
                        _GifState = GifPlayingStates.Playing

                        Return True
                    End If  '  If Not bmpPNGFrame Is Nothing Then
                End If ''If Not bError Then
                _GifState = GifPlayingStates.NotInitialized
                Return False
            Else  '' If iCurrentFrame <= Me.myPNG.NumEmbeddedPNG - 1 Then
                ' With looping, the play control restarts at frame 0 and returns that frame in the
                ' same call, while other callers get the last frame.
                If Me._LoopGif = True Then
                    If CalledByucPlayCntrl = False Then
                        iCurrentFrame = myPNG.NumEmbeddedPNG - 1
                    Else
                        iCurrentFrame = 0
                    End If
                    Dim bError As Boolean = False
                    Try
                        bmpPNGFrame = New Bitmap(myPNG.ToBitmap(iCurrentFrame))
                    Catch ex As Exception
                        bError = True
                    End Try
                    If Not bError Then
                        _GifState = GifPlayingStates.Playing
                        Return True
                    Else
                        _GifState = GifPlayingStates.WaitingForOK
                        bmpPNGFrame = Nothing
                        Return False
                    End If

                Else
                    ' Without looping, every call past the end returns a fresh copy of the last
                    ' frame with EndReached.
                    _GifState = GifPlayingStates.EndReached
                    bmpPNGFrame = New Bitmap(myPNG.ToBitmap(myPNG.NumEmbeddedPNG - 1))
                    Return True
                End If

            End If
        Else
            _GifState = GifPlayingStates.WaitingForOK
            bmpPNGFrame = Nothing
            Return False
        End If

    End Function

#End Region

End Class
