' A user control that acts as one media slot button. It holds a clip's source path, thumbnail,
' label, colours and playback settings, and raises events keyed by its Tag whenever the
' transition, loop or bug settings change. The label and thumbnail child controls forward their
' mouse and drag events to the control's own handlers, so the whole surface behaves as one button.
' A Ctrl+press followed by a mouse move starts a drag that carries the Tag number. Dropping that
' number on another button calls frmUI to move the clip or link it. Painting draws the label block
' from a cached brush, which the colour setters reset, and draws property icons sized in the
' constructor from the thumbnail width.
#Region "Namespaces"
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Imports System.IO
Imports System.Math
#End Region

Public Class ucMediaBtn

#Region "Member Properties"
    Private mySRCPAth As String = ""
    Private MyThumbNailPath As String = ""

    'handling of the color-code of the button
    Dim myChannelColor As Color = Color.FromArgb(255, 64, 64, 64)
    Dim myUserColor As Color = Color.FromArgb(255, 64, 64, 64)
    ''' <summary>
    ''' Swaps the roles of the two colours. When True, the label block is filled with the channel
    ''' colour and the Gbox frame uses the user colour. When False, the roles are reversed, and
    ''' ChannelColor reads back the frame colour.
    ''' </summary>
    Public UseDefaultStyle As Boolean = True

    'handling of the thumbnail's label
    Private myThumbNailLabel As String = ""
    Dim myTransitionName As String = ""
    Dim myTransitionCurve As String = ""
    ''' <summary>
    ''' The TransitionDuration setter ignores values of zero or less, so this value always stays
    ''' positive.
    ''' </summary>
    Dim myTransitionDuration As Double = 0.5
    Dim myMediaType As SRCTypes = SRCTypes.None
    Dim myLoopAlways As Boolean
    Dim myShowBug As Boolean
    Dim myRenderAudio As Boolean = True
    Dim _ShowPropIcons As Boolean = True 'allows showing/hiding of icons directly on the button
    Dim myResizeMethod As Integer = 0 'resize methods for image-clips

    ''' <summary>
    ''' Built once in the constructor: text is centred both ways, kept on one line, and cut with an
    ''' ellipsis when too long for the label.
    ''' </summary>
    Dim sFormat As System.Drawing.StringFormat = Nothing
    
    ''' <summary>
    ''' Each bitmap is a square copy scaled to PropertyIconWidth, created once by loadResources. A
    ''' bitmap stays Nothing if its resource failed to load, and the paint code then skips that
    ''' icon.
    ''' </summary>
    Dim Resource_Background As Bitmap = Nothing
    Dim Resource_Foreground As Bitmap = Nothing
    Dim Resource_mobius32 As Bitmap = Nothing
    Dim Resource_x1_32 As Bitmap = Nothing
    Dim Resource_AudioOn32 As Bitmap = Nothing
    Dim Resource_AudioOff32 As Bitmap = Nothing
    Dim Resource_Empty As Bitmap = Nothing
    ''' <summary>
    ''' Fallback size in pixels. SetPropertyIconWidth replaces it with a quarter of the thumbnail
    ''' width before loadResources scales the icons.
    ''' </summary>
    Dim PropertyIconWidth As Integer = 32

#End Region

#Region "Enumerations"
    ''' <summary>
    ''' None marks an empty slot. It suppresses property icons, drag starts, the properties dialog
    ''' and the loop event, and it makes the slot a target for moving a clip in.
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
#End Region

    Public Property SRCPath() As String
        Get
            Return mySRCPAth
        End Get
        Set(ByVal value As String)
            mySRCPAth = value
        End Set
    End Property

    ''' <summary>
    ''' The setter compares the new value with the stored one after trimming and lower-casing, and
    ''' reloads the picture only when they differ. For example, " Clip.PNG" after "clip.png" changes
    ''' nothing. The value is stored trimmed, and it must not be Nothing because Trim is called on
    ''' it.
    ''' </summary>
    Public Property ThumbNailPath() As String
        Get
            Return MyThumbNailPath
        End Get
        Set(ByVal value As String)
            If Not value.Trim.ToLower = MyThumbNailPath.Trim.ToLower Then
                MyThumbNailPath = value.Trim
                'call the SUB that loads the image and sets the picture
                setThumbnail()
            End If
        End Set
    End Property

    ''' <summary>
    ''' An empty path or a missing file leaves the current picture as it is. Otherwise the image is
    ''' drawn stretched to the picture box size, and a type overlay is added for Image or Video.
    ''' Because the overlay depends on MediaType, set MediaType before the path, or call
    ''' picbox_ThumbNail_Refresh afterwards.
    ''' </summary>
    Private Sub setThumbnail()
        If Not MyThumbNailPath.Trim = "" Then
            'check for existence of the file before trying to load it
            If Not File.Exists(MyThumbNailPath) Then Exit Sub
            Try
                'image would be save as is, but Bitmap(width, height, pixelformat) automatically
                'resizes the loaded image. Based on this, it's easy to resize images already on 
                'loading.
                Using dresult As Image = SafeImageFromFile(MyThumbNailPath)
                    ' The buffer matches the picture box size exactly, so a source of any size is
                    ' scaled once here instead of at every paint. Format32bppRgb carries no alpha
                    ' channel.
                    Using dBitmap As New Bitmap(picbox_ThumbNail.Width, picbox_ThumbNail.Height, PixelFormat.Format32bppRgb)
                        Using GraphicsObj As Graphics = Graphics.FromImage(dBitmap)
                            GraphicsObj.DrawImage(dresult, 0, 0, picbox_ThumbNail.Width, picbox_ThumbNail.Height)
                            If Me.myMediaType = SRCTypes.Image Then
                                GraphicsObj.DrawImage(My.Resources.overlay_img, 0, 0, picbox_ThumbNail.Width, picbox_ThumbNail.Height)
                            ElseIf Me.myMediaType = SRCTypes.Video Then
                                GraphicsObj.DrawImage(My.Resources.overlay_video, 0, 0, picbox_ThumbNail.Width, picbox_ThumbNail.Height)
                            End If
                            ' The new image is assigned before the old one is disposed, so the box
                            ' never holds a disposed image. A clone is assigned because dBitmap is
                            ' disposed when its Using block ends.
                            Dim oldImage As Image = picbox_ThumbNail.BackgroundImage
                            picbox_ThumbNail.BackgroundImage = DirectCast(dBitmap.Clone, Image)
                            If oldImage IsNot Nothing Then oldImage.Dispose()
                            picbox_ThumbNail.BackgroundImageLayout = ImageLayout.Stretch
                            picbox_ThumbNail.Invalidate()
                            GraphicsObj.Dispose()
                        End Using
                        dBitmap.Dispose()
                    End Using
                    dresult.Dispose()
                End Using
            Catch ex As Exception
                ' Any failure while loading or drawing leaves the thumbnail blank, not partly
                ' drawn.
                picbox_ThumbNail.BackgroundImage = Nothing
            End Try
        End If
    End Sub

    Public Property ChannelColor() As Color
        Get
            If Me.UseDefaultStyle Then
                Return Me.myChannelColor
            Else
                Return Me.Gbox.FrameColor
            End If
        End Get
        Set(ByVal value As Color)
            ' Clearing LabelBrush makes the next lblDesc_Paint build a new brush in the new
            ' colour. The invalidate target depends on which role the channel colour currently
            ' has.
            If Not value = Me.myChannelColor Then 'only apply changes if there are any
                Me.myChannelColor = value
                Me.LabelBrush = Nothing
                If Me.UseDefaultStyle Then
                    Me.lblDesc.Invalidate(lblDesc.Region)
                Else
                    Me.Gbox.FrameColor = Me.myChannelColor
                    Me.Gbox.Invalidate(Gbox.Region)
                End If
            End If
        End Set
    End Property

    Public Property UserColor() As Color
        Get
            Return Me.myUserColor
        End Get
        Set(ByVal value As Color)
            ' Mirrors ChannelColor with the roles reversed: in the default style this colour goes
            ' to the Gbox frame, otherwise it fills the label.
            If Not value = Me.myUserColor Then
                Me.myUserColor = value
                Me.LabelBrush = Nothing
                If Me.UseDefaultStyle Then
                    Me.Gbox.FrameColor = Me.myUserColor
                    Me.Gbox.Invalidate(Gbox.Region)
                Else
                    Me.lblDesc.Invalidate(lblDesc.Region)
                End If
            End If
        End Set
    End Property

    Public Property ThumbNailLabel() As String
        Get
            Return myThumbNailLabel
        End Get
        Set(ByVal value As String)
            ' The comparison ignores case and outer spaces. Changing "Intro" to "INTRO" therefore
            ' keeps the old text, while a real change is stored untrimmed.
            If Not value.Trim.ToLower = Me.myThumbNailLabel.Trim.ToLower Then
                'changes detected -> set value and invalidate to cause repaint
                Me.myThumbNailLabel = value
                Me.lblDesc.Invalidate()
            End If
        End Set
    End Property

    Public Property TransitionName() As String
        Get
            Return myTransitionName
        End Get
        Set(value As String)
            myTransitionName = value
            ' Each transition setter raises the event with all three current values and the Tag as
            ' slot id. It does so even when the value did not change.
            RaiseEvent clsMediaBtnUpdate_Transition(Me.Tag, myTransitionName, myTransitionCurve, myTransitionDuration)
        End Set
    End Property

    Public Property TransitionCurve() As String
        Get
            Return myTransitionCurve
        End Get
        Set(value As String)
            myTransitionCurve = value
            RaiseEvent clsMediaBtnUpdate_Transition(Me.Tag, myTransitionName, myTransitionCurve, myTransitionDuration)
        End Set
    End Property

    Public Property TransitionDuration() As Double
        Get
            Return myTransitionDuration
        End Get
        Set(value As Double)
            ' Zero or negative durations are dropped without raising the event. For example,
            ' setting -1 leaves 0.5 in place.
            If value > 0 Then
                myTransitionDuration = value
                RaiseEvent clsMediaBtnUpdate_Transition(Me.Tag, myTransitionName, myTransitionCurve, myTransitionDuration)
            End If
        End Set
    End Property

    Public Event clsMediaBtnUpdate_Transition(ByVal SrcTagNumber As String, ByVal TransitionName As String, ByVal TransitionCurve As String, ByVal TransitionDuration As Double)

    ''' <summary>
    ''' Only stores the type. It neither repaints nor reloads the thumbnail overlay.
    ''' </summary>
    Public Property MediaType() As SRCTypes
        Get
            Return myMediaType
        End Get
        Set(ByVal value As SRCTypes)
            myMediaType = value
        End Set
    End Property


    Public Property LoopAlways() As Boolean
        Get
            Return myLoopAlways
        End Get
        Set(value As Boolean)
            myLoopAlways = value
            ' The value is always stored, but listeners are told only when the slot holds
            ' something. Setting it on an empty slot stays silent.
            Select Case myMediaType
                Case SRCTypes.None
                Case Else
                    RaiseEvent clsMediaBtnUpdate_Loop(Me.Tag, myLoopAlways)
            End Select
        End Set
    End Property

    Public Event clsMediaBtnUpdate_Loop(ByVal SrcTagNumber As String, ByVal Loops As Boolean)

    Public Property ShowBug() As Boolean
        Get
            Return Me.myShowBug
        End Get
        Set(value As Boolean)
            Me.myShowBug = value
            ' Raised on every assignment, even when the value is unchanged.
            RaiseEvent clsMediaBtnUpdate_BugOverlay(Me.Tag, myShowBug)
        End Set
    End Property

    Public Event clsMediaBtnUpdate_BugOverlay(ByVal SrcTagNumber As String, ByVal ShowBug As Boolean)


    ''' <summary>
    ''' No repaint happens here; the audio icon reflects the value at the next paint of the
    ''' thumbnail.
    ''' </summary>
    Public Property RenderAudio() As Boolean
        Get
            Return Me.myRenderAudio
        End Get
        Set(value As Boolean)
            Me.myRenderAudio = value
        End Set
    End Property

    Public Property ShowPropertyIcons() As Boolean
        Get
            Return Me._ShowPropIcons
        End Get
        Set(value As Boolean)
            Me._ShowPropIcons = value
        End Set
    End Property

    Public Property ResizeMethod() As Integer
        Get
            Return Me.myResizeMethod
        End Get
        Set(value As Integer)
            Me.myResizeMethod = value
        End Set
    End Property

    ''' <summary>
    ''' Each icon is created in its own Try, so one missing resource does not stop the others from
    ''' loading.
    ''' </summary>
    Private Sub loadResources()
        Try : Resource_Background = New Bitmap(My.Resources._Background, New Size(PropertyIconWidth, PropertyIconWidth))
        Catch ex As Exception : Resource_Background = Nothing : End Try
        Try : Resource_Foreground = New Bitmap(My.Resources._Foreground, New Size(PropertyIconWidth, PropertyIconWidth))
        Catch ex As Exception : Resource_Foreground = Nothing : End Try
        Try : Resource_mobius32 = New Bitmap(My.Resources.mobius32, New Size(PropertyIconWidth, PropertyIconWidth))
        Catch ex As Exception : Resource_mobius32 = Nothing : End Try
        Try : Resource_x1_32 = New Bitmap(My.Resources.x1_32, New Size(PropertyIconWidth, PropertyIconWidth))
        Catch ex As Exception : Resource_x1_32 = Nothing : End Try
        Try : Resource_AudioOn32 = New Bitmap(My.Resources._AudioOn32, New Size(PropertyIconWidth, PropertyIconWidth))
        Catch ex As Exception : Resource_AudioOn32 = Nothing : End Try
        Try : Resource_AudioOff32 = New Bitmap(My.Resources._AudioOff32, New Size(PropertyIconWidth, PropertyIconWidth))
        Catch ex As Exception : Resource_AudioOff32 = Nothing : End Try
        Try : Resource_Empty = New Bitmap(My.Resources.Empty, New Size(PropertyIconWidth, PropertyIconWidth))
        Catch ex As Exception : Resource_Empty = Nothing : End Try
    End Sub

    ''' <summary>
    ''' Uses a quarter of the thumbnail width; for example, a width of 120 gives 30-pixel icons.
    ''' Widths below 4 keep the previous size.
    ''' </summary>
    Private Sub SetPropertyIconWidth()
        If Not Me.picbox_ThumbNail Is Nothing Then
            Dim myWidth As Integer = Me.picbox_ThumbNail.Width
            If myWidth >= 4 Then
                Me.PropertyIconWidth = myWidth / 4
            End If
        End If
    End Sub

#Region "Constructor"
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.lblDesc.Text = ""
        'optimize drawing performance
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        ' One shared StringFormat, reused by every label paint instead of being created per paint.
        Me.sFormat = New StringFormat
        With Me.sFormat
            .Alignment = StringAlignment.Center
            .LineAlignment = StringAlignment.Center
            .FormatFlags = StringFormatFlags.NoWrap
            .Trimming = StringTrimming.EllipsisCharacter
        End With
        ' Must run after InitializeComponent, which creates picbox_ThumbNail, and before
        ' loadResources, so the icons are scaled to the computed width.
        SetPropertyIconWidth()
        loadResources()
    End Sub
#End Region

#Region "Mouse_Interactivity"
    Event _MouseHover(sender As Object, e As EventArgs)
    Event _MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    ''' <summary>
    ''' Starts at DateTime's default value, so the first mouse-up always passes the 500 ms throttle.
    ''' </summary>
    Dim myLastClickTime As DateTime
    Event _DoubleClick(sender As Object, e As EventArgs)
    Event _Click(sender As Object, e As EventArgs)
    
    ''' <summary>
    ''' Rebuilds the thumbnail from the stored path with the current type overlay, then repaints the
    ''' whole control.
    ''' </summary>
    Public Sub picbox_ThumbNail_Refresh()
        setThumbnail()
        'call own refresh to update images weird offsets
        Me.Refresh()
    End Sub

    Private Sub Gbox_MouseDown(sender As Object, e As MouseEventArgs) Handles Gbox.MouseDown
        'in Gbox, the base gradient box, mouse-clicks are passed down to the underlying control.
        'Therefore all mouse-interaction is optimized below.
    End Sub

    ''' <summary>
    ''' Armed by a Ctrl+press on a non-empty slot and consumed by the very next mouse move, which
    ''' starts the drag.
    ''' </summary>
    Dim b_DnD_MouseDown As Boolean = False
    
    ''' <summary>
    ''' The label and thumbnail cover the control, so their presses are routed to the control's
    ''' handler to act as one button.
    ''' </summary>
    Private Sub lblDesc_MouseDown(sender As Object, e As MouseEventArgs) Handles lblDesc.MouseDown
        Me.ucMediaBtn_MouseDown(sender, e)
    End Sub

    Private Sub picbox_ThumbNail_MouseDown(sender As Object, e As MouseEventArgs) Handles picbox_ThumbNail.MouseDown
        Me.ucMediaBtn_MouseDown(sender, e)
    End Sub


    Private Sub ucMediaBtn_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        'add a D&D trigger when pressing the CTRL-Key
        If (Control.ModifierKeys = Keys.Control Or Control.ModifierKeys = Keys.ControlKey) Then
            If Me.myMediaType <> SRCTypes.None Then b_DnD_MouseDown = True
        End If
    End Sub

    Private Sub lblDesc_MouseMove(sender As Object, e As MouseEventArgs) Handles lblDesc.MouseMove
        Me.ucMediaBtn_MouseMove(sender, e)
    End Sub

    Private Sub picbox_ThumbNail_MouseMove(sender As Object, e As MouseEventArgs) Handles picbox_ThumbNail.MouseMove
        Me.ucMediaBtn_MouseMove(sender, e)
    End Sub


    ''' <summary>
    ''' The first move after an armed press starts a drag whose data is the Tag as text. The flag is
    ''' cleared after every move, so one press starts at most one drag.
    ''' </summary>
    Private Sub ucMediaBtn_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        If b_DnD_MouseDown Then
            Me.DoDragDrop(CStr(Me.Tag), DragDropEffects.Copy)
        End If
        b_DnD_MouseDown = False
    End Sub


    Private Sub lblDesc_DragEnter(sender As Object, e As DragEventArgs) Handles lblDesc.DragEnter
        Me.ucMediaBtn_DragEnter(sender, e)
    End Sub

    Private Sub picbox_ThumbNail_DragEnter(sender As Object, e As DragEventArgs) Handles picbox_ThumbNail.DragEnter
        Me.ucMediaBtn_DragEnter(sender, e)
    End Sub

    Private Sub ucMediaBtn_DragEnter(sender As Object, e As DragEventArgs) Handles Me.DragEnter
        'when dragging data into a button, we need to detect whether
        'a) if it is being dropped from another memory slot button (includes Playlist slots)
        'b) if it is a mediaitem being dropped from another part in the user-interface
        'c) it is a file being dropped in from the windows explorer
        'e.data.getdatapresent(dataformats.tex) indicates a drag from a media-item or member
        'e.data.getdatapresent(dataformats.filedrop) indicates a win-explorer drop

        If e.Data.GetDataPresent(DataFormats.Text) Then
            ' KeyState 9 is the left button (1) plus Ctrl (8). Only that exact combination gives
            ' Copy; any other text drag shows Move.
            If e.KeyState = 9 Then  'while pressing Control
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.Move
            End If
        ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) Then

        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub lblDesc_DragDrop(sender As Object, e As DragEventArgs) Handles lblDesc.DragDrop
        Me.ucMediaBtn_DragDrop(sender, e)
    End Sub

    Private Sub picbox_ThumbNail_DragDrop(sender As Object, e As DragEventArgs) Handles picbox_ThumbNail.DragDrop
        Me.ucMediaBtn_DragDrop(sender, e)
    End Sub

    ''' <summary>
    ''' The dropped text is the source button's Tag. An empty slot asks frmUI to move the source
    ''' clip into this Tag, and a Linked slot asks frmUI to add the source to its link list. Drops
    ''' on any other type are ignored.
    ''' </summary>
    Private Sub ucMediaBtn_DragDrop(sender As Object, e As DragEventArgs) Handles Me.DragDrop
        'data-objects are passed as tag-numbers from the desired
        If e.Data.GetDataPresent(DataFormats.Text) Then
            If IsNumeric(e.Data.GetData(DataFormats.Text)) Then ' DataObject.getdata = integer
                'if the current mediatype is "none", then move/copy a clip into this slot
                If myMediaType = SRCTypes.None Then
                    ' -1 acts as the "no value" marker. A number too large for Integer overflows,
                    ' keeps -1 and is skipped, and negative numbers are skipped the same way.
                    Dim DragValue As Integer = -1
                    Try
                        DragValue = e.Data.GetData(DataFormats.Text)
                    Catch ex As OverflowException
                    End Try
                    If DragValue >= 0 Then frmUI.MoveButton(DragValue, Me.Tag)
                ElseIf myMediaType = SRCTypes.Linked Then
                    Dim DragValue As Integer = -1
                    Try
                        DragValue = e.Data.GetData(DataFormats.Text)
                    Catch ex As OverflowException
                    End Try
                    If DragValue >= 0 Then frmUI.AddItemToLinkButton(DragValue, Me.Tag)
                End If
            End If

        ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' it is a file being dragged
        End If
    End Sub

    Private Sub picbox_ThumbNail_MouseEnter(sender As Object, e As EventArgs) Handles picbox_ThumbNail.MouseEnter
        Me.Gbox.Highlighted_MouseOver = True
        Me.Refresh()
    End Sub
    Private Sub picbox_ThumbNail_MouseLeave(sender As Object, e As EventArgs) Handles picbox_ThumbNail.MouseLeave
        Me.Gbox.Highlighted_MouseOver = False
        ' Leaving also clears a search highlight, so a found button returns to normal once the
        ' pointer passes over it.
        Me.Gbox.Highlighted_SearchResult = False
        Me.Refresh()
    End Sub
    Private Sub picbox_ThumbNail_MouseHover(sender As Object, e As EventArgs) Handles picbox_ThumbNail.MouseHover
        Me.Gbox.Highlighted_MouseOver = True
    End Sub
    Private Sub picbox_ThumbNail_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picbox_ThumbNail.MouseUp
        'limit the number of mouse-clicks to save system resources on button-sweeps!!!
        If Now > myLastClickTime.AddMilliseconds(500) Then
            'minimum 0.5sec delay between two consecutive clicks to be considered valid
            myLastClickTime = Now : RaiseEvent _MouseUp(sender, e)
        End If
    End Sub
    Private Sub picbox_ThumbNail_DoubleClick(sender As Object, e As EventArgs) Handles picbox_ThumbNail.DoubleClick
        RaiseEvent _DoubleClick(sender, e)
    End Sub
    Private Sub picbox_ThumbNail_Click(sender As Object, e As EventArgs) Handles picbox_ThumbNail.Click
        RaiseEvent _Click(sender, e)
    End Sub


#End Region

#Region "Click_Events"
    ''' <summary>
    ''' Toggles through the property rather than the field, so the loop event fires for non-empty
    ''' slots.
    ''' </summary>
    Private Sub picbox_loop_Click(sender As Object, e As EventArgs)
        If Me.LoopAlways Then
            Me.LoopAlways = False
        Else
            Me.LoopAlways = True
        End If
    End Sub

    ''' <summary>
    ''' Toggles through the property so clsMediaBtnUpdate_BugOverlay is raised with the new state.
    ''' </summary>
    Private Sub picbox_Bug_Click(sender As Object, e As EventArgs)
        If ShowBug Then
            ShowBug = False
        Else
            ShowBug = True
        End If
    End Sub

#End Region

#Region "Custom_Drawing"
    ''' <summary>
    ''' Cached fill brush for the label, created lazily in lblDesc_Paint and reset to Nothing by the
    ''' colour setters.
    ''' </summary>
    Private LabelBrush As SolidBrush = Nothing

    ''' <summary>
    ''' Fills the whole label with the style's colour, then draws the label text in white with 2
    ''' pixels of inset on each side. A failure while filling skips the text.
    ''' </summary>
    Private Sub lblDesc_Paint(sender As Object, e As PaintEventArgs) Handles lblDesc.Paint
        Dim SkipBlockDrawing As Boolean = False
        Dim tmpColor As Color = Color.Black
        'custom drawing for the object's text
        If LabelBrush Is Nothing Then
            If Me.UseDefaultStyle Then
                tmpColor = Me.myChannelColor
            Else
                tmpColor = Me.myUserColor
            End If
            LabelBrush = New SolidBrush(tmpColor)
        End If

        If Not e Is Nothing Then
            Try
                e.Graphics.FillRectangle(LabelBrush, New Rectangle(0, 0, lblDesc.Width, lblDesc.Height))
            Catch ex As Exception
                SkipBlockDrawing = True
            End Try
            If Not SkipBlockDrawing Then
                e.Graphics.TextRenderingHint = TextRenderingHint.AntiAlias
                e.Graphics.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
                e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                Try
                    e.Graphics.DrawString(myThumbNailLabel, glob_Font_12, Brushes.White, New RectangleF(2, 0, (lblDesc.Width - 4), lblDesc.Height), sFormat)
                Catch ex As Exception
                    SkipBlockDrawing = True
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Up to three icons are drawn unscaled along the top edge, at x = 10, then each next slot one
    ''' icon width plus 1 pixel further right. With 30-pixel icons they sit at 10, 41 and 72.
    ''' </summary>
    Private Sub picbox_ThumbNail_Paint(sender As Object, e As PaintEventArgs) Handles picbox_ThumbNail.Paint
        If Me._ShowPropIcons Then
            If Not Me.MediaType = SRCTypes.None Then
                Dim PropIconXs(2) As Integer
                PropIconXs(0) = 10 : PropIconXs(1) = PropIconXs(0) + PropertyIconWidth + 1 : PropIconXs(2) = PropIconXs(1) + PropertyIconWidth + 1
                'draw clip- and global-fade icons
                If Me.MediaType = SRCTypes.Image Or Me.MediaType = SRCTypes.Playlist Or Me.MediaType = SRCTypes.Video Or Me.MediaType = SRCTypes.VideoPlaylist Or Me.MediaType = SRCTypes.BugPlaylist Or Me.MediaType = SRCTypes.Template Then 'playlists hold images or videos so icons must be displayed for them, too
                    ' The first slot shows the Background icon when the bug overlay is on, and the
                    ' Foreground icon otherwise.
                    If Me.ShowBug Then
                        If Not Me.Resource_Background Is Nothing Then
                            Try : e.Graphics.DrawImageUnscaled(Me.Resource_Background, New Point(PropIconXs(0), 0))
                            Catch ex As Exception : End Try
                        End If
                    Else
                        If Not Me.Resource_Foreground Is Nothing Then
                            Try : e.Graphics.DrawImageUnscaled(Me.Resource_Foreground, New Point(PropIconXs(0), 0))
                            Catch ex As Exception : End Try
                        End If
                    End If
                End If
                'draw renderloop icon
                If Me.myMediaType = SRCTypes.Image Or Me.myMediaType = SRCTypes.Playlist Or Me.myMediaType = SRCTypes.Video Or Me.myMediaType = SRCTypes.VideoPlaylist Then
                    If Me.LoopAlways Then
                        If Not Me.Resource_mobius32 Is Nothing Then
                            Try : e.Graphics.DrawImageUnscaled(Me.Resource_mobius32, New Point(PropIconXs(1), 0))
                            Catch ex As Exception : End Try
                        End If
                    Else
                        If Not Me.Resource_x1_32 Is Nothing Then
                            Try : e.Graphics.DrawImageUnscaled(Me.Resource_x1_32, New Point(PropIconXs(1), 0))
                            Catch ex As Exception : End Try
                        End If
                    End If
                End If
                'draw mute-icon 
                If Me.MediaType = SRCTypes.Playlist Or Me.MediaType = SRCTypes.Video Or Me.MediaType = SRCTypes.VideoPlaylist Then
                    If Me.RenderAudio Then
                        If Not Me.Resource_AudioOn32 Is Nothing Then
                            Try : e.Graphics.DrawImageUnscaled(Me.Resource_AudioOn32, New Point(PropIconXs(2), 0))
                            Catch ex As Exception : End Try
                        End If
                    Else
                        If Not Me.Resource_AudioOff32 Is Nothing Then
                            Try : e.Graphics.DrawImageUnscaled(Me.Resource_AudioOff32, New Point(PropIconXs(2), 0))
                            Catch ex As Exception : End Try

                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub lblDesc_DoubleClick(sender As Object, e As EventArgs) Handles lblDesc.DoubleClick
        ShowClipProperties()
    End Sub

#End Region
   
    ''' <summary>
    ''' Opens the modal properties dialog for filled slots that are not Linked. The dialog gets this
    ''' button's Tag and type, and MatchToButton must run before ShowDialog so the dialog starts
    ''' from this button's settings.
    ''' </summary>
    Public Sub ShowClipProperties()
        If Me.MediaType <> SRCTypes.None And Not Me.MediaType = SRCTypes.Linked Then
            If Not (Me Is Nothing Or Me.IsDisposed) Then
                'opens the "MediaBtn Properties" window
                Using dia As New diaMediaBtnOptions
                    dia.iSelectedBtn = Me.Tag
                    dia.SelectedType = Me.MediaType()
                    dia.MatchToButton()
                    dia.ShowDialog(Me)
                    dia.Close()
                    dia.Dispose()
                End Using
            End If
        End If
    End Sub

End Class
