Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Imports System.IO
Imports System.Text
Imports System.Xml.Serialization

''' <summary>
''' One layer of an overlay, saved with the layout by XmlSerializer. GraphicObj_GoDraw paints it
''' onto a Graphics each frame, while GetRenderedBitmap and RenderBitmapThreadSafe keep a
''' pre-rendered bitmap that is rebuilt only when BuildRenderHash changes.
''' </summary>
<Serializable()> _
Public Class clsGFXElement

#Region "Custom Class Enums"
    ''' <summary>
    ''' Values are assigned straight to StringFormat.Alignment, so 0, 1 and 2 must stay matched to
    ''' Near, Center and Far.
    ''' </summary>
    Public Enum Alignment
        AlignLeft = 0
        AlignCenter = 1
        AignRight = 2
    End Enum

    ''' <summary>
    ''' XmlSerializer writes enum members by name, so renaming a member breaks saved layouts.
    ''' </summary>
    Public Enum ObjTypes
        Empty_NotSet = 0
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
#End Region

    Public Event ControlExternalScaler(ByVal LiveWindow As Rectangle)

    Private _myVisible As Boolean = True
    Private _myRule As New clsGfxRules

    ''' <summary>
    ''' Display names indexed by SystemDateTimeSelection; their order must match the Select Case in
    ''' myGFXObjTyp_ReturnTextValue.
    ''' </summary>
    Private mySystemDateTimeFormats() As String = {"System.ShortTime", "System.LongTime", "System.ShortDate", "System.LongDate", "DateTime.Now"}

    Private myParentCanvas As Rectangle
    Private myTxtAlign As Alignment
    Private myShowDropShadow As Boolean
    Private myUseAntiAlias As Boolean = True
    Private myWordWrap As Boolean = True

    Private myDrawBoundingRec As Boolean
    Private myForceUpperCase As Boolean = False

    Private myName As String = ""
    Private myParentSize As Size

    Private myGFXObjTyp As ObjTypes
    Private bLiveSupported As Boolean = False
    Private bBGResizeSupported As Boolean = False

    Private myclsFont As clsFont
    Private myFont As Font = New Font("Times New Roman", 14, FontStyle.Regular)
    Private myText As String = ""
    Private myMediaPath As String = ""
    Private myLocation As Point
    Private myRectangle As Rectangle
    Private myTextColor As Integer
    Private myTextColor2 As Integer
    Private myStrokeColor As Integer
    Private myDyn_Desc As String
    Private myDyn_DF As Integer
    Private myDyn_DA As Integer
    Public sStatCrewPlayerNumber As String = ""
    Private myPNGDir As String
    ''' <summary>
    ''' XmlIgnore keeps the file list out of the saved layout.
    ''' </summary>
    <XmlIgnore()> Public PNGs() As System.IO.FileInfo
    Private PNG_Pointer As Integer
    Private myPNGLoop As Boolean
    Private myWebVBLNumber As Integer = -1  '0=VBL0, 1=VBL1, 2=VBL2....
    Private mySystemDateTimeSelection As Integer = -1

    Private myAudioClip As String

    ''' <summary>
    ''' Ten slices, indices 0 to 9.
    ''' </summary>
    Public PieSlice(9) As clsPieChart.Slice

    Private myBaseTime As Long = -1
    Private myTimeLineDelay_ticks As Long = 0
    Private myGifAnimator As New clsGifAnimator

    'Cache
    <XmlIgnore()> Public ScaledBMP As Bitmap

    'Render-once bitmap caching (PiP-style): Pre-render text to a bitmap, draw with DrawImageUnscaled
    <XmlIgnore()> Private _elementBitmap As Bitmap = Nothing
    ''' <summary>
    ''' An empty value never equals a render hash, so the first call always renders.
    ''' </summary>
    <XmlIgnore()> Private _lastRenderHash As String = ""
    <XmlIgnore()> Private _elementBitmapLocation As Point = Point.Empty
    ''' <summary>
    ''' 6 pixels per side. The primary text is drawn 3 pixels up and left of the element rectangle,
    ''' so this margin keeps the text and its stroke inside the bitmap.
    ''' </summary>
    <XmlIgnore()> Private _elementBitmapPadding As Integer = 6 ' Extra space for stroke and rendering offset

    'Cached PropertyValues (used by Render Bitmap Pattern)
    <XmlIgnore()> Private _cachedHeadshotPathHome As String = ""
    <XmlIgnore()> Private _cachedHeadshotPathGuest As String = ""
    <XmlIgnore()> Private _cachedAnimGifParamA As String = ""
    <XmlIgnore()> Private _cachedAnimGifParamB As String = ""

    '==============================================
    'Drawing objects kept between draws
    Private mySolidColorBrush As Brush = Nothing
    Private mySolidColorBrush2 As Brush = Nothing
    Private myAlphaBlackBrush As Brush = Nothing
    Private myStrokePen As Pen = Nothing
    Private myGradientBrush As Drawing2D.LinearGradientBrush = Nothing

    'These objects are used to catch duplicate draw, and when detected will recall the object instead of recreating
    Private pthDropShadow As System.Drawing.Drawing2D.GraphicsPath = Nothing
    Private pthPrimaryText As System.Drawing.Drawing2D.GraphicsPath = Nothing

    '2 strings used to record if the text property hash or the text color hash changed
    Private myLastDrawnPropertyHash As String = String.Empty
    ''' <summary>
    ''' This field is shared between renderers with different key formats: GoDraw_Text and HIGHSPEED
    ''' store the full colour hash, ULTRAFAST stores only the text colour. Switching renderer on one
    ''' element therefore forces its brush to be rebuilt.
    ''' </summary>
    Private myLastDrawnColorHash As String = String.Empty

    'record the value of anti-alias
    Private myLastAntiAlias As Boolean = True
    '=============================================================

    'Font size cache to hold the correct font size value - required for text binding logic
    Private Shared _cachedFormat As StringFormat      'cached stringformat
    Private _cachedOptimalFontSize As Single = 0
    Private _cachedFontSizeHash As String = String.Empty
    Private _cachedPixelFont As Font = Nothing
    Private _cachedPixelFontKey As String = String.Empty
    Private _lastCachedTextColorV2 As Integer = Integer.MinValue
    Private _cachedBrushV2 As SolidBrush = Nothing
    '=============================================================

    '== Dirty Region Rendering ==
    Private _isDirty As Boolean = True
    ''' <summary>
    ''' Despite its name this holds the last hash from BuildRenderHash, not the raw text;
    ''' CheckDirtyState compares hashes against it.
    ''' </summary>
    Private _lastResolvedText As String = String.Empty
    Private _wasVisible As Boolean = False

    ''' <summary>
    ''' Serializable font description saved with the layout. Font has no parameterless constructor,
    ''' so XmlSerializer cannot save it directly.
    ''' </summary>
    <Serializable()> Public Class clsFont
        Private sFN As String = "Times New Roman"
        Private iFS As Single = 14
        Private iFSty As Integer = 0

        Public Property FontFamilyName As String
            Get
                Return sFN
            End Get
            Set(v As String)
                sFN = v
            End Set
        End Property
        Public Property FontSize As Single
            Get
                Return iFS
            End Get
            Set(v As Single)
                iFS = v
            End Set
        End Property
        ''' <summary>
        ''' Stored as the integer of System.Drawing.FontStyle flags: 0 regular, 1 bold, 2 italic, 3
        ''' bold and italic.
        ''' </summary>
        Public Property FontStyle As Integer
            Get
                Return iFSty
            End Get
            Set(v As Integer)
                iFSty = v
            End Set
        End Property

    End Class

    ''' <summary>
    ''' True for RTD1 to RTD4, the types drawn with the solid-colour DrawString renderers.
    ''' </summary>
    Public Shared Function IsRTDType(ByVal t As ObjTypes) As Boolean
        Select Case t
            Case ObjTypes.RTD1, ObjTypes.RTD2, ObjTypes.RTD3
                Return True
        End Select
        Return t = ObjTypes.RTD4
    End Function

    Public Property Visible() As Boolean
        Get
            Return _myVisible
        End Get
        Set(ByVal value As Boolean)
            _myVisible = value
        End Set
    End Property

    Public Property Rule() As clsGfxRules
        Get
            Return _myRule
        End Get
        Set(ByVal value As clsGfxRules)
            _myRule = value
        End Set
    End Property

    Public ReadOnly Property SystemDateTimeFormats() As String()
        Get
            Return mySystemDateTimeFormats
        End Get
    End Property

    Private Sub UpdateMyFont(ByVal clsFnt As clsGFXElement.clsFont)
        ' A blank name, a non-positive size or a negative style keeps the current font, and so
        ' does a font the system cannot create.
        If clsFnt.FontFamilyName <> "" And clsFnt.FontSize > 0 And clsFnt.FontStyle > -1 Then
            Try
                myFont = New Font(clsFnt.FontFamilyName, clsFnt.FontSize, CType(clsFnt.FontStyle, FontStyle))
            Catch ex As Exception
                Exit Sub
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Built from myFont on first read. The returned object is kept, so changing its properties
    ''' later does not update myFont until it is assigned back through the setter.
    ''' </summary>
    Public Property GraphicObjFont() As clsGFXElement.clsFont
        Get
            If myclsFont Is Nothing Then
                myclsFont = New clsFont
                myclsFont.FontFamilyName = myFont.FontFamily.Name.ToString
                myclsFont.FontSize = myFont.Size
                myclsFont.FontStyle = myFont.Style
                Return myclsFont
            Else
                Return myclsFont
            End If
        End Get
        Set(value As clsGFXElement.clsFont)
            myclsFont = value
            UpdateMyFont(myclsFont)
        End Set
    End Property

    Public Property GraphicObjText() As String
        Get
            Return myText
        End Get
        Set(ByVal value As String)
            myText = value
        End Set
    End Property

    Public Property ShowDropShadow() As Boolean
        Get
            Return myShowDropShadow
        End Get
        Set(ByVal value As Boolean)
            myShowDropShadow = value
        End Set
    End Property

    Public Property ShowAntiAlias() As Boolean
        Get
            Return myUseAntiAlias
        End Get
        Set(ByVal value As Boolean)
            myUseAntiAlias = value
        End Set
    End Property

    Public Property UseWordWrap() As Boolean
        Get
            Return myWordWrap
        End Get
        Set(ByVal value As Boolean)
            myWordWrap = value
        End Set
    End Property

    Public Property ForceUpperCase() As Boolean
        Get
            Return myForceUpperCase
        End Get
        Set(ByVal value As Boolean)
            myForceUpperCase = value
        End Set
    End Property

    Public Sub GraphicObj_Select()
        Debug.Print("Selected")
    End Sub

    Public Property DrawBoundingRectangle() As Boolean
        Get
            Return myDrawBoundingRec
        End Get
        Set(ByVal value As Boolean)
            myDrawBoundingRec = value
        End Set
    End Property

    Public Property GraphicObjName() As String
        Get
            Return myName
        End Get
        Set(ByVal value As String)
            myName = value
        End Set
    End Property

    Public Property GraphicObjParentSize() As Size
        Get
            Return myParentSize
        End Get
        Set(ByVal value As Size)
            myParentSize = value
        End Set
    End Property

    Public Property GraphicObjType() As ObjTypes
        Get
            Return myGFXObjTyp
        End Get
        Set(ByVal value As ObjTypes)
            ' DynamicObj (100) is never stored; it is read as RTD1, so other code never sees type
            ' 100.
            If value = ObjTypes.DynamicObj Then value = ObjTypes.RTD1
            myGFXObjTyp = value
        End Set
    End Property
    Public Property SupportsLiveVideo() As Boolean
        Get
            Return bLiveSupported
        End Get
        Set(ByVal value As Boolean)
            bLiveSupported = value
        End Set
    End Property
    Public Property SupportsBGVideoResize() As Boolean
        Get
            Return bBGResizeSupported
        End Get
        Set(ByVal value As Boolean)
            bBGResizeSupported = value
        End Set
    End Property
    Public Property GraphicObjMediaPath() As String
        Get
            Return myMediaPath
        End Get
        Set(ByVal value As String)
            myMediaPath = value
        End Set
    End Property

    Public Property GraphicObjLocation() As Point
        Get
            Return myLocation
        End Get
        Set(ByVal value As Point)
            myLocation = value
            ' Keeps the rectangle's position in step with myLocation. Setting GraphicObjRectangle
            ' does not update myLocation.
            myRectangle.Location = value
        End Set
    End Property

    Public Property GraphicObjRectangle() As Rectangle
        Get
            Return myRectangle
        End Get
        Set(ByVal value As Rectangle)
            myRectangle = value
        End Set
    End Property

    Public Property GraphicObjTextColor() As Integer
        Get
            Return myTextColor
        End Get
        Set(ByVal value As Integer)
            myTextColor = value
        End Set
    End Property

    Public Property GraphicObjTextColor2() As Integer
        Get
            Return myTextColor2
        End Get
        Set(ByVal value As Integer)
            myTextColor2 = value
        End Set
    End Property

    Public Property GraphicObjTextStrokeColor() As Integer
        Get
            Return myStrokeColor
        End Get
        Set(ByVal value As Integer)
            myStrokeColor = value
        End Set
    End Property

    Public Property TextAlignment() As Alignment
        Get
            Return myTxtAlign
        End Get
        Set(ByVal value As Alignment)
            myTxtAlign = value
        End Set
    End Property

    Public Property ParentCanvasRectangle() As Rectangle
        Get
            Return myParentCanvas
        End Get
        Set(ByVal value As Rectangle)
            myParentCanvas = value
        End Set
    End Property

    Public Property DynamicSRCDesc() As String
        Get
            Return myDyn_Desc
        End Get
        Set(ByVal value As String)
            myDyn_Desc = value
        End Set
    End Property
    Public Property DynamicSRCDataField() As Integer
        Get
            Return myDyn_DF
        End Get
        Set(ByVal value As Integer)
            ' (no comment)
            myDyn_DF = value
        End Set
    End Property
    Public Property DynamicSRCAttrib() As Integer
        Get
            Return myDyn_DA
        End Get
        Set(ByVal value As Integer)
            myDyn_DA = value
        End Set
    End Property

    Public Property PNG_Sequence_Directory() As String
        Get
            Return myPNGDir
        End Get
        Set(ByVal value As String)
            If BuildPNGArray(value) = True Then
                myPNGDir = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' True only when the folder holding SamplePNGPath contains at least one .png file; any error
    ''' counts as False. PNGs is not filled here.
    ''' </summary>
    Private Function BuildPNGArray(ByVal SamplePNGPath As String) As Boolean
        If SamplePNGPath = "" Then Return False
        Dim myFileInfo As System.IO.FileInfo = Nothing
        Try
            myFileInfo = New System.IO.FileInfo(SamplePNGPath)
        Catch ex As Exception
            myFileInfo = Nothing
        End Try
        If myFileInfo Is Nothing Then Return False
        Dim myFI() As System.IO.FileInfo = Nothing
        Try
            myFI = myFileInfo.Directory.GetFiles("*.png")
        Catch ex As Exception
            myFI = Nothing
        End Try
        If myFI Is Nothing Then Return False
        If myFI.Length <= 0 Then Return False
        Return True
    End Function

    Public Property PNG_Loop() As Boolean
        Get
            Return myPNGLoop
        End Get
        Set(ByVal value As Boolean)
            myPNGLoop = value
        End Set
    End Property

    Public Property WebVariableNumber() As Integer
        Get
            Return myWebVBLNumber
        End Get
        Set(ByVal value As Integer)
            myWebVBLNumber = value
        End Set
    End Property

    Public Property SystemDateTimeSelection() As Integer
        Get
            Return mySystemDateTimeSelection
        End Get
        Set(ByVal value As Integer)
            mySystemDateTimeSelection = value
        End Set
    End Property

    Public Property AudioClip() As String
        Get
            Return myAudioClip
        End Get
        Set(ByVal value As String)
            myAudioClip = value
        End Set
    End Property

    Public Property BaseTimeTicks() As Long
        Get
            Return myBaseTime
        End Get
        Set(ByVal value As Long)
            ' Set once: after the first value replaces -1, later assignments are ignored.
            If myBaseTime = -1 Then
                myBaseTime = value
            End If
        End Set
    End Property

    Public Property TimeLine_AppearDelay_ms() As Long
        Get
            Return myTimeLineDelay_ticks / 1000000
        End Get
        Set(ByVal value As Long)
            ' Stored scaled by 1,000,000 and divided back on read. Example: 5 is stored as
            ' 5,000,000 and read back as 5.
            myTimeLineDelay_ticks = value * 1000000
        End Set
    End Property

    Public Property Gif_Animatior() As clsGifAnimator
        Get
            Return myGifAnimator
        End Get
        Set(ByVal value As clsGifAnimator)
            myGifAnimator = value
        End Set
    End Property

    ''' <summary>
    ''' Reads frmUI controls and rule data, so it must run on the UI thread. The background render
    ''' and hash code then use only the values cached here.
    ''' </summary>
    Public Sub CacheUIValues()
        ' Pre-cache UI values that will be used during background rendering
        ' This MUST be called from the UI thread before any background rendering
        Select Case myGFXObjTyp
            Case ObjTypes.ImageObj
                ' For images with the IS_AN_IMAGE_FILE rule this can change myMediaPath and drop
                ' ScaledBMP, so the next render builds the new image.
                If Not _myRule Is Nothing Then
                    If Not _myRule.Param_Operator Is Nothing Then
                        If _myRule.Param_Operator.Trim.ToUpper = "IS_AN_IMAGE_FILE" Then
                            ' Use existing UI-thread method
                            myGFXObjTyp_Image_ReturnPath()
                        End If
                    End If
                End If
            Case ObjTypes.StatCrew_Headshot_Home
                ' Evaluate and cache the home headshot path while we're on the UI thread
                Try
                    ' A Nothing path is stored as empty so BuildRenderHash never sees Nothing.
                    _cachedHeadshotPathHome = If(frmUI.UcStatCrew1.SelectedPlayer_Home_HeadShotImagePath, "")
                Catch
                    _cachedHeadshotPathHome = ""
                End Try
            Case ObjTypes.StatCrew_Headshot_Guest
                ' Evaluate and cache the guest headshot path
                Try
                    _cachedHeadshotPathGuest = If(frmUI.UcStatCrew1.SelectedPlayer_Guest_HeadShotImagePath, "")
                Catch
                    _cachedHeadshotPathGuest = ""
                End Try
            Case ObjTypes.Animated_GIF
                ' Cache the parameter values from the rule to avoid UI thread access during background rendering
                _cachedAnimGifParamA = ""
                _cachedAnimGifParamB = ""
                Try
                    If Not _myRule Is Nothing Then
                        _myRule.ExtractDataObjValues_ParamA(_cachedAnimGifParamA)
                        _myRule.ExtractDataObjValues_ParamB(_cachedAnimGifParamB)
                    End If
                Catch
                    ' Ignore errors
                End Try
        End Select
    End Sub
    '-------------------------------------------------------------------------------------------------


    Public Function CreateScaledBitmap(ByVal sImgSrc As String, ByVal iDesiredWidth As Integer, ByVal iDesiredHeight As Integer) As Boolean
        ' Returns False without touching ScaledBMP for a Nothing or blank path, a non-positive
        ' size or a missing file.
        If sImgSrc Is Nothing Then Return False
        If iDesiredWidth <= 0 Or iDesiredHeight <= 0 Then Return False

        If sImgSrc.Trim = "" Then Return False
        If Not glob_FileExists(sImgSrc) Then Return False

        If ScaledBMP IsNot Nothing Then
            'Setting the bitmap to Nothing alone does not free its memory;
            'Dispose lets the memory be released.
            ScaledBMP.Dispose()
        End If

        Try
            ScaledBMP = New Bitmap(iDesiredWidth, iDesiredHeight, PixelFormat.Format32bppArgb)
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
            gfx.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
            gfx.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
            ' The image is scaled once here and then drawn unscaled each frame, so the scaling
            ' settings are chosen for speed.
            gfx.InterpolationMode = Drawing2D.InterpolationMode.Low  'BLT mode
            gfx.CompositingMode = CompositingMode.SourceOver 'alpha check
            gfx.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed

            Dim imgSRC As Image = SafeImageFromFile(sImgSrc)

            ' When the image cannot be loaded this returns False with ScaledBMP already replaced
            ' by a blank bitmap of the requested size, which is why callers dispose it on False.
            If imgSRC Is Nothing Then
                gfx.Dispose()
                Return False
            End If
            Dim rSRCRect As New System.Drawing.Rectangle(0, 0, imgSRC.Width, imgSRC.Height)
            Dim rDSTRect As New System.Drawing.Rectangle(0, 0, iDesiredWidth, iDesiredHeight)


            Dim bHadException As Boolean
            Try
                gfx.DrawImage(imgSRC, rDSTRect, rSRCRect, GraphicsUnit.Pixel)
                gfx.Dispose()
                gfx = Nothing
                imgSRC.Dispose()
                imgSRC = Nothing
            Catch ex As Exception
                bHadException = True
            End Try

            If bHadException = False Then
                Return True
            Else
                Return False
            End If

        End If
        Return False
    End Function
    '-------------------------------------------------------------------------------------------------

#Region "Draw Commands"
    ''' <summary>
    ''' Draws this element onto refGFX for one frame. In the player control (uc_playerCntrl_Calling
    ''' True) coordinates are shifted by the overlay origin and the design aids are skipped.
    ''' </summary>
    Public Function GraphicObj_GoDraw(ByRef refGFX As Graphics, ByVal uc_playerCntrl_Calling As Boolean, ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer, ByVal Zoom As Decimal, ByVal bShowAlignmentTri As Boolean, ByVal bShowRuleResult As Boolean, Optional ByVal DataDrivenEventDesc As String = "") As Boolean

        ' Returns False only for an invisible element or a missing Graphics; elements hidden by a
        ' rule and missing files still return True.
        If _myVisible = False Then Return False
        If refGFX Is Nothing Then Return False

        ' RA starts at the enum's default value (0) and keeps it whenever the rule is not
        ' evaluated.
        Dim RA As clsGfxRules.ResultActions
        'Live Preview should not be modified by the Solo Sliders.  The only reason Live Preview is subjected to the Solo Sliders is
        'so that OPERATORS can see their Rule Results to help in firing Rules.  The Live Preview is intended to be totally live if you want to know what
        'your Live Video looks like.

        GetRuleResult(RA, uc_playerCntrl_Calling, bShowRuleResult)

        If uc_playerCntrl_Calling = False Then
            If Zoom > 0 Then
                ' The zoom is multiplied into refGFX's transform and stays on it after this call
                ' returns.
                refGFX.ScaleTransform(Zoom, Zoom)
            End If
        End If

        ' Rule consideration:
        ' text can be hidden (if result = hide);
        ' image does not need to redraw once shown. since image rules cannot be hooked to any dataobject (in rule window), there is no chance when removing an image overlay layer
        ' then a re-draw in a different spot can be hit.
        ' we can only consider to hide image start from transparent which it's default, re-lay when show
        ' for anything else, like RTD/STATCREW/VARIABLE obj, if result = hide then hide it.

        Select Case myGFXObjTyp

            Case ObjTypes.TextObj, ObjTypes.RTD1, ObjTypes.StatCrewObj, ObjTypes.WebVariable, _
                 ObjTypes.SystemDateTime, ObjTypes.RTD2, ObjTypes.StatCrewObj2, ObjTypes.RTD3, ObjTypes.RTD4
                If RA = clsGfxRules.ResultActions.HIDE Then Return True ' Then we do not want to draw it since we are overriding what is currently displayed.

                ' myText is passed ByRef and overwritten with the resolved value, so after a draw
                ' GraphicObjText holds the live data rather than the
                ' designed text.
                myGFXObjTyp_ReturnTextValue(myGFXObjTyp, myText)
                If myText Is Nothing Then myText = ""
                Dim sDrawText As String = myText
                If (uc_playerCntrl_Calling = False) Then  'Do not put 0 or "[ ]" in object or database.   This is only to see an object in graphics design.
                    ' The placeholder keeps empty text visible and selectable in design view; in
                    ' the player an empty value stays empty.
                    If String.IsNullOrWhiteSpace(sDrawText) Then sDrawText = "[ ]"
                End If

                If IsRTDType(myGFXObjTyp) = True Then
                    ' RTD values change often, so they take the DrawString path with solid colour
                    ' only: no shadow, stroke or gradient.
                    GraphicObj_GoDraw_Text_ULTRAFAST_V2(refGFX, sDrawText)
                Else
                    GraphicObj_GoDraw_Text(refGFX, sDrawText)
                End If

            Case ObjTypes.ImageObj
                If RA = clsGfxRules.ResultActions.HIDE Then Return True ' Then we do not want to draw it.  The general overlay system will clear the whole canvas before drawing.

                myGFXObjTyp_Image_ReturnPath()
                ' A missing image file returns here, before the alignment aids are drawn.
                If glob_FileExists(myMediaPath) = True Then
                    myGFXObjTyp_Image_DrawImage(refGFX, uc_playerCntrl_Calling, OverlayLocationX, OverlayLocationY)
                Else
                    Return True
                End If

            Case ObjTypes.LiveWindow
                GraphicObj_GoDraw_LiveWindow(refGFX, uc_playerCntrl_Calling, OverlayLocationX, OverlayLocationY)

            Case ObjTypes.BG_VideoLayer
                GraphicObj_GoDraw_BG_VideoLayer(refGFX, uc_playerCntrl_Calling, OverlayLocationX, OverlayLocationY)

            Case ObjTypes.StatCrew_Headshot_Home, ObjTypes.StatCrew_Headshot_Guest
                If RA = clsGfxRules.ResultActions.HIDE Then Return True ' Then we do not want to draw it since we are overriding what is currently displayed.
                GraphicObj_GoDraw_HeadShots(refGFX, uc_playerCntrl_Calling, OverlayLocationX, OverlayLocationY)

            Case ObjTypes.Animated_GIF
                GraphicObj_GoDraw_APNG(refGFX, uc_playerCntrl_Calling, OverlayLocationX, OverlayLocationY, RA)
                ' we do not need to rely on result = hide to do draw, because normally ,in the master width animation, the rules are initial false to hide this object
                ' if we use result= hide to hide this object, then will not able to draw anything...
        End Select
        ' Drawn last so the aids sit on top of the element; the method itself skips them in the
        ' player.
        GraphicObj_GoDraw_AlignmentPoints(refGFX, uc_playerCntrl_Calling, bShowAlignmentTri)
        Return True

    End Function

    ''' <summary>
    ''' Resolves the display text for the element type. Later steps override earlier ones in this
    ''' order: data source, then a CALC_ rule result, then upper-casing, then line breaks.
    ''' </summary>
    Private Sub myGFXObjTyp_ReturnTextValue(ByVal myGFXObjTyp As clsGFXElement.ObjTypes, ByRef myReturnText As String)

        'Following added to protect against blank RTD assignments after something
        'was preassigned in the Graphics design software.
        If myGFXObjTyp = clsGFXElement.ObjTypes.TextObj Then
            ' When called from GraphicObj_GoDraw, myReturnText is myText itself, so this copy only
            ' takes effect from GetResolvedText, whose buffer starts empty. There it returns the
            ' designed text for a plain text object.
            If String.IsNullOrWhiteSpace(myReturnText) And Not String.IsNullOrWhiteSpace(myText) Then
                myReturnText = myText
            End If
        End If


        If myGFXObjTyp = clsGFXElement.ObjTypes.StatCrewObj Then
            If frmUI.UcStatCrew1.StatCrew_Data_Field_Values Is Nothing Then
                ' A missing data table shows the literal text "Error"; an index past the end, or
                ' any indexing error, shows empty text.
                myReturnText = "Error"
            ElseIf frmUI.UcStatCrew1.StatCrew_Data_Field_Values.Count > Me.DynamicSRCDataField Then
                Try
                    myReturnText = frmUI.UcStatCrew1.StatCrew_Data_Field_Values(Me.DynamicSRCDataField).ToString
                Catch ex As Exception
                    myReturnText = ""
                End Try
            Else
                myReturnText = ""
            End If
        End If
        If myGFXObjTyp = ObjTypes.StatCrewObj2 Then
            If frmUI.UcStatCrew2.StatCrew_Data_Field_Values Is Nothing Then
                myReturnText = "Error"
            ElseIf frmUI.UcStatCrew2.StatCrew_Data_Field_Values.Count > Me.DynamicSRCDataField Then
                Try
                    myReturnText = frmUI.UcStatCrew2.StatCrew_Data_Field_Values(Me.DynamicSRCDataField).ToString
                Catch ex As Exception
                    myReturnText = ""
                End Try
            Else
                myReturnText = ""
            End If
        End If
        'end of StatCrewObj and Stat2crewObj
        '-----------------------------------------------------------------------------------
        If myGFXObjTyp = ObjTypes.WebVariable Then
            Dim wVBL As New clsWebVBLs.classVBL
            ' GetVBL is called on a fresh instance only to look up the variable by number.
            ' Nothing, meaning no such variable, yields empty text.
            wVBL = wVBL.GetVBL(myWebVBLNumber)
            If wVBL Is Nothing Then
                myReturnText = ""
            Else
                myReturnText = wVBL.VBLValue
                wVBL = Nothing
            End If
        End If   'end of WebVariable
        '-----------------------------------------------------------------------------------

        ' multiple RTD's----------------------------
        If myGFXObjTyp = ObjTypes.RTD1 Then

            If frmUI.UcExternalData1.GetConsoleDataFields Is Nothing Then
                myReturnText = "Error"
            ElseIf frmUI.UcExternalData1.GetConsoleDataFields.Length > Me.DynamicSRCDataField Then
                Try
                    myReturnText = frmUI.UcExternalData1.GetConsoleDataFields(Me.DynamicSRCDataField)
                    If myReturnText Is Nothing Then myReturnText = ""
                Catch ex As Exception
                    myReturnText = ""
                End Try
            Else
                myReturnText = ""
            End If
        End If
        If myGFXObjTyp = ObjTypes.RTD2 Then

            If frmUI.UcExternalData2.GetConsoleDataFields Is Nothing Then
                myReturnText = "Error"
            ElseIf frmUI.UcExternalData2.GetConsoleDataFields.Length > Me.DynamicSRCDataField Then
                Try
                    myReturnText = frmUI.UcExternalData2.GetConsoleDataFields(Me.DynamicSRCDataField)
                    If myReturnText Is Nothing Then myReturnText = ""
                Catch ex As Exception
                    myReturnText = ""
                End Try
            Else
                myReturnText = ""
            End If
        End If
        If myGFXObjTyp = ObjTypes.RTD3 Then

            If frmUI.UcExternalData3.GetConsoleDataFields Is Nothing Then
                myReturnText = "Error"
            ElseIf frmUI.UcExternalData3.GetConsoleDataFields.Length > Me.DynamicSRCDataField Then
                Try
                    myReturnText = frmUI.UcExternalData3.GetConsoleDataFields(Me.DynamicSRCDataField)
                    If myReturnText Is Nothing Then myReturnText = ""
                Catch ex As Exception
                    myReturnText = ""
                End Try
            Else
                myReturnText = ""
            End If
        End If
        If myGFXObjTyp = ObjTypes.RTD4 Then

            If frmUI.UcExternalData4.GetConsoleDataFields Is Nothing Then
                myReturnText = "Error"
            ElseIf frmUI.UcExternalData4.GetConsoleDataFields.Length > Me.DynamicSRCDataField Then
                Try
                    myReturnText = frmUI.UcExternalData4.GetConsoleDataFields(Me.DynamicSRCDataField)
                    If myReturnText Is Nothing Then myReturnText = ""
                Catch ex As Exception
                    myReturnText = ""
                End Try
            Else
                myReturnText = ""
            End If
        End If
        ' Multi RTDs end

        If myGFXObjTyp = ObjTypes.SystemDateTime Then
            ' Indices 0 to 4 follow the order of mySystemDateTimeFormats and use the current
            ' culture; -1 or anything above 4 leaves the text unchanged.
            If mySystemDateTimeSelection >= 0 Then
                Select Case mySystemDateTimeSelection
                    Case 0
                        myReturnText = DateTime.Now.ToString(System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern)
                    Case 1
                        myReturnText = DateTime.Now.ToString(System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern)
                    Case 2
                        myReturnText = DateTime.Now.ToString(System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern)
                    Case 3
                        myReturnText = DateTime.Now.ToString(System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongDatePattern)
                    Case 4
                        myReturnText = Now.ToString
                End Select
            End If
        End If

        If Not _myRule.Param_Operator Is Nothing Then
            If Not _myRule.Param_Operator.Trim() = "" Then
                'check to see if we are following with a math function Then change the text...
                If _myRule.Param_Operator.Trim.ToUpper.Contains("CALC_") Then
                    ' A CALC_ operator replaces whatever the data source produced with the rule's
                    ' computed value, for every element type.
                    myReturnText = _myRule.ReturnTextValue
                End If
            End If
        End If

        If myForceUpperCase = True Then
            myReturnText = myReturnText.ToUpper
        End If

        If myReturnText.ToLower.Contains("<br>") Then
            'replace the break tag with a cr lf combo.
            myReturnText = System.Text.RegularExpressions.Regex.Replace(myReturnText, "<br>", vbCrLf, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        End If

        If myReturnText Is Nothing Then myReturnText = ""
    End Sub
    ''' <summary>
    ''' Resolves myMediaPath for image elements. With an IS_AN_IMAGE_FILE rule, parameter A is a
    ''' file name without extension, searched in the clip folder, then its Templates subfolder, then
    ''' the tmpStatCrew folder under local application data.
    ''' </summary>
    Private Sub myGFXObjTyp_Image_ReturnPath()

        '' New logic here supports not only completely dynamic image entry
        ''    Alternating Graphics with Same Object using the RULE Designator
        ''   and/or the IS_VALID_IMAGE checkbox.
        ''    replaces direct image assignment with dynamic image assignment

        If Not _myRule.Param_Operator Is Nothing Then
            If Not _myRule.Param_Operator.Trim() = "" Then
                If _myRule.Param_Operator.Trim.ToUpper = "IS_AN_IMAGE_FILE" Then

                    Dim sParamA As String = ""
                    If _myRule.ExtractDataObjValues_ParamA(sParamA) = True Then
                        If Not sParamA Is Nothing Then
                            If sParamA.Trim() <> "" Then

                                'Determine File Name and See if file exists:
                                'Test 1: look for the file in the clip path. Note that the clip path
                                '        may be a cloud-synced folder rather than a local folder.

                                Dim sClipDirectory As String = glob_ProgramSettings.ClipDirectory
                                ' Without a clip folder the method returns here, which also skips
                                ' the media folder fallback at the end.
                                If String.IsNullOrEmpty(sClipDirectory) = True Then Exit Sub
                                If sClipDirectory.Trim().EndsWith("\") = False Then sClipDirectory = sClipDirectory & "\"

                                Dim myDSFiles() As String

                                Dim bFileFound As Boolean = False
                                Dim sDSImageFile As String = ""

                                Try
                                    ' Only the first match is considered. If that file has a
                                    ' different extension, the folder counts as having no image
                                    ' even when a .png of the same name exists.
                                    myDSFiles = System.IO.Directory.GetFiles(sClipDirectory, sParamA & ".*")
                                Catch ex As Exception
                                    myDSFiles = Nothing
                                End Try
                                If Not myDSFiles Is Nothing Then
                                    If myDSFiles.Length > 0 Then
                                        If Not myDSFiles(0) Is Nothing Then
                                            If myDSFiles(0).Trim <> "" Then
                                                If myDSFiles(0).Trim.ToUpper.EndsWith(".BMP") = True Or myDSFiles(0).Trim.ToUpper.EndsWith(".PNG") = True Or myDSFiles(0).Trim.ToUpper.EndsWith(".JPG") = True Or myDSFiles(0).Trim.ToUpper.EndsWith(".APNG") = True Then
                                                    bFileFound = True
                                                    sDSImageFile = myDSFiles(0)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                                'condition 2: check the templates folder
                                If bFileFound = False And sDSImageFile = "" Then
                                    Dim myDSFiles2() As String
                                    Try
                                        myDSFiles2 = System.IO.Directory.GetFiles(sClipDirectory & "Templates", sParamA & ".*")
                                    Catch ex As Exception
                                        myDSFiles2 = Nothing
                                    End Try
                                    If Not myDSFiles2 Is Nothing Then
                                        If myDSFiles2.Length > 0 Then
                                            If Not myDSFiles2(0) Is Nothing Then
                                                If myDSFiles2(0).Trim <> "" Then
                                                    If myDSFiles2(0).Trim.ToUpper.EndsWith(".BMP") = True Or myDSFiles2(0).Trim.ToUpper.EndsWith(".PNG") = True Or myDSFiles2(0).Trim.ToUpper.EndsWith(".JPG") = True Or myDSFiles2(0).Trim.ToUpper.EndsWith(".APNG") = True Then
                                                        bFileFound = True
                                                        sDSImageFile = myDSFiles2(0)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                                '---------------Condition 3 (check tmpStatCrew) -----------------
                                If bFileFound = False And sDSImageFile = "" Then
                                    Dim myDSFiles3() As String
                                    sClipDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\tmpStatCrew\"
                                    Try
                                        myDSFiles3 = System.IO.Directory.GetFiles(sClipDirectory, sParamA & ".*")
                                    Catch ex As Exception
                                        myDSFiles3 = Nothing
                                    End Try
                                    If Not myDSFiles3 Is Nothing Then
                                        If myDSFiles3.Length > 0 Then
                                            If Not myDSFiles3(0) Is Nothing Then
                                                If myDSFiles3(0).Trim <> "" Then
                                                    If myDSFiles3(0).Trim.ToUpper.EndsWith(".BMP") = True Or myDSFiles3(0).Trim.ToUpper.EndsWith(".PNG") = True Or myDSFiles3(0).Trim.ToUpper.EndsWith(".JPG") = True Or myDSFiles3(0).Trim.ToUpper.EndsWith(".APNG") = True Then
                                                        bFileFound = True
                                                        sDSImageFile = myDSFiles3(0)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                '-------------- condition 3 end here

                                'sDSImageFile is now either blank or contains a real path
                                If bFileFound = True And sDSImageFile <> "" Then
                                    If myMediaPath <> sDSImageFile Then
                                        ' The path changed, so the scaled cache for the old image
                                        ' is dropped and rebuilt at the next draw.
                                        myMediaPath = sDSImageFile
                                        If Not ScaledBMP Is Nothing Then
                                            ScaledBMP.Dispose()
                                            ScaledBMP = Nothing
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        If glob_FileExists(myMediaPath) = False Then
            'second condition check the media folder -- in case clip path is different from the default
            Dim myPFI As System.IO.FileInfo = Nothing
            ' Fallback for a stored path that no longer exists: the same file name is looked up in
            ' the media folder's Templates subfolder.
            Try
                myPFI = New System.IO.FileInfo(myMediaPath)
            Catch ex As Exception
                myPFI = Nothing
            End Try
            If Not myPFI Is Nothing Then
                ' This appends the trailing backslash to the global MediaDir itself.
                If MediaDir.EndsWith("\") = False Then MediaDir += "\"
                If glob_FileExists(MediaDir & "Templates\" & myPFI.Name) = True Then
                    myMediaPath = MediaDir & "Templates\" & myPFI.Name
                End If
            End If
        End If

    End Sub
    Private Sub GetRuleResult(ByRef RA As clsGfxRules.ResultActions, ByVal RenderLive As Boolean, ByVal bShowRuleResult As Boolean)
        'This part is used to verify That the Live Preview task is Real Time and is not utilizing the SoloSlider function.
        'SoloSlider function should not modify the Live Preview output since this is a true representation of the live show and purpose of the solo slider is only
        'for the graphics designer or Rule Operator.
        If RenderLive = False Then
            If bShowRuleResult = True Then
                ' The rule is evaluated only when all three result actions are non-zero; otherwise
                ' RA keeps whatever value the caller passed in.
                If _myRule.ThenResult <> 0 And _myRule.ElseResult <> 0 And _myRule.ErrorResult <> 0 Then
                    _myRule.GetRuleResult(RA)
                End If
            Else
                ' In design view without rule preview every element is forced to SHOW, so
                ' CheckRulesVisible and GetRenderedBitmap never hide anything there.
                RA = clsGfxRules.ResultActions.SHOW
            End If
        Else
            If _myRule.ThenResult <> 0 And _myRule.ElseResult <> 0 And _myRule.ErrorResult <> 0 Then
                _myRule.GetRuleResult(RA)
            End If
        End If

    End Sub

    Private Sub GraphicObj_GoDraw_AlignmentPoints(ByRef refGFX As Graphics, ByVal uc_playerCntrl_Calling As Boolean, ByVal bShowAlignmentTri As Boolean)
        'don't show these work aids while running the on Air Controller
        If uc_playerCntrl_Calling = False Then
            Dim myDrawPoints(2) As PointF
            If bShowAlignmentTri = True Then
                ' The triangle's apex is at the element's top-left corner, with a 10-pixel base 10
                ' pixels above it.
                myDrawPoints(2) = New PointF(myRectangle.X, myRectangle.Y)
                myDrawPoints(1) = New PointF(myRectangle.X + 5, myRectangle.Y - 10)
                myDrawPoints(0) = New PointF(myRectangle.X - 5, myRectangle.Y - 10)
                refGFX.FillPolygon(Brushes.Blue, myDrawPoints)
                refGFX.DrawPolygon(Pens.Yellow, myDrawPoints)
            End If
            If myDrawBoundingRec = True Then
                Dim myBPen As New Pen(Color.LightSteelBlue, 1)
                myBPen.DashStyle = Drawing2D.DashStyle.Dash
                Try
                    refGFX.DrawRectangle(myBPen, myRectangle)       'draw bounding rectangle
                Catch ex As Exception
                End Try


                Dim myCorner As New Size(10, 10)
                ' Handles are 10 pixels square, or 20 on canvases wider than 2000 pixels.
                If myParentCanvas.Width > 2000 Then
                    myCorner.Width = 20
                    myCorner.Height = 20
                ElseIf myParentCanvas.Width > 2000 Then
                    myCorner.Width = 40
                    myCorner.Height = 40
                End If

                ' Each handle is centred on its point, and the Double from / is rounded into
                ' Int32. Example: a 10-pixel handle at a corner x of 300 starts at 295.
                Dim myNodeLocationX As Int32 = myRectangle.Location.X + myRectangle.Width - myCorner.Width / 2
                Dim myNodeLocationY As Int32 = myRectangle.Location.Y + myRectangle.Height - myCorner.Height / 2
                Dim myNodeRectangle As New Rectangle(New Point(myNodeLocationX, myNodeLocationY), New Size(myCorner.Width, myCorner.Height))

                ' Half-transparent white (alpha 125) so the content under the handle stays
                ' visible.
                Dim ObjSelMarkBrush As Brush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(125, 255, 255, 255))

                Try
                    refGFX.FillRectangle(ObjSelMarkBrush, myNodeRectangle)    'fill corner box
                    refGFX.DrawRectangle(myBPen, myNodeRectangle)       'draw corner box outline
                Catch ex As Exception
                End Try

                'Scale TopRight
                myNodeLocationX = myRectangle.Location.X + myRectangle.Width - myCorner.Width / 2
                myNodeLocationY = myRectangle.Location.Y - myCorner.Height / 2
                myNodeRectangle.X = myNodeLocationX
                myNodeRectangle.Y = myNodeLocationY
                Try
                    refGFX.FillRectangle(ObjSelMarkBrush, myNodeRectangle)    'fill corner box
                    refGFX.DrawRectangle(myBPen, myNodeRectangle)       'draw corner box outline
                Catch ex As Exception
                End Try

                'Scale Bottom Center
                myNodeLocationX = myRectangle.Location.X + (myRectangle.Width / 2) - (myCorner.Width / 2)
                myNodeLocationY = myRectangle.Location.Y + myRectangle.Height - myCorner.Height / 2
                myNodeRectangle.X = myNodeLocationX
                myNodeRectangle.Y = myNodeLocationY
                Try
                    refGFX.FillRectangle(ObjSelMarkBrush, myNodeRectangle)    'fill corner box
                    refGFX.DrawRectangle(myBPen, myNodeRectangle)       'draw corner box outline
                Catch ex As Exception
                End Try

                'Scale Top Center
                myNodeLocationX = myRectangle.Location.X + (myRectangle.Width / 2) - (myCorner.Width / 2)
                myNodeLocationY = myRectangle.Location.Y - myCorner.Height / 2
                myNodeRectangle.X = myNodeLocationX
                myNodeRectangle.Y = myRectangle.Location.Y - myCorner.Height / 2
                Try
                    refGFX.FillRectangle(ObjSelMarkBrush, myNodeRectangle)    'fill corner box
                    refGFX.DrawRectangle(myBPen, myNodeRectangle)       'draw corner box outline
                Catch ex As Exception
                End Try

                'Scale Center Right
                myNodeLocationX = myRectangle.Location.X + myRectangle.Width - myCorner.Width / 2
                myNodeLocationY = myRectangle.Location.Y + (myRectangle.Height / 2) - (myCorner.Height / 2)
                myNodeRectangle.X = myNodeLocationX
                myNodeRectangle.Y = myNodeLocationY
                Try
                    refGFX.FillRectangle(ObjSelMarkBrush, myNodeRectangle)    'fill corner box
                    refGFX.DrawRectangle(myBPen, myNodeRectangle)       'draw corner box outline
                Catch ex As Exception
                End Try

                'Scale Center Left
                myNodeLocationX = myRectangle.Location.X - myCorner.Width / 2
                myNodeLocationY = myRectangle.Location.Y + (myRectangle.Height / 2) - (myCorner.Height / 2)
                myNodeRectangle.X = myNodeLocationX
                myNodeRectangle.Y = myNodeLocationY
                Try
                    refGFX.FillRectangle(ObjSelMarkBrush, myNodeRectangle)    'fill corner box
                    refGFX.DrawRectangle(myBPen, myNodeRectangle)       'draw corner box outline
                Catch ex As Exception
                End Try

                myNodeRectangle = Nothing
                ObjSelMarkBrush.Dispose()
                ObjSelMarkBrush = Nothing
                myBPen.Dispose()
                myBPen = Nothing
            End If
        End If
    End Sub

    Private Sub myGFXObjTyp_Image_DrawImage(ByRef refGFX As Graphics, ByVal uc_playerCntrl_Calling As Boolean, ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer)

        ' Keeps ScaledBMP sized to myRectangle; it is rebuilt whenever the rectangle size differs
        ' from the cached bitmap.
        If ScaledBMP Is Nothing Then
            If CreateScaledBitmap(myMediaPath, myRectangle.Width, myRectangle.Height) = False Then
                If ScaledBMP IsNot Nothing Then ScaledBMP.Dispose()
                ScaledBMP = Nothing
            End If
        Else
            If ScaledBMP.Width <> myRectangle.Width Or ScaledBMP.Height <> myRectangle.Height Then
                If CreateScaledBitmap(myMediaPath, myRectangle.Width, myRectangle.Height) = False Then
                    If ScaledBMP IsNot Nothing Then ScaledBMP.Dispose()
                    ScaledBMP = Nothing
                End If
            End If
        End If

        If ScaledBMP Is Nothing Then
            ' Simply pre-load the image, use it as is.
            Dim bImage As Image = SafeImageFromFile(myMediaPath)
            ' Without a scaled bitmap the file is loaded and copied every frame, so this path is
            ' slower than the cached one.
            If bImage Is Nothing = False Then
                ' *****   render image to bitmap that has alpha -----
                Dim bp As New Bitmap(bImage.Width, bImage.Height, PixelFormat.Format32bppArgb)

                Try
                    bp.SetResolution(bImage.HorizontalResolution, bImage.VerticalResolution)
                Catch ex As Exception
                    'not catastrophic - continue
                End Try
                Dim gfx As Graphics = Nothing
                Try
                    gfx = Graphics.FromImage(bp)
                Catch ex As Exception
                    gfx = Nothing
                End Try

                If Not gfx Is Nothing Then
                    gfx.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                    gfx.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                    gfx.InterpolationMode = Drawing2D.InterpolationMode.Low  'BLT mode
                    gfx.CompositingMode = CompositingMode.SourceOver

                    gfx.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed

                    Try
                        gfx.DrawImageUnscaled(bImage, 0, 0)
                        gfx.Dispose()
                    Catch ex As Exception
                    End Try
                    gfx = Nothing
                End If
                If Not bImage Is Nothing Then
                    bImage.Dispose()
                    bImage = Nothing
                End If

                Dim myRect As Rectangle
                If myRectangle.Size.Height > 0 Then
                    If uc_playerCntrl_Calling = True Then
                        Dim myImageLocation As New Point
                        ' Player coordinates are relative to the overlay. Example: an element at
                        ' (500,300) with the overlay at (400,250) draws at (100,50).
                        myImageLocation.X = myRectangle.Location.X - OverlayLocationX
                        myImageLocation.Y = myRectangle.Location.Y - OverlayLocationY
                        Try
                            refGFX.DrawImageUnscaled(bp, myImageLocation.X, myImageLocation.Y)
                        Catch ex As Exception
                        End Try
                    Else
                        Try
                            refGFX.DrawImage(bp, myRectangle)
                        Catch ex As Exception
                        End Try
                    End If
                Else
                    ' A zero-height rectangle takes the image's native size, and the element keeps
                    ' that size from then on.
                    With myRect
                        .Height = bp.Size.Height
                        .Width = bp.Size.Width
                        .Location = GraphicObjLocation            'Default point when drag was started
                    End With
                    Try
                        refGFX.DrawImage(bp, myRect)
                    Catch ex As Exception
                    End Try

                    myLocation = myRect.Location
                    myRectangle = myRect
                End If
                myRect = Nothing
                bp.Dispose()
                bp = Nothing
            End If
        Else
            ' ScaledBMP exists, use the ScaledBMP bitmap.
            If uc_playerCntrl_Calling = True Then
                Dim myImageLocation As New Point
                myImageLocation.X = myRectangle.Location.X - OverlayLocationX
                myImageLocation.Y = myRectangle.Location.Y - OverlayLocationY
                Try
                    refGFX.DrawImageUnscaled(ScaledBMP, myImageLocation.X, myImageLocation.Y)
                Catch ex As Exception
                End Try
            Else
                Try
                    ' ScaledBMP already has the rectangle's size, so it is drawn without scaling.
                    refGFX.DrawImageUnscaled(ScaledBMP, New Point(myRectangle.X, myRectangle.Y))
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

    '===============================================================================================================
    ' Dirty Region Rendering: Track when this element's visual state changes
    ' so re-draws only happen on changed regions, not full-canvas clears
    '===============================================================================================================

    ''' <summary>Returns True if this element needs to be re-drawn this frame.</summary>
    Public ReadOnly Property IsDirty As Boolean
        Get
            Return _isDirty
        End Get
    End Property

    ''' <summary>Returns the screen rectangle this element occupies (with padding for stroke overflow).</summary>
    Public ReadOnly Property BoundingRectangle As Rectangle
        Get
            ' Padded by _elementBitmapPadding on every side. Example: 100x40 at (10,10) gives
            ' (4,4) with size 112x52.
            Return New Rectangle(
                myRectangle.X - _elementBitmapPadding,
                myRectangle.Y - _elementBitmapPadding,
                myRectangle.Width + (_elementBitmapPadding * 2),
                myRectangle.Height + (_elementBitmapPadding * 2))
        End Get
    End Property

    ''' <summary>Mark this element as clean (just drawn). Called after re-render.</summary>
    Public Sub MarkClean()
        _isDirty = False
    End Sub

    ''' <summary>Mark this element as dirty (needs re-draw).</summary>
    Public Sub MarkDirty()
        _isDirty = True
    End Sub

    ''' <summary>Check if visibility changed from last frame. Returns True if it changed.</summary>
    Public Function CheckVisibilityChanged(isCurrentlyVisible As Boolean) As Boolean
        ' The stored state updates on every call, so a second call in the same frame returns
        ' False.
        Dim changed As Boolean = (_wasVisible <> isCurrentlyVisible)
        _wasVisible = isCurrentlyVisible
        Return changed
    End Function

    ''' <summary>True if this element was visible at the last frame.</summary>
    Public ReadOnly Property WasVisible As Boolean
        Get
            Return _wasVisible
        End Get
    End Property

    ''' <summary>
    ''' Check if the render hash of the resolved text has changed since last frame.
    ''' Call this each frame before rendering to detect dirty state.
    ''' </summary>
    Public Function CheckDirtyState(resolvedText As String) As Boolean
        ' Build a proper render hash and compare to detect actual changes
        Dim currentHash As String = BuildRenderHash(resolvedText)

        ' Any change of text, font, colours, alignment, visibility or rectangle changes the hash.
        ' A True result persists until MarkClean clears _isDirty, even when the hash matches on
        ' the next frame.
        If Not String.Equals(_lastResolvedText, currentHash, StringComparison.Ordinal) Then
            _lastResolvedText = currentHash
            _isDirty = True
            Return True
        End If
        ' Not dirty — text unchanged
        If _isDirty Then Return True ' Already marked dirty by external event
        Return False
    End Function

#Region "Text Drawing Methods"

    ''' <summary>
    ''' Full-quality text: an optional drop shadow, then gradient fill and stroke along a cached
    ''' GraphicsPath. Paths, brushes and pen are kept between frames and rebuilt only when the
    ''' hashes below change.
    ''' </summary>
    Private Sub GraphicObj_GoDraw_Text(ByRef refGFX As Graphics, ByVal sHTML_Compliant As String)

        Dim iTransparency As Int32 = 125       'this is about 50% alpha
        Dim maxTextSize As New Size(Int32.MaxValue, Int32.MaxValue)

        If myRectangle.Width < 1 OrElse myRectangle.Height < 1 Then  'Current Objects may not have the required size.
            ' Measured with no width limit, so the text lays out on one line apart from explicit
            ' line breaks.
            Dim textSize As SizeF = refGFX.MeasureString(sHTML_Compliant, myFont, maxTextSize.Width)
            Dim optimalSize As Size = textSize.ToSize
            If myRectangle.Width < 1 Or myRectangle.Height < 1 Then
                myRectangle.Size = optimalSize
            End If
            If myRectangle.Height < textSize.Height Then
                ' CInt can round down (18.4 gives 18), so one pixel is added to cover the measured
                ' height.
                myRectangle.Height = CInt(textSize.Height) + 1
            End If
        End If

        ' Re-use StringFormat object instead of creating new each frame
        If _cachedFormat Is Nothing Then
            ' _cachedFormat is Shared by every element, so each draw method sets Alignment before
            ' using it. The LineAlignment and NoClip values written by the HIGHSPEED and ULTRAFAST
            ' methods stay on it and also apply to later GoDraw_Text calls.
            _cachedFormat = DirectCast(StringFormat.GenericTypographic.Clone(), StringFormat)
        End If
        ' Alignment values 0, 1 and 2 convert to StringAlignment Near, Center and Far.
        _cachedFormat.Alignment = myTxtAlign

        ' Speed optimizations:
        refGFX.CompositingQuality = CompositingQuality.HighSpeed
        refGFX.InterpolationMode = InterpolationMode.NearestNeighbor
        refGFX.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        refGFX.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

        'only change smoothing mode when myUseAntiAlias changes
        'quick test to see if smoothing mode result has changed, in an effort to
        'reduce redundant object call when smoothing value hasn't changed
        If myUseAntiAlias <> myLastAntiAlias Then
            If myUseAntiAlias = True Then
                refGFX.SmoothingMode = SmoothingMode.AntiAlias
                refGFX.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
            Else
                refGFX.SmoothingMode = SmoothingMode.None
                refGFX.TextRenderingHint = Drawing.Text.TextRenderingHint.SystemDefault
            End If
        End If

        'a simple hash string off the text properties is used to validate use of the existing graphics paths
        Dim sLocalPropertyHash As String = Me.BuildTextPropertyHash(sHTML_Compliant)
        ' The property hash covers text, font, alignment and rectangle; any change drops both
        ' cached paths so they are rebuilt with the new layout and font size.
        If Not String.Equals(myLastDrawnPropertyHash, sLocalPropertyHash, StringComparison.OrdinalIgnoreCase) Then
            If pthDropShadow IsNot Nothing Then pthDropShadow.Dispose()
            pthDropShadow = Nothing
            If pthPrimaryText IsNot Nothing Then pthPrimaryText.Dispose()
            pthPrimaryText = Nothing
            If myGradientBrush IsNot Nothing Then myGradientBrush.Dispose()
            myGradientBrush = Nothing
            myLastDrawnPropertyHash = sLocalPropertyHash
        End If

        Dim sLocalColorHash As String = Me.BuildTextColorHash(sHTML_Compliant)
        ' A colour change drops the brushes and the pen so they are recreated from the new colours
        ' on this draw.
        If Not String.Equals(myLastDrawnColorHash, sLocalColorHash, StringComparison.OrdinalIgnoreCase) Then
            'the text color has changed for this text object
            If mySolidColorBrush IsNot Nothing Then mySolidColorBrush.Dispose()
            mySolidColorBrush = Nothing
            If mySolidColorBrush2 IsNot Nothing Then mySolidColorBrush2.Dispose()
            mySolidColorBrush2 = Nothing
            If myAlphaBlackBrush IsNot Nothing Then myAlphaBlackBrush.Dispose()
            myAlphaBlackBrush = Nothing
            If myStrokePen IsNot Nothing Then myStrokePen.Dispose()
            myStrokePen = Nothing
            If myGradientBrush IsNot Nothing Then myGradientBrush.Dispose()
            myGradientBrush = Nothing
            myLastDrawnColorHash = sLocalColorHash
        End If
        'end hash object===================================================================================

        Dim myColor1 As Color = Color.FromArgb(myTextColor)

        If mySolidColorBrush Is Nothing Then
            mySolidColorBrush = New SolidBrush(myColor1)
        End If

        Dim myColor2 As Color = Nothing
        ' Integer Nothing is 0, so a second colour of 0 means no gradient and the primary colour
        ' is used for both ends.
        If myTextColor2 <> Nothing Then
            myColor2 = Color.FromArgb(myTextColor2)
        Else
            myColor2 = Color.FromArgb(myTextColor)
        End If

        If Not myColor2 = Nothing Then

            If mySolidColorBrush2 Is Nothing Then
                mySolidColorBrush2 = New SolidBrush(myColor2)
            End If

            Dim myTransparent As Color = Color.FromArgb(iTransparency, 0, 0, 0)

            If myAlphaBlackBrush Is Nothing Then
                myAlphaBlackBrush = New SolidBrush(myTransparent)
            End If
            Dim myStrokeC As Color = Color.FromArgb(myStrokeColor)
            Dim fontSz As Single = myFont.Size
            If Not myWordWrap Then
                ' With word wrap off the font shrinks to fit the rectangle. The size is baked into
                ' the cached paths, which the property hash rebuilds when the text or rectangle
                ' changes.
                fontSz = GetOptimalFontSize(sHTML_Compliant, myFont, myRectangle, refGFX)
            End If
            If myShowDropShadow = True Then
                If pthDropShadow Is Nothing Then  'only define the dropshadow text path if the properties have changed
                    pthDropShadow = New Drawing2D.GraphicsPath
                    pthDropShadow.AddString(sHTML_Compliant, myFont.FontFamily, myFont.Style, fontSz, myRectangle, _cachedFormat)
                End If

                refGFX.FillPath(myAlphaBlackBrush, pthDropShadow)      'draw dropshadow
            End If

            If myStrokePen Is Nothing Then
                myStrokePen = New Pen(myStrokeC)
            End If

            'if the text didn't change, and the font hasn't changed, reuse the existing graphics path
            If pthPrimaryText Is Nothing Then
                pthPrimaryText = New Drawing2D.GraphicsPath
                ' The primary text sits 3 pixels up and left of the drop shadow path, which is
                ' what makes the shadow show 3 pixels down and right. Example: a rectangle at
                ' (100,50) puts the text at (97,47) and the shadow at (100,50).
                pthPrimaryText.AddString(sHTML_Compliant, myFont.FontFamily, myFont.Style, fontSz, New Rectangle(myRectangle.X - 3, myRectangle.Y - 3, myRectangle.Width, myRectangle.Height), _cachedFormat)
            End If

            ' At 90 degrees the gradient runs from myColor1 at the top of the rectangle to
            ' myColor2 at the bottom.
            If myGradientBrush Is Nothing Then
                'cache the gradient brush if the size hasn't changed
                myGradientBrush = New LinearGradientBrush(New Rectangle(myRectangle.X, myRectangle.Y, myRectangle.Width, myRectangle.Height), myColor1, myColor2, 90.0F)
            End If

            Try     'always redraw the path
                refGFX.FillPath(myGradientBrush, pthPrimaryText)

                refGFX.DrawPath(myStrokePen, pthPrimaryText)
            Catch ex As Exception
            End Try


        End If

    End Sub

    ''' <summary>
    ''' DrawString variant with the same layers as GoDraw_Text; it imitates the stroke instead of
    ''' using a path.
    ''' </summary>
    Private Sub GraphicObj_GoDraw_Text_HIGHSPEED(ByRef refGFX As Graphics, ByVal sHTML_Compliant As String)

        If String.IsNullOrEmpty(sHTML_Compliant) Then Exit Sub
        Dim iTransparency As Int32 = 125       'this is about 50% alpha

        ' Ensure the rectangle is at least the size of the text
        If myRectangle.Width < 1 OrElse myRectangle.Height < 1 Then
            Dim textSize As SizeF = refGFX.MeasureString(sHTML_Compliant, myFont)
            If myRectangle.Width < 1 Or myRectangle.Height < 1 Then
                myRectangle.Size = textSize.ToSize
            End If
            If myRectangle.Height < textSize.Height Then
                myRectangle.Height = CInt(textSize.Height) + 1
            End If
        End If

        ' Choose the rendering quality
        If _cachedFormat Is Nothing Then
            _cachedFormat = DirectCast(StringFormat.GenericTypographic.Clone(), StringFormat)
        End If
        _cachedFormat.Alignment = myTxtAlign
        _cachedFormat.LineAlignment = StringAlignment.Near
        ' These settings are written into the Shared _cachedFormat and remain for every later
        ' element drawn through it.
        _cachedFormat.FormatFlags = StringFormatFlags.NoClip

        ' Speed optimizations
        refGFX.CompositingQuality = CompositingQuality.HighSpeed
        refGFX.InterpolationMode = InterpolationMode.Low
        refGFX.PixelOffsetMode = PixelOffsetMode.HighSpeed          ' Keep HighSpeed for sharp stroke; default offset blurs the outline
        refGFX.CompositingMode = CompositingMode.SourceOver

        ' AA versus non-AA
        If myUseAntiAlias = True Then
            refGFX.SmoothingMode = SmoothingMode.HighSpeed
            refGFX.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
        Else
            refGFX.SmoothingMode = SmoothingMode.None
            refGFX.TextRenderingHint = Drawing.Text.TextRenderingHint.SingleBitPerPixelGridFit
        End If

        '------------------------------------------------------------------------
        'a simple hash string off the text properties
        Dim sLocalPropertyHash As String = Me.BuildTextPropertyHash(sHTML_Compliant)
        If Not String.Equals(myLastDrawnPropertyHash, sLocalPropertyHash, StringComparison.OrdinalIgnoreCase) Then
            myLastDrawnPropertyHash = sLocalPropertyHash
        End If

        Dim sLocalColorHash As String = Me.BuildTextColorHash(sHTML_Compliant)
        If Not String.Equals(myLastDrawnColorHash, sLocalColorHash, StringComparison.OrdinalIgnoreCase) Then
            'the text color has changed for this text object
            mySolidColorBrush = Nothing
            mySolidColorBrush2 = Nothing
            myAlphaBlackBrush = Nothing
            myStrokePen = Nothing
            myGradientBrush = Nothing
            myLastDrawnColorHash = sLocalColorHash
        End If
        'end hash object===================================================================================

        ' Set the foreground brush color
        Dim myColor1 As Color = Color.FromArgb(myTextColor)
        If mySolidColorBrush Is Nothing Then mySolidColorBrush = New SolidBrush(myColor1)

        ' Check for gradient fill condition
        Dim myColor2 As Color
        If myTextColor2 <> Nothing Then
            myColor2 = Color.FromArgb(myTextColor2)
        Else
            myColor2 = myColor1
        End If

        If Not myColor2 = Nothing Then
            ' Condition for Gradient Fill
            If mySolidColorBrush2 Is Nothing Then mySolidColorBrush2 = New SolidBrush(myColor2)

            ' Set the drop shadow color (Black, low alpha)
            Dim myTransparent As Color = Color.FromArgb(iTransparency, 0, 0, 0)
            If myAlphaBlackBrush Is Nothing Then myAlphaBlackBrush = New SolidBrush(myTransparent)

            ' Set stroke color and pen
            Dim myStrokeC As Color = Color.FromArgb(myStrokeColor)
            If myStrokePen Is Nothing Then myStrokePen = New Pen(myStrokeC)

            ' *****************************************************
            ' Start to draw the text here....
            Dim fontSz As Single = myFont.Size
            If Not myWordWrap Then
                fontSz = GetOptimalFontSize(sHTML_Compliant, myFont, myRectangle, refGFX)
            End If

            ' Only create a new font when the size really changed
            Dim drawFont As Font = myFont

            ' A new font is made only when the fitted size differs from myFont by more than 0.1.
            ' It is disposed in the Finally below, while myFont itself is never disposed here.
            If Math.Abs(fontSz - myFont.Size) > 0.1F Then
                drawFont = New Font(myFont.FontFamily, fontSz, myFont.Style, GraphicsUnit.Point)
            End If

            Try
                ' Get the text and shadow layers
                Dim rect As New RectangleF(myRectangle.X - 3, myRectangle.Y - 3, myRectangle.Width, myRectangle.Height)
                Dim shadow As New RectangleF(myRectangle.X, myRectangle.Y, myRectangle.Width, myRectangle.Height)

                ' Draw the drop shadow
                If myShowDropShadow = True Then
                    refGFX.DrawString(sHTML_Compliant, drawFont, myAlphaBlackBrush, shadow, _cachedFormat)
                End If

                ' Draw the text stroke
                ' Offset one pixel in four directions
                Dim strokeBrush As New SolidBrush(myStrokeC)
                ' The stroke is imitated by drawing the text four times in the stroke colour,
                ' offset 1 pixel left, right, up and down, before the fill is drawn over it.
                Dim strokeOffset As Single = 1.0F
                refGFX.DrawString(sHTML_Compliant, drawFont, strokeBrush, New RectangleF(rect.X - strokeOffset, rect.Y, rect.Width, rect.Height), _cachedFormat)
                refGFX.DrawString(sHTML_Compliant, drawFont, strokeBrush, New RectangleF(rect.X + strokeOffset, rect.Y, rect.Width, rect.Height), _cachedFormat)
                refGFX.DrawString(sHTML_Compliant, drawFont, strokeBrush, New RectangleF(rect.X, rect.Y - strokeOffset, rect.Width, rect.Height), _cachedFormat)
                refGFX.DrawString(sHTML_Compliant, drawFont, strokeBrush, New RectangleF(rect.X, rect.Y + strokeOffset, rect.Width, rect.Height), _cachedFormat)
                strokeBrush.Dispose()

                ' Draw the gradient text
                If myGradientBrush Is Nothing Then
                    myGradientBrush = New LinearGradientBrush(New Rectangle(myRectangle.X, myRectangle.Y, myRectangle.Width, Math.Max(myRectangle.Height, 1)), myColor1, myColor2, 90.0F)
                End If
                refGFX.DrawString(sHTML_Compliant, drawFont, myGradientBrush, rect, _cachedFormat)

            Catch
            Finally
                ' Clean up the font object
                If drawFont IsNot myFont Then
                    drawFont.Dispose()
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Solid-colour text through a GraphicsPath, with no shadow, stroke or gradient.
    ''' </summary>
    Private Sub GraphicObj_GoDraw_Text_ULTRAFAST(ByRef refGFX As Graphics, ByVal sHTML_Compliant As String)

        If String.IsNullOrEmpty(sHTML_Compliant) Then Exit Sub

        ' Ensure the rectangle is at least the size of the text
        If myRectangle.Width < 1 OrElse myRectangle.Height < 1 Then
            Dim textSize As SizeF = refGFX.MeasureString(sHTML_Compliant, myFont)
            If myRectangle.Width < 1 Or myRectangle.Height < 1 Then
                myRectangle.Size = textSize.ToSize
            End If
            If myRectangle.Height < textSize.Height Then
                myRectangle.Height = CInt(textSize.Height) + 1
            End If
        End If

        ' Choose the rendering quality
        If _cachedFormat Is Nothing Then
            _cachedFormat = DirectCast(StringFormat.GenericTypographic.Clone(), StringFormat)
        End If
        _cachedFormat.Alignment = myTxtAlign
        _cachedFormat.LineAlignment = StringAlignment.Near
        _cachedFormat.FormatFlags = StringFormatFlags.NoClip

        ' Speed optimizations
        refGFX.CompositingQuality = CompositingQuality.HighSpeed
        refGFX.InterpolationMode = InterpolationMode.Low
        refGFX.PixelOffsetMode = PixelOffsetMode.HighSpeed
        refGFX.CompositingMode = CompositingMode.SourceOver

        ' AA versus non-AA

        If myUseAntiAlias = True Then
            ' use ClearTypeGridFit instead of default anti alias
            refGFX.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
        Else
            ' Use the faster, single bit per pixel mode, but with gridfit for sharpness
            refGFX.TextRenderingHint = Drawing.Text.TextRenderingHint.SingleBitPerPixelGridFit
        End If

        ' use cached brush object
        Dim sCurrentColorStr As String = myTextColor.ToString()
        ' The key is only the primary colour as a string, unlike BuildTextColorHash, so a change
        ' of second or stroke colour does not replace this brush.
        If Not String.Equals(myLastDrawnColorHash, sCurrentColorStr, StringComparison.OrdinalIgnoreCase) Then
            If mySolidColorBrush IsNot Nothing Then mySolidColorBrush.Dispose()
            mySolidColorBrush = New SolidBrush(Color.FromArgb(myTextColor))
            myLastDrawnColorHash = sCurrentColorStr
        Else
            If mySolidColorBrush Is Nothing Then mySolidColorBrush = New SolidBrush(Color.FromArgb(myTextColor))
        End If

        ' *****************************************************
        ' Start to draw the text here....
        Dim fontSz As Single = myFont.Size
        Dim rtdBounds As New Rectangle(myRectangle.X - 3, myRectangle.Y - 3, myRectangle.Width, myRectangle.Height)
        ' The caller's smoothing mode is saved and restored so this path fill does not change the
        ' state that later elements draw with.
        Dim prevSmoothing As Object = refGFX.SmoothingMode
        refGFX.SmoothingMode = SmoothingMode.AntiAlias
        Using strPath As New System.Drawing.Drawing2D.GraphicsPath()
            strPath.AddString(sHTML_Compliant, myFont.FontFamily, myFont.Style, fontSz, rtdBounds, _cachedFormat)
            refGFX.FillPath(mySolidColorBrush, strPath)
        End Using

        refGFX.SmoothingMode = prevSmoothing

    End Sub

    ''' <summary>
    ''' ULTRAFAST_V2: Optimized text drawing using DrawString instead of GraphicsPath.
    ''' Tradeoff: No stroke, no gradient - just sharp solid text.
    ''' </summary>
    Private Sub GraphicObj_GoDraw_Text_ULTRAFAST_V2(ByRef refGFX As Graphics, ByVal sHTML_Compliant As String)

        ' Empty text draws nothing. RTD elements reach this method from GraphicObj_GoDraw.
        If String.IsNullOrEmpty(sHTML_Compliant) Then Exit Sub

        ' Ensure the rectangle is at least the size of the text
        If myRectangle.Width < 1 OrElse myRectangle.Height < 1 Then
            Dim textSize As SizeF = refGFX.MeasureString(sHTML_Compliant, myFont)
            If myRectangle.Width < 1 Or myRectangle.Height < 1 Then
                myRectangle.Size = textSize.ToSize
            End If
            If myRectangle.Height < textSize.Height Then
                myRectangle.Height = CInt(textSize.Height) + 1
            End If
        End If

        ' Choose the rendering quality
        If _cachedFormat Is Nothing Then
            _cachedFormat = DirectCast(StringFormat.GenericTypographic.Clone(), StringFormat)
        End If
        _cachedFormat.Alignment = myTxtAlign
        _cachedFormat.LineAlignment = StringAlignment.Near
        _cachedFormat.FormatFlags = StringFormatFlags.NoClip

        ' Speed optimizations
        refGFX.CompositingQuality = CompositingQuality.HighSpeed
        refGFX.InterpolationMode = InterpolationMode.Low
        refGFX.PixelOffsetMode = PixelOffsetMode.HighSpeed
        refGFX.CompositingMode = CompositingMode.SourceOver

        ' Use TextRenderingHint for fast, sharp text rendering
        ' This is MUCH faster than GraphicsPath but with no stroke/gradient
        If myUseAntiAlias = True Then
            refGFX.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit
        Else
            refGFX.TextRenderingHint = Drawing.Text.TextRenderingHint.SingleBitPerPixelGridFit
        End If

        ' Use the cached font object - cache a pixel-based font object
        ' and recreate it only when the font properties have changed
        Dim fontKey As String = myFont.Name & "|" & myFont.Size.ToString("F1") & "|" & CInt(myFont.Style).ToString()
        ' The key rounds the size to one decimal, so sizes that round alike (14.02 and 14.04 both
        ' give "14.0") reuse the same pixel font.
        If _cachedPixelFont Is Nothing OrElse Not String.Equals(_cachedPixelFontKey, fontKey, StringComparison.Ordinal) Then
            If _cachedPixelFont IsNot Nothing Then _cachedPixelFont.Dispose()
            ' GraphicsUnit.Pixel makes myFont.Size an em height in pixels, the same unit
            ' GraphicsPath.AddString uses in the other renderers, so RTD text matches their size.
            ' As a point font at 96 DPI, a size of 14 would instead draw at about 18.7 pixels.
            _cachedPixelFont = New Font(myFont.FontFamily, myFont.Size, myFont.Style, GraphicsUnit.Pixel)
            _cachedPixelFontKey = fontKey
        End If

        ' Cache the brush for reuse - only recreate when color actually changes
        If _cachedBrushV2 Is Nothing OrElse _lastCachedTextColorV2 <> myTextColor Then
            ' The brush is rebuilt only when the ARGB value changes, and the old one is disposed
            ' first.
            If _cachedBrushV2 IsNot Nothing Then _cachedBrushV2.Dispose()
            _cachedBrushV2 = New SolidBrush(Color.FromArgb(myTextColor))
            _lastCachedTextColorV2 = myTextColor
        End If

        ' Calculate text bounds
        Dim rtdBounds As New RectangleF(myRectangle.X - 3, myRectangle.Y - 3, myRectangle.Width, myRectangle.Height)

        ' Draw text using optimized DrawString
        refGFX.DrawString(sHTML_Compliant, _cachedPixelFont, _cachedBrushV2, rtdBounds, _cachedFormat)
    End Sub

    '=============================================================================================================================================
    ' Start Text Base Code:  Section for Cache Text path objects until they must be changed

    Private Function BuildTextPropertyHash(ByVal sText As String) As String
        ' Property hash for the cached paths: text, font and layout rectangle. Colours are hashed
        ' separately, so a colour change keeps the paths.
        Dim oSB As New System.Text.StringBuilder
        oSB.Append(sText.ToString & "|")
        oSB.Append(myFont.Name.ToString & "|")
        oSB.Append(myFont.Style.ToString & "|")
        oSB.Append(myFont.Size.ToString & "|")
        oSB.Append(myTxtAlign & "|")
        oSB.Append(myRectangle.X.ToString & "|")
        oSB.Append(myRectangle.Y.ToString & "|")
        oSB.Append(myRectangle.Width.ToString & "|")
        oSB.Append(myRectangle.Height.ToString & "|")
        Return oSB.ToString
    End Function
    ''' <summary>
    ''' sText is not part of this hash; only the three colours are.
    ''' </summary>
    Private Function BuildTextColorHash(ByVal sText As String) As String
        Dim oSB As New System.Text.StringBuilder
        oSB.Append(myTextColor.ToString & "|")
        oSB.Append(myTextColor2.ToString & "|")
        oSB.Append(myStrokeColor & "|")
        Return oSB.ToString
    End Function

    ' End Text Base Code ==================================================================================================================

#End Region

#Region "Draw Live Window/BG Video Layer/Head Shots"

    ''' <summary>
    ''' Design view only, and only when SupportsLiveVideo is set; the player control draws nothing
    ''' for this element.
    ''' </summary>
    Private Sub GraphicObj_GoDraw_LiveWindow(ByRef refGFX As Graphics, ByVal uc_playerCntrl_Calling As Boolean, ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer)
        If uc_playerCntrl_Calling = True Then Exit Sub
        If SupportsLiveVideo = False Then Exit Sub

        If glob_FileExists(myMediaPath) = False Then
            'The title or media had been removed from the rotation and is no longer available in the library
            'Put up camera 1 as a failsafe
            Dim sDefaultMediaPath As String
            ' When the media file is gone, the path is switched to the colour bars image in the
            ' program folder and nothing is drawn this frame; the next frame draws it.
            sDefaultMediaPath = Application.StartupPath & "\ColorBars_Camera1.png"
            If glob_FileExists(sDefaultMediaPath) = True Then
                myMediaPath = sDefaultMediaPath
                Exit Sub
            End If
        ElseIf glob_FileExists(myMediaPath) = True Then
            Dim bImage As Image = SafeImageFromFile(myMediaPath)

            If bImage Is Nothing = False Then
                If bImage.Width <= 0 Or bImage.Height <= 0 Then Exit Sub

                Dim bp As Bitmap = Nothing
                Try
                    bp = New Bitmap(bImage.Width, bImage.Height, PixelFormat.Format32bppArgb)
                Catch ex As Exception
                    bp = Nothing
                End Try
                If bp Is Nothing Then Exit Sub
                Try
                    bp.SetResolution(bImage.HorizontalResolution, bImage.VerticalResolution)
                Catch ex As Exception
                    'not catastrophic - continue
                End Try
                Dim gfx As Graphics = Nothing
                Try
                    gfx = Graphics.FromImage(bp)
                Catch ex As Exception
                    gfx = Nothing
                End Try

                If Not gfx Is Nothing Then
                    gfx.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                    gfx.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                    gfx.InterpolationMode = Drawing2D.InterpolationMode.Low
                    gfx.CompositingMode = CompositingMode.SourceOver

                    gfx.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed
                    Try
                        gfx.DrawImage(bImage, 0, 0)     'write the image data on the port
                        gfx.Dispose()
                    Catch ex As Exception
                    End Try
                    gfx = Nothing
                End If

                If Not bImage Is Nothing Then
                    bImage.Dispose()
                    bImage = Nothing
                End If

                Dim myRect As Rectangle
                If myRectangle.Size.Height > 0 Then      'The rectangle had been defined for the live window
                    If uc_playerCntrl_Calling = True Then
                        Dim myImageLocation As New Point
                        myImageLocation.X = myRectangle.Location.X - OverlayLocationX
                        myImageLocation.Y = myRectangle.Location.Y - OverlayLocationY
                        Try
                            refGFX.DrawImage(bp, myImageLocation)
                        Catch ex As Exception
                        End Try
                    Else
                        Try
                            refGFX.DrawImage(bp, myRectangle)
                        Catch ex As Exception
                        End Try
                    End If
                Else        'default to full screen paste when the dimensions are unknown*
                    With myRect     'this should never fire unless the source xml file had been moved.
                        ' A zero-height rectangle falls back to the parent size and is drawn at
                        ' (0,0), while the element keeps its stored location.
                        .Height = myParentSize.Height
                        .Width = myParentSize.Width
                        .Location = GraphicObjLocation        'Default point when drag was started
                    End With
                    Try
                        refGFX.DrawImage(bp, 0, 0, myRect.Width, myRect.Height)
                    Catch ex As Exception
                    End Try

                    myLocation = myRect.Location
                    myRectangle = myRect
                End If
                myRect = Nothing
                bp.Dispose()
                bp = Nothing

            End If
        Else
            Try
                glob_FileExists(myMediaPath)
            Catch ex As Exception
            End Try
        End If

        'This method assumes that the background graphic has transparency
        'in a given rectangular window for the live feed to be overlayed.
        'A clear RGB PNG of the background (with blackness where the live
        'feed will be rendered) will be the file read in by the graphic
        'design software.  A canvas object will be set up, and a window
        'object will be defined.  The header that this blackness pertains to is
        'then drawn over the live window source.  In this design, every
        'project requires a new background graphics template be created.
    End Sub

    ''' <summary>
    ''' Design view only. Any existing media file other than bg_video-3.png is replaced by that file
    ''' from the program folder when it exists.
    ''' </summary>
    Private Sub GraphicObj_GoDraw_BG_VideoLayer(ByRef refGFX As Graphics, ByVal uc_playerCntrl_Calling As Boolean, ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer)

        If uc_playerCntrl_Calling = True Then Exit Sub

        Dim sBGv As String = System.Windows.Forms.Application.StartupPath + "\bg_video-3.png"

        If glob_FileExists(myMediaPath) = False Then
            'The title or media had been removed from the rotation and is no longer available in the library
            'Put up background video layer as a failsafe

            If glob_FileExists(sBGv) = True Then
                ' As with the live window, the path is switched and nothing is drawn until the
                ' next frame.
                myMediaPath = sBGv
                Exit Sub
            End If

        ElseIf glob_FileExists(myMediaPath) = True Then

            'use the default background video image when the file is not it already
            Dim fiBGV As New IO.FileInfo(myMediaPath)

            If fiBGV IsNot Nothing Then
                ' Compared by file name only, so a bg_video-3.png from another folder is kept.
                If fiBGV.Name <> "bg_video-3.png" Then

                    Try
                        If glob_FileExists(sBGv) = True Then
                            myMediaPath = sBGv
                        End If
                    Catch ex2 As Exception
                        myMediaPath = String.Empty
                    End Try
                End If
            End If


            If Not String.IsNullOrEmpty(myMediaPath) Then
                Dim biBGV As Image = Nothing
                Try
                    biBGV = SafeImageFromFile(myMediaPath)
                Catch ex5 As Exception
                    biBGV = Nothing
                End Try

                If biBGV Is Nothing = False Then

                    Dim bmpBGV As Bitmap = Nothing
                    Try
                        bmpBGV = New Bitmap(biBGV.Width, biBGV.Height, PixelFormat.Format32bppArgb)
                    Catch ex3 As Exception
                        bmpBGV = Nothing
                    End Try

                    If bmpBGV Is Nothing Then Exit Sub
                    Try
                        bmpBGV.SetResolution(biBGV.HorizontalResolution, biBGV.VerticalResolution)
                    Catch ex4 As Exception
                        'continue
                    End Try

                    Dim gfxBGV As Graphics = Nothing
                    Try
                        gfxBGV = Graphics.FromImage(bmpBGV)
                    Catch ex4 As Exception
                        gfxBGV = Nothing
                    End Try

                    If Not gfxBGV Is Nothing Then
                        gfxBGV.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                        gfxBGV.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                        gfxBGV.InterpolationMode = Drawing2D.InterpolationMode.Low
                        gfxBGV.CompositingMode = CompositingMode.SourceOver
                        gfxBGV.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed

                        Try
                            gfxBGV.DrawImage(biBGV, 0, 0)
                            gfxBGV.Dispose()
                        Catch ex4 As Exception
                        End Try

                        gfxBGV = Nothing
                    End If

                    If Not biBGV Is Nothing Then
                        biBGV.Dispose()
                        biBGV = Nothing
                    End If

                    Dim myRect As Rectangle
                    If myRectangle.Size.Height > 0 Then      'The rectangle had been defined for the live window
                        If uc_playerCntrl_Calling = True Then
                            Dim myImageLocation As New Point
                            myImageLocation.X = myRectangle.Location.X - OverlayLocationX
                            myImageLocation.Y = myRectangle.Location.Y - OverlayLocationY
                            Try
                                refGFX.DrawImage(bmpBGV, myImageLocation)
                            Catch ex As Exception
                            End Try
                        Else
                            Try
                                refGFX.DrawImage(bmpBGV, myRectangle)
                            Catch ex As Exception
                            End Try
                        End If
                    Else        'default to full screen paste when the dimensions are unknown*
                        With myRect     'this should never fire unless the source xml file had been moved.
                            .Height = myParentSize.Height
                            .Width = myParentSize.Width
                            .Location = GraphicObjLocation        'Default point when drag was started
                        End With
                        Try
                            refGFX.DrawImage(bmpBGV, 0, 0, myRect.Width, myRect.Height)
                        Catch ex As Exception
                        End Try
                        myLocation = myRect.Location
                        myRectangle = myRect
                    End If
                    myRect = Nothing
                    bmpBGV.Dispose()
                    bmpBGV = Nothing
                End If
            End If

        Else
            Try
                glob_FileExists(myMediaPath)
            Catch ex As Exception
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Draws the selected player's headshot. The path is read live from the stat controls, so this
    ''' must run on the UI thread, unlike the cached path used by BuildRenderHash.
    ''' </summary>
    Private Sub GraphicObj_GoDraw_HeadShots(ByRef refGFX As Graphics, ByVal uc_playerCntrl_Calling As Boolean, ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer)

        Dim PlayerNameString As String = ""
        Dim PlayerFacePath As String = ""
        If myGFXObjTyp = ObjTypes.StatCrew_Headshot_Home Then
            Try
                If glob_FileExists(frmUI.UcStatCrew1.SelectedPlayer_Home_HeadShotImagePath) = True Then
                    PlayerFacePath = frmUI.UcStatCrew1.SelectedPlayer_Home_HeadShotImagePath
                Else
                    PlayerNameString = frmUI.UcStatCrew1.SelectedPlayer_Home
                    If Not PlayerNameString.Trim = "" Then
                        ' Without a stored headshot path, the player's name is looked up in the
                        ' roster, then in the headshot folder.
                        frmUI.UcStatCrew1.SearchRosterForThisName(PlayerNameString, PlayerFacePath, True)
                        If PlayerFacePath.Trim = "" Then
                            frmUI.UcStatCrew1.SearchHeadshotDirForThisName(PlayerNameString, PlayerFacePath, True)
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
        Else 'myGFXObjTyp = ObjTypes.StatCrew_Headshot_Guest
            Try
                If glob_FileExists(frmUI.UcStatCrew1.SelectedPlayer_Guest_HeadShotImagePath) = True Then
                    PlayerFacePath = frmUI.UcStatCrew1.SelectedPlayer_Guest_HeadShotImagePath
                Else
                    PlayerNameString = frmUI.UcStatCrew1.SelectedPlayer_Guest
                    If Not PlayerNameString.Trim = "" Then
                        frmUI.UcStatCrew1.SearchRosterForThisName(PlayerNameString, PlayerFacePath, False)
                        If PlayerFacePath.Trim = "" Then
                            frmUI.UcStatCrew1.SearchHeadshotDirForThisName(PlayerNameString, PlayerFacePath, False)
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
        End If

        Dim myImage As Image = Nothing
        Dim bpCrew As Bitmap = Nothing
        ' When the element's own media file exists, the headshot is taken from the media folder's
        ' headshots subfolder by file name; if it is not there, nothing is drawn.
        If glob_FileExists(myMediaPath) = True And Not PlayerFacePath = "" Then
            Dim myImageFile As System.IO.FileInfo = Nothing
            Try
                myImageFile = New System.IO.FileInfo(PlayerFacePath)
            Catch ex As Exception
                myImageFile = Nothing
            End Try
            If Not myImageFile Is Nothing Then
                If MediaDir.EndsWith("\") = False Then MediaDir += "\"
                If glob_FileExists(MediaDir & "headshots\" & myImageFile.Name) = True Then
                    PlayerFacePath = MediaDir & "headshots\" & myImageFile.Name
                Else
                    Exit Sub
                End If
            End If
        End If

        If glob_FileExists(PlayerFacePath) = True Then
            myImage = SafeImageFromFile(PlayerFacePath)
            If Not myImage Is Nothing Then
                Try
                    bpCrew = New Bitmap(myImage.Width, myImage.Height, PixelFormat.Format32bppArgb)
                Catch ex As Exception
                    bpCrew = Nothing
                End Try
                If bpCrew Is Nothing Then GoTo CurlyBracket
                Try
                    bpCrew.SetResolution(myImage.HorizontalResolution, myImage.VerticalResolution)
                Catch ex As Exception
                    'continue
                End Try
            End If
        ElseIf uc_playerCntrl_Calling = False Then
            ' Placeholder heads appear only in design view; in the player a missing headshot draws
            ' nothing.
            If myGFXObjTyp = ObjTypes.StatCrew_Headshot_Home Then
                Try
                    Using resHead As Bitmap = My.Resources.HomeHead
                        Using resClone As Bitmap = CType(resHead.Clone, Bitmap)
                            myImage = New Bitmap(resClone)
                        End Using
                    End Using
                Catch ex As Exception
                    myImage = Nothing
                End Try
                If myImage Is Nothing Then GoTo CurlyBracket
                Try
                    bpCrew = New Bitmap(myImage.Width, myImage.Height, PixelFormat.Format32bppArgb)
                Catch ex As Exception
                    bpCrew = Nothing
                End Try
                If bpCrew Is Nothing Then GoTo CurlyBracket
                Try
                    bpCrew.SetResolution(myImage.HorizontalResolution, myImage.VerticalResolution)
                Catch ex As Exception
                    'continue
                End Try
            Else
                Try
                    Using resHead As Bitmap = My.Resources.VisitorHead
                        Using resClone As Bitmap = CType(resHead.Clone, Bitmap)
                            myImage = New Bitmap(resClone)
                        End Using
                    End Using
                Catch ex As Exception
                    myImage = Nothing
                End Try
                If myImage Is Nothing Then GoTo CurlyBracket
                Try
                    bpCrew = New Bitmap(myImage.Width, myImage.Height, PixelFormat.Format32bppArgb)
                Catch ex As Exception
                    bpCrew = Nothing
                End Try
                If bpCrew Is Nothing Then GoTo CurlyBracket
                Try
                    bpCrew.SetResolution(myImage.HorizontalResolution, myImage.VerticalResolution)
                Catch ex As Exception
                    'continue
                End Try
            End If
        End If

        If Not bpCrew Is Nothing And Not myImage Is Nothing Then

            Dim gfxCrew As Graphics = Nothing
            Try
                gfxCrew = Graphics.FromImage(bpCrew)
            Catch ex As Exception
                gfxCrew = Nothing
            End Try
            If Not gfxCrew Is Nothing Then
                gfxCrew.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                gfxCrew.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                gfxCrew.InterpolationMode = Drawing2D.InterpolationMode.Low
                gfxCrew.CompositingMode = CompositingMode.SourceOver
                gfxCrew.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed

                Try
                    gfxCrew.DrawImage(myImage, 0, 0)
                    gfxCrew.Dispose()
                Catch ex As Exception
                End Try

                gfxCrew = Nothing
            End If
            If Not myImage Is Nothing Then
                myImage.Dispose()
                myImage = Nothing
            End If

            Dim myRect As Rectangle
            If myRectangle.Size.Height > 0 Then 'The rectangle had been defined for the live window
                If uc_playerCntrl_Calling = True Then
                    Dim myImageLocation As New Point
                    myImageLocation.X = myRectangle.Location.X - OverlayLocationX
                    myImageLocation.Y = myRectangle.Location.Y - OverlayLocationY
                    Try
                        ' Unlike images, headshots are stretched to the element rectangle in the
                        ' player as well.
                        refGFX.DrawImage(bpCrew, New Rectangle(myImageLocation.X, myImageLocation.Y, myRectangle.Width, myRectangle.Height))
                    Catch ex As Exception
                    End Try
                Else
                    Try
                        refGFX.DrawImage(bpCrew, myRectangle)
                    Catch ex As Exception
                    End Try
                End If
            Else        'default to full screen paste when the dimensions are unknown*
                With myRect
                    .Height = bpCrew.Size.Height
                    .Width = bpCrew.Size.Width
                    .Location = GraphicObjLocation        'Default point when drag was started
                End With
                refGFX.DrawImage(bpCrew, myRect)
                myLocation = myRect.Location
                myRectangle = myRect
            End If

            myRect = Nothing

            bpCrew.Dispose()
            bpCrew = Nothing

        End If

CurlyBracket:
    End Sub

    '===============================================================================================================
    ' APNG (Animated PNG) Rendering System
    ' Draws one frame of a vertical film strip of pre-rendered frames
    '===============================================================================================================
    Private Sub GraphicObj_GoDraw_APNG(ByRef refGFX As Graphics, ByVal uc_playerCntrl_Calling As Boolean, ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer, ByVal raTMP As clsGfxRules.ResultActions)
        ' Draws one frame of the vertical film strip held by myGifAnimator, chosen by the
        ' SHOW_FRAME_NUMBER rule.
        Select Case raTMP
            Case clsGfxRules.ResultActions.HIDE
                'Possible one directional rule (true doesn't mean hide):
                ' like: rule operator: show path, cell A1(the gif file name) is not empty, so if cell A1 is empty, then don't draw
                ' the tricky part is, all the gif layers, no matter what their animation frames are, they are all added to master file preload progress loop
                ' if a gif layer is hidden normally, at the start of the project, it will not plot, so no animation start. if we force draw here
                ' then all the gifs will plot and start to animate until the end of runlist which is bad scenario.
                ' no matter what, it will not draw.
                Exit Sub
            Case clsGfxRules.ResultActions.SHOW
                'normally show the gif
        End Select

        ''SUPPORTED RULES ====================================================================================================================
        If _myRule.Param_Operator IsNot Nothing AndAlso _myRule.Param_Operator.ToUpper = "SHOW_FRAME_NUMBER" Then
            If myGifAnimator Is Nothing Then Exit Sub
            If myGifAnimator.bPNGFramesVertFilmStrip Is Nothing Then Exit Sub
            If myGifAnimator.NumberOfFrames <= 0 Then Exit Sub
            Dim iFrame As Integer = 0
            If Not _myRule.Param_Operator Is Nothing Then
                If Not _myRule.Param_Operator.Trim() = "" Then
                    Try
                        Dim sParamA As String = ""
                        Dim sParamB As String = ""
                        _myRule.ExtractDataObjValues_ParamA(sParamA)
                        sParamA = If(sParamA, "").Trim
                        _myRule.ExtractDataObjValues_ParamB(sParamB)
                        sParamB = If(sParamB, "").Trim

                        'condition checking
                        If String.IsNullOrEmpty(sParamA) = False And String.IsNullOrEmpty(sParamB) = False And IsNumeric(sParamA) = True And IsNumeric(sParamB) = True Then
                            Dim iA As Int32 = 0
                            Dim iB As Int32 = 0
                            If Int32.TryParse(sParamA, iA) = False Or Int32.TryParse(sParamB, iB) = False Then
                                iFrame = 0
                            Else
                                ' The frame number is parameter A plus parameter B; anything
                                ' non-numeric falls back to frame 0.
                                iFrame = iA + iB
                            End If
                        End If
                    Catch ex As Exception
                        iFrame = 0
                    End Try
                End If
            End If
            If iFrame < 0 Then GoTo FINAL_GO_DRAW_FRAME_SECTION
            ' Frame n starts n frame heights down the strip. Example: with 200-pixel frames, frame
            ' 3 reads rows 600 to 799.
            Dim sourceRect As New Rectangle(0, (iFrame * myGifAnimator.ResizeGIFTo.Height), myGifAnimator.ResizeGIFTo.Width, myGifAnimator.ResizeGIFTo.Height)
            refGFX.DrawImage(myGifAnimator.bPNGFramesVertFilmStrip, myRectangle, sourceRect, GraphicsUnit.Pixel)
        End If
        'End of Rule Section=====================================================================================================================
FINAL_GO_DRAW_FRAME_SECTION:

    End Sub

#End Region

#End Region

#Region "On Demand Draw Callback"
    Public Event RemoveGFXObj()
#End Region

#Region "Render Bitmap Pattern for Text Elements - PiP-style rendering"
    '''<summary>
    ''' Gets the pre-rendered bitmap of this element (Text and Image only).
    ''' If the render hash has changed, re-render the bitmap.
    '''</summary>
    '''<param name="uc_playerCntrl_Calling">If called from the player control rather than the design canvas.</param>
    '''<returns>Cached bitmap or Nothing for layers not supported by bitmap rendering.</returns>
    Public Function GetRenderedBitmap(ByVal uc_playerCntrl_Calling As Boolean, ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer) As Bitmap

        If _myVisible = False Then Return Nothing
        Dim RA As clsGfxRules.ResultActions = clsGfxRules.ResultActions.NONE
        GetRuleResult(RA, uc_playerCntrl_Calling, False)
        ' A hidden element returns Nothing; the cached bitmap and hash are kept for when it shows
        ' again.
        If RA = clsGfxRules.ResultActions.HIDE Then Return Nothing
        'Get current resolved text for text-based elements (Text, RTD, StatCrew, etc.)
        Select Case myGFXObjTyp
            Case ObjTypes.TextObj, ObjTypes.RTD1, ObjTypes.StatCrewObj, ObjTypes.WebVariable, _
                 ObjTypes.SystemDateTime, ObjTypes.RTD2, ObjTypes.StatCrewObj2, ObjTypes.RTD3, ObjTypes.RTD4
                ' As in GraphicObj_GoDraw, myText is overwritten with the resolved value before
                ' the hash is built.
                myGFXObjTyp_ReturnTextValue(myGFXObjTyp, myText)
                If myText Is Nothing Then myText = ""
        End Select

        '== RENDER HASH ==
        Dim sCurrentHash As String = BuildRenderHash(myText)

        '== PiP Cache Logic ==
        'Image bitmaps are placed without padding, all others with padding.
        Dim bUsePadding As Boolean = Not (myGFXObjTyp = ObjTypes.ImageObj)
        ' A cache hit only refreshes the draw location; nothing is re-rendered.
        If _elementBitmap IsNot Nothing AndAlso String.Equals(sCurrentHash, _lastRenderHash, StringComparison.Ordinal) Then
            'Cached bitmap is still valid, return it
            UpdateElementBitmapLocation(uc_playerCntrl_Calling, OverlayLocationX, OverlayLocationY, bUsePadding)
            ' The returned bitmap stays owned by this element and is reused on the next frame;
            ' callers must not dispose it.
            Return _elementBitmap
        End If
        Select Case myGFXObjTyp
            Case ObjTypes.TextObj, ObjTypes.RTD1, ObjTypes.StatCrewObj, ObjTypes.WebVariable, _
                 ObjTypes.SystemDateTime, ObjTypes.RTD2, ObjTypes.StatCrewObj2, ObjTypes.RTD3, ObjTypes.RTD4
                RenderTextToElementBitmap(myText)
            Case ObjTypes.ImageObj
                If ScaledBMP Is Nothing OrElse ScaledBMP.Width <> myRectangle.Width OrElse ScaledBMP.Height <> myRectangle.Height Then
                    If glob_FileExists(myMediaPath) Then
                        CreateScaledBitmap(myMediaPath, myRectangle.Width, myRectangle.Height)
                    End If
                End If
                ' Image elements use ScaledBMP itself as their element bitmap rather than a copy.
                _elementBitmap = ScaledBMP
            ' Other types return Nothing before the hash is stored, so they never get a cached
            ' bitmap and are drawn through GraphicObj_GoDraw.
            Case Else
                'PNG_Sequence, Movie, Audio, etc still need to be handled by the regular draw
                Return Nothing
        End Select

        'Cache the hash last drawn value for re-draw validation
        _lastRenderHash = sCurrentHash
        UpdateElementBitmapLocation(uc_playerCntrl_Calling, OverlayLocationX, OverlayLocationY, bUsePadding)
        Return _elementBitmap
    End Function

    ''' <summary>
    ''' Render-once bitmap method that may run on a BACKGROUND THREAD.
    ''' Text is resolved beforehand on the UI thread.
    ''' </summary>
    ''' <param name="preResolvedText">Text already resolved on UI thread</param>
    ''' <param name="forceRender">If True, re-render even if hash matches (for text color changes)</param>
    Public Sub RenderBitmapThreadSafe(ByVal preResolvedText As String, Optional ByVal forceRender As Boolean = False)
        ' This method runs on a BACKGROUND THREAD
        ' Do NOT access rules or UI controls here; text comes pre-resolved.

        Dim sCurrentHash As String = BuildRenderHash(preResolvedText)

        'Check if re-render is needed (unless forceRender is set for text color changes)
        If Not forceRender AndAlso _elementBitmap IsNot Nothing AndAlso String.Equals(sCurrentHash, _lastRenderHash, StringComparison.Ordinal) Then
            'Cached bitmap is still valid, no re-render needed
            Return
        End If

        'Route to appropriate render method based on object type
        Select Case myGFXObjTyp
            ' ScaledBMP is built only when it is absent, at the current rectangle size.
            Case ObjTypes.ImageObj
                'Images use the scaled bitmap
                If ScaledBMP Is Nothing AndAlso glob_FileExists(myMediaPath) Then
                    CreateScaledBitmap(myMediaPath, myRectangle.Width, myRectangle.Height)
                End If
                _elementBitmap = ScaledBMP

            ' The text comes from the caller. This method must not call
            ' myGFXObjTyp_ReturnTextValue, which reads UI controls.
            Case ObjTypes.TextObj, ObjTypes.RTD1, ObjTypes.RTD2, ObjTypes.RTD3, ObjTypes.RTD4, _
                 ObjTypes.StatCrewObj, ObjTypes.StatCrewObj2, ObjTypes.WebVariable, ObjTypes.SystemDateTime
                'Text-based rendering uses pre-resolved text passed from UI thread (already resolved via GetResolvedText)
                RenderTextToElementBitmap(preResolvedText)

            Case Else
                'Other types (PNG_Sequence, Movie, Audio) are not supported by bitmap rendering
                Return
        End Select

        'Cache the hash last drawn value for re-draw validation
        _lastRenderHash = sCurrentHash
    End Sub

    ''' <summary>
    ''' Get current resolved text value (UI thread only).
    ''' </summary>
    Public Function GetResolvedText() As String
        ' Text-based elements resolve their current value from their rules/data sources
        Dim resolvedText As String = ""
        ' Unlike the draw paths, this does not touch myText. Resolution starts from an empty
        ' string, so a SystemDateTime element with no selection returns "".
        Select Case myGFXObjTyp
            Case ObjTypes.TextObj, ObjTypes.RTD1, ObjTypes.StatCrewObj, ObjTypes.WebVariable, _
                 ObjTypes.SystemDateTime, ObjTypes.RTD2, ObjTypes.StatCrewObj2, ObjTypes.RTD3, ObjTypes.RTD4
                myGFXObjTyp_ReturnTextValue(myGFXObjTyp, resolvedText)
                If resolvedText Is Nothing Then resolvedText = ""
        End Select
        Return resolvedText
    End Function

    ''' <summary>
    ''' Check if element is visible based on rules (UI thread only).
    ''' </summary>
    Public Function CheckRulesVisible(ByVal uc_playerCntrl_Calling As Boolean) As Boolean
        If _myVisible = False Then Return False

        Dim RA As clsGfxRules.ResultActions = clsGfxRules.ResultActions.NONE
        ' Passing False for bShowRuleResult means design view always reports visible; only the
        ' player control evaluates the rule.
        GetRuleResult(RA, uc_playerCntrl_Calling, False)
        Return (RA <> clsGfxRules.ResultActions.HIDE)
    End Function

    ''' <summary>
    ''' Fast check if element needs re-rendering based on cached hash.
    ''' </summary>
    Public Function NeedsRender(ByVal resolvedText As String) As Boolean
        ' Read-only check: it neither renders nor stores the hash.
        Dim currentHash As String = BuildRenderHash(resolvedText)
        Return _elementBitmap Is Nothing OrElse Not String.Equals(currentHash, _lastRenderHash, StringComparison.Ordinal)
    End Function

    ''' <summary>
    ''' Gets the currently cached element bitmap (no re-rendering or rule checking).
    ''' </summary>
    Public ReadOnly Property CachedElementBitmap As Bitmap
        Get
            Return _elementBitmap
        End Get
    End Property

    ''' <summary>
    ''' Update cached bitmap location.
    ''' </summary>
    Public Sub UpdateBitmapLocation(ByVal uc_playerCntrl_Calling As Boolean, ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer)
        UpdateElementBitmapLocation(uc_playerCntrl_Calling, OverlayLocationX, OverlayLocationY, myGFXObjTyp <> ObjTypes.ImageObj)
    End Sub

    ''' <summary>
    ''' Update the cached bitmap location based on current mode.
    ''' </summary>
    Private Sub UpdateElementBitmapLocation(ByVal uc_playerCntrl_Calling As Boolean, ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer, Optional ByVal usePadding As Boolean = True)
        ' Text bitmaps are placed one padding up and left so that the bitmap's inner rectangle
        ' lines up with myRectangle. Example: an element at (100,50) with padding 6 goes to
        ' (94,44). In the player the overlay origin is subtracted as well.
        Dim extraPadding As Integer = If(usePadding, _elementBitmapPadding, 0)
        If uc_playerCntrl_Calling Then
            _elementBitmapLocation = New Point(myRectangle.X - extraPadding - OverlayLocationX, myRectangle.Y - extraPadding - OverlayLocationY)
        Else
            _elementBitmapLocation = New Point(myRectangle.X - extraPadding, myRectangle.Y - extraPadding)
        End If
    End Sub

    '''<summary>
    ''' Build a render hash for cache validation.
    ''' Hash includes object type, location, size, and the type-specific visual properties.
    '''</summary>
    Private Function BuildRenderHash(ByVal resolvedText As String) As String
        ' The hash always starts with the type name, so it is never empty, and an empty
        ' _lastRenderHash therefore never matches.
        Dim oSB As New System.Text.StringBuilder
        'Include object type (GFX Layer Type) and location/sizing
        oSB.Append(myGFXObjTyp.ToString).Append("|")
        oSB.Append(myRectangle.X).Append("|")
        oSB.Append(myRectangle.Y).Append("|")
        oSB.Append(myRectangle.Width).Append("|")
        oSB.Append(myRectangle.Height).Append("|")
        'Include visibility state
        oSB.Append(_myVisible).Append("|")
        'Include object-type-specific properties
        Select Case myGFXObjTyp
            Case ObjTypes.TextObj, ObjTypes.RTD1, ObjTypes.StatCrewObj, ObjTypes.WebVariable, _
                 ObjTypes.SystemDateTime, ObjTypes.RTD2, ObjTypes.StatCrewObj2, ObjTypes.RTD3, ObjTypes.RTD4
                oSB.Append(If(resolvedText, "")).Append("|")
                If Not myFont Is Nothing Then
                    oSB.Append(myFont.Name).Append("|")
                    oSB.Append(myFont.Size).Append("|")
                    oSB.Append(CInt(myFont.Style)).Append("|")
                End If
                oSB.Append(myTextColor).Append("|")
                oSB.Append(myTextColor2).Append("|")
                oSB.Append(myStrokeColor).Append("|")
                oSB.Append(CInt(myTxtAlign)).Append("|")
                oSB.Append(myShowDropShadow).Append("|")
                oSB.Append(myUseAntiAlias).Append("|")
                oSB.Append(myWordWrap).Append("|")
            Case ObjTypes.ImageObj
                'Images are identified by their media path
                oSB.Append(If(myMediaPath, "")).Append("|")
            Case ObjTypes.StatCrew_Headshot_Home
                ' Uses the path cached by CacheUIValues, not the live control, so it can be built
                ' off the UI thread.
                oSB.Append(_cachedHeadshotPathHome).Append("|")
            Case ObjTypes.StatCrew_Headshot_Guest
                oSB.Append(_cachedHeadshotPathGuest).Append("|")
            Case ObjTypes.Animated_GIF
                'Use cached values to avoid UI thread access during background rendering
                If Not myGifAnimator Is Nothing Then
                    oSB.Append(myGifAnimator.NumberOfFrames).Append("|")
                Else
                    oSB.Append("0|")
                End If
                If Not _myRule Is Nothing Then
                    ' The operator and the cached A and B values stand in for the live rule data,
                    ' so CacheUIValues must run before the hash reflects a new frame number.
                    If Not _myRule.Param_Operator Is Nothing Then oSB.Append(_myRule.Param_Operator).Append("|")
                End If
                oSB.Append(_cachedAnimGifParamA).Append("|")
                oSB.Append(_cachedAnimGifParamB).Append("|")
                oSB.Append(If(myMediaPath, "")).Append("|")
        End Select

        Return oSB.ToString
    End Function

    ''' <summary>
    ''' Gets the element bitmap's location offset for drawing (includes padding for proper clip rendering).
    ''' </summary>
    Public ReadOnly Property ElementBitmapLocation As Point
        Get
            Return _elementBitmapLocation
        End Get
    End Property

    ''' <summary>
    ''' Invalidates the cached render hash so that the next call re-renders the bitmap.
    ''' </summary>
    Public Sub InvalidateElementBitmap()
        ' The bitmap is kept and only the hash is cleared. Because BuildRenderHash never returns
        ' an empty string, the next check re-renders.
        _lastRenderHash = ""
    End Sub


    ''' <summary>
    ''' Disposes the cached element bitmap to free memory.
    ''' Should be called when element is removed or reloaded.
    ''' </summary>
    Public Sub DisposeElementBitmap()
        If Not _elementBitmap Is Nothing Then
            ' For an image element this is the same object as ScaledBMP, so the image cache is
            ' disposed along with it.
            _elementBitmap.Dispose()
            _elementBitmap = Nothing
        End If
        _lastRenderHash = ""
    End Sub

    ''' <summary>
    ''' Render a pre-composed bitmap containing the text with padding for edge clipping.
    ''' </summary>
    Private Sub RenderTextToElementBitmap(ByVal textToRender As String)
        'Dispose existing bitmap FIRST to free memory immediately
        If Not _elementBitmap Is Nothing AndAlso Not _elementBitmap Is ScaledBMP Then
            ' For image elements _elementBitmap and ScaledBMP are the same object, so the old
            ' bitmap is disposed only when it is a separate text bitmap. Disposing the shared one
            ' would destroy the image cache as well.
            _elementBitmap.Dispose()
            _elementBitmap = Nothing
        End If

        'Size bitmap larger than element rectangle to account for text stroke overflow
        Dim bitmapWidth As Integer = myRectangle.Width + (_elementBitmapPadding * 2)
        ' Example: a 200x50 element gives a 212x62 bitmap with the element rectangle starting at
        ' (6,6). A non-positive size leaves _elementBitmap Nothing, so GetRenderedBitmap returns
        ' Nothing for this element.
        Dim bitmapHeight As Integer = myRectangle.Height + (_elementBitmapPadding * 2)

        'Create bitmap with padding to accommodate stroke and rendering overhead
        If bitmapWidth > 0 AndAlso bitmapHeight > 0 Then
            Try
                _elementBitmap = New Bitmap(bitmapWidth, bitmapHeight, PixelFormat.Format32bppArgb)
            Catch ex As Exception
                _elementBitmap = Nothing
                Exit Sub
            End Try

            Using gfx As Graphics = Graphics.FromImage(_elementBitmap)
                ' Cleared to transparent so only the text pixels cover the layers beneath when the
                ' bitmap is composited.
                gfx.Clear(Color.Transparent)  'Transparent background
                gfx.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                gfx.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
                gfx.CompositingMode = CompositingMode.SourceOver
                gfx.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed

                If IsRTDType(myGFXObjTyp) = True Then
                    'RTD: Use anti-aliasing if enabled, otherwise disable for speed
                    If myUseAntiAlias = True Then
                        gfx.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                        gfx.TextRenderingHint = TextRenderingHint.AntiAliasGridFit
                    Else
                        gfx.SmoothingMode = Drawing2D.SmoothingMode.None
                        gfx.TextRenderingHint = TextRenderingHint.SystemDefault
                    End If

                    'RTD text: ultrafast method
                    RenderTextContent_ULTRAFAST_V2(gfx, textToRender, _elementBitmapPadding, _elementBitmapPadding)
                Else
                    'Other text elements check the anti-alias property
                    If myUseAntiAlias = True Then
                        gfx.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                        gfx.TextRenderingHint = TextRenderingHint.AntiAlias
                    Else
                        gfx.SmoothingMode = Drawing2D.SmoothingMode.None
                        gfx.TextRenderingHint = TextRenderingHint.SystemDefault
                    End If

                    ' Non-RTD text gets drop shadow, gradient and stroke; RTD text above gets
                    ' solid colour only.
                    RenderTextContent(gfx, textToRender, _elementBitmapPadding, _elementBitmapPadding)
                End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Core rendering routine for text content: drop shadow, gradient fill and stroke.
    ''' Calculates optimal font size directly when word wrap is off.
    ''' </summary>
    Private Sub RenderTextContent(ByRef gfx As Graphics, ByVal textToRender As String, ByVal offsetX As Integer, ByVal offsetY As Integer)
        If String.IsNullOrEmpty(textToRender) Then Exit Sub

        Dim iTransparency As Int32 = 125

        'Create local StringFormat (don't use static cache with offset coordinates)
        Using SF As StringFormat = DirectCast(StringFormat.GenericTypographic.Clone(), StringFormat)
            ' A local StringFormat keeps this renderer, which can run on a background thread, away
            ' from the Shared _cachedFormat that the on-canvas draw methods keep changing.
            SF.Alignment = myTxtAlign

            Dim myColor1 As Color = Color.FromArgb(myTextColor)
            Dim mySolidColor1 As New SolidBrush(myColor1)

            Dim myColor2 As Color
            If myTextColor2 <> Nothing Then
                myColor2 = Color.FromArgb(myTextColor2)
            Else
                myColor2 = Color.FromArgb(myTextColor)
            End If

            'Create drop shadow and stroke colors
            Dim myTransparent As Color = Color.FromArgb(iTransparency, 0, 0, 0)
            Dim myAlphaBlackBrush As New SolidBrush(myTransparent)
            Dim myStrokeC As Color = Color.FromArgb(myStrokeColor)
            Dim myStrokePen As New Pen(myStrokeC)

            'Calculate optimal font size BEFORE creating path
            Dim fontSz As Single = myFont.Size
            If Not myWordWrap Then
                ' With word wrap off the size is shrunk to fit the rectangle. The cached lookup
                ' avoids a binary search of MeasureString calls on every render.
                fontSz = GetCachedOptimalFontSize(textToRender, myFont, myRectangle, gfx)
            End If

            ' The drop shadow uses the padded origin, and the primary text is shifted 3 pixels up
            ' and left of it, as in GoDraw_Text. With padding 6 the shadow starts at (6,6) and the
            ' text at (3,3).
            Dim offsetRect As New Rectangle(offsetX, offsetY, myRectangle.Width, myRectangle.Height)

            'Draw drop shadow FIRST (before primary text)
            If myShowDropShadow = True Then
                Using shadowPath As New System.Drawing.Drawing2D.GraphicsPath
                    shadowPath.AddString(textToRender, myFont.FontFamily, myFont.Style, fontSz, offsetRect, SF)
                    gfx.FillPath(myAlphaBlackBrush, shadowPath)
                End Using
            End If

            'Draw primary text AFTER drop shadow
            Using pthPrimaryText As New System.Drawing.Drawing2D.GraphicsPath
                Dim offsetTextRect As New Rectangle((offsetX - 3), (offsetY - 3), myRectangle.Width, myRectangle.Height)
                pthPrimaryText.AddString(textToRender, myFont.FontFamily, myFont.Style, fontSz, offsetTextRect, SF)

                'Draw with gradient
                Using myGradientBrush As New Drawing2D.LinearGradientBrush(New Rectangle(offsetX, offsetY, myRectangle.Width, myRectangle.Height), myColor1, myColor2, 90.0F)
                    Try
                        gfx.FillPath(myGradientBrush, pthPrimaryText)
                        gfx.DrawPath(myStrokePen, pthPrimaryText)
                    Catch ex As Exception
                    End Try
                End Using
            End Using

            'Cleanup
            mySolidColor1.Dispose()
            myAlphaBlackBrush.Dispose()
            myStrokePen.Dispose()
        End Using
    End Sub

    ''' <summary>
    ''' ULTRAFAST: Solid-color text rendering into the bitmap cache through a GraphicsPath.
    ''' No drop shadow, no stroke, no gradient.
    ''' </summary>
    Private Sub RenderTextContent_ULTRAFAST(ByRef gfx As Graphics, ByVal textToRender As String, ByVal offsetX As Integer, ByVal offsetY As Integer)

        If String.IsNullOrEmpty(textToRender) Then Exit Sub

        'Create local StringFormat optimized for ultrafast rendering
        Using SF As StringFormat = DirectCast(StringFormat.GenericTypographic.Clone(), StringFormat)
            SF.Alignment = myTxtAlign
            SF.LineAlignment = StringAlignment.Near
            SF.FormatFlags = StringFormatFlags.NoClip

            Dim myColor1 As Color = Color.FromArgb(myTextColor)
            Dim mySolidColor1 As New SolidBrush(myColor1)

            Dim fontSz As Single = myFont.Size


            Dim rtdBounds As New Rectangle(offsetX - 3, offsetY - 3, myRectangle.Width, myRectangle.Height)
            Dim prevSmoothing2 As Object = gfx.SmoothingMode
            gfx.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Using strPath As New System.Drawing.Drawing2D.GraphicsPath()
                strPath.AddString(textToRender, myFont.FontFamily, myFont.Style, fontSz, rtdBounds, SF)
                gfx.FillPath(mySolidColor1, strPath)
            End Using
            gfx.SmoothingMode = CType(prevSmoothing2, Drawing2D.SmoothingMode)
            mySolidColor1.Dispose()

        End Using
    End Sub

    ''' <summary>
    ''' ULTRAFAST_V2: Optimized text rendering into the bitmap cache with DrawString.
    ''' Solid text - NO drop shadow, NO stroke.
    ''' Creates its own font and brush, no shared object caching.
    ''' </summary>
    Private Sub RenderTextContent_ULTRAFAST_V2(ByRef gfx As Graphics, ByVal textToRender As String, ByVal offsetX As Integer, ByVal offsetY As Integer)

        If String.IsNullOrEmpty(textToRender) Then Exit Sub

        'Create local StringFormat for this bitmap context
        Using SF As StringFormat = DirectCast(StringFormat.GenericTypographic.Clone(), StringFormat)
            SF.Alignment = myTxtAlign
            SF.LineAlignment = StringAlignment.Near
            SF.FormatFlags = StringFormatFlags.NoClip

            ' Pixel font created locally (no cache)
            Using myFontPixels As New Font(myFont.FontFamily, myFont.Size, myFont.Style, GraphicsUnit.Pixel)

                'Create new brush from the text color
                Using textBrush As New SolidBrush(Color.FromArgb(myTextColor))

                    ' Offset by -3 like the other renderers, so with padding 6 the text starts at
                    ' (3,3) inside the bitmap.
                    Dim rtdBounds As New RectangleF(offsetX - 3, offsetY - 3, myRectangle.Width, myRectangle.Height)

                    'Draw text with TextRenderingHint for sharp rendering
                    If myUseAntiAlias = True Then
                        gfx.TextRenderingHint = TextRenderingHint.AntiAliasGridFit
                    Else
                        gfx.TextRenderingHint = TextRenderingHint.SingleBitPerPixelGridFit
                    End If
                    gfx.DrawString(textToRender, myFontPixels, textBrush, rtdBounds, SF)
                End Using
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Calculate optimal font size that fits text within the given rectangle.
    ''' Binary search requires only a few iterations.
    ''' </summary>
    Private Function GetOptimalFontSize(ByVal textToFit As String, ByVal baseFont As Font, ByVal targetRectangle As Rectangle, ByVal measureGraphics As Graphics) As Single
        Dim minFontSize As Single = 4 'The smallest font size that we will consider.
        Dim maxFontSize As Single = baseFont.Size 'The largest font size that we will consider.

        'Declare a variable to hold the current 'best' font size, starting from the minimum size.
        Dim bestFontSize As Single = minFontSize

        'Make the largest font we will consider the currently selected font.
        Dim textSize As SizeF
        Using fontToTest As New Font(baseFont.Name, maxFontSize, baseFont.Style)
            ' Measuring with the rectangle width as layout width lets the text wrap, so fitting is
            ' judged on the wrapped height as well as the width.
            textSize = measureGraphics.MeasureString(textToFit, fontToTest, targetRectangle.Width)
            'Does the string fit into the width and height of our target rectangle?
            If textSize.Width <= targetRectangle.Width AndAlso textSize.Height <= targetRectangle.Height Then
                ' When the base size already fits it is returned at once. Text is only ever
                ' shrunk, never enlarged to fill the rectangle.
                Return maxFontSize 'We already know it fits into the rectangle so just exit the function and return it.
            End If
        End Using

        'Binary search: Loop until the gap between minFontSize and maxFontSize is reasonably small.
        While maxFontSize - minFontSize > 0.5F

            'Make a new font with a size that is halfway between our min and max values and test it against the rectangle.
            Dim fontSizeToTest As Single = (minFontSize + maxFontSize) / 2.0F

            ' Each pass halves the range, and the search stops once the range is 0.5 or less.
            ' Example: base size 40 with text that fits up to 25 tests 22, 31, 26.5, 24.25, 25.38,
            ' 24.81 and 25.09, then returns 24.81.
            Using fontToTest2 As New Font(baseFont.Name, fontSizeToTest, baseFont.Style)
                textSize = measureGraphics.MeasureString(textToFit, fontToTest2, targetRectangle.Width)

                'Does the string fit into the width and height of our target rectangle?
                If textSize.Width <= targetRectangle.Width AndAlso textSize.Height <= targetRectangle.Height Then
                    bestFontSize = fontSizeToTest 'Yes it was so let's keep a record of it for later.
                    minFontSize = fontSizeToTest 'And then try a larger font by setting the min value to the current value and starting again.
                Else
                    maxFontSize = fontSizeToTest 'Nope it was too big so let's try a smaller font on the next pass.
                End If
            End Using
        End While

        'Return the best size found, but never below the minimum.
        Return Math.Max(bestFontSize, 4)
    End Function

    ''' <summary>
    ''' Cached version of GetOptimalFontSize to avoid repeated MeasureString calls during bitmap rendering.
    ''' </summary>
    Private Function GetCachedOptimalFontSize(ByVal textToFit As String, ByVal baseFont As Font, ByVal targetRectangle As Rectangle, ByVal measureGraphics As Graphics) As Single
        'Create a cache key from the text and rectangle size
        Dim cacheKey As String = textToFit & "|" & baseFont.Name & "|" & baseFont.Size.ToString & "|" & baseFont.Style.ToString & "|" & targetRectangle.Width.ToString & "|" & targetRectangle.Height.ToString

        'If cached and key matches, return cached value (avoids MeasureString call)
        If String.Equals(_cachedFontSizeHash, cacheKey, StringComparison.Ordinal) AndAlso _cachedOptimalFontSize > 0 Then
            ' Only one entry is kept, so an element whose text alternates between two values
            ' recomputes on every change. The > 0 test keeps the initial 0 from ever being
            ' returned.
            Return _cachedOptimalFontSize
        End If

        'Otherwise calculate and cache
        _cachedOptimalFontSize = GetOptimalFontSize(textToFit, baseFont, targetRectangle, measureGraphics)
        _cachedFontSizeHash = cacheKey
        Return _cachedOptimalFontSize
    End Function

#End Region

End Class
