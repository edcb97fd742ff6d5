''' <summary>
''' Dialog for choosing, for each of four SDI outputs held in glob_OutputSettings, a mode (None,
''' In-Line, Internal Key, External Key) and a capture capability from globCaptureCardCapabilities.
''' On Load it runs four steps in a fixed order: it fills the four CapID combos and banners, checks
''' the radio buttons from the stored modes, enables each combo and selects the stored CapID, then
''' hides or forces options based on substrings of the device names. The radio and combo change
''' handlers write straight into glob_OutputSettings and then resync the combos. So programmatic
''' Checked and SelectedIndex changes, including those made during Load, can also change the shared
''' settings. OK reads the whole UI back into the settings, saves them to file and sets
''' frmUI.bRestartNeeded, while Cancel only closes, leaving in memory any changes the handlers
''' already made.
''' </summary>
Public Class diaSDIOutputSettings

    ' strings that represent the CapID combobox
    Dim lstCapIDDescriptions As New List(Of String)

    ''' <summary>
    ''' Has no Handles clause, so Handles does not route OK clicks here; OK_Button_Click_1 is the
    ''' method bound to OK_Button.Click, and it also saves.
    ''' </summary>
    Private Sub OK_Button_Click(sender As Object, e As EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Like the OK variant above, this has no Handles clause; Cancel_Button_Click_1 is the method
    ''' bound to Cancel_Button.Click.
    ''' </summary>
    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fills all four CapID combos and lstCapIDDescriptions in one loop over
    ''' globCaptureCardCapabilities. So item n in every combo, entry n in the list and element n of
    ''' the array describe the same capability. SaveOutputs, FindCapIDInList and
    ''' getCapIDFromCaptureCardCapabilities all rely on that shared index.
    ''' </summary>
    Private Sub PopulateCaptureCapabilities()
        ' With no capability data the method returns before touching the combos, banners or
        ' placeholder text, so the combos stay empty and FindCapIDInList later finds nothing.
        If globCaptureCardCapabilities Is Nothing Then Exit Sub

        ' Clear current items in the combos
        cbx_SDI_1_CapID.Items.Clear()
        cbx_SDI_2_CapID.Items.Clear()
        cbx_SDI_3_CapID.Items.Clear()
        cbx_SDI_4_CapID.Items.Clear()

        For Each capability In globCaptureCardCapabilities
            ' Caption format is "[CapID] CapDesc (WidthxHeight)", e.g. "[3] Desc (1920x1080)".
            ' FindCapIDInList searches for the bracketed ID, so changing this format means
            ' changing that search.
            Dim captionStr As String = "[" & capability.CapID.ToString & "] " & capability.CapDesc & _
                " (" & capability.CapWidth.ToString & "x" & capability.CapHeight.ToString & ")"
            ' save the cap ID number to a list for reference (since we will add cap device info to the box
            lstCapIDDescriptions.Add(captionStr)
            ' populate the combobox with the device caption
            cbx_SDI_1_CapID.Items.Add(captionStr)
            cbx_SDI_2_CapID.Items.Add(captionStr)
            cbx_SDI_3_CapID.Items.Add(captionStr)
            cbx_SDI_4_CapID.Items.Add(captionStr)
        Next

        ' set the groupbox banners
        gbx_SDI_1.Text = "SDI 1 Settings In: [" & glob_OutputSettings.SDI_1.Input_DeviceName & "] Out: [" & glob_OutputSettings.SDI_1.Output_DeviceName & "]"
        ' Like the SDI 1 banner above, each banner shows the slot's input and output device names;
        ' the same names drive FilterOptionsBasedOnProduct.
        gbx_SDI_2.Text = "SDI 2 Settings In: [" & glob_OutputSettings.SDI_2.Input_DeviceName & "] Out: [" & glob_OutputSettings.SDI_2.Output_DeviceName & "]"
        gbx_SDI_3.Text = "SDI 3 Settings In: [" & glob_OutputSettings.SDI_3.Input_DeviceName & "] Out: [" & glob_OutputSettings.SDI_3.Output_DeviceName & "]"
        gbx_SDI_4.Text = "SDI 4 Settings In: [" & glob_OutputSettings.SDI_4.Input_DeviceName & "] Out: [" & glob_OutputSettings.SDI_4.Output_DeviceName & "]"

        ' Clearing the selection and writing "Not Set" gives a placeholder until
        ' SetCapIDComboboxSynchWithCurrentCapID, which Load calls next, selects the stored CapID.
        cbx_SDI_1_CapID.SelectedIndex = -1
        cbx_SDI_1_CapID.Text = "Not Set"
        cbx_SDI_2_CapID.SelectedIndex = -1
        cbx_SDI_2_CapID.Text = "Not Set"
        cbx_SDI_3_CapID.SelectedIndex = -1
        cbx_SDI_3_CapID.Text = "Not Set"
        cbx_SDI_4_CapID.SelectedIndex = -1
        cbx_SDI_4_CapID.Text = "Not Set"

        cbx_SDI_1_CapID.Refresh()
        cbx_SDI_2_CapID.Refresh()
        cbx_SDI_3_CapID.Refresh()
        cbx_SDI_4_CapID.Refresh()
    End Sub

    ''' <summary>
    ''' Maps each stored Current_MODE onto its radio button; any value other than Inline,
    ''' Keying_External or Keying_Internal falls to None. Checking a button raises SDI_CheckChange,
    ''' which writes the same mode back into glob_OutputSettings and resyncs the combos.
    ''' </summary>
    Private Sub SetRadioButtonsBasedOnCurrentSDIMode()
        ' Without settings every slot shows None with no capture selection; SDI_CheckChange
        ' returns early in this case, so nothing is written.
        If glob_OutputSettings Is Nothing Then
            ' No SDI mode, default to none amongst all
            rBtn_SDI1_None.Checked = True
            cbx_SDI_1_CapID.SelectedIndex = -1
            rBtn_SDI2_None.Checked = True
            cbx_SDI_2_CapID.SelectedIndex = -1
            rBtn_SDI3_None.Checked = True
            cbx_SDI_3_CapID.SelectedIndex = -1
            rBtn_SDI4_None.Checked = True
            cbx_SDI_4_CapID.SelectedIndex = -1
            Exit Sub
        End If

        Select Case glob_OutputSettings.SDI_1.Current_MODE
            Case clsOutputs.SDIOutput.SDI_Modes.Inline : rBtn_SDI1_InLine.Checked = True
            Case clsOutputs.SDIOutput.SDI_Modes.Keying_External : rBtn_SDI1_ExternalKey.Checked = True
            Case clsOutputs.SDIOutput.SDI_Modes.Keying_Internal : rBtn_SDI1_InternalKey.Checked = True
            Case Else
                rBtn_SDI1_None.Checked = True
        End Select

        Select Case glob_OutputSettings.SDI_2.Current_MODE
            Case clsOutputs.SDIOutput.SDI_Modes.Inline : rBtn_SDI2_InLine.Checked = True
            Case clsOutputs.SDIOutput.SDI_Modes.Keying_External : rBtn_SDI2_ExternalKey.Checked = True
            Case clsOutputs.SDIOutput.SDI_Modes.Keying_Internal : rBtn_SDI2_InternalKey.Checked = True
            Case Else
                rBtn_SDI2_None.Checked = True
        End Select

        Select Case glob_OutputSettings.SDI_3.Current_MODE
            Case clsOutputs.SDIOutput.SDI_Modes.Inline : rBtn_SDI3_InLine.Checked = True
            Case clsOutputs.SDIOutput.SDI_Modes.Keying_External : rBtn_SDI3_ExternalKey.Checked = True
            Case clsOutputs.SDIOutput.SDI_Modes.Keying_Internal : rBtn_SDI3_InternalKey.Checked = True
            Case Else
                rBtn_SDI3_None.Checked = True
        End Select

        Select Case glob_OutputSettings.SDI_4.Current_MODE
            Case clsOutputs.SDIOutput.SDI_Modes.Inline : rBtn_SDI4_InLine.Checked = True
            ' SDI 4 uses rBtn_SDI4_ExternalKeyer rather than the ExternalKey spelling of the other
            ' three slots; the name-based Select Case blocks below must match it.
            Case clsOutputs.SDIOutput.SDI_Modes.Keying_External : rBtn_SDI4_ExternalKeyer.Checked = True
            Case clsOutputs.SDIOutput.SDI_Modes.Keying_Internal : rBtn_SDI4_InternalKey.Checked = True
            Case Else
                rBtn_SDI4_None.Checked = True
        End Select
    End Sub

    ''' <summary>
    ''' For each slot whose mode is not None, enables the combo and selects the item whose caption
    ''' holds the stored CapID, or clears the selection when none matches. A slot set to None gets a
    ''' disabled combo that keeps whatever selection it had. Runs from Load and after every radio or
    ''' combo change.
    ''' </summary>
    Private Sub SetCapIDComboboxSynchWithCurrentCapID()
        If glob_OutputSettings Is Nothing Then Exit Sub

        ' One index variable serves all four slots; FindCapIDInList overwrites it on each call
        ' with either the match position or -1.
        Dim selIDX As Integer = 0

        If glob_OutputSettings.SDI_1.Current_MODE <> clsOutputs.SDIOutput.SDI_Modes.None Then
            ' Assigning SelectedIndex below raises CapIDComboboxSelectedChange when the index
            ' changes, which writes the CapID back and calls this method again.
            cbx_SDI_1_CapID.Enabled = True
            ' find the CapID ID# in the list
            If FindCapIDInList(glob_OutputSettings.SDI_1.CapID, selIDX) = True Then
                ' match it in the combo
                cbx_SDI_1_CapID.SelectedIndex = selIDX
            Else
                ' A CapID of -1, or one not among the loaded capabilities, leaves the combo with
                ' no selection.
                cbx_SDI_1_CapID.SelectedIndex = -1
            End If
        Else
            cbx_SDI_1_CapID.Enabled = False
        End If

        If glob_OutputSettings.SDI_2.Current_MODE <> clsOutputs.SDIOutput.SDI_Modes.None Then
            cbx_SDI_2_CapID.Enabled = True
            ' find the CapID ID# in the list
            If FindCapIDInList(glob_OutputSettings.SDI_2.CapID, selIDX) = True Then
                ' match it in the combo
                cbx_SDI_2_CapID.SelectedIndex = selIDX
            Else
                cbx_SDI_2_CapID.SelectedIndex = -1
            End If
        Else
            cbx_SDI_2_CapID.Enabled = False
        End If

        If glob_OutputSettings.SDI_3.Current_MODE <> clsOutputs.SDIOutput.SDI_Modes.None Then
            cbx_SDI_3_CapID.Enabled = True
            ' find the CapID ID# in the list
            If FindCapIDInList(glob_OutputSettings.SDI_3.CapID, selIDX) = True Then
                ' match it in the combo
                cbx_SDI_3_CapID.SelectedIndex = selIDX
            Else
                cbx_SDI_3_CapID.SelectedIndex = -1
            End If
        Else
            cbx_SDI_3_CapID.Enabled = False
        End If

        If glob_OutputSettings.SDI_4.Current_MODE <> clsOutputs.SDIOutput.SDI_Modes.None Then
            cbx_SDI_4_CapID.Enabled = True
            ' find the CapID ID# in the list
            If FindCapIDInList(glob_OutputSettings.SDI_4.CapID, selIDX) = True Then
                ' match it in the combo
                cbx_SDI_4_CapID.SelectedIndex = selIDX
            Else
                cbx_SDI_4_CapID.SelectedIndex = -1
            End If
        Else
            cbx_SDI_4_CapID.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Chooses restrictions from the eight device names by case-insensitive substring: any name
    ''' containing "sdi" runs GEN1_Decklink_Filter, and any containing "8k" runs
    ''' GEN3_Decklink_Filter. Both can run, GEN1 first, so where they touch the same controls the
    ''' GEN3 settings are the ones left.
    ''' </summary>
    Private Sub FilterOptionsBasedOnProduct()

        ' VB's Or does not short-circuit, so all eight names are trimmed and lowercased each time,
        ' and each must be non-Nothing for .Trim to succeed.
        If (glob_OutputSettings.SDI_1.Output_DeviceName.Trim.ToLower.Contains("sdi") Or
            glob_OutputSettings.SDI_2.Output_DeviceName.Trim.ToLower.Contains("sdi") Or
            glob_OutputSettings.SDI_3.Output_DeviceName.Trim.ToLower.Contains("sdi") Or
            glob_OutputSettings.SDI_4.Output_DeviceName.Trim.ToLower.Contains("sdi") Or
            glob_OutputSettings.SDI_1.Input_DeviceName.Trim.ToLower.Contains("sdi") Or
            glob_OutputSettings.SDI_2.Input_DeviceName.Trim.ToLower.Contains("sdi") Or
            glob_OutputSettings.SDI_3.Input_DeviceName.Trim.ToLower.Contains("sdi") Or
            glob_OutputSettings.SDI_4.Input_DeviceName.Trim.ToLower.Contains("sdi")) Then
            GEN1_Decklink_Filter()
        End If

        ' Example: an output name "X 8K" lowercases to "x 8k" and matches here; a name holding
        ' both "SDI" and "8K" runs both filters.
        If (glob_OutputSettings.SDI_1.Output_DeviceName.Trim.ToLower.Contains("8k") Or
                    glob_OutputSettings.SDI_2.Output_DeviceName.Trim.ToLower.Contains("8k") Or
                    glob_OutputSettings.SDI_3.Output_DeviceName.Trim.ToLower.Contains("8k") Or
                    glob_OutputSettings.SDI_4.Output_DeviceName.Trim.ToLower.Contains("8k") Or
                    glob_OutputSettings.SDI_1.Input_DeviceName.Trim.ToLower.Contains("8k") Or
                    glob_OutputSettings.SDI_2.Input_DeviceName.Trim.ToLower.Contains("8k") Or
                    glob_OutputSettings.SDI_3.Input_DeviceName.Trim.ToLower.Contains("8k") Or
                    glob_OutputSettings.SDI_4.Input_DeviceName.Trim.ToLower.Contains("8k")) Then
            GEN3_Decklink_Filter()
        End If

    End Sub

    ''' <summary>
    ''' Locks SDI 1 and SDI 3 to None, with their group boxes disabled and combos hidden. It removes
    ''' In-Line from SDI 2 and SDI 4, moving either slot that was In-Line to Internal Key, then
    ''' shows the matching card picture. Each Checked change here passes through SDI_CheckChange, so
    ''' the modes in glob_OutputSettings change too.
    ''' </summary>
    Private Sub GEN3_Decklink_Filter()

        'GENERATION 3

        ' Set SDI-1 to CANNOT be used at all, since Key 1 is for SDI_2

        gbx_SDI_1.Enabled = False
        cbx_SDI_1_CapID.SelectedIndex = -1
        cbx_SDI_1_CapID.Visible = False
        rBtn_SDI1_None.Checked = True

        ' no Capture - set to none

        gbx_SDI_3.Enabled = False
        cbx_SDI_3_CapID.SelectedIndex = -1
        cbx_SDI_3_CapID.Visible = False
        rBtn_SDI3_None.Checked = True

        ' If GEN1 ran first, it set SDI 2 to In-Line and hid its Internal Key button, so this
        ' leaves SDI 2 checked on that hidden button; SDI 4 follows the same path below.
        If rBtn_SDI2_InLine.Checked = True Then
            rBtn_SDI2_InternalKey.Checked = True
        End If
        rBtn_SDI2_InLine.Enabled = False
        rBtn_SDI2_InLine.Visible = False

        'Similar to SDI_2 Settings

        If rBtn_SDI4_InLine.Checked = True Then
            rBtn_SDI4_InternalKey.Checked = True
        End If
        rBtn_SDI4_InLine.Enabled = False
        rBtn_SDI4_InLine.Visible = False

        pbxDecklinkImage.Image = My.Resources.Decklink_8K
        Exit Sub
    End Sub

    ''' <summary>
    ''' Forces SDI 2 and SDI 4 to In-Line, with their group boxes disabled and combos hidden. It
    ''' hides Internal Key on all four slots and moves any slot that had it to None. As in the GEN3
    ''' filter, each Checked change also updates glob_OutputSettings through SDI_CheckChange.
    ''' </summary>
    Private Sub GEN1_Decklink_Filter()
        'GENERATION 1
        ' IF Decklink is present - Set all SDI settings to In-Line and reduce options to INLINE and NONE

        gbx_SDI_2.Enabled = False
        ' The cleared selection may not last. If SDI 2 was not already In-Line, checking In-Line
        ' next raises SDI_CheckChange, and its resync re-selects the stored CapID in this now
        ' hidden combo.
        cbx_SDI_2_CapID.SelectedIndex = -1
        cbx_SDI_2_CapID.Visible = False
        ' NO External Keyer for GEn1 Decklink
        rBtn_SDI2_InLine.Checked = True

        gbx_SDI_4.Enabled = False
        cbx_SDI_4_CapID.SelectedIndex = -1
        cbx_SDI_4_CapID.Visible = False
        ' NO External Keyer for GEn1 Decklink
        rBtn_SDI4_InLine.Checked = True

        'Removed INTERNAL Keyer -- No longer be available for GEN 1
        rBtn_SDI1_InternalKey.Enabled = False
        rBtn_SDI1_InternalKey.Visible = False
        ' Checking None also unchecks the hidden Internal Key button and, through SDI_CheckChange,
        ' stores None for the slot.
        If rBtn_SDI1_InternalKey.Checked = True Then
            rBtn_SDI1_None.Checked = True
        End If

        rBtn_SDI2_InternalKey.Enabled = False
        rBtn_SDI2_InternalKey.Visible = False
        If rBtn_SDI2_InternalKey.Checked = True Then
            rBtn_SDI2_None.Checked = True
        End If

        rBtn_SDI3_InternalKey.Enabled = False
        rBtn_SDI3_InternalKey.Visible = False
        If rBtn_SDI3_InternalKey.Checked = True Then
            rBtn_SDI3_None.Checked = True
        End If

        rBtn_SDI4_InternalKey.Enabled = False
        rBtn_SDI4_InternalKey.Visible = False
        If rBtn_SDI4_InternalKey.Checked = True Then
            rBtn_SDI4_None.Checked = True
        End If

    End Sub

    ''' <summary>
    ''' Returns True and sets IDX to the position of the first entry in lstCapIDDescriptions
    ''' containing "[iCapID]"; otherwise it returns False with IDX = -1. The brackets stop ID 1 from
    ''' matching "[12]", and a negative ID such as -1 skips the search. Example: entries "[0] ..."
    ''' and "[3] ..." with iCapID 3 give True and IDX 1.
    ''' </summary>
    Private Function FindCapIDInList(ByVal iCapID As Integer, ByRef IDX As Integer) As Boolean
        FindCapIDInList = False
        Dim I As Integer = 0
        If iCapID >= 0 Then
            For Each itm In lstCapIDDescriptions
                If itm.ToString.ToUpper.Contains("[" & iCapID.ToString.Trim & "]") Then
                    ' this is the idx to set
                    FindCapIDInList = True
                    Exit For
                End If
                I = I + 1
            Next
        End If

        If FindCapIDInList = True Then
            IDX = I
        Else
            IDX = -1
        End If
        Exit Function
    End Function


    ''' <summary>
    ''' Order matters here. The combos must be filled before the CapID lookup can find items, and
    ''' the radio buttons must reflect stored modes before the resync decides which combos to
    ''' enable. The product filters run last so they override what the earlier steps set.
    ''' </summary>
    Private Sub diaOutputSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        PopulateCaptureCapabilities()
        SetRadioButtonsBasedOnCurrentSDIMode()
        SetCapIDComboboxSynchWithCurrentCapID()
        FilterOptionsBasedOnProduct()

    End Sub

    ''' <summary>
    ''' Builds the help text line by line and shows it modally in diaMsgBox, owned by this dialog.
    ''' </summary>
    Private Sub PopulateUnderstandingSDI()
        Dim strHelp As String = "Understanding SDI Modes:" & vbNewLine
        strHelp = strHelp & "In-Line Processing : " & vbNewLine
        strHelp = strHelp & "   Multiple Inputs can be enabled and switched or used on multiple outputs." & vbNewLine
        strHelp = strHelp & "   Supports internal DVE effects and resizing." & vbNewLine
        strHelp = strHelp & "   Please Note:" & vbNewLine
        strHelp = strHelp & "     Interlaced video is NOT recommended. Interlaced inputs will be de-interlaced resulting in a 1/2 reduction in framerate." & vbNewLine
        strHelp = strHelp & "     Output is NOT tied to Reference input and frame fidelity cannot be guaranteed." & vbNewLine
        strHelp = strHelp & "     5 frames are buffered in this mode and will add to total latency." & vbNewLine
        strHelp = strHelp & vbNewLine
        strHelp = strHelp & "Internal Keyer Mode:" & vbNewLine
        strHelp = strHelp & "   Each SDI Device has a dedicated input. Graphics are alpha keyed as a Downstream Keyer." & vbNewLine
        strHelp = strHelp & "   Please Note:" & vbNewLine
        strHelp = strHelp & "      Input signal formet must match EXACTLY with output format." & vbNewLine
        strHelp = strHelp & vbNewLine
        strHelp = strHelp & "External Keyer Mode:" & vbNewLine
        strHelp = strHelp & "   Each SDI Device will output separate Key & Fill signals. All inputs are deactivated in this mode." & vbNewLine

        Dim dlg As New diaMsgBox(strHelp, "Understanding SDI Modes", True, False, False, True, False, 1.0, diaMsgBox.FontSize.Font_12)
        dlg.ShowDialog(Me)
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
        ' explicitly here.
        dlg.Close()
        dlg.Dispose()

    End Sub

    ''' <summary>
    ''' SaveOutputs overwrites the live settings from the controls before they are written to file,
    ''' so the saved state matches what the dialog shows, including slots the product filters
    ''' changed.
    ''' </summary>
    Private Sub OK_Button_Click_1(sender As Object, e As EventArgs) Handles OK_Button.Click
        SaveOutputs()
        SaveGlobOutputSettingsFile()

        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        ' Set on every OK, whether or not anything changed.
        frmUI.bRestartNeeded = True

        Me.Close()
    End Sub

    ''' <summary>
    ''' Takes each slot's mode from the first checked radio button, in the order None, Internal Key,
    ''' In-Line, External Key; if none is checked, the mode is left unchanged. The CapID comes from
    ''' using the combo index directly on globCaptureCardCapabilities, which works because the
    ''' combos were filled from that array in order. No selection stores -1.
    ''' </summary>
    Private Sub SaveOutputs()
        ' Set the SDI Outputs
        If rBtn_SDI1_None.Checked = True Then
            glob_OutputSettings.SDI_1.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.None
        ElseIf rBtn_SDI1_InternalKey.Checked = True Then
            glob_OutputSettings.SDI_1.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Keying_Internal
        ElseIf rBtn_SDI1_InLine.Checked = True Then
            glob_OutputSettings.SDI_1.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Inline
        ElseIf rBtn_SDI1_ExternalKey.Checked = True Then
            glob_OutputSettings.SDI_1.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Keying_External
        End If

        ' A hidden or disabled combo keeps its SelectedIndex, so its CapID is saved as well.
        If cbx_SDI_1_CapID.SelectedIndex > -1 Then
            glob_OutputSettings.SDI_1.CapID = globCaptureCardCapabilities(cbx_SDI_1_CapID.SelectedIndex).CapID
        Else
            glob_OutputSettings.SDI_1.CapID = -1
        End If

        If rBtn_SDI2_None.Checked = True Then
            glob_OutputSettings.SDI_2.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.None
        ElseIf rBtn_SDI2_InternalKey.Checked = True Then
            glob_OutputSettings.SDI_2.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Keying_Internal
        ElseIf rBtn_SDI2_InLine.Checked = True Then
            glob_OutputSettings.SDI_2.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Inline
        ElseIf rBtn_SDI2_ExternalKey.Checked = True Then
            glob_OutputSettings.SDI_2.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Keying_External
        End If

        If cbx_SDI_2_CapID.SelectedIndex > -1 Then
            glob_OutputSettings.SDI_2.CapID = globCaptureCardCapabilities(cbx_SDI_2_CapID.SelectedIndex).CapID
        Else
            glob_OutputSettings.SDI_2.CapID = -1
        End If

        If rBtn_SDI3_None.Checked = True Then
            glob_OutputSettings.SDI_3.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.None
        ElseIf rBtn_SDI3_InternalKey.Checked = True Then
            glob_OutputSettings.SDI_3.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Keying_Internal
        ElseIf rBtn_SDI3_InLine.Checked = True Then
            glob_OutputSettings.SDI_3.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Inline
        ElseIf rBtn_SDI3_ExternalKey.Checked = True Then
            glob_OutputSettings.SDI_3.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Keying_External
        End If

        If cbx_SDI_3_CapID.SelectedIndex > -1 Then
            glob_OutputSettings.SDI_3.CapID = globCaptureCardCapabilities(cbx_SDI_3_CapID.SelectedIndex).CapID
        Else
            glob_OutputSettings.SDI_3.CapID = -1
        End If


        If rBtn_SDI4_None.Checked = True Then
            glob_OutputSettings.SDI_4.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.None
        ElseIf rBtn_SDI4_InternalKey.Checked = True Then
            glob_OutputSettings.SDI_4.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Keying_Internal
        ElseIf rBtn_SDI4_InLine.Checked = True Then
            glob_OutputSettings.SDI_4.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Inline
        ElseIf rBtn_SDI4_ExternalKeyer.Checked = True Then
            glob_OutputSettings.SDI_4.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Keying_External
        End If

        If cbx_SDI_4_CapID.SelectedIndex > -1 Then
            glob_OutputSettings.SDI_4.CapID = globCaptureCardCapabilities(cbx_SDI_4_CapID.SelectedIndex).CapID
        Else
            glob_OutputSettings.SDI_4.CapID = -1
        End If
    End Sub

    ''' <summary>
    ''' Closes without writing the file; mode and CapID changes already made by the change handlers
    ''' stay in glob_OutputSettings.
    ''' </summary>
    Private Sub Cancel_Button_Click_1(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shared by the four remove buttons and dispatched on the sender's Name, so a renamed button
    ''' no longer matches any case.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btnRemoveSDI_4.Click,
                                                                        btnRemoveSDI_3.Click,
                                                                        btnRemoveSDI_2.Click,
                                                                        btnRemoveSDI_1.Click
        Dim btnName As String = CType(sender, Button).Name
        Select Case btnName
            Case "btnRemoveSDI_1"
                rBtn_SDI1_None.Checked = True
                ' The direct assignment covers a slot whose None button was already checked, where
                ' no CheckedChanged fired to store None.
                If glob_OutputSettings IsNot Nothing Then glob_OutputSettings.SDI_1.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.None
                ' Clearing the combo does not clear the stored CapID, because
                ' CapIDComboboxSelectedChange ignores -1; SaveOutputs writes -1 on OK.
                cbx_SDI_1_CapID.SelectedIndex = -1
            Case "btnRemoveSDI_2"
                rBtn_SDI2_None.Checked = True
                If glob_OutputSettings IsNot Nothing Then glob_OutputSettings.SDI_2.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.None
                cbx_SDI_2_CapID.SelectedIndex = -1
            Case "btnRemoveSDI_3"
                rBtn_SDI3_None.Checked = True
                If glob_OutputSettings IsNot Nothing Then glob_OutputSettings.SDI_3.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.None
                cbx_SDI_3_CapID.SelectedIndex = -1
            Case "btnRemoveSDI_4"
                rBtn_SDI4_None.Checked = True
                If glob_OutputSettings IsNot Nothing Then glob_OutputSettings.SDI_4.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.None
                cbx_SDI_4_CapID.SelectedIndex = -1
        End Select

        Me.Refresh()
    End Sub

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        PopulateUnderstandingSDI()
    End Sub

    ''' <summary>
    ''' Raised for both the button being unchecked and the one being checked. Only the checked one
    ''' writes its mode, but the combo resync at the end runs for both.
    ''' </summary>
    Private Sub SDI_CheckChange(sender As Object, e As EventArgs) Handles rBtn_SDI1_None.CheckedChanged,
                                                                           rBtn_SDI1_InternalKey.CheckedChanged,
                                                                           rBtn_SDI1_InLine.CheckedChanged,
                                                                           rBtn_SDI1_ExternalKey.CheckedChanged,
                                                                           rBtn_SDI2_None.CheckedChanged,
                                                                           rBtn_SDI2_InternalKey.CheckedChanged,
                                                                           rBtn_SDI2_InLine.CheckedChanged,
                                                                           rBtn_SDI2_ExternalKey.CheckedChanged,
                                                                           rBtn_SDI3_None.CheckedChanged,
                                                                           rBtn_SDI3_InternalKey.CheckedChanged,
                                                                           rBtn_SDI3_InLine.CheckedChanged,
                                                                           rBtn_SDI3_ExternalKey.CheckedChanged,
                                                                           rBtn_SDI4_None.CheckedChanged,
                                                                           rBtn_SDI4_InternalKey.CheckedChanged,
                                                                           rBtn_SDI4_InLine.CheckedChanged,
                                                                           rBtn_SDI4_ExternalKeyer.CheckedChanged
        ' Compares exact types, so a RadioButton subclass would be ignored.
        If sender.GetType = GetType(RadioButton) Then
            Dim cbObj As RadioButton = CType(sender, RadioButton)
            If cbObj.Name.Trim = "" Then Exit Sub
            ' Checked changes made while no settings exist, such as in the default branch of
            ' SetRadioButtonsBasedOnCurrentSDIMode, end here without a resync.
            If glob_OutputSettings Is Nothing Then Exit Sub

            Select Case cbObj.Name

                Case ("rBtn_SDI1_ExternalKey")
                    If cbObj.Checked Then glob_OutputSettings.SDI_1.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Keying_External
                Case ("rBtn_SDI1_InLine")
                    If cbObj.Checked Then glob_OutputSettings.SDI_1.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Inline
                Case ("rBtn_SDI1_InternalKey")
                    If cbObj.Checked Then glob_OutputSettings.SDI_1.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Keying_Internal
                Case ("rBtn_SDI1_None")
                    If cbObj.Checked Then glob_OutputSettings.SDI_1.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.None

                Case ("rBtn_SDI2_ExternalKey")
                    If cbObj.Checked Then glob_OutputSettings.SDI_2.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Keying_External
                Case ("rBtn_SDI2_InLine")
                    If cbObj.Checked Then glob_OutputSettings.SDI_2.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Inline
                Case ("rBtn_SDI2_InternalKey")
                    If cbObj.Checked Then glob_OutputSettings.SDI_2.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Keying_Internal
                Case ("rBtn_SDI2_None")
                    If cbObj.Checked Then glob_OutputSettings.SDI_2.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.None

                Case ("rBtn_SDI3_ExternalKey")
                    If cbObj.Checked Then glob_OutputSettings.SDI_3.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Keying_External
                Case ("rBtn_SDI3_InLine")
                    If cbObj.Checked Then glob_OutputSettings.SDI_3.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Inline
                Case ("rBtn_SDI3_InternalKey")
                    If cbObj.Checked Then glob_OutputSettings.SDI_3.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Keying_Internal
                Case ("rBtn_SDI3_None")
                    If cbObj.Checked Then glob_OutputSettings.SDI_3.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.None

                Case ("rBtn_SDI4_ExternalKeyer")
                    If cbObj.Checked Then glob_OutputSettings.SDI_4.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Keying_External
                Case ("rBtn_SDI4_InLine")
                    If cbObj.Checked Then glob_OutputSettings.SDI_4.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Inline
                Case ("rBtn_SDI4_InternalKey")
                    If cbObj.Checked Then glob_OutputSettings.SDI_4.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Keying_Internal
                Case ("rBtn_SDI4_None")
                    If cbObj.Checked Then glob_OutputSettings.SDI_4.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.None
            End Select

            ' Enables or disables the slot's combo to match the new mode and re-selects the stored
            ' CapID.
            SetCapIDComboboxSynchWithCurrentCapID()
        End If
    End Sub

    ''' <summary>
    ''' Stores the capability ID of the selected item in the slot's CapID; a cleared selection (-1)
    ''' leaves the stored value as it was.
    ''' </summary>
    Private Sub CapIDComboboxSelectedChange(sender As Object, e As EventArgs) Handles cbx_SDI_1_CapID.SelectedIndexChanged,
                                                                                  cbx_SDI_2_CapID.SelectedIndexChanged,
                                                                                  cbx_SDI_3_CapID.SelectedIndexChanged,
                                                                                  cbx_SDI_4_CapID.SelectedIndexChanged
        If sender.GetType = GetType(ComboBox) Then
            Dim cbObj As ComboBox = CType(sender, ComboBox)
            If cbObj.Name.Trim = "" Then Exit Sub

            ' Set Setting variables as appropriate
            Select Case cbObj.Name
                Case ("cbx_SDI_1_CapID")
                    If cbx_SDI_1_CapID.SelectedIndex > -1 Then
                        glob_OutputSettings.SDI_1.CapID = getCapIDFromCaptureCardCapabilities(cbx_SDI_1_CapID.SelectedIndex)
                    End If
                Case ("cbx_SDI_2_CapID")
                    If cbx_SDI_2_CapID.SelectedIndex > -1 Then
                        glob_OutputSettings.SDI_2.CapID = getCapIDFromCaptureCardCapabilities(cbx_SDI_2_CapID.SelectedIndex)
                    End If
                Case ("cbx_SDI_3_CapID")
                    If cbx_SDI_3_CapID.SelectedIndex > -1 Then
                        glob_OutputSettings.SDI_3.CapID = getCapIDFromCaptureCardCapabilities(cbx_SDI_3_CapID.SelectedIndex)
                    End If
                Case ("cbx_SDI_4_CapID")
                    If cbx_SDI_4_CapID.SelectedIndex > -1 Then
                        glob_OutputSettings.SDI_4.CapID = getCapIDFromCaptureCardCapabilities(cbx_SDI_4_CapID.SelectedIndex)
                    End If
            End Select

            SetCapIDComboboxSynchWithCurrentCapID()
        End If

    End Sub

    ''' <summary>
    ''' Maps a combo index to the CapID of the capability at the same position, returning -1 when
    ''' there are no capabilities. The index must be below the array length, which holds for indexes
    ''' taken from the combos, since they have one item per array element.
    ''' </summary>
    Private Function getCapIDFromCaptureCardCapabilities(ByVal cbxIDX As Integer) As Integer
        If globCaptureCardCapabilities Is Nothing Then
            Return -1
        ElseIf globCaptureCardCapabilities.Length <= 0 Then
            Return -1
        Else
            Return globCaptureCardCapabilities(cbxIDX).CapID
        End If
    End Function

End Class
