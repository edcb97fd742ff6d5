' Edits a two-level tree of display surfaces and their output sections, then writes it to an XML
' layout file. On load, each surface that frmUI.mvp reports becomes a root node, and each of its
' sections becomes a child node. Every node carries an ExtraNodeInfo in its Tag that holds the
' values shown in the edit fields. Selecting a node copies its Tag into the fields, and the
' Update, Add and Delete buttons copy the fields back or add and remove nodes, so edits live only
' in the tree until saved. Saving walks the tree into an array of cls3DDisplayLayout with their
' sections, wraps it in cls3DLayoutContainer and serializes it under MediaDir, as either the main
' layout file or a dated backup.
Imports System.IO
Imports System.Security.Permissions
Imports System.Drawing.Drawing2D
Public Class frm3DSurfaces
    ''' <summary>
    ''' Per-node data kept in TreeNode.Tag. One class serves both node kinds, and only the fields
    ''' for the kind named in TypeOfNode are filled. A surface node's InRec and OutRect therefore
    ''' stay empty rectangles, and a section node's surface fields stay at their defaults.
    ''' </summary>
    Public Class ExtraNodeInfo
        Enum NodeType
            SurfaceNode = 1
            SectionNode = 2
        End Enum
        Public TypeOfNode As NodeType

        'SETTINGS STUFF
        Private _RenderOut As String = "GFX"

        'Section Related---------------------------
        Public InRec As Drawing.Rectangle
        ''' <summary>
        ''' Both rectangles are read from the LIVE layer on load, and they are written out unchanged
        ''' when the section is saved.
        ''' </summary>
        Public OutRect As Drawing.Rectangle
        Public SectionName As String
        '------------------------------------------

        'Surface Related---------------------------
        Public SurfaceParentWindow As Drawing.Rectangle     'UNUSED
        Public SurfaceType As String                        'UNUSED
        ''' <summary>
        ''' Stays 0 by 0 when the size read on load fails; the edit paths set it from the width and
        ''' height fields.
        ''' </summary>
        Public SurfaceSize As Drawing.Size
        ''' <summary>
        ''' Stored as a packed ARGB integer. The edit field shows only "R,G,B", and both write paths
        ''' store an alpha of 255.
        ''' </summary>
        Public SurfaceBGColorARGB As Integer
        ''' <summary>
        ''' Loaded from the Displays entry's bLiveCapture but saved as bShowLive in the layout.
        ''' </summary>
        Public VideoCapture As Boolean
        Public AllowBGVideoResize As Boolean
        Public StretchLiveVideo As Boolean
        Public ForceLiveDeInterlace As Boolean


        Public ScalerCom As String = ""
        Public ScalerDefaultPreset As String = ""
        ''' <summary>
        ''' Holds the device label without the " - (mode)(resolution)" suffix that the combo box
        ''' adds to SDI entries, e.g. "SDI 1". On selection it is matched back to a combo item by
        ''' substring.
        ''' </summary>
        Public Property RenderToOutput As String
            Get
                Return _RenderOut
            End Get
            Set(value As String)
                _RenderOut = value
            End Set
        End Property

        '------------------------------------------
    End Class

    ''' <summary>
    ''' Index of the last selected surface or section among its siblings. It is -1 until a node of
    ''' that kind is picked and is shown in the form title. AddNewSection uses the surface index to
    ''' find the parent node.
    ''' </summary>
    Private iSelectedSurfaceNodeIndex As Integer = -1
    Private iSelectedSectionNodeIndex As Integer = -1

    ''' <summary>
    ''' Rebuilt from scratch on every save or backup, with one element per root node in tree order.
    ''' </summary>
    Private myLayouts() As cls3DDisplayLayout
    Private myLayoutCntnr As cls3DLayoutContainer
    ''' <summary>
    ''' Compared with the count that frmUI.mvp reports, not with the number of nodes in the tree.
    ''' </summary>
    Private iMaxNumberofSurfaces As Integer = 10

    Private Sub frm3DSurfaces_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

    End Sub
    ''' <summary>
    ''' Searches the global capture-card capability list in order and returns the CapDesc of the
    ''' first entry with a matching CapID. A missing or empty list, a negative ID or no match all
    ''' give an empty string, which leaves "()" in the SDI label built on load.
    ''' </summary>
    Private Function getResolutionFromCapID(ByVal sCapID As Integer) As String
        If globCaptureCardCapabilities Is Nothing Then Return String.Empty
        If globCaptureCardCapabilities.Length <= 0 Then Return String.Empty
        If sCapID < 0 Then Return String.Empty
        Dim cap As New clsDecklinkCapabilities
        For Each cap In globCaptureCardCapabilities
            If Not cap Is Nothing AndAlso cap.CapID = sCapID Then
                Return cap.CapDesc
            End If
        Next
        Return String.Empty
    End Function

    ''' <summary>
    ''' Fills the output combo box according to the product model, then rebuilds the tree from what
    ''' frmUI.mvp reports. An aborting check precedes each call to frmUI.mvp; if it trips, the sub
    ''' leaves at once with the tree only partly filled.
    ''' </summary>
    Private Sub frm3DSurfaces_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' CG and MINI models get no live-video controls and offer only GFX plus the first two NDI
        ' outputs. The hidden boxes are set to fixed values, which UpdateSurface and AddNewSurface
        ' then copy into the node.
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
        Else  'We can render to any SDI / NDI output or GFX - Anything else reverts to GFX

            cbox_RenderDevices.Items.Add("GFX")
            If Not glob_OutputSettings Is Nothing Then
                Dim CapName As String = ""
                If glob_OutputSettings.SDI_1.CapID >= 0 And glob_OutputSettings.SDI_1.Current_MODE <> 0 Then
                    ' With mode M and a matching capability, the item reads "SDI 1 - (M)(desc)".
                    ' The " - " lets the write paths split the device name back out.
                    CapName = " - (" & glob_OutputSettings.SDI_1.Current_MODE.ToString & ")(" & getResolutionFromCapID(glob_OutputSettings.SDI_1.CapID) & ")"
                    cbox_RenderDevices.Items.Add("SDI 1" & CapName)
                End If
                If glob_OutputSettings.SDI_2.CapID >= 0 And glob_OutputSettings.SDI_2.Current_MODE <> 0 Then
                    CapName = " - (" & glob_OutputSettings.SDI_2.Current_MODE.ToString & ")(" & getResolutionFromCapID(glob_OutputSettings.SDI_2.CapID) & ")"
                    cbox_RenderDevices.Items.Add("SDI 2" & CapName)
                End If
                If glob_OutputSettings.SDI_3.CapID >= 0 And glob_OutputSettings.SDI_3.Current_MODE <> 0 Then
                    CapName = " - (" & glob_OutputSettings.SDI_3.Current_MODE.ToString & ")(" & getResolutionFromCapID(glob_OutputSettings.SDI_3.CapID) & ")"
                    cbox_RenderDevices.Items.Add("SDI 3" & CapName)
                End If
                If glob_OutputSettings.SDI_4.CapID >= 0 And glob_OutputSettings.SDI_4.Current_MODE <> 0 Then
                    CapName = " - (" & glob_OutputSettings.SDI_4.Current_MODE.ToString & ")(" & getResolutionFromCapID(glob_OutputSettings.SDI_4.CapID) & ")"
                    cbox_RenderDevices.Items.Add("SDI 4" & CapName)
                End If


                If glob_OutputSettings.NDI_1_Enabled Then cbox_RenderDevices.Items.Add("NDI 1")
                If glob_OutputSettings.NDI_2_Enabled Then cbox_RenderDevices.Items.Add("NDI 2")
                If glob_OutputSettings.NDI_3_Enabled Then cbox_RenderDevices.Items.Add("NDI 3")
                If glob_OutputSettings.NDI_4_Enabled Then cbox_RenderDevices.Items.Add("NDI 4")
            End If
            ' PRO_4k keeps the full output list but hides and fixes the live-video boxes, as CG
            ' and MINI do.
            If glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.PRO_4k Then
                chkLiveVideo.Checked = False
                chkLiveVideo.Visible = False
                chkLiveVideoStretch.Checked = True
                chkLiveVideoStretch.Visible = False
                chkLiveVideoDeInterlace.Checked = False
                chkLiveVideoDeInterlace.Visible = False
            End If
            ' Index 0 is "GFX" in both branches because it is added first.
            cbox_RenderDevices.SelectedIndex = 0
            cbox_RenderDevices.Visible = True
            lblTargetMonitorDesc.Visible = True
        End If


        ' CountExistingSurfaces gives -1 when there is no Displays array or on abort, which skips
        ' the loop. It is called again for the upper bound, so a count of 0 also adds nothing.
        If CountExistingSurfaces() > -1 Then
            Dim x As Integer = 0
            For x = 0 To CountExistingSurfaces() - 1
                Dim n As New TreeNode
                Dim ei As New ExtraNodeInfo

                ei.TypeOfNode = ExtraNodeInfo.NodeType.SurfaceNode
                Dim SurfSize As New Drawing.Size
                If (frmUI.aborting()) Then Exit Sub
                ' The size is stored only when the read succeeds; otherwise SurfaceSize stays 0 by
                ' 0.
                If frmUI.mvp.getSignSize(x, SurfSize.Width, SurfSize.Height) Then ei.SurfaceSize = SurfSize
                ' Flags, scaler settings, color and output come from the global Displays entry
                ' with the same index, so Displays needs at least as many entries as the reported
                ' sign count.
                ei.AllowBGVideoResize = Displays(x).bAllowBGResize
                ei.VideoCapture = Displays(x).bLiveCapture
                ei.StretchLiveVideo = Displays(x).bStretchLive
                ei.ForceLiveDeInterlace = Displays(x).bDeInterlaceLive
                ei.ScalerCom = Displays(x).ExternalScalerCom
                ei.ScalerDefaultPreset = Displays(x).ExternalScalerPreset.Trim()
                ei.SurfaceBGColorARGB = Displays(x).BGColor_ARGB
                ei.RenderToOutput = Displays(x).RenderToOutput

                Dim s As String = ""
                ' A failed name read falls back to "DisplaySurface" plus the index, e.g.
                ' "DisplaySurface2".
                Try
                    If (frmUI.aborting()) Then Exit Sub
                    s = frmUI.mvp.getSignName(x)
                Catch ex As Exception
                    s = "DisplaySurface" & x.ToString
                End Try

                n.Name = s
                n.Text = s
                n.Tag = ei
                tvSurfaces.Nodes.Add(n)
                ' The new node is last among the roots, so Count - 1 is its index when its section
                ' children are added.
                Dim SurfNodeIndex As Integer = tvSurfaces.Nodes.Count - 1
                Dim numSec As Integer = -1
                If (frmUI.aborting()) Then Exit Sub
                ' A count of 0 or less leaves the surface without section nodes.
                numSec = frmUI.mvp.getNumSections(x, _3DLayers.CanvasWallpaper)
                If numSec > 0 Then
                    Dim y As Integer = 0

                    For y = 0 To numSec - 1
                        Dim SectInRec As New Drawing.Rectangle
                        If (frmUI.aborting()) Then Exit Sub
                        ' A failed input- or output-rect read stops the whole load after logging.
                        If Not frmUI.mvp.getSectionInRect(x, _3DLayers.LIVE, y, SectInRec.X, SectInRec.Y, SectInRec.Width, SectInRec.Height) Then
                            LOG.AddMSG("frm3DSurfaces->getSectionInRect Failed", True)
                            Exit Sub
                        End If
                        Dim SectOutRec As New Drawing.Rectangle
                        If (frmUI.aborting()) Then Exit Sub
                        If Not frmUI.mvp.getSectionOutRect(x, _3DLayers.LIVE, y, SectOutRec.X, SectOutRec.Y, SectOutRec.Width, SectOutRec.Height) Then
                            LOG.AddMSG("frm3DSurfaces->getSectionOutRect Failed", True)
                            Exit Sub
                        End If
                        'PHASE1--Should only have 1 section per surface.
                        Dim n2 As New TreeNode
                        ' Section nodes are named "OutputSection" plus their index, e.g.
                        ' "OutputSection0". The name is copied into SectionName so that it is
                        ' saved with the section.
                        Dim ei2 As New ExtraNodeInfo
                        n2.Name = "OutputSection" & y.ToString
                        n2.Text = "OutputSection" & y.ToString

                        ei2.TypeOfNode = ExtraNodeInfo.NodeType.SectionNode
                        ei2.InRec = SectInRec
                        ei2.OutRect = SectOutRec
                        ei2.SectionName = n2.Name
                        n2.Tag = ei2

                        tvSurfaces.Nodes(SurfNodeIndex).Nodes.Add(n2)
                        tvSurfaces.ExpandAll()
                        SectInRec = Nothing
                        SectOutRec = Nothing
                        ei2 = Nothing
                        n2 = Nothing
                    Next
                End If
                n = Nothing
                ei = Nothing
                s = Nothing
                SurfSize = Nothing
            Next
            x = 0
        End If
        ' No node is selected after loading, so the edit fields are filled only when the user
        ' picks one.
        tvSurfaces.SelectedNode = Nothing
    End Sub
    ''' <summary>
    ''' Returns -1 rather than 0 on a missing Displays array or on abort, so callers can tell a
    ''' failed read from an empty one.
    ''' </summary>
    Private Function CountExistingSurfaces() As Integer
        CountExistingSurfaces = -1
        If Displays Is Nothing Then Return CountExistingSurfaces
        If (frmUI.aborting()) Then Return CountExistingSurfaces
        CountExistingSurfaces = frmUI.mvp.getSignCount()
    End Function
    ''' <summary>
    ''' Does a case-insensitive substring search over the trimmed combo items and returns the first
    ''' matching index, or -1. A stored "SDI 1 " trims to "sdi 1" and matches "SDI 1 - (M)(desc)".
    ''' Because the test is a substring match, the first item containing the text wins, so list
    ''' order decides between similar names.
    ''' </summary>
    Private Function FindTextIndexInComboBox(ByVal sText As String) As Integer
        FindTextIndexInComboBox = -1
        If String.IsNullOrEmpty(sText) Or cbox_RenderDevices.Items.Count <= 0 Then Return FindTextIndexInComboBox
        Dim x As Integer = 0
        For x = 0 To cbox_RenderDevices.Items.Count - 1
            If cbox_RenderDevices.Items(x).ToString.Trim.ToLower.Contains(sText.Trim.ToLower) Then
                FindTextIndexInComboBox = x
                Return FindTextIndexInComboBox
            End If
        Next
        Return FindTextIndexInComboBox
    End Function
    ''' <summary>
    ''' Every node gets an ExtraNodeInfo tag from this form, so the Tag is read without a type test.
    ''' A surface node fills the surface fields and records its index. A section node fills the
    ''' rectangle fields and records its index.
    ''' </summary>
    Private Sub tvSurfaces_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvSurfaces.AfterSelect
        Dim ei As ExtraNodeInfo = e.Node.Tag
        If ei.TypeOfNode = ExtraNodeInfo.NodeType.SurfaceNode Then
            iSelectedSurfaceNodeIndex = e.Node.Index
            gboxSurface.Enabled = True
            gboxSection.Enabled = True
            txtSurfaceName.Text = e.Node.Name
            txtSurfaceWidth.Text = ei.SurfaceSize.Width.ToString
            txtSurfaceHeight.Text = ei.SurfaceSize.Height.ToString
            chkLiveVideo.Checked = ei.VideoCapture
            chkLiveVideoStretch.Checked = ei.StretchLiveVideo
            ' The de-interlace box is reset to off here, matching the False that both surface
            ' write paths store.
            chkLiveVideoDeInterlace.Checked = False

            chkBGResize.Checked = ei.AllowBGVideoResize
            txtScalerCom.Text = ei.ScalerCom
            txtDefaultScalerPreset.Text = ei.ScalerDefaultPreset
            ' A stored "DVI" is changed to "GFX" in the tag itself before matching, so the next
            ' save writes GFX.
            If (ei.RenderToOutput.Trim.ToUpper = "DVI") Then ei.RenderToOutput = "GFX" 'Upgrading an old config file
            ' A value found in no item gives -1, which clears the combo box selection.
            cbox_RenderDevices.SelectedIndex = FindTextIndexInComboBox(ei.RenderToOutput)
            ' Only R, G and B are shown; alpha is dropped here and stored as 255 on update. For
            ' example, -16777216 shows as "0,0,0".
            Dim ARGB = System.Drawing.Color.FromArgb(ei.SurfaceBGColorARGB)
            txtSurfaceBGColor.Text = ARGB.R.ToString & "," & ARGB.G.ToString & "," & ARGB.B.ToString
            ARGB = Nothing
        ElseIf ei.TypeOfNode = ExtraNodeInfo.NodeType.SectionNode Then
            ' The index counts only the siblings under the parent surface, not the whole tree.
            iSelectedSectionNodeIndex = e.Node.Index
            gboxSurface.Enabled = True
            gboxSection.Enabled = True
            txtSectionName.Text = e.Node.Name
            txtInRecPosX.Text = ei.InRec.X.ToString
            txtInRecPosY.Text = ei.InRec.Y.ToString
            txtInRecWidth.Text = ei.InRec.Width.ToString
            txtInRecHeight.Text = ei.InRec.Height.ToString

            txtOutRecPosX.Text = ei.OutRect.X.ToString
            txtOutRecPosY.Text = ei.OutRect.Y.ToString
            txtOutRecWidth.Text = ei.OutRect.Width.ToString
            txtOutRecHeight.Text = ei.OutRect.Height.ToString

        End If
        Me.Text = "Surface= " & iSelectedSurfaceNodeIndex.ToString & " Section= " & iSelectedSectionNodeIndex.ToString
    End Sub

    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdateSurface.Click
        UpdateSurface()
    End Sub
    Private Sub HandleSurfaceRename(ByVal sCurrentName As String, ByVal sNewName As String)
        If String.IsNullOrEmpty(sCurrentName.Trim) Then Exit Sub
        If String.IsNullOrEmpty(sNewName.Trim) Then Exit Sub
    End Sub
    ''' <summary>
    ''' Copies the surface fields back into the selected surface's tag. ei is the tag object itself,
    ''' so its fields change in place. Nothing happens for a section node or when the width or
    ''' height is not numeric.
    ''' </summary>
    Private Sub UpdateSurface()
        If tvSurfaces.SelectedNode Is Nothing Then Exit Sub
        Dim ei As New ExtraNodeInfo
        ei = tvSurfaces.SelectedNode.Tag
        If ei.TypeOfNode = ExtraNodeInfo.NodeType.SurfaceNode Then
            If IsNumeric(txtSurfaceWidth.Text) And IsNumeric(txtSurfaceHeight.Text) Then
                'IT IS IMPERATIVE THAT THE SURFACE HAS A NON-NUMERIC NAME, LEST THE AP.setSignName() WILL RAISE AN ERROR
                'IF A DISPLAY IS ATTEMPTED TO BE RENAMED TO A NUMBER, WE FORCE AN UNDERSCORE AT THE END, THUS CONVERTING
                'SAID NUMERIC TO A STRING
                If IsNumeric(txtSurfaceName.Text.Trim) Then txtSurfaceName.Text = txtSurfaceName.Text.Trim & "_"
                ' The numeric check just above turns a name such as "42" into "42_" before it
                ' reaches the node's Text and Name.
                HandleSurfaceRename(tvSurfaces.SelectedNode.Name, txtSurfaceName.Text.Trim)
                tvSurfaces.SelectedNode.Text = txtSurfaceName.Text.Trim
                tvSurfaces.SelectedNode.Name = txtSurfaceName.Text.Trim
                ei.TypeOfNode = ExtraNodeInfo.NodeType.SurfaceNode
                ' The text is converted with rounding, e.g. "1919.5" gives 1920.
                ei.SurfaceSize = New Drawing.Size(txtSurfaceWidth.Text, txtSurfaceHeight.Text)
                ei.VideoCapture = chkLiveVideo.Checked
                ei.StretchLiveVideo = chkLiveVideoStretch.Checked
                ' De-interlace is stored as off whatever the hidden checkbox shows.
                ei.ForceLiveDeInterlace = False
                ei.AllowBGVideoResize = chkBGResize.Checked


                ei.ScalerCom = txtScalerCom.Text.Trim
                ei.ScalerDefaultPreset = txtDefaultScalerPreset.Text.Trim

                'We are fitting it to its matching deivce caps to (possibly) adapt to a Resolution switch
                If cbox_RenderDevices.SelectedItem Is Nothing Then
                    ' No device is selected, so the stored output is kept.
                ElseIf cbox_RenderDevices.SelectedItem.ToString.Contains("-") Then
                    ' Only the text before the first "-" is kept, so "SDI 1 - (M)(desc)" becomes
                    ' "SDI 1 " with its trailing space. The space is trimmed when the layout is
                    ' saved.
                    Dim sDev() = cbox_RenderDevices.SelectedItem.ToString.Split("-")
                    If sDev.Length > 0 Then ei.RenderToOutput = sDev(0)
                Else
                    ei.RenderToOutput = cbox_RenderDevices.SelectedItem.ToString
                End If
                ' Accepts exactly three comma-separated parts; any other count leaves the stored
                ' color unchanged. Each part that is not numeric or lies outside 0 to 255 becomes
                ' 0, so "10,20,300" gives R 10, G 20, B 0 at full alpha.
                Dim s() As String = txtSurfaceBGColor.Text.Split(",")
                If s.Length = 3 Then
                    Dim bgr As Integer = 0
                    If IsNumeric(s(0)) Then
                        bgr = CInt(s(0))
                        If (bgr) < 0 Or bgr > 255 Then bgr = 0
                    End If
                    Dim bgg As Integer = 0
                    If IsNumeric(s(1)) Then
                        bgg = CInt(s(1))
                        If (bgg) < 0 Or bgg > 255 Then bgg = 0
                    End If
                    Dim bgb As Integer = 0
                    If IsNumeric(s(2)) Then
                        bgb = CInt(s(2))
                        If (bgb) < 0 Or bgb > 255 Then bgb = 0
                    End If

                    ei.SurfaceBGColorARGB = System.Drawing.Color.FromArgb(255, bgr, bgg, bgb).ToArgb
                    bgr = 0
                    bgg = 0
                    bgb = 0

                    s = Nothing
                End If

                tvSurfaces.SelectedNode.Tag = ei
                ' Clearing the selection means that picking the node again raises AfterSelect and
                ' reloads the fields from the updated tag.
                tvSurfaces.SelectedNode = Nothing
            End If
            ei = Nothing
        End If

    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnAddNewSurface.Click
        AddNewSurface()
    End Sub
    ''' <summary>
    ''' Adds a root node built from the surface fields, then offers to add a first section covering
    ''' the whole surface. A sign count of -1 from frmUI.mvp is logged and stops the add.
    ''' </summary>
    Private Sub AddNewSurface()
        Dim iNum As Integer = -1
        If (frmUI.aborting()) Then Exit Sub

        iNum = frmUI.mvp.getSignCount
        If iNum = -1 Then
            LOG.AddMSG("frm3DSurface->AddNewSurface()->Get sign count from AX failed", False)
            Exit Sub
        End If
        If iNum >= iMaxNumberofSurfaces Then
            Dim myMsgBox As New diaMsgBox("You have reached the maximum number of surfaces.", "Max Number Surfaces", True, False, False, True, False, 1.0, diaMsgBox.FontSize.Font_16)
            myMsgBox.ShowDialog(Me)
            myMsgBox.Close()
            myMsgBox.Dispose()
            Exit Sub
        End If

        tvSurfaces.SelectedNode = Nothing
        ' Nothing is added unless the width and height are numeric and both are above 0 after
        ' conversion.
        If IsNumeric(txtSurfaceWidth.Text) And IsNumeric(txtSurfaceHeight.Text) Then
            Dim n As New TreeNode
            Dim ei As New ExtraNodeInfo
            n.Name = txtSurfaceName.Text.Trim
            n.Text = txtSurfaceName.Text.Trim
            ei.TypeOfNode = ExtraNodeInfo.NodeType.SurfaceNode
            Dim iiWidth As Integer = CInt(txtSurfaceWidth.Text)
            Dim iiHeight As Integer = CInt(txtSurfaceHeight.Text)
            If iiWidth > 0 And iiHeight > 0 Then
                ei.SurfaceSize = New Drawing.Size(iiWidth, iiHeight)

                ei.VideoCapture = chkLiveVideo.Checked
                ei.StretchLiveVideo = chkLiveVideoStretch.Checked
                ei.ForceLiveDeInterlace = False
                ei.AllowBGVideoResize = chkBGResize.Checked

                ei.ScalerCom = txtScalerCom.Text
                ei.ScalerDefaultPreset = txtDefaultScalerPreset.Text

                'We are fitting it to its matching deivce caps to (possibly) adapt to a Resolution switch
                If cbox_RenderDevices.SelectedItem.ToString.Contains("-") Then
                    Dim s() = cbox_RenderDevices.SelectedItem.ToString.Split("-")
                    If s.Length > 0 Then ei.RenderToOutput = s(0).Trim
                Else
                    ei.RenderToOutput = cbox_RenderDevices.SelectedItem.ToString
                End If
                ' Each part that is not numeric or lies outside 1 to 255 is replaced by "0" before
                ' conversion, and anything other than three parts gives black. Color.FromArgb with
                ' three values sets alpha to 255.
                Dim s2() As String = txtSurfaceBGColor.Text.Split(",")
                Dim FinalColor As System.Drawing.Color
                If s2.Length = 3 Then
                    If IsNumeric(s2(0)) Then
                        If Not (CInt(s2(0)) > 0 And CInt(s2(0)) <= 255) Then s2(0) = "0"
                    Else
                        s2(0) = "0"
                    End If
                    If IsNumeric(s2(1)) Then
                        If Not (CInt(s2(1)) > 0 And CInt(s2(1)) <= 255) Then s2(1) = "0"
                    Else
                        s2(1) = "0"
                    End If
                    If IsNumeric(s2(2)) Then
                        If Not (CInt(s2(2)) > 0 And CInt(s2(2)) <= 255) Then s2(2) = "0"
                    Else
                        s2(2) = "0"
                    End If
                    FinalColor = Color.FromArgb(CInt(s2(0)), CInt(s2(1)), CInt(s2(2)))
                Else
                    FinalColor = Color.Black
                End If
                ei.SurfaceBGColorARGB = FinalColor.ToArgb
                FinalColor = Nothing

                n.Tag = ei
                tvSurfaces.Nodes.Add(n)
                tvSurfaces.ExpandAll()
                ' Selecting the new node raises AfterSelect, which records its index in
                ' iSelectedSurfaceNodeIndex. AddNewSection below depends on that index to find the
                ' parent.
                tvSurfaces.SelectedNode = n

                'FRST WITH A SAMPLE SECTION; 1:1 First, not stretching
                txtInRecPosX.Text = "0"
                txtInRecPosY.Text = "0"
                txtInRecWidth.Text = txtSurfaceWidth.Text
                txtInRecHeight.Text = txtSurfaceHeight.Text
                txtOutRecPosX.Text = "0"
                txtOutRecPosY.Text = "0"
                txtOutRecWidth.Text = txtSurfaceWidth.Text
                txtOutRecHeight.Text = txtSurfaceHeight.Text

                ' The section fields were just set to a 1:1 rectangle at 0,0 with the surface's
                ' size, e.g. 1920 by 1080 for both in and out, so accepting this prompt adds
                ' exactly that section.
                Dim myMsgBox As New diaMsgBox("Would you like to automatically add a basic In / Output Section?", "Auto Populate Section", True, True, False, True, False, 1.0, diaMsgBox.FontSize.Font_16)
                Dim res As DialogResult = myMsgBox.ShowDialog(Me)
                If Not myMsgBox Is Nothing Then myMsgBox.Dispose()
                ' Either Yes or OK counts as acceptance.
                If res = Global.System.Windows.Forms.DialogResult.Yes Or res = Windows.Forms.DialogResult.OK Then AddNewSection()

            End If
        End If
    End Sub
    ''' <summary>
    ''' Asks for confirmation first. Yes or OK calls DeleteSurface, which ignores section nodes.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDeleteSurface.Click
        Dim myMsgBox As New diaMsgBox("Are you sure?", "Confirm", True, True, False, True, False, 1.0, diaMsgBox.FontSize.Font_16)
        Dim res As DialogResult = myMsgBox.ShowDialog(Me)
        If Not myMsgBox Is Nothing Then myMsgBox.Dispose()
        If res = Global.System.Windows.Forms.DialogResult.Yes Or res = Windows.Forms.DialogResult.OK Then DeleteSurface()
    End Sub
    ''' <summary>
    ''' This removes the selected surface node with all its sections.
    ''' </summary>
    Private Sub DeleteSurface()
        If tvSurfaces.SelectedNode Is Nothing Then Exit Sub
        If CType(tvSurfaces.SelectedNode.Tag, ExtraNodeInfo).TypeOfNode <> ExtraNodeInfo.NodeType.SurfaceNode Then Exit Sub
        ' Each later surface moves down one Index after the removal, while
        ' iSelectedSurfaceNodeIndex keeps its old value until AfterSelect runs again.
        tvSurfaces.SelectedNode.Remove()
    End Sub

    ''' <summary>
    ''' Yes or OK calls DeleteSection; any other answer leaves the tree as it is.
    ''' </summary>
    Private Sub btnDeleteSection_Click(sender As Object, e As EventArgs) Handles btnDeleteSection.Click
        Dim myMsgBox As New diaMsgBox("Are you sure?", "Confirm", True, True, False, True, False, 1.0, diaMsgBox.FontSize.Font_16)
        Dim res As DialogResult = myMsgBox.ShowDialog(Me)
        If Not myMsgBox Is Nothing Then myMsgBox.Dispose()
        If res = Global.System.Windows.Forms.DialogResult.Yes Or res = Windows.Forms.DialogResult.OK Then DeleteSection()
    End Sub
    ''' <summary>
    ''' This removes the selected section node; a selected surface stays.
    ''' </summary>
    Private Sub DeleteSection()
        If tvSurfaces.SelectedNode Is Nothing Then Exit Sub
        If CType(tvSurfaces.SelectedNode.Tag, ExtraNodeInfo).TypeOfNode <> ExtraNodeInfo.NodeType.SectionNode Then Exit Sub
        ' Only the tree changes here; the layout file is rewritten only on save.
        tvSurfaces.SelectedNode.Remove()
    End Sub

    Private Sub btnUpdateSection_Click(sender As Object, e As EventArgs) Handles btnUpdateSection.Click
        UpdateSection()
    End Sub
    ''' <summary>
    ''' Copies the section fields into the selected section's tag in place. All eight rectangle
    ''' fields must be numeric; otherwise a message is shown and neither the name nor the rectangles
    ''' change. The name is taken as typed, even when blank.
    ''' </summary>
    Private Sub UpdateSection()
        If tvSurfaces.SelectedNode Is Nothing Then Exit Sub
        Dim ei As New ExtraNodeInfo
        ei = tvSurfaces.SelectedNode.Tag
        If ei.TypeOfNode = ExtraNodeInfo.NodeType.SectionNode Then

            If IsNumeric(txtInRecHeight.Text) And IsNumeric(txtInRecPosX.Text) And IsNumeric(txtInRecPosY.Text) And IsNumeric(txtInRecWidth.Text) Then
                If IsNumeric(txtOutRecHeight.Text) And IsNumeric(txtOutRecPosX.Text) And IsNumeric(txtOutRecPosY.Text) And IsNumeric(txtOutRecWidth.Text) Then

                    tvSurfaces.SelectedNode.Text = txtSectionName.Text
                    tvSurfaces.SelectedNode.Name = txtSectionName.Text
                    ei.SectionName = txtSectionName.Text
                    ' Rectangle takes X, Y, width and height, so 0,0,1920,1080 covers a full-size
                    ' surface from its top-left corner.
                    Dim inrec As New Drawing.Rectangle(CInt(txtInRecPosX.Text), CInt(txtInRecPosY.Text), CInt(txtInRecWidth.Text), CInt(txtInRecHeight.Text))
                    Dim outrec As New Drawing.Rectangle(CInt(txtOutRecPosX.Text), CInt(txtOutRecPosY.Text), CInt(txtOutRecWidth.Text), CInt(txtOutRecHeight.Text))

                    ei.InRec = inrec
                    ei.OutRect = outrec
                    inrec = Nothing
                    outrec = Nothing
                Else
                    MsgBox("Values must be numeric.")
                End If
            Else
                MsgBox("Values must be numeric.")
            End If
            ei = Nothing
        End If
    End Sub
    Private Sub btnAddNewSection_Click(sender As Object, e As EventArgs) Handles btnAddNewSection.Click
        AddNewSection()
    End Sub
    ''' <summary>
    ''' Needs a root node selected and a surface index recorded by AfterSelect. Each failed check
    ''' shows the same prompt and adds nothing.
    ''' </summary>
    Private Sub AddNewSection()
        If tvSurfaces.SelectedNode Is Nothing Then MsgBox("Make sure you have a node selected", MsgBoxStyle.Information, "No Source Node") : Exit Sub
        If Not tvSurfaces.SelectedNode.Parent Is Nothing Then MsgBox("Make sure you have a node selected", MsgBoxStyle.Information, "No Source Node") : Exit Sub
        If iSelectedSurfaceNodeIndex < 0 Then MsgBox("Make sure you have a node selected", MsgBoxStyle.Information, "No Source Node") : Exit Sub
        If IsNumeric(txtInRecPosX.Text) And IsNumeric(txtInRecPosY.Text) And IsNumeric(txtInRecWidth.Text) And IsNumeric(txtInRecHeight.Text) Then
            If IsNumeric(txtOutRecPosX.Text) And IsNumeric(txtOutRecPosY.Text) And IsNumeric(txtOutRecWidth.Text) And IsNumeric(txtOutRecHeight.Text) Then
                Dim n As New TreeNode
                Dim ei As New ExtraNodeInfo
                ' A blank name becomes "NewSection" and is written back to the field. Names are
                ' not checked for duplicates, so two sections may share one.
                If txtSectionName.Text = "" Then txtSectionName.Text = "NewSection"
                n.Name = txtSectionName.Text
                n.Text = txtSectionName.Text
                ei.SectionName = txtSectionName.Text
                Dim InRect As New Drawing.Rectangle(CInt(txtInRecPosX.Text), CInt(txtInRecPosY.Text), CInt(txtInRecWidth.Text), CInt(txtInRecHeight.Text))
                Dim OutRect As New Drawing.Rectangle(CInt(txtOutRecPosX.Text), CInt(txtOutRecPosY.Text), CInt(txtOutRecWidth.Text), CInt(txtOutRecHeight.Text))
                ei.InRec = InRect
                ei.OutRect = OutRect
                ei.TypeOfNode = ExtraNodeInfo.NodeType.SectionNode
                n.Tag = ei
                ' The selected node is a root whose selection recorded its Index, so the section
                ' is added under the selected surface.
                tvSurfaces.Nodes(iSelectedSurfaceNodeIndex).Nodes.Add(n)
                tvSurfaces.ExpandAll()
            Else
                MsgBox("Values Must be Numeric!", MsgBoxStyle.Exclamation, "Invalid Format")
            End If
        Else
            MsgBox("Values Must be Numeric!", MsgBoxStyle.Exclamation, "Invalid Format")
        End If
    End Sub

    ''' <summary>
    ''' Writes the current tree to a dated backup file and leaves the form open.
    ''' </summary>
    Private Sub btnCreateBackupLayout_Click(sender As Object, e As EventArgs) Handles btnCreateBackupLayout.Click
        ParseNodesInto3DDisplayLayout(True)
    End Sub
    ''' <summary>
    ''' Writes the main layout file, then closes the form and sets bConfirmFormClose and
    ''' bRestartNeeded on frmUI. If the write failed, the form is already disposed and the sub stops
    ''' before the restart prompt.
    ''' </summary>
    Private Sub btnSaveFile_Click(sender As Object, e As EventArgs) Handles btnSaveFile.Click
        ParseNodesInto3DDisplayLayout(False)
        If Me.IsDisposed Then Exit Sub
        Dim myMsgBox As New diaMsgBox("Settings have been saved. Please restart LaunchPad to apply changes", "Restart Required", True, False, False, True, False, 1.0, diaMsgBox.FontSize.Font_16)
        myMsgBox.ShowDialog(Me)
        If Not myMsgBox Is Nothing Then myMsgBox.Dispose()

        Me.Close()
        frmUI.bConfirmFormClose = True
        frmUI.bRestartNeeded = True
    End Sub
    ''' <summary>
    ''' Turns the tree into the layout array in root-node order, growing it by one per surface, then
    ''' serializes it. An empty tree leaves the array Nothing, and then the target file is deleted
    ''' instead of written.
    ''' </summary>
    Private Sub ParseNodesInto3DDisplayLayout(Optional ByVal bCreateBackUp As Boolean = False)
        myLayouts = Nothing
        For Each CurrentNode As TreeNode In tvSurfaces.Nodes
            Dim ei As New ExtraNodeInfo
            ei = CurrentNode.Tag
            If myLayouts Is Nothing Then
                ReDim myLayouts(0)
                myLayouts(0) = New cls3DDisplayLayout

                With myLayouts(0)
                    .SurfaceName = CurrentNode.Name
                    .SurfaceSize = ei.SurfaceSize
                    .bAllowBGResize = ei.AllowBGVideoResize
                    .bShowLive = ei.VideoCapture
                    .bStretchLive = ei.StretchLiveVideo
                    .bDeInterlaceLive = ei.ForceLiveDeInterlace
                    .ProgramWindowBGColor_ARGB = ei.SurfaceBGColorARGB
                    .sScalerCom = ei.ScalerCom
                    .sScalerDefaultPresetNumber = ei.ScalerDefaultPreset
                    .RenderToOutput = ei.RenderToOutput.Trim

                    FindSectionNodes(CurrentNode, 0)
                End With
            Else
                ' ReDim Preserve to the current Length adds one slot, so a length of 2 becomes
                ' indices 0 to 2, and the new surface goes into the last slot.
                ReDim Preserve myLayouts(myLayouts.Length)
                myLayouts(myLayouts.Length - 1) = New cls3DDisplayLayout

                With myLayouts(myLayouts.Length - 1)
                    .SurfaceName = CurrentNode.Name
                    .SurfaceSize = ei.SurfaceSize
                    .bAllowBGResize = ei.AllowBGVideoResize
                    .bShowLive = ei.VideoCapture
                    .bStretchLive = ei.StretchLiveVideo
                    .bDeInterlaceLive = ei.ForceLiveDeInterlace
                    .ProgramWindowBGColor_ARGB = ei.SurfaceBGColorARGB
                    .sScalerCom = ei.ScalerCom
                    .sScalerDefaultPresetNumber = ei.ScalerDefaultPreset
                    .RenderToOutput = ei.RenderToOutput.Trim
                    FindSectionNodes(CurrentNode, myLayouts.Length - 1)
                End With
            End If
        Next
        Dim f As String = ""
        If bCreateBackUp Then
            Dim s As String = ""
            ' The name carries year, month and day, with month and day padded to two digits.
            ' Repeated backups on one day therefore target the same file name.
            s = Now.Year.ToString.Trim
            s = s & Now.Month.ToString("00")
            s = s & Now.Day.ToString("00")
            f = "3DLayout_" & s & ".dlt"
        Else
            f = "3DLayout.dlt"
        End If

        If Not myLayouts Is Nothing Then
            ' The path is built by plain concatenation, so MediaDir must end with a path separator
            ' for the folder to sit inside it. The folder is created when it is missing.
            Dim s As String = MediaDir.Trim & "DisplayLayouts"
            If Not IO.Directory.Exists(s) Then
                IO.Directory.CreateDirectory(s)
            End If
            s = s & "\" & f.Trim
            myLayoutCntnr = New cls3DLayoutContainer
            myLayoutCntnr.Layouts = myLayouts
            ' On a failed write the form reports the error, then closes and disposes itself, which
            ' btnSaveFile_Click detects through IsDisposed.
            If Not (SerializeXmlData(s, myLayoutCntnr)) Then
                Dim myMsgBox As New diaMsgBox("Error saving Layout File", "Error", False, False, False, False, False, 1.0, diaMsgBox.FontSize.Font_16)
                myMsgBox.ShowDialog(Me)
                myMsgBox.Dispose()
                Me.Close()
                Me.Dispose()
            End If
            If bCreateBackUp Then MsgBox("Backup Layout file [" & f.Trim & "] has been created.", MsgBoxStyle.Information, "Backup Complete")
        Else
            Dim s As String = MediaDir.Trim & "DisplayLayouts\" & f.Trim
            If IO.File.Exists(s) Then IO.File.Delete(s)
        End If

    End Sub
    ''' <summary>
    ''' Appends one clsSection per child node of the given surface node to that layout's arSections,
    ''' in tree order, copying the name, InRec as rSRC and OutRect as rDST. The first section
    ''' creates the array and each later one grows it by one, so three children give indices 0 to 2.
    ''' </summary>
    Private Sub FindSectionNodes(cn As TreeNode, ByVal iSurfaceIndex As Integer)
        Dim ei As New ExtraNodeInfo
        For Each secNode As TreeNode In cn.Nodes
            ei = secNode.Tag
            If myLayouts(iSurfaceIndex).arSections Is Nothing Then
                ReDim Preserve myLayouts(iSurfaceIndex).arSections(0)
                myLayouts(iSurfaceIndex).arSections(0) = New cls3DDisplayLayout.clsSection
                With myLayouts(iSurfaceIndex).arSections(0)
                    .SectionName = ei.SectionName
                    .rSRC = ei.InRec
                    .rDST = ei.OutRect
                End With
            Else
                Dim x As Integer = myLayouts(iSurfaceIndex).arSections.Length
                ReDim Preserve myLayouts(iSurfaceIndex).arSections(x)
                myLayouts(iSurfaceIndex).arSections(x) = New cls3DDisplayLayout.clsSection
                With myLayouts(iSurfaceIndex).arSections(x)
                    .SectionName = ei.SectionName
                    .rSRC = ei.InRec
                    .rDST = ei.OutRect
                End With
            End If
        Next
    End Sub

    ''' <summary>
    ''' Closes without saving on Yes. Tree edits exist only in memory, so they are dropped.
    ''' </summary>
    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        If MsgBox("Are you sure you want to EXIT? Unsaved work will be lost!", MsgBoxStyle.YesNo, "Exit") = MsgBoxResult.Yes Then
            Me.Close()
            Me.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Opens the connection builder; on OK or Yes, its JSON string replaces the scaler field. The
    ''' new value reaches a surface only through Update or Add.
    ''' </summary>
    Private Sub lblEditScalerConnectionString_Click(sender As Object, e As EventArgs) Handles lblEditScalerConnectionString.Click
        Dim Diag As New diaConectionBuilder
        Dim result As DialogResult = Diag.ShowDialog(Me)
        If result = DialogResult.OK Or result = DialogResult.Yes Then
            txtScalerCom.Text = Diag.sScalerConnection_JSON
        End If
        Diag.Close()
        Diag.Dispose()
    End Sub

    ''' <summary>
    ''' With live video on, only the stretch box is shown and the scaler controls are hidden, and
    ''' the de-interlace box stays hidden in both states. With live video off, stretch is forced on
    ''' and de-interlace off before both are hidden, and the scaler controls return.
    ''' </summary>
    Private Sub chkLiveVideo_CheckedChanged(sender As Object, e As EventArgs) Handles chkLiveVideo.CheckedChanged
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
