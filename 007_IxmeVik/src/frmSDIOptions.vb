''' <summary>
''' Edits the SDI output settings kept in the shared global settings object and persists them
''' through SaveGlobSDISettings. When the form is shown, it copies the stored flags into the
''' checkboxes, fills both capability dropdowns from the global capability list and preselects each
''' stored capability ID. Save maps each dropdown's SelectedIndex straight back into that same list,
''' so dropdown positions must keep the list's order. Save then persists the settings and flags the
''' main form for a restart. Each Clear button resets and persists one output on its own, without
''' going through Save.
''' </summary>
Public Class frmSDIOptions

#Region "MENU OPTIONS"


#End Region

    ''' <summary>
    ''' Everything here depends on the card-installed flag and on whether the global capability list
    ''' exists. Without a card, the first dropdown is hidden and emptied. With a card but no list,
    ''' the first output's key/fill checkbox is hidden instead.
    ''' </summary>
    Private Sub frmSDIOptions_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown

        LOG.AddMSG("Settings show capture card installed = " & glob_BlackmagicSetings.IsCaptureCardInstalled.ToString, False)

        If glob_BlackmagicSetings.IsCaptureCardInstalled Then
            If globCaptureCardCapabilities IsNot Nothing Then
                chkKeyFill1.Checked = glob_BlackmagicSetings.LaunchPad3_SDI1_KeyAndFill
                chkEnableSDIInput1.Checked = glob_BlackmagicSetings.LaunchPad3_SDI1_LiveEnabled

                chkKeyFill2.Checked = glob_BlackmagicSetings.LaunchPad3_SDI2_KeyAndFill
                chkEnableSDIInput2.Checked = glob_BlackmagicSetings.LaunchPad3_SDI2_LiveEnabled


                ' The switcher checkbox is shown only when the mode is supported. When it is
                ' unsupported, the checkbox is also forced unchecked.
                If glob_BlackmagicSetings.IsSwitcherModeSupported Then
                    chkEnableSwitcherMode.Visible = True
                    chkEnableSwitcherMode.Checked = glob_BlackmagicSetings.EnableSwitcherMode
                Else
                    chkEnableSwitcherMode.Visible = False
                    chkEnableSwitcherMode.Checked = False
                End If


                ' The dropdowns must be filled before the preselection loops below, because those
                ' loops search the items this call adds.
                PopulateCaptureCapabilities()
                If glob_BlackmagicSetings.LaunchPad3_SDI1_CapabiltityID >= 0 Then
                    Dim cntr As Integer = 0
                    For Each itm In cbox_captureCapabilities1.Items
                        ' The search looks for the bracketed ID prefix, so a stored ID of 3
                        ' matches an item starting "[3]" but not one starting "[13]".
                        If itm.ToString.ToUpper.Contains("[" & glob_BlackmagicSetings.LaunchPad3_SDI1_CapabiltityID.ToString.Trim & "]") Then
                            Exit For
                        End If
                        cntr += 1
                    Next

                    ' When nothing matches, cntr ends equal to Items.Count and the selection is
                    ' left as it was. With 4 items and a match at the third, cntr is 2, 4 >= 3
                    ' holds, and index 2 is selected.
                    If cbox_captureCapabilities1.Items.Count >= cntr + 1 Then
                        cbox_captureCapabilities1.SelectedIndex = cntr
                    End If
                    cntr = Nothing
                Else
                    'error logging
                    LOG.AddMSG("Error setting SDI Capability ID dropdown box with CapID " & glob_BlackmagicSetings.LaunchPad3_SDI1_CapabiltityID.ToString, False)
                End If

                ' Follows the same search-and-select steps as output 1, applied to the second
                ' dropdown and the SDI2 ID.
                If glob_BlackmagicSetings.LaunchPad3_SDI2_CapabiltityID >= 0 Then
                    Dim cntr2 As Integer = 0
                    For Each itm2 In cbox_captureCapabilities2.Items
                        If itm2.ToString.ToUpper.Contains("[" & glob_BlackmagicSetings.LaunchPad3_SDI2_CapabiltityID.ToString.Trim & "]") Then
                            Exit For
                        End If
                        cntr2 += 1
                    Next

                    If cbox_captureCapabilities2.Items.Count >= cntr2 + 1 Then
                        cbox_captureCapabilities2.SelectedIndex = cntr2
                    End If
                    cntr2 = Nothing
                Else
                    'error logging
                    LOG.AddMSG("Error setting SDI Capability ID dropdown box with CapID " & glob_BlackmagicSetings.LaunchPad3_SDI2_CapabiltityID.ToString, False)
                End If
            Else
                chkKeyFill1.Visible = False
                cbox_captureCapabilities1.Items.Clear()
                cbox_captureCapabilities1.SelectedIndex = -1

            End If


        Else
            lblSDIOutParamDesc1.Visible = False
            cbox_captureCapabilities1.Visible = False
            cbox_captureCapabilities1.Items.Clear()
            cbox_captureCapabilities1.SelectedIndex = -1

        End If

    End Sub

    ''' <summary>
    ''' Each item is added to both dropdowns in the list's own order. That order keeps item index i
    ''' pointing at globCaptureCardCapabilities(i), which btnSave_Click relies on.
    ''' </summary>
    Private Sub PopulateCaptureCapabilities()

        Dim desc As String
        For Each capItem As clsDecklinkCapabilities In globCaptureCardCapabilities
            ' For example, CapID 3, CapDesc "1080i50" and a size of 1920x1080 give "[3] 1080i50
            ' (1920x1080)". The "[ID]" prefix is what the preselection search matches against.
            desc = "[" & capItem.CapID.ToString & "] " & capItem.CapDesc &
                    " (" & capItem.CapWidth.ToString & "x" & capItem.CapHeight.ToString & ")"
            cbox_captureCapabilities1.Items.Add(desc)
            cbox_captureCapabilities2.Items.Add(desc)
            desc = Nothing
        Next
        cbox_captureCapabilities1.Refresh()
        cbox_captureCapabilities2.Refresh()

    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click

        ' An output with no selection keeps its stored capability ID and key/fill flag unchanged.
        ' The key/fill checkbox is read only when a capability is selected.
        If cbox_captureCapabilities1.SelectedIndex > -1 Then
            glob_BlackmagicSetings.LaunchPad3_SDI1_CapabiltityID = globCaptureCardCapabilities(cbox_captureCapabilities1.SelectedIndex).CapID
            glob_BlackmagicSetings.LaunchPad3_SDI1_KeyAndFill = chkKeyFill1.Checked
        End If

        If cbox_captureCapabilities2.SelectedIndex > -1 Then
            glob_BlackmagicSetings.LaunchPad3_SDI2_CapabiltityID = globCaptureCardCapabilities(cbox_captureCapabilities2.SelectedIndex).CapID
            glob_BlackmagicSetings.LaunchPad3_SDI2_KeyAndFill = chkKeyFill2.Checked
        End If

        ' The notice appears on every save while a card is installed and switcher mode is
        ' unsupported. It does not depend on the state of any checkbox.
        If glob_BlackmagicSetings.IsCaptureCardInstalled And Not glob_BlackmagicSetings.IsSwitcherModeSupported Then
            Dim dlg1 As New diaMsgBox("Note: If you choose to enable the Key output for SDI #2, you will not be able to use any live input", "SDI V1 Notice", True, False, False, True, False, 1.0)
            dlg1.ShowDialog(Me)
            dlg1.Close()
            dlg1.Dispose()
        End If

        If glob_BlackmagicSetings.IsSwitcherModeSupported Then
            glob_BlackmagicSetings.EnableSwitcherMode = chkEnableSwitcherMode.Checked
        End If

        ' Nothing in the global object is persisted until this call.
        SaveGlobSDISettings()

        Dim dlg As New diaMsgBox("Settings have been saved. Please restart LaunchPad to apply changes", "Restart Required", True, False, False, True, False, 1.0)
        dlg.ShowDialog(Me)
        If dlg IsNot Nothing Then dlg.Dispose()

        Me.Close()

        ' These main-form flags are set after this form has been told to close. They mark that a
        ' restart is needed and switch off close confirmation.
        frmUI.bConfirmFormClose = False
        frmUI.bRestartNeeded = True

    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub


    Private Sub chkStretchSDI_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkStretchSDI.CheckedChanged
        Dim st1 As Boolean = chkStretchSDI.Checked
    End Sub

    Private Sub chkDualChannel_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkDualChannel.CheckedChanged

    End Sub

    ''' <summary>
    ''' This uses Click rather than CheckedChanged, so the warning appears only when the user ticks
    ''' the box, not when code sets it.
    ''' </summary>
    Private Sub chkDualChannel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles chkDualChannel.Click
        If chkDualChannel.Checked Then
            Dim dlg As New diaMsgBox("Please Note: " & vbNewLine & "Using dual channel SDI key&fill mode will DISABLE Live Input for all channels", "Notice", True, False, False, True, False, 1.0)
            dlg.ShowDialog(Me)
            dlg.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Clearing takes effect immediately. It writes -1 as the capability ID and persists the
    ''' settings without waiting for Save.
    ''' </summary>
    Private Sub btnClearSDICapID1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClearSDICapID1.Click
        Dim result1 As MsgBoxResult

        result1 = MsgBox("Remove SDI Output #1?", MsgBoxStyle.YesNo, "Are you sure?")

        ' With a YesNo box, the Yes answer is the one that confirms the removal.
        If result1 = MsgBoxResult.Ok Or result1 = MsgBoxResult.Yes Then
            ' Setting the index to -1 also fires the SelectedIndexChanged handler below, which
            ' disables the second options group. The dropdown itself is disabled until the form is
            ' reopened.
            cbox_captureCapabilities1.SelectedIndex = -1
            cbox_captureCapabilities1.Enabled = False
            chkKeyFill1.Checked = False
            ' -1 is below the >= 0 test in the Shown handler, so on the next open no preselection
            ' is attempted and an error line is logged.
            glob_BlackmagicSetings.LaunchPad3_SDI1_CapabiltityID = -1
            glob_BlackmagicSetings.LaunchPad3_SDI1_KeyAndFill = False
            SaveGlobSDISettings()
            Dim dlg As New diaMsgBox("Settings have been saved. Please restart LaunchPad to apply changes", "Restart Required", True, False, False, True, False, 1.0)
            dlg.ShowDialog(Me)
            If dlg IsNot Nothing Then dlg.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Mirrors the output 1 clear but acts on the SDI2 dropdown, checkbox and stored values.
    ''' </summary>
    Private Sub btnClearSDICapID2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClearSDICapID2.Click
        Dim result1 As MsgBoxResult

        result1 = MsgBox("Remove SDI Output #2?", MsgBoxStyle.YesNo, "Are you sure?")

        If result1 = MsgBoxResult.Ok Or result1 = MsgBoxResult.Yes Then
            cbox_captureCapabilities2.SelectedIndex = -1
            cbox_captureCapabilities2.Enabled = False
            chkKeyFill2.Checked = False
            glob_BlackmagicSetings.LaunchPad3_SDI2_CapabiltityID = -1
            glob_BlackmagicSetings.LaunchPad3_SDI2_KeyAndFill = False
            SaveGlobSDISettings()
            Dim dlg As New diaMsgBox("Settings have been saved. Please restart LaunchPad to apply changes", "Restart Required", True, False, False, True, False, 1.0)
            dlg.ShowDialog(Me)
            If dlg IsNot Nothing Then dlg.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' The second output's option group is enabled only while the first dropdown has a selection.
    ''' </summary>
    Private Sub cbox_captureCapabilities1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbox_captureCapabilities1.SelectedIndexChanged
        If cbox_captureCapabilities1.SelectedIndex >= 0 Then
            gboxSDIOptions2.Enabled = True
        Else
            gboxSDIOptions2.Enabled = False
        End If

    End Sub
End Class
