' Shows one media button as a tile: a thumbnail picture with up to three property icons painted on
' top, above a gradient caption label. Most property setters store a value and either repaint or
' raise an event carrying CStr(Me.Tag), so a host can update the matching button. Holding Ctrl
' alone while pressing on a non-empty tile, then moving the mouse, starts a drag whose text is the
' tile's Tag. Dropping that numeric text on an empty tile calls frmUI.MoveButton, and dropping it
' on a Linked tile adds the source's GUID to the target's LinkedGUIDList in glob_ButtonPage and
' saves the page. The caption label and thumbnail pass their mouse and drag events to the
' control's own handlers, so the whole tile acts as one target, and Tag must hold an
' integer-convertible value because CInt(Me.Tag) is used as a button index.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D

Public Class ucMediaBtn

    ''' <summary>
    ''' MediaType takes these values and decides which overlays and icons are painted, what a drop
    ''' does and whether the properties dialog opens. The numbers are explicit, 9 is not defined and
    ''' Playlist sits at 255.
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

    ''' <summary>
    ''' The public field and SRCPath read and write the same storage, so a change made through
    ''' either one is seen through both.
    ''' </summary>
    Public mySRCPAth As String = "" 'is actually the GUID now
    Public Property SRCPath As String
        Get
            Return mySRCPAth
        End Get
        Set(ByVal value As String)
            mySRCPAth = value
        End Set
    End Property
    Dim MyThumbNailPath As String = ""

    ''' <summary>
    ''' Only the setter draws, so set MediaType before ThumbNailPath. A later MediaType change does
    ''' not redraw the thumbnail overlay.
    ''' </summary>
    Public Property ThumbNailPath As String
        Get
            Return MyThumbNailPath
        End Get
        Set(ByVal value As String)
            ' If the trimmed path is empty or the file does not exist, the new path is still
            ' stored but the picture box keeps its old image.
            MyThumbNailPath = value.Trim
            If MyThumbNailPath <> "" AndAlso IO.File.Exists(MyThumbNailPath) Then
                Using NormalImage As New Bitmap(MyThumbNailPath)
                    ' The canvas is the picture box's size and the source image is drawn unscaled
                    ' at the top-left, so a larger image is cropped to the box. Stretch layout
                    ' then only matters if the box is resized later.
                    Using TmpImage As New Bitmap(picbox_ThumbNail.Width, picbox_ThumbNail.Height, Imaging.PixelFormat.Format32bppRgb)
                        Using mygraph As Graphics = Graphics.FromImage(TmpImage)
                            'Draw Image
                            mygraph.DrawImageUnscaled(NormalImage, New Point(0, 0))
                            'Draw Overlay
                            If MediaType = SRCTypes.Image Then
                                mygraph.DrawImageUnscaled(My.Resources.overlay_img, New Point(0, 0))
                            ElseIf MediaType = SRCTypes.Video Then
                                mygraph.DrawImageUnscaled(My.Resources.overlay_video, New Point(0, 0))
                            End If
                            'display image
                            Dim oldImage As Image = picbox_ThumbNail.BackgroundImage
                            ' A clone is assigned because TmpImage is disposed when its Using
                            ' block ends. The old background is disposed only after the swap, so
                            ' the box never points at a disposed image.
                            picbox_ThumbNail.BackgroundImage = DirectCast(TmpImage.Clone(), Image)
                            If oldImage IsNot Nothing Then oldImage.Dispose()
                            picbox_ThumbNail.BackgroundImageLayout = ImageLayout.Stretch
                            picbox_ThumbNail.Refresh()
                            mygraph.Dispose()
                        End Using

                        TmpImage.Dispose()
                    End Using

                    NormalImage.Dispose()
                End Using
            End If
        End Set
    End Property


    ''' <summary>
    ''' The default, channel and user colors all start at the same mid grey, so both frame and
    ''' caption look neutral until a color is set.
    ''' </summary>
    Dim myDefaultGrey As Color = Color.FromArgb(255, 164, 164, 164)
    Dim myChannelColor As Color = Color.FromArgb(255, 164, 164, 164)
    Dim myUserColor As Color = Color.FromArgb(255, 164, 164, 164)
    ''' <summary>
    ''' Swaps the two color roles. When True, the caption gradient uses the channel color and the
    ''' Gbox frame uses the user color. When False, the roles are reversed. Changing this field does
    ''' not repaint anything.
    ''' </summary>
    Public UseDefaultStyle As Boolean = True
    Dim myThumbNailLabel As String = ""
    Public Property ThumbNailLabel As String
        Get
            Return myThumbNailLabel
        End Get
        Set(value As String)
            myThumbNailLabel = value
            ' The caption is drawn by lblDesc_Paint from myThumbNailLabel, not from the label's
            ' Text, so a forced repaint is what makes the new label visible.
            lblDesc.Refresh()
        End Set
    End Property
    Public Property ChannelColor As Color
        Get
            ' In non-default style the setter writes the channel color into Gbox.FrameColor, so
            ' the getter reads it back from the frame.
            If UseDefaultStyle Then
                Return myChannelColor
            Else
                Return Gbox.FrameColor
            End If
        End Get
        Set(value As Color)
            myChannelColor = value

            If UseDefaultStyle Then
                Me.lblDesc.Invalidate(lblDesc.Region)
            Else
                Gbox.FrameColor = myChannelColor
                Gbox.Invalidate(Gbox.Region)
            End If
        End Set
    End Property
    Public Property UserColor As Color
        Get
            Return myUserColor
        End Get
        Set(value As Color)
            ' The user color goes to the frame in default style and to the caption gradient
            ' otherwise, which mirrors ChannelColor.
            myUserColor = value
            If UseDefaultStyle Then
                Gbox.FrameColor = myUserColor
                Gbox.Invalidate(Gbox.Region)
            Else
                Me.lblDesc.Invalidate(lblDesc.Region)
            End If
        End Set
    End Property

#Region "Properties"
    Dim myTransitionName As String = ""
    Dim myTransitionCurve As String = ""
    ''' <summary>
    ''' The default is used until a positive value is assigned, because TransitionDuration ignores
    ''' zero and negative values.
    ''' </summary>
    Dim myTransitionDuration As Double = 0.5
    Public Property TransitionName As String
        Get
            Return myTransitionName
        End Get
        Set(value As String)
            myTransitionName = value
            ' All three transition setters raise the same event with all three current values, so
            ' a handler always receives a complete set. Assigning name, curve and duration in a
            ' row raises three events.
            RaiseEvent clsMediaBtnUpdate_Transition(CStr(Me.Tag), myTransitionName, myTransitionCurve, myTransitionDuration)
        End Set
    End Property
    Public Property TransitionCurve As String
        Get
            Return myTransitionCurve
        End Get
        Set(value As String)
            myTransitionCurve = value
            RaiseEvent clsMediaBtnUpdate_Transition(CStr(Me.Tag), myTransitionName, myTransitionCurve, myTransitionDuration)
        End Set
    End Property
    Public Property TransitionDuration As Double
        Get
            Return myTransitionDuration
        End Get
        Set(value As Double)
            ' A value of zero or less is dropped silently: the old duration stays and no event is
            ' raised.
            If value > 0 Then
                myTransitionDuration = value
                RaiseEvent clsMediaBtnUpdate_Transition(CStr(Me.Tag), myTransitionName, myTransitionCurve, myTransitionDuration)
            End If
        End Set
    End Property
    Public Event clsMediaBtnUpdate_Transition(ByVal SrcTagNumber As String, ByVal TransitionName As String, ByVal TransitionCurve As String, ByVal TransitionDuration As Double)
    Dim myMediaType As SRCTypes = SRCTypes.None
    ''' <summary>
    ''' Raises no event and triggers no repaint. Icons change on the next paint and the thumbnail
    ''' overlay changes only when ThumbNailPath is set again.
    ''' </summary>
    Public Property MediaType As SRCTypes
        Get
            Return myMediaType
        End Get
        Set(value As SRCTypes)
            myMediaType = value
        End Set
    End Property
    Dim myLoopAlways As Boolean
    Public Property LoopAlways As Boolean
        Get
            Return myLoopAlways
        End Get
        Set(value As Boolean)
            myLoopAlways = value
            ' While MediaType is None the value is stored but the host is not told. For example,
            ' setting LoopAlways on an empty tile raises nothing.
            If myMediaType <> SRCTypes.None Then RaiseEvent clsMediaBtnUpdate_Loop(CStr(Me.Tag), myLoopAlways)
        End Set
    End Property
    Public Event clsMediaBtnUpdate_Loop(ByVal SrcTagNumber As String, ByVal Loops As Boolean)

    Dim myShowBug As Boolean
    Public Property ShowBug As Boolean
        Get
            Return myShowBug
        End Get
        Set(value As Boolean)
            myShowBug = value
            ' Unlike LoopAlways, the bug overlay event is raised whatever the media type is.
            RaiseEvent clsMediaBtnUpdate_BugOverlay(CStr(Me.Tag), myShowBug)
        End Set
    End Property
    Public Event clsMediaBtnUpdate_BugOverlay(ByVal SrcTagNumber As String, ByVal ShowBug As Boolean)
    Dim myRenderAudio As Boolean = True
    Public Property RenderAudio As Boolean
        Get
            Return myRenderAudio
        End Get
        Set(value As Boolean)
            ' No event is raised. The value only chooses the audio on/off icon on the next
            ' thumbnail paint.
            myRenderAudio = value
        End Set
    End Property
    Dim _ShowPropIcons As Boolean = True
    Public Property ShowPropertyIcons As Boolean
        Get
            Return _ShowPropIcons
        End Get
        Set(value As Boolean)
            ' Takes effect on the next paint of the thumbnail. The setter does not invalidate it.
            _ShowPropIcons = value
        End Set
    End Property
    Dim myResizeMethod As Integer = 0
    Public Property ResizeMethod As Integer
        Get
            Return myResizeMethod
        End Get
        Set(value As Integer)
            myResizeMethod = value
        End Set
    End Property
#End Region


    ''' <summary>
    ''' The label and thumbnail cover the control, so forwarding their presses lets Ctrl plus a
    ''' press anywhere on the tile arm a drag. The sender passed on is the child control.
    ''' </summary>
    Private Sub lblDesc_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles lblDesc.MouseDown
        ucMediaBtn_MouseDown(sender, e)
    End Sub

    Private Sub picbox_ThumbNail_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles picbox_ThumbNail.MouseDown
        ucMediaBtn_MouseDown(sender, e)
    End Sub

    ''' <summary>
    ''' Armed by a Ctrl press on a non-empty tile and used up by the very next mouse move, whether
    ''' or not that move starts a drag.
    ''' </summary>
    Dim b_DnD_MouseDown As Boolean = False

    Private Sub ucMediaBtn_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' ModifierKeys must equal Keys.Control exactly, so Ctrl+Shift or Ctrl+Alt does not arm a
        ' drag.
        If Control.ModifierKeys = Keys.Control Or Control.ModifierKeys = Keys.ControlKey Then
            ' Empty tiles cannot be dragged.
            If myMediaType <> SRCTypes.None Then
                b_DnD_MouseDown = True
            End If
        End If
    End Sub

    Private Sub lblDesc_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lblDesc.MouseMove
        ucMediaBtn_MouseMove(sender, e)
    End Sub

    Private Sub picbox_ThumbNail_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles picbox_ThumbNail.MouseMove
        ucMediaBtn_MouseMove(sender, e)
    End Sub

    Private Sub ucMediaBtn_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' DoDragDrop blocks until the drop finishes or is cancelled. The payload is the Tag as
        ' text, which ucMediaBtn_DragDrop later parses as the source button index.
        If b_DnD_MouseDown Then
            Me.DoDragDrop(CStr(Me.Tag), DragDropEffects.Copy)
        End If
        ' Cleared on every move, so each Ctrl press starts at most one drag, and an unarmed move
        ' just leaves the flag False.
        b_DnD_MouseDown = False
    End Sub

    Private Sub lblDesc_DragEnter(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles lblDesc.DragEnter
        ucMediaBtn_DragEnter(sender, e)
    End Sub

    Private Sub picbox_ThumbNail_DragEnter(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles picbox_ThumbNail.DragEnter
        ucMediaBtn_DragEnter(sender, e)
    End Sub
    ''' <summary>
    ''' Text data is accepted and any other data gets no effect. The FileDrop branch leaves Effect
    ''' as it arrived.
    ''' </summary>
    Private Sub ucMediaBtn_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        If e.Data.GetDataPresent(DataFormats.Text) Then
            ' KeyState 9 is the left mouse button (1) plus Ctrl (8), which gives Copy. Any other
            ' combination, such as a plain left drag (1), gives Move. ucMediaBtn_DragDrop does not
            ' look at which effect was chosen.
            If e.KeyState = 9 Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.Move
            End If
        ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) Then

        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub lblDesc_DragDrop(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles lblDesc.DragDrop
        ucMediaBtn_DragDrop(sender, e)
    End Sub

    Private Sub picbox_ThumbNail_DragDrop(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles picbox_ThumbNail.DragDrop
        ucMediaBtn_DragDrop(sender, e)
    End Sub
    Private Sub ucMediaBtn_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        If e.Data.GetDataPresent(DataFormats.Text) Then
            ' IsNumeric also accepts decimals and negatives. For example, "2.5" passes and CInt
            ' rounds it to the even number 2, while "-1" converts to -1 and is then ignored by the
            ' >= 0 check.
            If IsNumeric(e.Data.GetData(DataFormats.Text)) Then
                ' What the drop does depends on the destination: an empty tile moves the source
                ' button here, a Linked tile links it, and any other type does nothing.
                If myMediaType = SRCTypes.None Then
                    Dim iSRCIndex As Integer = -1

                    ' Numeric text beyond Integer range, such as "9999999999", makes CInt throw
                    ' OverflowException. The index then stays -1, so the drop is ignored.
                    Try
                        iSRCIndex = CInt(e.Data.GetData(DataFormats.Text))
                    Catch ex As OverflowException
                    End Try

                    If iSRCIndex >= 0 Then
                        ' The source index comes from the dragged text and the destination index
                        ' is this tile's own Tag.
                        frmUI.MoveButton(iSRCIndex, CInt(Me.Tag))
                    End If
                ElseIf myMediaType = SRCTypes.Linked Then
                    Dim iSRCIndex As Integer = -1

                    Try
                        iSRCIndex = CInt(e.Data.GetData(DataFormats.Text))
                    Catch ex As OverflowException
                    End Try

                    If iSRCIndex >= 0 Then
                        AddToLinkButton(iSRCIndex, CInt(Me.Tag))
                    End If
                End If
            End If
        ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) Then
        End If
    End Sub

    ''' <summary>
    ''' Looks up the source button's GUID by index in glob_ButtonPage.MediaButtons and adds it to
    ''' the destination entry's LinkedGUIDList if it is not already there. The page is saved through
    ''' frmUI.SaveButtonPage only when the list actually changed.
    ''' </summary>
    Private Sub AddToLinkButton(iSRCButonIndex As Integer, iDSTBtnIndex As Integer)
        If iDSTBtnIndex >= 0 AndAlso Not glob_ButtonPage Is Nothing AndAlso Not glob_ButtonPage.MediaButtons Is Nothing Then
            Dim srcButtonGUID As String = ""

            ' The source index is checked against the array length here, and the caller already
            ' rejects negative values. A source entry that is Nothing, or that has a blank GUID,
            ' adds nothing.
            If glob_ButtonPage.MediaButtons.Length > 0 AndAlso glob_ButtonPage.MediaButtons.Length > iSRCButonIndex AndAlso Not glob_ButtonPage.MediaButtons(iSRCButonIndex) Is Nothing Then
                srcButtonGUID = glob_ButtonPage.MediaButtons(iSRCButonIndex).ButtonGUID.Trim

                ' Checks the Linked type on the page's data entry, not on this control's
                ' MediaType, so both have to agree for a link to be added.
                If glob_ButtonPage.MediaButtons(iDSTBtnIndex).SRC_Type = clsMediaButton.SRCTypes.Linked And Not srcButtonGUID = "" Then
                    'check if this button is not already in the list before adding it
                    If Not glob_ButtonPage.MediaButtons(iDSTBtnIndex).LinkedGUIDList Is Nothing Then
                        Dim bIsAlreadyInList As Boolean = False
                        ' The comparison trims and upper-cases both sides, so " ab12 " and "AB12"
                        ' count as the same GUID and no duplicate is added.
                        For Each myGUID As String In glob_ButtonPage.MediaButtons(iDSTBtnIndex).LinkedGUIDList
                            If srcButtonGUID.Trim.ToUpper = myGUID.Trim.ToUpper Then
                                bIsAlreadyInList = True
                            End If
                        Next

                        If Not bIsAlreadyInList Then
                            'Not in list, we can add it
                            glob_ButtonPage.MediaButtons(iDSTBtnIndex).LinkedGUIDList.Add(srcButtonGUID)

                            'Save Page
                            frmUI.SaveButtonPage(False, True)
                        End If
                    Else
                        ' A destination with no list yet gets a new one holding just this GUID,
                        ' which is always a change, so the page is saved.
                        glob_ButtonPage.MediaButtons(iDSTBtnIndex).LinkedGUIDList = New List(Of String)
                        glob_ButtonPage.MediaButtons(iDSTBtnIndex).LinkedGUIDList.Add(srcButtonGUID)

                        'Save Page
                        frmUI.SaveButtonPage(False, True)
                    End If
                End If
            End If
        End If

    End Sub

#Region "Mouse Functions"


    Private Sub picbox_ThumbNail_MouseEnter(sender As System.Object, e As System.EventArgs) Handles picbox_ThumbNail.MouseEnter
        ' Hover and enter both set the highlight and leave clears it. Refresh repaints the whole
        ' control at once so the frame follows the pointer.
        Gbox.Highlighted = True
        Me.Refresh()
    End Sub

    Private Sub picbox_ThumbNail_MouseLeave(sender As System.Object, e As System.EventArgs) Handles picbox_ThumbNail.MouseLeave
        Gbox.Highlighted = False
        Me.Refresh()
    End Sub

    Private Sub picbox_ThumbNail_MouseHover(sender As Object, e As System.EventArgs) Handles picbox_ThumbNail.MouseHover
        Gbox.Highlighted = True
        Me.Refresh()
    End Sub

    Public Event _MouseHover(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Starts at DateTime.MinValue, so the first mouse-up is always passed on.
    ''' </summary>
    Dim myLastClickTime As DateTime

    Private Sub picbox_ThumbNail_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles picbox_ThumbNail.MouseUp
        ' Passes on at most one mouse-up per second. For example, ups at 0.0 s, 0.6 s and 1.2 s
        ' raise _MouseUp at 0.0 s and 1.2 s only, so the second click of a double-click is usually
        ' swallowed.
        If Now() > myLastClickTime.AddSeconds(1) Then
            myLastClickTime = Now()
            RaiseEvent _MouseUp(sender, e)
        End If
    End Sub

    Public Event _MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    Private Sub picbox_ThumbNail_DoubleClick(sender As Object, e As System.EventArgs) Handles picbox_ThumbNail.DoubleClick
        ' Clicks and double-clicks are passed on without the one-second limit, with the picture
        ' box as sender.
        RaiseEvent _DoubleClick(sender, e)
    End Sub

    Public Event _DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)

    Private Sub picbox_ThumbNail_Click(sender As Object, e As System.EventArgs) Handles picbox_ThumbNail.Click
        RaiseEvent _Click(sender, e)
    End Sub

    Public Event _Click(ByVal sender As Object, ByVal e As System.EventArgs)

#End Region

    ''' <summary>
    ''' Toggles through the property rather than the field, so the Loop event fires unless MediaType
    ''' is None.
    ''' </summary>
    Private Sub picbox_loop_Click(sender As Object, e As System.EventArgs)
        If LoopAlways Then
            LoopAlways = False
        Else
            LoopAlways = True
        End If
    End Sub

    ''' <summary>
    ''' Toggles through ShowBug so the bug overlay event is raised on every toggle.
    ''' </summary>
    Private Sub picbox_Bug_Click(sender As Object, e As System.EventArgs)
        If ShowBug Then
            ShowBug = False
        Else
            ShowBug = True
        End If
    End Sub

    ''' <summary>
    ''' The label's own Text is cleared because the caption is painted from ThumbNailLabel in
    ''' lblDesc_Paint.
    ''' </summary>
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        lblDesc.Text = ""

    End Sub

    ''' <summary>
    ''' Fills the label with a vertical gradient from the channel color (default style) or the user
    ''' color at the top to dark grey at the bottom. It then draws ThumbNailLabel in white, centred
    ''' on one line and cut with an ellipsis, inside a 2-pixel margin on each side.
    ''' </summary>
    Private Sub lblDesc_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles lblDesc.Paint
        Dim selectedColor As Color = Color.FromArgb(255, 48, 48, 48)
        Dim grBrush As LinearGradientBrush
        If UseDefaultStyle Then
            ' Both gradient points share the horizontal middle, so the color changes only from top
            ' to bottom. For example, a width of 75 gives 37.5, which CInt rounds to 38.
            grBrush = New LinearGradientBrush(New Point(CInt(lblDesc.Width / 2), 0), New Point(CInt(lblDesc.Width / 2), lblDesc.Height), myChannelColor, selectedColor)
        Else
            grBrush = New LinearGradientBrush(New Point(CInt(lblDesc.Width / 2), 0), New Point(CInt(lblDesc.Width / 2), lblDesc.Height), myUserColor, selectedColor)
        End If
        e.Graphics.FillRectangle(grBrush, New Rectangle(0, 0, lblDesc.Width, lblDesc.Height))
        grBrush.Dispose()
        grBrush = Nothing

        e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        e.Graphics.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

        Using mystringformat As New StringFormat
            With mystringformat
                .Alignment = StringAlignment.Center
                .LineAlignment = StringAlignment.Center
                .FormatFlags = StringFormatFlags.NoWrap
                .Trimming = StringTrimming.EllipsisCharacter
            End With
            e.Graphics.DrawString(myThumbNailLabel, modGlobals.glob_Font_12, Brushes.White, New RectangleF(2, 0, lblDesc.Width - 4, lblDesc.Height), mystringformat)
        End Using

        selectedColor = Nothing

    End Sub

    ''' <summary>
    ''' Paints up to three square icons along the top edge of the thumbnail for non-empty tiles: bug
    ''' state, loop state and audio state. Each icon is a quarter of the thumbnail width and they
    ''' are spaced one pixel apart.
    ''' </summary>
    Private Sub picbox_ThumbNail_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles picbox_ThumbNail.Paint
        If Not _ShowPropIcons Then Exit Sub
        If MediaType <> SRCTypes.None Then
            Dim myWidth As Integer = picbox_ThumbNail.Width
            ' Below 4 pixels nothing is drawn. For a width of 120, the icon size is 30 and the
            ' slots start at x = 10, 41 and 72.
            If myWidth >= 4 Then
                Dim i_IconWidth As Integer = CInt(myWidth / 4)

                Dim myIconXs(2) As Integer
                myIconXs(0) = 10
                myIconXs(1) = myIconXs(0) + i_IconWidth + 1
                myIconXs(2) = myIconXs(1) + i_IconWidth + 1
                Dim myIconY As Integer = 0

                Dim myTargetIconRect As Rectangle
                Dim mySource1IconRect As Rectangle
                Dim myIcon1 As Bitmap

                mySource1IconRect = New Rectangle()
                myTargetIconRect = New Rectangle()

                'BUG
                If MediaType = SRCTypes.Image Or MediaType = SRCTypes.Playlist Or MediaType = SRCTypes.Video Or MediaType = SRCTypes.VideoPlaylist Or MediaType = SRCTypes.BugPlaylist Or MediaType = SRCTypes.Template Then
                    If ShowBug Then
                        ' Each icon is copied into a new Bitmap for this paint and that copy is
                        ' disposed right after drawing.
                        myIcon1 = New Bitmap(My.Resources._Background)
                    Else
                        myIcon1 = New Bitmap(My.Resources._Foreground)
                    End If
                    If myIcon1 IsNot Nothing Then
                        mySource1IconRect = New Rectangle(New Point(0, 0), myIcon1.Size)
                        myTargetIconRect = New Rectangle(New Point(myIconXs(0), myIconY), New Size(i_IconWidth, i_IconWidth))
                        e.Graphics.DrawImage(myIcon1, myTargetIconRect, mySource1IconRect, GraphicsUnit.Pixel)
                        myIcon1.Dispose()
                        myIcon1 = Nothing
                    End If
                End If

                'LOOP
                If MediaType = SRCTypes.Image Or MediaType = SRCTypes.Playlist Or MediaType = SRCTypes.Video Or MediaType = SRCTypes.VideoPlaylist Then
                    Dim myIcon2 As Bitmap
                    If LoopAlways Then
                        myIcon2 = New Bitmap(My.Resources.mobius32)
                    Else
                        myIcon2 = New Bitmap(My.Resources.x1_32)
                    End If
                    If myIcon2 IsNot Nothing Then
                        mySource1IconRect = New Rectangle(New Point(0, 0), myIcon2.Size)
                        myTargetIconRect = New Rectangle(New Point(myIconXs(1), myIconY), New Size(i_IconWidth, i_IconWidth))
                        e.Graphics.DrawImage(myIcon2, myTargetIconRect, mySource1IconRect, GraphicsUnit.Pixel)
                        myIcon2.Dispose()
                        myIcon2 = Nothing
                    End If
                End If

                'AUDIO
                If MediaType = SRCTypes.Image Or MediaType = SRCTypes.Playlist Or MediaType = SRCTypes.Video Or MediaType = SRCTypes.VideoPlaylist Then
                    Dim myIcon3 As Bitmap
                    ' Image tiles draw the Empty resource in the audio slot instead of an on/off
                    ' icon, which keeps the slot layout the same as for other types.
                    If MediaType <> SRCTypes.Image Then
                        If RenderAudio Then
                            myIcon3 = New Bitmap(My.Resources._AudioOn32)
                        Else
                            myIcon3 = New Bitmap(My.Resources._AudioOff32)
                        End If
                    Else
                        myIcon3 = New Bitmap(CType(My.Resources.Empty.Clone, Bitmap))
                    End If
                    If myIcon3 IsNot Nothing Then
                        mySource1IconRect = New Rectangle(New Point(0, 0), myIcon3.Size)
                        myTargetIconRect = New Rectangle(New Point(myIconXs(2), myIconY), New Size(i_IconWidth, i_IconWidth))
                        e.Graphics.DrawImage(myIcon3, myTargetIconRect, mySource1IconRect, GraphicsUnit.Pixel)
                        myIcon3.Dispose()
                        myIcon3 = Nothing
                    End If
                End If

                myIconY = 0
                mySource1IconRect = Nothing
                myTargetIconRect = Nothing
                i_IconWidth = Nothing
                myIconXs = Nothing
            End If
            myWidth = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking the caption opens the properties dialog, while double-clicking the thumbnail
    ''' only raises _DoubleClick.
    ''' </summary>
    Private Sub lblDesc_DoubleClick(sender As System.Object, e As System.EventArgs) Handles lblDesc.DoubleClick
        ShowClipProperties()
    End Sub
#Region "Clip Properties"
    ''' <summary>
    ''' Opens diaMediaBtnOptions as a modal dialog owned by this control, for every type except None
    ''' and Linked. The dialog result is not used here, and the Using block disposes the form after
    ''' it closes.
    ''' </summary>
    Public Sub ShowClipProperties()
        If Not (MediaType = SRCTypes.None) And Not (MediaType = SRCTypes.Linked) Then
            If Me Is Nothing Or Me.IsDisposed Then Exit Sub

            Using frm As New diaMediaBtnOptions
                ' The button index and media type are set before MatchToButton is called, so the
                ' dialog is prepared for this tile before it is shown.
                frm.iSelectedBtn = CInt(Me.Tag)
                frm.SelectedType = Me.MediaType

                frm.MatchToButton()

                Dim myresult = frm.ShowDialog(Me)

                frm.Close()
                frm.Dispose()
            End Using
        End If
    End Sub
#End Region

End Class
