''' <summary>
''' Edits display surfaces and their input/output sections as a two-level tree, then writes them to
''' an XML layout file. Loading reads each existing surface from frmUI.mvp and the Displays array,
''' and the sections under it, into top-level and child TreeNodes. Each node carries an
''' ExtraNodeInfo in its Tag. Selecting a node copies its Tag into the editor fields, and the
''' update, add, delete and move actions write the fields back to Tags or reshape the tree. Only the
''' tree changes until a save walks it in its current order into cls3DDisplayLayout records and
''' serializes them.
''' </summary>
Public Class frm3DSurfaces

    ''' <summary>
    ''' Top-level index of the surface node selected last, or -1 before any. Selecting a section
    ''' leaves it unchanged, and AddNewSection uses it to pick the parent for a new section.
    ''' </summary>
    Dim iSelectedSurfaceNodeIndex As Integer = -1
    ''' <summary>
    ''' Index of the last selected section within its own parent's Nodes, not across the whole tree.
    ''' It only appears in the window title.
    ''' </summary>
    Dim iSelectedSectionNodeIndex As Integer = -1
    ''' <summary>
    ''' Rebuilt from scratch on every save or backup, in tree order. FindSectionNodes fills the
    ''' sections of an entry by index, so the entry must exist before that call.
    ''' </summary>
    Dim myLayouts() As cls3DDisplayLayout
    Dim myLayoutCntnr As cls3DLayoutContainer
    ''' <summary>
    ''' The limit is checked against the renderer's sign count in AddNewSurface, not against the
    ''' number of tree nodes. Surfaces added in this session but not yet saved therefore don't count
    ''' toward it.
    ''' </summary>
    Dim iMaxNumberofSurfaces As Integer = 10

    ''' <summary>
    ''' Raised while AfterSelect fills the editor controls and while MoveSelectedNode reorders
    ''' nodes. The Finally blocks lower it again even if those steps throw.
    ''' </summary>
    Private bSuppressAutoCommit As Boolean = False

    ''' <summary>
    ''' The enum values are added directly to a node's index, so Up moves toward index 0 and Down
    ''' moves away from it.
    ''' </summary>
    Private Enum MoveDirection
        Up = -1
        Down = 1
    End Enum
    ''' <summary>
    ''' The payload stored in every TreeNode.Tag. TypeOfNode decides which fields matter: surface
    ''' nodes use the size, video, scaler, colour and output fields, and section nodes use InRec,
    ''' OutRect and SectionName.
    ''' </summary>
    Public Class ExtraNodeInfo
        Public Enum NodeType
            SurfaceNode = 1
            SectionNode = 2
        End Enum
        Public TypeOfNode As NodeType
        Public InRec As Rectangle
        Public OutRect As Rectangle
        Public SectionName As String
        Public SurfaceParentWindow As Rectangle
        Public SurfaceType As String
        Public SurfaceSize As Size
        Public SurfaceBGColorARGB As Integer
        ''' <summary>
        ''' New nodes start on the GFX output, which is the first entry the render-device combo box
        ''' always gets.
        ''' </summary>
        Private _RenderOut As String = "GFX"
        Public VideoCapture As Boolean
        Public AllowBGVideoResize As Boolean
        Public StretchLiveVideo As Boolean
        Public ForceLiveDeInterlace As Boolean
        Public ScalerCom As String = ""
        Public ScalerDefaultPreset As String = ""
        Public Property RenderToOutput As String
            Get
                Return _RenderOut
            End Get
            Set(value As String)
                _RenderOut = value
            End Set
        End Property

    End Class

    Private Sub frm3DSurfaces_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    ''' <summary>
    ''' Scans the capture-card capability list in order and returns the description of the first
    ''' entry whose CapID matches, skipping null entries. It returns an empty string for a missing
    ''' or empty list, a negative id, or no match. The result only decorates the SDI labels shown in
    ''' the combo box.
    ''' </summary>
    Private Function getResolutionFromCapID(ByVal sCapID As Integer) As String

        If globCaptureCardCapabilities Is Nothing Then Return String.Empty
        If globCaptureCardCapabilities.Length <= 0 Then Return String.Empty
        If sCapID < 0 Then Return String.Empty
        Dim iCap As New clsDecklinkCapabilities
        For Each iCap In globCaptureCardCapabilities
            If iCap Is Nothing Then Continue For
            If iCap.CapID = sCapID Then
                Return iCap.CapDesc
            End If
        Next
        Return String.Empty
    End Function

    ''' <summary>
    ''' Fills the render-device choices first, then rebuilds the tree from the renderer. The nodes
    ''' come last so that AfterSelect's combo-box lookup has items to search.
    ''' </summary>
    Private Sub frm3DSurfaces_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        btnAddNewSurface.CausesValidation = False
        btnAddNewSection.CausesValidation = False
        btnDeleteSurface.CausesValidation = False
        btnDeleteSection.CausesValidation = False
        btnExit.CausesValidation = False

        ' The CG and MINI models get no live-video options and a shorter output list: GFX plus NDI
        ' 1 and NDI 2 only. The stretch box is forced on while hidden, so those surfaces store
        ' StretchLiveVideo = True.
        If glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.CG Or glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.MINI Then

            chkLiveVideo.Checked = False
            chkLiveVideo.Visible = False

            chkLiveVideoStretch.Checked = True
            chkLiveVideoStretch.Visible = False

            chkLiveVideoDeInterlace.Checked = False
            chkLiveVideoDeInterlace.Visible = False

            cbox_RenderDevices.Items.Add("GFX")
            cbox_RenderDevices.SelectedIndex = 0
            If glob_OutputSettings.NDI_1_Enabled Then cbox_RenderDevices.Items.Add("NDI 1")
            If glob_OutputSettings.NDI_2_Enabled Then cbox_RenderDevices.Items.Add("NDI 2")

            lblTargetMonitorDesc.Visible = False

        Else
            ' GFX is always item 0, so the SelectedIndex = 0 below is valid even when
            ' glob_OutputSettings is missing.
            cbox_RenderDevices.Items.Add("GFX")

            If glob_OutputSettings IsNot Nothing Then
                Dim m As String = ""
                ' An SDI output is offered only when a card is assigned (CapID >= 0) and its mode
                ' is not AUTO. The label takes the form "SDI 1 - (mode)(description)", and
                ' UpdateSurface later cuts it back at the first "-".
                If glob_OutputSettings.SDI_1.CapID >= 0 And glob_OutputSettings.SDI_1.Current_MODE <> eResolution_Idx.AUTO Then
                    m = " - (" & glob_OutputSettings.SDI_1.Current_MODE.ToString & ")" & "(" & getResolutionFromCapID(glob_OutputSettings.SDI_1.CapID) & ")"
                    cbox_RenderDevices.Items.Add("SDI 1" & m)
                End If
                If glob_OutputSettings.SDI_2.CapID >= 0 And glob_OutputSettings.SDI_2.Current_MODE <> eResolution_Idx.AUTO Then
                    m = " - (" & glob_OutputSettings.SDI_2.Current_MODE.ToString & ")" & "(" & getResolutionFromCapID(glob_OutputSettings.SDI_2.CapID) & ")"
                    cbox_RenderDevices.Items.Add("SDI 2" & m)
                End If
                If glob_OutputSettings.SDI_3.CapID >= 0 And glob_OutputSettings.SDI_3.Current_MODE <> eResolution_Idx.AUTO Then
                    m = " - (" & glob_OutputSettings.SDI_3.Current_MODE.ToString & ")" & "(" & getResolutionFromCapID(glob_OutputSettings.SDI_3.CapID) & ")"
                    cbox_RenderDevices.Items.Add("SDI 3" & m)
                End If
                If glob_OutputSettings.SDI_4.CapID >= 0 And glob_OutputSettings.SDI_4.Current_MODE <> eResolution_Idx.AUTO Then
                    m = " - (" & glob_OutputSettings.SDI_4.Current_MODE.ToString & ")" & "(" & getResolutionFromCapID(glob_OutputSettings.SDI_4.CapID) & ")"
                    cbox_RenderDevices.Items.Add("SDI 4" & m)
                End If
                If glob_OutputSettings.NDI_1_Enabled Then cbox_RenderDevices.Items.Add("NDI 1")
                If glob_OutputSettings.NDI_2_Enabled Then cbox_RenderDevices.Items.Add("NDI 2")
                If glob_OutputSettings.NDI_3_Enabled Then cbox_RenderDevices.Items.Add("NDI 3")
                If glob_OutputSettings.NDI_4_Enabled Then cbox_RenderDevices.Items.Add("NDI 4")
            End If
            cbox_RenderDevices.SelectedIndex = 0
            cbox_RenderDevices.Visible = True
            lblTargetMonitorDesc.Visible = True
        End If


        'FIRST LOAD EXISTING SIGNS
        If CountExistingSurfaces() > -1 Then
            Dim i As Integer = 0
            ' VB evaluates the upper bound once when the loop starts, so the renderer is asked for
            ' the count one more time here. A count of 0 adds no nodes.
            For i = 0 To CountExistingSurfaces() - 1

                Dim sn As New TreeNode
                Dim eni As New ExtraNodeInfo
                eni.TypeOfNode = ExtraNodeInfo.NodeType.SurfaceNode

                'Load Surface Info
                Dim s As Size

                ' Every call into frmUI.mvp is guarded by the aborting flag. An abort ends the
                ' whole load, leaving whatever nodes were added so far.
                If frmUI.aborting Then Exit Sub
                ' If the size query fails, SurfaceSize keeps its default of 0 x 0, which
                ' AfterSelect then shows as "0" in both boxes.
                If frmUI.mvp.getSignSize(i, s.Width, s.Height) Then eni.SurfaceSize = s
                ' Displays(i) is indexed in step with the renderer's sign index i, so both must
                ' list surfaces in the same order.
                eni.AllowBGVideoResize = Displays(i).bAllowBGResize
                eni.VideoCapture = Displays(i).bLiveCapture
                eni.StretchLiveVideo = Displays(i).bStretchLive
                eni.ForceLiveDeInterlace = Displays(i).bDeInterlaceLive
                eni.ScalerCom = Displays(i).ExternalScalerCom
                eni.ScalerDefaultPreset = Displays(i).ExternalScalerPreset.Trim
                eni.SurfaceBGColorARGB = Displays(i).BGColor_ARGB
                eni.RenderToOutput = Displays(i).RenderToOutput

                Dim sName As String = ""
                Try
                    If frmUI.aborting Then Exit Sub
                    sName = frmUI.mvp.getSignName(i)
                Catch ex As Exception
                    ' A failing name lookup does not stop the load. The surface gets a generated
                    ' name instead, such as "DisplaySurface2" for i = 2.
                    sName = "DisplaySurface" & i.ToString
                End Try

                sn.Name = sName
                sn.Text = sName
                sn.Tag = eni

                tvSurfaces.Nodes.Add(sn)
                ' The index of the node just appended, used below to attach its sections.
                Dim snIndex As Integer = tvSurfaces.Nodes.Count - 1

                'Get surface sections and add them to the node

                Dim iSectionCount As Integer = -1

                If frmUI.aborting Then Exit Sub
                ' The section count comes from the CanvasWallpaper layer, while the rectangles
                ' below are read from the LIVE layer.
                iSectionCount = frmUI.mvp.getNumSections(i, _3DLayers.CanvasWallpaper)

                If iSectionCount > 0 Then

                    Dim i2 As Integer = 0
                    For i2 = 0 To iSectionCount - 1
                        Dim rrInc As New Rectangle 'Section Input Rect
                        Dim rrOut As New Rectangle 'Section Output Rect
                        If frmUI.aborting Then Exit Sub
                        ' A failed input or output rectangle stops the whole load.
                        If frmUI.mvp.getSectionInRect(i, _3DLayers.LIVE, i2, rrInc.X, rrInc.Y, rrInc.Width, rrInc.Height) = False Then
                            LOG.AddMSG("frm3DSurfaces->getSectionInRect Failed", True)
                            Exit Sub
                        End If

                        If frmUI.aborting Then Exit Sub
                        If frmUI.mvp.getSectionOutRect(i, _3DLayers.LIVE, i2, rrOut.X, rrOut.Y, rrOut.Width, rrOut.Height) = False Then
                            LOG.AddMSG("frm3DSurfaces->getSectionOutRect Failed", True)
                            Exit Sub
                        End If

                        Dim asn As New TreeNode
                        Dim aeni As New ExtraNodeInfo
                        ' Sections are renamed "OutputSection0", "OutputSection1" and so on by
                        ' position; names saved earlier are not read back.
                        asn.Name = "OutputSection" & i2.ToString
                        asn.Text = "OutputSection" & i2.ToString
                        aeni.TypeOfNode = ExtraNodeInfo.NodeType.SectionNode
                        aeni.InRec = rrInc
                        aeni.OutRect = rrOut
                        aeni.SectionName = asn.Name
                        asn.Tag = aeni

                        tvSurfaces.Nodes(snIndex).Nodes.Add(asn)
                        tvSurfaces.ExpandAll()

                        rrInc = Nothing
                        rrOut = Nothing
                        aeni = Nothing
                        asn = Nothing
                    Next

                End If

                sn = Nothing
                eni = Nothing
                sName = Nothing
                s = Nothing
            Next
            i = 0
        Else
            ' -1 means either Displays is Nothing or the load was aborting. In both cases the tree
            ' stays empty.
            LOG.AddMSG("CountExistingSurfaces() Returned -1", False)
        End If
        tvSurfaces.SelectedNode = Nothing
        UpdateMoveButtons()
    End Sub

    ''' <summary>
    ''' Returns the renderer's sign count, or -1 when Displays is Nothing or an abort is under way.
    ''' Callers treat any negative value as "nothing to load".
    ''' </summary>
    Private Function CountExistingSurfaces() As Integer
        Dim iReturn As Integer = -1

        If Displays IsNot Nothing Then
            If frmUI.aborting Then Return iReturn
            iReturn = frmUI.mvp.getSignCount()
        Else
            LOG.AddMSG("CountExistingSurfaces: Displays() is Nothing", True)
        End If
        Return iReturn
    End Function

    ''' <summary>
    ''' Case-insensitive substring match that returns the first item whose text contains sText,
    ''' after both are trimmed. For example, "SDI 1" finds "SDI 1 - (mode)(desc)". Empty input or no
    ''' match gives -1, which clears the combo-box selection when assigned to SelectedIndex.
    ''' </summary>
    Private Function FindTextIndexInComboBox(ByVal sText As String) As Integer
        Dim idx As Integer = -1

        If String.IsNullOrEmpty(sText) Or cbox_RenderDevices.Items.Count <= 0 Then
            Return idx
        End If
        Dim i As Integer = 0

        For i = 0 To cbox_RenderDevices.Items.Count - 1
            If cbox_RenderDevices.Items.Item(i).ToString.Trim.ToLower.Contains(sText.Trim.ToLower) Then
                idx = i
                Return idx
            End If
        Next

        Return idx
    End Function

    Private Sub tvSurfaces_AfterSelect(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles tvSurfaces.AfterSelect
        ' Every node is created with an ExtraNodeInfo Tag, so the cast assumes that holds for any
        ' node in the tree.
        Dim neni As ExtraNodeInfo = e.Node.Tag

        bSuppressAutoCommit = True

        Try

            If neni.TypeOfNode = ExtraNodeInfo.NodeType.SurfaceNode Then

                'Load Surface Info
                iSelectedSurfaceNodeIndex = e.Node.Index

                gboxSurface.Enabled = True
                gboxSection.Enabled = True

                txtSurfaceName.Text = e.Node.Name
                txtSurfaceWidth.Text = neni.SurfaceSize.Width.ToString
                txtSurfaceHeight.Text = neni.SurfaceSize.Height.ToString

                chkLiveVideo.Checked = neni.VideoCapture
                chkLiveVideoStretch.Checked = neni.StretchLiveVideo
                ' De-interlace is always shown off, whatever the node holds, and UpdateSurface
                ' writes False back.
                chkLiveVideoDeInterlace.Checked = False

                chkBGResize.Checked = neni.AllowBGVideoResize
                txtScalerCom.Text = neni.ScalerCom
                txtDefaultScalerPreset.Text = neni.ScalerDefaultPreset

                ' An older "DVI" target is rewritten to "GFX" in the node itself before the
                ' combo-box lookup, so that value is saved even without an update.
                If neni.RenderToOutput.Trim.ToUpper = "DVI" Then neni.RenderToOutput = "GFX"
                cbox_RenderDevices.SelectedIndex = FindTextIndexInComboBox(neni.RenderToOutput)


                ' Only R, G and B are shown, so the alpha is dropped. For example, opaque black
                ' appears as "0,0,0", and UpdateSurface restores alpha 255.
                Dim bgc As Color = Color.FromArgb(neni.SurfaceBGColorARGB)
                txtSurfaceBGColor.Text = bgc.R.ToString & "," & bgc.G.ToString & "," & bgc.B.ToString
                bgc = Nothing

            ElseIf neni.TypeOfNode = ExtraNodeInfo.NodeType.SectionNode Then

                iSelectedSectionNodeIndex = e.Node.Index

                gboxSurface.Enabled = True
                gboxSection.Enabled = True

                txtSectionName.Text = e.Node.Name
                txtInRecPosX.Text = neni.InRec.X.ToString
                txtInRecPosY.Text = neni.InRec.Y.ToString
                txtInRecWidth.Text = neni.InRec.Width.ToString
                txtInRecHeight.Text = neni.InRec.Height.ToString

                txtOutRecPosX.Text = neni.OutRect.X.ToString
                txtOutRecPosY.Text = neni.OutRect.Y.ToString
                txtOutRecWidth.Text = neni.OutRect.Width.ToString
                txtOutRecHeight.Text = neni.OutRect.Height.ToString

            End If
            UpdateMoveButtons()
        Finally
            bSuppressAutoCommit = False
        End Try
        Me.Text = "Surface= " & iSelectedSurfaceNodeIndex.ToString & " Section= " & iSelectedSectionNodeIndex.ToString

    End Sub
    ''' <summary>
    ''' Clearing the selection after the commit makes the next click on the same node a selection
    ''' change, so AfterSelect runs again and reloads the fields.
    ''' </summary>
    Private Sub btnUpdate_Click(sender As System.Object, e As System.EventArgs) Handles btnUpdateSurface.Click
        UpdateSurface()
        tvSurfaces.SelectedNode = Nothing
    End Sub

    Private Sub HandleSurfaceRename(sCurrentName As String, sNewName As String)
        If String.IsNullOrEmpty(sCurrentName.Trim) Then Exit Sub
        If String.IsNullOrEmpty(sNewName.Trim) Then Exit Sub

    End Sub

    ''' <summary>
    ''' Commits the surface fields into the selected surface node's Tag. Nothing happens unless a
    ''' surface node is selected and both size boxes are numeric. IsNumeric accepts "960.5", but
    ''' Integer.TryParse then fails and leaves 0, so such a size is stored as 0.
    ''' </summary>
    Private Sub UpdateSurface()

        If tvSurfaces.SelectedNode Is Nothing Then Exit Sub

        Dim eni As New ExtraNodeInfo
        eni = tvSurfaces.SelectedNode.Tag

        If eni.TypeOfNode <> ExtraNodeInfo.NodeType.SurfaceNode Then
            eni = Nothing
            Exit Sub
        End If

        'Check Surface Info Items First
        If Not (IsNumeric(txtSurfaceWidth.Text) And IsNumeric(txtSurfaceHeight.Text)) Then
            eni = Nothing
            Exit Sub
        End If

        ' A purely numeric name gets an underscore appended, so "42" is stored as "42_".
        If IsNumeric(txtSurfaceName.Text.Trim) = True Then
            txtSurfaceName.Text = txtSurfaceName.Text.Trim & "_"
        End If


        ' Called with the node's old name before the node is renamed below.
        HandleSurfaceRename(tvSurfaces.SelectedNode.Name, txtSurfaceName.Text.Trim)

        tvSurfaces.SelectedNode.Text = txtSurfaceName.Text.Trim
        tvSurfaces.SelectedNode.Name = txtSurfaceName.Text.Trim


        'Passed Checks
        eni.TypeOfNode = ExtraNodeInfo.NodeType.SurfaceNode
        Dim iWidth As Integer = 0
        Integer.TryParse(txtSurfaceWidth.Text, iWidth)
        Dim iHeight As Integer = 0
        Integer.TryParse(txtSurfaceHeight.Text, iHeight)
        eni.SurfaceSize = New Size(iWidth, iHeight) '960,540
        eni.VideoCapture = chkLiveVideo.Checked
        eni.StretchLiveVideo = chkLiveVideoStretch.Checked
        eni.ForceLiveDeInterlace = False
        eni.AllowBGVideoResize = chkBGResize.Checked
        eni.ScalerCom = txtScalerCom.Text.Trim
        eni.ScalerDefaultPreset = txtDefaultScalerPreset.Text.Trim

        If cbox_RenderDevices.SelectedItem IsNot Nothing Then
            ' The device label is cut at its first "-" and only the left part is kept. For
            ' example, "SDI 2 - (m)(d)" gives "SDI 2 " with a trailing space, which
            ' FindTextIndexInComboBox and the save both trim.
            If cbox_RenderDevices.SelectedItem.ToString.Contains("-") Then
                Dim temstr() As String = cbox_RenderDevices.SelectedItem.ToString.Split("-")
                If temstr.Length > 0 Then eni.RenderToOutput = temstr(0)
            Else
                eni.RenderToOutput = cbox_RenderDevices.SelectedItem.ToString
            End If
        End If

        ' The colour is only replaced when the text has exactly three comma-separated parts. Any
        ' other form keeps the previous colour.
        Dim sBGC As String() = txtSurfaceBGColor.Text.Split(",")
        If sBGC.Length = 3 Then
            Dim bgr As Integer = 0
            If IsNumeric(sBGC(0)) Then
                Integer.TryParse(sBGC(0), bgr)
                ' Out-of-range or non-numeric components become 0 here, so "300,10,10" gives
                ' 0,10,10. AddNewSurface clamps the same input to 255 instead.
                If bgr < 0 Or bgr > 255 Then bgr = 0
            End If
            Dim bgg As Integer = 0
            If IsNumeric(sBGC(1)) Then
                Integer.TryParse(sBGC(1), bgg)
                If bgg < 0 Or bgg > 255 Then bgg = 0
            End If
            Dim bgb As Integer = 0
            If IsNumeric(sBGC(2)) Then
                Integer.TryParse(sBGC(2), bgb)
                If bgb < 0 Or bgb > 255 Then bgb = 0
            End If
            eni.SurfaceBGColorARGB = Color.FromArgb(255, bgr, bgg, bgb).ToArgb
            bgr = 0
            bgg = 0
            bgb = 0
            sBGC = Nothing
        End If


        'all done
        tvSurfaces.SelectedNode.Tag = eni
        eni = Nothing
    End Sub

    Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) Handles btnAddNewSurface.Click
        AddNewSurface()
    End Sub

    ''' <summary>
    ''' Checks the renderer's surface limit, then builds a surface node from the editor fields. It
    ''' selects the new node and offers to add a full-size section under it. Width and height must
    ''' both parse to values above 0, or nothing is added.
    ''' </summary>
    Private Sub AddNewSurface()
        Dim iSurfCount As Integer = -1

        If frmUI.aborting Then Exit Sub
        iSurfCount = frmUI.mvp.getSignCount()

        If iSurfCount = -1 Then
            LOG.AddMSG("frm3DSurface->AddNewSurface()->Get sign count from AX failed", False)
            Exit Sub
        End If

        If iSurfCount >= iMaxNumberofSurfaces Then
            Dim d As New diaMsgBox("You have reached the maximum number of surfaces.", "Max Number Surfaces", True, False, False, True, False, 1, diaMsgBox.FontSize.Font_16)
            d.ShowDialog(Me)
            d.Close()
            d.Dispose()
            Exit Sub
        End If

        ' Deselecting first means the selection of the new node below is a real change, so
        ' AfterSelect records its index in iSelectedSurfaceNodeIndex.
        tvSurfaces.SelectedNode = Nothing

        If IsNumeric(txtSurfaceWidth.Text) And IsNumeric(txtSurfaceHeight.Text) Then
            Dim sn As New TreeNode
            Dim eni As New ExtraNodeInfo

            Dim iWidth As Integer = 0
            Integer.TryParse(txtSurfaceWidth.Text, iWidth)
            Dim iHeight As Integer = 0
            Integer.TryParse(txtSurfaceHeight.Text, iHeight)

            If iWidth > 0 And iHeight > 0 Then

                sn.Name = txtSurfaceName.Text.Trim
                sn.Text = txtSurfaceName.Text.Trim

                eni.TypeOfNode = ExtraNodeInfo.NodeType.SurfaceNode
                eni.SurfaceSize = New Size(iWidth, iHeight) '960,540
                eni.VideoCapture = chkLiveVideo.Checked
                eni.StretchLiveVideo = chkLiveVideoStretch.Checked
                eni.ForceLiveDeInterlace = False
                eni.AllowBGVideoResize = chkBGResize.Checked
                eni.ScalerCom = txtScalerCom.Text
                eni.ScalerDefaultPreset = txtDefaultScalerPreset.Text
                If cbox_RenderDevices.SelectedItem IsNot Nothing Then
                    If cbox_RenderDevices.SelectedItem.ToString.Contains("-") Then
                        Dim temstr() As String = cbox_RenderDevices.SelectedItem.ToString.Split("-")
                        If temstr.Length > 0 Then
                            eni.RenderToOutput = temstr(0).Trim
                        End If
                    Else
                        eni.RenderToOutput = cbox_RenderDevices.SelectedItem.ToString
                    End If
                End If

                Dim BGColor As Color

                Dim sBGC As String() = txtSurfaceBGColor.Text.Split(",")
                If sBGC.Length = 3 Then
                    Dim bgr As Integer = 0
                    Dim bgg As Integer = 0
                    Dim bgb As Integer = 0
                    Integer.TryParse(sBGC(0), bgr)
                    ' Values above 255 are clamped to 255, so "300,0,0" gives 255,0,0. The
                    ' three-argument FromArgb makes the colour fully opaque.
                    If bgr > 255 Then bgr = 255
                    Integer.TryParse(sBGC(1), bgg)
                    If bgg > 255 Then bgg = 255
                    Integer.TryParse(sBGC(2), bgb)
                    If bgb > 255 Then bgb = 255
                    BGColor = Color.FromArgb(bgr, bgg, bgb)
                Else
                    ' Any text that is not three comma-separated parts falls back to black.
                    BGColor = Color.Black
                End If
                eni.SurfaceBGColorARGB = BGColor.ToArgb
                BGColor = Nothing

                sn.Tag = eni
                tvSurfaces.Nodes.Add(sn)
                tvSurfaces.ExpandAll()
                ' Selecting the node runs AfterSelect, which reloads the surface fields from this
                ' Tag and makes it the target for AddNewSection below.
                tvSurfaces.SelectedNode = sn

                'Input Section Rectangle
                txtInRecPosX.Text = "0"
                txtInRecPosY.Text = "0"
                txtInRecWidth.Text = txtSurfaceWidth.Text
                txtInRecHeight.Text = txtSurfaceHeight.Text

                'Output Section Rectangle
                txtOutRecPosX.Text = "0"
                txtOutRecPosY.Text = "0"
                txtOutRecWidth.Text = txtSurfaceWidth.Text
                txtOutRecHeight.Text = txtSurfaceHeight.Text

                Dim d As New diaMsgBox("Would you like to automatically add a basic In / Output Section?", "Auto Populate Section", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                Dim res As DialogResult = d.ShowDialog(Me)
                If d IsNot Nothing Then
                    d.Dispose()
                End If

                If res = Windows.Forms.DialogResult.Yes Or res = Windows.Forms.DialogResult.OK Then
                    AddNewSection()
                End If

            End If
        End If
    End Sub

    Private Sub btnDelete_Click(sender As System.Object, e As System.EventArgs) Handles btnDeleteSurface.Click
        Dim d As New diaMsgBox("Are you sure?", "Confirm", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
        Dim r As DialogResult = d.ShowDialog(Me)
        If d IsNot Nothing Then
            d.Dispose()
        End If

        If r = Windows.Forms.DialogResult.Yes Or r = Windows.Forms.DialogResult.OK Then
            DeleteSurface()
        End If
    End Sub

    ''' <summary>
    ''' Removes the selected surface node together with its sections. Only the tree changes until
    ''' a save.
    ''' </summary>
    Private Sub DeleteSurface()
        If tvSurfaces.SelectedNode IsNot Nothing AndAlso CType(tvSurfaces.SelectedNode.Tag, ExtraNodeInfo).TypeOfNode = ExtraNodeInfo.NodeType.SurfaceNode Then
            tvSurfaces.SelectedNode.Remove()
        End If
        UpdateMoveButtons()
    End Sub

    Private Sub btnMoveNodeUp_Click(sender As System.Object, e As System.EventArgs) Handles btnMoveNodeUp.Click
        MoveSelectedNode(MoveDirection.Up)
    End Sub

    Private Sub btnMoveNodeDown_Click(sender As System.Object, e As System.EventArgs) Handles btnMoveNodeDown.Click
        MoveSelectedNode(MoveDirection.Down)
    End Sub

    ''' <summary>
    ''' Moves the selected node one place among its own siblings. Surfaces reorder at the top level,
    ''' and sections stay within their parent surface. For example, index 2 moving Up goes to 1. A
    ''' move past either end returns without change.
    ''' </summary>
    Private Sub MoveSelectedNode(dir As MoveDirection)
        Dim selectedNode As TreeNode = Me.tvSurfaces.SelectedNode
        If selectedNode Is Nothing Then Return

        Dim siblings As TreeNodeCollection
        If selectedNode.Parent Is Nothing Then
            siblings = tvSurfaces.Nodes
        Else
            siblings = selectedNode.Parent.Nodes
        End If

        Dim index As Integer = selectedNode.Index
        Dim targetIndex As Integer = index + dir

        If targetIndex < 0 Or targetIndex > siblings.Count - 1 Then Return

        ' Removing and re-inserting a node can collapse it and drop the selection, so both are
        ' captured here and restored afterwards.
        Dim nodeExpanded As Boolean = selectedNode.IsExpanded

        bSuppressAutoCommit = True
        tvSurfaces.BeginUpdate()
        Try
            siblings.RemoveAt(index)
            ' Tree order is the order the save writes, so this changes the surface or section
            ' order in the layout file.
            siblings.Insert(targetIndex, selectedNode)
        Finally
            tvSurfaces.EndUpdate()
            bSuppressAutoCommit = False
        End Try

        tvSurfaces.SelectedNode = selectedNode
        If nodeExpanded Then selectedNode.Expand()
        selectedNode.EnsureVisible()
        tvSurfaces.Focus()
        UpdateMoveButtons()

    End Sub

    ''' <summary>
    ''' Enables Up only when the node is not first among its siblings, and Down only when it is not
    ''' last. With nothing selected, both are disabled.
    ''' </summary>
    Private Sub UpdateMoveButtons()
        Dim selectedNode As TreeNode = Me.tvSurfaces.SelectedNode

        If selectedNode Is Nothing Then
            btnMoveNodeUp.Enabled = False
            btnMoveNodeDown.Enabled = False
            Return
        End If

        Dim siblingCount As Integer
        If selectedNode.Parent Is Nothing Then
            siblingCount = tvSurfaces.Nodes.Count
        Else
            siblingCount = selectedNode.Parent.Nodes.Count
        End If

        btnMoveNodeUp.Enabled = selectedNode.Index > 0
        btnMoveNodeDown.Enabled = selectedNode.Index < siblingCount - 1
    End Sub

    Private Sub btnDeleteSection_Click(sender As System.Object, e As System.EventArgs) Handles btnDeleteSection.Click
        Dim d As New diaMsgBox("Are you sure?", "Confirm", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
        Dim r As DialogResult = d.ShowDialog(Me)
        If d IsNot Nothing Then
            d.Dispose()
        End If

        If r = Windows.Forms.DialogResult.Yes Or r = Windows.Forms.DialogResult.OK Then
            DeleteSection()
        End If

    End Sub

    ''' <summary>
    ''' Removes the selected section node; a selected surface stays.
    ''' </summary>
    Private Sub DeleteSection()
        If tvSurfaces.SelectedNode IsNot Nothing AndAlso CType(tvSurfaces.SelectedNode.Tag, ExtraNodeInfo).TypeOfNode = ExtraNodeInfo.NodeType.SectionNode Then
            tvSurfaces.SelectedNode.Remove()
        Else
            ' This early exit also skips the button refresh when the selection is not a section.
            Exit Sub
        End If
        UpdateMoveButtons()
    End Sub

    Private Sub btnUpdateSection_Click(sender As System.Object, e As System.EventArgs) Handles btnUpdateSection.Click
        Call UpdateSection(False)
    End Sub


    ''' <summary>
    ''' bSilent hides the message for a non-numeric rectangle.
    ''' </summary>
    Private Sub UpdateSection(Optional bSilent As Boolean = False)

        If tvSurfaces.SelectedNode Is Nothing Then Exit Sub

        Dim eni As New ExtraNodeInfo
        eni = tvSurfaces.SelectedNode.Tag

        ' Only section nodes are edited; a selected surface makes the call do nothing.
        If eni.TypeOfNode <> ExtraNodeInfo.NodeType.SectionNode Then
            eni = Nothing
            Exit Sub
        End If

        'check to see if input text box is numeric and ready.
        If IsNumeric(txtInRecHeight.Text) And IsNumeric(txtInRecPosX.Text) And IsNumeric(txtInRecPosY.Text) And IsNumeric(txtInRecWidth.Text) Then
            'Good to go with the input boxes
            'Lets now check the output text boxes

            If IsNumeric(txtOutRecHeight.Text) And IsNumeric(txtOutRecPosX.Text) And IsNumeric(txtOutRecPosY.Text) And IsNumeric(txtOutRecWidth.Text) Then
            Else
                If bSilent = False Then MsgBox("Values must be numeric.")
                Exit Sub
            End If
        Else
            If bSilent = False Then MsgBox("Values must be numeric.")
            Exit Sub
        End If

        ' The name is applied as typed, even if empty, with no check against other sections of the
        ' same surface.
        tvSurfaces.SelectedNode.Text = txtSectionName.Text
        tvSurfaces.SelectedNode.Name = txtSectionName.Text

        'Passed Checks
        Dim ipx As Integer = 0
        Integer.TryParse(txtInRecPosX.Text, ipx)
        Dim ipy As Integer = 0
        Integer.TryParse(txtInRecPosY.Text, ipy)
        Dim iwx As Integer = 0
        Integer.TryParse(txtInRecWidth.Text, iwx)
        Dim iwy As Integer = 0
        Integer.TryParse(txtInRecHeight.Text, iwy)
        Dim inRec As New Rectangle(ipx, ipy, iwx, iwy)

        Dim opx As Integer = 0
        Integer.TryParse(txtOutRecPosX.Text, opx)
        Dim opy As Integer = 0
        Integer.TryParse(txtOutRecPosY.Text, opy)
        Dim owx As Integer = 0
        Integer.TryParse(txtOutRecWidth.Text, owx)
        Dim owy As Integer = 0
        Integer.TryParse(txtOutRecHeight.Text, owy)
        Dim outRec As New Rectangle(opx, opy, owx, owy)
        eni.InRec = inRec
        eni.OutRect = outRec
        eni.SectionName = txtSectionName.Text

        inRec = Nothing
        outRec = Nothing

        eni = Nothing
    End Sub

    Private Sub btnAddNewSection_Click(sender As System.Object, e As System.EventArgs) Handles btnAddNewSection.Click
        AddNewSection()
    End Sub

    ''' <summary>
    ''' Appends a section, built from the rectangle fields, under the surface at
    ''' iSelectedSurfaceNodeIndex. It needs a top-level node to be selected and a surface index
    ''' recorded. Duplicate section names are allowed.
    ''' </summary>
    Private Sub AddNewSection()

        If tvSurfaces.SelectedNode Is Nothing Then
            MsgBox("Make sure you have a node selected", MsgBoxStyle.Information, "No Source Node")
            Exit Sub
        End If

        If tvSurfaces.SelectedNode.Parent IsNot Nothing Then
            MsgBox("Make sure you have a node selected", MsgBoxStyle.Information, "No Source Node")
            Exit Sub
        End If

        If iSelectedSurfaceNodeIndex < 0 Then
            MsgBox("Make sure you have a node selected", MsgBoxStyle.Information, "No Source Node")
            Exit Sub
        End If

        'check to see if input text box is numeric and ready.
        If IsNumeric(txtInRecPosX.Text) And IsNumeric(txtInRecPosY.Text) And IsNumeric(txtInRecWidth.Text) And IsNumeric(txtInRecHeight.Text) Then
            'Good to go with the input boxes
            'Lets now check the output text boxes

            If IsNumeric(txtOutRecPosX.Text) And IsNumeric(txtOutRecPosY.Text) And IsNumeric(txtOutRecWidth.Text) And IsNumeric(txtOutRecHeight.Text) Then
            Else
                MsgBox("Values Must be Numeric!", MsgBoxStyle.Exclamation, "Invalid Format")
                Exit Sub
            End If
        Else
            MsgBox("Values Must be Numeric!", MsgBoxStyle.Exclamation, "Invalid Format")
            Exit Sub
        End If

        Dim sn As New TreeNode
        Dim eni As New ExtraNodeInfo

        ' An empty name is replaced with "NewSection" in the text box too, so repeated adds
        ' produce several sections with that name.
        If txtSectionName.Text = "" Then txtSectionName.Text = "NewSection"

        sn.Name = txtSectionName.Text
        sn.Text = txtSectionName.Text
        eni.SectionName = txtSectionName.Text

        'Passed Checks
        Dim ipx As Integer = 0
        Integer.TryParse(txtInRecPosX.Text, ipx)

        Dim ipy As Integer = 0
        Integer.TryParse(txtInRecPosY.Text, ipy)

        Dim iwx As Integer = 0
        Integer.TryParse(txtInRecWidth.Text, iwx)

        Dim iwy As Integer = 0
        Integer.TryParse(txtInRecHeight.Text, iwy)

        Dim inRec As New Rectangle(ipx, ipy, iwx, iwy)

        Dim opx As Integer = 0
        Integer.TryParse(txtOutRecPosX.Text, opx)

        Dim opy As Integer = 0
        Integer.TryParse(txtOutRecPosY.Text, opy)

        Dim owx As Integer = 0
        Integer.TryParse(txtOutRecWidth.Text, owx)

        Dim owy As Integer = 0
        Integer.TryParse(txtOutRecHeight.Text, owy)

        Dim outRec As New Rectangle(opx, opy, owx, owy)

        eni.InRec = inRec
        eni.OutRect = outRec
        eni.TypeOfNode = ExtraNodeInfo.NodeType.SectionNode

        sn.Tag = eni
        ' The parent is looked up by the stored index rather than the selected node. The two agree
        ' because the guards above require a top-level selection, and selecting it recorded that
        ' index.
        tvSurfaces.Nodes(iSelectedSurfaceNodeIndex).Nodes.Add(sn)
        tvSurfaces.ExpandAll()
    End Sub

    Private Sub btnCreateBackupLayout_Click(sender As System.Object, e As System.EventArgs) Handles btnCreateBackupLayout.Click
        ParseNodesInto3DDisplayLayout(True)
    End Sub

    ''' <summary>
    ''' The layout is written, the user is told a restart is needed, and frmUI is flagged to close
    ''' and restart.
    ''' </summary>
    Private Sub btnSaveFile_Click(sender As System.Object, e As System.EventArgs) Handles btnSaveFile.Click
        ParseNodesInto3DDisplayLayout()
        ' A failed save closes and disposes this form inside ParseNodesInto3DDisplayLayout, so the
        ' confirmation and flags are skipped.
        If Me.IsDisposed Then Exit Sub

        Dim d As New diaMsgBox("Settings have been saved. Please restart LaunchPad to apply changes", "Restart Required", True, False, False, True, False, 1, diaMsgBox.FontSize.Font_16)
        d.ShowDialog(Me)
        If d IsNot Nothing Then
            d.Dispose()
        End If

        Me.Close()

        frmUI.bConfirmFormClose = True
        frmUI.bRestartNeeded = True
    End Sub

    ''' <summary>
    ''' Turns the tree into one cls3DDisplayLayout per top-level node, in display order, each with
    ''' its sections. The result is serialized to the main layout file, or to a dated backup when
    ''' bCreateBackUp is True.
    ''' </summary>
    Private Sub ParseNodesInto3DDisplayLayout(Optional bCreateBackUp As Boolean = False)
        myLayouts = Nothing

        For Each cn As TreeNode In tvSurfaces.Nodes
            Dim eni As New ExtraNodeInfo
            eni = cn.Tag
            If myLayouts Is Nothing Then
                ' The first surface creates a one-element array. Each later one grows it by one
                ' with ReDim Preserve, so with three surfaces the length goes 1, 2, 3 and each new
                ' entry sits at Length - 1.
                ReDim myLayouts(0)
                myLayouts(0) = New cls3DDisplayLayout
                With myLayouts(0)
                    .SurfaceName = cn.Name
                    .SurfaceSize = eni.SurfaceSize
                    .bAllowBGResize = eni.AllowBGVideoResize
                    .bShowLive = eni.VideoCapture
                    .bStretchLive = eni.StretchLiveVideo
                    .bDeInterlaceLive = eni.ForceLiveDeInterlace
                    .ProgramWindowBGColor_ARGB = eni.SurfaceBGColorARGB
                    .sScalerCom = eni.ScalerCom
                    .sScalerDefaultPresetNumber = eni.ScalerDefaultPreset
                    .RenderToOutput = eni.RenderToOutput.Trim
                    'Check Section
                    FindSectionNodes(cn, 0)
                End With
            Else
                ReDim Preserve myLayouts(myLayouts.Length)
                myLayouts(myLayouts.Length - 1) = New cls3DDisplayLayout
                With myLayouts(myLayouts.Length - 1)
                    .SurfaceName = cn.Name
                    .SurfaceSize = eni.SurfaceSize
                    .bAllowBGResize = eni.AllowBGVideoResize
                    .bShowLive = eni.VideoCapture
                    .bStretchLive = eni.StretchLiveVideo
                    .bDeInterlaceLive = eni.ForceLiveDeInterlace
                    .ProgramWindowBGColor_ARGB = eni.SurfaceBGColorARGB
                    .sScalerCom = eni.ScalerCom
                    .sScalerDefaultPresetNumber = eni.ScalerDefaultPreset
                    .RenderToOutput = eni.RenderToOutput.Trim
                    'Check Section
                    FindSectionNodes(cn, myLayouts.Length - 1)
                End With
            End If
        Next

        Dim FILENAME As String = ""

        If bCreateBackUp Then
            Dim sd As String = ""
            ' Month and day are zero-padded and there is no time part, so every backup made on
            ' one day gets the same name.
            sd = Now.Year.ToString.Trim
            sd &= Now.Month.ToString("00")
            sd &= Now.Day.ToString("00")

            FILENAME = "3DLayout_" & sd & ".dlt"
        Else
            FILENAME = "3DLayout.dlt"
        End If

        ' An empty tree writes nothing and deletes the target file if it exists, so saving with no
        ' surfaces removes the layout.
        If myLayouts IsNot Nothing Then
            Dim fn As String = MediaDir & "DisplayLayouts"
            If System.IO.Directory.Exists(fn) = False Then System.IO.Directory.CreateDirectory(fn)
            fn &= "\" & FILENAME.Trim

            myLayoutCntnr = New cls3DLayoutContainer
            myLayoutCntnr.Layouts = myLayouts

            ' On failure the form is closed and disposed after the message, which the caller
            ' detects through IsDisposed.
            If SerializeXmlData(fn, myLayoutCntnr) = False Then
                Dim d As New diaMsgBox("Error saving Layout File", "Error", False, False, False, False, False, 1, diaMsgBox.FontSize.Font_16)
                d.ShowDialog(Me)
                d.Dispose()
                Me.Close()
                Me.Dispose()
            Else
                If bCreateBackUp Then
                    MsgBox("Backup Layout file [" & FILENAME.Trim & "] has been created.", MsgBoxStyle.Information, "Backup Complete")
                End If
            End If
        Else
            Dim fn As String = MediaDir & "DisplayLayouts\" & FILENAME.Trim
            If glob_FileExists(fn) Then
                System.IO.File.Delete(fn)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends each child node of cn as a section of myLayouts(iSurfaceIndex), in tree order. The
    ''' array starts at one element and grows by one per section, so three sections end with indices
    ''' 0 to 2. The caller must have created that layout entry first.
    ''' </summary>
    Private Sub FindSectionNodes(cn As TreeNode, iSurfaceIndex As Integer)
        Dim s As New ExtraNodeInfo
        For Each sn As TreeNode In cn.Nodes
            s = sn.Tag

            If myLayouts(iSurfaceIndex).arSections Is Nothing Then
                ReDim Preserve myLayouts(iSurfaceIndex).arSections(0)
                myLayouts(iSurfaceIndex).arSections(0) = New cls3DDisplayLayout.clsSection
                With myLayouts(iSurfaceIndex).arSections(0)
                    .SectionName = s.SectionName
                    .rSRC = s.InRec
                    .rDST = s.OutRect
                End With
            Else
                Dim x As Integer = myLayouts(iSurfaceIndex).arSections.Length
                ReDim Preserve myLayouts(iSurfaceIndex).arSections(x)
                myLayouts(iSurfaceIndex).arSections(x) = New cls3DDisplayLayout.clsSection
                With myLayouts(iSurfaceIndex).arSections(x)
                    .SectionName = s.SectionName
                    .rSRC = s.InRec
                    .rDST = s.OutRect
                End With
            End If

        Next
    End Sub

    ''' <summary>
    ''' Closes without saving; edits made only in the tree are discarded.
    ''' </summary>
    Private Sub btnExit_Click(sender As System.Object, e As System.EventArgs) Handles btnExit.Click
        If MsgBox("Are you sure you want to EXIT? Unsaved work will be lost!", MsgBoxStyle.YesNo, "Exit") = MsgBoxResult.Yes Then
            Me.Close()
            Me.Dispose()
        End If
    End Sub

    Private Sub lblEditScalerConnectionString_Click(sender As System.Object, e As System.EventArgs) Handles lblEditScalerConnectionString.Click
        Dim d As New diaConectionBuilder
        Dim r As DialogResult = d.ShowDialog(Me)
        If r = Windows.Forms.DialogResult.OK Or r = Windows.Forms.DialogResult.Yes Then
            ' The scaler connection is only replaced when the builder dialog returns OK or Yes. It
            ' is stored in the node only after an update or add.
            txtScalerCom.Text = d.sScalerConnection_JSON
        End If
        d.Close()
        d.Dispose()
    End Sub

    ''' <summary>
    ''' Live video and an external scaler are offered as alternatives. Checking live video shows the
    ''' stretch option and hides the scaler fields. Unchecking resets stretch to on and de-interlace
    ''' to off, hides both, and shows the scaler fields again.
    ''' </summary>
    Private Sub chkLiveVideo_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkLiveVideo.CheckedChanged
        If chkLiveVideo.Checked Then
            chkLiveVideoStretch.Visible = True

            txtScalerCom.Visible = False
            lblScaler.Visible = False
            lblEditScalerConnectionString.Visible = False
        Else

            chkLiveVideoStretch.Checked = True
            chkLiveVideoStretch.Visible = False

            chkLiveVideoDeInterlace.Checked = False
            chkLiveVideoDeInterlace.Visible = False

            txtScalerCom.Visible = True
            lblScaler.Visible = True
            lblEditScalerConnectionString.Visible = True
        End If
    End Sub

End Class
