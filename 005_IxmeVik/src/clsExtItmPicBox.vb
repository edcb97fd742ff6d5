' Draws a thumbnail image for one item inside a PictureBox, with an optional file-name caption
' strip and a colored frame, and lets the user drag the item elsewhere. Setting the thumbnail path
' drops the cached image and repaints. OnPaint then loads the image once through GetCachedImage
' and reuses it until the path changes. Pressing the left button, moving past the system drag
' threshold, then releasing forms the drag sequence across the three mouse handlers. The text and
' fill objects are shared by every instance and are released only through CleanupSharedResources,
' while each instance disposes its own cached image.
Imports System.Drawing.Drawing2D

Public Class clsExtItmPicBox
    Inherits PictureBox

    Friend WithEvents PictureBox1 As PictureBox
    Private myClr As Color = Color.Blue
    Private myThbPath As String = ""
    Private mySRCNme As String = ""
    Private mySRCPth As String = ""
    ''' <summary>
    ''' Holds the decoded thumbnail together with the path it was loaded from, so a repaint only
    ''' reloads from disk after the path changes.
    ''' </summary>
    Private cachedImage As Image = Nothing
    Private cachedImagePath As String = ""
    Private isDragging As Boolean = False
    Private dragStartPoint As Point
    ''' <summary>
    ''' Shared by all instances and not disposed by an instance's Dispose. Only
    ''' CleanupSharedResources releases them.
    ''' </summary>
    Private Shared ReadOnly sharedFont As New Font("Arial", 12, FontStyle.Regular, GraphicsUnit.Pixel)
    Private Shared ReadOnly blackBrush As New SolidBrush(Color.Black)
    Private Shared ReadOnly whiteBrush As New SolidBrush(Color.White)

    Public Overridable Property _BorderColor As Color
        Get
            Return myClr
        End Get
        Set(ByVal value As Color)
            ' Repaints right away so a selection or highlight color change shows without waiting
            ' for another paint.
            myClr = value
            Invalidate()
        End Set
    End Property

    Public Overridable Property _ThumbNailPath As String
        Get
            Return myThbPath
        End Get
        Set(ByVal value As String)
            If myThbPath <> value Then
                myThbPath = value
                ' Disposes the old bitmap here so its file handle and memory are freed, then
                ' clears cachedImagePath so GetCachedImage reloads on the next paint.
                If cachedImage IsNot Nothing Then
                    cachedImage.Dispose()
                    cachedImage = Nothing
                End If
                cachedImagePath = ""
                Invalidate()
            End If
        End Set
    End Property

    Public Overridable Property _SRCFileName As String
        Get
            Return mySRCNme
        End Get
        Set(ByVal value As String)
            ' The name is drawn in the caption strip, so a change repaints. An unchanged value
            ' skips the repaint.
            If mySRCNme <> value Then
                mySRCNme = value
                Invalidate()
            End If
        End Set
    End Property

    Public Overridable Property _SRCFilePath As String
        Get
            Return mySRCPth
        End Get
        Set(ByVal value As String)
            ' Not painted, only carried in the drag data, so no Invalidate is needed.
            mySRCPth = value
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)

        ' Draw only the border if no thumbnail is available
        If String.IsNullOrEmpty(myThbPath) OrElse Not glob_FileExists(myThbPath) Then
            DrawBorder(e.Graphics)
            Return
        End If

        ' Reached only when the path is set and the file check passes. A load failure still
        ' returns Nothing, and then only the frame is drawn.
        Dim img As Image = GetCachedImage()

        If img Is Nothing Then
            DrawBorder(e.Graphics)
            Return
        End If

        Dim g As Graphics = e.Graphics
        ' Chooses speed over quality for every setting, since many thumbnails may repaint at once
        ' and the image is stretched to the whole client area.
        g.CompositingQuality = CompositingQuality.HighSpeed
        g.SmoothingMode = SmoothingMode.HighSpeed
        g.InterpolationMode = InterpolationMode.Low
        g.CompositingMode = CompositingMode.SourceOver
        g.PixelOffsetMode = PixelOffsetMode.HighSpeed

        Try
            e.Graphics.DrawImage(img, ClientRectangle)

            If Not String.IsNullOrEmpty(mySRCNme) Then
                DrawFilenameOverlay(e.Graphics)
            End If
        Catch ex As Exception
            ' Drawing failures are swallowed so that the frame below is still drawn over whatever
            ' was painted.
            Dim msg As String = ex.Message
            ' Handle drawing errors gracefully
        End Try

        DrawBorder(e.Graphics)
    End Sub

    Private Function GetCachedImage() As Image

        ' Return cached image if path hasn't changed
        If Not cachedImage Is Nothing AndAlso cachedImagePath = myThbPath Then
            ' The path comparison also covers a path changed by another route than the property
            ' setter, which already clears the cache.
            Return cachedImage
        End If

        ' Dispose old image if exists
        If Not cachedImage Is Nothing Then
            cachedImage.Dispose()
            cachedImage = Nothing
        End If

        ' Load new image
        Try
            ' Any exception from loading leaves both the cache and its path empty, so the next
            ' paint tries the load again.
            cachedImage = SafeImageFromFile(myThbPath)
            cachedImagePath = myThbPath
        Catch ex As Exception
            Dim msg As String = ex.Message
            cachedImage = Nothing
            cachedImagePath = ""
        End Try

        Return cachedImage
    End Function

    Private Sub DrawFilenameOverlay(ByVal g As Graphics)
        Try
            ' Paints a black band 20 pixels high across the full width at the top, then writes the
            ' name in white 12-pixel Arial from the top-left corner, over the image.
            Dim rectWH As New Rectangle(0, 0, ClientRectangle.Width, 20)
            g.FillRectangle(blackBrush, rectWH)
            g.DrawString(mySRCNme, sharedFont, whiteBrush, 0, 0)
        Catch ex As Exception
            Dim msg As String = ex.Message
        End Try
    End Sub

    Private Sub DrawBorder(ByVal g As Graphics)
        ' Setting the color to Color.Empty turns the frame off entirely.
        If myClr <> Color.Empty Then
            Try
                Using p As New Pen(myClr, 5)
                    ' The 5-pixel pen is centred on the rectangle line. For a 100x80 control the
                    ' rectangle runs from (2,2) to (98,78), so the stroke reaches about half a
                    ' pixel past each client edge and the frame sits flush with the border.
                    g.DrawRectangle(p, New Rectangle(2, 2, ClientRectangle.Width - 4, ClientRectangle.Height - 4))
                End Using
            Catch ex As Exception
                Dim msg As String = ex.Message
            End Try
        End If
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only the managed image is released here. The shared font and brushes stay alive for the
        ' other instances.
        If disposing AndAlso cachedImage IsNot Nothing Then
            cachedImage.Dispose()
            cachedImage = Nothing
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Call this only once no instance will paint again, because every instance draws with these
    ''' same shared objects.
    ''' </summary>
    Public Shared Sub CleanupSharedResources()
        sharedFont?.Dispose()
        blackBrush?.Dispose()
        whiteBrush?.Dispose()
    End Sub


    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' Only the left button arms a drag. The press point is the centre of the threshold box
        ' checked in OnMouseMove.
        If e.Button = MouseButtons.Left Then
            isDragging = True
            dragStartPoint = e.Location
        End If
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)

        If isDragging AndAlso e.Button = MouseButtons.Left Then
            ' Check if mouse has moved far enough to start dragging
            Dim dragSize As Size = SystemInformation.DragSize
            ' Builds a box of the system drag size centred on the press point. With a 4x4 drag
            ' size and a press at (50,50), the box covers (48,48) to (51,51), so moving to (52,50)
            ' starts the drag.
            Dim dragRectangle As New Rectangle(New Point(dragStartPoint.X - (dragSize.Width \ 2),
                                                          dragStartPoint.Y - (dragSize.Height \ 2)),
                                                dragSize)

            If Not dragRectangle.Contains(e.Location) Then
                ' Cleared before DoDragDrop, because that call blocks until the drop ends, and a
                ' single press must not start a second drag.
                isDragging = False
                ' Create data object with the video file paths
                Dim data As New DataObject()
                ' The drop target reads these values by their string keys. DragSource lets the
                ' target reach this control itself, for example to remove it after the move.
                data.SetData("SourceFilePath", mySRCPth)
                data.SetData("ThumbnailPath", myThbPath)
                data.SetData("FileName", mySRCNme)
                data.SetData("DragSource", Me)

                ' Start the drag operation
                DoDragDrop(data, DragDropEffects.Move)
            End If
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        isDragging = False
    End Sub

    Protected Overrides Sub OnGiveFeedback(ByVal e As GiveFeedbackEventArgs)
        MyBase.OnGiveFeedback(e)

        ' Shows a hand cursor while a move is allowed over the current target. Any other effect
        ' falls back to the standard drag cursors.
        If e.Effect = DragDropEffects.Move Then
            e.UseDefaultCursors = False
            Cursor.Current = Cursors.Hand
        Else
            e.UseDefaultCursors = True
        End If
    End Sub
End Class
