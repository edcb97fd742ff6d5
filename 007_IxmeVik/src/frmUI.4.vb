' Builds the playout surfaces at start-up from the layouts held in tmpLOCntnr. For each layout it
' registers a sign with mvp, mirrors that layout's settings into a Displays entry, and adds a
' uc_PlayCntrl preview to gbox_Previews. It then stacks eight named layers on the sign, each
' holding one section per layout section, and finally routes the sign to the program window or to
' an SDI renderer. Displays and ucPlayCntrl are shared arrays indexed by the sign index that mvp
' returns. The order is fixed: sign, then display record and preview, then layers and sections,
' then output routing.
Imports System.Data.OleDb

Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

#Region "Start-Up"
    ''' <summary>
    ''' Creates one mvp sign per layout until _MaxAllowedSignIndex is reached. It stops early if
    ''' there are no layouts, and it also stops when a layout has no sections, after telling the
    ''' user. Every array slot and mvp call for a sign uses the index that AddSign returned for it.
    ''' </summary>
    Private Function AddSigns_AddSections_SetPGMWindow() As Boolean
        AddSigns_AddSections_SetPGMWindow = False

        Dim tmpLayout As cls3DDisplayLayout = New cls3DDisplayLayout
        Dim sIndx As Short = 0
        ' Seeding sIndx with the current sign count lets the cap check below apply before the
        ' first AddSign. Signs that already exist count against _MaxAllowedSignIndex.
        sIndx = mvp.getSignCount
        LOG.AddMSG("glob_Load3DLayout->Axmvplay2.getSignCount Returned " & sIndx.ToString, False)

        ' A missing container, a missing Layouts array or an empty one ends the method before any
        ' sign is added.
        If tmpLOCntnr Is Nothing Then Exit Function
        If tmpLOCntnr.Layouts Is Nothing Then Exit Function
        If tmpLOCntnr.Layouts.Length <= 0 Then Exit Function

        LOG.AddMSG("Entering Sign and Section Loop ---------->", False)
        Dim BgColor As System.Drawing.Color
        Dim BugColor As System.Drawing.Color
        For Each tmpLayout In tmpLOCntnr.Layouts
            ' sIndx here holds the index returned by the previous AddSign, or the starting count
            ' on the first pass. For example, with a maximum of 4 and the last sign at index 4, no
            ' further layouts are processed.
            If sIndx >= _MaxAllowedSignIndex Then Exit For
            Dim b As Boolean

            ' The sign is sized to the layout surface, and the returned index becomes the slot
            ' used in Displays, ucPlayCntrl and _ChannelColors for this layout.
            sIndx = mvp.AddSign(tmpLayout.SurfaceSize.Width, tmpLayout.SurfaceSize.Height)
            LOG.AddMSG("glob_Load3DLayout->Axmvplay2.AddSign Returned " & sIndx.ToString, False)

            b = mvp.setSignName(sIndx, tmpLayout.SurfaceName)
            LOG.AddMSG("DVI Added sign #" & sIndx.ToString & " Name [" & tmpLayout.SurfaceName & "] Size= " & tmpLayout.SurfaceSize.ToString & " Returned " & b.ToString, False)

            ' ReDim Preserve grows Displays so that sIndx is its upper bound and keeps the records
            ' of earlier signs. The slot is then filled with a fresh record.
            ReDim Preserve Displays(sIndx)
            Displays(sIndx) = New clsDisplaySurface()
            With Displays(sIndx)
                .DisplayName = tmpLayout.SurfaceName

                .Sign_Width = tmpLayout.SurfaceSize.Width
                ' Output size starts out equal to the sign size, and both are taken from the
                ' layout's SurfaceSize.
                .Output_Width = tmpLayout.SurfaceSize.Width

                .Sign_Height = tmpLayout.SurfaceSize.Height
                .Output_Height = tmpLayout.SurfaceSize.Height

                .bAllowBGResize = tmpLayout.bAllowBGResize

                .bLiveCapture = tmpLayout.bShowLive
                .bStretchLive = tmpLayout.bStretchLive

                ' iScalerIndex is cast straight to the Scalers enum, so its stored number must
                ' match an enum member.
                .ExternalScaler = CType(tmpLayout.iScalerIndex, clsDisplaySurface.Scalers)
                .ExternalScalerIP = tmpLayout.sScalerCom

                .BGColor_ARGB = tmpLayout.ProgramWindowBGColor_ARGB

                .bDeInterlaceLive = tmpLayout.bDeInterlaceLive
                .RenderToOutput = tmpLayout.RenderToOutput
            End With

            ' Mini mode overrides the layout: no live capture and no external scaler, whatever the
            ' configuration says.
            If glob_ProgramSettings.MiniMode = True Then
                With Displays(sIndx)
                    .bLiveCapture = False
                    .ExternalScaler = clsDisplaySurface.Scalers.None
                    .ExternalScalerIP = ""
                End With
            End If


            'Create Play Controls
            ReDim Preserve ucPlayCntrl(sIndx)
            ucPlayCntrl(sIndx) = New uc_PlayCntrl
            ucPlayCntrl(sIndx)._3DIndex = sIndx
            ucPlayCntrl(sIndx).DisplayName = tmpLayout.SurfaceName

            ' The scaler values are read back from Displays rather than the layout, so the play
            ' control sees the mini-mode override applied above.
            ucPlayCntrl(sIndx).ExternalScaler = Displays(sIndx).ExternalScaler
            ucPlayCntrl(sIndx).ExternalScalerIP = Displays(sIndx).ExternalScalerIP
            ucPlayCntrl(sIndx).SwitcherModeSupported = glob_BlackmagicSetings.EnableSwitcherMode

            ' Initialize runs before the control is added to gbox_Previews and before it is
            ' positioned.
            ucPlayCntrl(sIndx).Initialize()

            gbox_Previews.Controls.Add(ucPlayCntrl(sIndx))
            ' Previews sit side by side in sign order. For example, a control 250 wide for sign 2
            ' is placed at x = 500, y = 0.
            ucPlayCntrl(sIndx).Location = New System.Drawing.Point(ucPlayCntrl(sIndx).Width * sIndx, 0)
            ' The channel color is looked up by sign index, so _ChannelColors needs an entry for
            ' every index that can reach this line.
            ucPlayCntrl(sIndx).ID_Color = _ChannelColors(sIndx).ToArgb

            ' Each preview's master playlist messages are routed to the same form handler.
            AddHandler ucPlayCntrl(sIndx).MasterPlayListUpdate, AddressOf Me.ucPlayCntrl_MasterPlaylistMessage

            Dim iSect As Integer = 0
            Dim sSectIndex As Short = 0
            ' A layout without sections shows a modal notice and ends the whole method. The sign
            ' and preview for this layout are already created at that point, and earlier layouts
            ' keep their full setup.
            If tmpLayout.arSections Is Nothing Then
                Dim msg As String = "The Playout Configuration is missing output sections. Please open Settings Menu \ Playout Configuration and Add Input/Output sections."
                Dim box As diaMsgBox = New diaMsgBox(msg, "Missing Sections", True, True, False, True, False, 1)
                box.ShowDialog(Me)
                If Not box Is Nothing Then
                    box.Dispose()
                End If
                Exit Function

            End If
            BgColor = Color.Black
            BugColor = Color.FromArgb(0, 0, 0, 0)
            ' The BG color comes from the layout's stored ARGB value. The earlier Black and
            ' transparent defaults only matter if this line is removed.
            BgColor = Color.FromArgb(tmpLayout.ProgramWindowBGColor_ARGB)
            LOG.AddMSG("Extracted BG Color from Layout", False)
            ' Only RGB is tested, so black with any alpha disables chroma, and BugColor stays
            ' fully transparent (0,0,0,0) for every section below.
            If BgColor.R = 0 And BgColor.G = 0 And BgColor.B = 0 Then
                Displays(sIndx).EnableChroma = False
            Else
                ' Any non-black background becomes an opaque copy of itself. For example, ARGB
                ' (128,255,0,0) gives a section color of (255,255,0,0) and turns chroma on.
                BugColor = Color.FromArgb(255, BgColor.R, BgColor.G, BgColor.B)
                Displays(sIndx).EnableChroma = True
            End If

            '*********************Add Wallpaper Layers***********************
            sSectIndex = mvp.AddLayer(sIndx, "Wallpaper")
            ' The wallpaper layer is added first, and every later layer is added on top of it in
            ' the same sequence for every sign.
            LOG.AddMSG("me.mvp.AddLayer(Wallpaper) Returned " & sSectIndex.ToString, False)
            LOG.AddMSG("DVI Added layer " & sSectIndex.ToString, False)
            ' Every layer gets one section per layout section, with the same source and
            ' destination rectangles. The eight layers therefore line up one over another.
            For iSect = 0 To tmpLayout.arSections.Length - 1
                Dim bl As Boolean

                ' The section index returned here is per sign and layer, and it is the value
                ' passed to the name and color calls that follow.
                Dim sectIndex As Short = mvp.AddSection(sIndx, sSectIndex, tmpLayout.arSections(iSect).rSRC.X, tmpLayout.arSections(iSect).rSRC.Y, tmpLayout.arSections(iSect).rSRC.Width, tmpLayout.arSections(iSect).rSRC.Height, tmpLayout.arSections(iSect).rDST.X, tmpLayout.arSections(iSect).rDST.Y, tmpLayout.arSections(iSect).rDST.Width, tmpLayout.arSections(iSect).rDST.Height)
                LOG.AddMSG("Added section " & sectIndex.ToString & " to sign " & sIndx.ToString & " layer " & sSectIndex.ToString & " SRC Size= " & tmpLayout.arSections(iSect).rSRC.ToString & " DST Size= " & tmpLayout.arSections(iSect).rDST.ToString, False)

                ' The name joins sign, layer and section indices with no separator. For example,
                ' sign 0, layer 2, section 1 gives "Sec021".
                Dim SecName As String = "Sec" & sIndx.ToString & sSectIndex.ToString & sectIndex.ToString
                bl = mvp.setSectionName(sIndx, sSectIndex, sectIndex, SecName)
                LOG.AddMSG("me.mvp.setSectionName Returned " & bl.ToString, False)

                ' The logged layer value is a fixed '0' text, not sSectIndex, so the log shows 0
                ' whatever AddLayer returned.
                LOG.AddMSG("Setting Wallpaper Section Color-> SignIndex=" & sIndx.ToString & " Layer= '0' Section=" & sectIndex.ToString & " RGBA=" & BugColor.R.ToString & "," & BugColor.G.ToString & "," & BugColor.B.ToString & "," & BugColor.A.ToString, False)
                ' The color call names the layer through the _3DLayers constant, while the name
                ' call uses the index AddLayer returned. Both reach the same layer only while the
                ' AddLayer order matches those constants, so keep the two in step when adding or
                ' reordering layers.
                bl = mvp.setSectionBkColor(sIndx, _3DLayers.CanvasWallpaper, sectIndex, BugColor.R, BugColor.G, BugColor.B, BugColor.A)
                LOG.AddMSG("me.mvp.setSectionBkColor Returned " & bl.ToString, False)

            Next

            '*********************Add LIVE Layers***********************
            iSect = 0
            ' The LIVE layer repeats the wallpaper pattern: the same sections, names built the
            ' same way, and the same BugColor background.
            sSectIndex = mvp.AddLayer(sIndx, "LIVE")
            LOG.AddMSG("me.mvp.AddLayer(LIVE) Returned " & sSectIndex.ToString, False)
            LOG.AddMSG("DVI Added layer " & sSectIndex.ToString, False)
            For iSect = 0 To tmpLayout.arSections.Length - 1
                Dim bl As Boolean

                Dim sectIndex As Short = mvp.AddSection(sIndx, sSectIndex, tmpLayout.arSections(iSect).rSRC.X, tmpLayout.arSections(iSect).rSRC.Y, tmpLayout.arSections(iSect).rSRC.Width, tmpLayout.arSections(iSect).rSRC.Height, tmpLayout.arSections(iSect).rDST.X, tmpLayout.arSections(iSect).rDST.Y, tmpLayout.arSections(iSect).rDST.Width, tmpLayout.arSections(iSect).rDST.Height)
                LOG.AddMSG("Added section " & sectIndex.ToString & " to sign " & sIndx.ToString & " layer " & sSectIndex.ToString & " SRC Size= " & tmpLayout.arSections(iSect).rSRC.ToString & " DST Size= " & tmpLayout.arSections(iSect).rDST.ToString, False)

                Dim SecName As String = "Sec" & sIndx.ToString & sSectIndex.ToString & sectIndex.ToString
                bl = mvp.setSectionName(sIndx, sSectIndex, sectIndex, SecName)
                LOG.AddMSG("me.mvp.setSectionName Returned " & bl.ToString, False)

                ' Unlike the wallpaper loop, this result is not logged.
                bl = mvp.setSectionBkColor(sIndx, _3DLayers.LIVE, sectIndex, BugColor.R, BugColor.G, BugColor.B, BugColor.A)
            Next

            '*********************Add BG_ClipLayer***********************
            iSect = 0
            ' The background clip layer is third in the stack and is built the same way as the
            ' layers before it.
            sSectIndex = mvp.AddLayer(sIndx, "BG_ClipLayer")
            LOG.AddMSG("me.mvp.AddLayer(BG_ClipLayer) Returned " & sSectIndex.ToString, False)
            LOG.AddMSG("DVI Added layer " & sSectIndex.ToString, False)
            For iSect = 0 To tmpLayout.arSections.Length - 1
                Dim bl As Boolean

                Dim sectIndex As Short = mvp.AddSection(sIndx, sSectIndex, tmpLayout.arSections(iSect).rSRC.X, tmpLayout.arSections(iSect).rSRC.Y, tmpLayout.arSections(iSect).rSRC.Width, tmpLayout.arSections(iSect).rSRC.Height, tmpLayout.arSections(iSect).rDST.X, tmpLayout.arSections(iSect).rDST.Y, tmpLayout.arSections(iSect).rDST.Width, tmpLayout.arSections(iSect).rDST.Height)
                LOG.AddMSG("Added section " & sectIndex.ToString & " to sign " & sIndx.ToString & " layer " & sSectIndex.ToString & " SRC Size= " & tmpLayout.arSections(iSect).rSRC.ToString & " DST Size= " & tmpLayout.arSections(iSect).rDST.ToString, False)

                Dim SecName As String = "Sec" & sIndx.ToString & sSectIndex.ToString & sectIndex.ToString
                bl = mvp.setSectionName(sIndx, sSectIndex, sectIndex, SecName)
                LOG.AddMSG("me.mvp.setSectionName Returned " & bl.ToString, False)

                bl = mvp.setSectionBkColor(sIndx, _3DLayers.BG_ClipLayer, sectIndex, BugColor.R, BugColor.G, BugColor.B, BugColor.A)
            Next

            '*********************Add BG_BugIntro***********************
            iSect = 0
            ' The background bug intro layer follows and again copies every layout section.
            sSectIndex = mvp.AddLayer(sIndx, "BG_BugIntro")
            LOG.AddMSG("me.mvp.AddLayer(BG_BugIntro) Returned " & sSectIndex.ToString, False)
            LOG.AddMSG("DVI Added layer " & sSectIndex.ToString, False)
            For iSect = 0 To tmpLayout.arSections.Length - 1
                Dim bl As Boolean

                Dim sectIndex As Short = mvp.AddSection(sIndx, sSectIndex, tmpLayout.arSections(iSect).rSRC.X, tmpLayout.arSections(iSect).rSRC.Y, tmpLayout.arSections(iSect).rSRC.Width, tmpLayout.arSections(iSect).rSRC.Height, tmpLayout.arSections(iSect).rDST.X, tmpLayout.arSections(iSect).rDST.Y, tmpLayout.arSections(iSect).rDST.Width, tmpLayout.arSections(iSect).rDST.Height)
                LOG.AddMSG("Added section " & sectIndex.ToString & " to sign " & sIndx.ToString & " layer " & sSectIndex.ToString & " SRC Size= " & tmpLayout.arSections(iSect).rSRC.ToString & " DST Size= " & tmpLayout.arSections(iSect).rDST.ToString, False)

                Dim SecName As String = "Sec" & sIndx.ToString & sSectIndex.ToString & sectIndex.ToString
                bl = mvp.setSectionName(sIndx, sSectIndex, sectIndex, SecName)
                LOG.AddMSG("me.mvp.setSectionName Returned " & bl.ToString, False)

                bl = mvp.setSectionBkColor(sIndx, _3DLayers.BG_BugIntro, sectIndex, BugColor.R, BugColor.G, BugColor.B, BugColor.A)
            Next

            '*********************Add BG_Bug Layer****************
            iSect = 0
            ' The background bug layer is added next, with the same section geometry and color
            ' rule.
            sSectIndex = mvp.AddLayer(sIndx, "BG_Bug")
            LOG.AddMSG("me.mvp.AddLayer(BG_Bug) Returned " & sSectIndex.ToString, False)
            LOG.AddMSG("DVI Added layer " & sSectIndex.ToString, False)
            For iSect = 0 To tmpLayout.arSections.Length - 1
                Dim bl As Boolean

                Dim sectIndex As Short = mvp.AddSection(sIndx, sSectIndex, tmpLayout.arSections(iSect).rSRC.X, tmpLayout.arSections(iSect).rSRC.Y, tmpLayout.arSections(iSect).rSRC.Width, tmpLayout.arSections(iSect).rSRC.Height, tmpLayout.arSections(iSect).rDST.X, tmpLayout.arSections(iSect).rDST.Y, tmpLayout.arSections(iSect).rDST.Width, tmpLayout.arSections(iSect).rDST.Height)
                LOG.AddMSG("Added section " & sectIndex.ToString & " to sign " & sIndx.ToString & " layer " & sSectIndex.ToString & " SRC Size= " & tmpLayout.arSections(iSect).rSRC.ToString & " DST Size= " & tmpLayout.arSections(iSect).rDST.ToString, False)

                Dim SecName As String = "Sec" & sIndx.ToString & sSectIndex.ToString & sectIndex.ToString
                bl = mvp.setSectionName(sIndx, sSectIndex, sectIndex, SecName)
                LOG.AddMSG("me.mvp.setSectionName Returned " & bl.ToString, False)

                bl = mvp.setSectionBkColor(sIndx, _3DLayers.BG_Bug, sectIndex, BugColor.R, BugColor.G, BugColor.B, BugColor.A)
            Next

            '*********************Add FG_BugIntro Layer****************
            iSect = 0
            ' The foreground layers start here, in the order intro, bug and clip, and they mirror
            ' the background ones.
            sSectIndex = mvp.AddLayer(sIndx, "FG_BugIntro")
            LOG.AddMSG("me.mvp.AddLayer(FG_BugIntro) Returned " & sSectIndex.ToString, False)
            LOG.AddMSG("DVI Added layer " & sSectIndex.ToString, False)
            For iSect = 0 To tmpLayout.arSections.Length - 1
                Dim bl As Boolean

                Dim sectIndex As Short = mvp.AddSection(sIndx, sSectIndex, tmpLayout.arSections(iSect).rSRC.X, tmpLayout.arSections(iSect).rSRC.Y, tmpLayout.arSections(iSect).rSRC.Width, tmpLayout.arSections(iSect).rSRC.Height, tmpLayout.arSections(iSect).rDST.X, tmpLayout.arSections(iSect).rDST.Y, tmpLayout.arSections(iSect).rDST.Width, tmpLayout.arSections(iSect).rDST.Height)
                LOG.AddMSG("Added section " & sectIndex.ToString & " to sign " & sIndx.ToString & " layer " & sSectIndex.ToString & " SRC Size= " & tmpLayout.arSections(iSect).rSRC.ToString & " DST Size= " & tmpLayout.arSections(iSect).rDST.ToString, False)

                Dim SecName As String = "Sec" & sIndx.ToString & sSectIndex.ToString & sectIndex.ToString
                bl = mvp.setSectionName(sIndx, sSectIndex, sectIndex, SecName)
                LOG.AddMSG("me.mvp.setSectionName Returned " & bl.ToString, False)

                bl = mvp.setSectionBkColor(sIndx, _3DLayers.FG_BugIntro, sectIndex, BugColor.R, BugColor.G, BugColor.B, BugColor.A)
            Next

            '*********************Add FG_Bug Layer****************
            iSect = 0
            ' The foreground bug layer uses the same per-section loop as every other layer.
            sSectIndex = mvp.AddLayer(sIndx, "FG_Bug")
            LOG.AddMSG("me.mvp.AddLayer(FG_Bug) Returned " & sSectIndex.ToString, False)
            LOG.AddMSG("DVI Added layer " & sSectIndex.ToString, False)
            For iSect = 0 To tmpLayout.arSections.Length - 1
                Dim bl As Boolean

                Dim sectIndex As Short = mvp.AddSection(sIndx, sSectIndex, tmpLayout.arSections(iSect).rSRC.X, tmpLayout.arSections(iSect).rSRC.Y, tmpLayout.arSections(iSect).rSRC.Width, tmpLayout.arSections(iSect).rSRC.Height, tmpLayout.arSections(iSect).rDST.X, tmpLayout.arSections(iSect).rDST.Y, tmpLayout.arSections(iSect).rDST.Width, tmpLayout.arSections(iSect).rDST.Height)
                LOG.AddMSG("Added section " & sectIndex.ToString & " to sign " & sIndx.ToString & " layer " & sSectIndex.ToString & " SRC Size= " & tmpLayout.arSections(iSect).rSRC.ToString & " DST Size= " & tmpLayout.arSections(iSect).rDST.ToString, False)

                Dim SecName As String = "Sec" & sIndx.ToString & sSectIndex.ToString & sectIndex.ToString
                bl = mvp.setSectionName(sIndx, sSectIndex, sectIndex, SecName)
                LOG.AddMSG("me.mvp.setSectionName Returned " & bl.ToString, False)

                bl = mvp.setSectionBkColor(sIndx, _3DLayers.FG_Bug, sectIndex, BugColor.R, BugColor.G, BugColor.B, BugColor.A)
            Next

            '*********************Add FG_ClipLayer Layer****************
            iSect = 0
            ' The foreground clip layer is the last one added, so it is the final layer in the
            ' AddLayer order.
            sSectIndex = mvp.AddLayer(sIndx, "FG_ClipLayer")
            LOG.AddMSG("me.mvp.AddLayer(FG_ClipLayer) Returned " & sSectIndex.ToString, False)
            LOG.AddMSG("DVI Added layer " & sSectIndex.ToString, False)
            For iSect = 0 To tmpLayout.arSections.Length - 1
                Dim bl As Boolean

                Dim sectIndex As Short = mvp.AddSection(sIndx, sSectIndex, tmpLayout.arSections(iSect).rSRC.X, tmpLayout.arSections(iSect).rSRC.Y, tmpLayout.arSections(iSect).rSRC.Width, tmpLayout.arSections(iSect).rSRC.Height, tmpLayout.arSections(iSect).rDST.X, tmpLayout.arSections(iSect).rDST.Y, tmpLayout.arSections(iSect).rDST.Width, tmpLayout.arSections(iSect).rDST.Height)
                LOG.AddMSG("Added section " & sectIndex.ToString & " to sign " & sIndx.ToString & " layer " & sSectIndex.ToString & " SRC Size= " & tmpLayout.arSections(iSect).rSRC.ToString & " DST Size= " & tmpLayout.arSections(iSect).rDST.ToString, False)

                Dim SecName As String = "Sec" & sIndx.ToString & sSectIndex.ToString & sectIndex.ToString
                bl = mvp.setSectionName(sIndx, sSectIndex, sectIndex, SecName)
                LOG.AddMSG("me.mvp.setSectionName Returned " & bl.ToString, False)

                bl = mvp.setSectionBkColor(sIndx, _3DLayers.FG_ClipLayer, sectIndex, BugColor.R, BugColor.G, BugColor.B, BugColor.A)
            Next

            '*********************Set Program Windows****************
            iSect = 0
            ' BugColor is reset to the default Color before the next layout recomputes it.
            BugColor = Nothing
            ' A short pause comes before routing the sign, after all of its layers and sections
            ' have been added.
            Threading.Thread.Sleep(200)
            ' Routing is chosen case-insensitively from RenderToOutput. For example, "sdi b"
            ' matches the second SDI case.
            Select Case tmpLayout.RenderToOutput.ToUpper
                Case "DVI"
                    ' DVI output renders into _PgmWindow through its window handle, passed as an
                    ' Integer.
                    Dim IntRes As Short = mvp.setSignProgramWindow(sIndx, CInt(_PgmWindow.Handle.ToInt64))
                    LOG.AddMSG("me.mvp.setSignProgramWindow for Sign# " & sIndx & " Returned " & IntRes.ToString, False)
                    Threading.Thread.Sleep(100)
                Case "SDI1", "SDI A"
                    ' Both "SDI1" and "SDI A" select video-out renderer 0.
                    Dim IntRes As Short = mvp.setSignVideoOutRenderer(sIndx, 0)
                    LOG.AddMSG("me.mvp.setSignVideoOutRenderer for Sign# " & sIndx & " Returned " & IntRes.ToString, False)
                    Threading.Thread.Sleep(100)
                Case "SDI2", "SDI B"
                    ' Both "SDI2" and "SDI B" select video-out renderer 1.
                    Dim IntRes As Short = mvp.setSignVideoOutRenderer(sIndx, 1)
                    LOG.AddMSG("me.mvp.setSignVideoOutRenderer for Sign# " & sIndx & " Returned " & IntRes.ToString, False)
                    Threading.Thread.Sleep(100)
                Case Else
                    ' Any other value falls back to DVI. Only the layout object is rewritten here;
                    ' Displays(sIndx).RenderToOutput keeps the value copied earlier.
                    tmpLayout.RenderToOutput = "DVI"
                    Dim IntRes As Short = mvp.setSignProgramWindow(sIndx, CInt(_PgmWindow.Handle.ToInt64))
                    LOG.AddMSG("me.mvp.setSignProgramWindow for Sign# " & sIndx & " Returned " & IntRes.ToString, False)
                    Threading.Thread.Sleep(100)
            End Select

        Next
        ' The loop variable is cleared once every layout has been handled or the loop has exited
        ' at the cap.
        tmpLayout = Nothing

    End Function
#End Region

End Class
