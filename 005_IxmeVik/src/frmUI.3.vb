' Builds the output pipeline for one display layout. It checks that the layout's output target is
' usable, creates a sign on mvp sized to the layout surface, fills it with a fixed stack of named
' layers that each hold every layout section, and then binds the sign to its destination: the DVI
' form's window handle, an SDI renderer or an NDI renderer. SDI and NDI helpers size the
' per-channel program forms to the configured output resolution, and the SDI helper creates and
' caches one renderer index per channel. For NDI the required order is: resize the form, add the
' renderer, then build the sign. Shared state is glob_OutputSettings, the per-channel form fields
' and the _SDIn_Form_RenderIndex caches.
Imports System.Runtime.InteropServices

Partial Public Class frmUI
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Creates one sign for the layout and wires it to its output. It returns False before touching
    ''' mvp if the layout is null, the target is blank or the target is not enabled. signIndex is
    ''' handed back ByRef from mvp.AddSign. Once the sign exists the result is True, even when
    ''' naming, layer or binding calls later report failure, because those only log.
    ''' </summary>
    Private Function INIT_AddSigns_Layers_Sections_FromLayout(ByVal Layout As cls3DDisplayLayout, ByRef signIndex As Int16, ByVal RenderIndex As Int16) As Boolean

        If Layout Is Nothing Then
            LOG.AddMSG("Layout is NULL", True)
            Return False
        End If
        LOG.AddMSG("Adding Sign from Layout: Type= " & Layout.RenderToOutput & " Using RenderIndex " & RenderIndex.ToString, False)
        ' A blank or whitespace-only target gives the sign nowhere to render, so nothing is
        ' created.
        If Layout.RenderToOutput.Trim.ToLower = "" Then
            LOG.AddMSG("RenderToOutput is NULL", True)
            Return False
        End If
        ' This check runs before the routing below and can rewrite an unready SDI target to "gfx"
        ' on this same layout object, which sends the layout down the gfx branch instead.
        If Not IsThisOutputEnabled(Layout) Then
            LOG.AddMSG("RenderToOutput target is not enabled", True)
            Return False
        End If
        ' The sign surface takes the layout's surface size, and the returned index addresses every
        ' later sign, layer and section call.
        signIndex = mvp.AddSign(Layout.SurfaceSize.Width, Layout.SurfaceSize.Height)
        LOG.AddMSG("  mvp.AddSign Returned signIndex " & signIndex.ToString, False)
        LOG.AddMSG("mvp.SetSignName: idx[" & signIndex.ToString & "] Name [" & Layout.SurfaceName & "]", False)
        If Not mvp.setSignName(signIndex, Layout.SurfaceName) Then
            LOG.AddMSG("mvp.SetSignName: FALSE", True)
        End If
        ' Layers and their sections are added first, then the sign brightness and background, and
        ' only then is the sign bound to an output.
        INIT_AddAllLayersAndSections(signIndex, Layout)
        INIT_SetSignBKColor(signIndex, Layout)
        ' Targets are tested for "gfx", then "sdi", then "ndi", and the first match wins. A target
        ' containing none of them gets a sign with no output binding, and the function still
        ' returns True.
        If Layout.RenderToOutput.Trim.ToLower.Contains("gfx") Then
            INIT_DVI_SetPGMWindow(signIndex)
        ElseIf Layout.RenderToOutput.Trim.ToLower.Contains("sdi") Then
            LOG.AddMSG("setRendererBkColor for SDI RenderIndex " & RenderIndex.ToString, False)
            ' The SDI renderer background is set to zero black with zero alpha.
            If Not mvp.setRendererBkColor(RenderIndex, 0, 0, 0, 0) Then
                LOG.AddMSG("setRendererBkColor Returned FALSE for SDI RenderIndex " & RenderIndex.ToString, True)
            End If
            INT_SDI_setVideoOutRenderer(signIndex, RenderIndex)
        ElseIf Layout.RenderToOutput.Trim.ToLower.Contains("ndi") Then
            LOG.AddMSG("setRendererBkColor for NDI RenderIndex " & RenderIndex.ToString, False)
            ' Color.Transparent carries R, G and B of 255 with alpha 0, so the NDI renderer gets
            ' transparent white, unlike the SDI branch's transparent black.
            Dim cclr As Color = Color.Transparent
            If Not mvp.setRendererBkColor(RenderIndex, cclr.R, cclr.G, cclr.B, cclr.A) Then
                LOG.AddMSG("setRendererBkColor Returned FALSE for NDI RenderIndex " & RenderIndex.ToString, True)
            End If
            INT_NDI_setVideoOutRenderer(signIndex, RenderIndex)
        End If


        Return True
    End Function
    ''' <summary>
    ''' Decides from substrings of RenderToOutput whether the target can be used. An SDI target
    ''' always yields True, but an unready channel is rewritten to "gfx" on the caller's layout. An
    ''' NDI target is True only when that channel is enabled and has a format index of 0 or above.
    ''' "gfx" is always True. Channel digits are tested 1 to 4 in order, so a target such as "sdi
    ''' 12" resolves to channel 1.
    ''' </summary>
    Private Function IsThisOutputEnabled(ByVal Layout As cls3DDisplayLayout) As Boolean
        Dim bOK As Boolean = False
        If Layout Is Nothing Then
            Return False
        End If
        If Layout.RenderToOutput.Trim = "" Then
            Return False
        End If
        If glob_OutputSettings Is Nothing Then
            Return False
        End If
        ' "sdi" is tested before "ndi" and "gfx", so a string containing several keywords follows
        ' the SDI rules.
        If Layout.RenderToOutput.Trim.ToLower.Contains("sdi") Then

            If Layout.RenderToOutput.Trim.ToLower.Contains("1") Then
                ' The channel counts as ready when the mode value combined with the CapID check
                ' comes out true; otherwise the layout is redirected rather than rejected.
                If (glob_OutputSettings.SDI_1.Current_MODE) And glob_OutputSettings.SDI_1.CapID > -1 Then
                    bOK = True
                    Return True
                Else
                    ' This mutation persists on the layout object, so the caller's later
                    ' Contains("gfx") test routes it to the DVI program window.
                    Layout.RenderToOutput = "gfx"
                    bOK = True
                    Return True
                End If
            ElseIf Layout.RenderToOutput.Trim.ToLower.Contains("2") Then
                If (glob_OutputSettings.SDI_2.Current_MODE) And glob_OutputSettings.SDI_2.CapID > -1 Then
                    bOK = True
                    Return True
                Else
                    Layout.RenderToOutput = "gfx"
                    bOK = True
                    Return True
                End If
            ElseIf Layout.RenderToOutput.Trim.ToLower.Contains("3") Then
                If (glob_OutputSettings.SDI_3.Current_MODE) And glob_OutputSettings.SDI_3.CapID > -1 Then
                    bOK = True
                    Return True
                Else
                    Layout.RenderToOutput = "gfx"
                    bOK = True
                    Return True
                End If
            ElseIf Layout.RenderToOutput.Trim.ToLower.Contains("4") Then
                If (glob_OutputSettings.SDI_4.Current_MODE) And glob_OutputSettings.SDI_4.CapID > -1 Then
                    bOK = True
                    Return True
                Else
                    Layout.RenderToOutput = "gfx"
                    bOK = True
                    Return True
                End If
            End If
        ElseIf Layout.RenderToOutput.Trim.ToLower.Contains("ndi") Then

            If Layout.RenderToOutput.Trim.ToLower.Contains("1") Then
                ' An unready NDI channel returns False, unlike SDI, so no sign is created for it.
                If glob_OutputSettings.NDI_1_Enabled And (glob_OutputSettings.NDI_1_CurrentFormat > -1) Then
                    bOK = True
                    Return True
                Else
                    Return False
                End If
            ElseIf Layout.RenderToOutput.Trim.ToLower.Contains("2") Then
                If glob_OutputSettings.NDI_2_Enabled And (glob_OutputSettings.NDI_2_CurrentFormat > -1) Then
                    bOK = True
                    Return True
                Else
                    Return False
                End If
            ElseIf Layout.RenderToOutput.Trim.ToLower.Contains("3") Then
                If glob_OutputSettings.NDI_3_Enabled And (glob_OutputSettings.NDI_3_CurrentFormat > -1) Then
                    bOK = True
                    Return True
                Else
                    Return False
                End If
            ElseIf Layout.RenderToOutput.Trim.ToLower.Contains("4") Then
                If glob_OutputSettings.NDI_4_Enabled And (glob_OutputSettings.NDI_4_CurrentFormat > -1) Then
                    bOK = True
                    Return True
                Else
                    Return False
                End If
            End If
        ElseIf Layout.RenderToOutput.Trim.ToLower.Contains("gfx") Then
            ' A gfx target needs no per-channel settings, only the non-null glob_OutputSettings
            ' checked above.
            bOK = True
            Return True
        End If
        ' This line is reached only for an "sdi" or "ndi" target with no digit 1 to 4, or for a
        ' target with none of the three keywords, and bOK is still False then.
        Return bOK
    End Function
    ''' <summary>
    ''' Sets the sign to full brightness and then to the layout's program window background. Any
    ''' colour whose R, G and B are all zero is forced to fully transparent; for example, opaque
    ''' black 0xFF000000 becomes (0,0,0,0), while a dark grey keeps its own alpha.
    ''' </summary>
    Private Sub INIT_SetSignBKColor(ByVal signIndex As Int16, ByVal Layout As cls3DDisplayLayout)
        Dim cBK As Color = Color.FromArgb(0, 0, 0, 0)
        cBK = Color.FromArgb(Layout.ProgramWindowBGColor_ARGB)
        If cBK.R = 0 And cBK.G = 0 And cBK.B = 0 Then cBK = Color.FromArgb(0, 0, 0, 0)
        mvp.setSignBrightness(signIndex, 1.0F)
        mvp.setSignBkColor(signIndex, cBK.R, cBK.G, cBK.B, cBK.A)

    End Sub
    ''' <summary>
    ''' Adds nine layers in array order, and each one receives a copy of every layout section.
    ''' "BG_BugIntro" appears twice, so two layers carry that name. The first layer that mvp fails
    ''' to create stops the loop, leaving earlier layers in place, and the section result for each
    ''' layer is not checked.
    ''' </summary>
    Private Sub INIT_AddAllLayersAndSections(ByVal signIndex As Int16, ByVal Layout As cls3DDisplayLayout)
        Dim layerIndex As Int16
        Dim layerName As String
        Dim arLayerNames As String() = {"Wallpaper", "LIVE",
                                         "BG_ClipLayer",
                                         "BG_BugIntro", "BG_BugIntro", "BG_Bug",
                                         "FG_BugIntro", "FG_Bug",
                                         "FG_ClipLayer"}
        For Each layerName In arLayerNames
            layerIndex = mvp.AddLayer(signIndex, layerName)
            If layerIndex = -1 Then ' Failed to create Layer
                LOG.AddMSG("Adding Layer Returned -1 EXIT", True)
                Exit Sub
            End If
            INIT_AddAllSections(signIndex, layerIndex, Layout)
        Next

    End Sub
    ''' <summary>
    ''' Maps each non-null section's source rectangle to its destination rectangle on the given
    ''' layer. Null entries are skipped. The function returns False when there are no sections, or
    ''' at the first failed AddSection, and any sections already added stay on the layer.
    ''' </summary>
    Private Function INIT_AddAllSections(ByVal signIndex As Int16, ByVal layerIndex As Int16, ByVal Layout As cls3DDisplayLayout) As Boolean
        Dim sec As cls3DDisplayLayout.clsSection
        If Layout Is Nothing Then Return False
        If Layout.arSections Is Nothing Then Return False
        If Layout.arSections.Length <= 0 Then Return False
        For Each sec In Layout.arSections
            If Not sec Is Nothing Then
                Dim secIndex As Int16 = mvp.AddSection(signIndex, layerIndex, sec.rSRC.X, sec.rSRC.Y, sec.rSRC.Width, sec.rSRC.Height, sec.rDST.X, sec.rDST.Y, sec.rDST.Width, sec.rDST.Height)
                If secIndex = -1 Then
                    LOG.AddMSG("Adding section Returned -1 EXIT", True)
                    Return False
                End If
                ' The indices are joined without separators, so different triples can share a
                ' name; for example, sign 1, layer 2, section 34 and sign 12, layer 3, section 4
                ' both give "Sec1234".
                Dim SectionName As String = "Sec" & signIndex.ToString & layerIndex.ToString & secIndex.ToString
                If Not mvp.setSectionName(signIndex, layerIndex, secIndex, SectionName) Then
                    LOG.AddMSG("Adding setSectionName: Returned FALSE", True)
                End If
                ' Every section starts with zero black and zero alpha, so only the content drawn
                ' into it is visible.
                Dim cBK As Color = Color.FromArgb(0, 0, 0, 0)
                If Not mvp.setSectionBkColor(signIndex, layerIndex, secIndex, cBK.R, cBK.G, cBK.B, cBK.A) Then
                    LOG.AddMSG("  setSectionBkColor: Returned FALSE", True)
                End If

            End If

        Next
        Return True
    End Function
    ''' <summary>
    ''' Binds the sign to the DVI form's window handle as its program window. The returned value is
    ''' only logged.
    ''' </summary>
    Private Sub INIT_DVI_SetPGMWindow(ByVal signIndex As Int16)
        LOG.AddMSG("mvp.setSignProgramWindow: SI[" & signIndex.ToString & "] DVI.Handle = " & _DVI_Form.Handle.ToInt64.ToString, False)
        Dim tt As Int16 = -1
        tt = mvp.setSignProgramWindow(signIndex, _DVI_Form.Handle.ToInt64)
        LOG.AddMSG("  mvp.setSignProgramWindow: Returned [" & tt.ToString & "]", False)
    End Sub
    ''' <summary>
    ''' Attaches the sign to an existing renderer index, the same route the NDI path uses. The
    ''' result is only logged and not returned.
    ''' </summary>
    Private Sub INT_SDI_setVideoOutRenderer(ByVal signIndx As Int16, ByVal sdiRender As Int16)
        Dim found As Int16 = -1
        LOG.AddMSG("mvp.setSignVideoOutRenderer Set SignIndex" & signIndx.ToString & " For RenderIndex " & sdiRender.ToString, False)
        found = mvp.setSignVideoOutRenderer(signIndx, sdiRender)
        LOG.AddMSG("   mvp.setSignVideoOutRenderer Returned " & found.ToString & " For RenderIndex " & sdiRender.ToString & " Sign Index " & signIndx, False)
    End Sub
    ''' <summary>
    ''' True when any layout in tmpLOCntnr has a RenderToOutput equal to SDIName, ignoring case and
    ''' surrounding spaces. This is an exact match, unlike the Contains tests elsewhere, so "sdi1"
    ''' does not match "SDI 1".
    ''' </summary>
    Private Function IsSDIInLayout(ByVal SDIName As String) As Boolean
        If tmpLOCntnr Is Nothing Then
            Return False
        End If
        If tmpLOCntnr.Layouts Is Nothing Then
            Return False
        End If
        If tmpLOCntnr.Layouts.Length <= 0 Then
            Return False
        End If
        Dim bfound As Boolean = False
        For Each l As cls3DDisplayLayout In tmpLOCntnr.Layouts
            If Not l Is Nothing Then
                If l.RenderToOutput.Trim.ToUpper = SDIName.Trim.ToUpper Then bfound = True : Exit For
            End If
        Next
        Return bfound
    End Function
    ''' <summary>
    ''' SDIChannel must be the bare digit "1" to "4", not "SDI 1". The function reads the configured
    ''' device and capability for that channel, asks mvp for its output resolution and sizes the
    ''' matching program form to it. It returns True only when a positive resolution is obtained.
    ''' </summary>
    Private Function INIT_ReSizeSDI_PgmForm(ByVal SDIChannel As String) As Boolean
        Dim sDevName As String = ""
        Dim iCapID As Integer = -1
        LOG.AddMSG("INIT_ReSizeSDI_PgmForm " & SDIChannel, False)
        If SDIChannel.ToUpper = "1" Then
            sDevName = glob_OutputSettings.SDI_1.Output_DeviceName
            iCapID = glob_OutputSettings.SDI_1.CapID
        ElseIf SDIChannel.ToUpper = "2" Then
            sDevName = glob_OutputSettings.SDI_2.Output_DeviceName
            iCapID = glob_OutputSettings.SDI_2.CapID
        ElseIf SDIChannel.ToUpper = "3" Then
            sDevName = glob_OutputSettings.SDI_3.Output_DeviceName
            iCapID = glob_OutputSettings.SDI_3.CapID
        ElseIf SDIChannel.ToUpper = "4" Then
            sDevName = glob_OutputSettings.SDI_4.Output_DeviceName
            iCapID = glob_OutputSettings.SDI_4.CapID
        Else
            LOG.AddMSG("Improper SDI Channel", True)
            Return False
        End If
        LOG.AddMSG("INIT_ReSizeSDI_PgmForm DeviceName= " & sDevName & " CapID= " & iCapID, False)
        ' Or evaluates both sides. A missing device name or a CapID of -1 means the channel is not
        ' configured, so mvp is never queried.
        If String.IsNullOrEmpty(sDevName) Or iCapID = -1 Then
            LOG.AddMSG("INIT_ReSizeSDI_PgmForm ERROR DeviceName or CapabilityID is Missing!", True)
            Return False
        End If
        Dim w As Integer = 0
        Dim h As Integer = 0
        Dim n As String = ""
        Dim renderTime As Long = 1
        Dim frameDur As Long = 1
        Dim bSuccess As Boolean = True
        ' Any exception from the resolution query is treated as failure rather than propagated.
        Try
            mvp.getDecklinkVideoOutResolution(sDevName, iCapID, w, h, renderTime, frameDur, n)

        Catch ex As Exception
            bSuccess = False
        End Try
        If bSuccess Then
            ' Both dimensions must be positive; for example, 1920x1080 resizes the form, while 0x0
            ' is logged and rejected.
            If w > 0 And h > 0 Then
                If SDIChannel.ToUpper = "1" Then
                    ' The form is resized and hidden only when its size differs, so a form already
                    ' at the resolution keeps its current visibility and still returns True.
                    If Not (_SDI1_Form.Width = w And _SDI1_Form.Height = h) Then
                        LOG.AddMSG("INIT_ReSizeSDI_PgmForm set form SDI 1 to " & w.ToString & "x" & h.ToString, False)
                        _SDI1_Form.Width = w
                        _SDI1_Form.Height = h
                        _SDI1_Form.Hide()
                    End If
                    Return True
                ElseIf SDIChannel.ToUpper = "2" Then
                    If Not (_SDI2_Form.Width = w And _SDI2_Form.Height = h) Then
                        LOG.AddMSG("INIT_ReSizeSDI_PgmForm set form SDI 2 to " & w.ToString & "x" & h.ToString, False)
                        _SDI2_Form.Width = w
                        _SDI2_Form.Height = h
                        _SDI2_Form.Hide()
                    End If
                    Return True
                ElseIf SDIChannel.ToUpper = "3" Then
                    If Not (_SDI3_Form.Width = w And _SDI3_Form.Height = h) Then
                        LOG.AddMSG("INIT_ReSizeSDI_PgmForm set form SDI 3 to " & w.ToString & "x" & h.ToString, False)
                        _SDI3_Form.Width = w
                        _SDI3_Form.Height = h
                        _SDI3_Form.Hide()
                    End If
                    Return True
                ElseIf SDIChannel.ToUpper = "4" Then
                    If Not (_SDI4_Form.Width = w And _SDI4_Form.Height = h) Then
                        LOG.AddMSG("INIT_ReSizeSDI_PgmForm set form SDI 4 to " & w.ToString & "x" & h.ToString, False)
                        _SDI4_Form.Width = w
                        _SDI4_Form.Height = h
                        _SDI4_Form.Hide()
                    End If
                    Return True
                Else
                    Return False
                End If
            Else
                LOG.AddMSG("INIT_ReSizeSDI_PgmForm ERROR Resolution returned was " & w.ToString & "x" & h.ToString, True)
                Return False
            End If
        Else
            ' The failure falls through to the final Return False.
            LOG.AddMSG("INIT_ReSizeSDI_PgmForm getDecklinkVideoOutResolution returned FALSE ", True)
        End If
        Return False
    End Function
    ''' <summary>
    ''' _SDI_ must be "SDI 1" to "SDI 4" after trimming, in any case. A cached renderer index above
    ''' -1 is returned at once, so repeated calls reuse one renderer per channel. Otherwise the
    ''' function gathers the device, capability, form handle and mode, creates the renderer by mode,
    ''' stores the result in the cache and returns True even when the index is negative, so callers
    ''' must check sdiRenderer itself.
    ''' </summary>
    Private Function INIT_addDecklinkVideoOut(ByVal _SDI_ As String, ByRef sdiRenderer As Int16) As Boolean


        If String.IsNullOrEmpty(_SDI_) Then Return False
        Dim sSDI_DevName As String = ""
        Dim SDI_CapID As Integer
        Dim HID As Int64
        Dim SDIMode As clsOutputs.SDIOutput.SDI_Modes 'Inline , Keying_Internal, Keying_External
        If _SDI_.Trim.ToUpper = "SDI 1" Then
            If _SDI1_Form_RenderIndex > -1 Then
                sdiRenderer = _SDI1_Form_RenderIndex
                Return True
            End If
            sSDI_DevName = glob_OutputSettings.SDI_1.Output_DeviceName
            SDI_CapID = glob_OutputSettings.SDI_1.CapID
            HID = _SDI1_Form.Handle.ToInt64
            SDIMode = glob_OutputSettings.SDI_1.Current_MODE
        ElseIf _SDI_.Trim.ToUpper = "SDI 2" Then
            If _SDI2_Form_RenderIndex > -1 Then
                sdiRenderer = _SDI2_Form_RenderIndex
                Return True
            End If
            sSDI_DevName = glob_OutputSettings.SDI_2.Output_DeviceName
            SDI_CapID = glob_OutputSettings.SDI_2.CapID
            HID = _SDI2_Form.Handle.ToInt64
            SDIMode = glob_OutputSettings.SDI_2.Current_MODE
        ElseIf _SDI_.Trim.ToUpper = "SDI 3" Then
            If _SDI3_Form_RenderIndex > -1 Then
                sdiRenderer = _SDI3_Form_RenderIndex
                Return True
            End If
            sSDI_DevName = glob_OutputSettings.SDI_3.Output_DeviceName
            SDI_CapID = glob_OutputSettings.SDI_3.CapID
            HID = _SDI3_Form.Handle.ToInt64
            SDIMode = glob_OutputSettings.SDI_3.Current_MODE
        ElseIf _SDI_.Trim.ToUpper = "SDI 4" Then
            If _SDI4_Form_RenderIndex > -1 Then
                sdiRenderer = _SDI4_Form_RenderIndex
                Return True
            End If
            sSDI_DevName = glob_OutputSettings.SDI_4.Output_DeviceName
            SDI_CapID = glob_OutputSettings.SDI_4.CapID
            HID = _SDI4_Form.Handle.ToInt64
            SDIMode = glob_OutputSettings.SDI_4.Current_MODE
        Else
            LOG.AddMSG("INIT_addDecklinkVideoOut Improper SDI Device Name", True)
            Return False
        End If
        LOG.AddMSG("Enabling SDI " & _SDI_ & " out using " & sSDI_DevName & " Capability ID #" & SDI_CapID.ToString & " Handle " & HID.ToString, False)
        ' This only logs and never stops the call. Numeric ToString results are never empty, so in
        ' practice only a missing device name triggers it.
        If String.IsNullOrEmpty(_SDI_) Or String.IsNullOrEmpty(sSDI_DevName) Or String.IsNullOrEmpty(SDI_CapID.ToString) Or String.IsNullOrEmpty(HID.ToString) Then LOG.AddMSG("INIT_addDecklinkVideoOut One of the required paramters were NULL", True)

        ' Inline and OutputOnly8K use the plain output without alpha key, and Keying_Internal uses
        ' the keyer without alpha key. Keying_External sets alpha key and picks the plain call
        ' when the device name contains "SDI", else the keyer. Any other mode leaves sdiRenderer
        ' as the caller passed it.
        If SDIMode = clsOutputs.SDIOutput.SDI_Modes.Inline Then
            LOG.AddMSG("SDI Mode = InLine. alphaKeyOut False", False)
            sdiRenderer = mvp.AddDecklinkVideoOut(HID, sSDI_DevName, SDI_CapID, False)
        ElseIf SDIMode = clsOutputs.SDIOutput.SDI_Modes.Keying_External Then
            LOG.AddMSG("SDI Mode = Keying_External", False)
            If sSDI_DevName.ToUpper.Contains("SDI") Then
                LOG.AddMSG("SDI Gen 1, mvp.AddDecklinkVideoOut, alphaKey True", False)
                sdiRenderer = mvp.AddDecklinkVideoOut(HID, sSDI_DevName, SDI_CapID, True)
            Else
                LOG.AddMSG("SDI Gen 2, mvp.AddDecklinkVideoOutKeyer, alphaKey True", False)
                sdiRenderer = mvp.AddDecklinkVideoOutKeyer(HID, sSDI_DevName, SDI_CapID, True)
            End If
        ElseIf SDIMode = clsOutputs.SDIOutput.SDI_Modes.Keying_Internal Then
            LOG.AddMSG("SDI Mode = Keying_Internal. alphaKey False", False)
            sdiRenderer = mvp.AddDecklinkVideoOutKeyer(HID, sSDI_DevName, SDI_CapID, False)
        ElseIf SDIMode = clsOutputs.SDIOutput.SDI_Modes.OutputOnly8K Then
            LOG.AddMSG("SDI Mode = OutputOnly8K. alphaKey False", False)
            sdiRenderer = mvp.AddDecklinkVideoOut(HID, sSDI_DevName, SDI_CapID, False)
        End If

        If sdiRenderer < 0 Then
            LOG.AddMSG("AddDecklinkVideoOut Returned Index = " & sdiRenderer, True)
        Else
            LOG.AddMSG("AddDecklinkVideoOut Returned Index = " & sdiRenderer, False)
        End If
        ' The result is cached even when negative, and because the early return needs a value
        ' above -1, a failed channel is attempted again on the next call.
        If _SDI_.Trim.ToUpper = "SDI 1" Then
            _SDI1_Form_RenderIndex = sdiRenderer
        ElseIf _SDI_.Trim.ToUpper = "SDI 2" Then
            _SDI2_Form_RenderIndex = sdiRenderer
        ElseIf _SDI_.Trim.ToUpper = "SDI 3" Then
            _SDI3_Form_RenderIndex = sdiRenderer
        ElseIf _SDI_.Trim.ToUpper = "SDI 4" Then
            _SDI4_Form_RenderIndex = sdiRenderer

        End If
        ' Each newly created renderer is followed by a half-second block of the calling thread,
        ' while cached hits return before reaching this.
        Threading.Thread.Sleep(500)
        Return True
    End Function
    ''' <summary>
    ''' Runs the NDI sequence for one layout: pick the channel from the first digit 1 to 4, resize
    ''' its form, add the renderer, then build the sign. A layout without "ndi" or without a channel
    ''' digit does nothing. Each failure logs and exits, leaving whatever earlier steps created.
    ''' </summary>
    Private Sub INIT_NDI_Output(ByRef sErrorMSG As String, ByVal Layout As cls3DDisplayLayout)
        If Layout Is Nothing Then Exit Sub
        If Not Layout.RenderToOutput.Trim.ToLower.Contains("ndi") Then Exit Sub
        Dim tChan As String = ""
        If Layout.RenderToOutput.Trim.ToLower.Contains("1") Then
            tChan = "NDI 1"
        ElseIf Layout.RenderToOutput.Trim.ToLower.Contains("2") Then
            tChan = "NDI 2"
        ElseIf Layout.RenderToOutput.Trim.ToLower.Contains("3") Then
            tChan = "NDI 3"
        ElseIf Layout.RenderToOutput.Trim.ToLower.Contains("4") Then
            tChan = "NDI 4"
        End If
        If Not tChan.Trim = "" Then
            LOG.AddMSG("Adding NDI: " & tChan, False)
            ' The window caption names the channel being added while the steps below run.
            Text = ">Adding NDI: " & tChan
            refreshMe()
            'Must Resize the NDI form before adding layer
            Dim bResult As Boolean = False

            log_dspl("Resize NDI: " & tChan)

            ' A failed resize ends the sequence before any renderer or sign is created.
            bResult = INIT_ReSizeNDI_PgmForm(tChan)
            log_dspl("  Resize " & tChan & " Returned " & bResult.ToString)
            If Not bResult Then
                LOG.AddMSG("  Resize " & tChan & " Returned " & bResult.ToString, True)
                Exit Sub
            End If
            Dim sdiRenderer As Int16 = -1
            log_dspl("Add NDI Video Out: " & tChan)
            bResult = INIT_addNDIVideoOut(tChan, sdiRenderer)
            log_dspl("Finished Adding NDI Video Out for device " & tChan & " Returned " & bResult.ToString & ", Render Index = " & sdiRenderer.ToString)
            ' Only the returned renderer index gates the sign step, not the Boolean result of the
            ' add call.
            If sdiRenderer >= 0 Then
                ' tSI is filled ByRef with the new sign index by the builder.
                Dim tSI As Int16 = -1
                log_dspl("INIT AddSigns_Layers_Sections_FromLayout: SignIndex" & tSI & " Using NDIRenderer " & sdiRenderer)
                bResult = INIT_AddSigns_Layers_Sections_FromLayout(Layout, tSI, sdiRenderer)
                If Not bResult Then
                    LOG.AddMSG("Finished Adding Signs and Layers " & tChan & " Returned " & bResult.ToString & " Render Index " & sdiRenderer.ToString, True)
                    Exit Sub
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Looks up the channel's current format index in the SupportedNDIFormats list and sizes the
    ''' matching NDI form to that format's width and height, then refreshes and hides it. The
    ''' channel digit is found with Contains, so "NDI 2" works. A form already at the size returns
    ''' True without refresh or hide, and an unknown channel or out-of-range index returns False.
    ''' </summary>
    Private Function INIT_ReSizeNDI_PgmForm(ByVal NDIChannel As String) As Boolean

        If glob_OutputSettings Is Nothing Then Return False
        ' A new clsOutputs instance supplies only the format table, while the selected index comes
        ' from glob_OutputSettings.
        Dim fmts As New clsOutputs
        If fmts.SupportedNDIFormats Is Nothing Then
            Return False
        End If
        Dim ndiIndex = -1
        If NDIChannel.ToUpper.Contains("1") Then
            ndiIndex = glob_OutputSettings.NDI_1_CurrentFormat
        ElseIf NDIChannel.ToUpper.Contains("2") Then
            ndiIndex = glob_OutputSettings.NDI_2_CurrentFormat
        ElseIf NDIChannel.ToUpper.Contains("3") Then
            ndiIndex = glob_OutputSettings.NDI_3_CurrentFormat
        ElseIf NDIChannel.ToUpper.Contains("4") Then
            ndiIndex = glob_OutputSettings.NDI_4_CurrentFormat
        Else
            Return False
        End If
        ' With three supported formats, an index from 0 to 2 is accepted, while -1 (no format
        ' chosen) or 3 returns False.
        If ndiIndex >= 0 And ndiIndex < fmts.SupportedNDIFormats.Count Then
            Dim w As Integer = fmts.SupportedNDIFormats(ndiIndex).Width
            Dim h As Integer = fmts.SupportedNDIFormats(ndiIndex).Height
            If NDIChannel.ToUpper.Contains("1") Then
                If _NDI1_Form.Width = w And _NDI1_Form.Height = h Then Return True
                _NDI1_Form.Width = w
                _NDI1_Form.Height = h
                _NDI1_Form.Refresh()
                _NDI1_Form.Hide()

            ElseIf NDIChannel.ToUpper.Contains("2") Then
                If _NDI2_Form.Width = w And _NDI2_Form.Height = h Then Return True
                _NDI2_Form.Width = w
                _NDI2_Form.Height = h
                _NDI2_Form.Refresh()
                _NDI2_Form.Hide()
            ElseIf NDIChannel.ToUpper.Contains("3") Then
                If _NDI3_Form.Width = w And _NDI3_Form.Height = h Then Return True
                _NDI3_Form.Width = w
                _NDI3_Form.Height = h
                _NDI3_Form.Refresh()
                _NDI3_Form.Hide()
            ElseIf NDIChannel.ToUpper.Contains("4") Then
                If _NDI4_Form.Width = w And _NDI4_Form.Height = h Then Return True
                _NDI4_Form.Width = w
                _NDI4_Form.Height = h
                _NDI4_Form.Refresh()
                _NDI4_Form.Hide()
            Else
                Return False
            End If
        Else
            Return False
        End If
        Return True
    End Function



End Class
