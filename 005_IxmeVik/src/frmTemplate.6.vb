' Handles the template editor's interactive editing of graphic elements: moving an element down
' the list, copying text and style settings from the form controls, and mouse-driven move and
' resize on the zoomed canvas panel. It also captures, resets, saves and loads a template
' thumbnail. Mouse input starts in pnl_Child_MouseDown, which converts the click to unzoomed
' template coordinates in pPnl_Child_LastMouseDown and picks a pnl_Child_MouseAction by
' hit-testing the selected element's edges. pnl_Child_HandleMouseMove then sends each move to one
' drag, scale or stretch handler and redraws. Thumbnail capture is a mode flag,
' bThumbnailCaptureMode: the capture button or the picture box turns it on with a framed cursor,
' and the next canvas click copies the screen under the cursor into pbxThumbNail and turns it off.
Option Explicit On

Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Linq
Imports System.IO

Partial Public Class frmTemplate
    Inherits System.Windows.Forms.Form

#Region "Global Variables"

    ''' <summary>
    ''' Win32 call that frees an icon handle; Bitmap.GetHicon creates a native icon that has to be
    ''' released this way.
    ''' </summary>
    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean
    ''' <summary>
    ''' Handle of the icon behind the latest frame cursor. It is IntPtr.Zero until CreateFrameCursor
    ''' first runs; after that, each new cursor destroys the previous handle and stores its own
    ''' here.
    ''' </summary>
    Private hFrameIcon As IntPtr = IntPtr.Zero

#End Region

#Region "Delegates, Events, and Handlers"

    ''' <summary>
    ''' Swaps an element with the one after it in GfxElements, which moves it one step down the
    ''' list. A non-negative iSRCIndex picks the element directly; the default -1 falls back to the
    ''' list box selection. Nothing happens when there is no element array, no selection, the
    ''' element is already last, or either element of the pair is a background video layer or a live
    ''' window, so those layers keep their place.
    ''' </summary>
    Private Sub MoveGfxObj_DOWNList(Optional ByVal iSRCIndex As Object = -1)
        Dim iObjIdx As Integer = 0
        ' iSRCIndex is declared As Object, so this comparison and the assignment below convert it
        ' at run time.
        If iSRCIndex >= 0 Then
            iObjIdx = iSRCIndex
        Else
            iObjIdx = lstGfxObjs.SelectedIndex()
        End If
        If (myGfxTemplate.GfxElements Is Nothing) Then Exit Sub
        'Validate the object index
        If iObjIdx = -1 Then Exit Sub
        If iObjIdx = (myGfxTemplate.GfxElements.Length - 1) Then Exit Sub
        'Safe to do...
        If (myGfxTemplate.GfxElements(iObjIdx).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer) Or (myGfxTemplate.GfxElements(iObjIdx).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow) Then
            'cant move a background layer
            Exit Sub
        End If
        ' The swap is made in tmpGfxElemName, which is then assigned back to GfxElements so the
        ' template receives the reordered array.
        Dim tmpGfxElemName(myGfxTemplate.GfxElements.Length) As clsGFXElement
        tmpGfxElemName = myGfxTemplate.GfxElements
        Dim tmpObj As clsGFXElement = myGfxTemplate.GfxElements(iObjIdx)
        If tmpObj.GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Then Exit Sub
        If tmpObj.GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then Exit Sub
        'Move the object down in the list
        Dim tmpObjBelow As clsGFXElement = myGfxTemplate.GfxElements(iObjIdx + 1)
        ' Refusing to swap with a layer below stops another element from pushing a live window or
        ' background video layer upward.
        If tmpObjBelow.GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Or tmpObjBelow.GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then Exit Sub
        tmpGfxElemName(iObjIdx) = tmpObjBelow
        tmpGfxElemName(iObjIdx + 1) = tmpObj
        myGfxTemplate.GfxElements = tmpGfxElemName
        tmpGfxElemName = Nothing
        ' The list and canvas are refreshed from the new order first. The moved element is then
        ' reselected at its new index, e.g. moved from 2 to 3, index 3 is selected, provided the
        ' list has that many items.
        ListGFXObjs()
        ReDraw()
        If iObjIdx < (lstGfxObjs.Items.Count - 1) Then
            lstGfxObjs.SelectedIndex = iObjIdx + 1
        End If
    End Sub

    ''' <summary>
    ''' Writes the text box into the selected element on every key release, so the canvas shows
    ''' edits as they are typed. Only TextObj elements take the value here; other text-bearing types
    ''' get it through btnUpdateGfxObj_Click. Each nested check exits quietly on a missing template,
    ''' array or element, or on an index past the end of the array.
    ''' </summary>
    Private Sub txtTextValue_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTextValue.KeyUp
        'nb : KeyUp looks doubly good and used for realtime applying of Text
        '  KeyPress doesnt seem to give an accurate representation of the text 
        '  when sometimes using backspace or delete
        Dim iObjIdx As Integer = lstGfxObjs.SelectedIndex()
        If (iObjIdx < 0) Then Exit Sub
        If (Not myGfxTemplate Is Nothing) Then
            If (Not myGfxTemplate.GfxElements Is Nothing) Then
                If (myGfxTemplate.GfxElements.Length > iObjIdx) Then
                    If (Not myGfxTemplate.GfxElements(iObjIdx) Is Nothing) Then
                        If (myGfxTemplate.GfxElements(iObjIdx).GraphicObjType = clsGFXElement.ObjTypes.TextObj) Then
                            'update the actual value
                            myGfxTemplate.GfxElements(iObjIdx).GraphicObjText = txtTextValue.Text
                            ReDraw()
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the text style controls into elements; a list selection is needed in either mode.
    ''' With chkUpdateAll ticked, the box is cleared, so it acts once per click. Every text-bearing
    ''' element (StatCrewObj, StatCrewObj2, TextObj, WebVariable, SystemDateTime or any type
    ''' IsRTDType accepts) then gets the colors, shadow, wrap, upper-case, alignment and font, but
    ''' keeps its own text. Otherwise only the selected element is updated, and only if it is one of
    ''' those types.
    ''' </summary>
    Private Sub btnUpdateGfxObj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdateGfxObj.Click
        Dim iObjIdx As Integer = lstGfxObjs.SelectedIndex()
        If iObjIdx < 0 Then Exit Sub
        If chkUpdateAll.Checked Then
            chkUpdateAll.Checked = False
            For iElemIdx As Integer = 0 To (myGfxTemplate.GfxElements.Length - 1)
                If ((myGfxTemplate.GfxElements(iElemIdx).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or myGfxTemplate.GfxElements(iElemIdx).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or myGfxTemplate.GfxElements(iElemIdx).GraphicObjType = clsGFXElement.ObjTypes.WebVariable Or clsGFXElement.IsRTDType(myGfxTemplate.GfxElements(iElemIdx).GraphicObjType) Or myGfxTemplate.GfxElements(iElemIdx).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or myGfxTemplate.GfxElements(iElemIdx).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime)) Then
                    ' Colors are stored as packed ARGB integers read from each picture box's
                    ' BackColor, which holds the chosen color.
                    myGfxTemplate.GfxElements(iElemIdx).GraphicObjTextColor = picTextColor.BackColor.ToArgb()
                    myGfxTemplate.GfxElements(iElemIdx).GraphicObjTextColor2 = picTextColor2.BackColor.ToArgb()
                    myGfxTemplate.GfxElements(iElemIdx).GraphicObjTextStrokeColor = picTextStrokeColor.BackColor.ToArgb()
                    myGfxTemplate.GfxElements(iElemIdx).ShowDropShadow = chkDropShadow.Checked
                    ' Anti-aliasing is always switched on; no control feeds this value.
                    myGfxTemplate.GfxElements(iElemIdx).ShowAntiAlias = True
                    myGfxTemplate.GfxElements(iElemIdx).UseWordWrap = chkWordWrap.Checked
                    myGfxTemplate.GfxElements(iElemIdx).ForceUpperCase = chkForceUpper.Checked
                    ' Only indexes 0 to 2 are copied, so an empty selection (-1) or any later
                    ' combo entry leaves the alignment unchanged.
                    If cbox_TextAlign.SelectedIndex > -1 And cbox_TextAlign.SelectedIndex <= 2 Then
                        'safe to do this since Alignment Enum has correct orders...
                        myGfxTemplate.GfxElements(iElemIdx).TextAlignment = cbox_TextAlign.SelectedIndex
                    End If
                    ' A new clsFont is built from fLastSelectedFont for each element, so each
                    ' element gets its own font instance.
                    Dim tmpFont As New clsGFXElement.clsFont
                    tmpFont.FontFamilyName = fLastSelectedFont.FontFamily.Name.ToString
                    tmpFont.FontSize = fLastSelectedFont.Size
                    tmpFont.FontStyle = fLastSelectedFont.Style
                    myGfxTemplate.GfxElements(iElemIdx).GraphicObjFont = tmpFont
                End If
            Next iElemIdx
        ElseIf (myGfxTemplate.GfxElements(iObjIdx).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or myGfxTemplate.GfxElements(iObjIdx).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or myGfxTemplate.GfxElements(iObjIdx).GraphicObjType = clsGFXElement.ObjTypes.WebVariable Or clsGFXElement.IsRTDType(myGfxTemplate.GfxElements(iObjIdx).GraphicObjType) Or myGfxTemplate.GfxElements(iObjIdx).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or myGfxTemplate.GfxElements(iObjIdx).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime) Then
            ' The single-element path writes the text value but not the font, and only to a
            ' text-bearing element.
            myGfxTemplate.GfxElements(iObjIdx).GraphicObjText = txtTextValue.Text
            myGfxTemplate.GfxElements(iObjIdx).GraphicObjTextColor = picTextColor.BackColor.ToArgb()
            myGfxTemplate.GfxElements(iObjIdx).GraphicObjTextColor2 = picTextColor2.BackColor.ToArgb()
            myGfxTemplate.GfxElements(iObjIdx).GraphicObjTextStrokeColor = picTextStrokeColor.BackColor.ToArgb()
            myGfxTemplate.GfxElements(iObjIdx).ShowDropShadow = chkDropShadow.Checked
            myGfxTemplate.GfxElements(iObjIdx).ShowAntiAlias = True
            myGfxTemplate.GfxElements(iObjIdx).UseWordWrap = chkWordWrap.Checked
            If cbox_TextAlign.SelectedIndex > -1 And cbox_TextAlign.SelectedIndex <= 2 Then
                'safe to do this since Alignment Enum has correct orders...
                myGfxTemplate.GfxElements(iObjIdx).TextAlignment = cbox_TextAlign.SelectedIndex
            End If
            myGfxTemplate.GfxElements(iObjIdx).ForceUpperCase = chkForceUpper.Checked
        End If
        ' One redraw after all changes shows every updated element at once.
        ReDraw()
    End Sub

    ''' <summary>
    ''' Starts a canvas mouse gesture. In thumbnail capture mode, the click only captures the screen
    ''' under the cursor. Otherwise the click point is divided by the zoom factor so it lines up
    ''' with element coordinates, e.g. a click at (300,100) at 200% zoom is stored as (150,50).
    ''' pnl_Child_MouseAction is then chosen for pnl_Child_HandleMouseMove to act on.
    ''' </summary>
    Private Sub pnl_Child_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles pnl_Child.MouseDown
        If (bThumbnailCaptureMode = True) Then
            CaptureThumbnailImage()
            Exit Sub
        End If

        pPnl_Child_LastMouseDown = e.Location

        Dim fZoomFactor As Decimal = 1
        fZoomFactor = pnl_Child.ZoomPercent / 100

        ' The Decimal quotient is rounded back into the Integer coordinates of the Point.
        pPnl_Child_LastMouseDown.X = pPnl_Child_LastMouseDown.X / fZoomFactor
        pPnl_Child_LastMouseDown.Y = pPnl_Child_LastMouseDown.Y / fZoomFactor

        ' With one element selected, each handle is a 10-pixel window, 5 on either side of a point
        ' on the element's bounds. The tests use strict comparisons and the first match wins. For
        ' an element at (100,50) sized 200x80, the bottom-right window is X between 295 and 305
        ' and Y between 125 and 135, both exclusive.
        If (lstGfxObjs.SelectedIndices.Count = 1) Then
            If (Not myGfxTemplate.GfxElements(SelectedObjIndex) Is Nothing) Then
                ' Going by the formulas, the windows are centred on: the bottom-right corner
                ' (right_ and bottom_), the top-right corner (BR_), the middle of the right edge
                ' (left_), the middle of the bottom edge (top_), the middle of the top edge (TL_)
                ' and the middle of the left edge (left_left_).
                Dim right_checkDistance_X As Integer = (myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X + myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width) - 5
                Dim right_checkDistance_X_High As Integer = right_checkDistance_X + 10
                Dim bottom_checkDistance_Y As Integer = (myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y + myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height) - 5
                Dim bottom_checkDistance_Y_High As Integer = bottom_checkDistance_Y + 10
                Dim BR_checkDistance_X As Integer = (myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X + myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width) - 5
                Dim BR_checkDistance_X_High As Integer = BR_checkDistance_X + 10
                Dim BR_checkDistance_Y As Integer = (myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y) - 5
                Dim BR_checkDistance_Y_High As Integer = BR_checkDistance_Y + 10
                'left
                Dim left_checkDistance_X As Integer = right_checkDistance_X
                Dim left_checkDistance_X_High As Integer = right_checkDistance_X_High
                Dim left_check_Y As Integer = (myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y + myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height / 2) - 5
                Dim left_check_Y_High As Integer = left_check_Y + 10
                'top
                Dim top_checkDistance_Y As Integer = bottom_checkDistance_Y
                Dim top_checkDistance_Y_High As Integer = bottom_checkDistance_Y_High
                Dim top_check_X As Integer = (myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X + myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width / 2) - 5
                Dim top_check_X_High As Integer = top_check_X + 10
                Dim TL_checkDistance_X As Integer = top_check_X
                Dim TL_checkDistance_X_High As Integer = top_check_X_High
                Dim TL_checkDistance_Y As Integer = (myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y) - 5
                Dim TL_checkDistance_Y_High As Integer = TL_checkDistance_Y + 10
                'left
                Dim left_left_check_Y As Integer = left_check_Y
                Dim left_left_check_Y_High As Integer = left_check_Y_High
                Dim left_left_checkDistance_X As Integer = (myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X) - 5
                Dim left_left_checkDistance_X_High As Integer = left_left_checkDistance_X + 10
                ' Both right-hand corners start Scale; the right, bottom, left and top middles
                ' start the matching stretch. In the example, the right-middle window is X 295 to
                ' 305 and Y 85 to 95, since 50 + 80/2 - 5 = 85.
                If pPnl_Child_LastMouseDown.X > right_checkDistance_X And pPnl_Child_LastMouseDown.X < right_checkDistance_X_High And pPnl_Child_LastMouseDown.Y > bottom_checkDistance_Y And pPnl_Child_LastMouseDown.Y < bottom_checkDistance_Y_High Then
                    pnl_Child_MouseAction = eMouseActions.Scale
                ElseIf pPnl_Child_LastMouseDown.X > BR_checkDistance_X And pPnl_Child_LastMouseDown.X < BR_checkDistance_X_High And pPnl_Child_LastMouseDown.Y > BR_checkDistance_Y And pPnl_Child_LastMouseDown.Y < BR_checkDistance_Y_High Then
                    pnl_Child_MouseAction = eMouseActions.Scale
                ElseIf pPnl_Child_LastMouseDown.X > left_checkDistance_X And pPnl_Child_LastMouseDown.X < left_checkDistance_X_High And pPnl_Child_LastMouseDown.Y > left_check_Y And pPnl_Child_LastMouseDown.Y < left_check_Y_High Then
                    pnl_Child_MouseAction = eMouseActions.StretchHorizontallyRight
                ElseIf pPnl_Child_LastMouseDown.X > top_check_X And pPnl_Child_LastMouseDown.X < top_check_X_High And pPnl_Child_LastMouseDown.Y > top_checkDistance_Y And pPnl_Child_LastMouseDown.Y < top_checkDistance_Y_High Then
                    pnl_Child_MouseAction = eMouseActions.StretchVerticallyDown
                ElseIf pPnl_Child_LastMouseDown.X > left_left_checkDistance_X And pPnl_Child_LastMouseDown.X < left_left_checkDistance_X_High And pPnl_Child_LastMouseDown.Y > left_left_check_Y And pPnl_Child_LastMouseDown.Y < left_left_check_Y_High Then
                    pnl_Child_MouseAction = eMouseActions.StretchHorizontallyLeft
                ElseIf pPnl_Child_LastMouseDown.X > TL_checkDistance_X And pPnl_Child_LastMouseDown.X < TL_checkDistance_X_High And pPnl_Child_LastMouseDown.Y > TL_checkDistance_Y And pPnl_Child_LastMouseDown.Y < TL_checkDistance_Y_High Then
                    pnl_Child_MouseAction = eMouseActions.StretchVerticallyUp
                ElseIf pPnl_Child_LastMouseDown.X > myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X And pPnl_Child_LastMouseDown.X < right_checkDistance_X And pPnl_Child_LastMouseDown.Y > myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y And pPnl_Child_LastMouseDown.Y < bottom_checkDistance_Y Then
                    pnl_Child_MouseAction = eMouseActions.Dragging
                Else
                    pnl_Child_MouseAction = eMouseActions.NA
                End If
            Else
                pnl_Child_MouseAction = eMouseActions.NA
            End If
        ElseIf lstGfxObjs.SelectedIndices.Count >= 2 Then
            pnl_Child_MouseAction = eMouseActions.Dragging
        End If
    End Sub

#Region "Capture Thumbnail Methods"

    ''' <summary>
    ''' Builds the thumbnail from the screen. An area of CursorSize centred on the mouse pointer is
    ''' copied, and a 24x24 marker image is drawn at the top, 10 pixels in from the right edge, with
    ''' a black 1-pixel border. For a 160x90 CursorSize, the copy starts 80 left and 45 above the
    ''' pointer, and the marker sits at X 126. If the bitmap cannot be created, nothing changes and
    ''' capture mode stays on.
    ''' </summary>
    Private Sub CaptureThumbnailImage()
        'this obj gets 'procedural ref'ed since we CLONE the bmp 
        '   when we assign it to the picBox and then dispose this ref
        Dim bImgTmp As Bitmap = Nothing
        Try
            bImgTmp = New Bitmap(CursorSize.Width, CursorSize.Height, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
        Catch ex As Exception
            bImgTmp = Nothing
        End Try
        If Not bImgTmp Is Nothing Then
            Try
                'this obj gets 'Scope ref'ed
                Using g As Graphics = Graphics.FromImage(bImgTmp)
                    Dim locScreen As New Point((System.Windows.Forms.Cursor.Position.X - (CursorSize.Width / 2)), (System.Windows.Forms.Cursor.Position.Y - (CursorSize.Height / 2)))
                    g.CopyFromScreen(locScreen, New Point(0, 0), New Size(CursorSize.Width, CursorSize.Height))

                    Dim ImgSquareSizeDEF As New Size(24, 24)
                    Dim ImgSquareRECT As New Rectangle((CursorSize.Width - (ImgSquareSizeDEF.Width + 10)), 0, ImgSquareSizeDEF.Width, ImgSquareSizeDEF.Height)
                    g.DrawImage(My.Resources.Resources.Template_TightCrop, ImgSquareRECT)
                    g.DrawRectangle(Pens.Black, ImgSquareRECT.X, ImgSquareRECT.Y, ImgSquareRECT.Width - 1, ImgSquareRECT.Height - 1)
                End Using
            Catch ex As Exception
                'fail safe
            End Try
            ' A drawing failure is swallowed, so a partly drawn bitmap is still shown. The picture
            ' box receives a clone; the old image is disposed only after it has been replaced,
            ' then the working bitmap is disposed. Capture mode ends and the default cursor
            ' returns.
            Dim imgOld As Image = pbxThumbNail.Image
            pbxThumbNail.Image = bImgTmp.Clone
            If Not imgOld Is Nothing Then imgOld.Dispose()
            bImgTmp.Dispose()
            bImgTmp = Nothing
            bThumbnailCaptureMode = False
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Toggles thumbnail capture mode. On entry, the cursor becomes the red frame from
    ''' CreateFrameCursor, outlining the area that the next canvas click will copy. If the cursor
    ''' cannot be built, the mode is still on and the normal cursor stays.
    ''' </summary>
    Private Sub btnCaptureThumbnail_Click(sender As System.Object, e As System.EventArgs) Handles btnCaptureThumbnail.Click
        If (bThumbnailCaptureMode = True) Then
            bThumbnailCaptureMode = False
            Me.Cursor = System.Windows.Forms.Cursors.Default
        Else
            bThumbnailCaptureMode = True
            Dim cCursor As System.Windows.Forms.Cursor = Nothing
            Try
                cCursor = CreateFrameCursor()
            Catch ex As Exception
                cCursor = Nothing
            End Try
            If Not cCursor Is Nothing Then
                Me.Cursor = cCursor
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same toggle as btnCaptureThumbnail_Click, so clicking the thumbnail itself also starts or
    ''' cancels a capture.
    ''' </summary>
    Private Sub pbxThumbNail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbxThumbNail.Click
        If (bThumbnailCaptureMode = True) Then
            bThumbnailCaptureMode = False
            Me.Cursor = System.Windows.Forms.Cursors.Default
        Else
            bThumbnailCaptureMode = True
            Dim cCursor As System.Windows.Forms.Cursor = Nothing
            Try
                cCursor = CreateFrameCursor()
            Catch ex As Exception
                cCursor = Nothing
            End Try
            If Not cCursor Is Nothing Then
                Me.Cursor = cCursor
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ends any capture in progress and replaces the thumbnail with the Template resource image,
    ''' stretched to CursorSize. The same clone-then-dispose swap as in CaptureThumbnailImage
    ''' disposes the old image only once the box no longer shows it.
    ''' </summary>
    Private Sub btnResetThumbnail_Click(sender As System.Object, e As System.EventArgs) Handles btnResetThumbnail.Click
        'restore default, as in no thumbnail pic
        bThumbnailCaptureMode = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Dim bImgTmp As Bitmap = Nothing
        Try
            bImgTmp = New Bitmap(CursorSize.Width, CursorSize.Height, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
        Catch ex As Exception
            bImgTmp = Nothing
        End Try
        If Not bImgTmp Is Nothing Then
            Try
                'this obj gets 'Scope ref'ed
                Using g As Graphics = Graphics.FromImage(bImgTmp)
                    Dim rDefCanvSpace As New Rectangle(0, 0, CursorSize.Width, CursorSize.Height)
                    g.DrawImage(My.Resources.Resources.Template, rDefCanvSpace)
                End Using
            Catch ex As Exception
                'fail safe
            End Try
            Dim imgOld As Image = pbxThumbNail.Image
            pbxThumbNail.Image = bImgTmp.Clone
            If Not imgOld Is Nothing Then imgOld.Dispose()
            bImgTmp.Dispose()
            bImgTmp = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns a bitmap of CursorSize with a 1-pixel red outline, or Nothing when the bitmap cannot
    ''' be allocated. Width - 1 and Height - 1 keep the right and bottom lines inside the bitmap.
    ''' </summary>
    Private Function CreateFrame() As Bitmap
        'this obj gets 'procedural ref'ed since we CLONE the bmp 
        '   when we assign it to the picBox and then dispose this ref
        Dim bImgTmp As Bitmap = Nothing
        Try
            bImgTmp = New Bitmap(CursorSize.Width, CursorSize.Height, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
        Catch ex As Exception
            bImgTmp = Nothing
        End Try
        If bImgTmp Is Nothing Then
            Return bImgTmp
        End If
        Try
            'this obj gets 'Scope ref'ed
            Using g As Graphics = Graphics.FromImage(bImgTmp)
                g.DrawRectangle(Pens.Red, New Rectangle(0, 0, CursorSize.Width - 1, CursorSize.Height - 1))
            End Using
        Catch ex As Exception
            'fail safe
        End Try
        Return bImgTmp
    End Function

    ''' <summary>
    ''' Turns the frame bitmap into a cursor through a native icon handle, and the bitmap is
    ''' disposed when the Using block ends. The previous handle is destroyed only after the new
    ''' cursor exists, and the new handle is kept in hFrameIcon for the next call. If CreateFrame
    ''' returns Nothing, GetHicon throws; both callers catch this and keep the current cursor.
    ''' </summary>
    Private Function CreateFrameCursor() As System.Windows.Forms.Cursor
        Using bmpFrame As Bitmap = CreateFrame()
            Dim hNew As IntPtr = bmpFrame.GetHicon
            Dim cNew As New System.Windows.Forms.Cursor(hNew)
            If hFrameIcon <> IntPtr.Zero Then
                Try
                    ' Any failure of the native call is ignored, so cursor creation carries on
                    ' when user32 is absent.
                    DestroyIcon(hFrameIcon)
                Catch ex As Exception
                    'fail safe (no user32 under Mono)
                End Try
            End If
            hFrameIcon = hNew
            Return cNew
        End Using
    End Function

    ''' <summary>
    ''' Saves the current thumbnail as a BMP under MediaDir\Thumbs\Templates and returns the path
    ''' through ThumbNailPath, e.g. MediaDir "Media" and name "Intro" give
    ''' "Media\Thumbs\Templates\Intro.tmp.bmp". A blank name or a missing image leaves ThumbNailPath
    ''' untouched. So does a folder that cannot be created, after the error is logged. A failed save
    ''' is logged and sets ThumbNailPath to "TEMPLATE".
    ''' </summary>
    Private Sub WriteThumbnailFile(ByRef sTemplateNameOnly As String, ByRef ThumbNailPath As String)
        If sTemplateNameOnly.Trim = "" Then Exit Sub
        If pbxThumbNail.Image Is Nothing Then Exit Sub
        'prepare directories
        Dim sTmpPath As String = MediaDir
        ' Adding the backslash only when it is missing avoids a doubled separator whichever way
        ' MediaDir is written.
        If Not sTmpPath.EndsWith("\") Then sTmpPath &= "\"
        sTmpPath &= "Thumbs\Templates"
        Dim bDOuterr As Boolean = False
        If IO.Directory.Exists(sTmpPath) = False Then
            Try
                IO.Directory.CreateDirectory(sTmpPath)
            Catch ex As Exception
                If ex.Message Is Nothing = False Then
                    LOG.AddMSG(ex.Message, True)
                End If
                bDOuterr = True
            End Try
            If bDOuterr = True Then Exit Sub
        End If
        ThumbNailPath = sTmpPath & "\" & sTemplateNameOnly & ".tmp.bmp"
        Try
            ' A new Bitmap copy of the displayed image is saved, and the Using block disposes the
            ' copy right after.
            Using bmTmp As New Bitmap(pbxThumbNail.Image)
                bmTmp.Save(ThumbNailPath, System.Drawing.Imaging.ImageFormat.Bmp)
            End Using
        Catch ex As Exception
            LOG.AddMSG("frmTemplate : Could not save thumbnail @ path " & ThumbNailPath, True)
            If ex.Message Is Nothing = False Then LOG.AddMSG("  " & ex.Message, False)
            ThumbNailPath = "TEMPLATE"
        End Try
    End Sub

    ''' <summary>
    ''' Loads the thumbnail for a template file from MediaDir\Thumbs\Templates. The full file name
    ''' plus ".bmp" is tried first, then the name without its extension plus ".bmp", e.g.
    ''' "Intro.tpl" tries "Intro.tpl.bmp" and then "Intro.bmp". A blank path, a template file that
    ''' glob_FileExists does not find, or no matching thumbnail leaves the current image as it is.
    ''' </summary>
    Private Sub LoadThumbnailImage(ByRef sFullTemplatePath As String)
        If sFullTemplatePath.Trim = "" Or (glob_FileExists(sFullTemplatePath) = False) Then
            Exit Sub
        End If
        Dim sTmpPath As String = MediaDir
        If Not sTmpPath.EndsWith("\") Then sTmpPath &= "\"
        sTmpPath &= "Thumbs\Templates\"
        Dim sThumbFileName As String = System.IO.Path.GetFileName(sFullTemplatePath) & ".bmp"
        Dim sThumbFileNameNoExt As String = System.IO.Path.GetFileNameWithoutExtension(sFullTemplatePath) & ".bmp"
        If (glob_FileExists(sTmpPath & sThumbFileName) = True) Then
            pbxThumbNail.Image = SafeImageFromFile(sTmpPath & sThumbFileName)
        ElseIf (glob_FileExists(sTmpPath & sThumbFileNameNoExt) = True) Then
            pbxThumbNail.Image = SafeImageFromFile(sTmpPath & sThumbFileNameNoExt)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Applies the gesture chosen in pnl_Child_MouseDown to the current mouse position. Events
    ''' beyond the panel's width and height are dropped before scaling, so the handlers only see
    ''' points on the canvas. The point is then divided by the zoom factor like the mouse-down
    ''' point, so deltas and sizes are in template units. With NA nothing is dispatched, but the
    ''' canvas still redraws.
    ''' </summary>
    Private Sub pnl_Child_HandleMouseMove(ByVal e As MouseEventArgs)
        Dim fZoomFactor As Decimal = 1
        fZoomFactor = pnl_Child.ZoomPercent / 100

        Dim iX As Integer = e.X
        Dim iY As Integer = e.Y

        If e.X < 0 Then Exit Sub
        If e.X > pnl_Child.Width Then Exit Sub
        If e.Y < 0 Then Exit Sub
        If e.Y > pnl_Child.Height Then Exit Sub

        iX = iX / fZoomFactor
        iY = iY / fZoomFactor

        If pnl_Child_MouseAction = eMouseActions.Dragging Then
            DragHandler(iX, iY)
        ElseIf pnl_Child_MouseAction = eMouseActions.Scale Then
            ScaleHandler(iX, iY)
        ElseIf pnl_Child_MouseAction = eMouseActions.StretchHorizontallyRight Then
            StretchHoriz_RightHandler(iX, iY)
        ElseIf pnl_Child_MouseAction = eMouseActions.StretchHorizontallyLeft Then
            StretchHoriz_LeftHandler(iX, iY)
        ElseIf pnl_Child_MouseAction = eMouseActions.StretchVerticallyDown Then
            StretchVert_DownHandler(iX, iY)
        ElseIf pnl_Child_MouseAction = eMouseActions.StretchVerticallyUp Then
            StretchVert_UpHandler(iX, iY)
        End If
        ' ReDraw and Invalidate run after every accepted move, whichever handler ran.
        ReDraw()
        pnl_Child.Invalidate()
    End Sub

#End Region

#Region "Private Functions"

    ''' <summary>
    ''' Returns the area covered by the selected elements that have a non-zero size. X and Y are the
    ''' smallest left and top; Width and Height hold the largest right and bottom edges, not sizes.
    ''' For example, elements at (10,20) sized 100x50 and at (200,5) sized 30x30 give X 10, Y 5,
    ''' Width 230, Height 70. The 32000 start lets any real position replace it. With no such
    ''' element the result is Nothing, which for a Rectangle is the all-zero Rectangle.Empty.
    ''' </summary>
    Private Function CalculateTotalRectangleofGFXElements() As Rectangle
        Dim bbox As New Rectangle(32000, 32000, 0, 0)
        Dim bFound As Boolean = False
        Dim iMultiSelectCount As Integer = 0
        For iMultiSelectCount = 0 To (lstGfxObjs.SelectedIndices.Count - 1)
            Dim idx As Integer = lstGfxObjs.SelectedIndices.Item(iMultiSelectCount)
            Dim posPoint As Point
            Dim iObjWidth As Integer = 0
            Dim iObjHeight As Integer = 0
            If (ReturnObjectPosition(idx, posPoint, iObjWidth, iObjHeight)) Then
                If ((iObjWidth > 0) And (iObjHeight > 0)) Then
                    If posPoint.X < bbox.X Then bbox.X = posPoint.X
                    If posPoint.Y < bbox.Y Then bbox.Y = posPoint.Y
                    If (posPoint.X + iObjWidth) > bbox.Width Then bbox.Width = (posPoint.X + iObjWidth)
                    If (posPoint.Y + iObjHeight) > bbox.Height Then bbox.Height = (posPoint.Y + iObjHeight)
                    bFound = True
                End If
            End If
        Next iMultiSelectCount
        If bFound Then Return bbox
        Return Nothing
    End Function

    ''' <summary>
    ''' Moves every selected element by the mouse step since the last event. The delta is measured
    ''' from pPnl_Child_LastMouseDown, which is then set to the current point, so each call applies
    ''' only the new step. For example, last (150,50) and now (155,48) shift each element by (5,-2).
    ''' Points at or before zero on either axis are ignored and do not update the last point. The
    ''' position label is written only for a single selection.
    ''' </summary>
    Private Sub DragHandler(ByVal MouseX_PreScaled As Integer, ByVal MouseY_PreScaled As Integer)
        Me.Cursor = System.Windows.Forms.Cursors.SizeAll
        If MouseX_PreScaled <= 0 Then Exit Sub
        If MouseY_PreScaled <= 0 Then Exit Sub
        Dim deltaMouseX As Integer = MouseX_PreScaled - pPnl_Child_LastMouseDown.X
        Dim deltaMouseY As Integer = MouseY_PreScaled - pPnl_Child_LastMouseDown.Y

        pPnl_Child_LastMouseDown = New Point(MouseX_PreScaled, MouseY_PreScaled)

        Dim iMultiSelectCount As Integer = 0
        For iMultiSelectCount = 0 To (lstGfxObjs.SelectedIndices.Count - 1)
            Dim idx As Integer = lstGfxObjs.SelectedIndices.Item(iMultiSelectCount)
            Dim posPoint As Point
            Dim iWidth As Integer = -1
            Dim iHeight As Integer = -1
            If (ReturnObjectPosition(idx, posPoint, iWidth, iHeight)) Then
                Dim relPoint As Point = New Point(posPoint.X + deltaMouseX, posPoint.Y + deltaMouseY)
                SetObject_XPosition(idx, relPoint.X)
                SetObject_YPosition(idx, relPoint.Y)
                If lstGfxObjs.SelectedIndices.Count = 1 Then lblPositionDesc.Text = "Position X=" & relPoint.X.ToString & " Y=" & relPoint.Y.ToString
            End If
        Next iMultiSelectCount
    End Sub

    ''' <summary>
    ''' Resizes the selected element from its corner handle, keeping its width-to-height ratio and
    ''' its top-left corner. The new width is the mouse X minus the element's left, and the height
    ''' is that width divided by the ratio. A 200x80 element (ratio 2.5) at X 100 with the mouse at
    ''' 400 becomes 300x120. Nothing changes while the mouse is at or left of the left edge. The
    ''' width and height text boxes follow the new size.
    ''' </summary>
    Private Sub ScaleHandler(ByVal MouseX_PreScaled As Integer, ByVal MouseY_PreScaled As Integer)
        Me.Cursor = System.Windows.Forms.Cursors.SizeNWSE
        If MouseX_PreScaled > myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X Then
            Dim Prop As Decimal = 1
            Try
                ' With a zero height the quotient cannot be held in a Decimal, the conversion
                ' throws, and the Catch falls back to a ratio of 1.
                Prop = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width / myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height
            Catch ex As Exception
                Prop = 1
            End Try
            Dim NewWidth As Integer = MouseX_PreScaled - (myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X)
            Dim NewHeight As Integer = NewWidth / Prop
            Dim NewRectangle As New Rectangle(myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X, myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y, NewWidth, NewHeight)
            myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle = NewRectangle
            pnl_Child.Invalidate()
            txtImgWidth.Text = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width.ToString
            txtImgHeight.Text = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height.ToString
            NewRectangle = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Stretches the right edge to the mouse. Left, top and height stay, and the width becomes the
    ''' mouse X minus the left, e.g. left 100 and mouse 350 give width 250. Only positions right of
    ''' the left edge are applied, so the width stays at least 1.
    ''' </summary>
    Private Sub StretchHoriz_RightHandler(ByVal MouseX_PreScaled As Integer, ByVal MouseY_PreScaled As Integer)
        Me.Cursor = System.Windows.Forms.Cursors.SizeWE
        If MouseX_PreScaled > myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X Then
            Dim X_Zero_ing_Factor As Integer = MouseX_PreScaled - myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X
            Dim NewRectangle As New Rectangle(myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X, myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y, X_Zero_ing_Factor, myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height)
            myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle = NewRectangle
            pnl_Child.Invalidate()
            txtImgWidth.Text = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width.ToString
            txtImgHeight.Text = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height.ToString
            NewRectangle = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Moves the left edge to the mouse while the right edge stays put. The new left is the mouse
    ''' X, and the width is the old right minus it. For example, left 100 and width 200 (right 300)
    ''' with the mouse at 80 give left 80 and width 220. GraphicObjLocation and GraphicObjRectangle
    ''' are both set so they agree. Only positions left of the right edge apply.
    ''' </summary>
    Private Sub StretchHoriz_LeftHandler(ByVal MouseX_PreScaled As Integer, ByVal MouseY_PreScaled As Integer)
        'visually retain location on the right
        Me.Cursor = System.Windows.Forms.Cursors.SizeWE
        If MouseX_PreScaled < (myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X + myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width) Then
            Dim zeroed_with_offset As Integer = (myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X + myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width) - MouseX_PreScaled
            Dim NewRectangle As New Rectangle(MouseX_PreScaled, myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y, zeroed_with_offset, myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height)
            myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation = New Point(MouseX_PreScaled, myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y)
            myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle = NewRectangle
            pnl_Child.Invalidate()
            txtImgWidth.Text = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width.ToString
            txtImgHeight.Text = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height.ToString
            lblPositionDesc.Text = "Position X=" & MouseX_PreScaled.ToString & " Y=" & myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y.ToString
            NewRectangle = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Stretches the bottom edge to the mouse. Top, left and width stay, and the height becomes the
    ''' mouse Y minus the top, e.g. top 50 and mouse 170 give height 120. Positions at or above the
    ''' top are ignored.
    ''' </summary>
    Private Sub StretchVert_DownHandler(ByVal MouseX_PreScaled As Integer, ByVal MouseY_PreScaled As Integer)
        Me.Cursor = System.Windows.Forms.Cursors.SizeNS
        If MouseY_PreScaled > myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y Then
            Dim Y_Zero_ing_Factor As Integer = MouseY_PreScaled - myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y
            Dim NewRectangle As New Rectangle(myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X, myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y, myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width, Y_Zero_ing_Factor)
            myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle = NewRectangle
            pnl_Child.Invalidate()
            txtImgWidth.Text = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width.ToString
            txtImgHeight.Text = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height.ToString
            NewRectangle = Nothing
        End If
    End Sub

#End Region

End Class
