' Lists, nudges, aligns, centers, spaces and resizes the graphic elements of the template in
' myGfxTemplate, using the list box lstGfxObjs for both display and selection. ListGFXObjs adds
' rows in GfxElements order, and the move, align and resize routines treat each selected row index
' as an index into GfxElements. Positions are read through ReturnObjectPosition and written
' through SetObject_XPosition, SetObject_YPosition and SetObject_Size, which do nothing for
' indices past the array end or for empty slots. Background video layers and live windows get an
' extra parent-edge check on each position write. Each keyboard or menu action changes the
' geometry first and then calls ReDraw once, so the canvas shows the whole batch.
Partial Public Class frmTemplate
    Inherits System.Windows.Forms.Form

    Private Sub ListGFXObjs()
        If Not myGfxTemplate.GfxElements Is Nothing Then
            ' The list is rebuilt from scratch on each call, so the row order is the current
            ' element order.
            lstGfxObjs.Items.Clear()
            Dim r As Integer = 0
            For r = 0 To myGfxTemplate.GfxElements.Length - 1

                ' Filled slots are taken to sit at the front of the array, so the first empty slot
                ' ends the listing and later slots are never shown.
                If myGfxTemplate.GfxElements(r) Is Nothing Then
                    Exit For
                End If

                ' An asterisk is added when the element's rule has an operator that is neither
                ' blank nor "NONE" (compared without case). For example, an operator of "none "
                ' trims and upper-cases to "NONE" and gets no mark.
                Dim OpID As String = ""
                If myGfxTemplate.GfxElements(r).Rule.Param_Operator.Trim <> "" And myGfxTemplate.GfxElements(r).Rule.Param_Operator.Trim.ToUpper <> "NONE" Then
                    OpID = "*"
                End If


                ' Each element should add exactly one row here, because the move and align code
                ' maps a row index straight to the element index. A type with no matching branch
                ' adds no row, and every later row would then point at the wrong element.
                If myGfxTemplate.GfxElements(r).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Then
                    lstGfxObjs.Items.Add("[Live Window]")
                    ' Clearing the selection after each add leaves the list with nothing selected
                    ' once it is rebuilt.
                    lstGfxObjs.SelectedIndex = -1

                End If

                If myGfxTemplate.GfxElements(r).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then
                    lstGfxObjs.Items.Add("[BG Video Layer]")
                    lstGfxObjs.SelectedIndex = -1

                End If

                If myGfxTemplate.GfxElements(r).GraphicObjType = clsGFXElement.ObjTypes.TextObj Then
                    lstGfxObjs.Items.Add("T:" & myGfxTemplate.GfxElements(r).GraphicObjName & OpID)
                    lstGfxObjs.SelectedIndex = -1
                End If

                If myGfxTemplate.GfxElements(r).GraphicObjType = clsGFXElement.ObjTypes.RTD1 Then
                    lstGfxObjs.Items.Add("RTD1" & myGfxTemplate.GfxElements(r).DynamicSRCDesc & OpID)
                    lstGfxObjs.SelectedIndex = -1
                End If
                If myGfxTemplate.GfxElements(r).GraphicObjType = clsGFXElement.ObjTypes.RTD2 Then
                    lstGfxObjs.Items.Add("RTD2:" & myGfxTemplate.GfxElements(r).DynamicSRCDesc & OpID)
                    lstGfxObjs.SelectedIndex = -1
                End If

                If myGfxTemplate.GfxElements(r).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Then
                    lstGfxObjs.Items.Add("SC1:" & myGfxTemplate.GfxElements(r).DynamicSRCDesc & OpID)
                    lstGfxObjs.SelectedIndex = -1
                End If

                If myGfxTemplate.GfxElements(r).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Then
                    lstGfxObjs.Items.Add("SC2:" & myGfxTemplate.GfxElements(r).DynamicSRCDesc & OpID)
                    lstGfxObjs.SelectedIndex = -1
                End If

                If myGfxTemplate.GfxElements(r).GraphicObjType = clsGFXElement.ObjTypes.StatCrew_Headshot_Home Or myGfxTemplate.GfxElements(r).GraphicObjType = clsGFXElement.ObjTypes.StatCrew_Headshot_Guest Then
                    lstGfxObjs.Items.Add(myGfxTemplate.GfxElements(r).GraphicObjName & OpID)
                    lstGfxObjs.SelectedIndex = -1
                End If

                If myGfxTemplate.GfxElements(r).GraphicObjType = clsGFXElement.ObjTypes.ImageObj Then
                    lstGfxObjs.Items.Add("PIC:" & myGfxTemplate.GfxElements(r).GraphicObjName & OpID)
                    lstGfxObjs.SelectedIndex = -1
                End If

                If myGfxTemplate.GfxElements(r).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF Then
                    lstGfxObjs.Items.Add("APNG:" & myGfxTemplate.GfxElements(r).GraphicObjName & OpID)
                    lstGfxObjs.SelectedIndex = -1
                End If

                If myGfxTemplate.GfxElements(r).GraphicObjType = clsGFXElement.ObjTypes.PNG_Sequence Then
                    lstGfxObjs.Items.Add("PNG:" & myGfxTemplate.GfxElements(r).GraphicObjName & OpID)
                    lstGfxObjs.SelectedIndex = -1
                End If

                If myGfxTemplate.GfxElements(r).GraphicObjType = clsGFXElement.ObjTypes.WebVariable Then
                    ' The description comes from the variable registry lookup. If that lookup
                    ' finds nothing, or the description is empty, the row falls back to the stored
                    ' variable number.
                    Dim v As New clsWebVBLs.classVBL
                    v = v.GetVBL(myGfxTemplate.GfxElements(r).WebVariableNumber)
                    If Not v Is Nothing Then
                        If v.VBLDesc = "" Then
                            lstGfxObjs.Items.Add("REG:" & myGfxTemplate.GfxElements(r).WebVariableNumber & OpID)
                        Else
                            lstGfxObjs.Items.Add("REG:" & v.VBLDesc & OpID)
                        End If

                    Else
                        lstGfxObjs.Items.Add("REG" & myGfxTemplate.GfxElements(r).WebVariableNumber & OpID)
                    End If


                End If

                If myGfxTemplate.GfxElements(r).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Then
                    ' A throwaway element is created only to read the shared table of date/time
                    ' formats.
                    Dim tmpDateTimeGfx As New clsGFXElement
                    ' The row shows the format only when the stored selection is within the format table.
                    ' Otherwise the row shows no format.
                    If myGfxTemplate.GfxElements(r).SystemDateTimeSelection >= 0 AndAlso tmpDateTimeGfx.SystemDateTimeFormats.Length >= myGfxTemplate.GfxElements(r).SystemDateTimeSelection + 1 Then
                        lstGfxObjs.Items.Add("D/T:" & tmpDateTimeGfx.SystemDateTimeFormats(myGfxTemplate.GfxElements(r).SystemDateTimeSelection).ToString & OpID)
                    Else
                        lstGfxObjs.Items.Add("D/T:" & OpID)
                    End If
                    tmpDateTimeGfx = Nothing
                End If

                If myGfxTemplate.GfxElements(r).GraphicObjType = clsGFXElement.ObjTypes.PieChart Then
                    lstGfxObjs.Items.Add(myGfxTemplate.GfxElements(r).GraphicObjName)
                    lstGfxObjs.SelectedIndex = -1
                End If

            Next

            Dim x As Integer = lstGfxObjs.Items.Count

            lstGfxObjs.Refresh()

        End If

    End Sub

    ''' <summary>
    ''' Returns True and fills ObjLoc, ObjWidth and ObjHeight only when the template, the array and
    ''' the slot all exist and the index is below the array length. Otherwise it returns False and
    ''' leaves the outputs as the caller passed them. When a caller leaves out the optional size
    ''' arguments, the width and height are still written but go to temporaries that are then
    ''' discarded.
    ''' </summary>
    Private Function ReturnObjectPosition(ByVal idx_ofTemplateElement As Integer, ByRef ObjLoc As Point, Optional ByRef ObjWidth As Integer = -1, Optional ByRef ObjHeight As Integer = -1) As Boolean
        If Not myGfxTemplate Is Nothing Then
            If Not myGfxTemplate.GfxElements Is Nothing Then
                If myGfxTemplate.GfxElements.Length > idx_ofTemplateElement Then
                    If Not myGfxTemplate.GfxElements(idx_ofTemplateElement) Is Nothing Then
                        Dim z As New Point
                        z.X = myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjLocation.X
                        z.Y = myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjLocation.Y
                        ObjWidth = myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjRectangle.Width
                        ObjHeight = myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjRectangle.Height
                        ObjLoc = z
                        Return (True)
                    End If
                End If
            End If
        End If
        Return (False)
    End Function

    ''' <summary>
    ''' Only X changes, and the stored Y is kept. For background video layers and live windows, the
    ''' move is dropped when the right edge would pass the parent width. For example, with a parent
    ''' width of 1920 and a width of 640, X=1300 gives 1940 and is refused, while X=1280 gives 1920
    ''' and is accepted. No other type is checked.
    ''' </summary>
    Private Sub SetObject_XPosition(ByVal idx_ofTemplateElement As Integer, ByVal New_X_Value As Integer)
        If Not myGfxTemplate Is Nothing Then
            If Not myGfxTemplate.GfxElements Is Nothing Then
                If myGfxTemplate.GfxElements.Length > idx_ofTemplateElement Then
                    If Not myGfxTemplate.GfxElements(idx_ofTemplateElement) Is Nothing Then
                        Dim z As New Point
                        z.Y = myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjLocation.Y
                        With myGfxTemplate.GfxElements(idx_ofTemplateElement)
                            z.X = New_X_Value
                            If .GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Or .GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Then
                                If New_X_Value + .GraphicObjRectangle.Width <= .GraphicObjParentSize.Width Then
                                    .GraphicObjLocation = z
                                End If
                            Else
                                .GraphicObjLocation = z
                            End If
                        End With

                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' This mirrors SetObject_XPosition on the vertical axis. For background video layers and live
    ''' windows, a new Y is kept only if Y plus the height is at most the parent height. Other types
    ''' accept any Y, negative values included.
    ''' </summary>
    Private Sub SetObject_YPosition(ByVal idx_ofTemplateElement As Integer, ByVal New_Y_Value As Integer)
        If Not myGfxTemplate Is Nothing Then
            If Not myGfxTemplate.GfxElements Is Nothing Then
                If myGfxTemplate.GfxElements.Length > idx_ofTemplateElement Then
                    If Not myGfxTemplate.GfxElements(idx_ofTemplateElement) Is Nothing Then
                        Dim z As New Point
                        With myGfxTemplate.GfxElements(idx_ofTemplateElement)
                            z.Y = New_Y_Value
                            z.X = myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjLocation.X
                            If .GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Or .GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Then
                                If New_Y_Value + .GraphicObjRectangle.Height <= .GraphicObjParentSize.Height Then
                                    .GraphicObjLocation = z
                                End If
                            Else
                                .GraphicObjLocation = z
                            End If
                        End With
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' A rectangle with zero or negative width or height is ignored, so callers cannot collapse an
    ''' element. The whole rectangle is stored, but placement is still set separately through the
    ''' location setters.
    ''' </summary>
    Private Sub SetObject_Size(ByVal idx_ofTemplateElement As Integer, ByVal New_Rec As Rectangle)
        If Not myGfxTemplate Is Nothing Then
            If Not myGfxTemplate.GfxElements Is Nothing Then
                If myGfxTemplate.GfxElements.Length > idx_ofTemplateElement Then
                    If Not myGfxTemplate.GfxElements(idx_ofTemplateElement) Is Nothing And New_Rec.Width > 0 And New_Rec.Height > 0 Then
                        myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjRectangle = New_Rec
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each selected element moves up one pixel. The label shows coordinates only when exactly one
    ''' row is selected and is blanked for multi-selection. There is no floor at zero here.
    ''' </summary>
    Private Sub MoveObjectsUP()
        Dim cntr As Integer = 0
        Dim ObjIdx As Integer
        For cntr = 0 To lstGfxObjs.SelectedIndices.Count - 1
            ObjIdx = lstGfxObjs.SelectedIndices(cntr)
            Dim Objpos As New Point
            If ReturnObjectPosition(ObjIdx, Objpos) Then
                Objpos.Y = Objpos.Y - 1
                SetObject_YPosition(ObjIdx, Objpos.Y)
                If lstGfxObjs.SelectedIndices.Count = 1 Then lblPositionDesc.Text = "Position X=" & Objpos.X.ToString & " Y=" & Objpos.Y.ToString Else lblPositionDesc.Text = ""
            End If
        Next
        ReDraw()
    End Sub

    ''' <summary>
    ''' When more than one row is selected, each selected element gets the average of their Y
    ''' values. For example, Y values of 100 and 121 give 221/2 = 110.5, and CInt rounds half to
    ''' even, giving 110. -255 marks "no average computed", so with one or no rows selected nothing
    ''' moves, but ReDraw still runs.
    ''' </summary>
    Private Sub AlignTopEdgesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AlignTopEdgesToolStripMenuItem.Click
        Dim cntr As Integer = 0
        Dim newYvalue As Integer = -255
        Dim TotalYs As Integer = 0
        If lstGfxObjs.SelectedIndices.Count > 1 Then
            For cntr = 0 To lstGfxObjs.SelectedIndices.Count - 1
                Dim ObjIDx As Integer
                ObjIDx = lstGfxObjs.SelectedIndices(cntr)
                Dim z As New Point
                If ReturnObjectPosition(ObjIDx, z) Then TotalYs = TotalYs + z.Y
            Next
            ' The divisor counts every selected row, including any whose position lookup failed
            ' and added nothing to the total.
            newYvalue = CInt(TotalYs / lstGfxObjs.SelectedIndices.Count)
        End If

        If Not newYvalue = -255 Then
            For cntr = 0 To lstGfxObjs.SelectedIndices.Count - 1
                Dim ObjIDx As Integer
                ObjIDx = lstGfxObjs.SelectedIndices(cntr)
                SetObject_YPosition(ObjIDx, newYvalue)
            Next
        End If
        ReDraw()

    End Sub
    ''' <summary>
    ''' The position is read back after the set, so the single-selection label shows the stored Y
    ''' even when the bottom-edge check refused the move.
    ''' </summary>
    Private Sub MoveObjectsDown()
        Dim cntr As Integer = 0
        Dim ObjIdx As Integer
        For cntr = 0 To lstGfxObjs.SelectedIndices.Count - 1
            ObjIdx = lstGfxObjs.SelectedIndices(cntr)
            Dim Objpos As New Point
            If ReturnObjectPosition(ObjIdx, Objpos) Then
                Objpos.Y = Objpos.Y + 1
                SetObject_YPosition(ObjIdx, Objpos.Y)
                ReturnObjectPosition(ObjIdx, Objpos)
                If lstGfxObjs.SelectedIndices.Count = 1 Then lblPositionDesc.Text = "Position X=" & Objpos.X.ToString & " Y=" & Objpos.Y.ToString Else lblPositionDesc.Text = ""
            End If
        Next
        ReDraw()
    End Sub

    ''' <summary>
    ''' Elements already at X=0 are skipped, so this nudge never makes X negative. Moving up, by
    ''' contrast, has no such floor.
    ''' </summary>
    Private Sub MoveObjectsLeft()
        Dim cntr As Integer = 0
        Dim ObjIdx As Integer
        For cntr = 0 To lstGfxObjs.SelectedIndices.Count - 1
            ObjIdx = lstGfxObjs.SelectedIndices(cntr)
            Dim Objpos As New Point
            If ReturnObjectPosition(ObjIdx, Objpos) Then
                If Objpos.X > 0 Then
                    Objpos.X = Objpos.X - 1
                    SetObject_XPosition(ObjIdx, Objpos.X)
                    If lstGfxObjs.SelectedIndices.Count = 1 Then lblPositionDesc.Text = "Position X=" & Objpos.X.ToString & " Y=" & Objpos.Y.ToString Else lblPositionDesc.Text = ""
                End If
            End If
        Next
        ReDraw()
    End Sub

    ''' <summary>
    ''' This works like the top-edge alignment but on X. It uses the same -255 marker, the same rule
    ''' that at least two rows must be selected, and the same round-half-to-even averaging.
    ''' </summary>
    Private Sub AlignLeftEdgesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AlignLeftEdgesToolStripMenuItem.Click

        Dim cntr As Integer = 0
        Dim newXvalue As Integer = -255
        Dim TotalXs As Integer = 0

        If lstGfxObjs.SelectedIndices.Count > 1 Then

            For cntr = 0 To lstGfxObjs.SelectedIndices.Count - 1
                Dim ObjIDx As Integer
                ObjIDx = lstGfxObjs.SelectedIndices(cntr)
                Dim z As New Point
                If ReturnObjectPosition(ObjIDx, z) Then TotalXs = TotalXs + z.X
            Next
            newXvalue = CInt(TotalXs / lstGfxObjs.SelectedIndices.Count)

        End If

        If Not newXvalue = -255 Then
            For cntr = 0 To lstGfxObjs.SelectedIndices.Count - 1
                Dim ObjIDx As Integer
                ObjIDx = lstGfxObjs.SelectedIndices(cntr)
                SetObject_XPosition(ObjIDx, newXvalue)
                If lstGfxObjs.SelectedIndices.Count = 1 Then
                    Dim z As New Point
                    lblPositionDesc.Text = "Position X=" & z.X.ToString & " Y=" & z.Y.ToString
                Else
                    lblPositionDesc.Text = ""
                End If
            Next
        End If

        ReDraw()

    End Sub

    Private Sub AlignCentersToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AlignCentersToolStripMenuItem.Click
        CenterObjects()
    End Sub

    Private Sub DistributeVerticallyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DistributeVerticallyToolStripMenuItem.Click
        VerticalDistance_Average()
    End Sub

    ''' <summary>
    ''' The selected elements are aligned on the average of their horizontal centers, where each
    ''' center is X + CInt(width/2). For example, X=100 with W=200 has center 200, and X=300 with
    ''' W=100 has center 350, so the average is 275. The new X values are then 275-100=175 and
    ''' 275-50=225.
    ''' </summary>
    Private Sub CenterObjects()
        Dim cntr As Integer = 0
        Dim TotalxCenters As Integer = 0
        Dim NewXCenter As Integer = -1024
        If lstGfxObjs.SelectedIndices.Count > 1 Then
            For cntr = 0 To lstGfxObjs.SelectedIndices.Count - 1
                Dim ObjIDx As Integer
                ObjIDx = lstGfxObjs.SelectedIndices(cntr)
                Dim z As New Point
                Dim W As Integer = 0
                Dim H As Integer = -1

                if ReturnObjectPosition(ObjIDx, z, W, H) then
                    TotalxCenters = TotalxCenters + (z.X + CInt(W / 2))
                End If
            Next
            NewXCenter = CInt(TotalxCenters / lstGfxObjs.SelectedIndices.Count)
        End If

        If NewXCenter <> -1024 Then
            For cntr = 0 To lstGfxObjs.SelectedIndices.Count - 1
                Dim ObjIDx As Integer
                ObjIDx = lstGfxObjs.SelectedIndices(cntr)
                ' By position, H receives the width and w the height here, so the subtraction
                ' below uses half the width.
                Dim Z As New Point
                Dim H As Integer = 0
                Dim w As Integer = -1

                If ReturnObjectPosition(ObjIDx, Z, H, w) then
                    dim Newx as integer = CInt(NewXCenter - (H / 2))
                    SetObject_XPosition(ObjIDx, Newx)
                End If
                If lstGfxObjs.SelectedIndices.Count = 1 Then
                    lblPositionDesc.Text = "Position X=" & Z.X.ToString & " Y=" & Z.Y.ToString
                Else
                    lblPositionDesc.Text = ""
                End If
            Next
        End If
        ReDraw()
    End Sub

    ''' <summary>
    ''' Vertical spacing is evened out across the selected elements in selection order, which
    ''' follows the row order and not the Y order. The first and last entries keep their Y. Each
    ''' middle entry goes to the first entry's Y plus a multiple of the average spacing. For
    ''' example, with Y values 10, 70 and 90, the spacing is 40 and the middle element moves to 50.
    ''' </summary>
    Private Sub VerticalDistance_Average()
        If Not lstGfxObjs.SelectedIndices Is Nothing Then
            Dim cntr As Integer = 0
            Dim lstRectangles As New List(Of CustomRectangle)
            If lstGfxObjs.SelectedIndices.Count > 1 Then
                For cntr = 0 To lstGfxObjs.SelectedIndices.Count - 1
                    Dim ObjIDx As Integer
                    ObjIDx = lstGfxObjs.SelectedIndices(cntr)
                    Dim Z As New Point
                    Dim H As Integer
                    Dim w As Integer

                    If ReturnObjectPosition(ObjIDx, Z, H, w) Then
                        ' The size is built as (width, height), since H and w receive the values
                        ' in that positional order.
                        Dim RR As New Rectangle(Z, New Size(H, w))
                        Dim CCust As New CustomRectangle
                        CCust._Rectangle = RR
                        CCust._Index = ObjIDx
                        lstRectangles.Add(CCust)
                    End If
                Next
                If Not lstRectangles Is Nothing Then

                    If lstRectangles.Count > 1 Then
                        Dim AverDist As Integer = -1
                        AverDist = CalcAverageSpacing(lstRectangles)
                        Dim NextYpos As Integer = lstRectangles(0)._Rectangle.Y
                        Dim index As Integer = lstRectangles(0)._Index
                        SetObject_YPosition(index, NextYpos)
                        NextYpos = NextYpos + AverDist

                        ' A negative spacing skips repositioning the middle elements, so only the
                        ' end entries are rewritten with their own Y.
                        If AverDist >= 0 Then
                            For cntr = 1 To lstRectangles.Count - 2
                                If cntr > 0 AndAlso Not lstRectangles(cntr) Is Nothing Then
                                    index = lstRectangles(cntr)._Index
                                    SetObject_YPosition(index, NextYpos)
                                    NextYpos = NextYpos + AverDist
                                End If
                            Next
                        End If

                        ' The last entry is written back at its own Y, so the spread between the
                        ' first and last entries does not change.
                        NextYpos = lstRectangles(lstRectangles.Count - 1)._Rectangle.Y
                        index = lstRectangles(lstRectangles.Count - 1)._Index
                        SetObject_YPosition(index, NextYpos)
                    End If
                End If
                ReDraw()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns (highest Y - lowest Y) / (count - 1), rounded by CInt. For example, Y values 10, 50
    ''' and 90 give 80/2 = 40. With fewer than three boxes it returns 0, so a two-element selection
    ''' leaves both elements in place.
    ''' </summary>
    Private Function CalcAverageSpacing(ByVal Boxes As List(Of CustomRectangle)) As Integer
        If Boxes Is Nothing Then
            Return (0)
        End If

        If Boxes.Count < 3 Then
            Return (0)
        End If

        Dim MinY As Integer = Integer.MaxValue
        Dim MaxY As Integer = Integer.MinValue
        Dim cntr As Integer = 0
        For cntr = 0 To Boxes.Count - 1
            If Not Boxes(cntr) Is Nothing Then
                If Boxes(cntr)._Rectangle.Y < MinY Then
                    MinY = Boxes(cntr)._Rectangle.Y
                End If
                If Boxes(cntr)._Rectangle.Y > MaxY Then
                    MaxY = Boxes(cntr)._Rectangle.Y
                End If
            End If
        Next

        ' A negative lowest Y is clamped to 0. If that clamp pushes it above the highest Y, it is
        ' raised by a further 10, and the distance comes out negative.
        If MinY < 0 Then
            MinY = 0
        End If
        If MaxY < MinY Then
            MinY = MinY + 10
        End If

        Dim Distance As Integer = MaxY - MinY

        Dim AverageSpacing As Integer = 0
        Try
            AverageSpacing = CInt(Distance / (Boxes.Count - 1))
        Catch ex As Exception
            AverageSpacing = 0
        End Try

        Return (AverageSpacing)

    End Function

    Private Sub MoveObjectsRight()
        Dim cntr As Integer = 0
        Dim ObjIdx As Integer
        For cntr = 0 To lstGfxObjs.SelectedIndices.Count - 1
            ObjIdx = lstGfxObjs.SelectedIndices(cntr)
            Dim Objpos As New Point
            If ReturnObjectPosition(ObjIdx, Objpos) Then
                Objpos.X = Objpos.X + 1
                SetObject_XPosition(ObjIdx, Objpos.X)
                If lstGfxObjs.SelectedIndices.Count = 1 Then lblPositionDesc.Text = "Position X=" & Objpos.X.ToString & " Y=" & Objpos.Y.ToString Else lblPositionDesc.Text = ""
            End If
        Next
        ReDraw()
    End Sub

    Private Sub ResizeFullScreenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResizeFullScreenToolStripMenuItem.Click
        ResizeObjectFullScreen()
    End Sub

    Private Sub ResizeObjectFullScreen()
        Dim cntr As Integer = 0
        Dim ObjIdx As Integer
        For cntr = 0 To lstGfxObjs.SelectedIndices.Count - 1
            ObjIdx = lstGfxObjs.SelectedIndices(cntr)
            Dim z As New Rectangle(0, 0, myGfxTemplate.ParentCanvas.Width, myGfxTemplate.ParentCanvas.Height)
            Me.SetObject_Size(ObjIdx, z)
            Me.SetObject_XPosition(ObjIdx, 0)
            Me.SetObject_YPosition(ObjIdx, 0)
        Next
        ReDraw()
    End Sub

    ''' <summary>
    ''' This only acts while the element list has focus. Ctrl+Space with Up or Down is compared as
    ''' an exact combination, so it never matches the plain arrow keys. Every arrow key that reaches
    ''' this point for the list returns True, so the list's own arrow handling never runs.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean

        If msg.HWnd = lstGfxObjs.Handle Then
            If keyData = (Keys.Up Or Keys.Space Or Keys.Control) Then
                MoveGfxObj_UPList(-1)
                Return (True)
            End If

            If keyData = Keys.Up Then
                MoveObjectsUP()
                Return (True)
            End If

            If keyData = (Keys.Down Or Keys.Space Or Keys.Control) Then
                MoveGfxObj_DOWNList(-1)
                Return (True)
            End If

            If keyData = Keys.Down Then
                MoveObjectsDown()
                Return (True)
            End If

            If keyData = Keys.Right Then
                MoveObjectsRight()
                Return (True)
            End If

            If keyData = Keys.Left Then
                MoveObjectsLeft()
                Return (True)
            End If

            Return MyBase.ProcessCmdKey(msg, keyData)

        End If

        Return MyBase.ProcessCmdKey(msg, keyData)

    End Function

    ''' <summary>
    ''' The letters U, D, L and R (in any case) nudge the element in SelectedObjIndex by one pixel.
    ''' The location is written directly, so the parent-edge checks in the SetObject routines do not
    ''' apply. Setting Handled stops the list from also treating the letter as a type-ahead search
    ''' key.
    ''' </summary>
    Private Sub lstGfxObjs_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstGfxObjs.KeyPress
        If SelectedObjIndex < 0 Then Exit Sub
        e.Handled = True

        Dim gLoc As New Point
        Dim NoData As Boolean = False
        ' Any failure to read the element, such as a missing array or an index outside it, resets
        ' the selection index to -1 and ends the handler.
        Try
            gLoc = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation
        Catch ex As Exception
            SelectedObjIndex = -1
            NoData = True
        End Try

        If NoData Then
            Exit Sub
        End If

        Select Case UCase(CStr(e.KeyChar))
            Case "U"
                gLoc.Y = gLoc.Y - 1
                myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation = gLoc
            Case "D"
                gLoc.Y = gLoc.Y + 1
                myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation = gLoc
            Case "L"
                gLoc.X = gLoc.X - 1
                myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation = gLoc
            Case "R"
                gLoc.X = gLoc.X + 1
                myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation = gLoc
        End Select
        ' The row is reselected only when the index is above zero and still within the list's row
        ' count.
        If SelectedObjIndex <> 0 And Not SelectedObjIndex = -1 And SelectedObjIndex <= lstGfxObjs.Items.Count - 1 Then lstGfxObjs.SelectedIndex = SelectedObjIndex
        ReDraw()
    End Sub


    Private Sub lstGfxObjs_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstGfxObjs.DragDrop

    End Sub

    Private Sub lstGfxObjs_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstGfxObjs.DragOver

    End Sub

    ''' <summary>
    ''' Each mouse button goes to its own handler, and the right-button handler is checked first.
    ''' </summary>
    Private Sub lstGfxObjs_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstGfxObjs.MouseDown

        If e.Button = Windows.Forms.MouseButtons.Right Then
            lstGfxObjs_RightClick_Handler()
        End If

        If e.Button = Windows.Forms.MouseButtons.Left Then
            lstGfxObjs_LeftClick_Handler()
        End If

    End Sub


End Class
