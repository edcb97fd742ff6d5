''' <summary>
''' Lets the user edit display surfaces and their output sections as a two-level tree, then writes
''' the result to a layout file. Load asks frmUI.mvp for each surface's size, name and sections,
''' copies the per-surface settings from Displays, and stores everything in an ExtraNodeInfo held in
''' each node's Tag: top-level nodes are surfaces and their children are sections. Selecting a node
''' copies its Tag values into the edit boxes and records its index, which AddNewSection later uses
''' to find the parent surface. Section edits, additions and deletions change only the tree and its
''' Tags. Saving walks the tree in order into cls3DDisplayLayout records and passes them to
''' SerializeXmlData inside a cls3DLayoutContainer.
''' </summary>
Public Class frm3DSurfaces
    ''' <summary>
    ''' Top-level position of the last surface node selected, or -1 before any is. AddNewSection
    ''' looks up the parent surface with this value, so it must match a node in tvSurfaces.Nodes.
    ''' </summary>
    Private iSelectedSurfaceNodeIndex As Integer = -1
    ''' <summary>
    ''' Position of the last selected section among its own siblings, not across the whole tree. It
    ''' appears only in the form title.
    ''' </summary>
    Private iSelectedSectionNodeIndex As Integer = -1
    ''' <summary>
    ''' Rebuilt from scratch on each save, with one entry per surface node in tree order.
    ''' FindSectionNodes fills each entry's sections by array index.
    ''' </summary>
    Private myLayouts() As cls3DDisplayLayout
    Private myLayoutCntnr As cls3DLayoutContainer

    ''' <summary>
    ''' Data held in one tree node's Tag. The same type serves both kinds of node: TypeOfNode
    ''' decides which fields matter, with surface settings on surface nodes and InRec, OutRect and
    ''' SectionName on section nodes.
    ''' </summary>
    Public Class ExtraNodeInfo
        Public Enum NodeType
            SurfaceNode = 1
            SectionNode = 2
        End Enum
        ''' <summary>
        ''' A new node targets "DVI" until Load or the user sets another output.
        ''' </summary>
        Private _RenderOut As String = "DVI"
        Public TypeOfNode As NodeType
        Public InRec As Rectangle
        Public OutRect As Rectangle
        Public SectionName As String
        Public SurfaceParentWindow As Rectangle
        Public SurfaceType As String
        Public SurfaceSize As Size
        Public SurfaceBGColorARGB As Integer
        Public VideoCapture As Boolean
        Public AllowBGVideoResize As Boolean
        Public StretchLiveVideo As Boolean
        Public ForceLiveDeInterlace As Boolean
        Public ScalerIndex As Integer
        Public ScalerCom As String = ""
        Public Property RenderToOutput() As String
            Get
                Return _RenderOut
            End Get
            Set(ByVal value As String)
                _RenderOut = value
            End Set
        End Property

    End Class

    Private Sub frm3DSurfaces_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
    End Sub

    Private Sub frm3DSurfaces_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Dim iSurfaces As Integer
        Dim tnSurface As TreeNode
        Dim SurfNodeIndex As Integer
        Dim exNodeInfo As ExtraNodeInfo
        Dim surfaceName_Str As String
        Dim exNodeInfoSection As ExtraNodeInfo
        Dim eventualNodeSection As TreeNode
        Dim numSections As Integer
        'MENU MODE SETTINGS?
        If glob_ProgramSettings.MiniMode = True Then
            chkLiveVideo.Checked = False
            chkLiveVideo.Visible = False
            chkLiveVideoStretch.Checked = False
            chkLiveVideoStretch.Visible = False
            chkLiveVideoDeInterlace.Checked = False
            chkLiveVideoDeInterlace.Visible = False
            cbox_scaler.Visible = False
            txtScalerCom.Visible = False
            lblScaler.Visible = False
            lblScalerCom.Visible = False

            cbox_RenderDevices.Items.Add("DVI")
            cbox_RenderDevices.SelectedIndex = 0
            cbox_RenderDevices.Visible = False
            lblTargetMonitorDesc.Visible = False

        Else


            cbox_RenderDevices.Items.Add("DVI")
            ' "DVI" is always offered. The SDI outputs are added only when their capability id is
            ' zero or more.
            If glob_BlackmagicSetings IsNot Nothing Then
                If glob_BlackmagicSetings.LaunchPad3_SDI1_CapabiltityID >= 0 Then
                    cbox_RenderDevices.Items.Add("SDI A")
                End If
                If glob_BlackmagicSetings.LaunchPad3_SDI2_CapabiltityID >= 0 Then
                    cbox_RenderDevices.Items.Add("SDI B")
                End If
            End If
            cbox_RenderDevices.SelectedIndex = 0

            cbox_RenderDevices.Visible = True
            lblTargetMonitorDesc.Visible = True
        End If

        Dim incRect As Rectangle
        Dim outRect As Rectangle

        ' CountExistingSurfaces returns -1 when Displays is Nothing, so no tree is built. It
        ' returns 0 when aborting, and the loop then runs no times.
        If CountExistingSurfaces() > -1 Then
            For iSurfaces = 0 To CountExistingSurfaces() - 1
                tnSurface = New TreeNode
                exNodeInfo = New ExtraNodeInfo

                exNodeInfo.TypeOfNode = ExtraNodeInfo.NodeType.SurfaceNode
                Dim sz As Size
                ' Each frmUI.mvp call is preceded by an abort check, and Load simply stops there,
                ' keeping whatever nodes are already in the tree.
                If frmUI.aborting Then Exit Sub
                ' On success the size reported for this surface is kept. Otherwise SurfaceSize
                ' stays at its default of 0 by 0.
                If frmUI.mvp.getSignSize(iSurfaces, sz.Width, sz.Height) Then
                    exNodeInfo.SurfaceSize = sz
                End If

                ' Surface settings come from Displays at the same index as the mvp surface, so
                ' Displays is expected to hold at least as many entries as getSignCount reports.
                With exNodeInfo
                    .AllowBGVideoResize = Displays(iSurfaces).bAllowBGResize
                    .VideoCapture = Displays(iSurfaces).bLiveCapture
                    .StretchLiveVideo = Displays(iSurfaces).bStretchLive
                    .ForceLiveDeInterlace = Displays(iSurfaces).bDeInterlaceLive
                    .ScalerIndex = Displays(iSurfaces).ExternalScaler
                    .ScalerCom = Displays(iSurfaces).ExternalScalerIP
                    .SurfaceBGColorARGB = Displays(iSurfaces).BGColor_ARGB
                    .RenderToOutput = Displays(iSurfaces).RenderToOutput


                End With


                surfaceName_Str = ""
                Try
                    If frmUI.aborting Then Exit Sub
                    ' If the name lookup throws, the surface is named after its index instead;
                    ' index 2 gives "DisplaySurface2".
                    surfaceName_Str = frmUI.mvp.getSignName(iSurfaces)
                Catch ex As Exception
                    surfaceName_Str = "DisplaySurface" & iSurfaces.ToString
                End Try
                tnSurface.Name = surfaceName_Str
                tnSurface.Text = surfaceName_Str
                tnSurface.Tag = exNodeInfo

                tvSurfaces.Nodes.Add(tnSurface)

                ' The surface was just appended, so it is the last top-level node, and its
                ' sections are added under it by this index.
                SurfNodeIndex = tvSurfaces.Nodes.Count - 1

                numSections = -1
                If frmUI.aborting Then Exit Sub
                ' The section count is read from the CanvasWallpaper layer, while each rectangle
                ' below is read from the LIVE layer at the same section index.
                numSections = frmUI.mvp.getNumSections(iSurfaces, _3DLayers.CanvasWallpaper)

                If (numSections > 0) Then
                    Dim iRenderSection As Integer
                    For iRenderSection = 0 To (numSections - 1)
                        incRect = New Rectangle
                        If frmUI.aborting Then Exit Sub
                        ' A failed input- or output-rect read logs the error and ends Load. Surfaces and
                        ' sections already added stay in the tree, and later ones are never
                        ' loaded.
                        If (frmUI.mvp.getSectionInRect(iSurfaces, _3DLayers.LIVE, iRenderSection, incRect.X, incRect.Y, incRect.Width, incRect.Height) = False) Then
                            LOG.AddMSG("frm3DSurfaces->getSectionInRect Failed", True)
                            Exit Sub
                        End If

                        outRect = New Rectangle
                        If frmUI.aborting Then Exit Sub
                        If (frmUI.mvp.getSectionOutRect(iSurfaces, _3DLayers.LIVE, iRenderSection, outRect.X, outRect.Y, outRect.Width, outRect.Height) = False) Then
                            LOG.AddMSG("frm3DSurfaces->getSectionOutRect Failed", True)
                            Exit Sub
                        End If


                        ' Loaded sections are named by position, so the third section becomes
                        ' "OutputSection2". SectionName is set to the same text so that saving
                        ' writes it back unchanged.
                        eventualNodeSection = New TreeNode
                        exNodeInfoSection = New ExtraNodeInfo
                        eventualNodeSection.Name = "OutputSection" & iRenderSection.ToString
                        eventualNodeSection.Text = "OutputSection" & iRenderSection.ToString

                        exNodeInfoSection.TypeOfNode = ExtraNodeInfo.NodeType.SectionNode
                        exNodeInfoSection.InRec = incRect
                        exNodeInfoSection.OutRect = outRect
                        exNodeInfoSection.SectionName = eventualNodeSection.Name

                        eventualNodeSection.Tag = exNodeInfoSection
                        tvSurfaces.Nodes(SurfNodeIndex).Nodes.Add(eventualNodeSection)
                        tvSurfaces.ExpandAll()

                        incRect = Nothing
                        outRect = Nothing
                        exNodeInfoSection = Nothing
                        eventualNodeSection = Nothing
                    Next
                End If
                'clean up vars.
                tnSurface = Nothing
                exNodeInfo = Nothing
                surfaceName_Str = Nothing
                sz = Nothing
            Next
            iSurfaces = Nothing
        End If

        ' No node starts out selected, and both selection indices stay -1 until the user picks a
        ' node.
        tvSurfaces.SelectedNode = Nothing
    End Sub

    ''' <summary>
    ''' Returns the surface count reported by frmUI.mvp, or -1 when Displays is Nothing. When
    ''' aborting, the function exits before assigning a result and returns Integer's default of 0.
    ''' </summary>
    Private Function CountExistingSurfaces() As Integer
        Dim iCount As Integer = -1
        If Displays IsNot Nothing Then
            If frmUI.aborting Then Exit Function
            iCount = frmUI.mvp.getSignCount()
            CountExistingSurfaces = iCount
            iCount = Nothing
        Else
            CountExistingSurfaces = iCount
        End If
    End Function

    Private Sub tvSurfaces_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvSurfaces.AfterSelect
        ' Every node this form creates gets an ExtraNodeInfo Tag, which the cast relies on.
        Dim exNodeInfo As ExtraNodeInfo = DirectCast(e.Node.Tag, ExtraNodeInfo)
        If exNodeInfo.TypeOfNode = ExtraNodeInfo.NodeType.SurfaceNode Then
            ' Only a surface node updates this index. Selecting a section afterwards leaves it
            ' pointing at the last surface chosen, not necessarily that section's parent.
            iSelectedSurfaceNodeIndex = e.Node.Index

            txtSurfaceName.Text = e.Node.Name
            txtSurfaceWidth.Text = exNodeInfo.SurfaceSize.Width.ToString
            txtSurfaceHeight.Text = exNodeInfo.SurfaceSize.Height.ToString
            chkLiveVideo.Checked = exNodeInfo.VideoCapture
            chkLiveVideoStretch.Checked = exNodeInfo.StretchLiveVideo
            chkLiveVideoDeInterlace.Checked = False
            chkBGResize.Checked = exNodeInfo.AllowBGVideoResize
            cbox_scaler.SelectedItem = exNodeInfo.ScalerIndex
            cbox_scaler.SelectedIndex = exNodeInfo.ScalerIndex
            txtScalerCom.Text = exNodeInfo.ScalerCom
            cbox_RenderDevices.SelectedItem = exNodeInfo.RenderToOutput
            ' Color.FromArgb unpacks the stored ARGB integer, and only the red, green and blue
            ' parts are shown. For example, &HFF102030 displays as "16,32,48".
            Dim thisColor As Color = Color.FromArgb(exNodeInfo.SurfaceBGColorARGB)
            txtSurfaceBGColor.Text = thisColor.R.ToString + "," + thisColor.G.ToString + "," + thisColor.B.ToString()
            thisColor = Nothing
        ElseIf exNodeInfo.TypeOfNode = ExtraNodeInfo.NodeType.SectionNode Then
            iSelectedSectionNodeIndex = e.Node.Index

            txtSectionName.Text = e.Node.Name

            txtInRecPosX.Text = exNodeInfo.InRec.X.ToString
            txtInRecPosY.Text = exNodeInfo.InRec.Y.ToString
            txtInRecWidth.Text = exNodeInfo.InRec.Width.ToString
            txtInRecHeight.Text = exNodeInfo.InRec.Height.ToString

            txtOutRecPosX.Text = exNodeInfo.OutRect.X.ToString
            txtOutRecPosY.Text = exNodeInfo.OutRect.Y.ToString
            txtOutRecWidth.Text = exNodeInfo.OutRect.Width.ToString
            txtOutRecHeight.Text = exNodeInfo.OutRect.Height.ToString

        End If
        ' The title shows both remembered indices. The section index counts from 0 within its own
        ' surface.
        Me.Text = "Surface= " + iSelectedSurfaceNodeIndex.ToString + " Section= " + iSelectedSectionNodeIndex.ToString
    End Sub

    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdateSurface.Click
        UpdateSurface()
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnAddNewSurface.Click
        AddNewSurface()
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDeleteSurface.Click
        Dim cnf As New diaMsgBox("Are you sure?", "Confirm", True, True, False, True, False, 1)
        Dim cnfResponse As DialogResult
        cnfResponse = cnf.ShowDialog(Me)
        If (cnf IsNot Nothing) Then
            cnf.Dispose()
        End If
        ' Either Yes or OK from the confirmation dialog counts as consent.
        If (cnfResponse = System.Windows.Forms.DialogResult.Yes) Or (cnfResponse = System.Windows.Forms.DialogResult.OK) Then
            DeleteSurface()
        End If

    End Sub

    ''' <summary>
    ''' Acts only on a selected top-level surface. Removing the node also removes all of its section
    ''' children from the tree, so they are left out of the next save.
    ''' </summary>
    Private Sub DeleteSurface()
        If tvSurfaces.SelectedNode IsNot Nothing AndAlso DirectCast(tvSurfaces.SelectedNode.Tag, ExtraNodeInfo).TypeOfNode = ExtraNodeInfo.NodeType.SurfaceNode Then
            tvSurfaces.SelectedNode.Remove()
        End If

    End Sub

    Private Sub btnDeleteSection_Click(sender As Object, e As EventArgs) Handles btnDeleteSection.Click
        Dim cnf As New diaMsgBox("Are you sure?", "Confirm", True, True, False, True, False, 1)
        Dim cnfResponse As DialogResult
        cnfResponse = cnf.ShowDialog(Me)
        If (cnf IsNot Nothing) Then
            cnf.Dispose()
        End If
        If (cnfResponse = System.Windows.Forms.DialogResult.Yes) Or (cnfResponse = System.Windows.Forms.DialogResult.OK) Then
            DeleteSection()
        End If

    End Sub

    ''' <summary>
    ''' Acts only on a selected section node, and the change reaches disk only when the layout is
    ''' saved.
    ''' </summary>
    Private Sub DeleteSection()
        If tvSurfaces.SelectedNode Is Nothing Then Exit Sub
        If DirectCast(tvSurfaces.SelectedNode.Tag, ExtraNodeInfo).TypeOfNode <> ExtraNodeInfo.NodeType.SectionNode Then Exit Sub
        tvSurfaces.SelectedNode.Remove()
    End Sub

    Private Sub btnUpdateSection_Click(sender As Object, e As EventArgs) Handles btnUpdateSection.Click
        UpdateSection()


    End Sub

    Private Sub UpdateSection()
        If tvSurfaces.SelectedNode Is Nothing Then Exit Sub
        Dim exNodeInfo As New ExtraNodeInfo
        ' The Tag is an object reference, so changes to exNodeInfo below update the node's stored
        ' data directly. The ExtraNodeInfo created on the line above is discarded.
        exNodeInfo = DirectCast(tvSurfaces.SelectedNode.Tag, ExtraNodeInfo)
        If (exNodeInfo.TypeOfNode <> ExtraNodeInfo.NodeType.SectionNode) Then Exit Sub
        ' All eight rectangle boxes must pass IsNumeric before anything changes; otherwise only a
        ' message is shown.
        If (IsNumeric(txtInRecHeight.Text)) And (IsNumeric(txtInRecPosX.Text)) And (IsNumeric(txtInRecPosY.Text)) And (IsNumeric(txtInRecWidth.Text)) Then
            If (IsNumeric(txtOutRecHeight.Text)) And (IsNumeric(txtOutRecPosX.Text)) And (IsNumeric(txtOutRecPosY.Text)) And (IsNumeric(txtOutRecWidth.Text)) Then

                ' IsNumeric accepts decimals, and CInt rounds them to even, so 2.5 becomes 2 and
                ' 3.5 becomes 4. A value outside the Integer range changes nothing.
                Dim updatedRectInput As Rectangle
                Dim updatedRectOutput As Rectangle
                Try
                    updatedRectInput = New Rectangle(CInt(txtInRecPosX.Text), CInt(txtInRecPosY.Text), CInt(txtInRecWidth.Text), CInt(txtInRecHeight.Text))
                    updatedRectOutput = New Rectangle(CInt(txtOutRecPosX.Text), CInt(txtOutRecPosY.Text), CInt(txtOutRecWidth.Text), CInt(txtOutRecHeight.Text))
                Catch ex As OverflowException
                    MsgBox("Values are out of range.")
                    Exit Sub
                End Try

                'UI
                tvSurfaces.SelectedNode.Text = txtSectionName.Text
                tvSurfaces.SelectedNode.Name = txtSectionName.Text

                'extra node info
                exNodeInfo.InRec = updatedRectInput
                exNodeInfo.OutRect = updatedRectOutput
                exNodeInfo.SectionName = txtSectionName.Text

                updatedRectInput = Nothing
                updatedRectOutput = Nothing
            Else
                MsgBox("Values must be numeric.")
            End If
        Else
            MsgBox("Values must be numeric.")

        End If
        exNodeInfo = Nothing
    End Sub

    Private Sub btnAddNewSection_Click(sender As Object, e As EventArgs) Handles btnAddNewSection.Click
        AddNewSection()
    End Sub

    Private Sub AddNewSection()


        ' The three checks together require a selected top-level node and a recorded surface
        ' index. The new section is then added under tvSurfaces.Nodes(iSelectedSurfaceNodeIndex).
        If (tvSurfaces.SelectedNode Is Nothing) Then
            MsgBox("Make sure you have a node selected", MsgBoxStyle.Information, "No Source Node")
            Exit Sub
        End If
        If (tvSurfaces.SelectedNode.Parent IsNot Nothing) Then
            MsgBox("Make sure you have a node selected", MsgBoxStyle.Information, "No Source Node")
            Exit Sub
        End If
        If (iSelectedSurfaceNodeIndex < 0) Then
            MsgBox("Make sure you have a node selected", MsgBoxStyle.Information, "No Source Node")
            Exit Sub
        End If


        If (IsNumeric(txtInRecPosX.Text)) And (IsNumeric(txtInRecPosY.Text)) And (IsNumeric(txtInRecWidth.Text)) And (IsNumeric(txtInRecHeight.Text)) Then
            If (IsNumeric(txtOutRecPosX.Text)) And (IsNumeric(txtOutRecPosY.Text)) And (IsNumeric(txtOutRecWidth.Text)) And (IsNumeric(txtOutRecHeight.Text)) Then

                Dim eventualNode As New TreeNode
                Dim exNodeInfoOutput As New ExtraNodeInfo
                ' An empty name becomes "NewSection", and that text is also written back into the
                ' name box. Duplicate names are not checked.
                If (txtSectionName.Text = "") Then
                    txtSectionName.Text = ("NewSection")
                End If
                eventualNode.Name = txtSectionName.Text
                eventualNode.Text = txtSectionName.Text

                Dim updatedRectInput As Rectangle
                Dim updatedRectOutput As Rectangle
                Try
                    ' Rectangles are built from the same edit boxes that AfterSelect fills, so
                    ' adding after selecting a section copies that section's values unless the
                    ' user changes them.
                    updatedRectInput = New Rectangle(CInt(txtInRecPosX.Text), CInt(txtInRecPosY.Text), CInt(txtInRecWidth.Text), CInt(txtInRecHeight.Text))
                    updatedRectOutput = New Rectangle(CInt(txtOutRecPosX.Text), CInt(txtOutRecPosY.Text), CInt(txtOutRecWidth.Text), CInt(txtOutRecHeight.Text))
                Catch ex As OverflowException
                    MsgBox("Values are out of range.")
                    Exit Sub
                End Try

                exNodeInfoOutput.InRec = updatedRectInput
                exNodeInfoOutput.OutRect = updatedRectOutput
                exNodeInfoOutput.TypeOfNode = ExtraNodeInfo.NodeType.SectionNode
                exNodeInfoOutput.SectionName = txtSectionName.Text

                eventualNode.Tag = exNodeInfoOutput

                tvSurfaces.Nodes(iSelectedSurfaceNodeIndex).Nodes.Add(eventualNode)
                tvSurfaces.ExpandAll()
            Else
                MsgBox("Values Must be Numeric!", MsgBoxStyle.Exclamation, "Invalid Format")
            End If
        Else
            MsgBox("Values Must be Numeric!", MsgBoxStyle.Exclamation, "Invalid Format")
        End If

    End Sub

    Private Sub btnCreateBackupLayout_Click(sender As Object, e As EventArgs) Handles btnCreateBackupLayout.Click
        ParseNodesInto3DDisplayLayout(True)
    End Sub

    Private Sub btnSaveFile_Click(sender As Object, e As EventArgs) Handles btnSaveFile.Click
        ParseNodesInto3DDisplayLayout()
        ' ParseNodesInto3DDisplayLayout closes and disposes the form when writing fails. This
        ' check stops the restart notice from being shown on a disposed form.
        If Me.IsDisposed Then Exit Sub
        Dim diaRestart As New diaMsgBox("Settings have been saved. Please restart LaunchPad to apply changes", "Restart Required", True, False, False, True, False, 1)
        diaRestart.ShowDialog(Me)
        If (diaRestart IsNot Nothing) Then
            diaRestart.Dispose()
        End If

        ' After the form closes, frmUI is told that closing is confirmed and that a restart is
        ' needed.
        Me.Close()
        frmUI.bConfirmFormClose = True
        frmUI.bRestartNeeded = True

    End Sub

    ''' <summary>
    ''' Converts every surface node, in tree order, into a cls3DDisplayLayout, lets FindSectionNodes
    ''' add its sections, and writes the array to either the main layout file or a dated backup.
    ''' </summary>
    Private Sub ParseNodesInto3DDisplayLayout(Optional ByVal bCreateBackUp As Boolean = False)
        Dim exNodeInfo As New frm3DSurfaces.ExtraNodeInfo
        Dim tnChild As TreeNode

        myLayouts = Nothing

        ' Only top-level nodes are walked here; section nodes are reached through
        ' FindSectionNodes.
        For Each tnChild In tvSurfaces.Nodes
            exNodeInfo = DirectCast(tnChild.Tag, frm3DSurfaces.ExtraNodeInfo)

            If (myLayouts Is Nothing) Then
                ReDim myLayouts(0)
                myLayouts(0) = New cls3DDisplayLayout
                With myLayouts(0)
                    .SurfaceName = tnChild.Name
                    .SurfaceSize = exNodeInfo.SurfaceSize
                    .bAllowBGResize = exNodeInfo.AllowBGVideoResize
                    .bShowLive = exNodeInfo.VideoCapture
                    .bStretchLive = exNodeInfo.StretchLiveVideo
                    .bDeInterlaceLive = exNodeInfo.ForceLiveDeInterlace
                    .ProgramWindowBGColor_ARGB = exNodeInfo.SurfaceBGColorARGB
                    .iScalerIndex = exNodeInfo.ScalerIndex
                    .sScalerCom = exNodeInfo.ScalerCom
                    .RenderToOutput = exNodeInfo.RenderToOutput
                End With

                FindSectionNodes(tnChild, 0)

            Else
                ' Grows the array by one slot. A length of 2 becomes 3, and the new surface goes
                ' to index 2, the index passed to FindSectionNodes.
                ReDim Preserve myLayouts(myLayouts.Length)
                myLayouts(myLayouts.Length - 1) = New cls3DDisplayLayout
                With myLayouts(myLayouts.Length - 1)
                    .SurfaceName = tnChild.Name
                    .SurfaceSize = exNodeInfo.SurfaceSize
                    .bAllowBGResize = exNodeInfo.AllowBGVideoResize
                    .bShowLive = exNodeInfo.VideoCapture
                    .bStretchLive = exNodeInfo.StretchLiveVideo
                    .bDeInterlaceLive = exNodeInfo.ForceLiveDeInterlace
                    .ProgramWindowBGColor_ARGB = exNodeInfo.SurfaceBGColorARGB
                    .iScalerIndex = exNodeInfo.ScalerIndex
                    .sScalerCom = exNodeInfo.ScalerCom
                    .RenderToOutput = exNodeInfo.RenderToOutput
                End With

                FindSectionNodes(tnChild, myLayouts.Length - 1)
            End If

        Next tnChild

        Dim sfnFN As String = ""
        If (bCreateBackUp) Then
            'Grab current date
            Dim gDate As String = ""
            gDate = Now.Year.ToString.Trim
            gDate = gDate + Now.Month.ToString("00")
            gDate = gDate + Now.Day.ToString("00")
            ' Month and day are zero-padded, and a second backup on the same day maps to the
            ' same file name.
            sfnFN = "3DLayout_" + gDate + ".dlt"
        Else
            sfnFN = "3DLayout.dlt"
        End If

        ' An empty tree leaves myLayouts as Nothing. In that case nothing is written, and any
        ' existing file with the chosen name is deleted.
        If (myLayouts IsNot Nothing) Then
            ' MediaDir is joined with no separator added, so the path is correct only when
            ' MediaDir already ends with one.
            Dim sfn As String = MediaDir.Trim + "DisplayLayouts"
            If Not (System.IO.Directory.Exists(sfn)) Then
                System.IO.Directory.CreateDirectory(sfn)
            End If
            sfn = sfn + "\" + sfnFN.Trim

            myLayoutCntnr = New cls3DLayoutContainer
            myLayoutCntnr.Layouts = myLayouts

            ' A failed write shows an error, then closes and disposes the form, which
            ' btnSaveFile_Click detects through IsDisposed.
            If Not (SerializeXmlData(sfn, myLayoutCntnr)) Then
                Dim diaCleanLayout As New diaMsgBox("Error saving Layout File", "Error", False, False, False, False, False, 1)
                diaCleanLayout.ShowDialog(Me)
                diaCleanLayout.Dispose()
                Me.Close()
                Me.Dispose()
            End If

            If (bCreateBackUp) Then
                MsgBox("Backup Layout file [" + sfnFN.Trim + "] has been created.", MsgBoxStyle.Information, "Backup Complete")
            End If
        Else
            Dim sfn As String = MediaDir.Trim + "DisplayLayouts\" + sfnFN.Trim
            If (System.IO.File.Exists(sfn)) Then
                System.IO.File.Delete(sfn)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends one clsSection for each child of cn, in tree order, to the layout at iSurfaceIndex.
    ''' That entry must already exist in myLayouts.
    ''' </summary>
    Private Sub FindSectionNodes(cn As TreeNode, iSurfaceIndex As Integer)
        Dim exNodeInfo As New frm3DSurfaces.ExtraNodeInfo
        Dim cProgChild As TreeNode
        Dim isLength As Integer

        For Each cProgChild In cn.Nodes
            exNodeInfo = DirectCast(cProgChild.Tag, frm3DSurfaces.ExtraNodeInfo)
            ' ReDim Preserve on an array that is Nothing creates one slot. Later sections grow the
            ' array by one each, so with two sections present the next goes to index 2.
            If (myLayouts(iSurfaceIndex).arSections Is Nothing) Then
                ReDim Preserve myLayouts(iSurfaceIndex).arSections(0)
                myLayouts(iSurfaceIndex).arSections(0) = New cls3DDisplayLayout.clsSection
                With myLayouts(iSurfaceIndex).arSections(0)
                    ' SectionName comes from the Tag rather than the node's Name. UpdateSection
                    ' and AddNewSection keep both equal.
                    .SectionName = exNodeInfo.SectionName
                    .rSRC = exNodeInfo.InRec
                    .rDST = exNodeInfo.OutRect
                End With
            Else

                isLength = myLayouts(iSurfaceIndex).arSections.Length

                ReDim Preserve myLayouts(iSurfaceIndex).arSections(isLength)
                myLayouts(iSurfaceIndex).arSections(isLength) = New cls3DDisplayLayout.clsSection
                With myLayouts(iSurfaceIndex).arSections(isLength)
                    .SectionName = exNodeInfo.SectionName
                    .rSRC = exNodeInfo.InRec
                    .rDST = exNodeInfo.OutRect
                End With
            End If
        Next cProgChild
    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Dim userRes As MsgBoxResult
        ' Only Yes closes and disposes the form; any tree changes not yet saved are discarded.
        userRes = MsgBox("Are you sure you want to EXIT? Unsaved work will be lost!", MsgBoxStyle.YesNo, "Exit")
        If userRes = MsgBoxResult.Yes Then
            Me.Close()
            Me.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Turning live video on shows only the stretch option. Turning it off hides both sub-options,
    ''' checks stretch and clears de-interlace.
    ''' </summary>
    Private Sub chkLiveVideo_CheckedChanged(sender As Object, e As EventArgs) Handles chkLiveVideo.CheckedChanged
        If (chkLiveVideo.Checked = True) Then
            chkLiveVideoStretch.Visible = True
        Else
            chkLiveVideoStretch.Checked = True
            chkLiveVideoStretch.Visible = False
            chkLiveVideoDeInterlace.Checked = False
            chkLiveVideoDeInterlace.Visible = False
        End If
    End Sub

    Private Sub frm3DSurfaces_Scroll(sender As Object, e As ScrollEventArgs) Handles MyBase.Scroll

    End Sub

    Private Sub frm3DSurfaces_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

    End Sub
End Class
