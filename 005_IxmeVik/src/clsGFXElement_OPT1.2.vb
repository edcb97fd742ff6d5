' Defines one serializable canvas element: its type, rectangle, text, colors, font, media path,
' data-source bindings and rule, and the code that renders it onto a Graphics supplied by the
' caller. Property setters generally compare the new value with the old one and set IsDirty only
' on a real change. GraphicObj_GoDraw reads that flag, and a player call on a clean element reuses
' the cached TextBMP or ScaledBMP instead of rendering again. GraphicObj_GoDraw fetches live text
' for data-bound types, asks the rule whether to hide the element, then dispatches by
' GraphicObjType to a text, image, live-window, background, headshot or film-strip routine, and
' finally draws the designer handles. Each routine separates a player call, which positions
' relative to the overlay origin, from a designer call, which uses the element's own coordinates
' and may apply zoom.
Imports System.Xml.Serialization
Imports System.IO
''' <summary>
''' Public read/write properties hold the persisted state. Fields tagged XmlIgnore hold bitmaps and
''' render snapshots that are rebuilt on demand. IsDirty starts True, so a new element renders fully
''' on its first draw.
''' </summary>
<Serializable()> Public Class clsGFXElement_OPT1


    ''' <summary>
    ''' CType in GraphicObj_GoDraw converts these values by number to clsGFXElement.ObjTypes, so
    ''' each value here must match that enumeration's member of the same meaning for the data
    ''' lookups to fire. DynamicObj (100) is never stored through the property, because the
    ''' GraphicObjType setter turns it into RTD1.
    ''' </summary>
    Public Enum ObjTypes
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
        DynamicObj = 100

    End Enum

    ''' <summary>
    ''' Set True by setters on a real change and by image-path resolution. Cleared only at the end
    ''' of a full GraphicObj_GoDraw and by a successful CreateScaledBitmap. While it is False, a
    ''' player call can redraw a text or image element from its cached bitmap.
    ''' </summary>
    <XmlIgnore> Public Property IsDirty As Boolean = True

    ''' <summary>
    ''' Plain description of a font as a family name, an em size in points and style bits.
    ''' GraphicObjFont exposes this instead of the private Font, and UpdateMyFont turns it back into
    ''' a Font. FontStyle holds the integer value of the FontStyle flags, e.g. 3 for Bold plus
    ''' Italic. The defaults match the font created in New.
    ''' </summary>
    <Serializable()> Public Class clsFont
        Private sFN As String = "Times New Roman"
        Private iFS As Single = 14
        Private iFSty As Integer = 0
        Public Property FontFamilyName As String
            Get
                Return sFN
            End Get
            Set(value As String)
                sFN = value
            End Set
        End Property
        Public Property FontSize As Single
            Get
                Return iFS
            End Get
            Set(value As Single)
                iFS = value
            End Set
        End Property

        Public Property FontStyle As Integer
            Get
                Return iFSty
            End Get
            Set(value As Integer)
                iFSty = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' The members take their values from StringAlignment, so GraphicObj_GoDraw_Text can cast
    ''' TextAlignment straight to StringAlignment. For left-to-right text, Near, Center and Far mean
    ''' left, centred and right.
    ''' </summary>
    Public Enum Alignment
        AlignLeft = StringAlignment.Near
        AlignCenter = StringAlignment.Center
        AignRight = StringAlignment.Far
    End Enum

    ''' <summary>
    ''' Cached rendering of the text with a 3-pixel margin on every side. It is built by
    ''' GraphicObj_GoDraw_Text and drawn by DrawCachedText.
    ''' </summary>
    <XmlIgnore> Public TextBMP As Bitmap
    ''' <summary>
    ''' Snapshot of the inputs TextBMP was last rendered from. GraphicObj_GoDraw_Text compares the
    ''' current settings with these to decide whether to rebuild, and GraphicObj_GoDraw compares
    ''' freshly fetched data values with _lastDrawnText to set IsDirty.
    ''' </summary>
    <XmlIgnore> Dim _lastDrawnText As String = ""
    <XmlIgnore> Dim _lastTextColor As Integer = 0
    <XmlIgnore> Dim _lastTextColor2 As Integer = 0
    <XmlIgnore> Dim _lastStrokeColor As Integer = 0
    <XmlIgnore> Dim _lastFont As Font = Nothing
    <XmlIgnore> Dim _lastRectangle As Rectangle
    <XmlIgnore> Dim _lastShowDropShadow As Boolean = False
    <XmlIgnore> Dim _lastUseAntiAlias As Boolean = True
    <XmlIgnore> Dim _lastTextAlign As Alignment
    ''' <summary>
    ''' Path that ScaledBMP was last built from. It is reset to an empty string whenever the media
    ''' path changes, so the early-return test in CreateScaledBitmap fails and the bitmap is
    ''' rebuilt.
    ''' </summary>
    <XmlIgnore> Dim _lastMediaPath As String = ""
    ''' <summary>
    ''' Draw context passed from GraphicObj_GoDraw to GraphicObj_GoDraw_Text, whose signature
    ''' carries only the text. It must be assigned before each text render, or DrawCachedText places
    ''' the bitmap using the previous call's mode and offset.
    ''' </summary>
    <XmlIgnore> Dim _textDrawLive As Boolean = False
    <XmlIgnore> Dim _textOverlayX As Integer = 0
    <XmlIgnore> Dim _textOverlayY As Integer = 0

    ''' <summary>
    ''' Created together with the element, so rule checks in the draw path have an object to read.
    ''' The Rule setter marks the element dirty even when the same object is assigned again.
    ''' </summary>
    Dim _myRule As New clsGfxRules
    Public Property Rule As clsGfxRules
        Get
            Return _myRule
        End Get
        Set(value As clsGfxRules)
            _myRule = value
            IsDirty = True
        End Set
    End Property

    ''' <summary>
    ''' Names of the four built-in date and time formats. The index of a name is the value
    ''' SystemDateTimeSelection uses, e.g. 2 selects the short date pattern in
    ''' myGFXObjTyp_ReturnTextValue. The getter returns this array itself, so any change a caller
    ''' makes to its entries is seen by later readers.
    ''' </summary>
    Private mySystemDateTimeFormats As String() = New String() {"System.ShortTime", "System.LongTime", "System.ShortDate", "System.LongDate"}
    Public ReadOnly Property SystemDateTimeFormats As String()
        Get
            Return mySystemDateTimeFormats
        End Get
    End Property

    ''' <summary>
    ''' Canvas bounds. Only the width is read here, to choose larger resize handles on canvases
    ''' wider than 2000 pixels.
    ''' </summary>
    Private myParentCanvas As Rectangle

    Public Property ParentCanvasRectangle As Rectangle
        Get
            Return myParentCanvas
        End Get
        Set(value As Rectangle)
            ' Like the other value setters, this exits early on an equal value, so IsDirty is
            ' raised only by a real change.
            If myParentCanvas.Equals(value) Then Exit Property
            myParentCanvas = value
            IsDirty = True
        End Set
    End Property

    Private myTxtAlign As Alignment
    Public Property TextAlignment As Alignment
        Get
            Return myTxtAlign
        End Get
        Set(value As Alignment)
            If myTxtAlign <> value Then
                myTxtAlign = value
                IsDirty = True
            End If
        End Set
    End Property

    Private myShowDropShadow As Boolean
    Public Property ShowDropShadow As Boolean
        Get
            Return myShowDropShadow
        End Get
        Set(value As Boolean)
            If myShowDropShadow <> value Then
                myShowDropShadow = value
                IsDirty = True
            End If
        End Set
    End Property

    Private myUseAntiAlias As Boolean = True
    ''' <summary>
    ''' Chooses AntiAlias or None smoothing when text paths are filled. The text cache is rebuilt
    ''' when this differs from the value last rendered.
    ''' </summary>
    Public Property ShowAntiAlias As Boolean
        Get
            Return myUseAntiAlias
        End Get
        Set(value As Boolean)
            If myUseAntiAlias <> value Then
                myUseAntiAlias = value
                IsDirty = True
            End If
        End Set
    End Property

    Private myWordWrap As Boolean = True
    ''' <summary>
    ''' When False, GraphicObj_GoDraw_Text shrinks the font in 2-point steps until the text fits the
    ''' rectangle width. When True, the font size is left as set.
    ''' </summary>
    Public Property UseWordWrap As Boolean
        Get
            Return myWordWrap
        End Get
        Set(value As Boolean)
            If myWordWrap <> value Then
                myWordWrap = value
                IsDirty = True
            End If
        End Set
    End Property

    Private myDrawBoundingRec As Boolean
    ''' <summary>
    ''' Designer only: makes GraphicObj_GoDraw_AlignmentPoints draw a dashed outline and six resize
    ''' handles around the rectangle.
    ''' </summary>
    Public Property DrawBoundingRectangle As Boolean
        Get
            Return myDrawBoundingRec
        End Get
        Set(value As Boolean)
            If myDrawBoundingRec <> value Then
                myDrawBoundingRec = value
                IsDirty = True
            End If
        End Set
    End Property

    Private myForceUpperCase As Boolean = False
    ''' <summary>
    ''' Applied inside myGFXObjTyp_ReturnTextValue. It affects the text as drawn, including text
    ''' computed by a rule, but never the stored GraphicObjText.
    ''' </summary>
    Public Property ForceUpperCase As Boolean
        Get
            Return myForceUpperCase
        End Get
        Set(value As Boolean)
            If myForceUpperCase <> value Then
                myForceUpperCase = value
                IsDirty = True
            End If
        End Set
    End Property


    Private myName As String = ""
    Public Property GraphicObjName As String
        Get
            Return myName
        End Get
        Set(value As String)
            If myName <> value Then
                myName = value
                IsDirty = True
            End If
        End Set
    End Property

    Private myParentSize As Size
    ''' <summary>
    ''' Used by the live-window and background layers as the draw size when the element has no
    ''' height yet.
    ''' </summary>
    Public Property GraphicObjParentSize As Size
        Get
            Return myParentSize
        End Get
        Set(value As Size)
            If myParentSize.Equals(value) Then Exit Property
            myParentSize = value
            IsDirty = True
        End Set
    End Property

    Private myGFXObjTyp As ObjTypes
    Private bLiveSupported As Boolean = False
    Private bBGResizeSupported As Boolean = False

    Public Property GraphicObjType As ObjTypes
        Get
            Return myGFXObjTyp
        End Get
        Set(value As ObjTypes)

            ' DynamicObj is folded into RTD1 before the comparison. Assigning DynamicObj to an
            ' element that is already RTD1 therefore leaves IsDirty as it was.
            If value = ObjTypes.DynamicObj Then value = ObjTypes.RTD1

            If myGFXObjTyp <> value Then
                myGFXObjTyp = value
                IsDirty = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gate for GraphicObj_GoDraw_LiveWindow. When False, a LiveWindow element draws nothing but
    ''' its designer handles.
    ''' </summary>
    Public Property SupportsLiveVideo As Boolean
        Get
            Return bLiveSupported
        End Get
        Set(value As Boolean)
            If bLiveSupported <> value Then
                bLiveSupported = value
                IsDirty = True
            End If
        End Set
    End Property

    Public Property SupportsBGVideoResize As Boolean
        Get
            Return bBGResizeSupported
        End Get
        Set(value As Boolean)
            If bBGResizeSupported <> value Then
                bBGResizeSupported = value
                IsDirty = True
            End If
        End Set
    End Property


    Private myText As String = ""
    Private myMediaPath As String = ""
    ''' <summary>
    ''' myLocation mirrors myRectangle.Location when set through GraphicObjLocation, and when a draw
    ''' routine makes the rectangle take a native or parent size.
    ''' </summary>
    Private myLocation As Point
    Private myRectangle As Rectangle
    ''' <summary>
    ''' Colors are stored as packed ARGB integers and converted with Color.FromArgb. The value 0 is
    ''' fully transparent black, which GraphicObj_GoDraw_Text treats, for TextColor2 only, as "same
    ''' as TextColor".
    ''' </summary>
    Private myTextColor As Integer
    Private myTextColor2 As Integer
    Private myStrokeColor As Integer

    '--------FONT
    Private myclsFont As clsFont
    ''' <summary>
    ''' The Font actually used for measuring and drawing. It is created in New, so the
    ''' GraphicObjFont getter has a font to read before any font is assigned.
    ''' </summary>
    Private myFont As Font

    ''' <summary>
    ''' Rebuilds myFont from a clsFont only when the family, size or style differs from the current
    ''' font, and marks the element dirty when it does. Input with an empty family, a size of 0 or
    ''' less, or a negative style is ignored. A Font constructor that throws is swallowed. In both
    ''' cases myFont keeps its previous value; for example, a size of 0 leaves the old font in
    ''' place.
    ''' </summary>
    Private Sub UpdateMyFont(ByVal clsFnt As clsFont)
        If clsFnt.FontFamilyName <> "" And clsFnt.FontSize > 0 And clsFnt.FontStyle > -1 Then
            Try
                Dim FontFamilyName As String = clsFnt.FontFamilyName
                Dim FontEmSize As Single = clsFnt.FontSize
                Dim FontStyle As FontStyle = CType(clsFnt.FontStyle, FontStyle)
                If myFont IsNot Nothing Then
                    If myFont.Name <> FontFamilyName Or myFont.Size <> FontEmSize Or myFont.Style <> FontStyle Then
                        myFont = New Font(FontFamilyName, FontEmSize, FontStyle)
                        IsDirty = True
                    End If
                Else
                    myFont = New Font(FontFamilyName, FontEmSize, FontStyle)
                    IsDirty = True
                End If
                FontFamilyName = Nothing
                FontEmSize = Nothing
                FontStyle = Nothing
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' The getter builds a clsFont from myFont on first use and afterwards returns that same
    ''' object. Editing the returned object's properties does not change myFont; only assigning a
    ''' clsFont through the setter runs UpdateMyFont.
    ''' </summary>
    Public Property GraphicObjFont As clsFont
        Get
            If myclsFont Is Nothing Then
                myclsFont = New clsFont
                ' Copies the family name, size and style flags of the font in use, so the returned
                ' description matches what is drawn.
                myclsFont.FontFamilyName = myFont.FontFamily.Name.ToString
                myclsFont.FontSize = myFont.Size
                myclsFont.FontStyle = myFont.Style
                Return myclsFont
            Else
                Return myclsFont
            End If
        End Get
        Set(value As clsFont)
            myclsFont = value
            UpdateMyFont(myclsFont)
        End Set
    End Property

    '------------------

    Public Property GraphicObjText As String
        Get
            Return myText
        End Get
        Set(value As String)
            If myText <> value Then
                myText = value
                IsDirty = True
            End If
        End Set
    End Property

    Public Sub GraphicObj_Select()

    End Sub

    Public Property GraphicObjMediaPath As String
        Get
            Return myMediaPath
        End Get
        Set(value As String)
            If myMediaPath <> value Then
                myMediaPath = value
                ' Clearing _lastMediaPath makes CreateScaledBitmap skip its early return even when
                ' the target size is unchanged.
                _lastMediaPath = ""
                IsDirty = True
            End If
        End Set
    End Property

    Public Property GraphicObjLocation As Point
        Get
            Return myLocation
        End Get
        Set(value As Point)
            If myLocation.Equals(value) Then Exit Property
            ' Moving the location also moves myRectangle, which is what the draw code positions
            ' by. The reverse does not happen: GraphicObjRectangle leaves myLocation unchanged.
            myLocation = value
            myRectangle.Location = value
            IsDirty = True
        End Set
    End Property

    Public Property GraphicObjRectangle As Rectangle
        Get
            Return myRectangle
        End Get
        Set(value As Rectangle)
            If myRectangle.Equals(value) Then Exit Property
            myRectangle = value
            IsDirty = True
        End Set
    End Property

    Public Property GraphicObjTextColor As Integer
        Get
            Return myTextColor
        End Get
        Set(value As Integer)
            If myTextColor <> value Then
                myTextColor = value
                IsDirty = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' A value of 0 means no gradient: GraphicObj_GoDraw_Text then uses TextColor at both ends of
    ''' the vertical fill.
    ''' </summary>
    Public Property GraphicObjTextColor2 As Integer
        Get
            Return myTextColor2
        End Get
        Set(value As Integer)
            If myTextColor2 <> value Then
                myTextColor2 = value
                IsDirty = True
            End If
        End Set
    End Property

    Public Property GraphicObjTextStrokeColor As Integer
        Get
            Return myStrokeColor
        End Get
        Set(value As Integer)
            If myStrokeColor <> value Then
                myStrokeColor = value
                IsDirty = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' DynamicSRCDataField is the zero-based index into the chosen data source's field list, read
    ''' by myGFXObjTyp_ReturnTextValue. DynamicSRCDesc and DynamicSRCAttrib are not read by this
    ''' class.
    ''' </summary>
    Private myDyn_Desc As String
    Private myDyn_DF As Integer
    Private myDyn_DA As Integer

    Public Property DynamicSRCDesc As String
        Get
            Return myDyn_Desc
        End Get
        Set(value As String)
            If myDyn_Desc <> value Then
                myDyn_Desc = value
                IsDirty = True
            End If
        End Set
    End Property
    Public Property DynamicSRCDataField As Integer
        Get
            Return myDyn_DF
        End Get
        Set(value As Integer)
            If myDyn_DF <> value Then
                myDyn_DF = value
                IsDirty = True
            End If
        End Set
    End Property
    Public Property DynamicSRCAttrib As Integer
        Get
            Return myDyn_DA
        End Get
        Set(value As Integer)
            If myDyn_DA <> value Then
                myDyn_DA = value
                IsDirty = True
            End If
        End Set
    End Property

    Public sStatCrewPlayerNumber As String = ""

    Dim myPNGDir As String
    <XmlIgnore()> Public PNGs As FileInfo()
    Dim PNG_Pointer As Integer
    Public Property PNG_Sequence_Directory As String
        Get
            Return myPNGDir
        End Get
        Set(value As String)
            If myPNGDir <> value Then
                ' A new directory value is kept only when BuildPNGArray finds at least one .png
                ' file. Otherwise the old value stays and IsDirty is not touched.
                If BuildPNGArray(value) Then
                    myPNGDir = value
                    IsDirty = True
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Treats its argument as a file path and searches the folder that contains it:
    ''' "D:\seq\frame001.png" makes it list D:\seq for *.png, while a folder path such as "D:\seq"
    ''' makes it search D:\. The Integer results 0 and 1 convert to False and True. An empty path, a
    ''' path FileInfo rejects, a folder that cannot be listed, or a folder with no .png files all
    ''' give False.
    ''' </summary>
    Private Function BuildPNGArray(ByVal SamplePNGPath As String) As Boolean
        If SamplePNGPath <> "" Then
            Dim myF As FileInfo = Nothing
            Try
                myF = New FileInfo(SamplePNGPath)
            Catch ex As Exception
                myF = Nothing
            End Try
            If myF Is Nothing Then
                Return 0
            Else
                Dim myPNGs As FileInfo() = Nothing
                Try
                    myPNGs = myF.Directory.GetFiles("*.png")
                Catch ex As Exception
                    myPNGs = Nothing
                End Try
                If myPNGs Is Nothing Then
                    Return 0
                Else
                    If myPNGs.Length <= 0 Then
                        Return 0
                    Else
                        Return 1
                    End If
                End If
            End If
        Else
            Return 0
        End If
    End Function

    Dim myPNGLoop As Boolean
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

    ''' <summary>
    ''' -1 is the default before a web variable is chosen.
    ''' </summary>
    Dim myWebVBLNumber As Integer = -1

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

    ''' <summary>
    ''' -1 means no format is chosen. myGFXObjTyp_ReturnTextValue leaves the text unchanged for any
    ''' value outside 0 to 3.
    ''' </summary>
    Dim mySystemDateTimeSelection As Integer = -1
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

    Dim myAudioClip As String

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

    ''' <summary>
    ''' Declared with upper bound 9, so it holds ten slots, indexes 0 through 9, each Nothing until
    ''' filled.
    ''' </summary>
    Public PieSlice(9) As clsPieChart.Slice

    ''' <summary>
    ''' Write-once: the setter accepts a value only while the field still holds its initial -1.
    ''' Later assignments are ignored and IsDirty is not touched.
    ''' </summary>
    Dim myBaseTime As Long = -1
    Public Property BaseTimeTicks As Long
        Get
            Return myBaseTime
        End Get
        Set(value As Long)
            If myBaseTime = -1 Then
                myBaseTime = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored as the millisecond value times 1,000,000 and divided back on read, so 250 is kept as
    ''' 250,000,000 and reads back as 250. A setting above about 9.2 trillion overflows the Long
    ''' multiplication and throws OverflowException.
    ''' </summary>
    Dim myTimeLineDelay_ticks As Long = 0
    Public Property TimeLine_AppearDelay_ms As Long
        Get
            Return CLng(myTimeLineDelay_ticks / 1000000)
        End Get
        Set(value As Long)
            Dim vTmp As Long = value * 1000000
            If myTimeLineDelay_ticks <> vTmp Then
                myTimeLineDelay_ticks = vTmp
                IsDirty = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Supplies the vertical frame strip, the frame count and the frame size that
    ''' GraphicObj_GoDraw_APNG cuts frames from.
    ''' </summary>
    Dim myGifAnimator As New clsGifAnimator
    Public Property Gif_Animatior As clsGifAnimator
        Get
            Return myGifAnimator
        End Get
        Set(value As clsGifAnimator)
            myGifAnimator = value
            IsDirty = True
        End Set
    End Property

    ''' <summary>
    ''' Parameterless constructor, as XML deserialization requires. It also creates the initial font
    ''' that GraphicObjFont and the text renderer rely on.
    ''' </summary>
    Public Sub New()
        myFont = New Font("Times New Roman", 14, FontStyle.Regular)
    End Sub

    ''' <summary>
    ''' Builds ScaledBMP by stretching the whole source image to exactly iDesiredWidth by
    ''' iDesiredHeight, ignoring aspect ratio. For example, a 400x300 file requested at 200x200 is
    ''' scaled by 0.5 across and by about 0.67 down. On success it records the path and clears
    ''' IsDirty. A False result can leave a new, blank ScaledBMP behind, for example when the file
    ''' cannot be decoded, which is why myGFXObjTyp_Image_DrawImage disposes it on failure.
    ''' </summary>
    Public Function CreateScaledBitmap(ByVal sImgSrc As String, ByVal iDesiredWidth As Integer, ByVal iDesiredHeight As Integer) As Boolean
        ' All conditions must hold for the early return. Because every property change sets
        ' IsDirty, any edit forces a rebuild, even for the same file and size.
        If _lastMediaPath = sImgSrc AndAlso ScaledBMP IsNot Nothing AndAlso ScaledBMP.Width = iDesiredWidth AndAlso ScaledBMP.Height = iDesiredHeight AndAlso Not IsDirty Then
            Return True
        End If

        ' A Nothing path or a width or height of 0 or less returns False here and leaves the
        ' existing ScaledBMP untouched.
        If sImgSrc IsNot Nothing And iDesiredWidth > 0 And iDesiredHeight > 0 Then
            If sImgSrc.Trim <> "" And File.Exists(sImgSrc) Then
                ' The old bitmap is released before it is replaced, even if the allocation below
                ' then fails.
                If ScaledBMP IsNot Nothing Then ScaledBMP.Dispose()
                Try
                    ScaledBMP = New Bitmap(iDesiredWidth, iDesiredHeight, Imaging.PixelFormat.Format32bppArgb)
                Catch ex As Exception
                    ScaledBMP = Nothing
                End Try
                If ScaledBMP Is Nothing Then Return False

                Dim scaledGFX As Graphics = Nothing
                Try
                    scaledGFX = Graphics.FromImage(ScaledBMP)
                Catch ex As Exception
                    scaledGFX = Nothing
                End Try
                If scaledGFX Is Nothing Then Return False

                ' These settings favour speed: InterpolationMode.Low gives the fastest, coarsest
                ' resample, so scaled images can look blocky. Raise it if quality matters more
                ' than per-frame cost.
                scaledGFX.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                scaledGFX.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                scaledGFX.InterpolationMode = Drawing2D.InterpolationMode.Low
                scaledGFX.CompositingMode = Drawing2D.CompositingMode.SourceOver
                scaledGFX.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed

                Dim srcImage As Image = modGlobals.SafeImageFromFile(sImgSrc)
                ' A load failure releases the Graphics but leaves the new blank ScaledBMP
                ' assigned.
                If srcImage Is Nothing Then scaledGFX.Dispose() : Return False

                ' The source rectangle covers the full image in pixels, so the image is only
                ' scaled, never cropped.
                Dim srcRect As New Rectangle(0, 0, srcImage.Width, srcImage.Height)
                Dim destRect As New Rectangle(0, 0, iDesiredWidth, iDesiredHeight)
                Dim bDrawFailed As Boolean
                Try
                    scaledGFX.DrawImage(srcImage, destRect, srcRect, GraphicsUnit.Pixel)
                    scaledGFX.Dispose() : scaledGFX = Nothing
                    srcImage.Dispose() : srcImage = Nothing
                Catch ex As Exception
                    bDrawFailed = True
                    If scaledGFX IsNot Nothing Then scaledGFX.Dispose()
                    If srcImage IsNot Nothing Then srcImage.Dispose()
                End Try

                ' IsDirty is cleared here as well as in GraphicObj_GoDraw, so a later identical
                ' call takes the early return.
                If Not bDrawFailed Then
                    _lastMediaPath = sImgSrc
                    IsDirty = False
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

    ''' <summary>
    ''' Inside this method myText and myGFXObjTyp are the parameters, not the fields. GoDraw passes
    ''' a local copy of the field myText ByRef for the real draw and a local for the dirty check. A type not
    ''' handled below leaves the incoming text unchanged.
    ''' </summary>
    Private Sub myGFXObjTyp_ReturnTextValue(ByVal myGFXObjTyp As clsGFXElement.ObjTypes, ByRef myText As String)

        ' The source blocks below are tested one after another, and at most one matches a given
        ' type. A missing field list gives the literal "Error", and an index past the end gives an
        ' empty string. A failing lookup also gives an empty string: with DynamicSRCDataField =
        ' -1, Count > -1 passes but Item(-1) throws, and the Catch sets "".
        If myGFXObjTyp = clsGFXElement.ObjTypes.StatCrewObj Then
            If frmUI.UcStatCrew1.StatCrew_Data_Field_Values Is Nothing Then
                myText = "Error"
            Else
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

        ' Web variables are fetched by WebVariableNumber through GetVBL on a throwaway classVBL
        ' instance. A Nothing result gives an empty string.
        If myGFXObjTyp = clsGFXElement.ObjTypes.WebVariable Then
            Dim tmpWebVBL As New clsWebVBLs.classVBL
            tmpWebVBL = tmpWebVBL.GetVBL(myWebVBLNumber)
            If tmpWebVBL Is Nothing Then
                myText = ""
            Else
                myText = tmpWebVBL.VBLValue
                tmpWebVBL = Nothing
            End If
        End If

        ' RTD sources are indexed the same way as the StatCrewObj ones, but they read the
        ' GetConsoleDataFields array, and a Nothing entry becomes an empty string.
        If myGFXObjTyp = clsGFXElement.ObjTypes.RTD1 Then
            If frmUI.UcExternalData1.GetConsoleDataFields Is Nothing Then
                myText = "Error"
            Else
                If frmUI.UcExternalData1.GetConsoleDataFields.Length > Me.DynamicSRCDataField Then
                    Try
                        myText = frmUI.UcExternalData1.GetConsoleDataFields(Me.DynamicSRCDataField)
                        If myText Is Nothing Then myText = ""
                    Catch ex As Exception
                        myText = ""
                    End Try
                Else
                    myText = ""
                End If
            End If
        End If

        If myGFXObjTyp = clsGFXElement.ObjTypes.RTD2 Then
            If frmUI.UcExternalData2.GetConsoleDataFields Is Nothing Then
                myText = "Error"
            Else
                If frmUI.UcExternalData2.GetConsoleDataFields.Length > Me.DynamicSRCDataField Then
                    Try
                        myText = frmUI.UcExternalData2.GetConsoleDataFields(Me.DynamicSRCDataField)
                        If myText Is Nothing Then myText = ""
                    Catch ex As Exception
                        myText = ""
                    End Try
                Else
                    myText = ""
                End If
            End If
        End If

        ' Formats the current time with the current culture's patterns. Selections 0 to 3 follow
        ' the order of SystemDateTimeFormats; for example, 1 gives the long time pattern. That
        ' pattern changes every second, so GraphicObj_GoDraw marks such an element dirty on each
        ' new second.
        If myGFXObjTyp = clsGFXElement.ObjTypes.SystemDateTime Then
            If mySystemDateTimeSelection >= 0 Then
                Select Case mySystemDateTimeSelection
                    Case 0
                        myText = DateTime.Now.ToString(Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern)
                    Case 1
                        myText = DateTime.Now.ToString(Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern)
                    Case 2
                        myText = DateTime.Now.ToString(Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern)
                    Case 3
                        myText = DateTime.Now.ToString(Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongDatePattern)
                End Select
            End If
        End If

        ' A rule whose operator contains CALC_ (any letter case, surrounding blanks ignored)
        ' replaces whatever the source lookup produced, because this check runs after the lookups.
        If Me._myRule.Param_Operator IsNot Nothing Then
            If Me._myRule.Param_Operator.Trim <> "" Then
                If Me._myRule.Param_Operator.Trim.ToUpper.Contains("CALC_") Then
                    myText = Me._myRule.ReturnTextValue
                End If
            End If
        End If

        If myText Is Nothing Then myText = ""
        ' Upper-casing runs before the <br> replacement, and the case-insensitive regex still
        ' finds the now upper-case tag. It swaps each <br> for CRLF, so "Home<br>Team" becomes two
        ' lines.
        If myForceUpperCase Then myText = myText.ToUpper
        If myText.ToLower.Contains("<br>") Then myText = System.Text.RegularExpressions.Regex.Replace(myText, "<br>", vbCrLf, System.Text.RegularExpressions.RegexOptions.IgnoreCase)

        If myText Is Nothing Then myText = ""
    End Sub

    ''' <summary>
    ''' Resolves myMediaPath for an image element before drawing. With an IS_AN_IMAGE_FILE rule,
    ''' parameter A is a base file name searched as name.* in the clip directory, then in its
    ''' Templates subfolder, then in a tmpStatCrew folder under local application data. The first
    ''' folder whose first match ends in .BMP, .PNG, .JPG or .APNG wins. Separately from the rule, a
    ''' media path that no longer exists is retried by file name under MediaDir\Templates.
    ''' </summary>
    Private Sub myGFXObjTyp_Image_ReturnPath()

        If Me._myRule.Param_Operator IsNot Nothing Then
            If Me._myRule.Param_Operator.Trim <> "" Then
                If Me._myRule.Param_Operator.Trim.ToUpper = "IS_AN_IMAGE_FILE" Then
                    Dim tmpPNGsubDirectory As String = ""
                    ' The parameter is used only when extraction reports success and yields a
                    ' non-blank name.
                    If Me._myRule.ExtractDataObjValues_ParamA(tmpPNGsubDirectory) Then
                        If tmpPNGsubDirectory IsNot Nothing Then
                            If tmpPNGsubDirectory.Trim <> "" Then
                                Dim clipdir As String = modGlobals.glob_ProgramSettings.ClipDirectory
                                ' An empty clip directory setting ends the whole method, which
                                ' also skips the Templates fallback at the end.
                                If String.IsNullOrEmpty(clipdir) Then Exit Sub
                                If Not clipdir.Trim.EndsWith("\") Then clipdir = clipdir & "\"
                                Dim myAImages_allFiles() As String
                                Dim isImagePresent As Boolean = False
                                Dim imageFullFilePath As String = ""
                                Try
                                    ' Only the first file that GetFiles returns is checked. If
                                    ' logo.txt is listed before logo.png, this folder yields no
                                    ' image and the next folder is tried.
                                    myAImages_allFiles = Directory.GetFiles(clipdir, tmpPNGsubDirectory & ".*")
                                Catch ex As Exception
                                    myAImages_allFiles = Nothing
                                End Try

                                If myAImages_allFiles IsNot Nothing Then
                                    If myAImages_allFiles.Length > 0 Then
                                        If myAImages_allFiles(0) IsNot Nothing Then
                                            If myAImages_allFiles(0).Trim <> "" Then
                                                If myAImages_allFiles(0).Trim.ToUpper.EndsWith(".BMP") Or myAImages_allFiles(0).Trim.ToUpper.EndsWith(".PNG") Or
                                                   myAImages_allFiles(0).Trim.ToUpper.EndsWith(".JPG") Or myAImages_allFiles(0).Trim.ToUpper.EndsWith(".APNG") Then
                                                    isImagePresent = True
                                                    imageFullFilePath = myAImages_allFiles(0)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                                ' Reached only when the clip directory gave no usable image.
                                If isImagePresent = False And imageFullFilePath = "" Then
                                    Try
                                        myAImages_allFiles = Directory.GetFiles(clipdir & "Templates", tmpPNGsubDirectory & ".*")
                                    Catch ex As Exception
                                        myAImages_allFiles = Nothing
                                    End Try
                                    If myAImages_allFiles IsNot Nothing Then
                                        If myAImages_allFiles.Length > 0 Then
                                            If myAImages_allFiles(0) IsNot Nothing Then
                                                If myAImages_allFiles(0).Trim <> "" Then
                                                    If myAImages_allFiles(0).Trim.ToUpper.EndsWith(".BMP") Or myAImages_allFiles(0).Trim.ToUpper.EndsWith(".PNG") Or
                                                       myAImages_allFiles(0).Trim.ToUpper.EndsWith(".JPG") Or myAImages_allFiles(0).Trim.ToUpper.EndsWith(".APNG") Then
                                                        isImagePresent = True
                                                        imageFullFilePath = myAImages_allFiles(0)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                                ' Last search location, under the user's local application data
                                ' folder.
                                If isImagePresent = False And imageFullFilePath = "" Then
                                    'try the tmpStat Crew directory
                                    clipdir = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\tmpStatCrew\"
                                    Try
                                        myAImages_allFiles = Directory.GetFiles(clipdir, tmpPNGsubDirectory & ".*")
                                    Catch ex As Exception
                                        myAImages_allFiles = Nothing
                                    End Try
                                    If myAImages_allFiles IsNot Nothing Then
                                        If myAImages_allFiles.Length > 0 Then
                                            If myAImages_allFiles(0) IsNot Nothing Then
                                                If myAImages_allFiles(0).Trim <> "" Then
                                                    If myAImages_allFiles(0).Trim.ToUpper.EndsWith(".BMP") Or myAImages_allFiles(0).Trim.ToUpper.EndsWith(".PNG") Or
                                                       myAImages_allFiles(0).Trim.ToUpper.EndsWith(".JPG") Or myAImages_allFiles(0).Trim.ToUpper.EndsWith(".APNG") Then
                                                        isImagePresent = True
                                                        imageFullFilePath = myAImages_allFiles(0)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                                ' Writes the field directly instead of going through
                                ' GraphicObjMediaPath, so it repeats that setter's work by hand:
                                ' it clears _lastMediaPath, drops ScaledBMP and raises IsDirty, so
                                ' the image is rescaled during this same draw.
                                If isImagePresent = True And imageFullFilePath <> "" Then
                                    If Me.myMediaPath <> imageFullFilePath Then
                                        Me.myMediaPath = imageFullFilePath
                                        Me._lastMediaPath = ""
                                        If Me.ScaledBMP IsNot Nothing Then
                                            Me.ScaledBMP.Dispose()
                                            Me.ScaledBMP = Nothing
                                        End If
                                        Me.IsDirty = True
                                    End If
                                End If

                            End If
                        End If
                    End If


                End If
            End If
        End If
        ' Fallback for moved files: only the file name is kept and looked up under
        ' MediaDir\Templates. For example, C:\old\logo.png becomes MediaDir\Templates\logo.png if
        ' that file exists. An empty or invalid path makes the FileInfo constructor throw, and the
        ' Catch skips the lookup.
        If Not File.Exists(Me.myMediaPath) Then
            Dim myImageFileOnly As FileInfo = Nothing
            Try
                myImageFileOnly = New FileInfo(Me.myMediaPath)
            Catch ex As Exception
                myImageFileOnly = Nothing
            End Try
            If myImageFileOnly IsNot Nothing Then
                ' Appends the missing backslash to the shared MediaDir itself, not to a local
                ' copy, so the change is visible to later readers.
                If Not MediaDir.EndsWith("\") Then MediaDir = MediaDir & "\"
                If File.Exists(MediaDir & "Templates\" & myImageFileOnly.Name) Then
                    Me.myMediaPath = MediaDir & "Templates\" & myImageFileOnly.Name
                    Me._lastMediaPath = ""
                    Me.IsDirty = True
                End If
            End If
        End If

    End Sub

    <XmlIgnore()> Public ScaledBMP As Bitmap
    ''' <summary>
    ''' Draws an image element, preferring a ScaledBMP sized exactly to myRectangle. The cache is
    ''' rebuilt when it is missing or when its size or source path no longer matches. If that fails,
    ''' the file is decoded again and drawn from a temporary native-size copy. Player calls position
    ''' relative to the overlay origin: a rectangle at (100,50) with overlay (80,40) draws at
    ''' (20,10). Designer calls use the rectangle's own position.
    ''' </summary>
    Private Sub myGFXObjTyp_Image_DrawImage(ByRef refGFX As Graphics, ByVal uc_playerCntrl_Calling As Boolean, ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer)
        If ScaledBMP Is Nothing Then
            If Not CreateScaledBitmap(myMediaPath, Me.myRectangle.Width, Me.myRectangle.Height) Then
                ' A failed build may still have left a blank bitmap, so it is disposed rather than
                ' drawn.
                If ScaledBMP IsNot Nothing Then ScaledBMP.Dispose()
                ScaledBMP = Nothing
            End If
        Else
            ' Any mismatch in width or height, or a changed source path, triggers a rescale.
            If Not ScaledBMP.Width = Me.myRectangle.Width Or Not ScaledBMP.Height = Me.myRectangle.Height Or _lastMediaPath <> myMediaPath Then
                If Not CreateScaledBitmap(myMediaPath, Me.myRectangle.Width, Me.myRectangle.Height) Then
                    ScaledBMP.Dispose()
                    ScaledBMP = Nothing
                End If
            End If
        End If

        'Try again
        If ScaledBMP Is Nothing Then
            Dim myImage As Image = modGlobals.SafeImageFromFile(myMediaPath)
            If myImage IsNot Nothing Then
                ' Copies the decoded image into a 32-bit ARGB bitmap at its native pixel size and
                ' keeps its resolution, so the copy has the same physical size as the source when
                ' drawn.
                Dim newBMP As New Bitmap(myImage.Width, myImage.Height, Imaging.PixelFormat.Format32bppArgb)
                Try : newBMP.SetResolution(myImage.HorizontalResolution, myImage.VerticalResolution) : Catch ex As Exception : End Try
                Dim newGFX As Graphics = Nothing
                Try
                    newGFX = Graphics.FromImage(newBMP)
                Catch ex As Exception
                    newGFX = Nothing
                End Try
                If newGFX IsNot Nothing Then

                    newGFX.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                    newGFX.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                    newGFX.InterpolationMode = Drawing2D.InterpolationMode.Low
                    newGFX.CompositingMode = Drawing2D.CompositingMode.SourceOver
                    newGFX.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed

                    Try
                        newGFX.DrawImageUnscaled(myImage, 0, 0) : newGFX.Dispose()
                    Catch ex As Exception
                    End Try
                    newGFX = Nothing
                End If
                If myImage IsNot Nothing Then myImage.Dispose() : myImage = Nothing

                Dim rectImage As New Rectangle

                ' With a known height, the fallback honours the rectangle. The player draws the
                ' copy unscaled at the offset point, and the designer stretches it into
                ' myRectangle.
                If myRectangle.Size.Height > 0 Then
                    Dim rectPoint As Point
                    If uc_playerCntrl_Calling Then
                        rectPoint.X = Me.myRectangle.Location.X - OverlayLocationX
                        rectPoint.Y = Me.myRectangle.Location.Y - OverlayLocationY
                        Try
                            refGFX.DrawImageUnscaled(newBMP, rectPoint.X, rectPoint.Y)
                        Catch ex As Exception
                        End Try
                    Else
                        Try
                            refGFX.DrawImage(newBMP, myRectangle)
                        Catch ex As Exception
                        End Try
                    End If
                Else
                    ' A zero-height element takes the image's native size. A 640x360 file at
                    ' location (10,20) makes myRectangle (10,20,640,360), so later draws can use
                    ' the scaled cache.
                    rectImage.Height = newBMP.Size.Height : rectImage.Width = newBMP.Size.Width
                    rectImage.Location = Me.GraphicObjLocation
                    Try
                        refGFX.DrawImage(newBMP, rectImage)
                    Catch ex As Exception
                    End Try
                    Me.myLocation = rectImage.Location
                    Me.myRectangle = rectImage
                End If
                rectImage = Nothing
                newBMP.Dispose() : newBMP = Nothing
            End If
        Else
            ' ScaledBMP already has the rectangle's size, so it is drawn unscaled.
            If uc_playerCntrl_Calling Then
                Dim rectPoint As Point
                rectPoint.X = Me.myRectangle.Location.X - OverlayLocationX
                rectPoint.Y = Me.myRectangle.Location.Y - OverlayLocationY
                Try
                    refGFX.DrawImageUnscaled(ScaledBMP, rectPoint.X, rectPoint.Y)
                Catch ex As Exception
                End Try
            Else
                Try
                    refGFX.DrawImageUnscaled(ScaledBMP, New Point(Me.myRectangle.X, Me.myRectangle.Y))
                Catch ex As Exception
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Decides the result action for this draw. The rule is consulted only when its Then, Else and
    ''' Error results are all set to something other than none; otherwise the action keeps the value
    ''' it came in with. In the designer (RenderLive False) with bShowRuleResult False, the rule is
    ''' bypassed and the element is shown. GraphicObj_GoDraw passes its player flag as RenderLive.
    ''' </summary>
    Private Sub GetRuleResult(ByRef RA As clsGfxRules.ResultActions, ByVal RenderLive As Boolean, ByVal bShowRuleResult As Boolean)
        If RenderLive = False Then
            If bShowRuleResult Then
                If _myRule.ThenResult <> clsGfxRules.ThenResults.none And
                _myRule.ElseResult <> clsGfxRules.ElseResults.none And
                 _myRule.ErrorResult <> clsGfxRules.ErrorResults.none Then

                    _myRule.GetRuleResult(RA)

                End If
            Else
                RA = clsGfxRules.ResultActions.SHOW
            End If
        Else
            If _myRule.ThenResult <> clsGfxRules.ThenResults.none And
                _myRule.ElseResult <> clsGfxRules.ElseResults.none And
                 _myRule.ErrorResult <> clsGfxRules.ErrorResults.none Then
                _myRule.GetRuleResult(RA)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Draws the element onto refGFX and returns False only when refGFX is Nothing. The order of
    ''' steps matters. Data-bound text is fetched first, so a changed value can mark the element
    ''' dirty. Then the rule may hide the element. Then a clean player call may reuse a cached
    ''' bitmap. Only otherwise does the type-specific routine run. uc_playerCntrl_Calling selects
    ''' player mode (positions relative to OverlayLocationX/Y, no zoom, no handles) or designer mode
    ''' (own coordinates, zoom, triangle and handles).
    ''' </summary>
    Public Function GraphicObj_GoDraw(ByRef refGFX As Graphics, ByVal uc_playerCntrl_Calling As Boolean, ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer, ByVal Zoom As Decimal, ByVal bShowAlignmentTri As Boolean, ByVal bShowRuleResult As Boolean, Optional ByVal DataDrivenEventDesc As String = "") As Boolean
        If refGFX Is Nothing Then Return False
        ' Data-bound types fetch their current value only to compare it, trimmed, with the text
        ' last rendered. A clock that showed 10:15 and now reads 10:16 sets IsDirty, so the cache
        ' is not reused. The temporary starts as an empty string, not as myText.
        If myGFXObjTyp = ObjTypes.RTD1 Or myGFXObjTyp = ObjTypes.RTD2 Or myGFXObjTyp = ObjTypes.StatCrewObj Or myGFXObjTyp = ObjTypes.StatCrewObj2 Or myGFXObjTyp = ObjTypes.WebVariable Or myGFXObjTyp = ObjTypes.SystemDateTime Then
            Dim tmpGFXObjTxtValue As String = String.Empty
            Me.myGFXObjTyp_ReturnTextValue(CType(myGFXObjTyp, clsGFXElement.ObjTypes), tmpGFXObjTxtValue)
            If tmpGFXObjTxtValue.Trim <> _lastDrawnText.Trim Then
                IsDirty = True
            End If
        End If

        ' Starts at the enumeration's default value, and GetRuleResult may leave it there.
        Dim RA As clsGfxRules.ResultActions
        GetRuleResult(RA, uc_playerCntrl_Calling, bShowRuleResult)

        ' A hidden element returns True without drawing and leaves IsDirty as it was.
        If RA = clsGfxRules.ResultActions.HIDE Then Return True

        ' Cache shortcut for player calls on a clean element. TextObj, StatCrewObj and
        ' StatCrewObj2 reuse TextBMP, and ImageObj reuses ScaledBMP. Every other type, including
        ' RTD1, RTD2, WebVariable and SystemDateTime, and any case with no cached bitmap, falls
        ' through to a full render.
        If IsDirty = False And uc_playerCntrl_Calling Then
            Select Case myGFXObjTyp
                Case ObjTypes.MovieObj, ObjTypes.RTD1
                    'Render
                Case ObjTypes.TextObj, ObjTypes.StatCrewObj, ObjTypes.StatCrewObj2
                    If TextBMP IsNot Nothing Then
                        'Don't resize this element type.Draw cached image.
                        DrawCachedText(refGFX, uc_playerCntrl_Calling, OverlayLocationX, OverlayLocationY)
                        GraphicObj_GoDraw_AlignmentPoints(refGFX, uc_playerCntrl_Calling, bShowAlignmentTri)

                        Return True
                    End If
                Case ObjTypes.ImageObj
                    If ScaledBMP Is Nothing Then
                        'Render
                    Else
                        'Don't resize this element type.Draw cached image.
                        DrawCachedImage(refGFX, uc_playerCntrl_Calling, OverlayLocationX, OverlayLocationY)
                        GraphicObj_GoDraw_AlignmentPoints(refGFX, uc_playerCntrl_Calling, bShowAlignmentTri)

                        Return True
                    End If
                Case Else
                    'Render
            End Select
        End If

        If uc_playerCntrl_Calling = False Then
            ' ScaleTransform multiplies into refGFX's current transform, so repeated calls on one
            ' Graphics compound: zoom 1.5 applied to a Graphics already at 2.0 draws at 3.0. A
            ' zoom of 0 or less leaves the transform alone.
            If Zoom > 0 Then refGFX.ScaleTransform(Zoom, Zoom)
        End If

        Select Case myGFXObjTyp
            Case ObjTypes.TextObj, ObjTypes.RTD1, ObjTypes.StatCrewObj, ObjTypes.WebVariable, ObjTypes.SystemDateTime, ObjTypes.RTD2, ObjTypes.StatCrewObj2
                ' Starts from the stored text. TextObj is handled by no source block in
                ' myGFXObjTyp_ReturnTextValue, so it draws its own text, still with CALC_ rules,
                ' ForceUpperCase and <br> handling applied.
                Dim sDrawText As String = Me.myText
                Me.myGFXObjTyp_ReturnTextValue(CType(Me.myGFXObjTyp, clsGFXElement.ObjTypes), sDrawText)
                If sDrawText Is Nothing Then sDrawText = ""
                If uc_playerCntrl_Calling = False Then
                    ' In the designer an empty value is replaced by "[ ]" so there is something to
                    ' draw. The placeholder is only drawn; myText keeps its value.
                    If sDrawText.Trim = "" Then
                        sDrawText = "[ ]"
                    End If
                End If
                _textDrawLive = uc_playerCntrl_Calling : _textOverlayX = OverlayLocationX : _textOverlayY = OverlayLocationY
                GraphicObj_GoDraw_Text(refGFX, sDrawText)

            Case ObjTypes.ImageObj
                ' Path resolution may swap myMediaPath and drop ScaledBMP. If the path still does
                ' not exist, the method returns True early, which skips the handles and leaves
                ' IsDirty set.
                Me.myGFXObjTyp_Image_ReturnPath()
                If File.Exists(myMediaPath) Then
                    Me.myGFXObjTyp_Image_DrawImage(refGFX, uc_playerCntrl_Calling, OverlayLocationX, OverlayLocationY)
                Else
                    Return True
                End If

            Case ObjTypes.LiveWindow
                ' The live-window and background-layer routines return at once on player calls, so
                ' those two types draw only in the designer.
                GraphicObj_GoDraw_LiveWindow(refGFX, uc_playerCntrl_Calling, OverlayLocationX, OverlayLocationY)

            Case ObjTypes.BG_VideoLayer
                GraphicObj_GoDraw_BG_VideoLayer(refGFX, uc_playerCntrl_Calling, OverlayLocationX, OverlayLocationY)

            Case ObjTypes.StatCrew_Headshot_Home, ObjTypes.StatCrew_Headshot_Guest
                GraphicObj_GoDraw_HeadShots(refGFX, uc_playerCntrl_Calling, OverlayLocationX, OverlayLocationY)

            Case ObjTypes.Animated_GIF
                ' MovieObj, AudioClip, PNG_Sequence, DynamicImg and PieChart have no case here, so
                ' they get only the designer handles drawn below.
                GraphicObj_GoDraw_APNG(refGFX, uc_playerCntrl_Calling, OverlayLocationX, OverlayLocationY, RA)
        End Select

        GraphicObj_GoDraw_AlignmentPoints(refGFX, uc_playerCntrl_Calling, bShowAlignmentTri)

        ' Marks the current settings as rendered. In this class only this full path and
        ' CreateScaledBitmap clear the flag.
        IsDirty = False
        Return True
    End Function

    ''' <summary>
    ''' Designer-only overlay. It draws an optional blue triangle with a yellow edge at the
    ''' rectangle's top-left corner. When DrawBoundingRectangle is on, it also draws a dashed
    ''' outline and six half-transparent resize handles, centred on the two right-hand corners, the
    ''' top and bottom midpoints, and the left and right midpoints.
    ''' </summary>
    Private Sub GraphicObj_GoDraw_AlignmentPoints(ByRef refGFX As Graphics, ByVal uc_playerCntrl_Calling As Boolean, ByVal bShowAlignmentTri As Boolean)
        If uc_playerCntrl_Calling = False Then
            Dim myPtsF(2) As PointF
            If bShowAlignmentTri Then
                ' The tip sits at (X,Y) and the 10-pixel-wide base lies 10 pixels above it, so the
                ' triangle points down at the corner.
                myPtsF(2) = New PointF(myRectangle.X, myRectangle.Y)
                myPtsF(1) = New PointF(myRectangle.X + 5, myRectangle.Y - 10)
                myPtsF(0) = New PointF(myRectangle.X - 5, myRectangle.Y - 10)

                refGFX.FillPolygon(Brushes.Blue, myPtsF)
                refGFX.DrawPolygon(Pens.Yellow, myPtsF)
            End If

            If myDrawBoundingRec Then

                Dim myPen As New Pen(Color.LightSteelBlue, 1.0F)
                myPen.DashStyle = Drawing2D.DashStyle.Dash
                Try
                    refGFX.DrawRectangle(myPen, myRectangle)
                Catch ex As Exception
                End Try
                ' Handles are 10 pixels square, or 20 on canvases wider than 2000 pixels.
                Dim mySize As New Size(10, 10)
                If myParentCanvas.Width > 2000 Then
                    mySize.Width = 20
                    mySize.Height = 20
                ElseIf myParentCanvas.Width > 2000 Then
                    mySize.Width = 40
                    mySize.Height = 40
                End If

                ' Each handle is centred on its anchor by subtracting half its size. For rectangle
                ' (100,50,200,80) and 10-pixel handles, the bottom-right handle starts at
                ' (295,125).
                Dim x As Integer = CInt(myRectangle.Location.X + myRectangle.Width - (mySize.Width / 2))
                Dim y As Integer = CInt(myRectangle.Location.Y + myRectangle.Height - (mySize.Height / 2))
                Dim myThumb As New Rectangle(New Point(x, y), New Size(mySize.Width, mySize.Height))
                ' Alpha 125 out of 255 makes the handles about half transparent, so the content
                ' shows through.
                Dim myBrush As New SolidBrush(Color.FromArgb(125, 255, 255, 255))
                Try
                    refGFX.FillRectangle(myBrush, myThumb)
                    refGFX.DrawRectangle(myPen, myThumb)
                Catch ex As Exception
                End Try


                x = CInt(myRectangle.Location.X + myRectangle.Width - (mySize.Width / 2))
                y = CInt(myRectangle.Location.Y - (mySize.Height / 2))
                myThumb.X = x : myThumb.Y = y
                Try
                    refGFX.FillRectangle(myBrush, myThumb)
                    refGFX.DrawRectangle(myPen, myThumb)
                Catch ex As Exception
                End Try

                x = CInt(myRectangle.Location.X + (myRectangle.Width / 2) - (mySize.Width / 2))
                y = CInt(myRectangle.Location.Y + myRectangle.Height - (mySize.Height / 2))
                myThumb.X = x : myThumb.Y = y
                Try
                    refGFX.FillRectangle(myBrush, myThumb)
                    refGFX.DrawRectangle(myPen, myThumb)
                Catch ex As Exception
                End Try

                x = CInt(myRectangle.Location.X + (myRectangle.Width / 2) - (mySize.Width / 2))
                y = CInt(myRectangle.Location.Y - (mySize.Height / 2))
                myThumb.X = x : myThumb.Y = CInt(myRectangle.Location.Y - (mySize.Height / 2))
                Try
                    refGFX.FillRectangle(myBrush, myThumb)
                    refGFX.DrawRectangle(myPen, myThumb)
                Catch ex As Exception
                End Try

                x = CInt(myRectangle.Location.X + myRectangle.Width - (mySize.Width / 2))
                y = CInt(myRectangle.Location.Y + (myRectangle.Height / 2) - (mySize.Height / 2))
                myThumb.X = x : myThumb.Y = y
                Try
                    refGFX.FillRectangle(myBrush, myThumb)
                    refGFX.DrawRectangle(myPen, myThumb)
                Catch ex As Exception
                End Try

                x = CInt(myRectangle.Location.X - (mySize.Width / 2))
                y = CInt(myRectangle.Location.Y + (myRectangle.Height / 2) - (mySize.Height / 2))
                myThumb.X = x : myThumb.Y = y
                Try
                    refGFX.FillRectangle(myBrush, myThumb)
                    refGFX.DrawRectangle(myPen, myThumb)
                Catch ex As Exception
                End Try

                myThumb = Nothing : myBrush.Dispose() : myBrush = Nothing
                myPen.Dispose() : myPen = Nothing
            End If

        End If
    End Sub

    ''' <summary>
    ''' Renders sHTML_Compliant into TextBMP as filled, outlined GraphicsPath text, then draws it
    ''' with DrawCachedText. The bitmap is rebuilt when it is missing, when a recorded input differs
    ''' from the last render, or when the rectangle had to be resized. If building the bitmap
    ''' throws, the text is drawn straight onto refGFX and nothing is cached. Sizing uses an
    ''' unlimited-width measurement: an empty rectangle takes the measured size, and a rectangle
    ''' shorter than the text grows to fit.
    ''' </summary>
    Private Sub GraphicObj_GoDraw_Text(ByRef refGFX As Graphics, ByVal sHTML_Compliant As String)

        Dim bRedrawText As Boolean = (TextBMP Is Nothing)
        If bRedrawText = False Then bRedrawText = (sHTML_Compliant <> _lastDrawnText) Or (myTextColor <> _lastTextColor) Or (myTextColor2 <> _lastTextColor2) Or _
                                                  (myStrokeColor <> _lastStrokeColor) Or (myShowDropShadow <> _lastShowDropShadow) Or (myUseAntiAlias <> _lastUseAntiAlias) Or (myTxtAlign <> _lastTextAlign) Or
                                                  myFont Is Nothing Or _lastFont Is Nothing Or myFont IsNot _lastFont Or (Not myRectangle.Size.Equals(_lastRectangle.Size))

        'CacheText

        Dim unConstrainedSize As New Size(Integer.MaxValue, Integer.MaxValue)
        ' Passing Integer.MaxValue as the width measures the text without wrapping; only explicit
        ' line breaks start new lines.
        Dim unConstrainedTextSize As SizeF = refGFX.MeasureString(sHTML_Compliant, myFont, unConstrainedSize.Width)
        Dim unConstrainedSizeInt As Size = unConstrainedTextSize.ToSize

        ' A width or height below 1 means the rectangle was never sized, so it takes the measured
        ' size. ToSize truncates, so 180.4 by 37.6 becomes 180 by 37, and the height check below
        ' then raises it to 39.
        If myRectangle.Width < 1 Or myRectangle.Height < 1 Then
            'Update the rectangle to new size that fits to the text.
            myRectangle.Size = unConstrainedSizeInt
            bRedrawText = True
        End If
        ' The height grows to the rounded measured height plus one, so 37.6 becomes 39. The width
        ' never grows here; with word wrap off, the font shrinks instead.
        If myRectangle.Height < unConstrainedTextSize.Height Then
            myRectangle.Height = CInt(unConstrainedTextSize.Height) + 1
            bRedrawText = True
        End If

        If bRedrawText Then
            If TextBMP IsNot Nothing Then TextBMP.Dispose() : TextBMP = Nothing
            ' Three pixels of margin on each side: a 200x40 rectangle gets a 206x46 bitmap. The
            ' text is laid out at (3,3), and DrawCachedText shifts back by 3 in the designer.
            Dim BMPX As Integer = myRectangle.Width + 6
            Dim BMPY As Integer = myRectangle.Height + 6
            Try
                TextBMP = New Bitmap(BMPX, BMPY, Imaging.PixelFormat.Format32bppArgb)
                Using newGFX As Graphics = Graphics.FromImage(TextBMP)
                    If myUseAntiAlias Then
                        newGFX.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                    Else
                        newGFX.SmoothingMode = Drawing2D.SmoothingMode.None
                    End If
                    ' The typographic format drops the padding GDI+ normally adds, so text sits
                    ' against the layout box edges. Horizontal alignment comes from TextAlignment.
                    Dim myStringFormat As Drawing.StringFormat = StringFormat.GenericTypographic
                    myStringFormat.Alignment = CType(myTxtAlign, StringAlignment)
                    Dim myColor As Color = Color.FromArgb(myTextColor)
                    Dim myColor2 As Color
                    ' A TextColor2 of 0 falls back to TextColor, which gives a flat fill.
                    If myTextColor2 <> 0 Then
                        myColor2 = Color.FromArgb(myTextColor2)
                    Else
                        myColor2 = Color.FromArgb(myTextColor)
                    End If
                    ' Half-transparent black, alpha 125, used for the shadow.
                    Dim myDropShadowColor As Color = Color.FromArgb(125, 0, 0, 0)
                    Dim myStrokeColor As Color = Color.FromArgb(Me.myStrokeColor)

                    Dim adjustedFontSize As Single = myFont.Size
                    Dim unConstrainedTextSizeMin As Size = unConstrainedSizeInt
                    ' With word wrap off and text wider than the rectangle, the font steps down 2
                    ' points at a time until the measured width is below the rectangle width or
                    ' the size reaches 4 or less. For example, 24 pt text 300 pixels wide in a
                    ' 250-pixel box is tried at 22, then 20, and so on. Only the size changes;
                    ' family and style stay the same.
                    If myWordWrap = False Then
                        If unConstrainedTextSizeMin.Width > myRectangle.Width Then
                            While Not (unConstrainedTextSizeMin.Width < myRectangle.Width Or adjustedFontSize <= 4)
                                adjustedFontSize = adjustedFontSize - 2
                                Using tmpFont As New Font(myFont.Name, adjustedFontSize, myFont.Style)
                                    unConstrainedTextSizeMin = newGFX.MeasureString(sHTML_Compliant, tmpFont, unConstrainedSize.Width).ToSize
                                End Using
                            End While
                        Else
                        End If
                    End If
                    ' Points are converted to pixels for AddString's em size, with or without
                    ' wrapping: at 96 dpi, 24 pt gives 32.
                    adjustedFontSize = (newGFX.DpiY * adjustedFontSize) / 72
                    ' Falls back to the unconverted size if the conversion gives zero or less.
                    If adjustedFontSize <= 0 Then adjustedFontSize = myFont.Size
                    ' The layout box is offset by the 3-pixel margin inside TextBMP.
                    Dim adjustedRect As New Rectangle(3, 3, myRectangle.Width, myRectangle.Height)

                    ' The shadow path is filled first, in the same layout box, so the text fill
                    ' and outline paint over it.
                    If myShowDropShadow Then
                        Using myDropShadowBrush As New SolidBrush(myDropShadowColor)
                            Using myTextPath As New Drawing2D.GraphicsPath
                                myTextPath.AddString(sHTML_Compliant, myFont.FontFamily, myFont.Style, adjustedFontSize, adjustedRect, myStringFormat)
                                newGFX.FillPath(myDropShadowBrush, myTextPath)
                            End Using
                        End Using
                    End If

                    ' The fill is a vertical gradient (90 degrees) from TextColor at the top of
                    ' the box to TextColor2 at the bottom. The outline is a 1-pixel pen in the
                    ' stroke color. A stroke color of 0 is fully transparent, so no outline shows.
                    Using myOutline As New Pen(myStrokeColor)
                        Using myTextPath As New Drawing2D.GraphicsPath
                            myTextPath.AddString(sHTML_Compliant, myFont.FontFamily, myFont.Style, adjustedFontSize, adjustedRect, myStringFormat)
                            Using myFillBrush As New Drawing2D.LinearGradientBrush(adjustedRect, myColor, myColor2, 90.0F)
                                Try
                                    newGFX.FillPath(myFillBrush, myTextPath)
                                Catch ex As Exception
                                End Try
                            End Using
                            Try
                                newGFX.DrawPath(myOutline, myTextPath)
                            Catch ex As Exception
                            End Try
                        End Using
                    End Using
                    myStringFormat.Dispose()
                End Using
                ' Records the inputs just rendered, for comparison on the next call. _lastFont is
                ' a separate copy that is disposed and replaced each time.
                _lastDrawnText = sHTML_Compliant
                _lastTextColor = myTextColor
                _lastTextColor2 = myTextColor2
                _lastStrokeColor = myStrokeColor
                _lastShowDropShadow = myShowDropShadow
                _lastUseAntiAlias = myUseAntiAlias
                _lastTextAlign = myTxtAlign
                If _lastFont IsNot Nothing Then _lastFont.Dispose()
                _lastFont = New Font(myFont.FontFamily, myFont.Size, myFont.Style)
                _lastRectangle = myRectangle


            Catch ex As Exception
                ' Fallback when caching fails: draws directly on refGFX and exits without caching,
                ' so the next call tries again to build TextBMP. It changes refGFX's smoothing
                ' mode, and that setting stays in effect for the caller.
                If TextBMP IsNot Nothing Then TextBMP.Dispose() : TextBMP = Nothing
                Dim transparency As Integer = 125

                Dim myStringFormat As Drawing.StringFormat = StringFormat.GenericTypographic
                myStringFormat.Alignment = CType(myTxtAlign, StringAlignment)

                If myUseAntiAlias Then
                    refGFX.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                Else
                    refGFX.SmoothingMode = Drawing2D.SmoothingMode.None
                End If

                Dim myColor As Color = Color.FromArgb(myTextColor)
                Dim myBrush As Brush = New SolidBrush(myColor)

                Dim myColor2 As Color
                If myTextColor2 <> 0 Then
                    myColor2 = Color.FromArgb(myTextColor2)
                Else
                    myColor2 = Color.FromArgb(myTextColor)
                End If
                Dim myBrush2 As Brush = New SolidBrush(myColor2)

                Dim myDropShadowBrush As Brush = New SolidBrush(Color.FromArgb(transparency, 0, 0, 0))
                Dim myStrokeColor As Color = Color.FromArgb(Me.myStrokeColor)

                Dim adjustedFontSize As Single = myFont.Size

                Dim unConstrainedTextSizeMin As Size = unConstrainedSizeInt
                If myWordWrap = False Then
                    If unConstrainedTextSizeMin.Width > myRectangle.Width Then
                        While Not (unConstrainedTextSizeMin.Width < myRectangle.Width Or adjustedFontSize <= 4)
                            adjustedFontSize = adjustedFontSize - 2
                            Using tmpFont As New Font(myFont.Name, adjustedFontSize, myFont.Style)
                                unConstrainedTextSizeMin = refGFX.MeasureString(sHTML_Compliant, tmpFont, unConstrainedSize.Width).ToSize
                            End Using
                        End While
                    Else
                    End If
                End If
                ' Same point-to-pixel conversion as the cached path, but using refGFX's DPI.
                adjustedFontSize = (refGFX.DpiY * adjustedFontSize) / 72
                If adjustedFontSize <= 0 Then adjustedFontSize = myFont.Size

                If myShowDropShadow Then
                    Using myTextPath As New Drawing2D.GraphicsPath
                        myTextPath.AddString(sHTML_Compliant, myFont.FontFamily, myFont.Style, adjustedFontSize, myRectangle, myStringFormat)
                        refGFX.FillPath(myDropShadowBrush, myTextPath)
                    End Using
                End If

                Using myOutline As New Pen(myStrokeColor)
                    ' The fill and outline are laid out 3 pixels up and left of the rectangle,
                    ' while the shadow above uses the rectangle itself.
                    Dim tmpR As Rectangle = myRectangle
                    tmpR.X = myRectangle.X - 3 : tmpR.Y = myRectangle.Y - 3
                    Using myTextPath As New Drawing2D.GraphicsPath
                        myTextPath.AddString(sHTML_Compliant, myFont.FontFamily, myFont.Style, adjustedFontSize, tmpR, myStringFormat)
                        Using myFillBrush As New Drawing2D.LinearGradientBrush(tmpR, myColor, myColor2, 90.0F)
                            Try
                                refGFX.FillPath(myFillBrush, myTextPath)
                            Catch ex2 As Exception
                            End Try
                        End Using
                        Try
                            refGFX.DrawPath(myOutline, myTextPath)
                        Catch ex2 As Exception
                        End Try
                    End Using
                End Using

                myStringFormat.Dispose()
                myBrush.Dispose() : myBrush = Nothing
                myBrush2.Dispose() : myBrush2 = Nothing
                myDropShadowBrush.Dispose() : myDropShadowBrush = Nothing
                Exit Sub
            End Try
        End If
        ' This is reached after a redraw or when the cache still matches. The player offset comes
        ' from the values GoDraw recorded for this draw.
        DrawCachedText(refGFX, _textDrawLive, _textOverlayX, _textOverlayY)
    End Sub

    ''' <summary>
    ''' Draws TextBMP unscaled, and does nothing when no bitmap is cached. In the player, the
    ''' bitmap's top-left is the rectangle position minus the overlay origin. In the designer, it is
    ''' the rectangle position minus the 3-pixel margin, so the glyphs start where the layout box
    ''' does.
    ''' </summary>
    Private Sub DrawCachedText(ByRef refGFX As Graphics, ByVal uc_playerCntrl_Calling As Boolean, ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer)
        If TextBMP IsNot Nothing Then
            If uc_playerCntrl_Calling Then
                Dim rectPoint As Point
                rectPoint.X = Me.myRectangle.Location.X - OverlayLocationX
                rectPoint.Y = Me.myRectangle.Location.Y - OverlayLocationY
                refGFX.DrawImageUnscaled(TextBMP, rectPoint.X, rectPoint.Y)
            Else
                refGFX.DrawImageUnscaled(TextBMP, myRectangle.X - 3, myRectangle.Y - 3)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws ScaledBMP unscaled in the same way as DrawCachedText, but without the margin shift,
    ''' because ScaledBMP has exactly the rectangle's size.
    ''' </summary>
    Private Sub DrawCachedImage(ByRef refGFX As Graphics, ByVal uc_playerCntrl_Calling As Boolean, ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer)
        If ScaledBMP IsNot Nothing Then
            If uc_playerCntrl_Calling Then
                Dim rectPoint As Point
                rectPoint.X = Me.myRectangle.Location.X - OverlayLocationX
                rectPoint.Y = Me.myRectangle.Location.Y - OverlayLocationY
                refGFX.DrawImageUnscaled(ScaledBMP, rectPoint.X, rectPoint.Y)
            Else
                refGFX.DrawImageUnscaled(ScaledBMP, myRectangle.X, myRectangle.Y)
            End If
        End If
    End Sub

    Public Event ControlExternalScaler(LiveWindow As Rectangle)


    ''' <summary>
    ''' Designer-only preview of a live-video window, shown when SupportsLiveVideo is on. A missing
    ''' media file is replaced by a color-bars image from the program's startup folder, if that
    ''' exists, and nothing is drawn on that call. Otherwise the image is copied at native size and
    ''' stretched into myRectangle. For a zero-height element, it is drawn at the canvas origin at
    ''' the parent size, and the rectangle takes that size.
    ''' </summary>
    Private Sub GraphicObj_GoDraw_LiveWindow(ByRef refGFX As Graphics, ByVal uc_playerCntrl_Calling As Boolean, ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer)

        If uc_playerCntrl_Calling Then Exit Sub

        If Not Me.SupportsLiveVideo Then Exit Sub

        If Not File.Exists(Me.myMediaPath) Then
            Dim myImageFile As String = Application.StartupPath & "\ColorBars_Camera1.png"
            If File.Exists(myImageFile) Then
                Me.myMediaPath = myImageFile
                Exit Sub
            End If
            Exit Sub
        End If

        If File.Exists(Me.myMediaPath) Then
            Dim myImage As Image = modGlobals.SafeImageFromFile(Me.myMediaPath)
            If myImage IsNot Nothing Then
                ' Images with no width or height are skipped.
                If myImage.Width <= 0 Or myImage.Height <= 0 Then Exit Sub

                Dim bmpTMP As Bitmap = Nothing
                Try
                    bmpTMP = New Bitmap(myImage.Width, myImage.Height, Imaging.PixelFormat.Format32bppArgb)
                Catch ex As Exception
                    bmpTMP = Nothing
                End Try
                If bmpTMP Is Nothing Then Exit Sub
                Try : bmpTMP.SetResolution(myImage.HorizontalResolution, myImage.VerticalResolution) : Catch ex As Exception : End Try

                Dim TmpGFX As Graphics = Nothing
                Try
                    TmpGFX = Graphics.FromImage(bmpTMP)
                Catch ex As Exception
                    TmpGFX = Nothing
                End Try
                If TmpGFX IsNot Nothing Then
                    TmpGFX.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                    TmpGFX.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                    TmpGFX.InterpolationMode = Drawing2D.InterpolationMode.Low
                    TmpGFX.CompositingMode = Drawing2D.CompositingMode.SourceOver
                    TmpGFX.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed

                    Try : TmpGFX.DrawImage(myImage, 0, 0) : TmpGFX.Dispose() : Catch ex As Exception : End Try : TmpGFX = Nothing
                End If

                If myImage IsNot Nothing Then myImage.Dispose() : myImage = Nothing

                Dim rectImage As New Rectangle

                ' Designer calls stretch the preview into myRectangle.
                If myRectangle.Size.Height > 0 Then
                    Dim rectPoint As Point
                    If uc_playerCntrl_Calling Then
                        rectPoint.X = Me.myRectangle.Location.X - OverlayLocationX
                        rectPoint.Y = Me.myRectangle.Location.Y - OverlayLocationY
                        Try : refGFX.DrawImage(bmpTMP, rectPoint) : Catch ex As Exception : End Try
                    Else
                        Try : refGFX.DrawImage(bmpTMP, myRectangle) : Catch ex As Exception : End Try
                    End If
                Else
                    ' A 1920x1080 parent gives the element a 1920x1080 rectangle at its current
                    ' location, although this draw was made at (0,0).
                    rectImage.Height = myParentSize.Height : rectImage.Width = myParentSize.Width
                    rectImage.Location = Me.GraphicObjLocation
                    Try : refGFX.DrawImage(bmpTMP, 0, 0, rectImage.Width, rectImage.Height) : Catch ex As Exception : End Try
                    Me.myLocation = rectImage.Location
                    Me.myRectangle = rectImage
                End If
                rectImage = Nothing
                bmpTMP.Dispose() : bmpTMP = Nothing
            End If
        Else
            If File.Exists(Me.myMediaPath) Then
            End If

        End If
    End Sub

    ''' <summary>
    ''' Designer-only preview of the background video layer, preferring the bg_video-3.png image
    ''' from the startup folder whenever that file exists. A missing media path is switched to it
    ''' and nothing is drawn on that call; any other existing file is swapped for it before drawing.
    ''' Drawing then stretches the image into myRectangle, or, for a zero-height element, draws it
    ''' at the canvas origin at parent size and the rectangle takes that size.
    ''' </summary>
    Private Sub GraphicObj_GoDraw_BG_VideoLayer(ByRef refGFX As Graphics, ByVal uc_playerCntrl_Calling As Boolean, ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer)

        If uc_playerCntrl_Calling Then Exit Sub

        Dim myDefBackgroundGFX As String = Application.StartupPath & "\bg_video-3.png"

        If Not File.Exists(Me.myMediaPath) Then
            If File.Exists(myDefBackgroundGFX) Then
                Me.myMediaPath = myDefBackgroundGFX
                Exit Sub
            End If
        Else
            If File.Exists(Me.myMediaPath) Then
                Dim myF As New FileInfo(Me.myMediaPath)
                If myF IsNot Nothing Then
                    ' Only the file name is compared, so a bg_video-3.png in any folder is kept as
                    ' it is.
                    If myF.Name <> "bg_video-3.png" Then
                        If File.Exists(myDefBackgroundGFX) Then Me.myMediaPath = myDefBackgroundGFX
                    End If
                End If
            Else
                If File.Exists(Me.myMediaPath) Then
                End If
            End If
        End If

        If File.Exists(Me.myMediaPath) Then
            Dim myImage As Image = Nothing
            Try
                myImage = modGlobals.SafeImageFromFile(Me.myMediaPath)
            Catch ex As Exception
                myImage = Nothing
            End Try
            If myImage IsNot Nothing Then
                Dim bmpTMP As Bitmap = Nothing
                Try
                    bmpTMP = New Bitmap(myImage.Width, myImage.Height, Imaging.PixelFormat.Format32bppArgb)
                Catch ex As Exception
                    bmpTMP = Nothing
                End Try
                If bmpTMP IsNot Nothing Then
                    Try : bmpTMP.SetResolution(myImage.HorizontalResolution, myImage.VerticalResolution) : Catch ex As Exception : End Try

                    Dim TmpGFX As Graphics = Nothing
                    Try
                        TmpGFX = Graphics.FromImage(bmpTMP)
                    Catch ex As Exception
                        TmpGFX = Nothing
                    End Try
                    If TmpGFX IsNot Nothing Then
                        TmpGFX.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                        TmpGFX.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                        TmpGFX.InterpolationMode = Drawing2D.InterpolationMode.Low
                        TmpGFX.CompositingMode = Drawing2D.CompositingMode.SourceOver
                        TmpGFX.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed

                        Try : TmpGFX.DrawImage(myImage, 0, 0) : TmpGFX.Dispose() : Catch ex As Exception : End Try : TmpGFX = Nothing
                    End If
                    If myImage IsNot Nothing Then myImage.Dispose() : myImage = Nothing

                    Dim rectImage As New Rectangle

                    If myRectangle.Size.Height > 0 Then
                        Dim rectPoint As Point
                        If uc_playerCntrl_Calling Then
                            rectPoint.X = Me.myRectangle.Location.X - OverlayLocationX
                            rectPoint.Y = Me.myRectangle.Location.Y - OverlayLocationY
                            Try : refGFX.DrawImage(bmpTMP, rectPoint) : Catch ex As Exception : End Try
                        Else
                            Try : refGFX.DrawImage(bmpTMP, myRectangle) : Catch ex As Exception : End Try
                        End If
                    Else
                        rectImage.Height = myParentSize.Height : rectImage.Width = myParentSize.Width
                        rectImage.Location = Me.GraphicObjLocation

                        Try : refGFX.DrawImage(bmpTMP, 0, 0, rectImage.Width, rectImage.Height) : Catch ex As Exception : End Try
                        Me.myLocation = rectImage.Location
                        Me.myRectangle = rectImage
                    End If
                    rectImage = Nothing
                    bmpTMP.Dispose() : bmpTMP = Nothing
                End If
            End If
        Else
            If File.Exists(Me.myMediaPath) Then
            End If

        End If
    End Sub

    ''' <summary>
    ''' Draws the selected home or guest player's headshot. The path comes from the selected
    ''' player's stored headshot path if that file exists. Otherwise a roster search runs by player
    ''' name, then a headshot-folder search. A path that is set but missing is retried by file name
    ''' under MediaDir\headshots, and the method exits if it is not found there either. With no
    ''' file, the designer shows a built-in placeholder image and the player draws nothing.
    ''' </summary>
    Private Sub GraphicObj_GoDraw_HeadShots(ByRef refGFX As Graphics, ByVal uc_playerCntrl_Calling As Boolean, ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer)
        Dim myPlayer As String = ""
        Dim myHeadshotImagePath As String = ""

        If myGFXObjTyp = ObjTypes.StatCrew_Headshot_Home Then
            ' Home and guest differ only in which selected-player properties are read and in the
            ' flag passed to the searches: True for home, False for guest.
            If File.Exists(frmUI.UcStatCrew1.SelectedPlayer_Home_HeadShotImagePath) Then
                myHeadshotImagePath = frmUI.UcStatCrew1.SelectedPlayer_Home_HeadShotImagePath
            Else
                myPlayer = frmUI.UcStatCrew1.SelectedPlayer_Home
                If myPlayer.Trim <> "" Then
                    frmUI.UcStatCrew1.SearchRosterForThisName(myPlayer, myHeadshotImagePath, True)
                    If myHeadshotImagePath.Trim = "" Then
                        frmUI.UcStatCrew1.SearchHeadshotDirForThisName(myPlayer, myHeadshotImagePath, True)
                    End If
                End If
            End If
        Else
            If File.Exists(frmUI.UcStatCrew1.SelectedPlayer_Guest_HeadShotImagePath) Then
                myHeadshotImagePath = frmUI.UcStatCrew1.SelectedPlayer_Guest_HeadShotImagePath
            Else
                myPlayer = frmUI.UcStatCrew1.SelectedPlayer_Guest
                If myPlayer.Trim <> "" Then
                    frmUI.UcStatCrew1.SearchRosterForThisName(myPlayer, myHeadshotImagePath, False)
                    If myHeadshotImagePath.Trim = "" Then
                        frmUI.UcStatCrew1.SearchHeadshotDirForThisName(myPlayer, myHeadshotImagePath, False)
                    End If
                End If
            End If
        End If

        Dim myHeadshotImage As Image = Nothing
        Dim bmpTMP As Bitmap = Nothing

        ' Only the file name is kept: "C:\old\23.png" becomes MediaDir\headshots\23.png. The
        ' shared MediaDir gets its trailing backslash added in place.
        If Not File.Exists(myHeadshotImagePath) And myHeadshotImagePath <> "" Then
            Dim myImgFI As FileInfo = Nothing
            Try
                myImgFI = New FileInfo(myHeadshotImagePath)
            Catch ex As Exception
                myImgFI = Nothing
            End Try
            If myImgFI IsNot Nothing Then
                If MediaDir.EndsWith("\") <> True Then MediaDir = MediaDir & "\"
                If Not File.Exists(MediaDir & "headshots\" & myImgFI.Name) Then Exit Sub
                myHeadshotImagePath = MediaDir & "headshots\" & myImgFI.Name
            End If
        End If


        ' A path that is still empty or missing at this point leads to the placeholder branch.
        If File.Exists(myHeadshotImagePath) Then
            myHeadshotImage = modGlobals.SafeImageFromFile(myHeadshotImagePath)
            If myHeadshotImage IsNot Nothing Then
                Try
                    bmpTMP = New Bitmap(myHeadshotImage.Width, myHeadshotImage.Height, Imaging.PixelFormat.Format32bppArgb)
                Catch ex As Exception
                    bmpTMP = Nothing
                End Try
                If bmpTMP Is Nothing Then Exit Sub
                Try : bmpTMP.SetResolution(myHeadshotImage.HorizontalResolution, myHeadshotImage.VerticalResolution) : Catch ex As Exception : End Try
            End If

        Else
            If uc_playerCntrl_Calling = False Then
                If myGFXObjTyp = ObjTypes.StatCrew_Headshot_Home Then
                    Try
                        ' The resource bitmap and its clone are disposed when the Using block
                        ' ends, so myHeadshotImage is a separate copy that this method owns and
                        ' disposes later.
                        Using resHead As Bitmap = My.Resources.HomeHead, resClone As Bitmap = CType(resHead.Clone, Bitmap)
                            myHeadshotImage = New Bitmap(resClone)
                        End Using
                    Catch ex As Exception
                        myHeadshotImage = Nothing
                    End Try
                    If myHeadshotImage Is Nothing Then Exit Sub

                    Try
                        bmpTMP = New Bitmap(myHeadshotImage.Width, myHeadshotImage.Height, Imaging.PixelFormat.Format32bppArgb)
                    Catch ex As Exception
                        bmpTMP = Nothing
                    End Try
                    If bmpTMP Is Nothing Then Exit Sub
                    Try : bmpTMP.SetResolution(myHeadshotImage.HorizontalResolution, myHeadshotImage.VerticalResolution) : Catch ex As Exception : End Try

                Else
                    Try
                        Using resHead As Bitmap = My.Resources.VisitorHead, resClone As Bitmap = CType(resHead.Clone, Bitmap)
                            myHeadshotImage = New Bitmap(resClone)
                        End Using
                    Catch ex As Exception
                        myHeadshotImage = Nothing
                    End Try
                    If myHeadshotImage Is Nothing Then Exit Sub
                    Try
                        bmpTMP = New Bitmap(myHeadshotImage.Width, myHeadshotImage.Height, Imaging.PixelFormat.Format32bppArgb)
                    Catch ex As Exception
                        bmpTMP = Nothing
                    End Try
                    If bmpTMP Is Nothing Then Exit Sub
                    Try : bmpTMP.SetResolution(myHeadshotImage.HorizontalResolution, myHeadshotImage.VerticalResolution) : Catch ex As Exception : End Try
                End If
            End If
        End If

        ' Copies the headshot into a 32-bit ARGB bitmap at native size, then releases the source
        ' before drawing.
        If bmpTMP IsNot Nothing And myHeadshotImage IsNot Nothing Then
            Dim tmpGFX As Graphics = Nothing
            Try
                tmpGFX = Graphics.FromImage(bmpTMP)
            Catch ex As Exception
                tmpGFX = Nothing
            End Try
            If tmpGFX IsNot Nothing Then
                tmpGFX.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                tmpGFX.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                tmpGFX.InterpolationMode = Drawing2D.InterpolationMode.Low
                tmpGFX.CompositingMode = Drawing2D.CompositingMode.SourceOver
                tmpGFX.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed

                Try : tmpGFX.DrawImage(myHeadshotImage, 0, 0) : tmpGFX.Dispose() : Catch ex As Exception : End Try : tmpGFX = Nothing
            End If
            If myHeadshotImage IsNot Nothing Then myHeadshotImage.Dispose() : myHeadshotImage = Nothing

            Dim rectImage As New Rectangle

            If myRectangle.Size.Height > 0 Then
                Dim rectPoint As Point
                If uc_playerCntrl_Calling Then
                    rectPoint.X = Me.myRectangle.Location.X - OverlayLocationX
                    rectPoint.Y = Me.myRectangle.Location.Y - OverlayLocationY
                    ' Unlike the image element, the player path stretches the headshot into a
                    ' rectangle of the element's size at the offset point.
                    Try : refGFX.DrawImage(bmpTMP, New Rectangle(rectPoint.X, rectPoint.Y, myRectangle.Width, myRectangle.Height)) : Catch ex As Exception : End Try
                Else
                    Try : refGFX.DrawImage(bmpTMP, myRectangle) : Catch ex As Exception : End Try
                End If
            Else
                ' A zero-height element takes the headshot's native size at its current location.
                rectImage.Height = bmpTMP.Size.Height : rectImage.Width = bmpTMP.Size.Width
                rectImage.Location = Me.GraphicObjLocation
                refGFX.DrawImage(bmpTMP, rectImage)
                Me.myLocation = rectImage.Location
                Me.myRectangle = rectImage
            End If
            rectImage = Nothing
            bmpTMP.Dispose() : bmpTMP = Nothing
        End If

    End Sub


    ''' <summary>
    ''' Draws one frame of a vertical film strip. It runs only when the rule operator is
    ''' SHOW_FRAME_NUMBER (any letter case, but no trimming) and the animator has frames. The frame
    ''' index is parameter A, plus parameter B when B is numeric. Frame n is the band that starts n
    ''' frame-heights down the strip: with a frame height of 120, A = "3" and B = "2" select frame 5
    ''' at y = 600. The band is stretched into myRectangle with no overlay offset, in both player
    ''' and designer.
    ''' </summary>
    Private Sub GraphicObj_GoDraw_APNG(ByRef refGFX As Graphics, ByVal uc_playerCntrl_Calling As Boolean, ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer, ByVal raTMP As clsGfxRules.ResultActions)
        If raTMP = clsGfxRules.ResultActions.HIDE Then Exit Sub
        If Me._myRule.Param_Operator IsNot Nothing AndAlso Me._myRule.Param_Operator.ToUpper = "SHOW_FRAME_NUMBER" Then
            If myGifAnimator IsNot Nothing Then
                If myGifAnimator.bPNGFramesVertFilmStrip IsNot Nothing Then
                    If myGifAnimator.NumberOfFrames > 0 Then
                        Dim myFrameToShow As Integer = 0
                        If Me._myRule.Param_Operator IsNot Nothing Then
                            If Me._myRule.Param_Operator.Trim <> "" Then
                                Try
                                    Dim value1 As String = ""
                                    Dim value2 As String = ""
                                    Me._myRule.ExtractDataObjValues_ParamA(value1)
                                    Me._myRule.ExtractDataObjValues_ParamB(value2)
                                    If value1.Trim <> "" Then
                                        ' A non-numeric A leaves frame 0. A numeric B with a
                                        ' non-numeric or blank A makes CInt(value1) throw, and the
                                        ' Catch resets the frame to 0.
                                        If IsNumeric(value1.Trim) Then
                                            myFrameToShow = CInt(value1)
                                        End If
                                    End If
                                    If value2.Trim <> "" Then
                                        If IsNumeric(value2.Trim) Then
                                            myFrameToShow = CInt(value1) + CInt(value2)
                                        End If
                                    End If
                                Catch ex As Exception
                                    myFrameToShow = 0
                                End Try
                            End If
                        End If
                        ' A negative frame index draws nothing.
                        If myFrameToShow >= 0 Then
                            Dim myRectSrc As New Rectangle(0, (myFrameToShow * myGifAnimator.ResizeGIFTo.Height), myGifAnimator.ResizeGIFTo.Width, myGifAnimator.ResizeGIFTo.Height)
                            refGFX.DrawImage(myGifAnimator.bPNGFramesVertFilmStrip, myRectangle, myRectSrc, GraphicsUnit.Pixel)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Public Event RemoveGFXObj()

End Class
