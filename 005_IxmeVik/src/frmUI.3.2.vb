' Prepares the video outputs that layouts render to, using the mvp object. It checks whether a
' layout's target (an SDI, NDI or "gfx" output) can be used and sizes hidden per-channel program
' forms to the output resolution. It then creates Decklink SDI or NDI outputs bound to those
' forms' window handles, and fills a sign with a fixed list of named layers, each holding the
' layout's sections. The methods share glob_OutputSettings, the per-channel _SDIn_/_NDIn_ forms
' and their cached render-index fields. NDI setup runs resize, then output creation, then sign
' building, and stops at the first failing step.
Imports System.Runtime.InteropServices
Imports System.Math
Imports System.Drawing.Drawing2D
Imports IxmeVik.clsTCPMessage
Imports DisplaySettings
Imports System.ServiceProcess
Imports System.Media
Imports WebSocketSharp
Imports IxmeVik.DirectoryWatcher
Imports System.Threading
Imports Newtonsoft.Json

Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

#Region "LAYOUT"

#Region "INIT_Layout_Servers"

    ''' <summary>
    ''' Decides whether a layout's RenderToOutput target can be rendered, matching the lower-cased,
    ''' trimmed text by substring. It can also rewrite the layout's target, so callers should read
    ''' RenderToOutput again after calling it.
    ''' </summary>
    Private Function IsThisOutputEnabled(ByVal Layout As cls3DDisplayLayout) As Boolean
        IsThisOutputEnabled = False
        Dim blnEnabled As Boolean = False
        If Layout Is Nothing Then Return False
        ' An empty or blank target means no output, so the function returns False before it looks
        ' at any settings.
        If String.Compare(Layout.RenderToOutput.Trim, "") = 0 Then Return False
        If glob_OutputSettings Is Nothing = True Then Return False
        ' "sdi" is tested before "ndi", and the channel digit is found with Contains, testing 1,
        ' 2, 3 and then 4. The first digit that matches wins, so "sdi 12" resolves to channel 1.
        If Layout.RenderToOutput.Trim.ToLower.Contains("sdi") Then
            If Layout.RenderToOutput.Trim.ToLower.Contains("1") Then
                ' An SDI channel counts as usable only when its mode is not Disabled and it has a
                ' capability ID of 0 or more.
                If glob_OutputSettings.SDI_1.Current_MODE <> clsOutputs.SDIOutput.SDI_Modes.Disabled And glob_OutputSettings.SDI_1.CapID > -1 Then
                    blnEnabled = True
                    Return True
                Else
                    ' An unusable SDI channel falls back to the graphics output. The passed layout
                    ' is changed to "gfx" and True is still returned, so the caller goes on with
                    ' that layout as a gfx layout.
                    Layout.RenderToOutput = "gfx"
                    blnEnabled = True
                    Return True
                End If
            ElseIf Layout.RenderToOutput.Trim.ToLower.Contains("2") Then
                If glob_OutputSettings.SDI_2.Current_MODE <> clsOutputs.SDIOutput.SDI_Modes.Disabled And glob_OutputSettings.SDI_2.CapID > -1 Then
                    blnEnabled = True
                    Return True
                Else
                    Layout.RenderToOutput = "gfx"
                    blnEnabled = True
                    Return True
                End If
            ElseIf Layout.RenderToOutput.Trim.ToLower.Contains("3") Then
                If glob_OutputSettings.SDI_3.Current_MODE <> clsOutputs.SDIOutput.SDI_Modes.Disabled And glob_OutputSettings.SDI_3.CapID > -1 Then
                    blnEnabled = True
                    Return True
                Else
                    Layout.RenderToOutput = "gfx"
                    blnEnabled = True
                    Return True
                End If
            ElseIf Layout.RenderToOutput.Trim.ToLower.Contains("4") Then
                If glob_OutputSettings.SDI_4.Current_MODE <> clsOutputs.SDIOutput.SDI_Modes.Disabled And glob_OutputSettings.SDI_4.CapID > -1 Then
                    blnEnabled = True
                    Return True
                Else
                    Layout.RenderToOutput = "gfx"
                    blnEnabled = True
                    Return True
                End If
            End If
        ElseIf Layout.RenderToOutput.Trim.ToLower.Contains("ndi") Then
            ' NDI has no fallback: a channel that is disabled or has no selected format (index -1)
            ' makes the layout count as not enabled.
            If Layout.RenderToOutput.Trim.ToLower.Contains("1") Then
                If glob_OutputSettings.NDI_1_Enabled = True And glob_OutputSettings.NDI_1_CurrentFormat > -1 Then
                    blnEnabled = True
                    Return True
                Else
                    Return False
                End If
            ElseIf Layout.RenderToOutput.Trim.ToLower.Contains("2") Then
                If glob_OutputSettings.NDI_2_Enabled = True And glob_OutputSettings.NDI_2_CurrentFormat > -1 Then
                    blnEnabled = True
                    Return True
                Else
                    Return False
                End If
            ElseIf Layout.RenderToOutput.Trim.ToLower.Contains("3") Then
                If glob_OutputSettings.NDI_3_Enabled = True And glob_OutputSettings.NDI_3_CurrentFormat > -1 Then
                    blnEnabled = True
                    Return True
                Else
                    Return False
                End If
            ElseIf Layout.RenderToOutput.Trim.ToLower.Contains("4") Then
                If glob_OutputSettings.NDI_4_Enabled = True And glob_OutputSettings.NDI_4_CurrentFormat > -1 Then
                    blnEnabled = True
                    Return True
                Else
                    Return False
                End If
            End If
        ElseIf Layout.RenderToOutput.Trim.ToLower.Contains("gfx") Then
            blnEnabled = True
            Return True
        End If
        ' Reached only for an sdi or ndi target with no digit 1-4, or a target naming none of sdi,
        ' ndi or gfx. blnEnabled is still False at this point.
        Return blnEnabled
    End Function

    ''' <summary>
    ''' Sets the sign's brightness and background colour from the layout's stored ARGB value.
    ''' </summary>
    Private Sub INIT_SetSignBKColor(ByVal signIndex As Short, ByVal Layout As cls3DDisplayLayout)
        Dim bgColors As Color = Color.FromArgb(0, 0, 0, 0)
        bgColors = Color.FromArgb(Layout.ProgramWindowBGColor_ARGB)
        ' Any colour whose RGB is all zero becomes fully transparent, whatever its stored alpha.
        ' For example, opaque black 0xFF000000 ends up as ARGB 0,0,0,0.
        If bgColors.R = 0 And bgColors.G = 0 And bgColors.B = 0 Then bgColors = Color.FromArgb(0, 0, 0, 0)
        mvp.setSignBrightness(signIndex, 1)
        ' mvp takes the components in R, G, B, A order, not in the A, R, G, B order of
        ' Color.FromArgb.
        mvp.setSignBkColor(signIndex, bgColors.R, bgColors.G, bgColors.B, bgColors.A)
    End Sub

    ''' <summary>
    ''' Adds each entry of the fixed layer-name list to the sign, in array order, and gives every
    ''' layer the same set of sections from the layout.
    ''' </summary>
    Private Sub INIT_AddAllLayersAndSections(ByVal signIndex As Short, ByVal Layout As cls3DDisplayLayout)
        Dim layerIndex As Short = -999
        Dim arLayerNames As String() = {"Wallpaper", "LIVE", "BG_ClipLayer", "BG_BugIntro", "BG_BugIntro", "BG_Bug", "FG_BugIntro", "FG_Bug", "FG_ClipLayer"}
        For Each strLayer As String In arLayerNames
            layerIndex = mvp.AddLayer(signIndex, strLayer)
            ' A failed AddLayer stops the loop at once. Layers already added stay on the sign, and
            ' no later names are tried.
            If layerIndex = -1 Then
                LOG.AddMSG("Adding Layer Returned -1 EXIT", True)
                Exit Sub
            End If
            ' The Boolean result of adding sections is not checked, so a layer whose sections
            ' failed still lets the loop go on to the next layer.
            INIT_AddAllSections(signIndex, layerIndex, Layout)
        Next
    End Sub

    ''' <summary>
    ''' Adds one mvp section per non-null layout section to the given layer, mapping the section's
    ''' source rectangle onto its destination rectangle. It returns False for a null or empty
    ''' section list, or as soon as mvp refuses a section.
    ''' </summary>
    Private Function INIT_AddAllSections(ByVal signIndex As Short, ByVal layerIndex As Short, ByVal Layout As cls3DDisplayLayout) As Boolean

        If Layout Is Nothing Then Return False
        If Layout.arSections Is Nothing Then Return False
        If Layout.arSections.Length <= 0 Then Return False

        For Each sect As cls3DDisplayLayout.clsSection In Layout.arSections
            If sect Is Nothing = False Then
                ' Null entries in arSections are skipped silently, with no log message and no
                ' effect on the result.
                Dim secIndex As Short = mvp.AddSection(signIndex, layerIndex, sect.rSRC.X, sect.rSRC.Y, sect.rSRC.Width, sect.rSRC.Height, sect.rDST.X, sect.rDST.Y, sect.rDST.Width, sect.rDST.Height)
                ' Sections added before a failing one stay on the layer, because the early return
                ' does not remove them.
                If secIndex = -1 Then
                    LOG.AddMSG("Adding section Returned -1 EXIT", True)
                    Return False
                End If

                ' The name joins the three indices with no separator. Sign 0, layer 3, section 1
                ' gives "Sec031".
                Dim strSECname As String = "Sec" & signIndex.ToString & layerIndex.ToString & secIndex.ToString
                ' A failed rename is logged only; the section stays and the loop continues.
                If mvp.setSectionName(signIndex, layerIndex, secIndex, strSECname) = False Then
                    LOG.AddMSG("Adding setSectionName: Returned FALSE", True)
                End If

                ' Every section starts with a fully transparent background, ARGB 0,0,0,0, whatever
                ' the layout holds.
                Dim backgroundColor As Color = Color.FromArgb(0, 0, 0, 0)
                If mvp.setSectionBkColor(signIndex, layerIndex, secIndex, backgroundColor.R, backgroundColor.G, backgroundColor.B, backgroundColor.A) = False Then
                    LOG.AddMSG("  setSectionBkColor: Returned FALSE", True)
                End If

            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Points the sign's program window at the DVI form, passing its window handle as a 64-bit
    ''' integer. The result code is only logged, so a failure here does not stop the caller.
    ''' </summary>
    Private Sub INIT_DVI_SetPGMWindow(ByVal signIndex As Short)

        LOG.AddMSG("mvp.setSignProgramWindow: SI[" & signIndex.ToString & "] DVI.Handle = " & _DVI_Form.Handle.ToInt64.ToString, False)
        Dim rslt As Short = -1
        rslt = mvp.setSignProgramWindow(signIndex, _DVI_Form.Handle.ToInt64)
        LOG.AddMSG("  mvp.setSignProgramWindow: Returned [" & rslt.ToString & "]", False)

    End Sub

    ''' <summary>
    ''' Attaches a renderer index, such as one produced by INIT_addDecklinkVideoOut, to a sign. As
    ''' with the DVI call, the result is logged and not acted on.
    ''' </summary>
    Private Sub INT_SDI_setVideoOutRenderer(ByVal signIndx As Short, ByVal sdiRender As Short)
        Dim rslt As Short = -1
        LOG.AddMSG("mvp.setSignVideoOutRenderer Set SignIndex" & signIndx.ToString & " For RenderIndex " & sdiRender.ToString, False)
        rslt = mvp.setSignVideoOutRenderer(signIndx, sdiRender)
        LOG.AddMSG("   mvp.setSignVideoOutRenderer Returned " & rslt.ToString & " For RenderIndex " & sdiRender.ToString & " Sign Index " & signIndx, False)
    End Sub

    ''' <summary>
    ''' Reports whether any layout in tmpLOCntnr targets the named output. It returns False when the
    ''' container or its layout list is missing or empty.
    ''' </summary>
    Private Function IsSDIInLayout(ByVal SDIName As String) As Boolean
        If tmpLOCntnr Is Nothing Then Return False
        If tmpLOCntnr.Layouts Is Nothing Then Return False
        If tmpLOCntnr.Layouts.Length <= 0 Then Return False
        Dim blnFound As Boolean = False

        For Each dspLayout As cls3DDisplayLayout In tmpLOCntnr.Layouts
            If dspLayout Is Nothing = False Then
                ' The comparison is exact after trimming and upper-casing, unlike the substring
                ' tests elsewhere. "SDI 1" matches " sdi 1 " but not "SDI1" or "SDI 1 key".
                If String.Compare(dspLayout.RenderToOutput.Trim.ToUpper, SDIName.Trim.ToUpper) = 0 Then
                    blnFound = True
                    Exit For
                End If
            End If
        Next

        Return blnFound

    End Function

    ''' <summary>
    ''' Resizes the hidden program form of an SDI channel to the resolution the Decklink device
    ''' reports for its configured capability ID. It returns True when that resolution is valid.
    ''' </summary>
    Private Function INIT_ReSizeSDI_PgmForm(ByVal SDIChannel As String) As Boolean

        Dim strDeviceName As String = ""
        Dim CapID As Integer = -1
        LOG.AddMSG("INIT_ReSizeSDI_PgmForm " & SDIChannel, False)

        ' This method takes a bare channel digit, "1" to "4". INIT_addDecklinkVideoOut, by
        ' contrast, expects the full "SDI n" name.
        If SDIChannel.ToUpper = "1" Then
            strDeviceName = glob_OutputSettings.SDI_1.Output_DeviceName
            CapID = glob_OutputSettings.SDI_1.CapID
        ElseIf SDIChannel.ToUpper = "2" Then
            strDeviceName = glob_OutputSettings.SDI_2.Output_DeviceName
            CapID = glob_OutputSettings.SDI_2.CapID
        ElseIf SDIChannel.ToUpper = "3" Then
            strDeviceName = glob_OutputSettings.SDI_3.Output_DeviceName
            CapID = glob_OutputSettings.SDI_3.CapID
        ElseIf SDIChannel.ToUpper = "4" Then
            strDeviceName = glob_OutputSettings.SDI_4.Output_DeviceName
            CapID = glob_OutputSettings.SDI_4.CapID
        Else
            LOG.AddMSG("Improper SDI Channel", True)
            Return False
        End If
        LOG.AddMSG("INIT_ReSizeSDI_PgmForm DeviceName= " & strDeviceName & " CapID= " & CapID, False)
        ' The device must be named in the settings and must have a capability ID set (not -1)
        ' before the device can be queried.
        If String.IsNullOrEmpty(strDeviceName) = True Or CapID = -1 Then
            LOG.AddMSG("INIT_ReSizeSDI_PgmForm ERROR DeviceName or CapabilityID is Missing!", True)
            Return False
        Else
            Dim PgmWidth As Integer = 0
            Dim PgmHeight As Integer = 0
            Dim strDisplayMode As String = ""
            Dim aNum As Long = 1
            Dim bNum As Long = 1
            Dim blnSuccess As Boolean = True
            ' Width and height are read after this call, so the call has to fill them through
            ' by-reference parameters. Any exception becomes a False result instead of spreading
            ' to the caller.
            Try
                mvp.getDecklinkVideoOutResolution(strDeviceName, CapID, PgmWidth, PgmHeight, aNum, bNum, strDisplayMode)
            Catch ex As Exception
                blnSuccess = False
            End Try
            If blnSuccess = True Then
                ' A reported size of zero in either dimension is treated as a failed query.
                If PgmWidth > 0 And PgmHeight > 0 Then
                    If String.Compare(SDIChannel.ToUpper, "1") = 0 Then
                        ' The form is resized only when its size differs, and it is hidden
                        ' afterwards. It serves as a render target and is never shown on screen.
                        If Not _SDI1_Form.Width = PgmWidth Or Not _SDI1_Form.Height = PgmHeight Then
                            LOG.AddMSG("INIT_ReSizeSDI_PgmForm set form SDI 1 to " & PgmWidth.ToString & "x" & PgmHeight.ToString, False)
                            _SDI1_Form.Width = PgmWidth
                            _SDI1_Form.Height = PgmHeight
                            _SDI1_Form.Hide()
                        End If
                        ' True is returned whether or not the form had to change, as long as the
                        ' resolution was valid.
                        Return True
                    ElseIf String.Compare(SDIChannel.ToUpper, "2") = 0 Then
                        If Not _SDI2_Form.Width = PgmWidth Or Not _SDI2_Form.Height = PgmHeight Then
                            LOG.AddMSG("INIT_ReSizeSDI_PgmForm set form SDI 2 to " & PgmWidth.ToString & "x" & PgmHeight.ToString, False)
                            _SDI2_Form.Width = PgmWidth
                            _SDI2_Form.Height = PgmHeight
                            _SDI2_Form.Hide()
                        End If
                        Return True
                    ElseIf String.Compare(SDIChannel.ToUpper, "3") = 0 Then
                        If Not _SDI3_Form.Width = PgmWidth Or Not _SDI3_Form.Height = PgmHeight Then
                            LOG.AddMSG("INIT_ReSizeSDI_PgmForm set form SDI 3 to " & PgmWidth.ToString & "x" & PgmHeight.ToString, False)
                            _SDI3_Form.Width = PgmWidth
                            _SDI3_Form.Height = PgmHeight
                            _SDI3_Form.Hide()
                        End If
                        Return True
                    ElseIf String.Compare(SDIChannel.ToUpper, "4") = 0 Then
                        If Not _SDI4_Form.Width = PgmWidth Or Not _SDI4_Form.Height = PgmHeight Then
                            LOG.AddMSG("INIT_ReSizeSDI_PgmForm set form SDI 4 to " & PgmWidth.ToString & "x" & PgmHeight.ToString, False)
                            _SDI4_Form.Width = PgmWidth
                            _SDI4_Form.Height = PgmHeight
                            _SDI4_Form.Hide()
                        End If
                        Return True
                    Else
                        Return False
                    End If
                Else
                    LOG.AddMSG("INIT_ReSizeSDI_PgmForm ERROR Resolution returned was " & PgmWidth.ToString & "x" & PgmHeight.ToString, True)
                    Return False
                End If
            Else
                LOG.AddMSG("INIT_ReSizeSDI_PgmForm getDecklinkVideoOutResolution returned FALSE ", True)
                Return False
            End If
        End If

    End Function

    ''' <summary>
    ''' Creates, or reuses, the Decklink output for an "SDI n" channel and returns its renderer
    ''' index through sdiRenderer. Each channel's index is cached in its _SDIn_Form_RenderIndex
    ''' field.
    ''' </summary>
    Private Function INIT_addDecklinkVideoOut(ByVal _SDI_ As String, ByRef sdiRenderer As Short) As Boolean

        If String.IsNullOrEmpty(_SDI_) Then Return False

        Dim strDeviceName As String = ""
        Dim CapID As Integer
        Dim hWND As Long
        Dim SDIMode As clsOutputs.SDIOutput.SDI_Modes

        If String.Compare(_SDI_.Trim.ToUpper, "SDI 1") = 0 Then

            ' A cached index of 0 or more means the output already exists. It is handed back with
            ' no new mvp output and no delay.
            If _SDI1_Form_RenderIndex > -1 Then
                sdiRenderer = _SDI1_Form_RenderIndex
                Return True
            End If

            strDeviceName = glob_OutputSettings.SDI_1.Output_DeviceName
            CapID = glob_OutputSettings.SDI_1.CapID
            hWND = _SDI1_Form.Handle.ToInt64
            SDIMode = glob_OutputSettings.SDI_1.Current_MODE

        ElseIf String.Compare(_SDI_.Trim.ToUpper, "SDI 2") = 0 Then

            If _SDI2_Form_RenderIndex > -1 Then
                sdiRenderer = _SDI2_Form_RenderIndex
                Return True
            End If

            strDeviceName = glob_OutputSettings.SDI_2.Output_DeviceName
            CapID = glob_OutputSettings.SDI_2.CapID
            hWND = _SDI2_Form.Handle.ToInt64
            SDIMode = glob_OutputSettings.SDI_2.Current_MODE
        ElseIf String.Compare(_SDI_.Trim.ToUpper, "SDI 3") = 0 Then
            If _SDI3_Form_RenderIndex > -1 Then
                sdiRenderer = _SDI3_Form_RenderIndex
                Return True
            End If

            strDeviceName = glob_OutputSettings.SDI_3.Output_DeviceName
            CapID = glob_OutputSettings.SDI_3.CapID
            hWND = _SDI3_Form.Handle.ToInt64
            SDIMode = glob_OutputSettings.SDI_3.Current_MODE
        ElseIf String.Compare(_SDI_.Trim.ToUpper, "SDI 4") = 0 Then
            If _SDI4_Form_RenderIndex > -1 Then
                sdiRenderer = _SDI4_Form_RenderIndex
                Return True
            End If

            strDeviceName = glob_OutputSettings.SDI_4.Output_DeviceName
            CapID = glob_OutputSettings.SDI_4.CapID
            hWND = _SDI4_Form.Handle.ToInt64
            SDIMode = glob_OutputSettings.SDI_4.Current_MODE
        Else
            LOG.AddMSG("INIT_addDecklinkVideoOut Improper SDI Device Name", True)
            Return False
        End If

        LOG.AddMSG("Enabling SDI " & _SDI_ & " out using " & strDeviceName & " Capability ID #" & CapID.ToString & " Handle " & hWND.ToString, False)
        ' This check only writes a log entry and does not stop the method. The calls below still
        ' run with whatever values were found.
        If String.IsNullOrEmpty(_SDI_) Or String.IsNullOrEmpty(strDeviceName) Or String.IsNullOrEmpty(CapID.ToString) Or String.IsNullOrEmpty(hWND.ToString) Then
            LOG.AddMSG("INIT_addDecklinkVideoOut One of the required paramters were NULL", True)
        End If

        ' The output call is chosen by mode. Inline uses the plain output with a False flag, and
        ' Keying_Internal uses the keyer with a False flag. For any other mode, such as Disabled,
        ' no call is made and sdiRenderer keeps the value the caller passed in.
        If SDIMode = clsOutputs.SDIOutput.SDI_Modes.Inline Then
            LOG.AddMSG("SDI Mode = InLine", False)
            sdiRenderer = mvp.AddDecklinkVideoOut(hWND, strDeviceName, CapID, False)
        ElseIf SDIMode = clsOutputs.SDIOutput.SDI_Modes.Keying_External Then
            LOG.AddMSG("SDI Mode = Keying_External", False)
            ' For external keying, a device whose name contains "SDI" goes through
            ' AddDecklinkVideoOut with True. Any other device uses AddDecklinkVideoOutKeyer with
            ' True.
            If strDeviceName.ToUpper.Contains("SDI") Then
                LOG.AddMSG("SDI Gen 1, mvp.AddDecklinkVideoOut", False)
                sdiRenderer = mvp.AddDecklinkVideoOut(hWND, strDeviceName, CapID, True)
            Else
                LOG.AddMSG("SDI Gen 2, mvp.AddDecklinkVideoOutKeyer", False)
                sdiRenderer = mvp.AddDecklinkVideoOutKeyer(hWND, strDeviceName, CapID, True)
            End If
        ElseIf SDIMode = clsOutputs.SDIOutput.SDI_Modes.Keying_Internal Then
            LOG.AddMSG("SDI Mode = Keying_Internal", False)
            sdiRenderer = mvp.AddDecklinkVideoOutKeyer(hWND, strDeviceName, CapID, False)
        End If

        If sdiRenderer < 0 Then
            LOG.AddMSG("AddDecklinkVideoOut Returned Index = " & sdiRenderer, True)
        Else
            LOG.AddMSG("AddDecklinkVideoOut Returned Index = " & sdiRenderer, False)
        End If

        ' The result is cached even when it is negative. A negative value never passes the "> -1"
        ' reuse check, so the next call for that channel tries again.
        If String.Compare(_SDI_.Trim.ToUpper, "SDI 1") = 0 Then
            _SDI1_Form_RenderIndex = sdiRenderer
        ElseIf String.Compare(_SDI_.Trim.ToUpper, "SDI 2") = 0 Then
            _SDI2_Form_RenderIndex = sdiRenderer
        ElseIf String.Compare(_SDI_.Trim.ToUpper, "SDI 3") = 0 Then
            _SDI3_Form_RenderIndex = sdiRenderer
        ElseIf String.Compare(_SDI_.Trim.ToUpper, "SDI 4") = 0 Then
            _SDI4_Form_RenderIndex = sdiRenderer
        End If

        ' Blocks the calling thread for 500 ms after each new output is added.
        System.Threading.Thread.Sleep(500)
        ' True means only that a channel name was recognised. Callers must check sdiRenderer to
        ' see whether an output was really created.
        Return True

    End Function


#Region "NDI Output"

    ''' <summary>
    ''' Sets up NDI output for a layout whose target contains "ndi". Steps run in order: size the
    ''' program form, create the NDI output, then build the sign's layers and sections on that
    ''' output. Each step runs only if the previous one succeeded.
    ''' </summary>
    Private Sub INIT_NDI_Output(ByRef sErrorMSG As String, Optional ByVal Layout As cls3DDisplayLayout = Nothing)

        If Layout Is Nothing Then Exit Sub
        If Layout.RenderToOutput.Trim.ToLower.Contains("ndi") = False Then Exit Sub

        Dim NDIName As String = ""
        Dim NDIRenderer As Short = -1

        ' Uses the same digit search as IsThisOutputEnabled: 1 is tested first, so "ndi 21"
        ' resolves to "NDI 1". A target with no digit from 1 to 4 leaves the name empty and the
        ' method exits.
        If Layout.RenderToOutput.Trim.ToLower.Contains("1") Then
            NDIName = "NDI 1"
        ElseIf Layout.RenderToOutput.Trim.ToLower.Contains("2") Then
            NDIName = "NDI 2"
        ElseIf Layout.RenderToOutput.Trim.ToLower.Contains("3") Then
            NDIName = "NDI 3"
        ElseIf Layout.RenderToOutput.Trim.ToLower.Contains("4") Then
            NDIName = "NDI 4"
        End If
        If String.Compare(NDIName.Trim, "") = 0 Then Exit Sub

        Dim blnResult As Boolean = False
        LOG.AddMSG("Adding NDI: " & NDIName, False)
        ' The progress text goes into the window title, and the form is refreshed so it shows
        ' during the blocking setup calls.
        Me.Text = ">Adding NDI: " & NDIName
        Me.refreshMe()

        log_dspl("Resize NDI: " & NDIName)
        ' A resize failure, for example an out-of-range format index, ends setup before any NDI
        ' output is created.
        blnResult = INIT_ReSizeNDI_PgmForm(NDIName)
        log_dspl("  Resize " & NDIName & " Returned " & blnResult.ToString)
        If blnResult = False Then
            LOG.AddMSG("  Resize " & NDIName & " Returned " & blnResult.ToString, True)
            Exit Sub
        End If

        log_dspl("Add NDI Video Out: " & NDIName)
        blnResult = INIT_addNDIVideoOut(NDIName, NDIRenderer)
        log_dspl("Finished Adding NDI Video Out for device " & NDIName & " Returned " & blnResult.ToString & ", Render Index = " & NDIRenderer.ToString)

        ' Signs and layers are built only for a valid renderer index. A failed output creation is
        ' shown in the display log and nothing more is done.
        If NDIRenderer > -1 Then
            ' A sign index of -1 is passed in for the NDI sign and handed to
            ' INIT_AddSigns_Layers_Sections_FromLayout as it stands.
            Dim signIndex As Short = -1 '//NDI
            log_dspl("INIT AddSigns_Layers_Sections_FromLayout: SignIndex" & signIndex & " Using NDIRenderer " & NDIRenderer)
            blnResult = INIT_AddSigns_Layers_Sections_FromLayout(Layout, signIndex, NDIRenderer)

            If blnResult = False Then
                LOG.AddMSG("Finished Adding Signs and Layers " & NDIName & " Returned " & blnResult.ToString & " Render Index " & NDIRenderer.ToString, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sizes an NDI channel's hidden program form to the width and height of its selected format.
    ''' It returns False when there are no settings, no format list, an unknown channel, or a format
    ''' index out of range.
    ''' </summary>
    Private Function INIT_ReSizeNDI_PgmForm(ByVal NDIChannel As String) As Boolean
        If glob_OutputSettings Is Nothing Then Return False
        ' A new clsOutputs instance is used only for its SupportedNDIFormats list. The selected
        ' format index still comes from glob_OutputSettings.
        Dim OutputSettings As New clsOutputs

        If OutputSettings.SupportedNDIFormats Is Nothing Then Return False
        Dim NDIFormatIndex As Integer = -1
        If NDIChannel.ToUpper.Contains("1") Then
            NDIFormatIndex = glob_OutputSettings.NDI_1_CurrentFormat
        ElseIf NDIChannel.ToUpper.Contains("2") Then
            NDIFormatIndex = glob_OutputSettings.NDI_2_CurrentFormat
        ElseIf NDIChannel.ToUpper.Contains("3") Then
            NDIFormatIndex = glob_OutputSettings.NDI_3_CurrentFormat
        ElseIf NDIChannel.ToUpper.Contains("4") Then
            NDIFormatIndex = glob_OutputSettings.NDI_4_CurrentFormat
        Else
            Return False
        End If

        ' The index must satisfy 0 <= index < Count. An unset format (-1), or an index past the
        ' end of the list, gives False with no change to any form.
        If NDIFormatIndex >= 0 And NDIFormatIndex < OutputSettings.SupportedNDIFormats.Count Then
            Dim PgmWidth As Integer = OutputSettings.SupportedNDIFormats(NDIFormatIndex).Width
            Dim PgmHeight As Integer = OutputSettings.SupportedNDIFormats(NDIFormatIndex).Height
            If NDIChannel.ToUpper.Contains("1") Then
                ' The empty branch means a form that is already the right size is left untouched
                ' and not refreshed.
                If _NDI1_Form.Width = PgmWidth And _NDI1_Form.Height = PgmHeight Then
                Else
                    _NDI1_Form.Width = PgmWidth
                    _NDI1_Form.Height = PgmHeight
                    _NDI1_Form.Refresh()
                    _NDI1_Form.Hide()
                End If
            ElseIf NDIChannel.ToUpper.Contains("2") Then
                If _NDI2_Form.Width = PgmWidth And _NDI2_Form.Height = PgmHeight Then
                Else
                    _NDI2_Form.Width = PgmWidth
                    _NDI2_Form.Height = PgmHeight
                    _NDI2_Form.Refresh()
                    _NDI2_Form.Hide()
                End If
            ElseIf NDIChannel.ToUpper.Contains("3") Then
                If _NDI3_Form.Width = PgmWidth And _NDI3_Form.Height = PgmHeight Then
                Else
                    _NDI3_Form.Width = PgmWidth
                    _NDI3_Form.Height = PgmHeight
                    _NDI3_Form.Refresh()
                    _NDI3_Form.Hide()
                End If
            ElseIf NDIChannel.ToUpper.Contains("4") Then
                If _NDI4_Form.Width = PgmWidth And _NDI4_Form.Height = PgmHeight Then
                Else
                    _NDI4_Form.Width = PgmWidth
                    _NDI4_Form.Height = PgmHeight
                    _NDI4_Form.Refresh()
                    _NDI4_Form.Hide()
                End If
            Else
                Return False
            End If
            ' Any recognised channel with a valid format returns True, whether or not its form was
            ' resized.
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Creates the NDI output for an "NDI n" channel, sized and timed from its selected format and
    ''' bound to that channel's form. The renderer index is returned through NDIRenderer and is
    ''' negative on failure.
    ''' </summary>
    Private Function INIT_addNDIVideoOut(ByVal _NDI_ As String, ByRef NDIRenderer As Short) As Boolean
        If glob_OutputSettings Is Nothing Then Return False
        Dim OutputSettings As New clsOutputs
        If OutputSettings Is Nothing = True Then Return False
        If OutputSettings.SupportedNDIFormats Is Nothing Then Return False
        ' With an empty format list no output can be described, so the method returns before it
        ' inspects any channel.
        If OutputSettings.SupportedNDIFormats.Count <= 0 Then Return False
        Dim Width As Integer = -1
        Dim Height As Integer = -1
        Dim fpsNominator As Integer = -1
        Dim fpsDenominator As Integer = -1
        Dim strName As String = ""
        Dim ndiHandle As Long = -1

        If String.Compare(_NDI_.Trim.ToUpper, "NDI 1") = 0 Then
            If glob_OutputSettings.NDI_1_Enabled = False Then Return False
            If glob_OutputSettings.NDI_1_CurrentFormat < 0 Then Return False
            ' Unlike the SDI path, an already cached render index for the channel is not reused.
            ' The method returns False and leaves NDIRenderer as the caller set it.
            If _NDI1_Form_RenderIndex > -1 Then Return False

            ' Precondition: the format index must be below SupportedNDIFormats.Count.
            ' INIT_NDI_Output meets this, because its earlier INIT_ReSizeNDI_PgmForm call returns
            ' False for an out-of-range index and setup stops there.
            Dim intFormat As Integer = glob_OutputSettings.NDI_1_CurrentFormat
            If intFormat < 0 Then Return False
            Width = OutputSettings.SupportedNDIFormats.Item(intFormat).Width
            Height = OutputSettings.SupportedNDIFormats.Item(intFormat).Height
            ' The frame rate is passed as a ratio. For example, 30000/1001 gives about 29.97 fps,
            ' and 25/1 gives exactly 25.
            fpsNominator = OutputSettings.SupportedNDIFormats.Item(intFormat).fpsNominator
            fpsDenominator = OutputSettings.SupportedNDIFormats.Item(intFormat).fpsDenominator
            strName = "NDI 1"
            ndiHandle = _NDI1_Form.Handle.ToInt64
            ' The output uses the channel's form handle and name together with the format's size
            ' and rate. The returned index is the method's only success signal, because it is not
            ' stored in _NDI1_Form_RenderIndex here.
            NDIRenderer = mvp.AddNdiVideoOut(ndiHandle, strName, Width, Height, fpsNominator, fpsDenominator, True)
            LOG.AddMSG("  AddNdiVideoOut NDI1 Returned NDIRenderer = " & NDIRenderer, False)
            If NDIRenderer < 0 Then
                Return False
            Else
                Return True
            End If
        ElseIf String.Compare(_NDI_.Trim.ToUpper, "NDI 2") = 0 Then
            If glob_OutputSettings.NDI_2_Enabled = False Then Return False
            If glob_OutputSettings.NDI_2_CurrentFormat < 0 Then Return False
            If _NDI2_Form_RenderIndex > -1 Then Return False
            Dim intFormat As Integer = glob_OutputSettings.NDI_2_CurrentFormat
            If intFormat < 0 Then Return False
            Width = OutputSettings.SupportedNDIFormats.Item(intFormat).Width
            Height = OutputSettings.SupportedNDIFormats.Item(intFormat).Height
            fpsNominator = OutputSettings.SupportedNDIFormats.Item(intFormat).fpsNominator
            fpsDenominator = OutputSettings.SupportedNDIFormats.Item(intFormat).fpsDenominator
            strName = "NDI 2"
            ndiHandle = _NDI2_Form.Handle.ToInt64
            NDIRenderer = mvp.AddNdiVideoOut(ndiHandle, strName, Width, Height, fpsNominator, fpsDenominator, True)
            LOG.AddMSG("  AddNdiVideoOut NDI2 Returned NDIRenderer = " & NDIRenderer, False)
            If NDIRenderer < 0 Then
                Return False
            Else
                Return True
            End If
        ElseIf String.Compare(_NDI_.Trim.ToUpper, "NDI 3") = 0 Then
            If glob_OutputSettings.NDI_3_Enabled = False Then Return False
            If glob_OutputSettings.NDI_3_CurrentFormat < 0 Then Return False
            If _NDI3_Form_RenderIndex > -1 Then Return False
            Dim intFormat As Integer = glob_OutputSettings.NDI_3_CurrentFormat
            If intFormat < 0 Then Return False
            Width = OutputSettings.SupportedNDIFormats.Item(intFormat).Width
            Height = OutputSettings.SupportedNDIFormats.Item(intFormat).Height
            fpsNominator = OutputSettings.SupportedNDIFormats.Item(intFormat).fpsNominator
            fpsDenominator = OutputSettings.SupportedNDIFormats.Item(intFormat).fpsDenominator
            strName = "NDI 3"
            ndiHandle = _NDI3_Form.Handle.ToInt64
            NDIRenderer = mvp.AddNdiVideoOut(ndiHandle, strName, Width, Height, fpsNominator, fpsDenominator, True)
            LOG.AddMSG("  AddNdiVideoOut NDI3 Returned NDIRenderer = " & NDIRenderer, False)
            If NDIRenderer < 0 Then
                Return False
            Else
                Return True
            End If
        ElseIf String.Compare(_NDI_.Trim.ToUpper, "NDI 4") = 0 Then
            If glob_OutputSettings.NDI_4_Enabled = False Then Return False
            If glob_OutputSettings.NDI_4_CurrentFormat < 0 Then Return False
            If _NDI4_Form_RenderIndex > -1 Then Return False
            Dim intFormat As Integer = glob_OutputSettings.NDI_4_CurrentFormat
            If intFormat < 0 Then Return False
            Width = OutputSettings.SupportedNDIFormats.Item(intFormat).Width
            Height = OutputSettings.SupportedNDIFormats.Item(intFormat).Height
            fpsNominator = OutputSettings.SupportedNDIFormats.Item(intFormat).fpsNominator
            fpsDenominator = OutputSettings.SupportedNDIFormats.Item(intFormat).fpsDenominator
            strName = "NDI 4"
            ndiHandle = _NDI4_Form.Handle.ToInt64
            NDIRenderer = mvp.AddNdiVideoOut(ndiHandle, strName, Width, Height, fpsNominator, fpsDenominator, True)
            LOG.AddMSG("  AddNdiVideoOut NDI4 Returned NDIRenderer = " & NDIRenderer, False)
            If NDIRenderer < 0 Then
                Return False
            Else
                Return True
            End If
        Else
            Return False
        End If

    End Function

#End Region

#End Region


#End Region


End Class
