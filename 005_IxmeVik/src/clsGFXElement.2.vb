' Describes one overlay graphic element and draws it onto a Graphics supplied by the caller. The
' element's type, geometry, font, colours, media path and data-source settings are held as
' serializable properties. GraphicObj_GoDraw is the entry point: GetRuleResult asks the
' clsGfxRules instance in Rule whether to show or hide, an optional zoom is applied to the
' Graphics, and the element type picks a drawing routine. Text-like types first resolve their live
' text from the form's data controls, a web variable or the clock, then measure it and paint it as
' a gradient-filled path. Image-like types resolve or substitute myMediaPath, then draw either a
' cached ScaledBMP sized to myRectangle or a freshly loaded copy of the file. Several drawing
' routines write back into myRectangle, myLocation, myMediaPath and myText, so one draw call can
' change what the next one does.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports IxmeVik.clsGfxRules
Imports System.IO


<Serializable()> Public Class clsGFXElement

    ' ITEM UNIVERSAL...
    Private _myRule As New clsGfxRules                                              'Holds rules for a graphic...
    ''' <summary>
    ''' Rule is consulted in several places: GetRuleResult for show or hide,
    ''' myGFXObjTyp_ReturnTextValue for a CALC_ text override, myGFXObjTyp_Image_ReturnPath for an
    ''' IS_AN_IMAGE_FILE lookup and GraphicObj_GoDraw_APNG for SHOW_FRAME_NUMBER. Assigning a new
    ''' instance switches all of these at once. The setter does no Nothing check, so a Nothing rule
    ''' makes those reads of _myRule throw.
    ''' </summary>
    Public Property Rule() As clsGfxRules
        Get
            Return _myRule
        End Get

        Set(ByVal value As clsGfxRules)
            _myRule = value
        End Set
    End Property
    ' GFX PROPERTIES ----------------------------------------
    ' TextOBJ...
    Private mySystemDateTimeFormats() As String = {"System.ShortTime", "System.LongTime", "System.ShortDate", "System.LongDate"}
    ''' <summary>
    ''' The four entries are listed in the same order as cases 0 to 3, which
    ''' myGFXObjTyp_ReturnTextValue handles for SystemDateTimeSelection. An index into this array
    ''' can therefore be stored directly as that selection.
    ''' </summary>
    Public ReadOnly Property SystemDateTimeFormats() As String()
        Get
            Return Me.mySystemDateTimeFormats
        End Get
    End Property
    Private myParentCanvas As Rectangle
    ''' <summary>
    ''' In this class the canvas width is read only when drawing the bounding-rectangle handles. A
    ''' width above 2000 doubles the handle size from 10 to 20 pixels.
    ''' </summary>
    Public Property ParentCanvasRectangle() As Rectangle
        Get
            Return Me.myParentCanvas
        End Get
        Set(ByVal value As Rectangle)
            Me.myParentCanvas = value
        End Set
    End Property
    ''' <summary>
    ''' The members take the values 0, 1 and 2. GraphicObj_GoDraw_Text assigns them straight to
    ''' StringFormat.Alignment, where those numbers are Near, Center and Far, so reordering or
    ''' renumbering the members changes how text is aligned.
    ''' </summary>
    Public Enum Alignment
        AlignLeft
        AlignCenter
        AignRight
    End Enum
    Private myTxtAlign As Alignment
    ''' <summary>
    ''' The stored value is only handed to the StringFormat built for each text draw; it has no
    ''' effect on image types.
    ''' </summary>
    Public Property TextAlignment() As Alignment
        Get
            Return Me.myTxtAlign
        End Get
        Set(ByVal value As Alignment)
            Me.myTxtAlign = value
        End Set
    End Property
    Private myShowDropShadow As Boolean
    ''' <summary>
    ''' When set, GraphicObj_GoDraw_Text adds a translucent black copy of the text behind the
    ''' coloured text.
    ''' </summary>
    Public Property ShowDropShadow() As Boolean
        Get
            Return Me.myShowDropShadow
        End Get
        Set(ByVal value As Boolean)
            Me.myShowDropShadow = value
        End Set
    End Property
    Private myUseAntiAlias As Boolean = True
    ''' <summary>
    ''' Chooses between SmoothingMode.AntiAlias and SmoothingMode.None on the caller's Graphics
    ''' before the text path is filled. The mode is left set on refGFX after the draw returns.
    ''' </summary>
    Public Property ShowAntiAlias() As Boolean
        Get
            Return myUseAntiAlias
        End Get
        Set(ByVal value As Boolean)
            myUseAntiAlias = value
        End Set
    End Property
    Private myWordWrap As Boolean = True
    ''' <summary>
    ''' When this is False, GraphicObj_GoDraw_Text shrinks the font in 2-point steps until the
    ''' single-line width fits myRectangle. When True, the font keeps its size and
    ''' GraphicsPath.AddString lays the text out inside the rectangle.
    ''' </summary>
    Public Property UseWordWrap() As Boolean
        Get
            Return myWordWrap
        End Get
        Set(ByVal value As Boolean)
            myWordWrap = value
        End Set
    End Property
    Private myDrawBoundingRec As Boolean
    ''' <summary>
    ''' GraphicObj_GoDraw_AlignmentPoints draws this as a dashed outline with six resize handles,
    ''' and only when the caller is not the player control.
    ''' </summary>
    Public Property DrawBoundingRectangle() As Boolean
        Get
            Return myDrawBoundingRec
        End Get
        Set(ByVal value As Boolean)
            myDrawBoundingRec = value
        End Set
    End Property
    Private myForceUpperCase As Boolean = False
    ''' <summary>
    ''' Applied last in myGFXObjTyp_ReturnTextValue, after the rule override and the &lt;br&gt;
    ''' replacement. Upper-casing therefore also reaches rule-computed text, and it is written back
    ''' into GraphicObjText.
    ''' </summary>
    Public Property ForceUpperCase() As Boolean
        Get
            Return myForceUpperCase
        End Get
        Set(ByVal value As Boolean)
            myForceUpperCase = value
        End Set
    End Property
    Private myName As String = ""
    ''' <summary>
    ''' A free-text label for the element; drawing decisions in this class are taken from
    ''' GraphicObjType, not from this name.
    ''' </summary>
    Public Property GraphicObjName() As String                                      'Used for "TextObj", "MovieObj", "ImageObj", "RTD1", and "StatCrabObj"....
        Get
            Return Me.myName
        End Get
        Set(ByVal value As String)
            Me.myName = value
        End Set
    End Property
    Private myParentSize As Size
    ''' <summary>
    ''' LiveWindow and BG_VideoLayer elements whose rectangle has zero height are drawn at this size
    ''' from the top-left of the target, and then adopt it as their rectangle size.
    ''' </summary>
    Public Property GraphicObjParentSize() As Size                                  ' Used to hold the size of the video window
        Get
            Return Me.myParentSize
        End Get
        Set(ByVal value As Size)
            Me.myParentSize = value
        End Set
    End Property
    ''' <summary>
    ''' Numbering starts at 1, so the members run from TextObj = 1 up to StatCrewObj2 = 18, with
    ''' DynamicObj set apart at 100. These numbers are what gets stored, so inserting a member in
    ''' the middle renumbers every member after it.
    ''' </summary>
    Public Enum ObjTypes
        TextObj = 1
        ImageObj
        MovieObj
        RTD1
        StatCrewObj
        AudioClip
        PNG_Sequence
        WebVariable
        DynamicImg
        LiveWindow
        PieChart
        StatCrew_Headshot_Home
        StatCrew_Headshot_Guest
        SystemDateTime
        RTD2
        BG_VideoLayer
        Animated_GIF
        StatCrewObj2
        DynamicObj = 100                                                            '*** NOT INCLUDED IN SLIDE RECONSTRUCTION (UI REFERENCE ONLY)
    End Enum
    Private myGFXObjTyp As ObjTypes
    ''' <summary>
    ''' A freshly constructed element holds 0, which matches no member. GraphicObj_GoDraw therefore
    ''' draws nothing for it except the editor alignment marks until a type is set.
    ''' </summary>
    Public Property GraphicObjType() As ObjTypes                                    'Used for "TextObj", "MovieObj", "ImageObj", "RTD1", and "StatCrabObj"....
        Get
            Return Me.myGFXObjTyp
        End Get
        Set(ByVal value As ObjTypes)
            ' DynamicObj is never stored: assigning 100 stores RTD1 (4) instead, so reading the
            ' property back after setting DynamicObj returns RTD1.
            If value = ObjTypes.DynamicObj Then value = ObjTypes.RTD1               '*** UI REFERENCE ONLY...
            Me.myGFXObjTyp = value
        End Set
    End Property

    Private bLiveSupported As Boolean = False
    ''' <summary>
    ''' When False, GraphicObj_GoDraw_LiveWindow draws nothing at all. When True, a missing media
    ''' file is replaced by ColorBars_Camera1.png from the application's start-up folder.
    ''' </summary>
    Public Property SupportsLiveVideo() As Boolean                                  ' Determines if when not runnung the live video, on the UI, if the original video link should be used instead
        Get
            Return bLiveSupported
        End Get
        Set(ByVal value As Boolean)
            bLiveSupported = value
        End Set
    End Property
    Private bBGResizeSupported As Boolean = False
    Public Property SupportsBGVideoResize() As Boolean                              ' Determines if the BGVideo thats used as a source needs to be resized by it's parent
        Get
            Return bBGResizeSupported
        End Get
        Set(ByVal value As Boolean)
            bBGResizeSupported = value
        End Set
    End Property
    ' TextOBJ, RTD1
    <Serializable()> Public Class clsFont
        ''' <summary>
        ''' clsFont is a plain serializable carrier of family name, size and style that can be
        ''' stored with the element, unlike System.Drawing.Font. GraphicObjFont turns it back into
        ''' myFont. Its defaults match the initial myFont.
        ''' </summary>
        Private sFN As String = "Times New Roman"
        Public Property FontFamilyName() As String
            Get
                Return Me.sFN
            End Get
            Set(ByVal value As String)
                sFN = value
            End Set
        End Property
        Private iFS As Single = 14.0
        ''' <summary>
        ''' The size is in points. GraphicObj_GoDraw_Text converts it to drawing units with the
        ''' Graphics DpiY only when word wrap is off.
        ''' </summary>
        Public Property FontSize() As Single
            Get
                Return Me.iFS
            End Get
            Set(ByVal value As Single)
                Me.iFS = value
            End Set
        End Property
        Private iFSty As Integer = 0
        ''' <summary>
        ''' Holds the numeric System.Drawing.FontStyle flags, so values combine by addition: 0 is
        ''' Regular, 1 Bold, 2 Italic, and 3 is Bold plus Italic.
        ''' </summary>
        Public Property FontStyle() As Integer                                      ' Font Style (Bold, Italic, Regular...(As Integer of System.Drawing.FontStyle))
            Get
                Return Me.iFSty
            End Get
            Set(ByVal value As Integer)
                Me.iFSty = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' The font actually used to measure and draw text. Being private, it is not part of XML
    ''' output; it is rebuilt from GraphicObjFont whenever that property is assigned.
    ''' </summary>
    Private myFont As New Font("Times New Roman", 14.0, FontStyle.Regular)
    Private myclsFont As clsFont
    ''' <summary>
    ''' Builds a new myFont from the carrier, but only when the family name is non-empty, the size
    ''' positive and the style not negative. A Nothing family name compares equal to an empty string
    ''' in Visual Basic, so it is rejected too. If the Font constructor throws, the exception is
    ''' swallowed and myFont keeps its previous value.
    ''' </summary>
    Private Sub UpdateMyFont(ByVal clsFnt As clsFont)
        If clsFnt.FontFamilyName <> "" And clsFnt.FontSize > 0.0 And clsFnt.FontStyle > -1 Then
            Try
                Dim MyFN As String = clsFnt.FontFamilyName
                Dim MyFS As Single = clsFnt.FontSize
                Dim MyFSty As FontStyle = clsFnt.FontStyle
                Me.myFont = New Font(MyFN, MyFS, MyFSty)
                MyFN = Nothing
                MyFS = Nothing
                MyFSty = Nothing
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' The first read builds a clsFont from the current myFont and keeps it, so later reads return
    ''' that same instance. Editing that instance's members does not rebuild myFont; only assigning
    ''' the property does.
    ''' </summary>
    Public Property GraphicObjFont() As clsFont
        Get
            If Me.myclsFont Is Nothing Then
                Me.myclsFont = New clsFont
                Me.myclsFont.FontFamilyName = Me.myFont.FontFamily.Name.ToString
                Me.myclsFont.FontSize = Me.myFont.Size
                Me.myclsFont.FontStyle = Me.myFont.Style
                Return Me.myclsFont
            Else
                Return Me.myclsFont
            End If
        End Get
        Set(ByVal value As clsFont)
            ' Assigning is how myFont changes: the stored carrier is passed to UpdateMyFont, which
            ' rebuilds the drawing font from it.
            Me.myclsFont = value
            UpdateMyFont(Me.myclsFont)
        End Set
    End Property
    Private myText As String = ""
    ''' <summary>
    ''' For TextObj this is the displayed text. For the data-driven types, whatever is stored here
    ''' is replaced on the next draw by the looked-up value.
    ''' </summary>
    Public Property GraphicObjText() As String                                      ' TextOBJ, RTD1, WebVariable
        Get
            Return Me.myText
        End Get
        Set(ByVal value As String)
            Me.myText = value
        End Set
    End Property
    Public Sub GraphicObj_Select()
    End Sub
    ' ImageOBJ
    Private myMediaPath As String = ""
    ''' <summary>
    ''' Besides the user's choice, drawing also rewrites this path. myGFXObjTyp_Image_ReturnPath can
    ''' point it at a file found by rule or in a Templates folder, and the LiveWindow and
    ''' BG_VideoLayer routines can point it at their placeholder images.
    ''' </summary>
    Public Property GraphicObjMediaPath() As String                                 ' ImageOBJ, AudioClip
        Get
            Return Me.myMediaPath
        End Get
        Set(ByVal value As String)
            Me.myMediaPath = value
        End Set
    End Property
    ' TextOBJ, MovieOBJ, ImageOBJ, LiveWindow, RTD1, StatCrewObj
    Private myLocation As Point
    Private myRectangle As Rectangle
    ''' <summary>
    ''' Setting the location also moves myRectangle to the same point while keeping its size. The
    ''' reverse does not hold: setting GraphicObjRectangle leaves myLocation as it was.
    ''' </summary>
    Public Property GraphicObjLocation() As Point                                   '*** **** ****
        Get
            Return Me.myLocation
        End Get
        Set(ByVal value As Point)
            Me.myLocation = value
            Me.myRectangle.Location = value
        End Set
    End Property
    ''' <summary>
    ''' All drawing positions and sizes come from this rectangle, not from GraphicObjLocation. For
    ''' image-like types a zero height has a special meaning: the element is drawn at a natural
    ''' size, which is then stored back here.
    ''' </summary>
    Public Property GraphicObjRectangle() As Rectangle                              ' TextOBJ, MovieOBJ, ImageOBJ, LiveWindow, StatCrewObj
        Get
            Return Me.myRectangle
        End Get
        Set(ByVal value As Rectangle)
            Me.myRectangle = value
        End Set
    End Property
    ' TextOBJ
    Private myTextColor As Integer
    Private myTextColor2 As Integer
    Private myStrokeColor As Integer
    ''' <summary>
    ''' Colours are stored as 32-bit ARGB integers and turned into colours with Color.FromArgb. The
    ''' default 0 is fully transparent black.
    ''' </summary>
    Public Property GraphicObjTextColor() As Integer                                ' Source Color...
        Get
            Return Me.myTextColor
        End Get
        Set(ByVal value As Integer)
            Me.myTextColor = value
        End Set
    End Property
    ''' <summary>
    ''' The second end of the vertical gradient used to fill the text. A value of 0 means no
    ''' gradient: GraphicObj_GoDraw_Text then uses GraphicObjTextColor for both ends, so 0 cannot
    ''' select fully transparent black here.
    ''' </summary>
    Public Property GraphicObjTextColor2() As Integer                               ' Gradient effect Color...
        Get
            Return Me.myTextColor2
        End Get
        Set(ByVal value As Integer)
            Me.myTextColor2 = value
        End Set
    End Property
    ''' <summary>
    ''' Colour of the pen that outlines the text path; with the default 0 the outline is transparent
    ''' and so not visible.
    ''' </summary>
    Public Property GraphicObjTextStrokeColor() As Integer                          ' Text outline...
        Get
            Return Me.myStrokeColor
        End Get
        Set(ByVal value As Integer)
            Me.myStrokeColor = value
        End Set
    End Property
    ' RTD1, StatCrewObj, WebVariable
    Private myDyn_Desc As String                                                    ' Dynamic Source Description...
    Public Property DynamicSRCDesc() As String
        Get
            Return Me.myDyn_Desc
        End Get
        Set(ByVal value As String)
            Me.myDyn_Desc = value
        End Set
    End Property
    Private myDyn_DF As Integer                                                     ' Dynamic Source Data Field...
    ''' <summary>
    ''' Zero-based index into the field array of the chosen data source: UcStatCrew1 or UcStatCrew2
    ''' values, or UcExternalData1 or UcExternalData2 console fields. An index at or beyond the
    ''' array length yields empty text rather than an error.
    ''' </summary>
    Public Property DynamicSRCDataField() As Integer
        Get
            Return Me.myDyn_DF
        End Get
        Set(ByVal value As Integer)
            Me.myDyn_DF = value
        End Set
    End Property
    Private myDyn_DA As Integer                                                     ' Dynamic Source Data Attribute...
    Public Property DynamicSRCAttrib() As Integer
        Get
            Return Me.myDyn_DA
        End Get
        Set(ByVal value As Integer)
            Me.myDyn_DA = value
        End Set
    End Property
    Public sStatCrewPlayerNumber As String = ""
    ''' <summary>
    ''' Marked XmlIgnore, so FileInfo objects are never written into the element's XML.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> Public PNGs() As System.IO.FileInfo
    Private myPNGDir As String
    ''' <summary>
    ''' The setter accepts a value only when BuildPNGArray confirms that the folder of the given
    ''' path holds at least one .png file; otherwise the old value is kept without any signal. The
    ''' stored string is the path exactly as passed, which may be a sample file inside the folder
    ''' rather than the folder itself.
    ''' </summary>
    Public Property PNG_Sequence_Directory() As String                             ' PNG_Sequence
        Get
            Return Me.myPNGDir
        End Get
        Set(ByVal value As String)
            If BuildPNGArray(value) Then Me.myPNGDir = value
        End Set
    End Property
    ''' <summary>
    ''' Takes any path inside the wanted folder, builds a FileInfo for it and lists *.png in its
    ''' parent directory. An empty string returns False at once. An invalid path, a missing
    ''' directory or an empty listing also return False, because FileInfo and GetFiles failures are
    ''' caught and turned into Nothing.
    ''' </summary>
    Private Function BuildPNGArray(ByVal SamplePNGPath As String) As Boolean
        If SamplePNGPath = "" Then Return False
        Dim FI As System.IO.FileInfo = Nothing
        Try
            FI = New System.IO.FileInfo(SamplePNGPath)
        Catch ex As Exception
            FI = Nothing
        End Try
        If FI Is Nothing Then Return False
        Dim sMyFiles() As System.IO.FileInfo = Nothing
        Try
            ' FI.Directory is the parent of the given path. A folder path written without a
            ' trailing separator therefore lists that folder's parent; with a trailing separator
            ' it lists the folder itself.
            sMyFiles = FI.Directory.GetFiles("*.png")
        Catch ex As Exception
            sMyFiles = Nothing
        End Try
        If sMyFiles Is Nothing Then Return False
        If sMyFiles.Length <= 0 Then Return False
        Return True
    End Function
    Public Property PNG_Loop() As Boolean                                           ' PNG_Sequence
        Get
            Return Me.myPNGLoop
        End Get
        Set(ByVal value As Boolean)
            Me.myPNGLoop = value
        End Set
    End Property
    Private PNG_Pointer As Integer
    Private myPNGLoop As Boolean
    Private myWebVBLNumber As Integer = -1
    ''' <summary>
    ''' -1 means no variable is chosen. The text lookup passes this number to classVBL.GetVBL and
    ''' shows empty text when that returns Nothing.
    ''' </summary>
    Public Property WebVariableNumber() As Integer                                  ' WebVariable
        Get
            Return Me.myWebVBLNumber
        End Get
        Set(ByVal value As Integer)
            Me.myWebVBLNumber = value
        End Set
    End Property
    Private mySystemDateTimeSelection As Integer = -1
    ''' <summary>
    ''' Values 0 to 3 select the current culture's short time, long time, short date and long date
    ''' patterns. -1 or any other value leaves the element's text as it was on each draw.
    ''' </summary>
    Public Property SystemDateTimeSelection() As Integer                            ' SystemDateTime
        Get
            Return Me.mySystemDateTimeSelection
        End Get
        Set(ByVal value As Integer)
            Me.mySystemDateTimeSelection = value
        End Set
    End Property
    Private myAudioClip As String
    Public Property AudioClip() As String                                           ' AudioClip
        Get
            Return Me.myAudioClip
        End Get
        Set(ByVal value As String)
            Me.myAudioClip = value
        End Set
    End Property
    ''' <summary>
    ''' Ten slots, indexes 0 to 9, created empty. PieChart has no case in GraphicObj_GoDraw, so
    ''' these slices are not drawn by this class.
    ''' </summary>
    Public PieSlice() As clsPieChart.Slice = New clsPieChart.Slice(9) {}
    Private myBaseTime As Long = -1
    ''' <summary>
    ''' Write-once: the setter stores a value only while the field still holds -1, so later
    ''' assignments are ignored. Assigning -1 itself leaves the field open for the next assignment.
    ''' </summary>
    Public Property BaseTimeTicks() As Long
        Get
            Return myBaseTime
        End Get
        Set(ByVal value As Long)
            If myBaseTime = -1 Then
                myBaseTime = value
            End If
        End Set
    End Property
    Private myTimeLineDelay_ticks As Long = 0
    ''' <summary>
    ''' The setter multiplies by 1,000,000 and the getter divides by the same factor, so 250 is
    ''' stored as 250,000,000 and read back as 250. The division yields a Double that is narrowed
    ''' back to Long on return.
    ''' </summary>
    Public Property TimeLine_AppearDelay_ms() As Long
        Get
            Return myTimeLineDelay_ticks / 1000000
        End Get
        Set(ByVal value As Long)
            myTimeLineDelay_ticks = value * 1000000
        End Set
    End Property
    Private myGifAnimator As New clsGifAnimator
    ''' <summary>
    ''' The animator's vertical film strip and its frame size are what GraphicObj_GoDraw_APNG cuts
    ''' frames from.
    ''' </summary>
    Public Property Gif_Animatior() As clsGifAnimator
        Get
            Return myGifAnimator
        End Get
        Set(ByVal value As clsGifAnimator)
            myGifAnimator = value
        End Set
    End Property
    ''' <summary>
    ''' Cache of the media image already stretched to myRectangle's size. It is rebuilt when the
    ''' rectangle size changes, and it is disposed and cleared whenever the resolved image path
    ''' changes so the next draw builds a new one. XmlIgnore keeps the bitmap out of XML output.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> Public ScaledBMP As Bitmap

    ''' <summary>
    ''' Fills ScaledBMP with the image file stretched to exactly iDesiredWidth by iDesiredHeight,
    ''' and returns True on success. Any previous ScaledBMP is disposed before the new one is made.
    ''' On several failure paths ScaledBMP is left holding a blank or partly drawn bitmap while
    ''' False is returned, which is why myGFXObjTyp_Image_DrawImage disposes and clears it after
    ''' every False.
    ''' </summary>
    Public Function CreateScaledBitmap(ByVal sImgSrc As String, ByVal iDesiredWidth As Integer, ByVal iDesiredHeight As Integer) As Boolean

        ' Rejects a Nothing path, and any width or height of 0 or less, before any bitmap is
        ' touched; an existing ScaledBMP survives these early returns.
        If sImgSrc IsNot Nothing And iDesiredWidth > 0 And iDesiredHeight > 0 Then
            ' A blank path, or one that does not exist, also returns False with the old ScaledBMP
            ' left in place.
            If sImgSrc.Trim <> "" And System.IO.File.Exists(sImgSrc) = True Then
                If Me.ScaledBMP IsNot Nothing Then Me.ScaledBMP.Dispose()    'To continue running a long live video, it helps if the Scaled BMP get's purged before you begin a new one, due to memory leakage issues.
                Try
                    ScaledBMP = New Bitmap(iDesiredWidth, iDesiredHeight, Imaging.PixelFormat.Format32bppArgb)
                Catch ex As Exception
                    ScaledBMP = Nothing
                End Try
                If ScaledBMP Is Nothing Then Return False

                Dim g As Graphics = Nothing
                Try
                    g = Graphics.FromImage(ScaledBMP)
                Catch ex As Exception
                    g = Nothing
                End Try
                If g Is Nothing Then Return False
                If g IsNot Nothing = True Then
                    ' These settings trade stretch quality for speed; InterpolationMode.Low picks
                    ' a cheap resampling filter.
                    g.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                    g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                    g.InterpolationMode = InterpolationMode.Low
                    g.CompositingMode = Drawing2D.CompositingMode.SourceOver
                    g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed
                    Dim bImg As Image = modGlobals.SafeImageFromFile(sImgSrc)
                    If bImg IsNot Nothing Then
                        ' rSource is passed to DrawImage as the destination, covering the whole
                        ' new bitmap, and rDestination as the source, covering the whole loaded
                        ' image. The complete picture is therefore stretched to the requested
                        ' size: 1920x1080 drawn into 640x360 shrinks to a third each way.
                        Dim rDestination As New Rectangle(0, 0, bImg.Width, bImg.Height)
                        Dim rSource As New Rectangle(0, 0, iDesiredWidth, iDesiredHeight)
                        Dim bProblem As Boolean = False
                        Try
                            g.DrawImage(bImg, rSource, rDestination, GraphicsUnit.Pixel)
                            g.Dispose()
                            g = Nothing

                            bImg.Dispose()
                            bImg = Nothing

                        Catch ex As Exception
                            bProblem = True
                        End Try
                        If bProblem = False Then
                            Return True 'Scaled Bitmap was built
                        Else
                            Return False
                        End If
                    Else
                        g.Dispose()
                        g = Nothing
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

    ' LiveWindow Dynamic Layout Resize / Reposition Event Handler
    Public Event ControlExternalScaler(ByVal LiveWindow As Rectangle)
    ''' <summary>
    ''' Fills myText, passed ByRef, with the current value for data-driven types. Only the block
    ''' matching myGFXObjTyp runs, and any other type such as TextObj keeps the text it came in
    ''' with. The steps after the type blocks apply to every type: a CALC_ rule replaces the text,
    ''' &lt;br&gt; becomes a line break, and ForceUpperCase upper-cases the result.
    ''' </summary>
    Private Sub myGFXObjTyp_ReturnTextValue(ByVal myGFXObjTyp As ObjTypes, ByRef myText As String)
        ' A missing field list gives the visible text Error, while an index that is out of range
        ' or fails gives empty text. For example, with DynamicSRCDataField 3 and a list whose
        ' Count is 3, the test 3 > 3 fails and the text becomes empty.
        If myGFXObjTyp = ObjTypes.StatCrewObj Then
            If frmUI.UcStatCrew1.StatCrew_Data_Field_Values Is Nothing Then          ' Nothing Yet...
                myText = "Error"
            ElseIf frmUI.UcStatCrew1.StatCrew_Data_Field_Values.Count > Me.DynamicSRCDataField Then
                Try
                    myText = frmUI.UcStatCrew1.StatCrew_Data_Field_Values(Me.DynamicSRCDataField).ToString
                Catch ex As Exception
                    myText = ""
                End Try

            Else                                                                     ' Data Field Does Not Exist (Array)
                myText = ""
            End If
        End If

        ' Same handling as the block above, but reading UcStatCrew2 for the second data source.
        If myGFXObjTyp = ObjTypes.StatCrewObj2 Then
            If frmUI.UcStatCrew2.StatCrew_Data_Field_Values Is Nothing Then          ' Nothing Yet...
                myText = "Error"
            ElseIf frmUI.UcStatCrew2.StatCrew_Data_Field_Values.Count > Me.DynamicSRCDataField Then
                Try
                    myText = frmUI.UcStatCrew2.StatCrew_Data_Field_Values(Me.DynamicSRCDataField).ToString
                Catch ex As Exception
                    myText = ""
                End Try

            Else                                                                     ' Data Field Does Not Exist (Array)
                myText = ""
            End If
        End If

        If myGFXObjTyp = ObjTypes.WebVariable Then
            Dim VBL As New clsWebVBLs.classVBL
            ' GetVBL is called on a throwaway instance, and its result replaces that instance; a
            ' Nothing result gives empty text.
            VBL = VBL.GetVBL(Me.myWebVBLNumber)
            If VBL Is Nothing = True Then
                myText = ""
            Else
                myText = VBL.VBLValue
            End If
            VBL = Nothing
        End If

        If myGFXObjTyp = ObjTypes.RTD1 Then
            ' RTD1 and RTD2 read an array of strings from UcExternalData1 and UcExternalData2.
            ' They use the same Error and empty-text rules as the UcStatCrew fields, and a Nothing
            ' entry inside the array also becomes empty text.
            If (frmUI.UcExternalData1.GetConsoleDataFields Is Nothing) Then          ' Nothing Yet...
                myText = "Error"
            ElseIf frmUI.UcExternalData1.GetConsoleDataFields.Length > Me.DynamicSRCDataField Then
                Try
                    myText = frmUI.UcExternalData1.GetConsoleDataFields(Me.DynamicSRCDataField)

                    If myText Is Nothing Then myText = ""
                Catch ex As Exception
                    myText = ""
                End Try

            Else                                                                     ' Data Field Does Not Exist (Array)
                myText = ""
            End If
        End If
        If myGFXObjTyp = ObjTypes.RTD2 Then
            If (frmUI.UcExternalData2.GetConsoleDataFields Is Nothing) Then          ' Nothing Yet...
                myText = "Error"
            ElseIf frmUI.UcExternalData2.GetConsoleDataFields.Length > Me.DynamicSRCDataField Then
                Try
                    myText = frmUI.UcExternalData2.GetConsoleDataFields(Me.DynamicSRCDataField)

                    If myText Is Nothing Then myText = ""
                Catch ex As Exception
                    myText = ""
                End Try

            Else                                                                     ' Data Field Does Not Exist (Array)
                myText = ""
            End If
        End If
        ' SYSTEM DATE/TIME...
        If myGFXObjTyp = ObjTypes.SystemDateTime Then
            ' Formats DateTime.Now on every draw with the current culture's patterns, so the text
            ' follows both the clock and the machine's regional settings.
            If Me.mySystemDateTimeSelection >= 0 Then
                Select Case mySystemDateTimeSelection
                    Case 0  ' SystemDateTimePatterns.ShortTimePattern
                        myText = DateTime.Now.ToString(System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern)
                        Exit Select
                    Case 1  ' SystemDateTimePatterns.LongTimePattern
                        myText = DateTime.Now.ToString(System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern)
                        Exit Select
                    Case 2  ' SystemDateTimePatterns.ShortDatePattern
                        myText = DateTime.Now.ToString(System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern)
                        Exit Select
                    Case 3  ' SystemDateTimePatterns.LongDatePattern
                        myText = DateTime.Now.ToString(System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongDatePattern)
                        Exit Select
                End Select
            End If
        End If

        ' Independent of the element type: when the rule's Param_Operator, trimmed and
        ' upper-cased, contains CALC_, the rule's own computed value replaces whatever the type
        ' lookup produced. The test is a substring match, so any operator text containing CALC_
        ' qualifies.
        If _myRule.Param_Operator IsNot Nothing AndAlso _
            _myRule.Param_Operator.Trim <> "" AndAlso _
            _myRule.Param_Operator.Trim.ToUpper.Contains("CALC_") Then
            myText = _myRule.ReturnTextValue
        End If

        ' Turns <br> markers into carriage-return line-feed pairs, so the text path is laid out on
        ' several lines.
        If myText.ToLower.Contains("<br>") Then myText = myText.Replace("<br>", vbNewLine)

        If myForceUpperCase = True Then myText = myText.ToUpper

        If myText Is Nothing Then myText = ""
    End Sub

    ''' <summary>
    ''' Resolves myMediaPath for an ImageObj before it is drawn. With an IS_AN_IMAGE_FILE rule, the
    ''' base name from ParamA is looked up as name.* in three folders in turn: the clip directory,
    ''' its Templates subfolder, then a cache folder under the user's local application data. The
    ''' search stops at the first hit. Afterwards, whatever the rule, a media path that does not
    ''' exist is retried by file name under MediaDir\Templates.
    ''' </summary>
    Private Sub myGFXObjTyp_Image_ReturnPath()
        If _myRule.Param_Operator IsNot Nothing AndAlso _
            _myRule.Param_Operator.Trim <> "" AndAlso _
            _myRule.Param_Operator.Trim.ToUpper = "IS_AN_IMAGE_FILE" Then

            Dim sFileName As String = ""
            ' ParamA must both report success and yield a non-blank name. Otherwise the search is
            ' skipped and only the Templates fallback at the end runs.
            If _myRule.ExtractDataObjValues_ParamA(sFileName) = True AndAlso _
                                                    sFileName IsNot Nothing AndAlso _
                                                    sFileName.Trim <> "" Then
                Dim ClipDir As String = modGlobals.glob_ProgramSettings.ClipDirectory
                Dim bFoundSomething As Boolean = False
                Dim sPath As String = ""
                ' An empty clip directory setting leaves the whole method here, so the MediaDir
                ' fallback at the end does not run on this path.
                If String.IsNullOrEmpty(ClipDir) Then Exit Sub
                If Not ClipDir.Trim.EndsWith("\") Then ClipDir &= "\"
                Dim sResultFiles() As String = Nothing
                Try
                    ' The pattern name.* matches any extension, so a base name of logo matches
                    ' logo.png as well as logo.txt.
                    sResultFiles = System.IO.Directory.GetFiles(ClipDir, sFileName & ".*")
                Catch ex As Exception
                    sResultFiles = Nothing
                End Try
                If sResultFiles IsNot Nothing Then
                    If sResultFiles.Length > 0 Then
                        ' Only the first file returned is examined. If its extension is not BMP,
                        ' PNG, JPG or APNG, the folder counts as a miss even when another match in
                        ' it is an image. The extension test ignores case through ToUpper.
                        If sResultFiles(0) IsNot Nothing AndAlso sResultFiles(0).Trim <> "" Then
                            If sResultFiles(0).Trim.ToUpper.EndsWith(".BMP") Or _
                               sResultFiles(0).Trim.ToUpper.EndsWith(".PNG") Or _
                               sResultFiles(0).Trim.ToUpper.EndsWith(".JPG") Or _
                               sResultFiles(0).Trim.ToUpper.EndsWith(".APNG") Then
                                bFoundSomething = True
                                sPath = sResultFiles(0)
                            End If
                        End If
                    End If
                End If
                ' Each fallback folder is searched only while nothing has been found yet. The
                ' Templates folder is a fixed subfolder of the clip directory.
                If bFoundSomething = False And sPath = "" Then
                    Dim sTemplateFiles() As String = Nothing
                    Try
                        sTemplateFiles = System.IO.Directory.GetFiles(ClipDir & "Templates", sFileName & ".*")
                    Catch ex As Exception
                        sTemplateFiles = Nothing
                    End Try
                    If sTemplateFiles IsNot Nothing Then
                        If sTemplateFiles.Length > 0 Then
                            If sTemplateFiles(0) IsNot Nothing AndAlso sTemplateFiles(0).Trim <> "" Then
                                If sTemplateFiles(0).Trim.ToUpper.EndsWith(".BMP") Or _
                                   sTemplateFiles(0).Trim.ToUpper.EndsWith(".PNG") Or _
                                   sTemplateFiles(0).Trim.ToUpper.EndsWith(".JPG") Or _
                                   sTemplateFiles(0).Trim.ToUpper.EndsWith(".APNG") Then
                                    bFoundSomething = True
                                    sPath = sTemplateFiles(0)
                                End If
                            End If
                        End If
                    End If
                End If
                If bFoundSomething = False And sPath = "" Then
                    ' The last fallback ignores the clip directory setting and uses a fixed cache
                    ' folder under the user's local application data folder.
                    ClipDir = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\tmpStatCrew\"
                    Dim sCacheFiles() As String = Nothing
                    Try
                        sCacheFiles = System.IO.Directory.GetFiles(ClipDir, sFileName & ".*")
                    Catch ex As Exception
                        sCacheFiles = Nothing
                    End Try
                    If sCacheFiles IsNot Nothing Then
                        If sCacheFiles.Length > 0 Then
                            If sCacheFiles(0) IsNot Nothing AndAlso sCacheFiles(0).Trim <> "" Then
                                If sCacheFiles(0).Trim.ToUpper.EndsWith(".BMP") Or _
                                   sCacheFiles(0).Trim.ToUpper.EndsWith(".PNG") Or _
                                   sCacheFiles(0).Trim.ToUpper.EndsWith(".JPG") Or _
                                   sCacheFiles(0).Trim.ToUpper.EndsWith(".APNG") Then
                                    bFoundSomething = True
                                    sPath = sCacheFiles(0)
                                End If
                            End If
                        End If
                    End If
                End If

                If bFoundSomething = True And sPath <> "" Then
                    ' The media path and the cached ScaledBMP change only when the resolved file
                    ' differs, so repeated draws with the same result keep reusing the scaled
                    ' bitmap. A new file disposes the cache, and the next draw rebuilds it from
                    ' the new image.
                    If Me.myMediaPath <> sPath Then
                        Me.myMediaPath = sPath
                        If Me.ScaledBMP IsNot Nothing Then
                            Me.ScaledBMP.Dispose()
                            Me.ScaledBMP = Nothing
                        End If
                    End If
                End If
            End If
        End If
        ' Fallback for paths that no longer exist: the file name alone is tried under
        ' MediaDir\Templates. An empty myMediaPath makes the FileInfo constructor throw, which is
        ' caught, so nothing is tried.
        If System.IO.File.Exists(Me.myMediaPath) = False Then
            Dim myImageFile As System.IO.FileInfo = Nothing
            Try
                myImageFile = New System.IO.FileInfo(Me.myMediaPath)
            Catch ex As Exception
                myImageFile = Nothing
            End Try
            If myImageFile IsNot Nothing Then
                ' This appends a trailing backslash to the shared modGlobals.MediaDir itself, so
                ' the change is seen by any code that reads it afterwards.
                If modGlobals.MediaDir.EndsWith("\") = False Then modGlobals.MediaDir &= "\"
                If System.IO.File.Exists(modGlobals.MediaDir & "Templates\" & myImageFile.Name) = True Then
                    Me.myMediaPath = modGlobals.MediaDir & "Templates\" & myImageFile.Name
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws the resolved image in one of two ways. The normal path keeps ScaledBMP at
    ''' myRectangle's size and draws it unscaled. If that bitmap cannot be built, the file is loaded
    ''' again on this call and drawn through a temporary copy, which is also how zero-height
    ''' rectangles get a real size.
    ''' </summary>
    Private Sub myGFXObjTyp_Image_DrawImage(ByRef refGFX As Graphics, ByVal uc_playerCntrl_Calling As Boolean, _
                                            ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer)
        ' Has the stored resized version bitmap already been built?
        If Me.ScaledBMP Is Nothing = True Then
            ' Building fails for a width or height of 0 or less, so an element with zero height
            ' takes the load-and-draw path below on its first draw.
            If CreateScaledBitmap(Me.myMediaPath, Me.myRectangle.Width, Me.myRectangle.Height) = False Then
                ' CreateScaledBitmap failed
                If Me.ScaledBMP IsNot Nothing Then Me.ScaledBMP.Dispose()
                Me.ScaledBMP = Nothing
            End If
        Else
            ' Yes, It has...
            ' Did we resize the object?
            Dim bMustReloadBitmap As Boolean = False
            ' Comparing the cached bitmap with the current rectangle detects a resize. For
            ' example, dragging a 200x100 element to 300x100 makes the widths differ and forces a
            ' rebuild at 300x100.
            If Me.ScaledBMP.Width <> Me.myRectangle.Width Or _
               Me.ScaledBMP.Height <> Me.myRectangle.Height Then
                ' Yes, we issued a resized bitmap...
                bMustReloadBitmap = True
            End If
            If bMustReloadBitmap = True Then
                If CreateScaledBitmap(Me.myMediaPath, Me.myRectangle.Width, Me.myRectangle.Height) = False Then
                    ' CreateScaledBitmap failed
                    If Me.ScaledBMP IsNot Nothing Then Me.ScaledBMP.Dispose()
                    Me.ScaledBMP = Nothing
                End If
            End If
        End If

        ' Reached when no scaled bitmap could be made. The file is copied into a 32bpp ARGB bitmap
        ' that keeps its DPI, and the loaded image is disposed once copied.
        If Me.ScaledBMP Is Nothing = True Then
            Dim bImage As Image = modGlobals.SafeImageFromFile(Me.myMediaPath)
            If bImage Is Nothing = False Then
                Dim sBMP As New Bitmap(bImage.Width, bImage.Height, Imaging.PixelFormat.Format32bppArgb)
                Try
                    sBMP.SetResolution(bImage.HorizontalResolution, bImage.VerticalResolution)
                Catch ex As Exception
                End Try
                Dim g As Graphics = Nothing
                Try
                    g = Graphics.FromImage(sBMP)
                Catch ex As Exception
                    g = Nothing
                End Try
                If g Is Nothing Then
                    g = Nothing
                Else
                    g.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                    g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                    g.InterpolationMode = InterpolationMode.Low
                    g.CompositingMode = Drawing2D.CompositingMode.SourceOver
                    g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed
                    Try
                        g.DrawImageUnscaled(bImage, 0, 0)
                        g.Dispose()
                    Catch ex As Exception
                    End Try
                    g = Nothing
                End If
                If bImage IsNot Nothing = True Then
                    bImage.Dispose()
                    bImage = Nothing
                End If

                ' With a positive height, the copy is stretched into myRectangle in the editor,
                ' but drawn unscaled at its natural size for the player control.
                If Me.myRectangle.Size.Height > 0 Then
                    If uc_playerCntrl_Calling = True Then
                        ' The player control's drawing is normalised to the overlay window's
                        ' top-left, so the overlay offset is subtracted. An element at (300, 200)
                        ' with the overlay at (100, 50) lands at (200, 150).
                        Dim rect As Point
                        'RECT GOES LEFT
                        rect.X = Me.myRectangle.Location.X - OverlayLocationX
                        ' VERT GOES UP
                        rect.Y = Me.myRectangle.Location.Y - OverlayLocationY

                        Try
                            refGFX.DrawImageUnscaled(sBMP, rect.X, rect.Y)
                        Catch ex As Exception
                        End Try
                    Else
                        Try
                            refGFX.DrawImage(sBMP, Me.myRectangle)
                        Catch ex As Exception
                        End Try
                    End If
                Else
                    ' Something that has a 0 height is an obj marker posing a single file image...
                    ' these objs need to be displayed in the actual size of background media...
                    Dim r As New Rectangle
                    ' A zero height marks an element that should take the image's own size. It is
                    ' drawn at natural size at GraphicObjLocation, and that size is stored into
                    ' myRectangle so the next draw can build a ScaledBMP. A 640x360 image at (100,
                    ' 50) leaves myRectangle as (100, 50, 640, 360).
                    r.Height = sBMP.Size.Height
                    r.Width = sBMP.Size.Width
                    r.Location = Me.GraphicObjLocation
                    Try
                        refGFX.DrawImage(sBMP, r)
                    Catch ex As Exception
                    End Try
                    Me.myLocation = r.Location
                    Me.myRectangle = r
                End If
                Dim rp As New Rectangle
                rp = Nothing

                sBMP.Dispose()
                sBMP = Nothing
            End If
        Else
            ' Yes, just draw it out...
            If uc_playerCntrl_Calling = True Then
                ' The cached bitmap already has the rectangle's size, so both branches draw it
                ' unscaled; only the origin differs, shifted by the overlay offset for the player
                ' control.
                Dim rect As Point
                'RECT GOES LEFT
                rect.X = Me.myRectangle.Location.X - OverlayLocationX
                ' VERT GOES UP
                rect.Y = Me.myRectangle.Location.Y - OverlayLocationY

                Try
                    refGFX.DrawImageUnscaled(Me.ScaledBMP, rect.X, rect.Y)
                Catch ex As Exception
                End Try

            Else
                Try
                    refGFX.DrawImageUnscaled(Me.ScaledBMP, New Point(Me.myRectangle.X, Me.myRectangle.Y))
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Decides RA, the show or hide result; RenderLive receives the player-control flag from
    ''' GraphicObj_GoDraw. In the editor with bShowRuleResult off, the element is forced to SHOW.
    ''' Otherwise _myRule.GetRuleResult evaluates the rule, but only when its Then, Else and Error
    ''' results are all something other than None. When the rule is not evaluated, RA keeps the
    ''' value it came in with.
    ''' </summary>
    Private Sub GetRuleResult(ByRef RA As ResultActions, ByVal RenderLive As Boolean, ByVal bShowRuleResult As Boolean)
        If RenderLive = False Then
            If bShowRuleResult = True Then
                If _myRule.ThenResult <> ResultActions.None And _
                   _myRule.ElseResult <> ResultActions.None And _
                   _myRule.ErrorResult <> ResultActions.None Then
                    _myRule.GetRuleResult(RA)
                End If
            Else
                RA = ResultActions.SHOW
            End If
        Else
            If _myRule.ThenResult <> ResultActions.None And _
               _myRule.ElseResult <> ResultActions.None And _
               _myRule.ErrorResult <> ResultActions.None Then
                _myRule.GetRuleResult(RA)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Entry point for drawing one element onto refGFX. It returns False only when refGFX is
    ''' Nothing, and True otherwise, including when the rule hides the element or there is no file
    ''' to show. Types without a case here (MovieObj, AudioClip, PNG_Sequence, DynamicImg, PieChart
    ''' and the default 0) draw nothing but the editor marks.
    ''' </summary>
    Public Function GraphicObj_GoDraw(ByRef refGFX As Graphics, ByVal uc_playerCntrl_Calling As Boolean, _
                                    ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer, _
                                    ByVal Zoom As Decimal, ByVal bShowAlignmentTri As Boolean, ByVal bShowRuleResult As Boolean, _
                                    Optional ByVal DataDrivenEventDesc As String = "") As Boolean


        ' uc_playerCntrl_Calling refers to the left/top X and Y values we pas in to normalize the LIVE disply at 0,0 of the OVERLAY window object
        '    .... if we are rendering a video onto the OVERLAY UC, these offsets need to be factored in....
        ' Zoom represents a user-responsive variable, dealing with how much is selected to be zoomed into the display, or screen grab, or OverlayRendering (Overlay offsets)...
        If refGFX Is Nothing = True Then Return False
        ' RA starts at the enum's zero value, and GetRuleResult can leave it there when the rule
        ' is not evaluated.
        Dim RA As ResultActions
        GetRuleResult(RA, uc_playerCntrl_Calling, bShowRuleResult)
        'Apply Zoom Scaling...
        If (uc_playerCntrl_Calling = False) AndAlso (Zoom > 0) Then refGFX.ScaleTransform(Zoom, Zoom)
        ' Only the text types, ImageObj, the headshot types and Animated_GIF honour a HIDE result;
        ' LiveWindow and BG_VideoLayer are drawn regardless of the rule.
        Select Case myGFXObjTyp
            Case ObjTypes.TextObj, ObjTypes.RTD1, ObjTypes.StatCrewObj, ObjTypes.WebVariable, ObjTypes.SystemDateTime, ObjTypes.RTD2, ObjTypes.StatCrewObj2
                If RA = ResultActions.HIDE Then Return True ' Done
                ' myText here is the field itself, passed ByRef, so the looked-up value and any
                ' upper-casing are written back into
                ' GraphicObjText. A TextObj matches no lookup branch and keeps the text it already
                ' holds.
                myGFXObjTyp_ReturnTextValue(myGFXObjTyp, myText)
                If myText Is Nothing = True Then myText = ""
                Dim sDrawText As String = myText
                If uc_playerCntrl_Calling = False Then
                    ' In the editor a blank result is drawn as [ ] so an empty element still shows
                    ' something; the player control draws blank text as it is.
                    If sDrawText.Trim = "" Then sDrawText = "[ ]"
                End If
                GraphicObj_GoDraw_Text(refGFX, sDrawText)
            Case ObjTypes.ImageObj
                If RA = ResultActions.HIDE Then Return True ' Done
                ' The path is resolved before the existence check, so a rule-chosen or Templates
                ' file can make a missing original drawable. If no file exists, the element is
                ' skipped without drawing.
                myGFXObjTyp_Image_ReturnPath()
                If System.IO.File.Exists(Me.myMediaPath) = True Then
                    myGFXObjTyp_Image_DrawImage(refGFX, uc_playerCntrl_Calling, OverlayLocationX, OverlayLocationY)
                Else
                    Return True
                End If

            Case ObjTypes.LiveWindow
                GraphicObj_GoDraw_LiveWindow(refGFX, uc_playerCntrl_Calling, OverlayLocationX, OverlayLocationY)
            Case ObjTypes.BG_VideoLayer
                GraphicObj_GoDraw_BG_VideoLayer(refGFX, uc_playerCntrl_Calling, OverlayLocationX, OverlayLocationY)
            Case ObjTypes.StatCrew_Headshot_Home, ObjTypes.StatCrew_Headshot_Guest
                If RA = ResultActions.HIDE Then Return True ' Done
                GraphicObj_GoDraw_HeadShots(refGFX, uc_playerCntrl_Calling, OverlayLocationX, OverlayLocationY)
            Case ObjTypes.Animated_GIF
                ' RA is passed on, and the GIF routine makes its own HIDE check.
                GraphicObj_GoDraw_APNG(refGFX, uc_playerCntrl_Calling, OverlayLocationX, OverlayLocationY, RA)
        End Select
        ' Overlay Rendering Alignment Points
        GraphicObj_GoDraw_AlignmentPoints(refGFX, uc_playerCntrl_Calling, bShowAlignmentTri)
        Return True
    End Function


    ''' <summary>
    ''' Editor-only marks. With bShowAlignmentTri set, a blue triangle points at the rectangle's
    ''' top-left corner. With DrawBoundingRectangle set, a dashed outline is drawn with six square
    ''' handles, placed at the two right corners and the middle of each side. Nothing is drawn for
    ''' the player control.
    ''' </summary>
    Private Sub GraphicObj_GoDraw_AlignmentPoints(ByRef refGFX As Graphics, ByVal uc_playerCntrl_Calling As Boolean, ByVal bShowAlignmentTri As Boolean)
        If uc_playerCntrl_Calling = True Then Exit Sub

        ' Overlay alignment position display...
        Dim ptAlign As System.Drawing.PointF() = New System.Drawing.PointF(2) {}
        If bShowAlignmentTri = True Then
            ' The tip is the rectangle's corner and the base runs 10 pixels above it, from X-5 to
            ' X+5. For a corner at (100, 100) the points are (95, 90), (105, 90) and (100, 100).
            ptAlign(2) = New PointF(myRectangle.X, myRectangle.Y)
            ptAlign(1) = New PointF(myRectangle.X + 5, myRectangle.Y - 10)
            ptAlign(0) = New PointF(myRectangle.X - 5, myRectangle.Y - 10)
            refGFX.FillPolygon(Brushes.Blue, ptAlign)
            refGFX.DrawPolygon(Pens.Yellow, ptAlign)
        End If

        ' Render Bounding Rectangle...
        If Me.myDrawBoundingRec = True Then
            Dim pn As New Pen(Color.LightSteelBlue, 1)
            pn.DashStyle = Drawing2D.DashStyle.Dash
            Try
                refGFX.DrawRectangle(pn, Me.myRectangle)
            Catch ex As Exception
            End Try

            ' Render BoundingRectangle Scaling points...
            Dim ptSize As New Size(10, 10)
            ' Handles are 10 by 10 pixels, or 20 by 20 when the parent canvas is wider than 2000
            ' pixels.
            If Me.myParentCanvas.Width > 2000 Then
                ptSize.Width = 20
                ptSize.Height = 20
            ElseIf Me.myParentCanvas.Width > 2000 Then
                ptSize.Width = 40
                ptSize.Height = 40
            End If

            ' Each handle is centred on its anchor point by subtracting half the handle size. For
            ' a rectangle (100, 100, 200, 50) with 10-pixel handles, this first bottom-right
            ' handle is placed at (295, 145).
            Dim X As Integer = Me.myRectangle.Location.X + Me.myRectangle.Width - (ptSize.Width / 2)
            Dim Y As Integer = Me.myRectangle.Location.Y + Me.myRectangle.Height - (ptSize.Height / 2)

            Dim rTmp As New Rectangle(New Point(X, Y), New Size(ptSize.Width, ptSize.Height))
            ' Handles are filled with white at alpha 125 and outlined with the same dashed pen as
            ' the bounding rectangle.
            Dim sbBrush As Brush = New SolidBrush(Color.FromArgb(125, 255, 255, 255))
            Try
                refGFX.FillRectangle(sbBrush, rTmp)
                refGFX.DrawRectangle(pn, rTmp)
            Catch ex As Exception
            End Try

            X = Me.myRectangle.Location.X + Me.myRectangle.Width - (ptSize.Width / 2)
            Y = Me.myRectangle.Location.Y - (ptSize.Height / 2)
            rTmp.X = X : rTmp.Y = Y
            Try
                refGFX.FillRectangle(sbBrush, rTmp)
                refGFX.DrawRectangle(pn, rTmp)
            Catch ex As Exception
            End Try

            X = Me.myRectangle.Location.X + (Me.myRectangle.Width / 2) - (ptSize.Width / 2)
            Y = Me.myRectangle.Location.Y + Me.myRectangle.Height - (ptSize.Height / 2)
            rTmp.X = X : rTmp.Y = Y
            Try
                refGFX.FillRectangle(sbBrush, rTmp)
                refGFX.DrawRectangle(pn, rTmp)
            Catch ex As Exception
            End Try

            X = Me.myRectangle.Location.X + (Me.myRectangle.Width / 2) - (ptSize.Width / 2)
            Y = Me.myRectangle.Location.Y - (ptSize.Height / 2)
            rTmp.X = X : rTmp.Y = (Me.myRectangle.Location.Y - (ptSize.Height / 2))
            Try
                refGFX.FillRectangle(sbBrush, rTmp)
                refGFX.DrawRectangle(pn, rTmp)
            Catch ex As Exception
            End Try

            X = Me.myRectangle.Location.X + Me.myRectangle.Width - (ptSize.Width / 2)
            Y = Me.myRectangle.Location.Y + (Me.myRectangle.Height / 2) - (ptSize.Height / 2)
            rTmp.X = X : rTmp.Y = Y
            Try
                refGFX.FillRectangle(sbBrush, rTmp)
                refGFX.DrawRectangle(pn, rTmp)
            Catch ex As Exception
            End Try

            X = (Me.myRectangle.Location.X - ptSize.Width / 2)
            Y = Me.myRectangle.Location.Y + (Me.myRectangle.Height / 2) - (ptSize.Height / 2)
            rTmp.X = X : rTmp.Y = Y
            Try
                refGFX.FillRectangle(sbBrush, rTmp)
                refGFX.DrawRectangle(pn, rTmp)
            Catch ex As Exception
            End Try

            rTmp = Nothing
            sbBrush.Dispose()
            sbBrush = Nothing
            pn.Dispose()
            pn = Nothing
        End If
    End Sub

    ' Text Forms
    Private Sub GraphicObj_GoDraw_Text(ByRef refGFX As Graphics, ByVal sHTML_Compliant As String)
        ' Draws sHTML_Compliant as a filled and outlined GraphicsPath inside myRectangle. It
        ' measures the text with myFont and sets or grows the rectangle to fit. It then shrinks
        ' the font for no-wrap text and draws the optional shadow. Finally it fills the text with
        ' a vertical gradient and strokes it with the outline colour.
        Const iDropShadowTransparency As Integer = 125

        ' Text Cannot handle carrage returns, handle only one line of text
        Dim ptSize As Size
        Dim unboundedSize As New Size(Integer.MaxValue, Integer.MaxValue)
        ' Passing Integer.MaxValue as the layout width measures the text as if it never wraps, so
        ' ptSize is its full single-line width; explicit line breaks still add lines.
        Dim textSize As SizeF = refGFX.MeasureString(sHTML_Compliant, myFont, unboundedSize.Width)
        ptSize = textSize.ToSize()
        ' A rectangle with no width or no height takes the measured size, and the height is then
        ' raised to fit. For a measurement of 120.4 by 22.6, ToSize truncates to 120 by 22; since
        ' 22 < 22.6, the height becomes CInt(22.6) + 1 = 24.
        If (Me.myRectangle.Width < 1) Or (Me.myRectangle.Height < 1) Then
            Me.myRectangle.Size = ptSize
        End If
        ' Only the height is grown here; a rectangle narrower than the text keeps its width.
        If Me.myRectangle.Height < textSize.Height Then
            Me.myRectangle.Height = CInt(textSize.Height) + 1
        End If

        Dim format As StringFormat = StringFormat.GenericTypographic
        format.Alignment = myTxtAlign

        If myUseAntiAlias = True Then
            refGFX.SmoothingMode = SmoothingMode.AntiAlias
        Else
            refGFX.SmoothingMode = SmoothingMode.None
        End If
        ' Instantiatiate Source Color Brushes...
        Dim cl1 As Color = Color.FromArgb(myTextColor)
        Dim br1 As Brush = New SolidBrush(cl1)
        Dim cl2 As Color
        If myTextColor2 <> 0 Then
            cl2 = Color.FromArgb(myTextColor2)
        Else
            cl2 = Color.FromArgb(myTextColor)
        End If
        Dim br2 As Brush = New SolidBrush(cl2)

        ' The shadow brush is fixed black at alpha 125 out of 255; the element's colours do not
        ' affect it.
        Dim br3 As Brush = New SolidBrush(Color.FromArgb(iDropShadowTransparency, 0, 0, 0)) ' Default drop shadow color...
        Dim cl3 As Color = Color.FromArgb(myStrokeColor)

        ' Starting size in points. With word wrap on, it reaches AddString unchanged; with word
        ' wrap off, it is shrunk and converted below.
        Dim iFontSize As Single = myFont.Size

        If myWordWrap = False Then
            ' No Word Wrap...
            If ptSize.Width > Me.myRectangle.Width Then
                ' Shrinks in 2-point steps until the measured width is strictly less than the
                ' rectangle width, or the size reaches 4 or below. A 14-point text that never fits
                ' is tried at 12, 10, 8, 6 and 4, and is then drawn at 4. Each trial font is
                ' disposed after measuring.
                Do Until ptSize.Width < Me.myRectangle.Width Or iFontSize <= 4.0
                    ' Decrement Font Size...
                    iFontSize -= 2.0
                    Dim newFont As New Font(Me.myFont.Name, iFontSize, myFont.Style)
                    Using newFont 'Help prevent memory leaks in GDI
                        Dim newTextSize As SizeF = refGFX.MeasureString(sHTML_Compliant, newFont, unboundedSize.Width)
                        ptSize = newTextSize.ToSize
                    End Using
                    Try
                        If (newFont Is Nothing) = False Then
                            newFont.Dispose()
                            newFont = Nothing
                        End If
                    Catch ex As Exception
                    End Try
                Loop
            End If
            ' AddString expects an em size in drawing units, not points, so the point size is
            ' converted here. At 96 DPI a 12-point font becomes 96 * 12 / 72 = 16. If the result
            ' is 0 or less, myFont's point size is used instead.
            iFontSize = (refGFX.DpiY * iFontSize) / 72.0F     ' Convert font size to pixel...
            If iFontSize <= 0.0 Then iFontSize = myFont.Size  ' backend failure safty...
        End If

        If myShowDropShadow = True Then
            ' Instantiate Drop Shadow Form...
            Dim p2 As New GraphicsPath
            ' The shadow path is laid out at myRectangle itself, while the main text below is
            ' shifted 3 pixels up and left, which places the shadow 3 pixels below and to the
            ' right of the text.
            p2.AddString(sHTML_Compliant, Me.myFont.FontFamily, Me.myFont.Style, iFontSize, _
                         Me.myRectangle, format)
            refGFX.FillPath(br3, p2)
            p2.Dispose()
            p2 = Nothing
        End If

        Dim p1 As New Pen(cl3)
        Dim r1 As New Rectangle
        r1.Width = Me.myRectangle.Width
        r1.Height = Me.myRectangle.Height
        If r1.X < 0.0 Then r1.X = 0
        If r1.Y < 0.0 Then r1.Y = 0
        ' Width and height are kept at 1 or more because LinearGradientBrush cannot be built from
        ' an empty rectangle.
        If r1.Height <= 0 Then r1.Height = 1
        If r1.Width <= 0 Then r1.Width = 1

        ' r1 is myRectangle moved 3 pixels up and left; it serves both as the layout box for the
        ' text path and as the span of the gradient.
        r1.X = Me.myRectangle.X - 3
        r1.Y = Me.myRectangle.Y - 3
        Dim p As GraphicsPath = New GraphicsPath
        p.AddString(sHTML_Compliant, myFont.FontFamily, myFont.Style, iFontSize, r1, format)
        ' An angle of 90 degrees runs the gradient from top to bottom of r1: GraphicObjTextColor
        ' at the top edge and the second colour at the bottom.
        Dim lg As Drawing2D.LinearGradientBrush = New Drawing2D.LinearGradientBrush(r1, cl1, cl2, 90)

        Try
            refGFX.FillPath(lg, p)
        Catch ex As Exception
        End Try
        lg.Dispose()
        lg = Nothing
        Try
            ' Stroking after the fill keeps the outline on top of the gradient.
            refGFX.DrawPath(p1, p)
        Catch ex As Exception
        End Try
        p1.Dispose()
        p1 = Nothing
        p.Dispose()
        p = Nothing
        r1 = Nothing
        format.Dispose()
        format = Nothing
        br1.Dispose()
        br1 = Nothing
        br2.Dispose()
        br2 = Nothing
        br3.Dispose()
        br3 = Nothing
        cl1 = Nothing
        cl3 = Nothing
    End Sub

    ' LiveWindow Forms
    Private Sub GraphicObj_GoDraw_LiveWindow(ByRef refGFX As Graphics, ByVal uc_playerCntrl_Calling As Boolean, _
                                             ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer)
        ' Live Window and Live Window Internal Children objects... (place image holder bmp's in place)...
        If uc_playerCntrl_Calling = True Then Exit Sub
        ' Editor-only placeholder for a live video area; the player control gets nothing from it.
        ' Without SupportsLiveVideo nothing is drawn. With it, a missing media file is swapped for
        ' ColorBars_Camera1.png from the start-up folder, but only the path changes on that call,
        ' and the image is drawn from the next call on.
        If Me.SupportsLiveVideo = True Then
            If System.IO.File.Exists(Me.myMediaPath) = False Then
                Dim bTMP As String = Application.StartupPath & "\ColorBars_Camera1.png"
                If System.IO.File.Exists(bTMP) = True Then
                    Me.myMediaPath = bTMP
                Else
                    ' No file availible...
                    Exit Sub
                End If
            Else
                If System.IO.File.Exists(Me.myMediaPath) = True Then
                    Dim bImage As Image = modGlobals.SafeImageFromFile(Me.myMediaPath)
                    If bImage Is Nothing = False Then
                        ' An image with no width or no height is skipped without drawing.
                        If bImage.Width <= 0 Or bImage.Height <= 0 Then
                            ' Ba dimensions...
                        Else
                            Dim sBMP As Bitmap = Nothing
                            Try
                                sBMP = New Bitmap(bImage.Width, bImage.Height, Imaging.PixelFormat.Format32bppArgb)
                            Catch ex As Exception
                                sBMP = Nothing
                            End Try
                            If sBMP Is Nothing Then
                                ' Could not build a bitmap...
                            Else
                                Try
                                    sBMP.SetResolution(bImage.HorizontalResolution, bImage.VerticalResolution)
                                Catch ex As Exception
                                End Try
                                ' Build Graphics Object...
                                Dim g As Graphics = Nothing
                                Try
                                    g = Graphics.FromImage(sBMP)
                                Catch ex As Exception
                                    g = Nothing
                                End Try
                                If g Is Nothing Then
                                    ' Could not build a gfx from image and bitmap...
                                Else
                                    g.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                                    g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                                    g.InterpolationMode = InterpolationMode.Low
                                    g.CompositingMode = Drawing2D.CompositingMode.SourceOver
                                    g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed

                                    Try
                                        g.DrawImage(bImage, 0, 0)
                                        g.Dispose()
                                    Catch ex As Exception
                                    End Try
                                    g = Nothing
                                End If
                                If bImage IsNot Nothing = True Then
                                    bImage.Dispose()
                                    bImage = Nothing
                                End If


                                If Me.myRectangle.Size.Height > 0 Then
                                    If uc_playerCntrl_Calling = True Then
                                        Dim rect As Point
                                        'RECT GOES LEFT
                                        rect.X = Me.myRectangle.Location.X - OverlayLocationX
                                        ' VERT GOES UP
                                        rect.Y = Me.myRectangle.Location.Y - OverlayLocationY


                                        Try
                                            refGFX.DrawImage(sBMP, rect)
                                        Catch ex As Exception
                                        End Try
                                    Else
                                        Try
                                            refGFX.DrawImage(sBMP, Me.myRectangle)
                                        Catch ex As Exception
                                        End Try
                                    End If
                                Else
                                    ' Something that has a zero height is a marker obj for SINGLE image (no resize)...
                                    Dim r As New Rectangle
                                    ' A zero-height LiveWindow is drawn at GraphicObjParentSize
                                    ' from the target's origin (0, 0), not at its own location. It
                                    ' then adopts that size while keeping its location: with a
                                    ' 1920x1080 parent, a zero-height element at (40, 30) becomes
                                    ' (40, 30, 1920, 1080).
                                    r.Height = Me.myParentSize.Height
                                    r.Width = Me.myParentSize.Width
                                    r.Location = Me.GraphicObjLocation
                                    Try
                                        refGFX.DrawImage(sBMP, 0, 0, r.Width, r.Height)
                                    Catch ex As Exception
                                    End Try
                                    Me.myLocation = r.Location
                                    Me.myRectangle = r
                                End If
                                Dim rp As New Rectangle
                                rp = Nothing

                                sBMP.Dispose()
                                sBMP = Nothing
                            End If
                        End If
                    End If

                Else
                    ' File does not exist...

                End If
            End If
        End If
    End Sub

    ' BG_VideoLayer
    Private Sub GraphicObj_GoDraw_BG_VideoLayer(ByRef refGFX As Graphics, ByVal uc_playerCntrl_Calling As Boolean,
                                                ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer)
        If uc_playerCntrl_Calling = True Then Exit Sub   ' Cannot Render this element on a player/live preview when running in a Live Preview mode (no linked video source)

        ' When bg_video-3.png exists in the start-up folder, it is used for this layer. A missing
        ' media path is pointed at it, and the image is drawn from the next call on. An existing
        ' file with any other name is replaced by it before loading. The element's own file is
        ' drawn only when the placeholder file is absent.
        Dim sTmp As String = Application.StartupPath & "\bg_video-3.png"
        If System.IO.File.Exists(Me.myMediaPath) = False Then
            If System.IO.File.Exists(sTmp) = True Then
                Me.myMediaPath = sTmp
            Else
                ' No file or system resource availible...
                Exit Sub
            End If
        Else
            If System.IO.File.Exists(Me.myMediaPath) = True Then
                Dim myImageFile As New System.IO.FileInfo(myMediaPath)
                If myImageFile Is Nothing = False Then
                    ' A file already named bg_video-3.png is kept, even when it lives in another
                    ' folder.
                    If myImageFile.Name <> "bg_video-3.png" Then
                        If System.IO.File.Exists(sTmp) = True Then
                            Me.myMediaPath = sTmp
                        End If
                    End If
                End If
                Dim bImage As Image = Nothing
                Try
                    bImage = modGlobals.SafeImageFromFile(myMediaPath)
                Catch ex As Exception
                    bImage = Nothing
                End Try

                If bImage Is Nothing = False Then
                    Dim sBMP As Bitmap = Nothing
                    Try
                        sBMP = New Bitmap(bImage.Width, bImage.Height, Imaging.PixelFormat.Format32bppArgb)
                    Catch ex As Exception
                        sBMP = Nothing
                    End Try
                    If sBMP Is Nothing = False Then
                        Try
                            sBMP.SetResolution(bImage.HorizontalResolution, bImage.VerticalResolution)
                        Catch ex As Exception
                        End Try
                        Dim g As Graphics = Nothing
                        Try
                            g = Graphics.FromImage(sBMP)
                        Catch ex As Exception
                            g = Nothing
                        End Try
                        If g Is Nothing = False Then
                            g.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                            g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                            g.InterpolationMode = InterpolationMode.Low
                            g.CompositingMode = Drawing2D.CompositingMode.SourceOver
                            g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed
                            Try
                                g.DrawImage(bImage, 0, 0)
                                g.Dispose()
                            Catch ex As Exception
                            End Try
                            g = Nothing
                        End If
                        If bImage IsNot Nothing Then
                            bImage.Dispose()
                            bImage = Nothing
                        End If

                        Dim newRect As New Rectangle
                        If myRectangle.Size.Height > 0 Then
                            If uc_playerCntrl_Calling = True Then
                                Dim rect As Point
                                'RECT GOES LEFT
                                rect.X = Me.myRectangle.Location.X - OverlayLocationX
                                ' VERT GOES UP
                                rect.Y = Me.myRectangle.Location.Y - OverlayLocationY

                                Try
                                    refGFX.DrawImage(sBMP, rect)
                                Catch ex As Exception
                                End Try
                            Else
                                Try
                                    refGFX.DrawImage(sBMP, myRectangle)
                                Catch ex As Exception
                                End Try
                            End If
                        Else
                            ' Something that has a zero height is a marker obj for SINGLE image (no resize)...
                            newRect.Height = Me.myParentSize.Height
                            ' Same zero-height rule as LiveWindow: the image is drawn at
                            ' GraphicObjParentSize from (0, 0), and the rectangle takes that size
                            ' at the element's location.
                            newRect.Width = Me.myParentSize.Width
                            newRect.Location = Me.GraphicObjLocation
                            Try
                                refGFX.DrawImage(sBMP, 0, 0, newRect.Width, newRect.Height)
                            Catch ex As Exception
                            End Try
                            Me.myLocation = newRect.Location
                            Me.myRectangle = newRect
                        End If
                        newRect = Nothing
                        sBMP.Dispose()
                        sBMP = Nothing
                        Exit Sub
                    Else
                        ' Could not create a proper bitmap...
                        Exit Sub
                    End If
                Else
                    ' Could not create a proper Image...
                    Exit Sub
                End If
            Else
                ' File does not exist...
                Exit Sub
            End If
        End If
    End Sub

    ' StatCrew Headshots
    Private Sub GraphicObj_GoDraw_HeadShots(ByRef refGFX As Graphics, ByVal uc_playerCntrl_Calling As Boolean, _
                                            ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer)

        ' Determines if thes obj is a stat crew obj for headshots, and if so, we need to determine if it can serve this feature
        ' if the selected home and guest players exist in that array...
        Dim PlayerNameString As String = ""
        Dim image_PathFile As String = ""
        ' Finds the headshot path from the home side of UcStatCrew1 for StatCrew_Headshot_Home,
        ' and from the guest side otherwise; both sides read UcStatCrew1. An existing
        ' selected-player image path wins. Failing that, the selected player's name is searched in
        ' the roster, then in the headshot folder, with the Boolean telling each search which side
        ' it is for.
        If Me.myGFXObjTyp = ObjTypes.StatCrew_Headshot_Home Then
            ' Home team...
            If System.IO.File.Exists(frmUI.UcStatCrew1.SelectedPlayer_Home_HeadShotImagePath) Then
                image_PathFile = frmUI.UcStatCrew1.SelectedPlayer_Home_HeadShotImagePath
            Else
                PlayerNameString = frmUI.UcStatCrew1.SelectedPlayer_Home
                ' A blank selected name skips both searches and leaves the path empty. In the
                ' editor this leads to the default resource image below.
                If PlayerNameString.Trim <> "" Then

                    'Does this HOME player exist in the roster containing home and guest players?
                    frmUI.UcStatCrew1.SearchRosterForThisName(PlayerNameString, image_PathFile, True)
                    If image_PathFile.Trim = "" Then
                        frmUI.UcStatCrew1.SearchHeadshotDirForThisName(PlayerNameString, image_PathFile, True)
                    End If
                End If
            End If
        Else
            ' Visitor team...
            If System.IO.File.Exists(frmUI.UcStatCrew1.SelectedPlayer_Guest_HeadShotImagePath) Then
                image_PathFile = frmUI.UcStatCrew1.SelectedPlayer_Guest_HeadShotImagePath
            Else
                PlayerNameString = frmUI.UcStatCrew1.SelectedPlayer_Guest
                If PlayerNameString.Trim <> "" Then

                    'Does this GUEST player exist in the roster containing home and guest players?
                    frmUI.UcStatCrew1.SearchRosterForThisName(PlayerNameString, image_PathFile, False)
                    If image_PathFile.Trim = "" Then
                        frmUI.UcStatCrew1.SearchHeadshotDirForThisName(PlayerNameString, image_PathFile, False)
                    End If

                End If
            End If
        End If

        Dim myImage As Image = Nothing
        Dim sBMP As Bitmap = Nothing
        ' A path that was found but no longer exists is retried by file name under
        ' MediaDir\headshots. If it is not there either, nothing is drawn, not even the default
        ' image. An empty path skips this step.
        If System.IO.File.Exists(image_PathFile) = False And image_PathFile <> "" Then
            Dim myImageFile As System.IO.FileInfo = Nothing
            Try
                myImageFile = New System.IO.FileInfo(image_PathFile)
            Catch ex As Exception
                myImageFile = Nothing
            End Try
            If myImageFile IsNot Nothing = True Then
                If modGlobals.MediaDir.EndsWith("\") = False Then modGlobals.MediaDir &= "\"
                If System.IO.File.Exists(modGlobals.MediaDir & "headshots\" & myImageFile.Name) = True Then
                    image_PathFile = modGlobals.MediaDir & "headshots\" & myImageFile.Name
                Else
                    Exit Sub
                End If
            End If
        End If

        If System.IO.File.Exists(image_PathFile) = True Then
            ' Home player head shot was selected from the stat_crew object and a path file value was received
            myImage = modGlobals.SafeImageFromFile(image_PathFile)
            If myImage Is Nothing = True Then Exit Sub
            Try
                sBMP = New Bitmap(myImage.Width, myImage.Height, Imaging.PixelFormat.Format32bppArgb)
            Catch ex As Exception
                sBMP = Nothing
            End Try
            If sBMP Is Nothing = True Then Exit Sub
            Try
                sBMP.SetResolution(myImage.HorizontalResolution, myImage.VerticalResolution)
            Catch ex As Exception
            End Try
        Else
            ' Home player was either not selected from object or a path file was not returned...
            If uc_playerCntrl_Calling = False Then ' This extra render code Is Not needed for an active player...
                ' Render a default image for the Home or Visitor players...
                If Me.myGFXObjTyp = ObjTypes.StatCrew_Headshot_Home Then
                    ' With no usable path, the HomeHead or VisitorHead resource is cloned and
                    ' copied into a new Bitmap. The Using block disposes the resource bitmap and
                    ' the clone, leaving myImage as an independent copy. The player control draws
                    ' nothing in this case.
                    Try
                        Using bmpRes As Bitmap = My.Resources.HomeHead, bmpClone As Bitmap = CType(bmpRes.Clone, Bitmap)
                            myImage = New Bitmap(bmpClone)
                        End Using
                    Catch ex As Exception
                        myImage = Nothing
                    End Try
                    If myImage Is Nothing = True Then Exit Sub
                    Try
                        sBMP = New Bitmap(myImage.Width, myImage.Height, Imaging.PixelFormat.Format32bppArgb)
                    Catch ex As Exception
                        ' Could not build a bitmap...
                        sBMP = Nothing
                    End Try
                    If sBMP Is Nothing = True Then Exit Sub
                    Try
                        sBMP.SetResolution(myImage.HorizontalResolution, myImage.VerticalResolution)
                    Catch ex As Exception
                    End Try
                Else
                    Try
                        Using bmpRes As Bitmap = My.Resources.VisitorHead, bmpClone As Bitmap = CType(bmpRes.Clone, Bitmap)
                            myImage = New Bitmap(bmpClone)
                        End Using
                    Catch ex As Exception
                        myImage = Nothing
                    End Try
                    If myImage Is Nothing = True Then Exit Sub
                    Try
                        sBMP = New Bitmap(myImage.Width, myImage.Height, Imaging.PixelFormat.Format32bppArgb)
                    Catch ex As Exception
                        sBMP = Nothing
                    End Try
                    If sBMP Is Nothing = True Then Exit Sub
                    Try
                        sBMP.SetResolution(myImage.HorizontalResolution, myImage.VerticalResolution)
                    Catch ex As Exception
                    End Try
                End If
            End If
        End If

        ' Both bitmaps exist only when one of the branches above succeeded; myImage is copied into
        ' sBMP at its own resolution and then disposed.
        If Not sBMP Is Nothing And myImage IsNot Nothing Then
            ' Render the Home or Visitor playerd with a headshot...
            Dim g As Graphics = Nothing
            Try
                g = Graphics.FromImage(sBMP)
            Catch ex As Exception
                g = Nothing
            End Try
            If g Is Nothing = True Then
                ' Could not create a graphics object for the bitmap...
            Else
                g.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                g.InterpolationMode = InterpolationMode.Low
                g.CompositingMode = Drawing2D.CompositingMode.SourceOver
                g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed

                Try
                    g.DrawImage(myImage, 0, 0)
                    g.Dispose()
                Catch ex As Exception
                End Try
                g = Nothing
            End If
            If myImage IsNot Nothing = True Then
                myImage.Dispose()
                myImage = Nothing
            End If
            Dim r As New Rectangle
            ' With a positive height, both callers stretch the headshot to the rectangle's size,
            ' and the player control only shifts it by the overlay offset. A zero height draws it
            ' at natural size at GraphicObjLocation and stores that size, as for ImageObj.
            If Me.myRectangle.Size.Height > 0 Then
                If uc_playerCntrl_Calling = True Then
                    Dim rect As Point
                    'RECT GOES LEFT
                    rect.X = Me.myRectangle.Location.X - OverlayLocationX
                    ' VERT GOES UP
                    rect.Y = Me.myRectangle.Location.Y - OverlayLocationY
                    Try
                        refGFX.DrawImage(sBMP, New Rectangle(rect.X, rect.Y, myRectangle.Width, myRectangle.Height))
                    Catch ex As Exception
                    End Try
                Else
                    Try
                        refGFX.DrawImage(sBMP, Me.myRectangle)
                    Catch ex As Exception
                    End Try

                End If
            Else
                r.Height = sBMP.Size.Height
                r.Width = sBMP.Size.Width
                r.Location = Me.GraphicObjLocation
                refGFX.DrawImage(sBMP, r)
                Me.myLocation = r.Location
                Me.myRectangle = r
            End If
            r = Nothing
            sBMP.Dispose()
            sBMP = Nothing
        End If
    End Sub

    ' APNG
    Private Sub GraphicObj_GoDraw_APNG(ByRef refGFX As Graphics, ByVal uc_playerCntrl_Calling As Boolean, _
                                       ByVal OverlayLocationX As Integer, ByVal OverlayLocationY As Integer, ByVal raTMP As ResultActions)
        ' Draws a single frame of the animator's vertical film strip, and only when the rule's
        ' operator, upper-cased without trimming, is exactly SHOW_FRAME_NUMBER. Any other rule
        ' draws nothing for this type here.
        If raTMP = ResultActions.HIDE Then Exit Sub
        If _myRule.Param_Operator IsNot Nothing AndAlso _myRule.Param_Operator.ToUpper = "SHOW_FRAME_NUMBER" Then
            ' Requires a film strip bitmap and at least one frame.
            If Not Me.myGifAnimator Is Nothing AndAlso _
                 Not Me.myGifAnimator.bPNGFramesVertFilmStrip Is Nothing AndAlso _
                 Me.myGifAnimator.NumberOfFrames > 0 Then
                Dim iFrameNumber As Integer = 0
                If _myRule.Param_Operator IsNot Nothing AndAlso _
                    _myRule.Param_Operator.Trim <> "" Then
                    Try
                        Dim sTmp As String = ""
                        Dim sTmp2 As String = ""
                        _myRule.ExtractDataObjValues_ParamA(sTmp)
                        _myRule.ExtractDataObjValues_ParamB(sTmp2)
                        ' ParamA gives the frame number, and a numeric ParamB is added to it; for
                        ' example, ParamA 3 and ParamB 2 select frame 5. If ParamB is numeric but
                        ' ParamA is blank, CInt on the blank ParamA throws and the frame falls
                        ' back to 0.
                        If sTmp.Trim <> "" AndAlso _
                           IsNumeric(sTmp.Trim) Then iFrameNumber = CInt(sTmp)
                        If sTmp2.Trim <> "" AndAlso _
                           IsNumeric(sTmp2.Trim) Then iFrameNumber = CInt(sTmp) + CInt(sTmp2)
                    Catch ex As Exception
                        iFrameNumber = 0
                    End Try
                End If
                ' Frames are stacked top to bottom, each ResizeGIFTo.Height tall, so frame n
                ' starts at n times that height. With ResizeGIFTo of 200x100, frame 5 is cut from
                ' (0, 500, 200, 100) and stretched into myRectangle. Negative frame numbers draw
                ' nothing.
                If iFrameNumber >= 0 Then
                    Dim rFromRectangle As New Rectangle(0, iFrameNumber * Me.myGifAnimator.ResizeGIFTo.Height, _
                                                        Me.myGifAnimator.ResizeGIFTo.Width, Me.myGifAnimator.ResizeGIFTo.Height)
                    refGFX.DrawImage(Me.myGifAnimator.bPNGFramesVertFilmStrip, Me.myRectangle, _
                                     rFromRectangle, GraphicsUnit.Pixel)
                End If
            End If
        End If

    End Sub

    Public Event RemoveGFXObj()

End Class
