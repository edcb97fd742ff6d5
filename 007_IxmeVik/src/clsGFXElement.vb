' Holds the settings of one canvas element and draws it onto a Graphics supplied by the caller;
' the element can be data-bound text, an image, a live window or background video placeholder, a
' headshot or an animated GIF. GraphicObj_GoDraw asks GetRuleResult for a show or hide action,
' applies the editor zoom, and then dispatches on GraphicObjType to a drawing routine for that
' kind. Text kinds fetch their current value through myGFXObjTyp_ReturnTextValue. Images resolve
' their path and are cached at rectangle size in ScaledBMP. Drawing may rewrite the shared
' myRectangle, myLocation and myMediaPath. The uc_playerCntrl_Calling flag separates player
' drawing, which is offset by the overlay origin, from editor drawing.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Windows.Forms.Form


<Serializable()> _
Partial Public Class clsGFXElement

    ''' <summary>
    ''' The rule is consulted on every draw. Its Then, Else and Error results choose show or hide.
    ''' Its Param_Operator text switches on CALC_ computed text, IS_AN_IMAGE_FILE image lookup, and
    ''' the SHOW_FRAME_NUMBER and STOP_AT_FRAME_NUMBER GIF frame choices.
    ''' </summary>
    Private _myRule As New clsGfxRules
    Public Property Rule() As clsGfxRules
        Get
            Return _myRule
        End Get
        Set(ByVal value As clsGfxRules)
            _myRule = value
        End Set
    End Property

    ''' <summary>
    ''' Display labels whose positions 0 to 3 match SystemDateTimeSelection.
    ''' myGFXObjTyp_ReturnTextValue does not use these strings as formats; it maps each index to its
    ''' own .NET format ("h:mm", "t", "d", "D").
    ''' </summary>
    Private mySystemDateTimeFormats() As String = {"HH:MM", "HH:MM AM/PM", "MM/DD/YYYY", "Day, Month Day Year"}
    ''' <summary>
    ''' Returns the field's own array, so a caller that writes into it changes this element's list.
    ''' </summary>
    Public ReadOnly Property SystemDateTimeFormats() As String()
        Get
            Return mySystemDateTimeFormats
        End Get
    End Property

    Private myParentCanvas As Rectangle
    Public Property ParentCanvasRectangle() As Rectangle
        Get
            Return myParentCanvas
        End Get
        Set(ByVal value As Rectangle)
            myParentCanvas = value
        End Set
    End Property

    ''' <summary>
    ''' The values 0, 1 and 2 line up with StringAlignment Near, Center and Far. That lets
    ''' GraphicObj_GoDraw_Text assign TextAlignment straight to StringFormat.Alignment, so
    ''' renumbering these members would change how text is aligned.
    ''' </summary>
    Public Enum Alignment
        AlignLeft = 0
        AlignCenter = 1
        AignRight = 2
    End Enum
    Private myTxtAlign As Alignment
    Public Property TextAlignment() As Alignment
        Get
            Return myTxtAlign
        End Get
        Set(ByVal value As Alignment)
            myTxtAlign = value
        End Set
    End Property

    ''' <summary>
    ''' When set, GraphicObj_GoDraw_Text first fills the text path with semi-transparent black at
    ''' myRectangle. The coloured text is then drawn 3 pixels up and left of it, so the shadow shows
    ''' below and to the right.
    ''' </summary>
    Private myShowDropShadow As Boolean
    Public Property ShowDropShadow() As Boolean
        Get
            Return myShowDropShadow
        End Get
        Set(ByVal value As Boolean)
            myShowDropShadow = value
        End Set
    End Property

    ''' <summary>
    ''' True selects AntiAlias smoothing with AntiAliasGridFit text rendering. False selects no
    ''' smoothing and SingleBitPerPixel, which gives hard-edged glyphs.
    ''' </summary>
    Private myUseAntiAlias As Boolean = True
    Public Property ShowAntiAlias() As Boolean
        Get
            Return myUseAntiAlias
        End Get
        Set(ByVal value As Boolean)
            myUseAntiAlias = value
        End Set
    End Property

    ''' <summary>
    ''' Text is laid out in a rectangle either way. When this is False, GraphicObj_GoDraw_Text also
    ''' shrinks the font until one line fits the width and converts the size to device pixels.
    ''' </summary>
    Private myWordWrap As Boolean = True
    Public Property UseWordWrap() As Boolean
        Get
            Return myWordWrap
        End Get
        Set(ByVal value As Boolean)
            myWordWrap = value
        End Set
    End Property

    Private myDrawBoundingRec As Boolean
    Public Property DrawBoundingRectangle() As Boolean
        Get
            Return myDrawBoundingRec
        End Get
        Set(ByVal value As Boolean)
            myDrawBoundingRec = value
        End Set
    End Property

    ''' <summary>
    ''' Applied in myGFXObjTyp_ReturnTextValue after the data value and any CALC_ result are in
    ''' place, and before &lt;br&gt; is turned into a line break.
    ''' </summary>
    Private myForceUpperCase As Boolean = False
    Public Property ForceUpperCase() As Boolean
        Get
            Return myForceUpperCase
        End Get
        Set(ByVal value As Boolean)
            myForceUpperCase = value
        End Set
    End Property

    Private myName As String = ""
    Public Property GraphicObjName() As String
        Get
            Return myName
        End Get
        Set(ByVal value As String)
            myName = value
        End Set
    End Property

    ''' <summary>
    ''' Used as the drawn size of live window and background video placeholders whose rectangle
    ''' height is still 0. That size is then written back as the element's rectangle.
    ''' </summary>
    Private myParentSize As Size
    Public Property GraphicObjParentSize() As Size
        Get
            Return myParentSize
        End Get
        Set(ByVal value As Size)
            myParentSize = value
        End Set
    End Property


    ''' <summary>
    ''' Members from StatCrew_Headshot_Home onward have no explicit value, so they continue from
    ''' PieChart = 11: StatCrew_Headshot_Home is 12, StatCrew_Headshot_Guest 13, SystemDateTime 14,
    ''' RTD2 15, BG_VideoLayer 16, Animated_GIF 17 and StatCrewObj2 18. Inserting a member among
    ''' them shifts every later number, while DynamicObj stays at 100.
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
        StatCrew_Headshot_Home
        StatCrew_Headshot_Guest
        SystemDateTime
        RTD2
        BG_VideoLayer
        Animated_GIF
        StatCrewObj2
        DynamicObj = 100
    End Enum
    ''' <summary>
    ''' The field starts at 0, which no ObjTypes member has. Until GraphicObjType is set,
    ''' GraphicObj_GoDraw matches no kind, and only the alignment points step runs.
    ''' </summary>
    Private myGFXObjTyp As ObjTypes
    Public Property GraphicObjType() As ObjTypes
        Get
            Return myGFXObjTyp
        End Get
        Set(ByVal value As ObjTypes)
            ' DynamicObj is never stored. Assigning it stores RTD1, so reading GraphicObjType back
            ' returns RTD1, and the element draws text from UcExternalData1's ConsoleDataFields.
            If value = ObjTypes.DynamicObj Then value = ObjTypes.RTD1
            myGFXObjTyp = value
        End Set
    End Property

    ''' <summary>
    ''' Checked by GraphicObj_GoDraw_LiveWindow. While it is False, a LiveWindow element draws
    ''' nothing, not even its placeholder.
    ''' </summary>
    Private bLiveSupported As Boolean = False
    Public Property SupportsLiveVideo() As Boolean
        Get
            Return bLiveSupported
        End Get
        Set(ByVal value As Boolean)
            bLiveSupported = value
        End Set
    End Property

    Private bBGResizeSupported As Boolean = False
    Public Property SupportsBGVideoResize() As Boolean
        Get
            Return bBGResizeSupported
        End Get
        Set(ByVal value As Boolean)
            bBGResizeSupported = value
        End Set
    End Property

    ''' <summary>
    ''' A plain family, size and style triple that GraphicObjFont exposes instead of the Font
    ''' object. FontStyle holds the integer of the System.Drawing.FontStyle flags: 0 is Regular, 1
    ''' Bold, 2 Italic and 3 Bold plus Italic. UpdateMyFont casts it back.
    ''' </summary>
    <Serializable()> _
    Public Class clsFont
        ''' <summary>
        ''' These defaults match the Font built in New, so a fresh clsFont describes the same font
        ''' the element starts with.
        ''' </summary>
        Private sFN As String = "Times New Roman"
        Private iFS As Single = 14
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
    Private myclsFont As clsFont
    Private myFont As Font
    ''' <summary>
    ''' Rebuilds myFont only when the family name is non-empty, the size is above 0 and the style is
    ''' not negative. If the test fails, or the Font constructor throws (for example for a style the
    ''' family lacks), the exception is swallowed. myFont then keeps its earlier value, while the
    ''' clsFont just assigned is still stored.
    ''' </summary>
    Private Sub UpdateMyFont(ByVal clsFnt As clsFont)
        If clsFnt.FontFamilyName <> "" And clsFnt.FontSize > 0 And clsFnt.FontStyle > -1 Then
            Try
                myFont = New Font(clsFnt.FontFamilyName, clsFnt.FontSize, CType(clsFnt.FontStyle, System.Drawing.FontStyle))
            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' On the first read with nothing assigned, a clsFont is built from myFont and cached, and
    ''' later reads return that same instance. Changing its properties does not touch myFont,
    ''' because only the setter calls UpdateMyFont. A changed clsFont must be assigned back to take
    ''' effect.
    ''' </summary>
    Public Property GraphicObjFont() As clsFont
        Get
            If myclsFont Is Nothing Then
                myclsFont = New clsFont
                myclsFont.FontFamilyName = myFont.FontFamily.Name.ToString
                myclsFont.FontSize = myFont.Size
                myclsFont.FontStyle = CInt(myFont.Style)
                Return myclsFont
            Else
                Return myclsFont
            End If
        End Get
        Set(ByVal value As clsFont)
            myclsFont = value
            UpdateMyFont(myclsFont)
        End Set
    End Property
    ''' <summary>
    ''' myFont must exist before any draw or GraphicObjFont read, because text measuring and the
    ''' lazy getter both dereference it.
    ''' </summary>
    Public Sub New()
        myFont = New Font("Times New Roman", 14, FontStyle.Regular)
    End Sub


    ''' <summary>
    ''' For data-bound kinds, myGFXObjTyp_ReturnTextValue writes each fetched value back into this
    ''' field, so after a draw GraphicObjText returns the last displayed value.
    ''' </summary>
    Private myText As String = ""
    Public Property GraphicObjText() As String
        Get
            Return myText
        End Get
        Set(ByVal value As String)
            myText = value
        End Set
    End Property

    Public Sub GraphicObj_Select()
    End Sub

    ''' <summary>
    ''' Drawing can rewrite this path. The image lookup rule, the Templates fallbacks and the
    ''' placeholder substitutions for live window and background video all assign it.
    ''' </summary>
    Private myMediaPath As String = ""
    Public Property GraphicObjMediaPath() As String
        Get
            Return myMediaPath
        End Get
        Set(ByVal value As String)
            myMediaPath = value
        End Set
    End Property

    Private myLocation As Point
    Public Property GraphicObjLocation() As Point
        Get
            Return myLocation
        End Get
        Set(ByVal value As Point)
            myLocation = value
            ' Keeps the rectangle's corner equal to the location. The reverse does not hold:
            ' setting GraphicObjRectangle leaves myLocation unchanged.
            myRectangle.Location = value
        End Set
    End Property

    ''' <summary>
    ''' The element's layout box in canvas coordinates, and drawing may change it. Text grows its
    ''' height to fit, and image-like kinds with a height of 0 adopt their natural or parent size
    ''' here.
    ''' </summary>
    Private myRectangle As Rectangle
    Public Property GraphicObjRectangle() As Rectangle
        Get
            Return myRectangle
        End Get
        Set(ByVal value As Rectangle)
            myRectangle = value
        End Set
    End Property


    ''' <summary>
    ''' A packed ARGB value for Color.FromArgb(Integer), so &amp;HFFFF0000 is opaque red and 0 is
    ''' fully transparent black.
    ''' </summary>
    Private myTextColor As Integer
    Public Property GraphicObjTextColor() As Integer
        Get
            Return myTextColor
        End Get
        Set(ByVal value As Integer)
            myTextColor = value
        End Set
    End Property

    ''' <summary>
    ''' The bottom colour of the vertical text gradient. A value of 0 makes GraphicObj_GoDraw_Text
    ''' use the first colour for both ends, which gives solid text.
    ''' </summary>
    Private myTextColor2 As Integer
    Public Property GraphicObjTextColor2() As Integer
        Get
            Return myTextColor2
        End Get
        Set(ByVal value As Integer)
            myTextColor2 = value
        End Set
    End Property

    ''' <summary>
    ''' The colour of the one-pixel outline drawn around the glyphs after the fill. Left at 0 it is
    ''' fully transparent, so no outline shows.
    ''' </summary>
    Private myStrokeColor As Integer
    Public Property GraphicObjTextStrokeColor() As Integer
        Get
            Return myStrokeColor
        End Get
        Set(ByVal value As Integer)
            myStrokeColor = value
        End Set
    End Property

    Private myDyn_Desc As String
    Public Property DynamicSRCDesc() As String
        Get
            Return myDyn_Desc
        End Get
        Set(ByVal value As String)
            myDyn_Desc = value
        End Set
    End Property
    ''' <summary>
    ''' A zero-based index into the chosen source's field list in myGFXObjTyp_ReturnTextValue. An
    ''' index at or past the end of the list gives empty text.
    ''' </summary>
    Private myDyn_DF As Integer
    Public Property DynamicSRCDataField() As Integer
        Get
            Return myDyn_DF
        End Get
        Set(ByVal value As Integer)
            myDyn_DF = value
        End Set
    End Property
    Private myDyn_DA As Integer
    Public Property DynamicSRCAttrib() As Integer
        Get
            Return myDyn_DA
        End Get
        Set(ByVal value As Integer)
            myDyn_DA = value
        End Set
    End Property


    Public sStatCrewPlayerNumber As String = ""
    Private myPNGDir As String
    ''' <summary>
    ''' XmlIgnore keeps the FileInfo array out of XML serialization, so it is never restored from a
    ''' saved element.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public PNGs() As System.IO.FileInfo

    Public Property PNG_Sequence_Directory() As String
        Get
            Return myPNGDir
        End Get
        Set(ByVal value As String)
            ' The directory is kept only when BuildPNGArray reports success; otherwise the
            ' previous value stays.
            Dim bPNGsOKToUse As Boolean
            bPNGsOKToUse = BuildPNGArray(value)
            If bPNGsOKToUse Then myPNGDir = value
        End Set
    End Property
    ''' <summary>
    ''' An empty path returns False. For any other path it lists the *.png files in the folder that
    ''' holds the given sample file. The path must name a file, because its Directory is searched,
    ''' not the path itself.
    ''' </summary>
    Private Function BuildPNGArray(ByVal SamplePNGPath As String) As Boolean
        If SamplePNGPath <> "" Then
            '=================================================================================
            Dim [oF] As New System.IO.FileInfo(SamplePNGPath)
            Dim o() As System.IO.FileInfo = [oF].Directory.GetFiles("*.png")
            [oF] = Nothing
            '=================================================================================
        Else
            Return False
        End If
    End Function

    Private PNG_Pointer As Integer
    Private myPNGLoop As Boolean
    Public Property PNG_Loop() As Boolean
        Get
            Return myPNGLoop
        End Get
        Set(ByVal value As Boolean)
            myPNGLoop = value
        End Set
    End Property

    ''' <summary>
    ''' -1 means no variable is chosen. myGFXObjTyp_ReturnTextValue passes the number to GetVBL and
    ''' shows empty text when no variable comes back.
    ''' </summary>
    Private myWebVBLNumber As Integer = -1
    Public Property WebVariableNumber() As Integer
        Get
            Return myWebVBLNumber
        End Get
        Set(ByVal value As Integer)
            myWebVBLNumber = value
        End Set
    End Property

    ''' <summary>
    ''' -1 means no format is chosen. Only 0 to 3 produce text; any other value leaves the element's
    ''' text as it was before the draw.
    ''' </summary>
    Private mySystemDateTimeSelection As Integer = -1
    Public Property SystemDateTimeSelection() As Integer
        Get
            Return mySystemDateTimeSelection
        End Get
        Set(ByVal value As Integer)
            mySystemDateTimeSelection = value
        End Set
    End Property

    Private myAudioClip As String
    Public Property AudioClip() As String
        Get
            Return myAudioClip
        End Get
        Set(ByVal value As String)
            myAudioClip = value
        End Set
    End Property

    ''' <summary>
    ''' Declared with an upper bound of 9, so the array holds ten slots, 0 to 9, all Nothing until
    ''' filled.
    ''' </summary>
    Public PieSlice(9) As clsPieChart.Slice

    ''' <summary>
    ''' -1 marks the value as unset. The setter stores a value only while the field is still -1, so
    ''' the first assignment wins and later ones are ignored.
    ''' </summary>
    Private myBaseTime As Long = -1
    Public Property BaseTimeTicks() As Long
        Get
            Return myBaseTime
        End Get
        Set(ByVal value As Long)
            If myBaseTime = -1 Then myBaseTime = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as the given value times 1,000,000 and divided back on read, so setting 250 stores
    ''' 250,000,000 and reads back 250. Inputs above about 9.2 trillion overflow the Long
    ''' multiplication and throw.
    ''' </summary>
    Private myTimeLineDelay_ticks As Long = 0
    Public Property TimeLine_AppearDelay_ms() As Long
        Get
            Return myTimeLineDelay_ticks / 1000000
        End Get
        Set(ByVal value As Long)
            Dim ld As Long = value * 1000000
            myTimeLineDelay_ticks = ld
        End Set
    End Property
    '================================================================
    Private myGifAnimator As New clsGifAnimator
    ''' <summary>
    ''' The animator keeps its load and playback state across draws. GraphicObj_GoDraw_APNG drives
    ''' it through load, restart, frame grabs and stop.
    ''' </summary>
    Public Property Gif_Animatior() As clsGifAnimator
        Get
            Return myGifAnimator
        End Get
        Set(ByVal value As clsGifAnimator)
            myGifAnimator = value
        End Set
    End Property
    '================================================================

    ''' <summary>''' CREATE SCALED BMC WE CAN USE
    ''' WHEN NOT LIVE RENDERING   ''' </summary>
    ''' <param name="sImgSrc"></param>
    ''' <param name="iDesiredWidth"></param>
    ''' <param name="iDesiredHeight"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Xml.Serialization.XmlIgnore()> Public ScaledBMP As Bitmap
    ''' <summary>
    ''' Stretches the whole source image into a new 32-bit ARGB bitmap of exactly the requested
    ''' size, keeps it in ScaledBMP and returns True. A Nothing path, a size of 0 or less, or a file
    ''' that doesn't exist returns False before ScaledBMP is touched. A file that won't load returns
    ''' False with ScaledBMP disposed and set to Nothing. Aspect ratio is not kept: a 1000 by 500
    ''' source asked for at 300 by 300 is squeezed horizontally.
    ''' </summary>
    Public Function CreateScaledBitmap(ByVal sImgSrc As String, ByVal iDesiredWidth As Integer, ByVal iDesiredHeight As Integer) As Boolean
        If sImgSrc Is Nothing = True Then Return False
        If iDesiredWidth <= 0 Then Return False
        If iDesiredHeight <= 0 Then Return False
        ' A path made only of spaces counts as empty.
        Dim sTmpPath As String = sImgSrc.Trim
        If sTmpPath = "" Then Return False
        If System.IO.File.Exists(sImgSrc) = False Then Return False
        '===============================================================================
        If ScaledBMP Is Nothing = False Then ScaledBMP.Dispose()
        ScaledBMP = New Bitmap(iDesiredWidth, iDesiredHeight, Imaging.PixelFormat.Format32bppArgb)
        Dim g As Graphics = Graphics.FromImage(ScaledBMP)
        If g Is Nothing = True Then Return False
        Dim DestRect As Rectangle = New Rectangle(0, 0, iDesiredWidth, iDesiredHeight)
        Dim SrcRect As Rectangle
        Dim BmpIn As Bitmap
        Try
            ' Bitmap(String) throws for a file that isn't a readable image. The new Graphics and
            ' bitmap are then released, so the caller finds ScaledBMP as Nothing.
            BmpIn = New Bitmap(sImgSrc)
        Catch ex As Exception
            g.Dispose() : g = Nothing
            ScaledBMP.Dispose() : ScaledBMP = Nothing
            Return False
        End Try
        If BmpIn Is Nothing = True Then Return False
        SrcRect = New Rectangle(0, 0, BmpIn.Width, BmpIn.Height)
        ' Speed-oriented settings: low interpolation scales quickly at the cost of smoothness,
        ' which suits rescaling during a draw.
        With g
            .CompositingQuality = CompositingQuality.HighSpeed
            .SmoothingMode = SmoothingMode.HighSpeed
            .InterpolationMode = InterpolationMode.Low
            .CompositingMode = CompositingMode.SourceOver
            .PixelOffsetMode = PixelOffsetMode.HighSpeed
        End With
        ' Passing both rectangles in pixels maps the full source onto the full destination, and
        ' that mapping performs the resize.
        g.DrawImage(BmpIn, DestRect, SrcRect, GraphicsUnit.Pixel)
        g.Dispose() : g = Nothing
        BmpIn.Dispose() : BmpIn = Nothing
        Return True
        '===============================================================================

    End Function


    Public Event ControlExternalScaler(ByVal LiveWindow As Rectangle)

    ''' <summary>
    ''' Fills the ByRef text for the data-bound kinds. The caller passes the myText field itself, so
    ''' the fetched value persists, and upper-casing and &lt;br&gt; replacement also rewrite the
    ''' stored text. Each list source follows one pattern: a missing list gives "Error", an index
    ''' inside the list gives that entry, and an index past the end or a failing read gives "".
    ''' TextObj keeps its text unless a CALC_ rule replaces it.
    ''' </summary>
    Private Sub myGFXObjTyp_ReturnTextValue(ByVal myGFXObjTyp As ObjTypes, ByRef myText As String)
        If myGFXObjTyp = ObjTypes.StatCrewObj Then
            If frmUI.UcStatCrew1.StatCrew_Data_Field_Values Is Nothing = True Then
                myText = "Error"
            ElseIf frmUI.UcStatCrew1.StatCrew_Data_Field_Values.Count > DynamicSRCDataField Then
                Try
                    myText = frmUI.UcStatCrew1.StatCrew_Data_Field_Values(DynamicSRCDataField).ToString
                Catch ex As Exception
                    myText = ""
                End Try
            Else
                myText = ""
            End If
        End If
        ' Same handling as above, but against UcStatCrew2.
        If myGFXObjTyp = ObjTypes.StatCrewObj2 Then
            If frmUI.UcStatCrew2.StatCrew_Data_Field_Values Is Nothing = True Then
                myText = "Error"
            ElseIf frmUI.UcStatCrew2.StatCrew_Data_Field_Values.Count > DynamicSRCDataField Then
                Try
                    myText = frmUI.UcStatCrew2.StatCrew_Data_Field_Values(DynamicSRCDataField).ToString
                Catch ex As Exception
                    myText = ""
                End Try
            Else
                myText = ""
            End If
        End If
        If myGFXObjTyp = ObjTypes.WebVariable Then
            ' GetVBL is called through a new instance, and its return value replaces that
            ' instance. A Nothing result gives empty text.
            Dim oVBL As New clsWebVBLs.classVBL
            oVBL = oVBL.GetVBL(myWebVBLNumber)
            If oVBL Is Nothing = True Then
                myText = ""
            Else
                myText = oVBL.VBLValue
                oVBL = Nothing
            End If
        End If
        ' RTD1 and RTD2 read arrays from UcExternalData1 and UcExternalData2. They test Length
        ' rather than Count, and they turn a Nothing entry into "" rather than "Error".
        If myGFXObjTyp = ObjTypes.RTD1 Then
            If frmUI.UcExternalData1.ConsoleDataFields Is Nothing = True Then
                myText = "Error"
            ElseIf frmUI.UcExternalData1.ConsoleDataFields.Length > DynamicSRCDataField Then
                Try
                    myText = frmUI.UcExternalData1.ConsoleDataFields(DynamicSRCDataField)
                    If myText Is Nothing = True Then myText = ""
                Catch ex As Exception
                    myText = ""
                End Try
            Else
                myText = ""
            End If
        End If
        If myGFXObjTyp = ObjTypes.RTD2 Then
            If frmUI.UcExternalData2.ConsoleDataFields Is Nothing = True Then
                myText = "Error"
            ElseIf frmUI.UcExternalData2.ConsoleDataFields.Length > DynamicSRCDataField Then
                Try
                    myText = frmUI.UcExternalData2.ConsoleDataFields(DynamicSRCDataField)
                    If myText Is Nothing = True Then myText = ""
                Catch ex As Exception
                    myText = ""
                End Try
            Else
                myText = ""
            End If
        End If
        If myGFXObjTyp = ObjTypes.SystemDateTime Then
            If mySystemDateTimeSelection >= 0 Then
                Select Case mySystemDateTimeSelection
                    ' Case 0 uses "h:mm", a 12-hour clock without AM/PM, so 14:05 shows as 2:05.
                    ' Cases 1 to 3 use the current culture's short time ("t"), short date ("d")
                    ' and long date ("D") patterns, so the output changes with regional settings.
                    Case 0 : myText = Now.ToString("h:mm")
                    Case 1 : myText = Now.ToString("t")
                    Case 2 : myText = Now.ToString("d")
                    Case 3 : myText = Now.ToString("D")
                End Select
            End If
        End If
        '====================================================================================
        If _myRule.Param_Operator Is Nothing = False AndAlso _
        _myRule.Param_Operator.Trim <> "" AndAlso _
        _myRule.Param_Operator.Trim.ToUpper.Contains("CALC_") = True Then
            ' A CALC_ rule overrides whatever the source produced for every text kind, including
            ' plain TextObj, because it runs after all the per-kind branches.
            myText = _myRule.ReturnTextValue
        End If
        '===================================================================
        If myForceUpperCase = True Then myText = myText.ToUpper
        ' Upper-casing runs first and turns <br> into <BR>, which is why the replacement ignores
        ' case; "HOME<br>TEAM" becomes HOME and TEAM on two lines. The lower-cased Contains test
        ' skips the regex when no tag is present.
        If myText.ToLower.Contains("<br>") = True Then
            myText = System.Text.RegularExpressions.Regex.Replace(myText, "<br>", vbNewLine, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        End If
        If myText Is Nothing Then
            myText = ""
        End If
        '=====================================================================
    End Sub
    ' '=================================================================================================
    Private Sub myGFXObjTyp_Image_ReturnPath()
        '=================================================================================================
        If _myRule.Param_Operator Is Nothing = False AndAlso _
  _myRule.Param_Operator.Trim <> "" AndAlso _
  _myRule.Param_Operator.Trim.ToUpper = "IS_AN_IMAGE_FILE" Then
            ' With an IS_AN_IMAGE_FILE rule, ParamA gives a file name without extension. It is
            ' looked up as name.* in three places in order: the clip directory, its Templates
            ' subfolder, then a fixed temporary folder under local application data. In each place
            ' only the first file GetFiles returns is checked, and it counts only if it ends in
            ' .BMP, .PNG, .JPG or .APNG.
            Dim SearchFileName As String = ""
            Dim bParamA_OK As Boolean = _myRule.ExtractDataObjValues_ParamA(SearchFileName)
            If bParamA_OK = True AndAlso SearchFileName Is Nothing = False AndAlso SearchFileName.Trim <> "" Then
                ' Appends a backslash only to the local copy; ClipDirectory itself is unchanged.
                Dim sClipDir As String = glob_ProgramSettings.ClipDirectory
                If sClipDir.Trim.EndsWith("\") = False Then sClipDir &= "\"
                Dim bFNFound As Boolean = False
                Dim sFoundFileName As String = ""
                'FIRST CHECK THE NORMAL CLIPS DIR
                Dim sFilesFound() As String = System.IO.Directory.GetFiles(sClipDir, SearchFileName & ".*")
                If sFilesFound Is Nothing = False AndAlso _
                    sFilesFound.Length > 0 AndAlso _
                    sFilesFound(0) Is Nothing = False AndAlso _
                    sFilesFound(0).Trim <> "" AndAlso _
                    (sFilesFound(0).Trim.ToUpper.EndsWith(".BMP") = True Or _
                   sFilesFound(0).Trim.ToUpper.EndsWith(".PNG") = True Or _
                   sFilesFound(0).Trim.ToUpper.EndsWith(".JPG") = True Or _
                   sFilesFound(0).Trim.ToUpper.EndsWith(".APNG") = True) Then
                    bFNFound = True
                    sFoundFileName = sFilesFound(0)
                End If
                ' Both flags change together, so either one alone would do. The Templates folder
                ' is searched only when the clip directory gave no image.
                If bFNFound = False And sFoundFileName = "" Then
                    'THE USER MAY HAVE TO PICK FROM TEMPLATES DIR
                    'SEE IF WE CAN GRAB IT FROM THE TEMPLATES DIR
                    Dim sFilesFoundInTemplatesDir() As String = System.IO.Directory.GetFiles(sClipDir & "Templates", SearchFileName & ".*")
                    If sFilesFoundInTemplatesDir Is Nothing = False AndAlso _
                    sFilesFoundInTemplatesDir.Length > 0 AndAlso _
                    sFilesFoundInTemplatesDir(0) Is Nothing = False AndAlso _
                    sFilesFoundInTemplatesDir(0).Trim <> "" AndAlso _
                    (sFilesFoundInTemplatesDir(0).Trim.ToUpper.EndsWith(".BMP") = True Or _
                   sFilesFoundInTemplatesDir(0).Trim.ToUpper.EndsWith(".PNG") = True Or _
                   sFilesFoundInTemplatesDir(0).Trim.ToUpper.EndsWith(".JPG") = True Or _
                   sFilesFoundInTemplatesDir(0).Trim.ToUpper.EndsWith(".APNG") = True) Then
                        bFNFound = True
                        sFoundFileName = sFilesFoundInTemplatesDir(0)
                    End If

                End If
                If bFNFound = False And sFoundFileName = "" Then
                    'STILL NOT FOUND THE USER MIGHT BE USING THE CLASS IN THE VMIX SCREEN
                    'FOR STATCREW
                    'SEE IF WE CAN GRAB IT FROM THE LOCAL STATCREW DOWNLOAD DIR
                    '======================================================================================================================
                    Dim sLocalStatCrewDownloadDirectory As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\tmpStatCrew\"
                    ' Left as Nothing when the folder does not exist, so the check below fails
                    ' without GetFiles throwing for a missing directory.
                    Dim sSFileNames() As String = Nothing
                    If System.IO.Directory.Exists(sLocalStatCrewDownloadDirectory) = True Then
                        sSFileNames = System.IO.Directory.GetFiles(sLocalStatCrewDownloadDirectory, SearchFileName & ".*")
                    End If
                    If sSFileNames Is Nothing = False AndAlso _
                    sSFileNames.Length > 0 AndAlso _
                    sSFileNames(0) Is Nothing = False AndAlso _
                    sSFileNames(0).Trim <> "" AndAlso _
                    (sSFileNames(0).Trim.ToUpper.EndsWith(".BMP") = True Or _
                   sSFileNames(0).Trim.ToUpper.EndsWith(".PNG") = True Or _
                   sSFileNames(0).Trim.ToUpper.EndsWith(".JPG") = True Or _
                   sSFileNames(0).Trim.ToUpper.EndsWith(".APNG") = True) Then
                        bFNFound = True
                        sFoundFileName = sSFileNames(0)
                    End If
                    '======================================================================================================================
                End If
                '==============================================================================================================
                If bFNFound And sFoundFileName <> "" AndAlso myMediaPath <> sFoundFileName Then
                    ' Only a changed path replaces myMediaPath. The cached ScaledBMP is dropped
                    ' with it, so the next draw rescales from the new file; finding the same file
                    ' again keeps the cache.
                    myMediaPath = sFoundFileName
                    '=====================================================================================================
                    If ScaledBMP Is Nothing = False Then
                        ScaledBMP.Dispose()
                        ScaledBMP = Nothing
                    End If
                    '=====================================================================================================
                End If
                '==============================================================================================================
            End If
        End If
        '=================================================================================================
        If System.IO.File.Exists(myMediaPath) = False Then
            ' A path that does not exist is retried by its file name under MediaDir\Templates, so
            ' a stored path ending in logo.png becomes MediaDir\Templates\logo.png when that file
            ' exists. MediaDir is a shared value, and the trailing backslash added here stays on
            ' it.
            Dim myImageFile As New System.IO.FileInfo(myMediaPath)
            If myImageFile Is Nothing = False Then
                If MediaDir.EndsWith("\") = False Then MediaDir &= "\"
                If System.IO.File.Exists(MediaDir & "Templates\" & myImageFile.Name) = True Then
                    myMediaPath = MediaDir & "Templates\" & myImageFile.Name
                End If
            End If
        End If
        '=================================================================================================
    End Sub
    '=================================================================================================
    Private Sub myGFXObjTyp_Image_DrawImage(ByRef refGFX As Graphics, _
                                             ByVal uc_playerCntrl_Calling As Boolean, _
                                             ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer)
        '=================================================================================================
        If ScaledBMP Is Nothing = True Then
            ' The cache is built when missing and rebuilt when its size no longer matches
            ' myRectangle, for example after a resize from 200 by 100 to 400 by 200. A failed
            ' build leaves ScaledBMP as Nothing, which sends drawing to the full-image branch
            ' below.
            If CreateScaledBitmap(myMediaPath, myRectangle.Width, myRectangle.Height) = False Then
                If ScaledBMP Is Nothing = False Then ScaledBMP.Dispose()
                ScaledBMP = Nothing
            End If
        Else
            ' Matching width and height means the cached bitmap is reused as it is.
            If ScaledBMP.Width = myRectangle.Width And ScaledBMP.Height = myRectangle.Height Then
            Else
                If CreateScaledBitmap(myMediaPath, myRectangle.Width, myRectangle.Height) = False Then
                    If ScaledBMP Is Nothing = False Then ScaledBMP.Dispose()
                    ScaledBMP = Nothing
                End If
            End If
        End If

        Dim bmp As Bitmap
        Dim g As Graphics
        Dim iSize As Rectangle
        ' Reached when no scaled copy could be made, for example for a rectangle with width or
        ' height 0, which CreateScaledBitmap rejects. The file is copied into a 32-bit ARGB bitmap
        ' so tImg can be disposed at once, which releases the lock Image.FromFile keeps on the
        ' file.
        If ScaledBMP Is Nothing = True Then
            Dim tImg As System.Drawing.Image
            tImg = System.Drawing.Image.FromFile(myMediaPath)
            bmp = New Bitmap(tImg.Width, tImg.Height, Imaging.PixelFormat.Format32bppArgb)
            ' Copying the resolution keeps the copy's DPI equal to the source's, because
            ' DrawImageUnscaled sizes an image by its resolution.
            bmp.SetResolution(tImg.HorizontalResolution, tImg.VerticalResolution)
            g = Graphics.FromImage(bmp)
            If g Is Nothing = False Then
                With g
                    .CompositingQuality = CompositingQuality.HighSpeed
                    .SmoothingMode = SmoothingMode.HighSpeed
                    .InterpolationMode = InterpolationMode.Low ' High
                    .CompositingMode = CompositingMode.SourceOver
                    .PixelOffsetMode = PixelOffsetMode.HighSpeed
                End With
                g.DrawImageUnscaled(tImg, 0, 0)
                g.Dispose()
                g = Nothing
            End If
            If tImg Is Nothing = False Then
                tImg.Dispose() : tImg = Nothing
            End If
            ' If the rectangle has a height, the bitmap is drawn into it. With height 0 the
            ' element adopts the image's natural size: a 640 by 360 image at location (50, 20)
            ' sets myRectangle to 50, 20, 640, 360, so later draws have a box.
            If myRectangle.Size.Height > 0 Then
                If uc_playerCntrl_Calling = True Then
                    Dim P As New Drawing.Point
                    ' Player coordinates are relative to the overlay location passed in, so an
                    ' element at (300, 200) in an overlay at (100, 50) draws at (200, 150).
                    P.X = myRectangle.Location.X - OverlayLocationX
                    P.Y = myRectangle.Location.Y - OverlayLocationY
                    Try : refGFX.DrawImageUnscaled(bmp, P.X, P.Y) : Catch ex As Exception : End Try
                Else
                    Try : refGFX.DrawImage(bmp, myRectangle) : Catch ex As Exception : End Try
                End If
            Else
                iSize.Height = bmp.Size.Height
                iSize.Width = bmp.Size.Width
                iSize.Location = GraphicObjLocation
                Try : refGFX.DrawImage(bmp, iSize) : Catch ex As Exception : End Try
                myLocation = iSize.Location
                myRectangle = iSize
            End If
            iSize = Nothing
            bmp.Dispose()
            bmp = Nothing
        Else
            '=====================================================================================================================
            If uc_playerCntrl_Calling = True Then
                Dim P As New Drawing.Point
                P.X = myRectangle.Location.X - OverlayLocationX
                P.Y = myRectangle.Location.Y - OverlayLocationY
                Try : refGFX.DrawImageUnscaled(ScaledBMP, P.X, P.Y) : Catch ex As Exception : End Try
            Else
                ' The cached bitmap already has the rectangle's size, so the editor draws it
                ' unscaled at the rectangle's corner.
                Try : refGFX.DrawImageUnscaled(ScaledBMP, New Point(myRectangle.X, myRectangle.Y)) : Catch ex As Exception : End Try
            End If
            '=========================================================================
        End If

    End Sub
    '=================================================================================================
    Private Sub GetRuleResult(ByRef RA As clsGfxRules.ResultActions, _
                   ByVal RenderLive As Boolean, _
                   ByVal bShowRuleResult As Boolean)
        ' The second parameter receives uc_playerCntrl_Calling from GraphicObj_GoDraw. In the
        ' editor with bShowRuleResult off, RA is forced to SHOW. Otherwise the rule is asked only
        ' when its Then, Else and Error results are all something other than NONE. If any of them
        ' is NONE, RA keeps the value it came in with, which from GraphicObj_GoDraw is the enum's
        ' zero default.
        If RenderLive = False Then
            If bShowRuleResult = True Then
                If _
                            (_myRule.ThenResult <> clsGfxRules.ResultActions.NONE And _
                             _myRule.ElseResult <> clsGfxRules.ResultActions.NONE And _
                             _myRule.ErrorResult <> clsGfxRules.ResultActions.NONE) _
                        Then

                    _myRule.GetRuleResult(RA)

                End If
            Else
                RA = clsGfxRules.ResultActions.SHOW
            End If
        Else
            If _
                            (_myRule.ThenResult <> clsGfxRules.ResultActions.NONE And _
        _myRule.ElseResult <> clsGfxRules.ResultActions.NONE And _
        _myRule.ErrorResult <> clsGfxRules.ResultActions.NONE) _
        Then

                _myRule.GetRuleResult(RA)

            End If
        End If
    End Sub

    ''' <summary>
    ''' VERY IMPORTANT FUCTION WAS MISSING RULE RESULT OF 'SHOW_FRAME_NUMBER ' WE NEED TO SELECT CERTAIN PART OF GIF TO RENDER BACK IN THE GFX PAGE
    ''' </summary>
    ''' <param name="refGFX"></param>
    ''' <param name="uc_playerCntrl_Calling"></param>
    ''' <param name="OverlayLocationX"></param>
    ''' <param name="OverlayLocationY"></param>
    ''' <param name="Zoom"></param>
    ''' <param name="bShowAlignmentTri"></param>
    ''' <param name="bShowRuleResult"></param>
    ''' <returns></returns>
    Public Function GraphicObj_GoDraw(ByRef refGFX As Graphics, _
                                      ByVal uc_playerCntrl_Calling As Boolean, _
                                      ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer, _
                                      ByVal Zoom As Decimal, _
                                      ByVal bShowAlignmentTri As Boolean, _
                                      ByVal bShowRuleResult As Boolean, _
                                      Optional ByVal DataDrivenEventDesc As String = "") As Boolean

        ' Leaving through Exit Function returns False, and so does each Exit Function below for a
        ' hidden element. True comes back for drawn kinds, for kinds with no case and for an image
        ' whose file is missing.
        If refGFX Is Nothing Then Exit Function

        Dim RA As clsGfxRules.ResultActions
        GetRuleResult(RA, uc_playerCntrl_Calling, bShowRuleResult)

        Dim sDefaultBGTxTColor As Integer = 125
        ' ScaleTransform multiplies into the Graphics' existing transform. Zoom therefore
        ' compounds if the same Graphics comes back without a reset: two calls at 1.5 leave a
        ' scale of 2.25. A zoom of 0 or less leaves the transform alone, and the player path never
        ' zooms.
        If uc_playerCntrl_Calling = False Then
            '        '================================================================================
            If Zoom > 0 Then refGFX.ScaleTransform(Zoom, Zoom) 'Scale!!!
            '        '================================================================================
        End If

        ' Kinds with no case here (MovieObj, AudioClip, PNG_Sequence, DynamicImg and PieChart)
        ' draw nothing but still reach the alignment points step and return True.
        Select Case myGFXObjTyp
            Case ObjTypes.TextObj, _
                ObjTypes.RTD1, _
                ObjTypes.StatCrewObj, _
                ObjTypes.WebVariable, _
                ObjTypes.SystemDateTime, _
                ObjTypes.RTD2, _
                ObjTypes.StatCrewObj2
                '==================================================================================================
                If RA = clsGfxRules.ResultActions.HIDE Then Exit Function
                '==================================================================================================
                myGFXObjTyp_ReturnTextValue(myGFXObjTyp, myText)
                If myText Is Nothing = True Then myText = ""
                Dim sDrawText As String = myText
                If uc_playerCntrl_Calling = False Then
                    ' The editor shows "[ ]" for blank text so the element still has something to
                    ' draw. Only the drawn text gets it, so a blank TextObj keeps its blank text.
                    If sDrawText.Trim = "" Then sDrawText = "[ ]"
                End If
                GraphicObj_GoDraw_Text(refGFX, sDrawText)
                '==================================================================================================
            Case ObjTypes.ImageObj
                '==================================================================================================
                If RA = clsGfxRules.ResultActions.HIDE Then
                    Exit Function
                Else
                    ' The path is resolved before the existence test, because the rule lookup or
                    ' the Templates fallback may point it at a different file.
                    myGFXObjTyp_Image_ReturnPath()
                    If System.IO.File.Exists(myMediaPath) = True Then
                        'IF WE FIND BMP,PNG,JPG THEN USE IT OTHERWISE
                        '==================================================================================================
                        myGFXObjTyp_Image_DrawImage(refGFX, _
                                                    uc_playerCntrl_Calling, _
                                                    OverlayLocationX, OverlayLocationY)
                    Else
                        Return True
                    End If
                    '==================================================================================================
                End If
            ' LiveWindow and BG_VideoLayer ignore RA, so a HIDE result never hides them.
            ' Animated_GIF gets RA passed down and interprets it itself.
            Case ObjTypes.LiveWindow
                '==================================================================================================
                GraphicObj_GoDraw_LiveWindow(refGFX, uc_playerCntrl_Calling, OverlayLocationX, OverlayLocationY)
            Case ObjTypes.BG_VideoLayer
                '==================================================================================================
                GraphicObj_GoDraw_BG_VideoLayer(refGFX, uc_playerCntrl_Calling, OverlayLocationX, OverlayLocationY)
            Case ObjTypes.StatCrew_Headshot_Home, ObjTypes.StatCrew_Headshot_Guest
                '==================================================================================================
                If RA = clsGfxRules.ResultActions.HIDE Then Exit Function
                GraphicObj_GoDraw_HeadShots(refGFX, uc_playerCntrl_Calling, OverlayLocationX, OverlayLocationY)
                '==================================================================================================
            Case ObjTypes.Animated_GIF
                '==================================================================================================
                GraphicObj_GoDraw_APNG(refGFX, uc_playerCntrl_Calling, OverlayLocationX, OverlayLocationY, RA)
                '==================================================================================================
        End Select
        '==================================================================================================
        GraphicObj_GoDraw_AlignmentPoints(refGFX, uc_playerCntrl_Calling, bShowAlignmentTri)
        '==================================================================================================
        Return True
        '==================================================================================================

        '=================================================================================================
    End Function
    '=================================================================================================
    Private Sub GraphicObj_GoDraw_Text(ByRef refGFX As Graphics, _
                                       ByVal sHTML_Compliant As String)
        ' Measures the text with myFont, gives an empty rectangle the measured size and grows a
        ' short one. It then builds a GraphicsPath of the glyphs, optionally fills a shadow path,
        ' fills the main path with a vertical gradient and outlines it in the stroke colour. Each
        ' brush, pen, path and format it creates is disposed before returning.
        Dim sDefaultBGTxTColor As Integer = 125

        ' Integer.MaxValue as the measuring width lets MeasureString lay the text out without
        ' wrapping, so only explicit line breaks split it and its width can be compared with the
        ' rectangle.
        Dim lMaxSize As New Size(Integer.MaxValue, Integer.MaxValue)
        Dim flags As TextFormatFlags = TextFormatFlags.NoPadding
        Dim lTextSize As Size
        Dim lTextSizeF As SizeF

        lTextSizeF = refGFX.MeasureString(sHTML_Compliant, myFont, lMaxSize.Width)
        lTextSize = lTextSizeF.ToSize
        ' A rectangle whose width or height is below 1 takes the measured text size for both.
        If myRectangle.Width < 1 Or myRectangle.Height < 1 Then
            myRectangle.Size = lTextSize
        End If
        ' A rectangle too short for the text grows to the measured height plus 10: a measured 33.6
        ' rounds by CInt to 34, giving 44. The width is not grown here.
        If myRectangle.Height < lTextSizeF.Height Then
            myRectangle.Height = CInt(lTextSizeF.Height) + 10
        End If
        Dim TxtAlignmentFormat As StringFormat = System.Drawing.StringFormat.GenericTypographic
        TxtAlignmentFormat.Alignment = myTxtAlign
        '======================================================================================================
        If myUseAntiAlias = True Then
            refGFX.SmoothingMode = SmoothingMode.AntiAlias
            refGFX.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit
        Else
            refGFX.SmoothingMode = SmoothingMode.None
            refGFX.TextRenderingHint = Drawing.Text.TextRenderingHint.SingleBitPerPixel
        End If
        Dim C1, C2 As Color
        Dim bmd As Brush
        Dim bmd2 As Brush
        C1 = Color.FromArgb(myTextColor)
        bmd = New SolidBrush(C1)

        If myTextColor2 <> 0 Then
            C2 = Color.FromArgb(myTextColor2)
        Else
            C2 = Color.FromArgb(myTextColor)
        End If
        bmd2 = New SolidBrush(C2)

        ' 125 is the alpha argument, so the drop shadow is black at about half opacity.
        Dim BGTxTColor As Color = Color.FromArgb(sDefaultBGTxTColor, 0, 0, 0)

        Dim Shadow_bmd As Brush
        Shadow_bmd = New SolidBrush(BGTxTColor)
        Dim PNEColor As Color = System.Drawing.Color.FromArgb(myStrokeColor)
        '======================================================================================================
        Dim myMaxFontSize As Single = myFont.Size
        Dim tFNT As Font
        Dim tFS As SizeF
        ' Without wrapping, the font shrinks by 2 at a time until the measured width is below the
        ' rectangle width or the size reaches 4 or less. For a 14-point font measuring 500 wide in
        ' a 300-wide box, it tries 12, 10 and so on, stopping at the first size that fits or at 4.
        If myWordWrap = False Then 'AND NO WORD WRAP CHECK IF TEXT LENGTH IS FITTING WITHIN
            'RECTANGLE
            If lTextSize.Width > myRectangle.Width Then 'IF NOT FITTING WITHIN THE RECTANGLE
                'FIRST REDUCE THE FONT SIZE UNTIL IT FITS!
                Do Until lTextSize.Width < myRectangle.Width Or myMaxFontSize <= 4
                    myMaxFontSize -= 2
                    tFNT = New Font(myFont.Name, myMaxFontSize, myFont.Style)
                    Using tFNT
                        tFS = refGFX.MeasureString(sHTML_Compliant, tFNT, lMaxSize.Width)
                        lTextSize = tFS.ToSize
                    End Using
                    Try
                        If tFNT Is Nothing = False Then
                            tFNT.Dispose() : tFNT = Nothing
                        End If
                    Catch ex As Exception

                    End Try
                Loop
            End If
            'font's size is in units per em.
            'When the font is set the the default dpi, 96dpi, then most all your
            'values will result in integer values. However, when you change the
            'the screen dpi or print dpi, rarely will the values turn out to be an integer value. 
            'This is the main cause for those annoying pixel jumps.
            myMaxFontSize = refGFX.DpiY * myMaxFontSize / 72 'convert font size to size to rendering unit
            ' Guards against a non-positive result by going back to myFont.Size. At 96 dpi the
            ' conversion above turns 12 into 96 × 12 / 72 = 16.
            If myMaxFontSize <= 0 Then myMaxFontSize = myFont.Size
        End If
        If myShowDropShadow = True Then
            'ASSIGNMENT PATH
            Dim gpDS As New GraphicsPath
            ' The shadow uses myRectangle, while the main text below is laid out 3 pixels up and
            ' left of it, so the shadow appears 3 pixels down and to the right.
            gpDS.AddString(sHTML_Compliant, myFont.FontFamily, CInt(myFont.Style), myMaxFontSize, myRectangle, TxtAlignmentFormat)
            refGFX.FillPath(Shadow_bmd, gpDS)
            gpDS.Dispose() : gpDS = Nothing
        End If

        Dim tmpTXtRect As New Rectangle
        ' A default one-pixel pen; DrawPath outlines the glyph path with it after the gradient
        ' fill.
        Dim P As New Pen(PNEColor)
        tmpTXtRect.Width = myRectangle.Width
        tmpTXtRect.Height = myRectangle.Height
        If tmpTXtRect.X < 0 Then tmpTXtRect.X = 0
        If tmpTXtRect.Y < 0 Then tmpTXtRect.Y = 0
        ' LinearGradientBrush throws for a rectangle with zero width or height, so both are kept
        ' at 1 or more.
        If tmpTXtRect.Height <= 0 Then tmpTXtRect.Height = 1
        If tmpTXtRect.Width <= 0 Then tmpTXtRect.Width = 1
        tmpTXtRect.X = myRectangle.X - 3
        tmpTXtRect.Y = myRectangle.Y - 3

        'ASSIGNMENT PATH
        Dim GP1 As New GraphicsPath
        GP1.AddString(sHTML_Compliant, myFont.FontFamily, CInt(myFont.Style), myMaxFontSize, tmpTXtRect, TxtAlignmentFormat)

        'CREATE GRADIENT THAT WE CAN USE!!!
        Dim MyGradient As New System.Drawing.Drawing2D.LinearGradientBrush(tmpTXtRect, C1, C2, 90)
        ' The 90 degree gradient runs from the first colour at the top of the shifted box to the
        ' second at the bottom. Glyphs near the box's top therefore take mostly the first colour.
        refGFX.FillPath(MyGradient, GP1)
        MyGradient.Dispose() : MyGradient = Nothing
        '=============================================================================================
        refGFX.DrawPath(P, GP1)

        P.Dispose() : P = Nothing
        GP1.Dispose() : GP1 = Nothing
        tmpTXtRect = Nothing
        TxtAlignmentFormat.Dispose() : TxtAlignmentFormat = Nothing
        bmd.Dispose() : bmd = Nothing
        bmd2.Dispose() : bmd2 = Nothing
        Shadow_bmd.Dispose() : Shadow_bmd = Nothing
        C1 = Nothing
        BGTxTColor = Nothing
        PNEColor = Nothing
        '=============================================================================================
    End Sub
    '=================================================================================================
    Private Sub GraphicObj_GoDraw_LiveWindow(ByRef refGFX As Graphics, _
                                             ByVal uc_playerCntrl_Calling As Boolean, _
                                             ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer)
        '=================================================================================================
        If uc_playerCntrl_Calling = True Then Exit Sub
        '=================================================================================================
        If SupportsLiveVideo = False Then Exit Sub
        '=================================================================================================
        If System.IO.File.Exists(myMediaPath) = False Then
            ' With no file at the stored path, the element switches to ColorBars_Camera1.png from
            ' the program folder and returns without drawing, so the placeholder appears from the
            ' next draw. If that file is missing too, nothing is drawn.
            Dim sDefaultMediaPath As String = Application.StartupPath & "\ColorBars_Camera1.png"
            If System.IO.File.Exists(sDefaultMediaPath) = True Then
                myMediaPath = sDefaultMediaPath : Exit Sub
            End If
        ElseIf System.IO.File.Exists(myMediaPath) = True Then

            Dim tImg As System.Drawing.Image
            ' Same copy-then-dispose pattern as image drawing, which releases the file lock before
            ' drawing.
            tImg = System.Drawing.Image.FromFile(myMediaPath)
            Dim bmp As New Bitmap(tImg.Width, tImg.Height, Imaging.PixelFormat.Format32bppArgb)
            bmp.SetResolution(tImg.HorizontalResolution, tImg.VerticalResolution)
            Dim g As Graphics
            g = Graphics.FromImage(bmp)

            If g Is Nothing = False Then
                With g
                    .CompositingQuality = CompositingQuality.HighSpeed
                    .SmoothingMode = SmoothingMode.HighSpeed
                    .InterpolationMode = InterpolationMode.Low ' High
                    .CompositingMode = CompositingMode.SourceOver
                    .PixelOffsetMode = PixelOffsetMode.HighSpeed
                End With
                g.DrawImage(tImg, 0, 0)
                g.Dispose()
                g = Nothing
            End If
            If tImg Is Nothing = False Then
                tImg.Dispose() : tImg = Nothing
            End If

            Dim iSize As Rectangle
            ' Height 0 means no size yet. The image is then stretched to the parent size at (0,
            ' 0), and that size with the stored location becomes myRectangle: a 1920 by 1080
            ' parent gives a 1920 by 1080 box at GraphicObjLocation.
            If myRectangle.Size.Height > 0 Then
                If uc_playerCntrl_Calling = True Then
                    Dim P As New Drawing.Point
                    P.X = myRectangle.Location.X - OverlayLocationX
                    P.Y = myRectangle.Location.Y - OverlayLocationY
                    refGFX.DrawImage(bmp, P)
                Else
                    refGFX.DrawImage(bmp, myRectangle)
                End If
            Else
                '================================================================
                iSize.Height = myParentSize.Height
                iSize.Width = myParentSize.Width

                iSize.Location = GraphicObjLocation
                refGFX.DrawImage(bmp, 0, 0, iSize.Width, iSize.Height)
                myLocation = iSize.Location
                myRectangle = iSize
                '================================================================
            End If
            iSize = Nothing
            bmp.Dispose()
            bmp = Nothing
            '================================================================

        ElseIf System.IO.File.Exists(myMediaPath) = False Then
            Exit Sub
        End If
        '=================================================================================================
    End Sub
    '=================================================================================================
    Private Sub GraphicObj_GoDraw_BG_VideoLayer(ByRef refGFX As Graphics, _
                                             ByVal uc_playerCntrl_Calling As Boolean, _
                                             ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer)
        '=================================================================================================
        If uc_playerCntrl_Calling = True Then Exit Sub
        '=================================================================================================
        Dim sDefaultMediaPath As String = Application.StartupPath & "\bg_video-3.png"
        ' A missing file is swapped for bg_video-3.png from the program folder, and the call
        ' returns without drawing.
        If System.IO.File.Exists(myMediaPath) = False Then
            If System.IO.File.Exists(sDefaultMediaPath) = True Then
                myMediaPath = sDefaultMediaPath : Exit Sub
            End If
        ElseIf System.IO.File.Exists(myMediaPath) = True Then
            Dim iFinfo As New System.IO.FileInfo(myMediaPath)
            If iFinfo Is Nothing = False Then
                ' Any existing file not named bg_video-3.png is also replaced when the default
                ' exists. So whenever that file is present, this layer draws a file of that name.
                If iFinfo.Name <> "bg_video-3.png" Then
                    If System.IO.File.Exists(sDefaultMediaPath) = True Then
                        myMediaPath = sDefaultMediaPath
                    End If
                End If
            End If

            Dim tImg As System.Drawing.Image
            tImg = System.Drawing.Image.FromFile(myMediaPath)
            Dim bmp As New Bitmap(tImg.Width, tImg.Height, Imaging.PixelFormat.Format32bppArgb)
            bmp.SetResolution(tImg.HorizontalResolution, tImg.VerticalResolution)
            Dim g As Graphics
            g = Graphics.FromImage(bmp)

            If g Is Nothing = False Then
                With g
                    .CompositingQuality = CompositingQuality.HighSpeed
                    .SmoothingMode = SmoothingMode.HighSpeed
                    .InterpolationMode = InterpolationMode.Low ' High
                    .CompositingMode = CompositingMode.SourceOver
                    .PixelOffsetMode = PixelOffsetMode.HighSpeed
                End With
                g.DrawImage(tImg, 0, 0)
                g.Dispose()
                g = Nothing
            End If
            If tImg Is Nothing = False Then
                tImg.Dispose() : tImg = Nothing
            End If

            Dim iSize As Rectangle
            ' As for the live window, height 0 stretches the image to the parent size and stores
            ' that size as the rectangle.
            If myRectangle.Size.Height > 0 Then
                If uc_playerCntrl_Calling = True Then
                    Dim P As New Drawing.Point
                    P.X = myRectangle.Location.X - OverlayLocationX
                    P.Y = myRectangle.Location.Y - OverlayLocationY
                    refGFX.DrawImage(bmp, P)
                Else
                    refGFX.DrawImage(bmp, myRectangle)
                End If
            Else
                '================================================================
                iSize.Height = myParentSize.Height
                iSize.Width = myParentSize.Width

                iSize.Location = GraphicObjLocation
                refGFX.DrawImage(bmp, 0, 0, iSize.Width, iSize.Height)
                myLocation = iSize.Location
                myRectangle = iSize
                '================================================================
            End If
            iSize = Nothing
            bmp.Dispose()
            bmp = Nothing
            '================================================================

        ElseIf System.IO.File.Exists(myMediaPath) = False Then
            Exit Sub
        End If
        '=================================================================================================
    End Sub
    '=================================================================================================
    Private Sub GraphicObj_GoDraw_HeadShots(ByRef refGFX As Graphics, _
                                            ByVal uc_playerCntrl_Calling As Boolean, _
                                             ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer)
        '=================================================================================================
        Dim iSize As Rectangle
        '============================================================================================================================
        Dim sTmpLastName As String = ""
        ' The headshot path is resolved in order: the selected player's stored headshot path if
        ' that file exists, then a roster search by the selected name, then a search of the
        ' headshot folder. Home and guest both read from UcStatCrew1, and the last argument, True
        ' or False, picks the home or guest side.
        Dim sTmpPath As String = ""
        If myGFXObjTyp = ObjTypes.StatCrew_Headshot_Home Then
            If System.IO.File.Exists(frmUI.UcStatCrew1.SelectedPlayer_Home_HeadShotImagePath) = True Then
                sTmpPath = frmUI.UcStatCrew1.SelectedPlayer_Home_HeadShotImagePath
            Else
                sTmpLastName = frmUI.UcStatCrew1.SelectedPlayer_Home
                If sTmpLastName.Trim <> "" Then
                    frmUI.UcStatCrew1.SearchRosterForThisName(sTmpLastName, sTmpPath, True)
                    If sTmpPath.Trim = "" Then
                        frmUI.UcStatCrew1.SearchHeadshotDirForThisName(sTmpLastName, sTmpPath, True)
                    End If
                End If
            End If
        Else
            If System.IO.File.Exists(frmUI.UcStatCrew1.SelectedPlayer_Guest_HeadShotImagePath) = True Then
                sTmpPath = frmUI.UcStatCrew1.SelectedPlayer_Guest_HeadShotImagePath
            Else
                sTmpLastName = frmUI.UcStatCrew1.SelectedPlayer_Guest
                If sTmpLastName.Trim <> "" Then
                    frmUI.UcStatCrew1.SearchRosterForThisName(sTmpLastName, sTmpPath, False)
                    If sTmpPath.Trim = "" Then
                        frmUI.UcStatCrew1.SearchHeadshotDirForThisName(sTmpLastName, sTmpPath, False)
                    End If
                End If
            End If
        End If
        '============================================================================================================================
        Dim tImg As System.Drawing.Image = Nothing
        Dim bmp As Bitmap = Nothing
        '============================================================================================================================
        If System.IO.File.Exists(sTmpPath) = False And sTmpPath <> "" Then
            'LETS TRY TO FIND THE FILE ON MEDIADIR IF WE CAN FIND THE HEAD SHOT FILE THERE BASED ON THE FILE NAME
            Dim iFInfo As New System.IO.FileInfo(sTmpPath)
            ' A non-empty path that does not exist is retried by file name under
            ' MediaDir\headshots. If it is not there either, GoTo Skip ends the call with nothing
            ' drawn, not even the default headshot that an empty path gets in the editor.
            If iFInfo Is Nothing = False Then
                If MediaDir.EndsWith("\") = False Then MediaDir &= "\"
                If System.IO.File.Exists(MediaDir & "headshots\" & iFInfo.Name) = True Then
                    sTmpPath = MediaDir & "headshots\" & iFInfo.Name
                Else
                    GoTo Skip
                End If
            End If
        End If
        '============================================================================================================================
        If System.IO.File.Exists(sTmpPath) Then
            ' The file is read, cloned and copied into a new Bitmap inside Using, so the file and
            ' the intermediate images are released before drawing.
            Using srcImg As System.Drawing.Image = System.Drawing.Image.FromFile(sTmpPath), srcClone As Bitmap = CType(srcImg.Clone, Bitmap)
                tImg = New Bitmap(srcClone)
            End Using
            bmp = New Bitmap(tImg.Width, tImg.Height, Imaging.PixelFormat.Format32bppArgb)
            bmp.SetResolution(tImg.HorizontalResolution, tImg.VerticalResolution)
        ElseIf uc_playerCntrl_Calling = False Then
            'WE COULD NOT LOCATE THE HEADSHOT FILE
            'SO WE DRAW THE DEFAULT HEADSHOT IMAGE
            If myGFXObjTyp = ObjTypes.StatCrew_Headshot_Home Then
                ' Only the editor substitutes the built-in home or visitor image; in the player an
                ' unresolved headshot draws nothing.
                tImg = New Bitmap(CType(My.Resources.HomeHead.Clone, Bitmap))
                bmp = New Bitmap(tImg.Width, tImg.Height, Imaging.PixelFormat.Format32bppArgb)
                bmp.SetResolution(tImg.HorizontalResolution, tImg.VerticalResolution)
            Else
                tImg = New Bitmap(CType(My.Resources.VisitorHead.Clone, Bitmap))
                bmp = New Bitmap(tImg.Width, tImg.Height, Imaging.PixelFormat.Format32bppArgb)
                bmp.SetResolution(tImg.HorizontalResolution, tImg.VerticalResolution)
            End If
        End If
        '============================================================================================================================
        If bmp Is Nothing = False And tImg Is Nothing = False Then
            Dim g As Graphics
            g = Graphics.FromImage(bmp)
            If g Is Nothing = False Then
                With g
                    .CompositingQuality = CompositingQuality.HighSpeed
                    .SmoothingMode = SmoothingMode.HighSpeed
                    .InterpolationMode = InterpolationMode.Low ' High
                    .CompositingMode = CompositingMode.SourceOver
                    .PixelOffsetMode = PixelOffsetMode.HighSpeed
                End With
                g.DrawImage(tImg, 0, 0)
                g.Dispose()
                g = Nothing
            End If
            If tImg Is Nothing = False Then
                tImg.Dispose() : tImg = Nothing
            End If

            If myRectangle.Size.Height > 0 Then
                If uc_playerCntrl_Calling = True Then
                    Dim P As New Drawing.Point
                    P.X = myRectangle.Location.X - OverlayLocationX
                    P.Y = myRectangle.Location.Y - OverlayLocationY
                    ' Unlike plain images, the player path scales the headshot to the rectangle's
                    ' size at the overlay-relative position, so headshot files of any size fill
                    ' the same box.
                    refGFX.DrawImage(bmp, New Rectangle(P.X, P.Y, myRectangle.Width, myRectangle.Height))
                Else
                    refGFX.DrawImage(bmp, myRectangle)
                End If
            Else
                ' With height 0 the headshot's natural size becomes the element's rectangle, as
                ' for plain images.
                iSize.Height = bmp.Size.Height
                iSize.Width = bmp.Size.Width
                iSize.Location = GraphicObjLocation

                refGFX.DrawImage(bmp, iSize)
                myLocation = iSize.Location
                myRectangle = iSize
            End If
            iSize = Nothing
            bmp.Dispose()
            bmp = Nothing
        End If
Skip:
    End Sub
    '=================================================================================================
    Private Sub GraphicObj_GoDraw_APNG(ByRef refGFX As Graphics, _
                                       ByVal uc_playerCntrl_Calling As Boolean, _
                                       ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer, _
                                       ByVal raTMP As clsGfxRules.ResultActions)
        '=================================================================================================
        If System.IO.File.Exists(myMediaPath) = False Then
            ' A missing GIF path is retried by file name under MediaDir\Templates. When neither
            ' file exists, the call returns without touching the animator.
            Dim bID As New System.IO.FileInfo(myMediaPath)
            If bID Is Nothing = False Then
                If MediaDir.EndsWith("\") = False Then MediaDir &= "\"
                If System.IO.File.Exists(MediaDir & "Templates\" & bID.Name) = True Then
                    myMediaPath = MediaDir & "Templates\" & bID.Name
                    bID = Nothing
                Else
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        End If
        '=================================================================================================
        If uc_playerCntrl_Calling = True Then
            'CALLING THIS SUB VIA OPENGL DRAW REQUEST FROM THE PLAYER!!!!
            '============================================================================================================
            Dim bLoadGif As Boolean = False
            'setting manual load  with the rule result to SHOW or HIDE
            '==========================================================
            If raTMP <> clsGfxRules.ResultActions.NONE Then
                '*****************************************************************************************
                'GOT RULE OVERRIDE FROM THE COMMANDS ON SCREEN ARE WE SEND VIA CONSOLES
                '*****************************************************************************************
                If raTMP = clsGfxRules.ResultActions.SHOW Then
                    ' In the player, SHOW and the no-action case both follow the animator state. A
                    ' waiting or uninitialised GIF is restarted, and a loaded or playing one is
                    ' kept. At the end it restarts when looping, stays when KeepOpenAtEnd is set,
                    ' and otherwise stops being drawn. Any action other than SHOW, HIDE or NONE
                    ' leaves bLoadGif False, so nothing is drawn.
                    If myGifAnimator.GifState = clsGifAnimator.GifPlayingStates.WaitingForOK _
                    Or myGifAnimator.GifState = clsGifAnimator.GifPlayingStates.NotInitialized Then
                        myGifAnimator.ReStartGif()
                        bLoadGif = True
                    End If
                    If myGifAnimator.GifState = clsGifAnimator.GifPlayingStates.Loaded Then
                        bLoadGif = True
                    End If
                    If myGifAnimator.GifState = clsGifAnimator.GifPlayingStates.Playing Then
                        bLoadGif = True
                    End If
                    If myGifAnimator.GifState = clsGifAnimator.GifPlayingStates.EndReached Then
                        If myGifAnimator.LoopGif = True Then
                            myGifAnimator.ReStartGif()
                            bLoadGif = True
                        Else
                            If myGifAnimator.KeepOpenAtEnd = True Then
                                bLoadGif = True
                            Else
                                bLoadGif = False
                            End If
                        End If
                    End If
                ElseIf raTMP = clsGfxRules.ResultActions.HIDE Then
                    ' HIDE skips this draw and calls StopGif. A later SHOW then goes through the
                    ' state checks above again.
                    bLoadGif = False
                    myGifAnimator.StopGif()
                End If
            Else  'NO CONSOLE ACTIVITY
                '*****************************************************************************************
                'NO COMMANDS FROM CONSOLE SEND VIA OUR LEFT PANE CLICK LISTS!!!
                'LETS RESTART PLAY BACK OF GIF WHEN WE GOT HERE!!!
                '*****************************************************************************************
                If myGifAnimator.GifState = clsGifAnimator.GifPlayingStates.WaitingForOK _
                Or myGifAnimator.GifState = clsGifAnimator.GifPlayingStates.NotInitialized Then
                    ' Identical to the SHOW handling above, so without a rule action the GIF plays
                    ' whenever the player draws the element.
                    myGifAnimator.ReStartGif()
                    bLoadGif = True
                End If
                If myGifAnimator.GifState = clsGifAnimator.GifPlayingStates.Loaded Then
                    bLoadGif = True
                End If
                If myGifAnimator.GifState = clsGifAnimator.GifPlayingStates.Playing Then
                    bLoadGif = True
                End If
                If myGifAnimator.GifState = clsGifAnimator.GifPlayingStates.EndReached Then
                    If myGifAnimator.LoopGif = True Then
                        myGifAnimator.ReStartGif()
                        bLoadGif = True
                    Else
                        If myGifAnimator.KeepOpenAtEnd = True Then
                            bLoadGif = True
                        Else
                            bLoadGif = False
                        End If
                    End If
                End If
            End If
            '============================================================================================================
            Dim iShowFrame As Integer = -1
            ' -1 for either frame value means no frame was requested. Both values are passed to
            ' GrabNextFrame_OLD.
            Dim iStopAtFrame As Integer = -1
            '==================================
            'Get show frame from SHOW_FRAME_NUMBER
            '==================================
            If (_myRule.Param_Operator Is Nothing = False) And uc_playerCntrl_Calling = True AndAlso _
           _myRule.Param_Operator.Trim <> "" AndAlso _
           _myRule.Param_Operator.Trim.ToUpper = "SHOW_FRAME_NUMBER" Then

                ' ParamA is the frame number, and a numeric ParamB is added to it: A = 10 and B =
                ' 5 request frame 15. A numeric ParamB with a non-numeric or empty ParamA makes
                ' CInt(ParamA) throw, and the Catch sets the frame back to -1.
                Try

                    Dim ParamA As String = ""
                    Dim ParamB As String = ""

                    _myRule.ExtractDataObjValues_ParamA(ParamA)
                    _myRule.ExtractDataObjValues_ParamB(ParamB)
                    If ParamA Is Nothing = False AndAlso _
                    ParamA.Trim <> "" AndAlso _
                    IsNumeric(ParamA.Trim) Then

                        iShowFrame = CInt(ParamA)

                    End If
                    If ParamB Is Nothing = False AndAlso _
                    ParamB.Trim <> "" AndAlso _
                    IsNumeric(ParamB.Trim) Then

                        iShowFrame = CInt(ParamA) + CInt(ParamB)

                    End If

                Catch ex As Exception
                    iShowFrame = -1

                End Try

            End If
            '==================================
            'Get stop frame from STOP_AT_FRAME_NUMBER
            '==================================
            If (_myRule.Param_Operator Is Nothing = False) And uc_playerCntrl_Calling = True AndAlso _
          _myRule.Param_Operator.Trim <> "" AndAlso _
          _myRule.Param_Operator.Trim.ToUpper = "STOP_AT_FRAME_NUMBER" Then

                ' Same parsing as SHOW_FRAME_NUMBER, but it yields the stop frame. Param_Operator
                ' holds a single operator, so a rule sets either a show frame or a stop frame,
                ' never both.
                Try

                    Dim ParamA As String = ""
                    Dim ParamB As String = ""

                    _myRule.ExtractDataObjValues_ParamA(ParamA)
                    _myRule.ExtractDataObjValues_ParamB(ParamB)
                    If ParamA Is Nothing = False AndAlso ParamA.Trim <> "" AndAlso _
                    IsNumeric(ParamA.Trim) Then

                        iStopAtFrame = CInt(ParamA)

                    End If
                    If ParamB Is Nothing = False AndAlso ParamB.Trim <> "" AndAlso _
                    IsNumeric(ParamB.Trim) Then

                        iStopAtFrame = CInt(ParamA) + CInt(ParamB)

                    End If

                Catch ex As Exception
                    iStopAtFrame = -1

                End Try

            End If

            '*****************************************************************************************
            'If we would like this gif to start again launch it again!
            If bLoadGif = True Then
                ' The first pass only loads: it gives the animator the path and myRectangle as its
                ' target size, and draws nothing, so frames appear from the next draw. The target
                ' size is fixed at load time, so a later rectangle change is handled by scaling
                ' below, not by reloading.
                If myGifAnimator.GIFPath = "" Or myGifAnimator.GifState = clsGifAnimator.GifPlayingStates.NotInitialized Then
                    myGifAnimator.GIFPath = myMediaPath
                    myGifAnimator.ResizeGIFTo = myRectangle
                    myGifAnimator.LoadGif()
                ElseIf myGifAnimator.GIFPath.Trim <> "" And myGifAnimator.NumberOfFrames > 0 And myGifAnimator.GifState <> clsGifAnimator.GifPlayingStates.NotInitialized Then

                    ' The frame buffer takes the animator's resize size. When GrabNextFrame_OLD
                    ' returns True the buffer is drawn; otherwise it is only released.
                    Dim bmp As New Bitmap(myGifAnimator.ResizeGIFTo.Width, myGifAnimator.ResizeGIFTo.Height, Imaging.PixelFormat.Format32bppArgb)
                    Using bmp
                        If myGifAnimator.GrabNextFrame_OLD(bmp, uc_playerCntrl_Calling, iShowFrame, iStopAtFrame) = True Then

                            If bmp Is Nothing = False Then
                                If uc_playerCntrl_Calling = True Then
                                    Dim P As New Drawing.Point
                                    P.X = myRectangle.Location.X - OverlayLocationX
                                    P.Y = myRectangle.Location.Y - OverlayLocationY
                                    Try
                                        'DRAWIMAGEUNSCALED WOULD MAKE A RESIZED IMAGE TOO LARGE FOR
                                        'THE RECTANGLE IT IS SUPPOSED TO BE IN, SO SCALE WHEN THE SIZES DIFFER
                                        '============================================================================================
                                        If myRectangle.Size = bmp.Size Then
                                            refGFX.DrawImageUnscaled(bmp, P.X, P.Y)
                                        Else
                                            refGFX.DrawImage(bmp, New Rectangle _
                                               (x:=P.X, y:=P.Y, _
                                                Width:=myRectangle.Width, Height:=myRectangle.Height))
                                        End If
                                        '============================================================================================
                                    Catch ex As Exception
                                        Dim Sbug As String = ex.Message
                                    End Try

                                Else
                                    Try
                                        refGFX.DrawImageUnscaled(bmp, myRectangle.X, myRectangle.Y)
                                    Catch ex As Exception

                                    End Try


                                End If
                                bmp.Dispose() : bmp = Nothing
                            End If
                        Else
                            If bmp Is Nothing = False Then
                                bmp.Dispose() : bmp = Nothing
                            End If
                        End If
                    End Using
                End If
                '===========================================
            End If
        Else
            '=================================================================================================
            If myGifAnimator.GIFPath = "" Or myGifAnimator.GifState = clsGifAnimator.GifPlayingStates.NotInitialized Then
                ' The editor loads the GIF the same way but ignores rule actions and frame
                ' numbers, passing -1 for both.
                myGifAnimator.GIFPath = myMediaPath
                myGifAnimator.ResizeGIFTo = myRectangle
                myGifAnimator.LoadGif()
            ElseIf myGifAnimator.GIFPath.Trim <> "" And myGifAnimator.NumberOfFrames > 0 And myGifAnimator.GifState <> clsGifAnimator.GifPlayingStates.NotInitialized Then
                Dim bmp As New Bitmap(myGifAnimator.ResizeGIFTo.Width, myGifAnimator.ResizeGIFTo.Height, Imaging.PixelFormat.Format32bppArgb)
                If myGifAnimator.GrabNextFrame_OLD(bmp, False, -1, -1) = True Then
                    If bmp Is Nothing = False Then
                        If uc_playerCntrl_Calling = True Then
                            Dim P As New Drawing.Point
                            P.X = myRectangle.Location.X - OverlayLocationX
                            P.Y = myRectangle.Location.Y - OverlayLocationY
                            Try
                                refGFX.DrawImageUnscaled(bmp, P.X, P.Y)
                                'DRAWIMAGEUNSCALED WOULD MAKE A RESIZED IMAGE TOO LARGE FOR
                                'THE RECTANGLE IT IS SUPPOSED TO BE IN, SO SCALE WHEN THE SIZES DIFFER
                                If myRectangle.Size = bmp.Size Then
                                    refGFX.DrawImageUnscaled(bmp, P.X, P.Y)
                                Else
                                    refGFX.DrawImage(bmp, New Rectangle _
                                        (x:=P.X, y:=P.Y, _
                                        Width:=myRectangle.Width, Height:=myRectangle.Height))
                                End If
                                '============================================================================================

                            Catch ex As Exception
                                Dim Sbug As String = ex.Message
                            End Try
                        Else
                            Try
                                ' The editor stretches the frame into myRectangle.
                                refGFX.DrawImage(bmp, myRectangle)
                            Catch ex As Exception

                            End Try
                        End If
                        bmp.Dispose() : bmp = Nothing
                    End If
                ElseIf bmp Is Nothing = False Then
                    bmp.Dispose() : bmp = Nothing
                End If
            End If
        End If
        '=================================================================================================
    End Sub
    '=================================================================================================
    Public Event RemoveGFXObj()
    '=================================================================================================

End Class
