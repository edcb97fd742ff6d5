' Implements mouse editing of template graphic elements on a zoomable panel. On mouse down, a hit
' test picks an action: scale, stretch one edge, drag, or none. Throttled left-button moves are
' then sent to a handler that rewrites the selected element's location and rectangle, and mouse up
' clears the action. A separate thumbnail capture mode swaps in a red frame cursor; the next panel
' click grabs the screen under it into pbxThumbNail, which can be reset, saved as a BMP under
' MediaDir or loaded back. pPnl_Child_LastMouseDown, pnl_Child_MouseAction and
' bThumbnailCaptureMode carry state between these handlers.
Imports IxmeVik.clsGFXElement
Partial Public Class frmTemplate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Frees the icon handle that Bitmap.GetHicon creates; CreateFrameCursor calls it before making
    ''' a replacement so handles do not pile up.
    ''' </summary>
    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean
    ''' <summary>
    ''' HICON behind the current frame cursor, owned by this form until the next CreateFrameCursor
    ''' call; zero means none is outstanding.
    ''' </summary>
    Private myFrameCursorHandle As IntPtr = IntPtr.Zero

    Private Sub pnl_Child_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnl_Child.MouseDown
        ' While capture mode is on, a click on the panel takes the thumbnail instead of starting
        ' an edit action, so the selected element is not touched.
        If bThumbnailCaptureMode Then
            CaptureThumbnailImage()
            Exit Sub
        End If

        'Check and see where we are clicking ...
        pPnl_Child_LastMouseDown = e.Location

        'Compensate for the zoom of the panel
        Dim nZoomRatio As Decimal = 1
        ' Maps the click from panel pixels to template coordinates: at ZoomPercent 200 the ratio
        ' is 2, so a click at (300,100) is stored as (150,50); the quotient is rounded to an
        ' integer when assigned to the Point.
        nZoomRatio = pnl_Child.ZoomPercent / 100.0R
        pPnl_Child_LastMouseDown.X = pPnl_Child_LastMouseDown.X / nZoomRatio
        pPnl_Child_LastMouseDown.Y = pPnl_Child_LastMouseDown.Y / nZoomRatio

        ' Handle hit-testing happens only for a single selection and treats the element at
        ' SelectedObjIndex as the one being edited.
        If lstGfxObjs.SelectedIndices.Count = 1 Then
            'Is it inside an <image> tag object?  (only one item should be selected)
            If Not myGfxTemplate.GfxElements(SelectedObjIndex) Is Nothing Then
                'We are clicking and we are selecting a single object ...

                Dim bottomrightX As Int32 = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X + myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width - 5
                ' Every handle is a 10-pixel box centred on a point of the outline, with strict
                ' bounds; for an element at (100,50) sized 200x80 the bottom-right box accepts X
                ' 296..304 and Y 126..134.
                Dim bottomrightX_Plus10 As Int32 = bottomrightX + 10
                Dim bottomrightY As Int32 = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y + myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height - 5
                Dim bottomrightY_plus10 As Int32 = bottomrightY + 10

                ' Top-right box shares the bottom-right X range but is centred on the top edge, Y
                ' 46..54 in the example above.
                Dim toprightX As Int32 = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X + myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width - 5
                Dim toprightX_Plus10 As Int32 = toprightX + 10
                Dim toprightY As Int32 = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y - 5
                Dim toprightY_plus10 As Int32 = toprightY + 10

                ' Right-edge handle is centred on the vertical midpoint: 50 + 80/2 - 5 gives Y 85,
                ' so it accepts Y 86..94 at the same X range as the right corners.
                Dim rightmeridianX As Int32 = bottomrightX
                Dim rightmeridianX_Plus10 As Int32 = bottomrightX_Plus10
                Dim rightmeridianY As Int32 = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y + myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height / 2 - 5
                Dim rightmeridianY_Plus10 As Int32 = rightmeridianY + 10

                ' Bottom-edge handle is centred on the horizontal midpoint: 100 + 200/2 - 5 gives
                ' X 195, accepting X 196..204 at the bottom corner's Y range.
                Dim bottommeridianX As Int32 = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X + myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width / 2 - 5
                Dim bottommeridianX_Plus10 As Int32 = bottommeridianX + 10
                Dim bottommeridianY As Int32 = bottomrightY
                Dim bottommeridianY_plus10 As Int32 = bottommeridianY + 10

                ' Top-edge handle reuses the bottom-edge X range with the top-edge Y range.
                Dim topX As Int32 = bottommeridianX
                Dim topX_Plus10 As Int32 = bottommeridianX_Plus10
                Dim topY As Int32 = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y - 5
                Dim topY_Plus10 As Int32 = topY + 10

                ' Left-edge handle is centred on the left edge at the same height as the
                ' right-edge handle.
                Dim leftmeridianX As Int32 = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X - 5
                Dim leftmeridianX_Plus10 As Int32 = leftmeridianX + 10
                Dim leftmeridianY As Int32 = rightmeridianY
                Dim leftmeridianY_plus10 As Int32 = rightmeridianY_Plus10

                ' Tests run in this order and the first match wins, so on small elements where
                ' boxes overlap, a corner (Scale) beats an edge and any handle beats the interior
                ' drag.
                If pPnl_Child_LastMouseDown.X > bottomrightX And _
                        pPnl_Child_LastMouseDown.X < bottomrightX_Plus10 And _
                        pPnl_Child_LastMouseDown.Y > bottomrightY And _
                        pPnl_Child_LastMouseDown.Y < bottomrightY_plus10 Then
                    'Bottom Right corner selected ... 
                    'set the MouseButtonAction to Scale
                    pnl_Child_MouseAction = eMouseActions.Scale
                    Exit Sub
                End If

                ' The top-right corner also means Scale, but ScaleHandler keeps the top-left fixed
                ' and sizes from the mouse X only, so it behaves like the bottom-right grip.
                If pPnl_Child_LastMouseDown.X > toprightX And _
                        pPnl_Child_LastMouseDown.X < toprightX_Plus10 And _
                        pPnl_Child_LastMouseDown.Y > toprightY And _
                        pPnl_Child_LastMouseDown.Y < toprightY_plus10 Then
                    'Top Right corner selected ... 
                    'set the MouseButtonAction to Scale
                    pnl_Child_MouseAction = eMouseActions.Scale
                    Exit Sub
                End If

                If pPnl_Child_LastMouseDown.X > rightmeridianX And _
                       pPnl_Child_LastMouseDown.X < rightmeridianX_Plus10 And _
                       pPnl_Child_LastMouseDown.Y > rightmeridianY And _
                       pPnl_Child_LastMouseDown.Y < rightmeridianY_Plus10 Then
                    'Right edge selected ... stretch horizontally right
                    pnl_Child_MouseAction = eMouseActions.StretchHorizontallyRight
                    Exit Sub
                End If

                If pPnl_Child_LastMouseDown.X > bottommeridianX And _
                      pPnl_Child_LastMouseDown.X < bottommeridianX_Plus10 And _
                      pPnl_Child_LastMouseDown.Y > bottommeridianY And _
                      pPnl_Child_LastMouseDown.Y < bottommeridianY_plus10 Then
                    'Bottom edge selected ... stretch vertically down
                    pnl_Child_MouseAction = eMouseActions.StretchVerticallyDown
                    Exit Sub
                End If

                If pPnl_Child_LastMouseDown.X > leftmeridianX And _
                    pPnl_Child_LastMouseDown.X < leftmeridianX_Plus10 And _
                    pPnl_Child_LastMouseDown.Y > leftmeridianY And _
                    pPnl_Child_LastMouseDown.Y < leftmeridianY_plus10 Then
                    'Left edge selected ... stretch horizontally left
                    pnl_Child_MouseAction = eMouseActions.StretchHorizontallyLeft
                    Exit Sub
                End If

                If pPnl_Child_LastMouseDown.X > topX And _
                    pPnl_Child_LastMouseDown.X < topX_Plus10 And _
                    pPnl_Child_LastMouseDown.Y > topY And _
                    pPnl_Child_LastMouseDown.Y < topY_Plus10 Then
                    'Top edge selected ... stretch vertically up
                    pnl_Child_MouseAction = eMouseActions.StretchVerticallyUp
                    Exit Sub
                End If

                ' Interior test stops 5 pixels short of the right and bottom edges, leaving that
                ' band to the handles; in the example X must be 101..294 and Y 51..124.
                If pPnl_Child_LastMouseDown.X > myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X And _
                    pPnl_Child_LastMouseDown.X < bottomrightX And _
                    pPnl_Child_LastMouseDown.Y > myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y And _
                    pPnl_Child_LastMouseDown.Y < bottomrightY Then
                    'Inside the object ... drag it
                    pnl_Child_MouseAction = eMouseActions.Dragging
                    Exit Sub
                End If

                'default to NA action 
                pnl_Child_MouseAction = eMouseActions.NA
                ' A click outside every box sets NA so later moves change nothing.
                Exit Sub

            End If
            'default to NA action 
            pnl_Child_MouseAction = eMouseActions.NA
            ' An empty slot at SelectedObjIndex gives no action rather than a hit test.
            Exit Sub

        End If
        ' With two or more selected, a click anywhere drags the whole selection with no hit test;
        ' with none selected the action is left as it was, which is NA after MouseUp.
        If lstGfxObjs.SelectedIndices.Count >= 2 Then
            pnl_Child_MouseAction = eMouseActions.Dragging
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Grabs a CursorSize screen area centred on the mouse, stamps a small template badge near its
    ''' top-right corner, shows it in pbxThumbNail and ends capture mode.
    ''' </summary>
    Private Sub CaptureThumbnailImage()
        Dim bmpCapture As Bitmap = Nothing
        '  Try to create the bitmap that will capture an image of a screen area
        Try
            ' If the bitmap cannot be made, nothing changes and capture mode stays on, so the next
            ' click tries again.
            bmpCapture = New Bitmap(CursorSize.Width, _
                                    CursorSize.Height, _
                                    Imaging.PixelFormat.Format32bppArgb)
        Catch ex As Exception
            bmpCapture = Nothing
        End Try

        If bmpCapture IsNot Nothing Then
            '  Create new scope so that the graphics g will dispose
            Try
                Using g As Graphics = Graphics.FromImage(bmpCapture)

                    ' specify where to capture from
                    Dim srcpt As New Size(Cursor.Position.X - CursorSize.Width / 2, Cursor.Position.Y - CursorSize.Height / 2)

                    ' now capture the image
                    g.CopyFromScreen(srcpt, Drawing.Point.Empty, New Size(CursorSize.Width, CursorSize.Height))

                    'now draw the tag ...
                    'tag top right corner ...
                    Dim ImgSize As New Size(24, 24)

                    ' Badge is 24x24 with a 10-pixel right margin: for a CursorSize width of 160
                    ' it sits at X 126, Y 0.
                    Dim TagRect As New Rectangle(CursorSize.Width - (ImgSize.Width + 10), 0, ImgSize.Width, ImgSize.Height)
                    g.DrawImage(My.Resources.Template_TightCrop, TagRect)
                    ' Width and height minus 1 keep the one-pixel border within the badge's 24
                    ' pixels, since DrawRectangle covers width+1 pixels.
                    g.DrawRectangle(Pens.Black, TagRect.X, TagRect.Y, TagRect.Width - 1, TagRect.Height - 1)

                End Using
            Catch ex As Exception

            End Try
            ' Errors while drawing are swallowed, so a partly drawn capture is still shown; the
            ' old image is disposed only after the box holds the clone, and the working bitmap is
            ' then released.
            Dim oldThumb As Image = Me.pbxThumbNail.Image
            Me.pbxThumbNail.Image = DirectCast(bmpCapture.Clone, Image)
            If oldThumb IsNot Nothing Then oldThumb.Dispose()
            bmpCapture.Dispose()
            bmpCapture = Nothing
            ' Capture mode ends only once an image has been placed.
            bThumbnailCaptureMode = False
            Me.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Toggles capture mode; on entry the red frame cursor is installed, and if it cannot be built
    ''' the mode is still on with the current cursor.
    ''' </summary>
    Private Sub btnCaptureThumbnail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCaptureThumbnail.Click
        If bThumbnailCaptureMode Then
            bThumbnailCaptureMode = False
            Me.Cursor = Cursors.Default
        Else
            bThumbnailCaptureMode = True
            Dim myRedFrameCursor As Cursor = Nothing
            Try
                myRedFrameCursor = CreateFrameCursor()
            Catch ex As Exception
                myRedFrameCursor = Nothing
            End Try
            If myRedFrameCursor IsNot Nothing Then Me.Cursor = myRedFrameCursor
        End If
    End Sub

    ''' <summary>
    ''' Clicking the thumbnail toggles capture mode exactly as the capture button does.
    ''' </summary>
    Private Sub pbxThumbNail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbxThumbNail.Click
        If bThumbnailCaptureMode Then
            bThumbnailCaptureMode = False
            Me.Cursor = Cursors.Default
        Else
            bThumbnailCaptureMode = True
            Dim myRedFrameCursor As Cursor = Nothing
            Try
                myRedFrameCursor = CreateFrameCursor()
            Catch ex As Exception
                myRedFrameCursor = Nothing
            End Try
            If myRedFrameCursor IsNot Nothing Then Me.Cursor = myRedFrameCursor
        End If
    End Sub

    ''' <summary>
    ''' Leaves capture mode and replaces the thumbnail with the Template resource drawn at
    ''' CursorSize, disposing the previous image the same way as a capture.
    ''' </summary>
    Private Sub btnResetThumbnail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResetThumbnail.Click
        bThumbnailCaptureMode = False
        Me.Cursor = Cursors.Default
        Dim bmpCapture As Bitmap = Nothing
        '  Try to create the bitmap that will capture an image of a screen area
        Try
            bmpCapture = New Bitmap(CursorSize.Width, _
                                    CursorSize.Height, _
                                    Imaging.PixelFormat.Format32bppArgb)
        Catch ex As Exception
            bmpCapture = Nothing
        End Try

        If bmpCapture IsNot Nothing Then
            '  Create new scope so that the graphics g will dispose
            Try
                Using g As Graphics = Graphics.FromImage(bmpCapture)

                    Dim imgSize As New Rectangle(0, 0, CursorSize.Width, CursorSize.Height)
                    g.DrawImage(My.Resources.Template, imgSize)

                End Using
            Catch ex As Exception

            End Try
            Dim oldThumb As Image = Me.pbxThumbNail.Image
            Me.pbxThumbNail.Image = DirectCast(bmpCapture.Clone, Image)
            If oldThumb IsNot Nothing Then oldThumb.Dispose()
            bmpCapture.Dispose()
            bmpCapture = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Builds a cursor from CreateFrame's outline bitmap; the previous icon handle is destroyed
    ''' first, and the bitmap can be disposed once GetHicon has made its separate handle.
    ''' </summary>
    Private Function CreateFrameCursor() As Cursor
        If myFrameCursorHandle <> IntPtr.Zero Then
            Try
                DestroyIcon(myFrameCursorHandle)
            Catch ex As Exception
                ' No user32 under Mono: the new cursor is still made.
            End Try
            myFrameCursorHandle = IntPtr.Zero
        End If
        ' If CreateFrame returns Nothing, GetHicon throws, and the callers' Catch leaves the
        ' cursor as it was.
        Using bmpFrame As Bitmap = CreateFrame()
            myFrameCursorHandle = bmpFrame.GetHicon
        End Using
        Return New System.Windows.Forms.Cursor(myFrameCursorHandle)
    End Function

    ''' <summary>
    ''' Returns a CursorSize bitmap that is transparent except for a one-pixel red outline, or
    ''' Nothing if it cannot be created; a new 32bpp ARGB bitmap starts fully transparent.
    ''' </summary>
    Private Function CreateFrame() As Bitmap
        Dim bmpCapture As Bitmap = Nothing
        '  Try to create the bitmap that will capture an image of a screen area
        Try
            bmpCapture = New Bitmap(CursorSize.Width, _
                                    CursorSize.Height, _
                                    Imaging.PixelFormat.Format32bppArgb)
        Catch ex As Exception
            bmpCapture = Nothing
        End Try

        If bmpCapture Is Nothing Then Return bmpCapture

        Try
            Using g As Graphics = Graphics.FromImage(bmpCapture)
                ' Size minus 1 puts the right and bottom lines on the last pixel column and row
                ' instead of outside the bitmap.
                g.DrawRectangle(Pens.Red, New Rectangle(0, 0, CursorSize.Width - 1, CursorSize.Height - 1))
            End Using
        Catch ex As Exception

        End Try

        Return bmpCapture

    End Function
    ''' <summary>
    ''' Saves the shown thumbnail as MediaDir\Thumbs\Templates\&lt;template name&gt;.bmp; for a
    ''' template "Show.xml" that is Thumbs\Templates\Show.bmp. Nothing happens for a blank path or
    ''' an empty thumbnail.
    ''' </summary>
    Private Sub WriteThumbnailFile(ByRef sFullTemplatePath As String, ByRef ThumbNailPath As String)

        If sFullTemplatePath.Trim <> "" Then
            If Me.pbxThumbNail.Image IsNot Nothing Then
                Dim sSubdirForLayoutXML As String = MediaDir
                ' Adds a separator only when MediaDir lacks one, so both forms of the setting give
                ' the same folder.
                If Not sSubDirForLayoutXML.EndsWith("\") Then sSubDirForLayoutXML &= "\"
                sSubDirForLayoutXML &= "Thumbs\Templates"
                'Do we need to create the directory?
                Dim bDOuterr As Boolean = False
                If Not System.IO.Directory.Exists(sSubDirForLayoutXML) Then
                    Try
                        System.IO.Directory.CreateDirectory(sSubDirForLayoutXML)
                    Catch ex As Exception
                        If Not ex.Message Is Nothing Then LOG.AddMSG(ex.Message, True)
                        bDOuterr = True
                    End Try
                    ' If the folder cannot be created, the error is logged and ThumbNailPath is
                    ' left untouched.
                    If bDOuterr Then Exit Sub
                End If
                Dim FileName As String = System.IO.Path.GetFileNameWithoutExtension(sFullTemplatePath) & ".bmp"
                ' ThumbNailPath is set before the save, so the caller receives the path even if
                ' writing then fails.
                ThumbNailPath = sSubDirForLayoutXML & "\" & FileName
                Try
                    ' Writes a new Bitmap built from the displayed image and disposes it
                    ' afterwards, leaving the PictureBox image in place.
                    Using bmpThumbnail As New Bitmap(Me.pbxThumbNail.Image)
                        bmpThumbnail.Save(ThumbNailPath, Imaging.ImageFormat.Bmp)
                    End Using
                Catch ex As Exception
                    LOG.AddMSG("frmTemplate : Could not save thumbnail @ path " & ThumbNailPath, True)
                    If Not ex.Message Is Nothing Then LOG.AddMSG("  " & ex.Message, False)
                End Try
            End If
        End If

    End Sub
    ''' <summary>
    ''' Loads the thumbnail that WriteThumbnailFile would have written for this template; it
    ''' requires the template file itself to exist, and any load error leaves the current thumbnail
    ''' shown.
    ''' </summary>
    Private Sub LoadThumbnailImage(ByRef sFullTemplatePath As String)
        If sFullTemplatePath.Trim = "" Or Not System.IO.File.Exists(sFullTemplatePath) Then Exit Sub

        Dim sSubdirForLayoutXML As String = MediaDir
        If Not sSubDirForLayoutXML.EndsWith("\") Then sSubDirForLayoutXML &= "\"
        ' Trailing separator here replaces the one WriteThumbnailFile adds when joining, so both
        ' build the same file path.
        sSubDirForLayoutXML &= "Thumbs\Templates\"

        Dim FileName As String = System.IO.Path.GetFileNameWithoutExtension(sFullTemplatePath) & ".bmp"

        If System.IO.File.Exists(sSubdirForLayoutXML & FileName) Then
            Try
                Me.pbxThumbNail.Image = SafeImageFromFile(sSubdirForLayoutXML & FileName)
            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Runs one edit step for a throttled move: it checks bounds, maps the mouse to template
    ''' coordinates, dispatches on pnl_Child_MouseAction, and repaints.
    ''' </summary>
    Private Sub pnl_Child_HandleMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim nZoomRatio As Decimal = 1
        nZoomRatio = pnl_Child.ZoomPercent / 100.0R

        'Collect the X, Y position of the mouse before compensating for the zoom
        Dim MouseX_PreScaled As Int32 = e.X
        Dim MouseY_PreScaled As Int32 = e.Y

        ' Bounds are checked in raw panel pixels before zoom scaling, so moves outside the panel
        ' are dropped entirely.
        If e.X >= 0 AndAlso e.X <= pnl_Child.Width AndAlso e.Y >= 0 AndAlso e.Y <= pnl_Child.Height Then
            'Compensate for the zoom of the panel
            MouseX_PreScaled = MouseX_PreScaled / nZoomRatio
            MouseY_PreScaled = MouseY_PreScaled / nZoomRatio

            If pnl_Child_MouseAction = eMouseActions.Dragging Then
                'user is dragging ....
                DragHandler(MouseX_PreScaled, MouseY_PreScaled)
            ElseIf pnl_Child_MouseAction = eMouseActions.Scale Then
                'user resizing from lower right corner ... like windows
                ScaleHandler(MouseX_PreScaled, MouseY_PreScaled)
            ElseIf pnl_Child_MouseAction = eMouseActions.StretchHorizontallyRight Then
                StretchHoriz_RightHandler(MouseX_PreScaled, MouseY_PreScaled)
            ElseIf pnl_Child_MouseAction = eMouseActions.StretchHorizontallyLeft Then
                StretchHoriz_LeftHandler(MouseX_PreScaled, MouseY_PreScaled)
            ElseIf pnl_Child_MouseAction = eMouseActions.StretchVerticallyDown Then
                StretchVert_DownHandler(MouseX_PreScaled, MouseY_PreScaled)
            ElseIf pnl_Child_MouseAction = eMouseActions.StretchVerticallyUp Then
                StretchVert_UpHandler(MouseX_PreScaled, MouseY_PreScaled)
            End If

            'reask cpanel to redraw ...

            ReDraw()
            ' ReDraw has already invalidated; this repeats the request after the handler changes.
            pnl_Child.Invalidate()
        End If

    End Sub
    ''' <summary>
    ''' Bounding box of the selected elements that have positive size, with X/Y as the minimum
    ''' corner and Width/Height holding the maximum right and bottom coordinates, not sizes.
    ''' </summary>
    Private Function CalculateTotalRectangleofGFXElements() As Rectangle
        'get the total extents of the rectangles ...
        'Track the extent of the graphics objects (min X to max X and min Y to max Y)
        Dim rectTotalObjExtent As Rectangle
        ' Starting at 32000 lets the first real element set the minimum; objects (10,20,30,40) and
        ' (50,5,10,10) give X 10, Y 5, Width 60, Height 60.
        Dim WidestRect As New Rectangle(32000, 32000, 0, 0)
        'loop through the selection indices and capture the
        'extent of the graphic image selected

        Dim i As Int32 = 0
        For i = 0 To lstGfxObjs.SelectedIndices.Count - 1
            Dim sKey As Int32 = lstGfxObjs.SelectedIndices(i)
            Dim TopLeft As System.Drawing.Point
            Dim Width As Int32 = 0, Height As Int32 = 0
            If ReturnObjectPosition(sKey, TopLeft, Width, Height) Then
                If Width > 0 And Height > 0 Then
                    If TopLeft.X < WidestRect.X Then WidestRect.X = TopLeft.X
                    If TopLeft.Y < WidestRect.Y Then WidestRect.Y = TopLeft.Y
                    If TopLeft.X + Width > WidestRect.Width Then WidestRect.Width = TopLeft.X + Width
                    If TopLeft.Y + Height > WidestRect.Height Then WidestRect.Height = TopLeft.Y + Height
                    rectTotalObjExtent = WidestRect
                    ' If no selected object has a positive size, an all-zero Rectangle is returned.
                End If
            End If
        Next
        Return rectTotalObjExtent
    End Function

    ''' <summary>
    ''' Moves every selected element by the mouse motion since the last applied point.
    ''' </summary>
    Private Sub DragHandler(ByVal MouseX_PreScaled As Int32, _
                            ByVal MouseY_PreScaled As Int32)
        Me.Cursor = Cursors.SizeAll
        'we are dragging ... calc the new position of the panel
        'grab the current position
        Dim xDelta As Int32
        Dim YDelta As Int32
        ' Positions at or left of / above zero are ignored, so nothing moves along the panel's top
        ' or left border.
        If (MouseX_PreScaled > 0 And MouseY_PreScaled > 0) Then
            'Calculate the delta between the mouse X and where had the mouse start ....
            xDelta = MouseX_PreScaled - Me.pPnl_Child_LastMouseDown.X
            'Calculate the delta between the mouse Y and where had the mouse start ....
            YDelta = MouseY_PreScaled - Me.pPnl_Child_LastMouseDown.Y
            'Reset our current comparison point to the current mouse X and Y
            pPnl_Child_LastMouseDown = New Point(MouseX_PreScaled, MouseY_PreScaled)
            'loop thru each selected object and move accordingly 

            'Calculate the new position and assign to the object in list
            Dim ThisPoint As System.Drawing.Point
            ' Each step applies only the incremental delta and resets the reference point; from
            ' (100,100) to (110,95) every selected element shifts by (10,-5), so moves skipped by
            ' the throttle lose no motion.
            Dim i As Int32 = 0
            For i = 0 To lstGfxObjs.SelectedIndices.Count - 1
                Dim ListboxKey As Int32 = lstGfxObjs.SelectedIndices(i)
                Dim KeyCopy As Int32 = ListboxKey
                Dim width As Int32 = -1, height As Int32 = -1
                If ReturnObjectPosition(KeyCopy, ThisPoint, width, height) Then
                    'This line is NEADED to move the individual object.  Hold on to this original point calculation.
                    Dim NewPoint As New Point(ThisPoint.X + xDelta, ThisPoint.Y + YDelta)

                    SetObject_XPosition(ListboxKey, NewPoint.X)
                    SetObject_YPosition(ListboxKey, NewPoint.Y)

                    ' Position label is updated only for a single selection, where one coordinate
                    ' pair makes sense.
                    If lstGfxObjs.SelectedIndices.Count = 1 Then
                        Me.lblPositionDesc.Text = "Position X=" & NewPoint.X.ToString & " Y=" & NewPoint.Y.ToString
                    End If

                End If
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Resizes the selected element from its fixed top-left corner, keeping the current aspect
    ''' ratio and using the mouse X alone.
    ''' </summary>
    Private Sub ScaleHandler(ByVal MouseX_PreScaled As Int32, _
                             ByVal MouseY_PreScaled As Int32)
        Me.Cursor = Cursors.SizeNWSE
        ' Mouse at or left of the element's X changes nothing, so the width stays positive.
        If MouseX_PreScaled > myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X Then
            Dim nAspectRatio As Decimal = 1.0R
            ' Aspect is taken from the current rectangle on every step; a zero height yields an
            ' infinite or NaN quotient that CDec rejects, so the ratio falls back to 1.
            Try
                nAspectRatio = CDec(myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width / myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height)
            Catch ex As Exception
                nAspectRatio = 1.0R
            End Try

            ' Example: a 200x100 element (ratio 2) with the mouse 300 pixels right of its X
            ' becomes 300x150.
            Dim widthDelta As Int32 = MouseX_PreScaled - myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X
            Dim HeightDelta As Int32 = widthDelta / nAspectRatio

            Dim NewRect As New Rectangle(myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X,
                                   myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y,
                                   widthDelta, HeightDelta)
            myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle = NewRect
            Me.pnl_Child.Invalidate()
            Me.txtImgWidth.Text = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width.ToString
            Me.txtImgHeight.Text = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height.ToString
            NewRect = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Stretches only the width, keeping the left edge and height; mouse X minus the element X is
    ''' the new width, and a mouse at or left of the left edge is ignored.
    ''' </summary>
    Private Sub StretchHoriz_RightHandler(ByVal MouseX_PreScaled As Int32, _
                            ByVal MouseY_PreScaled As Int32)
        Me.Cursor = Cursors.SizeWE
        If MouseX_PreScaled > myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X Then
            Dim widthDelta As Int32 = MouseX_PreScaled - myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X
            Dim NewRect As New Rectangle(myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X,
                                   myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y,
                                   widthDelta, myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height)
            myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle = NewRect
            pnl_Child.Invalidate()
            Me.txtImgWidth.Text = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width.ToString
            Me.txtImgHeight.Text = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height.ToString
            NewRect = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Moves the left edge to the mouse while the right edge stays put: X 100 width 200 with the
    ''' mouse at 150 becomes X 150 width 150.
    ''' </summary>
    Private Sub StretchHoriz_LeftHandler(ByVal MouseX_PreScaled As Int32, _
                          ByVal MouseY_PreScaled As Int32)
        Me.Cursor = Cursors.SizeWE
        ' Mouse at or beyond the right edge is ignored, so the width cannot reach zero or go
        ' negative.
        If MouseX_PreScaled < myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X + myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width Then
            Dim widthDelta As Int32 = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X + myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width - MouseX_PreScaled
            Dim NewRect As New Rectangle(MouseX_PreScaled,
                                   myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y,
                                   widthDelta, myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height)
            ' Location and rectangle are both updated because the left edge moves; the other
            ' stretch handlers change the rectangle alone.
            myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation = New Drawing.Point(MouseX_PreScaled, myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y)
            myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle = NewRect
            pnl_Child.Invalidate()
            Me.txtImgWidth.Text = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width.ToString
            Me.txtImgHeight.Text = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height.ToString
            Me.lblPositionDesc.Text = "Position X=" & MouseX_PreScaled.ToString & " Y=" & myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y.ToString
            NewRect = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Stretches only the height downward from the fixed top edge; mouse Y at or above the top is
    ''' ignored.
    ''' </summary>
    Private Sub StretchVert_DownHandler(ByVal MouseX_PreScaled As Int32, _
                          ByVal MouseY_PreScaled As Int32)
        Me.Cursor = Cursors.SizeNS
        If MouseY_PreScaled > myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y Then
            Dim HeightDelta As Int32 = MouseY_PreScaled - myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y
            Dim NewRect As New Rectangle(myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X,
                                   myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y,
                                   myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width, HeightDelta)
            myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle = NewRect
            pnl_Child.Invalidate()
            Me.txtImgWidth.Text = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width.ToString
            Me.txtImgHeight.Text = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height.ToString
            NewRect = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Moves the top edge to the mouse while the bottom stays fixed: Y 50 height 80 with the mouse
    ''' at 70 becomes Y 70 height 60.
    ''' </summary>
    Private Sub StretchVert_UpHandler(ByVal MouseX_PreScaled As Int32, _
                        ByVal MouseY_PreScaled As Int32)
        Me.Cursor = Cursors.SizeNS
        ' Mouse at or below the bottom edge is ignored, keeping the height positive.
        If MouseY_PreScaled < myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y + myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height Then
            Dim HeightDelta As Int32 = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y + myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height - MouseY_PreScaled
            Dim NewRect As New Rectangle(myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X,
                                   MouseY_PreScaled,
                                   myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width, HeightDelta)
            ' Location must follow the new top edge, as in the left-stretch handler.
            myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation = New Drawing.Point(myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X, MouseY_PreScaled)
            myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle = NewRect
            pnl_Child.Invalidate()
            Me.txtImgWidth.Text = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width.ToString
            Me.txtImgHeight.Text = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height.ToString
            Me.lblPositionDesc.Text = "Position X=" & myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X.ToString & " Y=" & myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y.ToString
            NewRect = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Throttles left-button moves to one per 100 ms; the second test also accepts a time of day
    ''' below the stored value, which happens after midnight.
    ''' </summary>
    Private Sub pnl_Child_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnl_Child.MouseMove
        If (Now.TimeOfDay.TotalMilliseconds > dblLastMoveInMS + 100 OrElse Now.TimeOfDay.TotalMilliseconds < dblLastMoveInMS) AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
            ' Invoke on the delegate runs HandleMouseMove synchronously on this UI thread before
            ' the timestamp is stored.
            Dim AsyncHandleSetProperty As New pnl_Child_DelegateMouseMove(AddressOf pnl_Child_HandleMouseMove)
            'Call the delegate to handle the move ...
            AsyncHandleSetProperty.Invoke(e)
            Me.dblLastMoveInMS = Now.TimeOfDay.TotalMilliseconds
        End If

    End Sub

    ''' <summary>
    ''' Clears the action so moves without a new mouse down do nothing, and restores the arrow
    ''' cursor the handlers replaced.
    ''' </summary>
    Private Sub pnl_Child_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnl_Child.MouseUp
        Me.pnl_Child_MouseAction = eMouseActions.NA
        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' A zero delta does neither.
    ''' </summary>
    Private Sub pnl_Child_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnl_Child.MouseWheel
        'Zoom in or out
        If e.Delta < 0 Then
            ZoomOut()
        End If
        If e.Delta > 0 Then
            ZoomIn()
        End If
    End Sub
    ''' <summary>
    ''' Hands the form's template to the panel, loads its APNGs, invalidates and recentres; with no
    ''' template it still repaints and recentres.
    ''' </summary>
    Public Sub ReDraw()
        If myGfxTemplate IsNot Nothing Then
            Me.pnl_Child.myGfxTemplate = myGfxTemplate
            LoadAPNGs(pnl_Child.myGfxTemplate)
        End If

        pnl_Child.Invalidate()
        CenterPanel()
    End Sub
    ''' <summary>
    ''' Rebuilds the element array with one live window at index 0, followed by every other
    ''' non-empty element in its original order.
    ''' </summary>
    Private Sub AddLiveWindow()
        ' Slot 0 is reserved for the live window from the start.
        Dim PossibleNewGfxEl(0) As clsGFXElement

        PossibleNewGfxEl(0) = New clsGFXElement

        '###################
        'We want to add a live window primitive ... but first look to see if we already have one
        '###################

        PossibleNewGfxEl(0).GraphicObjParentSize = pnl_Child.DisplaySize
        ' The default live window covers the whole display size at the origin.
        PossibleNewGfxEl(0).GraphicObjRectangle = New Rectangle(0, 0, pnl_Child.DisplaySize.Width, pnl_Child.DisplaySize.Height)
        PossibleNewGfxEl(0).GraphicObjName = "Live Window"
        With PossibleNewGfxEl(0)
            .GraphicObjLocation = New Drawing.Point(0, 0)
            .GraphicObjType = ObjTypes.LiveWindow
            .GraphicObjMediaPath = Application.StartupPath & "\ColorBars_Camera1.png"
            .SupportsLiveVideo = ft_allowLive
        End With

        Dim ThisGfxEL As clsGFXElement
        'Check to see if we have a live window
        Dim bHasLiveWindow As Object = False
        If myGfxTemplate.GfxElements IsNot Nothing Then
            If myGfxTemplate.GfxElements.Length > 0 Then
                For Each ThisGfxEL In myGfxTemplate.GfxElements
                    If ThisGfxEL Is Nothing Then Continue For
                    ' The first existing live window replaces the default in slot 0; any later
                    ' live window takes the Else path, fails the type check and is dropped.
                    If ThisGfxEL.GraphicObjType = ObjTypes.LiveWindow And bHasLiveWindow = False Then
                        PossibleNewGfxEl(0) = ThisGfxEL
                        bHasLiveWindow = True
                    Else
                        If ThisGfxEL.GraphicObjType <> ObjTypes.LiveWindow Then
                            ' Length is the next free index, so each ReDim Preserve grows the
                            ' array by exactly one slot for the appended element.
                            Dim sKey As Int32 = PossibleNewGfxEl.Length

                            ReDim Preserve PossibleNewGfxEl(sKey)

                            PossibleNewGfxEl(sKey) = ThisGfxEL

                        End If
                    End If
                Next
            End If
        End If

        ' Element indices can shift here as the live window moves to 0, so the object list is
        ' rebuilt and the panel redrawn afterwards.
        myGfxTemplate.GfxElements = PossibleNewGfxEl

        PossibleNewGfxEl = Nothing

        ListGFXObjs()
        ReDraw()

    End Sub
End Class
