' Describes one element of a graphics overlay (text, image, live-window placeholder, background
' layer, headshot or animated frame strip) and renders it onto a Graphics supplied by the caller.
' Most property setters compare the new value with the stored one and raise IsDirty on a change.
' GraphicObj_GoDraw reads that flag, together with the cached TextBMP and ScaledBMP bitmaps, to
' decide whether a player render can reuse its last output. Each draw first pulls live text for
' data-driven types, then evaluates the attached clsGfxRules, which may hide the element, then
' dispatches on GraphicObjType to a type-specific drawer, and finally adds editor-only alignment
' marks. Editor renders (uc_playerCntrl_Calling False) apply zoom and show placeholders, while
' player renders in most drawers subtract the overlay origin from the element's position.
Imports System.Drawing
Imports System.Drawing.Graphics
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports MySql.Data.MySqlClient

''' <summary>
''' When the element is read back by XmlSerializer, which the XmlIgnore marks serve, public
''' properties are assigned through their setters, so setter logic runs on load.
''' PNG_Sequence_Directory is re-checked against the disk, GraphicObjType maps DynamicObj to RTD1,
''' and GraphicObjFont rebuilds the drawing font. The bitmaps and last-render snapshot fields are
''' runtime caches only.
''' </summary>
<Serializable()>
Public Class clsGFXElement_OPT1

    'Default logic to set true
    <Xml.Serialization.XmlIgnore()> Public Property IsDirty As Boolean = True
    ''' <summary>
    ''' Rendered text, sized to the element rectangle plus 3 pixels on each side.
    ''' GraphicObj_GoDraw_Text rebuilds it and DrawCachedText copies it out. It stays Nothing until
    ''' the first successful text render and is cleared again when a render attempt throws.
    ''' </summary>
    <XmlIgnore()> Public TextBMP As Bitmap
    ''' <summary>
    ''' The _last fields hold the inputs of the last successful TextBMP render.
    ''' GraphicObj_GoDraw_Text compares them with the current properties to decide whether the
    ''' bitmap must be rebuilt.
    ''' </summary>
    <XmlIgnore()> Dim _lastDrawnText As String = ""
    <XmlIgnore()> Dim _lastTextColor As Integer = 0
    <XmlIgnore()> Dim _lastTextColor2 As Integer = 0
    <XmlIgnore()> Dim _lastStrokeColor As Integer = 0
    <XmlIgnore()> Dim _lastFont As Font = Nothing
    <XmlIgnore()> Dim _lastRectangle As Rectangle
    <XmlIgnore()> Dim _lastShowDropShadow As Boolean = False
    <XmlIgnore()> Dim _lastUseAntiAlias As Boolean = True
    <XmlIgnore()> Dim _lastTextAlign As Alignment
    ''' <summary>
    ''' Path that ScaledBMP was built from. Resetting it to an empty string makes the next
    ''' CreateScaledBitmap call miss its cache and reload the file, which is how a media path change
    ''' invalidates the scaled copy.
    ''' </summary>
    <XmlIgnore()> Dim _lastMediaPath As String = ""

    Private _myRule As New clsGfxRules
    ''' <summary>
    ''' The setter marks the element dirty on every assignment, even of the same object, because the
    ''' rule's inner values are not compared here. The rule's Param_Operator switches behaviour
    ''' elsewhere in this class: a value containing CALC_ replaces the text, IS_AN_IMAGE_FILE
    ''' resolves the image by name, and SHOW_FRAME_NUMBER selects an animation frame.
    ''' </summary>
    Public Property Rule() As clsGfxRules
        Set(ByVal value As clsGfxRules)
            _myRule = value
            IsDirty = True
        End Set

        Get
            Return _myRule

        End Get
    End Property
    ''' <summary>
    ''' The names at indexes 0 to 3 line up with the SystemDateTimeSelection cases in
    ''' myGFXObjTyp_ReturnTextValue. Selection 4, which uses the default date-time text, has no
    ''' entry here.
    ''' </summary>
    Private mySystemDateTimeFormats() As String = New String() {"System.ShortTime", "System.LongTime", "System.ShortDate", "System.LongDate"}
    Public ReadOnly Property SystemDateTimeFormats() As String()
        Get
            Return mySystemDateTimeFormats
        End Get
    End Property

    Private myParentCanvas As Rectangle
    ''' <summary>
    ''' Only the width is read in this class: above 2000 pixels the editor's resize handles grow
    ''' from 10 to 20 pixels. Equals compares both position and size, so a move alone also marks the
    ''' element dirty.
    ''' </summary>
    Public Property ParentCanvasRectangle() As Rectangle
        Set(ByVal value As Rectangle)
            If myParentCanvas.Equals(value) <> True Then
                myParentCanvas = value
                IsDirty = True
            End If

        End Set

        Get
            Return myParentCanvas
        End Get
    End Property

    ''' <summary>
    ''' Values are assigned straight to StringFormat.Alignment when drawing text, so 0, 1 and 2 act
    ''' as StringAlignment Near, Center and Far. The numbers must stay in that order.
    ''' </summary>
    Public Enum Alignment As Integer
        AlignLeft = 0
        AlignCenter = 1
        AignRight = 2
    End Enum

    ''' <summary>
    ''' A stored element carries these numbers, not the names, so existing values must not be
    ''' renumbered. DynamicObj is not kept: the GraphicObjType setter turns it into RTD1 and leaves
    ''' the rest to the rule.
    ''' </summary>
    Public Enum ObjTypes As Integer
        TextObj = 1
        ImageObj = 2
        MovieObj = 3
        RTD1 = 4
        StatCrewObj = 5
        AudioClip = 6
        PNG_Sequence = 7
        WebVariable = 8
        DynamicImg = 9
        LiveWindow = 10
        PieChart = 11
        StatCrew_Headshot_Home = 12
        StatCrew_Headshot_Guest = 13
        SystemDateTime = 14
        RTD2 = 15
        BG_VideoLayer = 16
        Animated_GIF = 17
        StatCrewObj2 = 18
        RTD3 = 19
        RTD4 = 20
        DynamicObj = 100
    End Enum

    Private myTxtAlign As Alignment
    Public Property TextAlignment() As Alignment
        Set(ByVal value As Alignment)
            If Not myTxtAlign = value Then
                myTxtAlign = value
                IsDirty = True
            End If

        End Set

        Get
            Return myTxtAlign
        End Get
    End Property


    Private myShowDropShadow As Boolean
    Public Property ShowDropShadow() As Boolean
        Set(ByVal value As Boolean)
            If myShowDropShadow <> value Then
                myShowDropShadow = value

                IsDirty = True
            End If

        End Set

        Get
            Return myShowDropShadow
        End Get
    End Property

    Private myUseAntiAlias As Boolean = True
    ''' <summary>
    ''' Switches the text bitmap's smoothing between AntiAlias and None. It defaults to True, the
    ''' same as _lastUseAntiAlias, so a fresh element does not count as changed on this input.
    ''' </summary>
    Public Property ShowAntiAlias() As Boolean
        Set(ByVal value As Boolean)
            If myUseAntiAlias <> value Then
                myUseAntiAlias = value

                IsDirty = True
            End If

        End Set

        Get
            Return myUseAntiAlias
        End Get
    End Property

    Private myWordWrap As Boolean = True
    ''' <summary>
    ''' With wrapping off, GraphicObj_GoDraw_Text shrinks the font in 2-point steps until the text
    ''' fits the rectangle width. With it on, the text is laid out inside the rectangle at the
    ''' font's own size.
    ''' </summary>
    Public Property UseWordWrap() As Boolean
        Set(ByVal value As Boolean)
            If myWordWrap <> value Then
                myWordWrap = value

                IsDirty = True
            End If

        End Set

        Get
            Return myWordWrap
        End Get
    End Property

    Private myDrawBoundingRec As Boolean
    ''' <summary>
    ''' Editor only: controls the dashed outline and the six resize handles drawn by
    ''' GraphicObj_GoDraw_AlignmentPoints.
    ''' </summary>
    Public Property DrawBoundingRectangle() As Boolean
        Set(ByVal value As Boolean)
            If myDrawBoundingRec <> value Then
                myDrawBoundingRec = value

                IsDirty = True
            End If

        End Set

        Get
            Return myDrawBoundingRec
        End Get
    End Property

    Private myForceUpperCase As Boolean = False
    ''' <summary>
    ''' Applied in myGFXObjTyp_ReturnTextValue after the data lookup and the rule calculation, so
    ''' fetched and calculated values are upper-cased too.
    ''' </summary>
    Public Property ForceUpperCase() As Boolean
        Set(ByVal value As Boolean)
            If myForceUpperCase <> value Then
                myForceUpperCase = value

                IsDirty = True
            End If

        End Set

        Get
            Return myForceUpperCase
        End Get
    End Property

    Private myName As String = ""
    Public Property GraphicObjName() As String
        Set(ByVal value As String)
            If myName <> value Then
                myName = value

                IsDirty = True
            End If

        End Set

        Get
            Return myName
        End Get
    End Property

    Private myParentSize As Size
    ''' <summary>
    ''' Used by the live-window and background-layer drawers when the element rectangle has no
    ''' height. The image is then stretched to this size and the rectangle adopts it.
    ''' </summary>
    Public Property GraphicObjParentSize() As Size
        Set(ByVal value As Size)
            If myParentSize.Equals(value) <> True Then
                myParentSize = value

                IsDirty = True
            End If
        End Set

        Get
            Return myParentSize
        End Get
    End Property

    Private myGFXObjTyp As ObjTypes

    Private bLiveSupported As Boolean = False
    ''' <summary>
    ''' GraphicObj_GoDraw_LiveWindow draws nothing unless this is True.
    ''' </summary>
    Public Property SupportsLiveVideo() As Boolean
        Set(ByVal value As Boolean)
            If bLiveSupported <> value Then
                bLiveSupported = value

                IsDirty = True
            End If

        End Set

        Get
            Return bLiveSupported
        End Get
    End Property

    Private bBGResizeSupported As Boolean = False
    Public Property SupportsBGVideoResize() As Boolean
        Set(ByVal value As Boolean)
            If bBGResizeSupported <> value Then
                bBGResizeSupported = value

                IsDirty = True
            End If

        End Set

        Get
            Return bBGResizeSupported
        End Get
    End Property

    Public Property GraphicObjType() As ObjTypes
        Set(ByVal value As ObjTypes)
            If value = ObjTypes.DynamicObj Then value = ObjTypes.RTD1 ' <- not a solid type, the rules determine the type of object 
            If myGFXObjTyp <> value Then
                myGFXObjTyp = value
                IsDirty = True
            End If

        End Set

        Get
            Return myGFXObjTyp

        End Get
    End Property

    ''' <summary>
    ''' The default font equals clsFont's defaults (Times New Roman, 14, Regular). The lazily built
    ''' GraphicObjFont description and a freshly created clsFont therefore describe the same font.
    ''' </summary>
    Public Sub New()

        'declare my default font
        myFont = New Font("Times New Roman", 14, FontStyle.Regular)

    End Sub


    ''' <summary>
    ''' Rebuilds the GDI+ font from a serialisable clsFont description. The guard skips empty family
    ''' names, sizes of zero or less and negative style values. Any exception from the Font
    ''' constructor is swallowed, which leaves the previous font in place and IsDirty unchanged.
    ''' </summary>
    Private Sub UpdateMyFont(ByVal clsFnt As clsFont)

        If clsFnt.FontFamilyName <> "" And clsFnt.FontSize > 0 And clsFnt.FontStyle > -1 Then
            Try
                Dim fFamilyName As String = clsFnt.FontFamilyName
                Dim fSize As Single = clsFnt.FontSize
                Dim fStyle As FontStyle = clsFnt.FontStyle
                If Not myFont Is Nothing Then
                    ' A new Font, and with it a redraw, is made only when family, size or style
                    ' differ. For example, assigning 14-point Arial over 14-point Arial keeps the
                    ' existing object.
                    If myFont.Name <> fFamilyName OrElse myFont.Size <> fSize OrElse myFont.Style <> fStyle Then
                        myFont = New Font(fFamilyName, fSize, fStyle)
                        IsDirty = True
                    End If
                Else
                    myFont = New Font(fFamilyName, fSize, fStyle)
                    IsDirty = True
                End If
                fFamilyName = Nothing
                fSize = Nothing
                fStyle = Nothing

            Catch ex As Exception

            End Try

        End If

    End Sub
    Private myclsFont As clsFont
    Private myFont As Font
    ''' <summary>
    ''' The setter keeps the clsFont as given even when UpdateMyFont rejects it. The getter can then
    ''' report values that differ from the font actually used for drawing.
    ''' </summary>
    Public Property GraphicObjFont() As clsFont
        Set(ByVal value As clsFont)
            myclsFont = value

            UpdateMyFont(myclsFont)

        End Set
        Get
            ' When no description was ever assigned, one is built from the live font and cached,
            ' so later reads return that same object.
            If myclsFont Is Nothing Then
                myclsFont = New clsFont
                myclsFont.FontFamilyName = myFont.FontFamily.Name.ToString
                myclsFont.FontSize = myFont.Size
                ' Style is stored as the integer of the FontStyle flags; for example, Bold Or
                ' Italic gives 3.
                myclsFont.FontStyle = myFont.Style

                Return myclsFont
            Else
                Return myclsFont
            End If


        End Get
    End Property

    Private myText As String = ""
    ''' <summary>
    ''' For TextObj this is the literal text. For data-driven types, GraphicObj_GoDraw writes each
    ''' fetched value into the backing field without going through this setter, so the stored text
    ''' follows the last value drawn.
    ''' </summary>
    Public Property GraphicObjText() As String
        Set(ByVal value As String)
            If myText <> value Then
                myText = value

                IsDirty = True
            End If

        End Set
        Get
            Return myText
        End Get
    End Property

    Public Sub GraphicObj_Select()
    End Sub

    Private myMediaPath As String = ""
    ''' <summary>
    ''' A new path also clears _lastMediaPath, so the cached scaled image is rebuilt on the next
    ''' draw even if its size is unchanged.
    ''' </summary>
    Public Property GraphicObjMediaPath() As String
        Set(ByVal value As String)
            If myMediaPath <> value Then
                myMediaPath = value
                _lastMediaPath = ""
                IsDirty = True
            End If

        End Set
        Get
            Return myMediaPath
        End Get
    End Property

    Private myLocation As Point
    ''' <summary>
    ''' Moves the element's rectangle along with it, keeping the two positions in step. The
    ''' GraphicObjRectangle setter, by contrast, does not update this location.
    ''' </summary>
    Public Property GraphicObjLocation() As Point
        Set(ByVal value As Point)
            If myLocation.Equals(value) <> True Then
                myLocation = value
                myRectangle.Location = value
                IsDirty = True
            End If

        End Set
        Get
            Return myLocation
        End Get
    End Property

    Private myRectangle As Rectangle
    ''' <summary>
    ''' Width and height set the text bitmap size and the image scaling. A rectangle with zero
    ''' height makes the image, headshot, live and background drawers adopt a size of their own on
    ''' the next draw.
    ''' </summary>
    Public Property GraphicObjRectangle() As Rectangle
        Set(ByVal value As Rectangle)
            If myRectangle.Equals(value) <> True Then
                myRectangle = value

                IsDirty = True


            End If
        End Set
        Get
            Return myRectangle
        End Get
    End Property


    Private myTextColor As Integer
    ''' <summary>
    ''' Stored as a packed ARGB integer and turned back with Color.FromArgb(Integer), so the alpha
    ''' byte counts: 0 is fully transparent black.
    ''' </summary>
    Public Property GraphicObjTextColor() As Integer
        Set(ByVal value As Integer)
            If myTextColor <> value Then
                myTextColor = value

                IsDirty = True
            End If
        End Set
        Get
            Return myTextColor
        End Get
    End Property

    Private myTextColor2 As Integer
    ''' <summary>
    ''' Second stop of the vertical text gradient. Zero means no gradient, and both stops then use
    ''' GraphicObjTextColor, so transparent black cannot be picked as a second colour.
    ''' </summary>
    Public Property GraphicObjTextColor2() As Integer
        Set(ByVal value As Integer)
            If myTextColor2 <> value Then
                myTextColor2 = value

                IsDirty = True
            End If
        End Set
        Get
            Return myTextColor2
        End Get
    End Property


    Private myStrokeColor As Integer
    ''' <summary>
    ''' Outline colour, also packed ARGB. The pen that traces every glyph edge uses it, so 0 gives
    ''' an invisible outline.
    ''' </summary>
    Public Property GraphicObjTextStrokeColor() As Integer
        Set(ByVal value As Integer)
            If myStrokeColor <> value Then
                myStrokeColor = value

                IsDirty = True
            End If
        End Set
        Get
            Return myStrokeColor
        End Get
    End Property

    Private myDyn_Desc As String
    Public Property DynamicSRCDesc() As String
        Set(ByVal value As String)
            If myDyn_Desc <> value Then
                myDyn_Desc = value

                IsDirty = True
            End If
        End Set

        Get
            Return myDyn_Desc

        End Get
    End Property

    Private myDyn_DF As Integer
    ''' <summary>
    ''' Index into the StatCrew value list or the external console field array for the data-driven
    ''' types. An index at or beyond the length of the source gives empty text rather than an error.
    ''' </summary>
    Public Property DynamicSRCDataField() As Integer
        Set(ByVal value As Integer)
            If myDyn_DF <> value Then
                myDyn_DF = value

                IsDirty = True
            End If
        End Set

        Get
            Return myDyn_DF

        End Get
    End Property

    Private myDyn_DA As Integer
    Public Property DynamicSRCAttrib() As Integer
        Set(ByVal value As Integer)
            If myDyn_DA <> value Then
                myDyn_DA = value

                IsDirty = True
            End If
        End Set

        Get
            Return myDyn_DA

        End Get
    End Property


    Public sStatCrewPlayerNumber As String = ""
    Private myPNGDir As String
    <XmlIgnore()> Public PNGs() As System.IO.FileInfo
    Private PNG_Pointer As Integer
    ''' <summary>
    ''' The value is taken as a sample file path and accepted only when BuildPNGArray finds PNG
    ''' files beside it. Otherwise the old value stays and nothing is reported.
    ''' </summary>
    Public Property PNG_Sequence_Directory As String
        Get
            Return myPNGDir
        End Get
        Set(value As String)
            If myPNGDir <> value Then
                If BuildPNGArray(value) Then
                    myPNGDir = value
                    IsDirty = True
                End If

            End If

        End Set
    End Property
    ''' <summary>
    ''' Checks that the folder holding SamplePNGPath contains at least one .png file. It returns
    ''' False for an empty path, a path FileInfo rejects, an unreadable folder or a folder with no
    ''' matches. The list of files it finds is not stored.
    ''' </summary>
    Private Function BuildPNGArray(ByVal SamplePNGPath As String) As Boolean
        If SamplePNGPath <> "" Then
            Dim myFile As System.IO.FileInfo = Nothing
            Dim myPNGs() As System.IO.FileInfo
            Try
                myFile = New System.IO.FileInfo(SamplePNGPath)
            Catch ex As Exception
                myFile = Nothing
            End Try

            If myFile Is Nothing Then Return False
            myPNGs = Nothing
            Try
                myPNGs = myFile.Directory.GetFiles("*.png")
            Catch ex As Exception
                myPNGs = Nothing
            End Try
            If myPNGs Is Nothing Then Return False
            If myPNGs.Length <= 0 Then Return False
            'SEEMS GOOD
            Return True
        Else

            Return False
        End If
    End Function
    Private myPNGLoop As Boolean
    Public Property PNG_Loop As Boolean
        Get
            Return myPNGLoop
        End Get
        Set(value As Boolean)
            If myPNGLoop <> value Then
                myPNGLoop = value
                IsDirty = True
            End If

        End Set
    End Property

    Private myWebVBLNumber As Integer = -1
    ''' <summary>
    ''' -1 is the unset value. It is passed to GetVBL as is, and a Nothing result gives empty text.
    ''' </summary>
    Public Property WebVariableNumber As Integer
        Get
            Return myWebVBLNumber
        End Get
        Set(value As Integer)
            If myWebVBLNumber <> value Then
                myWebVBLNumber = value
                IsDirty = True
            End If

        End Set
    End Property

    Private mySystemDateTimeSelection As Integer = -1
    ''' <summary>
    ''' -1 is the unset value. Values 0 to 3 pick the culture's short time, long time, short date
    ''' and long date patterns, and 4 picks the default date-time text. Any other value leaves the
    ''' text untouched.
    ''' </summary>
    Public Property SystemDateTimeSelection As Integer
        Get
            Return mySystemDateTimeSelection
        End Get
        Set(value As Integer)
            If mySystemDateTimeSelection <> value Then
                mySystemDateTimeSelection = value
                IsDirty = True
            End If

        End Set
    End Property

    Private myAudioClip As String
    Public Property AudioClip As String
        Get
            Return myAudioClip
        End Get
        Set(value As String)
            If myAudioClip <> value Then
                myAudioClip = value
                IsDirty = True
            End If
        End Set
    End Property

    '********* Statistic Pie Chart **************
    Public PieSlice(9) As clsPieChart.Slice ' Returns the list of slices. 


    ''' <summary>
    ''' -1 marks the base time as not yet set; see BaseTimeTicks.
    ''' </summary>
    Private myBaseTime As Long = -1
    Private myTimeLineDelay_ticks As Long = 0

    ''' <summary>
    ''' Write-once: the first assignment sticks, and later ones are ignored while the stored value
    ''' is not -1. Assigning -1 itself keeps it open for the next write. Setting it does not mark
    ''' the element dirty.
    ''' </summary>
    Public Property BaseTimeTicks As Long
        Get
            Return myBaseTime
        End Get
        Set(value As Long)
            If myBaseTime = -1 Then myBaseTime = value
        End Set
    End Property

    ''' <summary>
    ''' Stored multiplied by 1,000,000 and divided back on read: 250 ms is held as 250,000,000 and
    ''' read as 250. Every stored value is a whole multiple of 1,000,000, so the CLng division
    ''' returns the input exactly. Inputs above about 9.2 trillion ms overflow Long in the
    ''' multiplication.
    ''' </summary>
    Public Property TimeLine_AppearDelay_ms() As Long
        Set(ByVal value_ms As Long)
            Dim TMP_ticks As Long = value_ms * 1000000
            If myTimeLineDelay_ticks <> TMP_ticks Then
                myTimeLineDelay_ticks = TMP_ticks
                IsDirty = True
            End If

        End Set

        Get
            Return CLng(myTimeLineDelay_ticks / 1000000)
        End Get
    End Property


    '******** ANIMATED GIFS **************************************
    Private myGifAnimator As New clsGifAnimator
    ''' <summary>
    ''' Marks the element dirty on every assignment. GraphicObj_GoDraw_APNG reads the animator's
    ''' vertical PNG film strip, frame count and frame size.
    ''' </summary>
    Public Property Gif_Animatior() As clsGifAnimator
        Set(ByVal value As clsGifAnimator)
            myGifAnimator = value
            IsDirty = True
        End Set

        Get
            Return myGifAnimator
        End Get
    End Property

    'Create A SCALED IMAGE ONCE....AND REUSE IT
    '**************
    <XmlIgnore()> Public ScaledBMP As Bitmap
    ''' <summary>
    ''' Builds ScaledBMP, a 32-bit ARGB copy of the image file stretched to the requested size, and
    ''' records the source path. It returns True at once, without touching the file, when the same
    ''' path was last used at the same size and the element is clean. Any failure returns False, and
    ''' ScaledBMP may then be Nothing or a blank bitmap of the new size. On success it clears
    ''' IsDirty for the whole element.
    ''' </summary>
    Public Function CreateScaledBitmap(ByVal sImgSrc As String, ByVal iDesiredWidth As Integer, ByVal iDesiredHeight As Integer) As Boolean
        ' A dirty element always rebuilds, even when path and size match, because IsDirty is
        ' shared by every property and cannot tell what changed.
        If _lastMediaPath = sImgSrc AndAlso Not ScaledBMP Is Nothing Then
            If ScaledBMP.Width = iDesiredWidth AndAlso ScaledBMP.Height = iDesiredHeight Then
                If Not IsDirty Then Return True
            End If
        End If

        If Not glob_FileExists(sImgSrc) Then Return False
        ' A missing file or a zero or negative size is rejected before the old bitmap is released,
        ' so such a call leaves the previous ScaledBMP untouched.
        If sImgSrc Is Nothing Or iDesiredWidth <= 0 Or iDesiredHeight <= 0 Then Return False

        If Not ScaledBMP Is Nothing Then
            ScaledBMP.Dispose()
        End If

        Try
            ScaledBMP = New Bitmap(iDesiredWidth, iDesiredHeight, Imaging.PixelFormat.Format32bppArgb)
        Catch ex As Exception
            ScaledBMP = Nothing
        End Try

        If ScaledBMP Is Nothing Then Return False

        Dim gfx As Graphics = Nothing
        Try
            gfx = Graphics.FromImage(ScaledBMP)
        Catch ex As Exception
            gfx = Nothing
        End Try

        If gfx Is Nothing Then Return False

        If Not gfx Is Nothing Then
            ' These speed-oriented settings, including low-quality interpolation, favour render
            ' time over resampling quality.
            gfx.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
            gfx.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
            gfx.InterpolationMode = Drawing2D.InterpolationMode.Low
            gfx.CompositingMode = Drawing2D.CompositingMode.SourceOver
            gfx.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed


            Dim myImg As Image = SafeImageFromFile(sImgSrc)
            If Not myImg Is Nothing Then
                Dim SrcRect As New Rectangle(0, 0, myImg.Width, myImg.Height)
                Dim DestRect As New Rectangle(0, 0, iDesiredWidth, iDesiredHeight)
                Dim bError As Boolean
                Try
                    ' Stretches the whole source onto the whole target and ignores aspect ratio.
                    ' An 800x600 file requested at 200x100 is scaled to a quarter horizontally and
                    ' a sixth vertically.
                    gfx.DrawImage(myImg, DestRect, SrcRect, GraphicsUnit.Pixel)
                    gfx.Dispose()
                    gfx = Nothing

                    myImg.Dispose()
                    myImg = Nothing
                Catch ex As Exception
                    bError = True
                    If Not gfx Is Nothing Then gfx.Dispose()
                    gfx = Nothing
                End Try

                ' Only a completed draw records the path and clears IsDirty, which is what allows
                ' the next call to take the cache hit.
                If bError = False Then
                    _lastMediaPath = sImgSrc
                    IsDirty = False

                    Return True

                Else
                    'ERROR
                    Return False

                End If

            End If


        End If


        If Not gfx Is Nothing Then gfx.Dispose()
        Return False
    End Function
    ''' <summary>
    ''' Copies the cached text bitmap without scaling. For the player, the position is the rectangle
    ''' location minus the overlay origin. In the editor it is shifted 3 pixels up and left, which
    ''' undoes the 3-pixel margin the text was drawn with inside TextBMP.
    ''' </summary>
    Private Sub DrawCachedText(ByRef refGFX As Graphics, ByVal uc_playerCntrl_Calling As Boolean, ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer)
        If Not TextBMP Is Nothing Then
            If uc_playerCntrl_Calling = True Then
                Dim myDestPoint As New Point(myRectangle.Location.X - OverlayLocationX, myRectangle.Location.Y - OverlayLocationY)
                refGFX.DrawImageUnscaled(TextBMP, myDestPoint.X, myDestPoint.Y)
            Else
                ' Example: a rectangle at (100,50) places the bitmap at (97,47), so text drawn at
                ' (3,3) inside it lands on (100,50).
                refGFX.DrawImageUnscaled(TextBMP, myRectangle.X - 3, myRectangle.Y - 3)


            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies ScaledBMP at its own size. The player subtracts the overlay origin, while the editor
    ''' uses the rectangle location directly.
    ''' </summary>
    Private Sub DrawCachedImage(ByRef refGFX As Graphics, ByVal uc_playerCntrl_Calling As Boolean, ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer)
        If Not ScaledBMP Is Nothing Then
            If uc_playerCntrl_Calling = True Then
                Dim myDestPoint As New Point(myRectangle.Location.X - OverlayLocationX, myRectangle.Location.Y - OverlayLocationY)
                refGFX.DrawImageUnscaled(ScaledBMP, myDestPoint.X, myDestPoint.Y)
            Else
                refGFX.DrawImageUnscaled(ScaledBMP, myRectangle.X, myRectangle.Y)
            End If
        End If
    End Sub

    Public Event ControlExternalScaler(ByVal LiveWindow As Rectangle)

    ''' <summary>
    ''' Replaces myText with the current value for data-driven element types, then applies the rule
    ''' calculation, upper-casing and &lt;br&gt; line breaks. Each source follows the same pattern:
    ''' a missing source list gives Error, and an index outside the list or a lookup exception gives
    ''' empty text. Types without a branch here, such as TextObj, keep the text passed in and only
    ''' get the later transforms.
    ''' </summary>
    Private Sub myGFXObjTyp_ReturnTextValue(ByVal myGFXObjTyp As clsGFXElement.ObjTypes, ByRef myText As String)
        If myGFXObjTyp = clsGFXElement.ObjTypes.StatCrewObj Then
            If frmUI.UcStatCrew1.StatCrew_Data_Field_Values Is Nothing Then
                myText = "Error"
            Else
                ' Count must exceed the index, so a list of 5 values serves indexes 0 to 4, and
                ' index 5 gives empty text.
                If frmUI.UcStatCrew1.StatCrew_Data_Field_Values.Count > Me.DynamicSRCDataField Then
                    Try
                        myText = frmUI.UcStatCrew1.StatCrew_Data_Field_Values.Item(Me.DynamicSRCDataField).ToString
                    Catch ex As Exception
                        myText = ""
                    End Try
                Else
                    myText = ""
                End If

            End If

        End If
        '************************* SECOND STATCREW OBJECT **********************
        If myGFXObjTyp = clsGFXElement.ObjTypes.StatCrewObj2 Then
            If frmUI.UcStatCrew2.StatCrew_Data_Field_Values Is Nothing Then
                myText = "Error"
            Else
                If frmUI.UcStatCrew2.StatCrew_Data_Field_Values.Count > Me.DynamicSRCDataField Then
                    Try
                        myText = frmUI.UcStatCrew2.StatCrew_Data_Field_Values.Item(Me.DynamicSRCDataField).ToString
                    Catch ex As Exception
                        myText = ""
                    End Try
                Else
                    myText = ""
                End If

            End If

        End If


        If myGFXObjTyp = clsGFXElement.ObjTypes.WebVariable Then
            Dim WbVBL As New clsWebVBLs.classVBL
            ' GetVBL is called on a fresh instance and its result replaces that instance; a
            ' Nothing result gives empty text.
            WbVBL = WbVBL.GetVBL(Me.WebVariableNumber)
            'Is the variable hidden
            If WbVBL Is Nothing Then
                myText = ""
            Else
                myText = WbVBL.VBLValue
                WbVBL = Nothing
            End If

        End If
        If myGFXObjTyp = clsGFXElement.ObjTypes.RTD1 Then   'TEXT TRANSFORMS OPT = 1
            ' The four RTD branches work the same way, each on its own external data control, and
            ' a Nothing entry in the field array becomes empty text.
            If frmUI.UcExternalData1.GetConsoleDataFields Is Nothing Then
                myText = "Error"
            Else
                If frmUI.UcExternalData1.GetConsoleDataFields.Length > Me.DynamicSRCDataField Then
                    Try
                        myText = frmUI.UcExternalData1.GetConsoleDataFields(Me.DynamicSRCDataField)
                        If myText Is Nothing Then
                            myText = ""
                        End If
                    Catch ex As Exception
                        myText = ""
                    End Try
                Else
                    myText = ""
                End If

            End If

        End If
        If myGFXObjTyp = clsGFXElement.ObjTypes.RTD2 Then   'TEXT TRANSFORMS OPT = 1
            If frmUI.UcExternalData2.GetConsoleDataFields Is Nothing Then
                myText = "Error"
            Else
                If frmUI.UcExternalData2.GetConsoleDataFields.Length > Me.DynamicSRCDataField Then
                    Try
                        myText = frmUI.UcExternalData2.GetConsoleDataFields(Me.DynamicSRCDataField)
                        If myText Is Nothing Then
                            myText = ""
                        End If
                    Catch ex As Exception
                        myText = ""
                    End Try
                Else
                    myText = ""
                End If

            End If

        End If
        If myGFXObjTyp = clsGFXElement.ObjTypes.RTD3 Then   'TEXT TRANSFORMS OPT = 1
            If frmUI.UcExternalData3.GetConsoleDataFields Is Nothing Then
                myText = "Error"
            Else
                If frmUI.UcExternalData3.GetConsoleDataFields.Length > Me.DynamicSRCDataField Then
                    Try
                        myText = frmUI.UcExternalData3.GetConsoleDataFields(Me.DynamicSRCDataField)
                        If myText Is Nothing Then
                            myText = ""
                        End If
                    Catch ex As Exception
                        myText = ""
                    End Try
                Else
                    myText = ""
                End If

            End If

        End If

        If myGFXObjTyp = clsGFXElement.ObjTypes.RTD4 Then   'TEXT TRANSFORMS OPT = 1
            If frmUI.UcExternalData4.GetConsoleDataFields Is Nothing Then
                myText = "Error"
            Else
                If frmUI.UcExternalData4.GetConsoleDataFields.Length > Me.DynamicSRCDataField Then
                    Try
                        myText = frmUI.UcExternalData4.GetConsoleDataFields(Me.DynamicSRCDataField)
                        If myText Is Nothing Then
                            myText = ""
                        End If
                    Catch ex As Exception
                        myText = ""
                    End Try
                Else
                    myText = ""
                End If

            End If

        End If


        '****** System Date/Time *************************
        If myGFXObjTyp = clsGFXElement.ObjTypes.SystemDateTime Then
            ' The clock is formatted at call time, so the text changes between renders. The
            ' comparison in GraphicObj_GoDraw therefore marks the element dirty whenever the
            ' formatted text moves on, for example once a minute with the short time pattern.
            If mySystemDateTimeSelection >= 0 Then

                Select Case mySystemDateTimeSelection

                    Case 0 'short time
                        myText = Date.Now.ToString(Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern)

                    Case 1 'long time

                        myText = Date.Now.ToString(Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern)

                    Case 2 'Short Date

                        myText = Date.Now.ToString(Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern)

                    Case 3 'Long Date

                        myText = Date.Now.ToString(Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongDatePattern)

                    Case 4 ' LOCALE 

                        myText = Now.ToString()

                End Select


            End If
        End If

        ' An operator containing CALC_, in any letter case and at any position, replaces whatever
        ' the data source produced with the rule's calculated text.
        If Me.Rule.Param_Operator IsNot Nothing Then
            If Me.Rule.Param_Operator.Trim <> "" Then
                If Me.Rule.Param_Operator.Trim.ToUpper.Contains("CALC_") Then
                    myText = Me.Rule.ReturnTextValue
                End If
            End If
        End If


        ' Upper-casing runs before the line-break step and turns <br> into <BR>. The replacement
        ' below ignores case, so the break still becomes a line break.
        If myForceUpperCase = True Then
            myText = myText.ToUpper

        End If

        ' Every <br>, in any letter case, becomes CR LF; for example, Home<br>Team draws on two
        ' lines.
        If myText.ToLower.Contains("<br>") Then
            myText = Replace(myText, "<br>", vbCrLf, 1, -1, CompareMethod.Text)

        End If


        If myText Is Nothing Then myText = ""


    End Sub

    ''' <summary>
    ''' Resolves myMediaPath for image elements. With an IS_AN_IMAGE_FILE rule, the rule's first
    ''' parameter names a file, and the first match with a bmp, png, jpg or apng extension is sought
    ''' in the clip folder, then its Templates subfolder, then a tmpStatCrew folder under local
    ''' application data. After that, a stored path that does not exist is retried as the same file
    ''' name in the media folder's Templates subfolder.
    ''' </summary>
    Private Sub myGFXObjTyp_Image_ReturnPath()
        'FIRST CHECK SIMPLE EXIST
        'IF NOT LOOK AT TEMPLATE FOLDER
        'IF NOT LOOK AT STATCREWTMPDATA FOLDER

        If Not Me.Rule.Param_Operator Is Nothing Then ' <-- DYNAMIC MEDIA 
            If Me.Rule.Param_Operator.Trim <> "" Then
                If Me.Rule.Param_Operator.Trim.ToUpper = "IS_AN_IMAGE_FILE" Then
                    Dim sMediaBlurb As String = ""
                    ' The search starts only when the rule returns True with non-blank text.
                    If Me.Rule.ExtractDataObjValues_ParamA(sMediaBlurb) Then ' something like...."Team.Logo"
                        If Not sMediaBlurb Is Nothing Then
                            If sMediaBlurb.Trim <> "" Then
                                Dim sMediaDir As String = glob_ProgramSettings.ClipDirectory
                                ' An empty clip folder setting returns from the whole method,
                                ' which also skips the Templates fallback at the end.
                                If String.IsNullOrEmpty(sMediaDir) Then Return
                                ' A trailing backslash is ensured so that folder and file names
                                ' can be joined by plain concatenation.
                                If sMediaDir.Trim.EndsWith("\") Then
                                Else
                                    sMediaDir = sMediaDir & "\"
                                End If
                                'LOOK IN ROOT OF CLIP DIR
                                Dim isImagePresent As Boolean = False
                                Dim MatchingFile As String = ""
                                Dim MatchingFiles() As String = Nothing
                                Try
                                    ' The name is used as a prefix pattern, so a parameter of
                                    ' Team.Logo searches for Team.Logo.* in each folder.
                                    MatchingFiles = Directory.GetFiles(sMediaDir, sMediaBlurb & ".*")
                                Catch ex As Exception
                                    MatchingFiles = Nothing
                                End Try
                                If Not MatchingFiles Is Nothing Then
                                    If MatchingFiles.Length > 0 Then
                                        ' Empty and unsupported first hits both fall through,
                                        ' leaving isImagePresent False so the next folder is searched.
                                        If MatchingFiles(0) Is Nothing Then
                                        ElseIf MatchingFiles(0).Trim = "" Then
                                        ElseIf (MatchingFiles(0).Trim.ToUpper.EndsWith(".BMP") = True) Or (MatchingFiles(0).Trim.ToUpper.EndsWith(".PNG") = True) Or (MatchingFiles(0).Trim.ToUpper.EndsWith(".JPG") = True) Or (MatchingFiles(0).Trim.ToUpper.EndsWith(".APNG") = True) Then
                                            ' Only the first entry GetFiles returns is examined.
                                            ' If it has another extension, later matches in the
                                            ' same folder are not tried.
                                            isImagePresent = True
                                            MatchingFile = MatchingFiles(0)
                                        Else

                                        End If
                                    End If
                                End If
                                'LOOK IN TEMPLATES DIR
                                If isImagePresent = False And MatchingFile = "" Then
                                    ' This folder is searched only when the clip folder root gave
                                    ' no usable image.
                                    Try
                                        MatchingFiles = Directory.GetFiles(sMediaDir & "Templates", sMediaBlurb & ".*")
                                    Catch ex As Exception
                                        MatchingFiles = Nothing
                                    End Try
                                    If Not MatchingFiles Is Nothing Then
                                        If MatchingFiles.Length > 0 Then
                                            If MatchingFiles(0) Is Nothing Then
                                            ElseIf MatchingFiles(0).Trim = "" Then
                                            ElseIf (MatchingFiles(0).Trim.ToUpper.EndsWith(".BMP") = True) Or (MatchingFiles(0).Trim.ToUpper.EndsWith(".PNG") = True) Or (MatchingFiles(0).Trim.ToUpper.EndsWith(".JPG") = True) Or (MatchingFiles(0).Trim.ToUpper.EndsWith(".APNG") = True) Then
                                                isImagePresent = True
                                                MatchingFile = MatchingFiles(0)
                                            Else

                                            End If
                                        End If
                                    End If

                                End If
                                'LOOK IN THE TMP DIR
                                If isImagePresent = False And MatchingFile = "" Then
                                    ' This is the last folder tried and lies under the current
                                    ' user's local application data.
                                    sMediaDir = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\tmpStatCrew\"
                                    Try
                                        MatchingFiles = Directory.GetFiles(sMediaDir, sMediaBlurb & ".*")
                                    Catch ex As Exception
                                        MatchingFiles = Nothing
                                    End Try
                                    If Not MatchingFiles Is Nothing Then
                                        If MatchingFiles.Length > 0 Then
                                            If MatchingFiles(0) Is Nothing Then
                                            ElseIf MatchingFiles(0).Trim = "" Then
                                            ElseIf (MatchingFiles(0).Trim.ToUpper.EndsWith(".BMP") = True) Or (MatchingFiles(0).Trim.ToUpper.EndsWith(".PNG") = True) Or (MatchingFiles(0).Trim.ToUpper.EndsWith(".JPG") = True) Or (MatchingFiles(0).Trim.ToUpper.EndsWith(".APNG") = True) Then
                                                isImagePresent = True
                                                MatchingFile = MatchingFiles(0)
                                            Else

                                            End If
                                        End If
                                    End If

                                End If
                                ' A changed path clears _lastMediaPath and disposes the scaled
                                ' copy, so the next draw rebuilds from the new file. An unchanged
                                ' path leaves the cache alone.
                                If isImagePresent = True And MatchingFile <> "" Then
                                    If Not myMediaPath = MatchingFile Then
                                        myMediaPath = MatchingFile
                                        _lastMediaPath = ""
                                        If Not ScaledBMP Is Nothing Then
                                            ScaledBMP.Dispose()
                                            ScaledBMP = Nothing
                                        End If
                                        IsDirty = True
                                    End If

                                End If

                            End If

                        End If

                    End If

                End If

            End If
        End If

        ' This step runs for every image element after the rule step. When the stored path does
        ' not exist, the same file name is looked for in the media folder's Templates subfolder,
        ' and a hit replaces the path and marks the element dirty.
        If Not glob_FileExists(myMediaPath) Then
            'Does it exist in the Template Folder
            Dim mySourceFileInfo As System.IO.FileInfo = Nothing
            Try
                mySourceFileInfo = New System.IO.FileInfo(myMediaPath)
            Catch ex As Exception
                mySourceFileInfo = Nothing
            End Try

            If Not mySourceFileInfo Is Nothing Then
                ' MediaDir is a shared setting held outside this class, and a missing trailing
                ' backslash is appended to that shared value itself.
                If MediaDir.EndsWith("\") = False Then MediaDir = MediaDir & "\"
                If glob_FileExists(MediaDir & "Templates\" & mySourceFileInfo.Name) Then
                    myMediaPath = MediaDir & "Templates\" & mySourceFileInfo.Name
                    _lastMediaPath = ""
                    IsDirty = True
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Draws the image element, preferring ScaledBMP at the rectangle's size. If no scaled copy can
    ''' be made, the file is loaded at its own size and drawn directly. For a rectangle with no
    ''' height, the element then adopts the image's size at the current location.
    ''' </summary>
    Private Sub myGFXObjTyp_Image_DrawImage(ByRef refGFX As Graphics, ByVal uc_playerCntrl_Calling As Boolean, ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer)

        ' With no cached copy yet, a build is tried. A failed build may leave a blank bitmap,
        ' which is discarded so that the direct path below is used instead.
        If ScaledBMP Is Nothing Then
            If CreateScaledBitmap(myMediaPath, myRectangle.Width, myRectangle.Height) = False Then
                If Not ScaledBMP Is Nothing Then
                    ScaledBMP.Dispose()
                    ScaledBMP = Nothing
                End If
            End If
        Else
            ' The copy is rebuilt when the rectangle was resized or the resolved path changed
            ' since it was made. For example, widening the rectangle from 200 to 250 forces a new
            ' copy 250 pixels wide.
            If ScaledBMP.Width <> myRectangle.Width Or ScaledBMP.Height <> myRectangle.Height Or _lastMediaPath <> myMediaPath Then
                If CreateScaledBitmap(myMediaPath, myRectangle.Width, myRectangle.Height) = False Then
                    ' A failed rebuild can leave an old image of another path or size in
                    ' ScaledBMP, so it is dropped rather than drawn.
                    ScaledBMP.Dispose()
                    ScaledBMP = Nothing
                End If
            End If

        End If


        If ScaledBMP Is Nothing Then
            Dim bmpImage As Image = SafeImageFromFile(myMediaPath)
            If Not bmpImage Is Nothing Then
                ' The loaded file is copied into a native-size 32-bit ARGB bitmap, so the file's
                ' own image object can be disposed before drawing onto the target.
                Dim scaledImg As Bitmap = New Bitmap(bmpImage.Width, bmpImage.Height, Imaging.PixelFormat.Format32bppArgb)
                Try
                    scaledImg.SetResolution(bmpImage.HorizontalResolution, bmpImage.VerticalResolution)
                Catch ex As Exception
                End Try
                Dim gfx As Graphics = Nothing
                Try
                    gfx = Graphics.FromImage(scaledImg)
                Catch ex As Exception
                    gfx = Nothing
                End Try
                If Not gfx Is Nothing Then
                    gfx.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                    gfx.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                    gfx.InterpolationMode = Drawing2D.InterpolationMode.Low
                    gfx.CompositingMode = Drawing2D.CompositingMode.SourceOver
                    gfx.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed
                    Try
                        gfx.DrawImageUnscaled(bmpImage, 0, 0)
                        gfx.Dispose()
                    Catch ex As Exception
                    End Try
                    gfx = Nothing
                End If
                If Not bmpImage Is Nothing Then
                    bmpImage.Dispose()
                    bmpImage = Nothing
                End If
                Dim myDest As New Rectangle
                If myRectangle.Size.Height > 0 Then
                    'used at export...
                    If uc_playerCntrl_Calling = True Then
                        Dim myDestPoint As New Point(myRectangle.Location.X - OverlayLocationX, myRectangle.Location.Y - OverlayLocationY)
                        Try
                            ' Player renders copy the image at native size, so a rectangle smaller
                            ' than the image neither crops nor shrinks it.
                            refGFX.DrawImageUnscaled(scaledImg, myDestPoint.X, myDestPoint.Y)
                        Catch ex As Exception
                        End Try

                    Else
                        Try
                            ' Editor renders stretch the native-size copy into the rectangle, so a
                            ' resized element still shows the whole image.
                            refGFX.DrawImage(scaledImg, myRectangle)
                        Catch ex As Exception
                        End Try

                    End If
                Else
                    ' This is the first draw of a new image that has no size yet. It is drawn at
                    ' natural size at the current location, and that becomes the element
                    ' rectangle, so later draws use the scaled cache.
                    myDest.Height = scaledImg.Size.Height
                    myDest.Width = scaledImg.Size.Width
                    myDest.Location = GraphicObjLocation
                    Try
                        refGFX.DrawImage(scaledImg, myDest)
                    Catch ex As Exception
                    End Try


                    'PLAIN VANILLA IMAGE 's INIT
                    myLocation = myDest.Location
                    myRectangle = myDest

                End If
                myDest = Nothing
                scaledImg.Dispose()
                scaledImg = Nothing

            End If


        Else
            'should have been set up already
            If uc_playerCntrl_Calling = True Then
                Dim myDestPoint As New Point(myRectangle.Location.X - OverlayLocationX, myRectangle.Location.Y - OverlayLocationY)
                Try
                    refGFX.DrawImageUnscaled(ScaledBMP, myDestPoint.X, myDestPoint.Y)

                Catch ex As Exception
                End Try

            Else

                Try
                    refGFX.DrawImageUnscaled(ScaledBMP, New Point(myRectangle.X, myRectangle.Y))

                Catch ex As Exception
                End Try


            End If
        End If

    End Sub


    ''' <summary>
    ''' Sets RA from the attached rule. An editor render with bShowRuleResult False forces SHOW, so
    ''' hidden elements stay editable. Otherwise the rule is evaluated only when all three of its
    ''' result settings are assigned, and RA is left as passed in when any of them is missing.
    ''' RenderLive receives uc_playerCntrl_Calling from GraphicObj_GoDraw.
    ''' </summary>
    Private Sub GetRuleResult(ByRef RA As clsGfxRules.ResultActions, ByVal RenderLive As Boolean, ByVal bShowRuleResult As Boolean)
        If RenderLive = False Then
            If bShowRuleResult = True Then
                If Not Me.Rule.ThenResult = Nothing And Not Me.Rule.ElseResult = Nothing And Not Me.Rule.ErrorResult = Nothing Then
                    Me.Rule.GetRuleResult(RA)
                End If
            Else
                RA = clsGfxRules.ResultActions.SHOW
            End If
        Else
            If Not Me.Rule.ThenResult = Nothing And Not Me.Rule.ElseResult = Nothing And Not Me.Rule.ErrorResult = Nothing Then
                Me.Rule.GetRuleResult(RA)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Renders the element once and returns False only when refGFX is Nothing. Hidden elements,
    ''' missing image files and cached redraws return True before the end of the method. In the
    ''' first two of those cases IsDirty stays set.
    ''' </summary>
    Public Function GraphicObj_GoDraw(ByRef refGFX As Graphics, ByVal uc_playerCntrl_Calling As Boolean, ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer, ByVal Zoom As Decimal, ByVal bShowAlignmentTri As Boolean, ByVal bShowRuleResult As Boolean, Optional ByVal DataDrivenEventDesc As String = "") As Boolean

        If refGFX Is Nothing Then Return False

        ' For these data-driven types the live value is fetched first and compared with the text
        ' kept from the last draw, so a changed value defeats the cached fast path below.
        If myGFXObjTyp = ObjTypes.RTD1 Or myGFXObjTyp = ObjTypes.RTD2 Or myGFXObjTyp = ObjTypes.StatCrewObj Or myGFXObjTyp = ObjTypes.StatCrewObj2 Or myGFXObjTyp = ObjTypes.WebVariable Or myGFXObjTyp = ObjTypes.SystemDateTime Then
            '************ DYNAMIC OBJECT ARE THE DEFAULT VERSION
            Dim myText As String = String.Empty
            myGFXObjTyp_ReturnTextValue(myGFXObjTyp, myText)
            ' The comparison ignores surrounding spaces, so a value that changes only in leading
            ' or trailing whitespace does not by itself force a redraw.
            If myText.Trim <> Me.myText.Trim Then
                IsDirty = True

            End If
        End If

        ' RA starts at the enum's default value and keeps it when GetRuleResult has no complete
        ' rule to evaluate.
        Dim RA As clsGfxRules.ResultActions
        GetRuleResult(RA, uc_playerCntrl_Calling, bShowRuleResult)

        ' A hidden element draws nothing, not even the editor marks, and keeps its dirty state for
        ' the next call.
        If RA = clsGfxRules.ResultActions.HIDE Then Return True

        ' Player fast path: when nothing has changed, Image, Text and both StatCrew types copy
        ' their cached bitmap and return. Movie and RTD1 elements, and any type whose cache is
        ' missing, fall through to a full render.
        If IsDirty = False And uc_playerCntrl_Calling = True Then
            'DONT need to redraw...else fall through
            If Me.myGFXObjTyp = ObjTypes.MovieObj Then
            ElseIf Me.myGFXObjTyp = ObjTypes.ImageObj Then
                If Not ScaledBMP Is Nothing Then
                    DrawCachedImage(refGFX, uc_playerCntrl_Calling, OverlayLocationX, OverlayLocationY)
                    GraphicObj_GoDraw_AlignmentPoints(refGFX, uc_playerCntrl_Calling, bShowAlignmentTri)
                    Return True

                End If
            ElseIf Me.myGFXObjTyp = ObjTypes.RTD1 Then
            ElseIf Me.myGFXObjTyp = ObjTypes.TextObj Then
                If Not TextBMP Is Nothing Then
                    DrawCachedText(refGFX, uc_playerCntrl_Calling, OverlayLocationX, OverlayLocationY)
                    GraphicObj_GoDraw_AlignmentPoints(refGFX, uc_playerCntrl_Calling, bShowAlignmentTri)
                    Return True

                End If
            ElseIf Me.myGFXObjTyp = ObjTypes.StatCrewObj Then
                If Not TextBMP Is Nothing Then
                    DrawCachedText(refGFX, uc_playerCntrl_Calling, OverlayLocationX, OverlayLocationY)
                    GraphicObj_GoDraw_AlignmentPoints(refGFX, uc_playerCntrl_Calling, bShowAlignmentTri)
                    Return True

                End If
            ElseIf Me.myGFXObjTyp = ObjTypes.StatCrewObj2 Then
                If Not TextBMP Is Nothing Then
                    DrawCachedText(refGFX, uc_playerCntrl_Calling, OverlayLocationX, OverlayLocationY)
                    GraphicObj_GoDraw_AlignmentPoints(refGFX, uc_playerCntrl_Calling, bShowAlignmentTri)
                    Return True

                End If
            End If
        End If

        ' Zoom applies to editor renders only. ScaleTransform multiplies onto the caller's current
        ' transform and stays in place after return, so two elements drawn at zoom 1.5 on the same
        ' Graphics without a reset compose to 2.25.
        If uc_playerCntrl_Calling = False AndAlso Zoom > 0 Then
            refGFX.ScaleTransform(Convert.ToSingle(Zoom), Convert.ToSingle(Zoom))
        End If

        '*************************
        If myGFXObjTyp = ObjTypes.TextObj Or myGFXObjTyp = ObjTypes.RTD1 Or myGFXObjTyp = ObjTypes.StatCrewObj Or myGFXObjTyp = ObjTypes.WebVariable Or myGFXObjTyp = ObjTypes.SystemDateTime Or myGFXObjTyp = ObjTypes.RTD2 Or myGFXObjTyp = ObjTypes.StatCrewObj2 Or myGFXObjTyp = ObjTypes.RTD3 Or myGFXObjTyp = ObjTypes.RTD4 Then
            'A DYNAMIC TEXT Obj is always updated to the dest canvas
            Dim sDrawText As String = myText
            ' ReturnTextValue receives the stored text and replaces it for data-driven types. For
            ' TextObj it only applies the rule, case and line-break transforms, and the stored
            ' literal text is not modified.
            myGFXObjTyp_ReturnTextValue(myGFXObjTyp, sDrawText)
            If myGFXObjTyp <> ObjTypes.TextObj Then myText = sDrawText

            '************* DRAW TEXT ******************
            If sDrawText Is Nothing Then sDrawText = ""
            ' The text to draw is kept in a local; only fetched values of the data-driven types
            ' are written to the field, directly, which bypasses the setter and leaves IsDirty
            ' untouched. On the editor canvas, blank text is shown as "[ ]".
            If uc_playerCntrl_Calling = False Then
                If sDrawText.Trim = "" Then
                    sDrawText = "[ ]"
                End If
            End If
            GraphicObj_GoDraw_Text(refGFX, sDrawText)

        ElseIf myGFXObjTyp = ObjTypes.ImageObj Then
            ' Path resolution runs before the existence check, so a rule-named file or a Templates
            ' copy can replace a missing path within this same call.
            myGFXObjTyp_Image_ReturnPath()

            '************ DRAW IMAGE ******************
            If glob_FileExists(myMediaPath) = True Then
                myGFXObjTyp_Image_DrawImage(refGFX, uc_playerCntrl_Calling, OverlayLocationX, OverlayLocationY)

            Else
                ' A missing file skips the editor marks and leaves IsDirty set, so the next call
                ' tries again.
                Return True 'This is a show during play
            End If


        ElseIf myGFXObjTyp = ObjTypes.LiveWindow Then
            '************ DRAW LIVE VIDEO ******************
            GraphicObj_GoDraw_LiveWindow(refGFX, uc_playerCntrl_Calling, OverlayLocationX, OverlayLocationY)

        ElseIf myGFXObjTyp = ObjTypes.BG_VideoLayer Then
            '************ DRAW resizable Background Video ******************
            GraphicObj_GoDraw_BG_VideoLayer(refGFX, uc_playerCntrl_Calling, OverlayLocationX, OverlayLocationY)


        ElseIf myGFXObjTyp = ObjTypes.StatCrew_Headshot_Home Or myGFXObjTyp = ObjTypes.StatCrew_Headshot_Guest Then
            '************ DRAW HEADSHOT ******************
            GraphicObj_GoDraw_HeadShots(refGFX, uc_playerCntrl_Calling, OverlayLocationX, OverlayLocationY)


        ElseIf myGFXObjTyp = ObjTypes.Animated_GIF Then
            GraphicObj_GoDraw_APNG(refGFX, uc_playerCntrl_Calling, OverlayLocationX, OverlayLocationY, RA)


        End If

        ' Editor marks are drawn last so they sit on top of the element; for player renders the
        ' method draws nothing.
        GraphicObj_GoDraw_AlignmentPoints(refGFX, uc_playerCntrl_Calling, bShowAlignmentTri)

        ' Clearing the flag here is what lets the player fast path apply on the next call.
        IsDirty = False
        Return True

    End Function


    ''' <summary>
    ''' Editor-only overlay. When bShowAlignmentTri is set, a blue triangle marks the rectangle's
    ''' top-left corner. When DrawBoundingRectangle is on, a dashed outline is drawn with six
    ''' translucent white handles: at the two right-hand corners and at the midpoints of all four
    ''' edges.
    ''' </summary>
    Private Sub GraphicObj_GoDraw_AlignmentPoints(ByRef refGFX As Graphics, ByVal uc_playerCntrl_Calling As Boolean, ByVal bShowAlignmentTri As Boolean)
        '************** SETUP DRAW AREA *********************************
        If uc_playerCntrl_Calling = False Then
            'REFERENCE POINTS FOR ALIGNMENT TRIANGLE
            Dim myAlignPnts(2) As PointF

            'THIS WILL SHOW/CLEAR ELEMENTS SELECT, BOUNDING BOX, & ALIGNMENT POINTS
            '********************* ALIGNMENT TRIANGLE ***********************
            '****************************************
            If bShowAlignmentTri Then
                'SHARED ALIGNMENT TRIANGLE
                myAlignPnts(2) = New PointF(myRectangle.X, myRectangle.Y)
                ' The triangle points down at the corner: its tip is the rectangle location and
                ' its base spans 5 pixels either side, 10 pixels above. A rectangle at (100,50)
                ' gives the points (100,50), (105,40) and (95,40).
                myAlignPnts(1) = New PointF(myRectangle.X + 5, myRectangle.Y - 10)
                myAlignPnts(0) = New PointF(myRectangle.X - 5, myRectangle.Y - 10)
                refGFX.FillPolygon(Brushes.Blue, myAlignPnts)

                refGFX.DrawPolygon(Pens.Yellow, myAlignPnts)

            End If
            '************* RECTANGLE ******************************
            If myDrawBoundingRec = True Then
                Dim myPenOutline As New Pen(Color.LightSteelBlue, 1)
                myPenOutline.DashStyle = Drawing2D.DashStyle.Dash
                Try
                    refGFX.DrawRectangle(myPenOutline, myRectangle)
                Catch ex As Exception
                End Try


                'DRAW BASE ALIGNMENT POINT
                'BOTTOM RIGHT
                '*********************
                Dim myHandleSize As Size
                myHandleSize = New Size(10, 10)
                ' Handles are 10 pixels, or 20 when the parent canvas is wider than 2000 pixels.
                If myParentCanvas.Width > 2000 Then
                    myHandleSize.Width = 20
                    myHandleSize.Height = 20
                ElseIf myParentCanvas.Width > 2000 Then
                    myHandleSize.Width = 40
                    myHandleSize.Height = 40

                End If

                ' Each handle is centred on its anchor by subtracting half its size. For a 200x40
                ' rectangle at (100,50) with 10-pixel handles, the bottom-right handle starts at
                ' (295,85).
                Dim X As Integer = CInt(myRectangle.Location.X + myRectangle.Width - (myHandleSize.Width / 2))
                Dim Y As Integer = CInt(myRectangle.Location.Y + myRectangle.Height - (myHandleSize.Height / 2))


                Dim myHandleRec As New Rectangle(New Point(X, Y), New Size(myHandleSize.Width, myHandleSize.Height))
                Dim myHandleBrush As Brush = New SolidBrush(Color.FromArgb(125, 255, 255, 255))

                Try
                    refGFX.FillRectangle(myHandleBrush, myHandleRec)
                    refGFX.DrawRectangle(myPenOutline, myHandleRec)
                Catch ex As Exception

                End Try

                'TOP RIGHT
                '*********************
                X = CInt(myRectangle.Location.X + myRectangle.Width - (myHandleSize.Width / 2))
                Y = CInt(myRectangle.Location.Y - (myHandleSize.Height / 2))


                myHandleRec.X = X
                myHandleRec.Y = Y
                Try
                    refGFX.FillRectangle(myHandleBrush, myHandleRec)
                    refGFX.DrawRectangle(myPenOutline, myHandleRec)
                Catch ex As Exception

                End Try

                'BOTTOM MIDDLE
                '*********************
                X = CInt(myRectangle.Location.X + (myRectangle.Width / 2) - (myHandleSize.Width / 2))
                Y = CInt(myRectangle.Location.Y + myRectangle.Height - (myHandleSize.Height / 2))


                myHandleRec.X = X
                myHandleRec.Y = Y
                Try
                    refGFX.FillRectangle(myHandleBrush, myHandleRec)
                    refGFX.DrawRectangle(myPenOutline, myHandleRec)
                Catch ex As Exception

                End Try

                'TOP MIDDLE
                '*********************
                X = CInt(myRectangle.Location.X + (myRectangle.Width / 2) - (myHandleSize.Width / 2))
                Y = CInt(myRectangle.Location.Y - (myHandleSize.Height / 2))


                myHandleRec.X = X
                myHandleRec.Y = CInt(myRectangle.Location.Y - (myHandleSize.Height / 2))
                Try
                    refGFX.FillRectangle(myHandleBrush, myHandleRec)
                    refGFX.DrawRectangle(myPenOutline, myHandleRec)
                Catch ex As Exception

                End Try

                'RIGHT MIDDLE
                '*********************
                X = CInt(myRectangle.Location.X + myRectangle.Width - (myHandleSize.Width / 2))
                Y = CInt(myRectangle.Location.Y + (myRectangle.Height / 2) - (myHandleSize.Height / 2))


                myHandleRec.X = X
                myHandleRec.Y = Y
                Try
                    refGFX.FillRectangle(myHandleBrush, myHandleRec)
                    refGFX.DrawRectangle(myPenOutline, myHandleRec)
                Catch ex As Exception

                End Try

                'LEFT MIDDLE
                '*********************
                X = CInt(myRectangle.Location.X - (myHandleSize.Width / 2))
                Y = CInt(myRectangle.Location.Y + (myRectangle.Height / 2) - (myHandleSize.Height / 2))


                myHandleRec.X = X
                myHandleRec.Y = Y
                Try
                    refGFX.FillRectangle(myHandleBrush, myHandleRec)
                    refGFX.DrawRectangle(myPenOutline, myHandleRec)
                Catch ex As Exception

                End Try

                myHandleRec = Nothing
                myHandleBrush.Dispose()
                myHandleBrush = Nothing
                myPenOutline.Dispose()
                myPenOutline = Nothing

            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws text through a cached bitmap: the text path is filled with a vertical gradient and
    ''' outlined inside TextBMP, which is then copied onto refGFX at the rectangle position. If
    ''' building the bitmap throws, the same text is drawn straight onto refGFX instead and the
    ''' cache stays empty. The element rectangle may grow here to fit the text.
    ''' </summary>
    Private Sub GraphicObj_GoDraw_Text(ByRef refGFX As Graphics, ByVal sHTML_Compliant As String)


        Dim DoRedraw As Boolean = (TextBMP Is Nothing)
        If Not DoRedraw Then
            ' Besides a missing bitmap, any difference between the current inputs and the values
            ' from the last successful render forces a rebuild. The rectangle size counts as an
            ' input, but its position does not.
            DoRedraw = (sHTML_Compliant <> _lastDrawnText) Or (myTextColor <> _lastTextColor) Or (myTextColor2 <> _lastTextColor2) Or (myStrokeColor <> _lastStrokeColor) Or (myShowDropShadow <> _lastShowDropShadow) Or (myUseAntiAlias <> _lastUseAntiAlias) Or (myTxtAlign <> _lastTextAlign) Or (myFont Is Nothing) Or (_lastFont Is Nothing) Or (Not (myFont Is _lastFont)) Or (Not myRectangle.Size.Equals(_lastRectangle.Size))
        End If

        Dim myFontMeasureSize As New Size(Integer.MaxValue, Integer.MaxValue)
        ' Measured with an effectively unlimited width, so lines break only at explicit line
        ' breaks. The result sets the size of an empty rectangle, the minimum height and the
        ' starting point of the shrink-to-fit loop.
        Dim myFontMeasureSizeF As SizeF = refGFX.MeasureString(sHTML_Compliant, myFont, myFontMeasureSize.Width)
        Dim myFontMeasureResults As Size = myFontMeasureSizeF.ToSize

        'if the users created Textbox is empty
        If myRectangle.Width < 1 Or myRectangle.Height < 1 Then
            ' An element created without a size takes the measured text size.
            myRectangle.Size = myFontMeasureResults
            DoRedraw = True
        End If


        ' The rectangle grows to at least the measured height plus one pixel. A measured 21.7
        ' becomes 23, because CInt first rounds it to 22. The width is not grown this way.
        If myRectangle.Height < myFontMeasureSizeF.Height Then
            myRectangle.Height = CInt(myFontMeasureSizeF.Height) + 1
            DoRedraw = True
        End If


        '***********************
        If DoRedraw = True Then
            If Not TextBMP Is Nothing Then
                TextBMP.Dispose()
                TextBMP = Nothing
            End If

            ' Adds 3 pixels of margin on each side, matching the (3,3) layout origin below and the
            ' -3 offset in DrawCachedText.
            Dim myWidth As Integer = myRectangle.Width + 6
            Dim myHeight As Integer = myRectangle.Height + 6

            Try
                TextBMP = New Bitmap(myWidth, myHeight, Imaging.PixelFormat.Format32bppArgb)
                Using gfx = System.Drawing.Graphics.FromImage(TextBMP)

                    If myUseAntiAlias Then
                        gfx.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                    Else
                        gfx.SmoothingMode = Drawing2D.SmoothingMode.None
                    End If

                    Dim myStringFormat As StringFormat = StringFormat.GenericTypographic
                    ' Cast from Alignment; for example, AlignCenter (value 1) centres each line
                    ' within the rectangle width.
                    myStringFormat.Alignment = myTxtAlign

                    Dim myLG_TextColor1 As Color = Color.FromArgb(Me.myTextColor)
                    Dim myLG_TextColor2 As Color

                    ' A second colour of 0 collapses the gradient to a single colour.
                    If myTextColor2 <> 0 Then
                        myLG_TextColor2 = Color.FromArgb(Me.myTextColor2)
                    Else
                        myLG_TextColor2 = Color.FromArgb(Me.myTextColor)
                    End If

                    Dim myShadowColor As Color = Color.FromArgb(125, 0, 0, 0)
                    Dim myStrokeColor As Color = Color.FromArgb(Me.myStrokeColor)

                    Dim sngFontSize As Single = myFont.Size
                    ' The font shrinks only when wrapping is off and the single-line width exceeds
                    ' the rectangle. Example: 14-point text measuring 130 pixels in a 100-pixel
                    ' box is measured again at 12, then at 10, where it measures about 93 and
                    ' fits, so 10 is used. The loop also stops once the size reaches 4 or less,
                    ' even if the text still overflows.
                    If Not myWordWrap Then
                        If myFontMeasureResults.Width > myRectangle.Width Then
                            Do
                                If myFontMeasureResults.Width < myRectangle.Width Then
                                    Exit Do
                                ElseIf sngFontSize <= 4 Then
                                    Exit Do
                                End If
                                sngFontSize -= 2

                                Using myFont As New Font(Me.myFont.Name, sngFontSize, Me.myFont.Style)
                                    myFontMeasureResults = gfx.MeasureString(sHTML_Compliant, myFont, myFontMeasureSize.Width).ToSize()
                                End Using
                            Loop
                        End If

                        ' AddString takes its em size in world units, which are pixels here, so
                        ' points are converted at the surface's vertical DPI: 10 points at 96 DPI
                        ' gives about 13.3. With wrapping on, this conversion is skipped and the
                        ' point size is passed unchanged.
                        sngFontSize = (gfx.DpiY * sngFontSize) / 72
                        If sngFontSize <= 0 Then
                            sngFontSize = Me.myFont.Size
                        End If

                    End If
                    '**********************

                    Dim myRectFDropShaddow As New Rectangle(3, 3, myRectangle.Width, myRectangle.Height)
                    '*************************
                    If myShowDropShadow Then
                        ' The drop shadow is a half-transparent black fill of the same path, drawn
                        ' before the text so the text covers it.
                        Using myRectFShadowBrush As New SolidBrush(myShadowColor)
                            Using myPath As New System.Drawing.Drawing2D.GraphicsPath()
                                myPath.AddString(sHTML_Compliant, myFont.FontFamily, myFont.Style, sngFontSize, myRectFDropShaddow, myStringFormat)
                                gfx.FillPath(myRectFShadowBrush, myPath)
                            End Using
                        End Using
                    End If

                    Using myPen As New Pen(myStrokeColor)
                        Using myPath As New System.Drawing.Drawing2D.GraphicsPath()
                            myPath.AddString(sHTML_Compliant, myFont.FontFamily, myFont.Style, sngFontSize, myRectFDropShaddow, myStringFormat)
                            ' Angle 90 runs the gradient down the layout rectangle, with colour 1
                            ' at the top edge and colour 2 at the bottom.
                            Using myRectFBrush As New Drawing2D.LinearGradientBrush(myRectFDropShaddow, myLG_TextColor1, myLG_TextColor2, 90)
                                Try
                                    gfx.FillPath(myRectFBrush, myPath)
                                Catch ex As Exception
                                End Try

                            End Using
                            Try
                                ' The outline is drawn after the fill so the stroke stays visible
                                ' along the glyph edges.
                                gfx.DrawPath(myPen, myPath)
                            Catch ex As Exception
                            End Try


                            '*************************
                        End Using
                        myStringFormat.Dispose()
                    End Using
                End Using
                ' These values are recorded only after a complete render, so a failure keeps the
                ' old ones and the next call tries again.
                _lastDrawnText = sHTML_Compliant
                _lastTextColor = myTextColor
                _lastTextColor2 = myTextColor2
                _lastStrokeColor = myStrokeColor
                _lastShowDropShadow = myShowDropShadow
                _lastUseAntiAlias = myUseAntiAlias
                _lastTextAlign = myTxtAlign
                If Not _lastFont Is Nothing Then
                    _lastFont.Dispose()
                End If
                ' A separate font copy is kept, and the previous copy is disposed, so the recorded
                ' font is unaffected when myFont is later replaced.
                _lastFont = New Font(myFont.FontFamily, myFont.Size, myFont.Style)
                _lastRectangle = myRectangle
            Catch ex As Exception
                '******** DRAW DIRECTLY *************
                If Not TextBMP Is Nothing Then
                    TextBMP.Dispose()
                    TextBMP = Nothing
                End If
                ' Fallback when the bitmap cannot be built: the text is drawn directly on refGFX
                ' with the same shrink and gradient rules, and refGFX's smoothing mode is changed
                ' as a side effect. Nothing is cached, so the next call tries the bitmap again.
                Dim myShadowColor As Color = Color.FromArgb(125, 0, 0, 0)
                Dim myStrokeColor As Color = Color.FromArgb(Me.myStrokeColor)
                Dim myStringFormat As StringFormat = StringFormat.GenericTypographic
                myStringFormat.Alignment = myTxtAlign
                If myUseAntiAlias Then
                    refGFX.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                Else
                    refGFX.SmoothingMode = Drawing2D.SmoothingMode.None
                End If

                Dim myLG_TextColor1 As Color = Color.FromArgb(Me.myTextColor)
                Dim myTextBr As Brush = New SolidBrush(myLG_TextColor1)
                Dim myLG_TextColor2 As Color

                If myTextColor2 <> 0 Then
                    myLG_TextColor2 = Color.FromArgb(Me.myTextColor2)
                Else
                    myLG_TextColor2 = Color.FromArgb(Me.myTextColor)
                End If

                Dim myTextBr2 As Brush = New SolidBrush(myLG_TextColor2)

                Dim myShadowBr As Brush = New SolidBrush(Color.FromArgb(125, 0, 0, 0))
                Dim myStrokeColor3 As Color = Color.FromArgb(Me.myStrokeColor)

                Dim sngFontSize As Single = myFont.Size
                If Not myWordWrap Then
                    If myFontMeasureResults.Width > myRectangle.Width Then
                        Do
                            If myFontMeasureResults.Width < myRectangle.Width Then
                                Exit Do
                            ElseIf sngFontSize <= 4 Then
                                Exit Do
                            End If
                            sngFontSize -= 2

                            Using myFont As New Font(Me.myFont.Name, sngFontSize, Me.myFont.Style)
                                myFontMeasureResults = refGFX.MeasureString(sHTML_Compliant, myFont, myFontMeasureSize.Width).ToSize()
                            End Using
                        Loop
                    End If

                    sngFontSize = (refGFX.DpiY * sngFontSize) / 72
                    If sngFontSize <= 0 Then
                        sngFontSize = Me.myFont.Size
                    End If

                End If

                If myShowDropShadow Then
                    Using myPath As New System.Drawing.Drawing2D.GraphicsPath()
                        myPath.AddString(sHTML_Compliant, myFont.FontFamily, myFont.Style, sngFontSize, myRectangle, myStringFormat)

                        refGFX.FillPath(myShadowBr, myPath)

                    End Using

                End If

                '*************** DRAW THE TEXT OUTLINE ******************
                Using myPen3 As New Pen(myStrokeColor3)
                    Dim myRectF3 As Rectangle
                    myRectF3 = myRectangle
                    myRectF3.X = myRectangle.X - 3
                    myRectF3.Y = myRectangle.Y - 3
                    Using myPath As New System.Drawing.Drawing2D.GraphicsPath()
                        myPath.AddString(sHTML_Compliant, myFont.FontFamily, myFont.Style, sngFontSize, myRectF3, myStringFormat)
                        Using myRectFBrush As New System.Drawing.Drawing2D.LinearGradientBrush(myRectF3, myLG_TextColor1, myLG_TextColor2, 90)
                            Try
                                refGFX.FillPath(myRectFBrush, myPath)
                            Catch ex2 As Exception
                            End Try

                        End Using
                        '*************** DRAW THE TEXT OUTLINE ******************
                        Try
                            refGFX.DrawPath(myPen3, myPath)
                        Catch ex2 As Exception
                        End Try
                    End Using
                End Using

                myStringFormat.Dispose()
                myTextBr.Dispose()
                myTextBr2.Dispose()
                myShadowBr.Dispose()
                ' Returns before DrawCachedText, which has no bitmap to draw after a failure.
                Exit Sub ' NO MORE TO DO HERE

            End Try
        End If


        ' Passing False selects the rectangle-based placement, so on this path the text is
        ' positioned the same way for editor and player renders.
        DrawCachedText(refGFX, False, 0, 0)


    End Sub

    ''' <summary>
    ''' Editor preview for a live video window, drawn only when SupportsLiveVideo is set; player
    ''' renders draw nothing here. A missing media file is replaced by a colour-bar image from the
    ''' application folder, which is drawn from the next call on.
    ''' </summary>
    Private Sub GraphicObj_GoDraw_LiveWindow(ByRef refGFX As Graphics, ByVal uc_playerCntrl_Calling As Boolean, ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer)
        If uc_playerCntrl_Calling = False Then

            If SupportsLiveVideo Then
                If Not glob_FileExists(myMediaPath) Then
                    ' The placeholder path is written into the media path field, so
                    ' GraphicObjMediaPath reports it from then on.
                    Dim mySrc As String = Application.StartupPath & "\ColorBars_Camera1.png"
                    If glob_FileExists(mySrc) Then
                        myMediaPath = mySrc
                        ' Returns without drawing; the next render finds the placeholder and draws
                        ' it.
                        Exit Sub
                    End If
                Else
                    If glob_FileExists(myMediaPath) Then
                        Dim bmpImage As Image = SafeImageFromFile(myMediaPath)
                        If Not bmpImage Is Nothing Then
                            If bmpImage.Width <= 0 Or bmpImage.Height <= 0 Then
                                'dont try to scale

                            Else
                                Dim scaledImg As Bitmap = Nothing
                                Try
                                    scaledImg = New Bitmap(bmpImage.Width, bmpImage.Height, Imaging.PixelFormat.Format32bppArgb)
                                Catch ex As Exception
                                    scaledImg = Nothing
                                End Try
                                If Not scaledImg Is Nothing Then
                                    Try
                                        scaledImg.SetResolution(bmpImage.HorizontalResolution, bmpImage.VerticalResolution)
                                    Catch ex As Exception
                                    End Try
                                    Dim gfx As Graphics = Nothing
                                    Try
                                        gfx = Graphics.FromImage(scaledImg)
                                    Catch ex As Exception
                                        gfx = Nothing
                                    End Try
                                    If Not gfx Is Nothing Then
                                        gfx.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                                        gfx.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                                        gfx.InterpolationMode = Drawing2D.InterpolationMode.Low
                                        gfx.CompositingMode = Drawing2D.CompositingMode.SourceOver
                                        gfx.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed
                                        Try
                                            gfx.DrawImage(bmpImage, 0, 0)
                                            gfx.Dispose()
                                        Catch ex As Exception
                                        End Try
                                        gfx = Nothing
                                    End If
                                    If Not bmpImage Is Nothing Then
                                        bmpImage.Dispose()
                                        bmpImage = Nothing
                                    End If
                                    Dim myDest As New Rectangle
                                    ' With a height, the copy is stretched into the rectangle.
                                    ' Without one, it is stretched to GraphicObjParentSize at the
                                    ' canvas origin, and the rectangle adopts that size with the
                                    ' current location.
                                    If myRectangle.Size.Height > 0 Then
                                        'used at export...
                                        If uc_playerCntrl_Calling = True Then
                                            Dim myDestPoint As New Point(myRectangle.Location.X - OverlayLocationX, myRectangle.Location.Y - OverlayLocationY)
                                            Try
                                                refGFX.DrawImage(scaledImg, myDestPoint)

                                            Catch ex As Exception
                                            End Try

                                        Else

                                            Try
                                                refGFX.DrawImage(scaledImg, myRectangle)

                                            Catch ex As Exception
                                            End Try

                                        End If

                                    Else
                                        myDest.Height = myParentSize.Height
                                        myDest.Width = myParentSize.Width
                                        myDest.Location = GraphicObjLocation

                                        Try
                                            refGFX.DrawImage(scaledImg, 0, 0, myDest.Width, myDest.Height)
                                        Catch ex As Exception
                                        End Try


                                        'PLAIN VANILLA IMAGE 's INIT
                                        myLocation = myDest.Location
                                        myRectangle = myDest

                                    End If
                                    myDest = Nothing
                                    scaledImg.Dispose()
                                    scaledImg = Nothing

                                End If


                            End If
                        End If
                    Else
                        Try
                            glob_FileExists(myMediaPath)

                        Catch ex As Exception
                        End Try


                    End If
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Editor preview for the resizable background layer, which draws a fixed placeholder image
    ''' from the application folder in place of video.
    ''' </summary>
    Private Sub GraphicObj_GoDraw_BG_VideoLayer(ByRef refGFX As Graphics, ByVal uc_playerCntrl_Calling As Boolean, ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer)
        If uc_playerCntrl_Calling = False Then

            Dim myDefaultBackgrndVideo As String = Application.StartupPath & "\bg_video-3.png"

            If Not glob_FileExists(myMediaPath) Then
                If glob_FileExists(myDefaultBackgrndVideo) Then
                    myMediaPath = myDefaultBackgrndVideo
                    Exit Sub
                End If
            ElseIf glob_FileExists(myMediaPath) Then
                Dim mySourceFileInfo As System.IO.FileInfo = Nothing
                mySourceFileInfo = New System.IO.FileInfo(myMediaPath)
                If Not mySourceFileInfo Is Nothing Then
                    ' Any other existing file is replaced by the placeholder whenever the
                    ' placeholder exists, so in that case this layer's preview always shows the
                    ' placeholder.
                    If Not mySourceFileInfo.Name = "bg_video-3.png" Then
                        If glob_FileExists(myDefaultBackgrndVideo) Then
                            myMediaPath = myDefaultBackgrndVideo
                        End If
                    End If
                End If

                Dim bmpImage As Image = Nothing
                Try
                    bmpImage = SafeImageFromFile(myMediaPath)
                Catch ex As Exception
                    bmpImage = Nothing
                End Try

                If Not bmpImage Is Nothing Then
                    Dim scaledImg As Bitmap = Nothing
                    Try
                        scaledImg = New Bitmap(bmpImage.Width, bmpImage.Height, Imaging.PixelFormat.Format32bppArgb)
                    Catch ex As Exception
                        scaledImg = Nothing
                    End Try
                    If Not scaledImg Is Nothing Then
                        Try
                            scaledImg.SetResolution(bmpImage.HorizontalResolution, bmpImage.VerticalResolution)
                        Catch ex As Exception
                        End Try

                        Dim gfx As Graphics = Nothing
                        Try
                            gfx = Graphics.FromImage(scaledImg)
                        Catch ex As Exception
                            gfx = Nothing
                        End Try
                        If Not gfx Is Nothing Then
                            gfx.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                            gfx.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                            gfx.InterpolationMode = Drawing2D.InterpolationMode.Low
                            gfx.CompositingMode = Drawing2D.CompositingMode.SourceOver
                            gfx.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed
                            Try
                                gfx.DrawImage(bmpImage, 0, 0)
                                gfx.Dispose()
                            Catch ex As Exception
                            End Try
                            gfx = Nothing
                        End If
                        If Not bmpImage Is Nothing Then
                            bmpImage.Dispose()
                            bmpImage = Nothing
                        End If
                        Dim myDest As New Rectangle
                        If myRectangle.Size.Height > 0 Then
                            'used at export...
                            If uc_playerCntrl_Calling = True Then
                                Dim myDestPoint As New Point(myRectangle.Location.X - OverlayLocationX, myRectangle.Location.Y - OverlayLocationY)
                                Try
                                    refGFX.DrawImage(scaledImg, myDestPoint)

                                Catch ex As Exception
                                End Try

                            Else

                                Try
                                    refGFX.DrawImage(scaledImg, myRectangle)

                                Catch ex As Exception
                                End Try

                            End If
                        Else
                            myDest.Height = myParentSize.Height
                            myDest.Width = myParentSize.Width
                            myDest.Location = GraphicObjLocation

                            Try
                                refGFX.DrawImage(scaledImg, 0, 0, myDest.Width, myDest.Height)

                            Catch ex As Exception
                            End Try


                            'PLAIN VANILLA IMAGE 's INIT
                            myLocation = myDest.Location
                            myRectangle = myDest

                        End If
                        myDest = Nothing
                        scaledImg.Dispose()
                        scaledImg = Nothing

                    End If

                End If
            Else
                Try
                    glob_FileExists(myMediaPath)

                Catch ex As Exception
                End Try

            End If


        End If

    End Sub

    ''' <summary>
    ''' Serialisable font description used by GraphicObjFont; its defaults match the element's
    ''' initial font.
    ''' </summary>
    <Serializable()>
    Public Class clsFont
        Private sFN As String = "Times New Roman"
        Private iFS As Single = 14
        ''' <summary>
        ''' Integer form of the System.Drawing.FontStyle flags, combined by adding: 0 Regular, 1
        ''' Bold, 2 Italic, 4 Underline, 8 Strikeout.
        ''' </summary>
        Private iFSty As Integer = 0

        Public Property FontFamilyName() As String
            Get
                Return sFN
            End Get
            Set(ByVal value As String)
                sFN = value
            End Set
        End Property

        Public Property FontSize() As Single
            Get
                Return iFS
            End Get
            Set(ByVal value As Single)
                iFS = value
            End Set
        End Property

        Public Property FontStyle() As Integer
            Get
                Return iFSty
            End Get
            Set(ByVal value As Integer)
                iFSty = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Draws the selected home or guest player's headshot using the first StatCrew control. A path
    ''' reported by the control is used when that file exists; otherwise the player name is searched
    ''' in the roster, then in the headshot folder. A found file is then taken by name from the
    ''' media folder's headshots subfolder, and nothing is drawn if no such copy exists. With no
    ''' file at all, editor renders show a generic home or visitor image from the resources.
    ''' </summary>
    Private Sub GraphicObj_GoDraw_HeadShots(ByRef refGFX As Graphics, ByVal uc_playerCntrl_Calling As Boolean, ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer)

        Dim sPlayerName As String = ""
        Dim sHeadShotPath As String = ""
        ' Home lookups pass True and guest lookups pass False to the search helpers. The guest
        ' branch also swallows any exception raised by the control.
        If myGFXObjTyp = ObjTypes.StatCrew_Headshot_Home Then
            'FOR ALL HEADSHOTS...FIRST LOOK AT THE TMP FOLDER 

            If glob_FileExists(frmUI.UcStatCrew1.SelectedPlayer_Home_HeadShotImagePath) = True Then
                sHeadShotPath = frmUI.UcStatCrew1.SelectedPlayer_Home_HeadShotImagePath
            Else
                sPlayerName = frmUI.UcStatCrew1.SelectedPlayer_Home
                If sPlayerName.Trim <> "" Then
                    '1.) LOOK IN THE ROSTER DIR FIRST
                    frmUI.UcStatCrew1.SearchRosterForThisName(sPlayerName, sHeadShotPath, True)
                    If sHeadShotPath.Trim = "" Then
                        '2.) LOOK IN HEADSHOT DIR
                        frmUI.UcStatCrew1.SearchHeadshotDirForThisName(sPlayerName, sHeadShotPath, True)
                    End If
                End If
            End If
        Else
            'GUEST
            Try
                If glob_FileExists(frmUI.UcStatCrew1.SelectedPlayer_Guest_HeadShotImagePath) = True Then
                    sHeadShotPath = frmUI.UcStatCrew1.SelectedPlayer_Guest_HeadShotImagePath
                Else
                    sPlayerName = frmUI.UcStatCrew1.SelectedPlayer_Guest
                    If sPlayerName.Trim <> "" Then
                        '1.) LOOK IN THE ROSTER DIR FIRST
                        frmUI.UcStatCrew1.SearchRosterForThisName(sPlayerName, sHeadShotPath, False)
                        If sHeadShotPath.Trim = "" Then
                            '2.) LOOK IN HEADSHOT DIR
                            frmUI.UcStatCrew1.SearchHeadshotDirForThisName(sPlayerName, sHeadShotPath, False)
                        End If
                    End If

                End If
            Catch ex As Exception
            End Try

        End If
        Dim myImg As Image = Nothing
        Dim myOptimal As Bitmap = Nothing
        Dim bBadPath As Boolean = False
        Try
            If glob_FileExists(sHeadShotPath) = False Then
                bBadPath = True
            Else
                bBadPath = False
            End If
        Catch ex As Exception
            bBadPath = True
        End Try
        If bBadPath = False And sHeadShotPath <> "" Then
            Dim myHeadShotFileInfo As System.IO.FileInfo
            Try
                myHeadShotFileInfo = New System.IO.FileInfo(sHeadShotPath)
            Catch ex As Exception
                myHeadShotFileInfo = Nothing
            End Try
            If Not myHeadShotFileInfo Is Nothing Then
                ' MediaDir gets a trailing backslash written back, as in
                ' myGFXObjTyp_Image_ReturnPath.
                If MediaDir.EndsWith("\") = False Then MediaDir = MediaDir & "\"
                If glob_FileExists(MediaDir & "headshots\" & myHeadShotFileInfo.Name) Then
                    sHeadShotPath = MediaDir & "headshots\" & myHeadShotFileInfo.Name
                Else
                    GoTo NOMEDIA_OR_HEADSHOT
                End If
            End If

        End If

        Try
            If glob_FileExists(sHeadShotPath) = False Then
                bBadPath = True
            Else
                bBadPath = False
            End If
        Catch ex As Exception
            bBadPath = True
        End Try
        If bBadPath = False Then

            myImg = SafeImageFromFile(sHeadShotPath)
            If Not myImg Is Nothing Then
                Try
                    ' An empty 32-bit ARGB bitmap of the image's size is made and given the
                    ' image's resolution; the image is copied into it further down.
                    myOptimal = New Bitmap(myImg.Width, myImg.Height, Imaging.PixelFormat.Format32bppArgb)
                Catch ex As Exception
                    myOptimal = Nothing
                End Try
                If myOptimal Is Nothing Then GoTo NOMEDIA_OR_HEADSHOT
                Try
                    myOptimal.SetResolution(myImg.HorizontalResolution, myImg.VerticalResolution)
                Catch ex As Exception
                End Try
            End If


        Else
            'NO MATCH
            If uc_playerCntrl_Calling = False Then
                'DISPLAY SOME GENERIC HEADSHOT
                If myGFXObjTyp = ObjTypes.StatCrew_Headshot_Home Then
                    Try
                        ' The resource image is cloned and then copied into a new Bitmap. Using
                        ' disposes both temporaries, leaving myImg as the only image this method
                        ' must free.
                        Using resImg As Bitmap = My.Resources.HomeHead, resClone As Bitmap = CType(resImg.Clone, Bitmap)
                            myImg = New Bitmap(resClone)
                        End Using
                    Catch ex As Exception
                        myImg = Nothing
                    End Try

                    If myImg Is Nothing Then GoTo NOMEDIA_OR_HEADSHOT

                    Try
                        myOptimal = New Bitmap(myImg.Width, myImg.Height, Imaging.PixelFormat.Format32bppArgb)
                    Catch ex As Exception
                        myOptimal = Nothing
                    End Try
                    If myOptimal Is Nothing Then GoTo NOMEDIA_OR_HEADSHOT
                    Try
                        myOptimal.SetResolution(myImg.HorizontalResolution, myImg.VerticalResolution)
                    Catch ex As Exception
                    End Try
                Else
                    Try
                        Using resImg As Bitmap = My.Resources.VisitorHead, resClone As Bitmap = CType(resImg.Clone, Bitmap)
                            myImg = New Bitmap(resClone)
                        End Using
                    Catch ex As Exception
                        myImg = Nothing
                    End Try

                    If myImg Is Nothing Then GoTo NOMEDIA_OR_HEADSHOT

                    Try
                        myOptimal = New Bitmap(myImg.Width, myImg.Height, Imaging.PixelFormat.Format32bppArgb)
                    Catch ex As Exception
                        myOptimal = Nothing
                    End Try

                    If myOptimal Is Nothing Then GoTo NOMEDIA_OR_HEADSHOT
                    Try
                        myOptimal.SetResolution(myImg.HorizontalResolution, myImg.VerticalResolution)
                    Catch ex As Exception
                    End Try
                End If


            End If


        End If
        ' Both bitmaps are required. A player render with no file arrives here with neither and
        ' draws nothing.
        If Not myOptimal Is Nothing And Not myImg Is Nothing Then

            Dim myGFX As Graphics = Nothing
            Try
                myGFX = Graphics.FromImage(myOptimal)
            Catch ex As Exception
                myGFX = Nothing
            End Try
            If Not myGFX Is Nothing Then
                myGFX.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                myGFX.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                myGFX.InterpolationMode = Drawing2D.InterpolationMode.Low
                myGFX.CompositingMode = Drawing2D.CompositingMode.SourceOver
                myGFX.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed
                Try
                    myGFX.DrawImage(myImg, 0, 0)
                    myGFX.Dispose()
                Catch ex As Exception
                End Try
                myGFX = Nothing
            End If
            If Not myImg Is Nothing Then
                myImg.Dispose()
                myImg = Nothing
            End If
            Dim myDest As New Rectangle
            If myRectangle.Size.Height > 0 Then
                'used at export...
                If uc_playerCntrl_Calling = True Then
                    Dim myDestPoint As New Point(myRectangle.Location.X - OverlayLocationX, myRectangle.Location.Y - OverlayLocationY)
                    Try
                        ' Player renders stretch the headshot to the rectangle's size at the
                        ' overlay-relative position, unlike the image drawer, which copies at
                        ' native size.
                        refGFX.DrawImage(myOptimal, New Rectangle(myDestPoint.X, myDestPoint.Y, myRectangle.Width, myRectangle.Height))

                    Catch ex As Exception
                    End Try

                Else
                    Try
                        refGFX.DrawImage(myOptimal, myRectangle)
                    Catch ex As Exception
                    End Try

                End If
            Else
                ' A rectangle with no height adopts the headshot's natural size at the current
                ' location.
                myDest.Height = myOptimal.Size.Height
                myDest.Width = myOptimal.Size.Width
                myDest.Location = GraphicObjLocation
                refGFX.DrawImage(myOptimal, myDest)

                'PLAIN VANILLA IMAGE 's INIT
                myLocation = myDest.Location
                myRectangle = myDest

            End If
            myDest = Nothing
            myOptimal.Dispose()
            myOptimal = Nothing


        End If

' Exit point for paths that have nothing to draw.
NOMEDIA_OR_HEADSHOT:

    End Sub

    ''' <summary>
    ''' Draws one frame of the animator's vertical film strip, stretched into the element rectangle,
    ''' when the rule operator is SHOW_FRAME_NUMBER in any letter case. The frame number is the sum
    ''' of the rule's two parameters when both parse as integers, and 0 otherwise; a negative sum
    ''' draws nothing. Editor and player renders use the same placement, with no overlay offset.
    ''' </summary>
    Private Sub GraphicObj_GoDraw_APNG(ByRef refGFX As Graphics, ByVal uc_playerCntrl_Calling As Boolean, ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer, ByVal raTMP As clsGfxRules.ResultActions)

        If raTMP <> clsGfxRules.ResultActions.HIDE Then
            ' The operator is compared without trimming, so surrounding spaces prevent the frame
            ' from being drawn.
            If _myRule.Param_Operator IsNot Nothing AndAlso _myRule.Param_Operator.ToUpper = "SHOW_FRAME_NUMBER" Then
                If Not myGifAnimator Is Nothing Then
                    If Not myGifAnimator.bPNGFramesVertFilmStrip Is Nothing Then
                        If myGifAnimator.NumberOfFrames > 0 Then
                            Dim NdxFrame As Integer = 0
                            If _myRule.Param_Operator IsNot Nothing Then
                                If _myRule.Param_Operator.Trim <> "" Then
                                    'PARSE NUMBERS FROM ... A =>> NUMBERS OR VARIABLES => 
                                    Try
                                        Dim ACode As String = ""
                                        Dim BCode As String = ""

                                        Me._myRule.ExtractDataObjValues_ParamA(ACode)
                                        ACode = ACode.Trim()
                                        Me._myRule.ExtractDataObjValues_ParamB(BCode)
                                        BCode = BCode.Trim()
                                        ' IsNumeric accepts forms such as 2.5 that
                                        ' Integer.TryParse rejects, and those end up as frame 0.
                                        If Not String.IsNullOrEmpty(ACode) And Not String.IsNullOrEmpty(BCode) And IsNumeric(ACode) And IsNumeric(BCode) Then

                                            Dim AParsedVal As Integer = 0
                                            Dim BParsedVal As Integer = 0

                                            If Not Integer.TryParse(ACode, AParsedVal) Or Not Integer.TryParse(BCode, BParsedVal) Then
                                                'PARSE FAILED
                                                NdxFrame = 0
                                            Else
                                                ' For example, parameters 2 and 1 select frame 3.
                                                NdxFrame = AParsedVal + BParsedVal
                                            End If

                                        End If

                                    Catch ex As Exception
                                        'ERROR
                                        NdxFrame = 0
                                    End Try
                                End If
                            End If

                            'REST ASSURED that we are drawing from the direct file
                            If NdxFrame < 0 Then Exit Sub
                            'SHOW A FRAME Of THE GIF
                            Dim myAnimoRec As New Rectangle(0, NdxFrame * myGifAnimator.ResizeGIFTo.Height, myGifAnimator.ResizeGIFTo.Width, myGifAnimator.ResizeGIFTo.Height)
                            ' Frames are stacked top to bottom at the ResizeGIFTo size. With
                            ' 200x100 frames, frame 3 reads the source rectangle at (0,300) sized
                            ' 200x100.
                            refGFX.DrawImage(myGifAnimator.bPNGFramesVertFilmStrip, myRectangle, myAnimoRec, GraphicsUnit.Pixel)

                        End If

                    End If

                End If

            End If
        End If

    End Sub

    Public Event RemoveGFXObj()

End Class
