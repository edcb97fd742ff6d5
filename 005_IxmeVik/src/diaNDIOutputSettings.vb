''' <summary>
''' A settings dialog lets the user pick an NDI output format for up to four outputs, loading the
''' choices from the shared glob_OutputSettings object and writing them back to disk. On load, the
''' four drop-downs are filled from SupportedNDIFormats, the group boxes are shown according to the
''' LaunchPad model, and the current format indices are selected. On OK, the selected list positions
''' are copied into glob_OutputSettings, serialized as XML, and frmUI is flagged for a restart. The
''' remove buttons clear a drop-down so that saving turns that output off.
''' </summary>
Public Class diaNDIOutputSettings

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click

        ' Saving into glob_OutputSettings must come first, because WriteSettingsFile serializes
        ' that object as it stands at that moment.
        SaveOutputs()
        WriteSettingsFile()

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        frmUI.bRestartNeeded = True
        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs)

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub


    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

    End Sub
    Private Sub diaNDIOutputSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Filling the lists must come before SynchWithCurrentSettings, since a SelectedIndex can
        ' only point at an item already added.
        PopulateCaptureCapabilities()
        SynchWithCurrentSettings()

    End Sub


    Private Sub PopulateCaptureCapabilities()

        If Not glob_OutputSettings Is Nothing Then
            ' Every box gets the same list in the same order, so a list position doubles as the
            ' format index stored in NDI_n_CurrentFormat.
            For Each Format As clsOutputs.NDI_Formats In glob_OutputSettings.SupportedNDIFormats
                cbx_NDI_1_CapID.Items.Add(Format.Description)
                cbx_NDI_2_CapID.Items.Add(Format.Description)
                cbx_NDI_3_CapID.Items.Add(Format.Description)
                cbx_NDI_4_CapID.Items.Add(Format.Description)
            Next

            ' CG and MINI show only the first output, while PRO_3G and PRO_4k show all four; any
            ' other model keeps the visibility set in the designer. Hidden boxes are still filled
            ' and still saved.
            If glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.CG Then
                gbx_NDI_1.Visible = True
                gbx_NDI_2.Visible = False
                gbx_NDI_3.Visible = False
                gbx_NDI_4.Visible = False
            ElseIf glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.MINI Then
                gbx_NDI_1.Visible = True
                gbx_NDI_2.Visible = False
                gbx_NDI_3.Visible = False
                gbx_NDI_4.Visible = False
            ElseIf glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.PRO_3G Or glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.PRO_4k Then
                gbx_NDI_1.Visible = True
                gbx_NDI_2.Visible = True
                gbx_NDI_3.Visible = True
                gbx_NDI_4.Visible = True
            End If
        End If
    End Sub

    Private Sub SynchWithCurrentSettings()

        If Not glob_OutputSettings Is Nothing Then


            ' A stored -1 leaves the box with no selection, matching a disabled output.
            cbx_NDI_1_CapID.SelectedIndex = glob_OutputSettings.NDI_1_CurrentFormat
            cbx_NDI_2_CapID.SelectedIndex = glob_OutputSettings.NDI_2_CurrentFormat
            cbx_NDI_3_CapID.SelectedIndex = glob_OutputSettings.NDI_3_CurrentFormat
            cbx_NDI_4_CapID.SelectedIndex = glob_OutputSettings.NDI_4_CurrentFormat

        End If


    End Sub

    Private Sub SaveOutputs()

        ' A selection stores its position and enables the output, while no selection stores -1 and
        ' disables it. For example, picking the third format in box 2 gives NDI_2_CurrentFormat =
        ' 2 and NDI_2_Enabled = True.
        If cbx_NDI_1_CapID.SelectedIndex > -1 Then
            glob_OutputSettings.NDI_1_CurrentFormat = cbx_NDI_1_CapID.SelectedIndex
            glob_OutputSettings.NDI_1_Enabled = True
        Else
            glob_OutputSettings.NDI_1_CurrentFormat = -1
            glob_OutputSettings.NDI_1_Enabled = False
        End If
        If cbx_NDI_2_CapID.SelectedIndex > -1 Then
            glob_OutputSettings.NDI_2_CurrentFormat = cbx_NDI_2_CapID.SelectedIndex
            glob_OutputSettings.NDI_2_Enabled = True
        Else
            glob_OutputSettings.NDI_2_CurrentFormat = -1
            glob_OutputSettings.NDI_2_Enabled = False
        End If
        If cbx_NDI_3_CapID.SelectedIndex > -1 Then
            glob_OutputSettings.NDI_3_CurrentFormat = cbx_NDI_3_CapID.SelectedIndex
            glob_OutputSettings.NDI_3_Enabled = True
        Else
            glob_OutputSettings.NDI_3_CurrentFormat = -1
            glob_OutputSettings.NDI_3_Enabled = False
        End If
        If cbx_NDI_4_CapID.SelectedIndex > -1 Then
            glob_OutputSettings.NDI_4_CurrentFormat = cbx_NDI_4_CapID.SelectedIndex
            glob_OutputSettings.NDI_4_Enabled = True
        Else
            glob_OutputSettings.NDI_4_CurrentFormat = -1
            glob_OutputSettings.NDI_4_Enabled = False
        End If

    End Sub

    Private Sub WriteSettingsFile()

        ' The path is built under ClipDirectory whether or not it ends with a backslash: both
        ' "C:\Clips" and "C:\Clips\" give "C:\Clips\DisplayLayouts\OutputSettings.set". The folder
        ' is created if it does not exist.
        Dim sFilePath As String = glob_ProgramSettings.ClipDirectory
        If sFilePath.EndsWith("\") Then
            sFilePath &= "DisplayLayouts"
        Else
            sFilePath &= "\DisplayLayouts"
        End If

        If Not System.IO.Directory.Exists(sFilePath) Then System.IO.Directory.CreateDirectory(sFilePath)

        sFilePath &= "\OutputSettings.set"

        modGlobals.SerializeXmlData(sFilePath, glob_OutputSettings)

    End Sub

    Private Sub btnRemoveNDI_A_Click(sender As Object, e As EventArgs) Handles btnRemoveNDI_4.Click, btnRemoveNDI_3.Click, btnRemoveNDI_2.Click, btnRemoveNDI_1.Click

        ' One handler serves all four remove buttons and picks the drop-down to clear by the
        ' sender's control name.
        Dim b As System.Windows.Forms.Button = CType(sender, System.Windows.Forms.Button)

        Select Case b.Name
            Case "btnRemoveNDI_1"
                cbx_NDI_1_CapID.SelectedIndex = -1
                ' Index -1 is what SaveOutputs reads as disabled; the text only shows a
                ' placeholder in the box.
                cbx_NDI_1_CapID.Text = "Not Set"
            Case "btnRemoveNDI_2"
                cbx_NDI_2_CapID.SelectedIndex = -1
                cbx_NDI_2_CapID.Text = "Not Set"
            Case "btnRemoveNDI_3"
                cbx_NDI_3_CapID.SelectedIndex = -1
                cbx_NDI_3_CapID.Text = "Not Set"
            Case "btnRemoveNDI_4"
                cbx_NDI_4_CapID.SelectedIndex = -1
                cbx_NDI_4_CapID.Text = "Not Set"
        End Select

    End Sub

End Class
