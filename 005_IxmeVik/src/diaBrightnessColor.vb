''' <summary>
''' A dialog that sets brightness and an RGB color correction for each entry in Displays, storing
''' values per display in glob_BrightnessColorsettings.clsBC and sending them to frmUI.mvp.
''' bDayTimeMode chooses whether the day or the night fields are read and written. On Shown, the
''' settings array is sized to match Displays and the list is filled. Selecting a display loads its
''' stored color and brightness into the controls. Color edits flow from scroll bar to text box to
''' stored ARGB value to ApplyNewColorMask. The ND, stops and Kelvin controls only set other
''' controls, so their effect passes through those same handlers. Calls to frmUI.mvp are skipped
''' while frmUI.aborting is set.
''' </summary>
Public Class diaBrightnessColor

    ''' <summary>
    ''' Public, so the opener can set it; every load, store and apply step in this dialog branches
    ''' on it to use either the day or the night fields of the settings entry.
    ''' </summary>
    Public bDayTimeMode As Boolean
    ''' <summary>
    ''' Scratch value for the curve fits in getRGBfromTemperature, kept at class level and reused by
    ''' each colour branch.
    ''' </summary>
    Private p As Double

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes the dialog with an OK result, which the code that showed it can read from
    ''' DialogResult.
    ''' </summary>
    Private Sub OK_Button_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes the dialog with a Cancel result; stored settings and applied masks have already
    ''' changed by this point and are not rolled back here.
    ''' </summary>
    Private Sub Cancel_Button_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cbox_ND_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cbox_ND.SelectedIndexChanged
        ' Normalizes the entry so that " nd 0.3 " and "ND0.3" both become "ND0.3". Text that
        ' matches no case leaves the brightness unchanged.
        Dim tmpStr As String = cbox_ND.Text.Trim.ToUpper.Replace(" ", "")
        ' Each 0.3 of optical density halves the light: ND0.3 gives 50, ND0.6 gives 25, and ND0.15
        ' gives roughly 70. Setting SelectedItem raises cboxBright_SelectedIndexChanged, which
        ' applies and stores the value.
        Select Case tmpStr
            Case "ND0.0"
                cboxBright.SelectedItem = "100"
            Case "ND0.15"
                cboxBright.SelectedItem = "70"
            Case "ND0.3"
                cboxBright.SelectedItem = "50"
            Case "ND0.6"
                cboxBright.SelectedItem = "25"
            Case "ND0.9"
                cboxBright.SelectedItem = "12.5"
            Case "ND1.2"
                cboxBright.SelectedItem = "6.25"
        End Select
    End Sub

    Private Sub cbox_Stops_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cbox_Stops.SelectedIndexChanged
        Dim tmpStr As String = cbox_Stops.Text.Trim.ToUpper.Replace(" ", "")
        ' Uses the same brightness values as the ND table, one halving per stop, so "2 Stops" and
        ' ND0.6 both select 25.
        Select Case tmpStr
            Case "0STOP"
                cboxBright.SelectedItem = "100"
            Case ".5STOP"
                cboxBright.SelectedItem = "70"
            Case "1STOP"
                cboxBright.SelectedItem = "50"
            Case "2STOPS"
                cboxBright.SelectedItem = "25"
            Case "3STOPS"
                cboxBright.SelectedItem = "12.5"
            Case "4STOPS"
                cboxBright.SelectedItem = "6.25"
        End Select
    End Sub

    Private Sub txtPercentage_TextChanged(sender As System.Object, e As System.EventArgs)
        If Not IsNumeric(cboxBright.Text.Trim) Then
            cboxBright.SelectedItem = "100"
        End If
    End Sub

    ''' <summary>
    ''' Runs after the form is first displayed, so the list and the settings array are prepared
    ''' before the user can pick a display.
    ''' </summary>
    Private Sub diaBrightnessColor_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        populateCanvases()
    End Sub

    Private Sub populateCanvases()
        If Displays IsNot Nothing Then
            If Displays.Length > 0 Then
                If glob_BrightnessColorsettings.clsBC Is Nothing Then
                    ' The list index, the Displays index and the clsBC index must line up, so the
                    ' array gets exactly one slot per display.
                    ReDim glob_BrightnessColorsettings.clsBC(Displays.Length - 1)
                Else
                    If glob_BrightnessColorsettings.clsBC.Length <> Displays.Length Then
                        ' Preserve keeps settings for indexes that still exist; when there are
                        ' fewer displays, the extra entries are dropped.
                        ReDim Preserve glob_BrightnessColorsettings.clsBC(Displays.Length - 1)
                    End If
                End If

                ' Fills empty slots so that later handlers can read clsBC(idx) fields without null
                ' checks.
                For i As Integer = 0 To glob_BrightnessColorsettings.clsBC.Length - 1
                    If glob_BrightnessColorsettings.clsBC(i) Is Nothing Then
                        glob_BrightnessColorsettings.clsBC(i) = New clsBrightessColor
                    End If
                Next

                For i As Integer = 0 To Displays.Length - 1
                    lstCanvases.Items.Add(Displays(i).DisplayName.ToString)
                Next

                If lstCanvases.Items.Count > 0 Then
                    ' Selecting the first item raises lstCanvases_SelectedIndexChanged, which
                    ' loads that display's settings into the controls.
                    lstCanvases.SelectedIndex = 0
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Approximates the RGB of a colour temperature with piecewise curve fits on kelvin / 100. Each
    ''' channel is clamped to 0..255 and returned through the ByRef arguments.
    ''' </summary>
    Private Sub getRGBfromTemperature(ByRef r As Long, ByRef g As Long, ByRef b As Long, tmpKelvin As Long)
        ' All calculations require tmpKelvin \ 100, so only do the conversion once
        If tmpKelvin < 1000 Then tmpKelvin = 1000
        If tmpKelvin > 40000 Then tmpKelvin = 40000
        ' Integer division truncates, so 6614 becomes 66, and 1000..40000 maps to 10..400.
        tmpKelvin = tmpKelvin \ 100

        ' Red
        If tmpKelvin <= 66 Then
            r = 255
        Else
            ' Worked example for 7000 K: the value 70 gives p = 10, and 329.7 * 10^-0.1332 is
            ' about 242.7. Assigning that to a Long rounds it to 243.
            p = tmpKelvin - 60
            p = 329.698727446 * (p ^ -0.1332047592)
            r = p
            If r < 0 Then r = 0
            If r > 255 Then r = 255
        End If

        ' Green
        If tmpKelvin <= 66 Then
            ' For 6600 K, 99.47 * ln(66) - 161.12 is about 255.6, which is clamped to 255. For
            ' 2000 K, ln(20) gives about 136.9, stored as 137.
            p = tmpKelvin
            p = 99.4708025861 * Math.Log(p) - 161.1195681661
            g = p
            If g < 0 Then g = 0
            If g > 255 Then g = 255
        Else
            p = tmpKelvin - 60
            p = 288.1221695283 * (p ^ -0.0755148492)
            g = p
            If g < 0 Then g = 0
            If g > 255 Then g = 255
        End If

        ' Blue
        If tmpKelvin >= 66 Then
            b = 255
        ElseIf tmpKelvin <= 19 Then
            b = 0
        Else
            ' For 3000 K, p = 20 and 138.52 * ln(20) - 305.04 is about 109.9, which gives 110.
            p = tmpKelvin - 10
            p = 138.5177312231 * Math.Log(p) - 305.0447927307
            b = p
            If b < 0 Then b = 0
            If b > 255 Then b = 255
        End If
    End Sub

    Private Sub sbKelvin_Scroll(sender As System.Object, e As System.Windows.Forms.ScrollEventArgs) Handles sbKelvin.Scroll
        ' Copies the scroll position only when it lies within the range that getRGBfromTemperature
        ' accepts without clamping.
        If sbKelvin.Value >= 1000 And sbKelvin.Value <= 40000 Then
            txtKelvin.Text = sbKelvin.Value.ToString
        End If
    End Sub

    ''' <summary>
    ''' Each edit converts the text to kelvin and moves the three colour scroll bars. Their
    ''' ValueChanged handlers update the text boxes, which store and apply the new colour.
    ''' </summary>
    Private Sub txtKelvin_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtKelvin.TextChanged
        If IsNumeric(txtKelvin.Text.Trim) Then
            Dim tempK As Long
            Dim hadError As Boolean = False
            Dim r, g, b As Long
            Try
                tempK = txtKelvin.Text.Trim
                getRGBfromTemperature(r, g, b, tempK)
                sbRed.Value = r
                sbGreen.Value = g
                sbBlue.Value = b
            Catch ex As Exception
                hadError = True
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Mirrors the bar into txtRed, whose TextChanged handler stores and applies the red channel;
    ''' the green and blue pairs below work the same way.
    ''' </summary>
    Private Sub sbRed_ValueChanged(sender As System.Object, e As System.EventArgs) Handles sbRed.ValueChanged
        txtRed.Text = sbRed.Value.ToString
    End Sub

    Private Sub sbGreen_ValueChanged(sender As System.Object, e As System.EventArgs) Handles sbGreen.ValueChanged
        txtGreen.Text = sbGreen.Value.ToString
    End Sub

    Private Sub sbBlue_ValueChanged(sender As System.Object, e As System.EventArgs) Handles sbBlue.ValueChanged
        txtBlue.Text = sbBlue.Value.ToString
    End Sub

    Private Sub sbKelvin_ValueChanged(sender As System.Object, e As System.EventArgs) Handles sbKelvin.ValueChanged
        txtKelvin.Text = sbKelvin.Value.ToString
    End Sub

    Private Sub btnKelvinReset_Click(sender As System.Object, e As System.EventArgs) Handles btnKelvinReset.Click
        ' 6614 gives 66 after division, which yields 255, 255, 255, so the reset sends a neutral,
        ' uncorrected colour mask.
        txtKelvin.Text = "6614"
    End Sub

    Private Sub lstCanvases_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lstCanvases.SelectedIndexChanged
        ' Loads the selected display's stored colour and brightness for the current mode into the
        ' controls.
        If lstCanvases.Items IsNot Nothing AndAlso lstCanvases.Items.Count > 0 Then
            Dim idx As Integer = lstCanvases.SelectedIndex
            If idx >= 0 Then
                gbox_Color.Enabled = True
                gboxBrightness.Enabled = True

                ' Only reads settings when the selected index exists both in Displays and in
                ' clsBC.
                If Displays IsNot Nothing AndAlso Displays.Length >= idx + 1 Then
                    If glob_BrightnessColorsettings IsNot Nothing Then
                        If glob_BrightnessColorsettings.clsBC IsNot Nothing Then
                            If glob_BrightnessColorsettings.clsBC.Length > idx Then
                                Dim newC As Color
                                If bDayTimeMode = True Then
                                    ' Unpacks the stored packed ARGB integer into its channels.
                                    newC = Color.FromArgb(glob_BrightnessColorsettings.clsBC(idx).clrDayColorCorrection_ARGB)
                                    If newC.R > -1 And newC.R <= 255 Then
                                        ' Setting a bar raises its ValueChanged chain, so loading
                                        ' a display also re-stores each channel and reapplies the
                                        ' mask to it.
                                        sbRed.Value = newC.R
                                    End If

                                    If newC.G > -1 And newC.G <= 255 Then
                                        sbGreen.Value = newC.G
                                    End If

                                    If newC.B > -1 And newC.B <= 255 Then
                                        sbBlue.Value = newC.B
                                    End If

                                    ' The brightness is stored as text; rounding it to two places
                                    ' and converting back lets a stored "12.50" match the list
                                    ' item "12.5".
                                    cboxBright.SelectedItem = Math.Round(CDbl(glob_BrightnessColorsettings.clsBC(idx).sDayBrightnessPercentage), 2).ToString
                                Else
                                    newC = Color.FromArgb(glob_BrightnessColorsettings.clsBC(idx).clrNightColorCorrection_ARGB)
                                    If newC.R > -1 And newC.R <= 255 Then
                                        sbRed.Value = newC.R
                                    End If

                                    If newC.G > -1 And newC.G <= 255 Then
                                        sbGreen.Value = newC.G
                                    End If

                                    If newC.B > -1 And newC.B <= 255 Then
                                        sbBlue.Value = newC.B
                                    End If

                                    cboxBright.SelectedItem = Math.Round(CDbl(glob_BrightnessColorsettings.clsBC(idx).sNightBrightnessPercentage), 2).ToString
                                End If
                            End If
                        End If
                    End If

                End If
            End If

        End If
    End Sub

    Private Sub cboxBright_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboxBright.SelectedIndexChanged
        ' Turns a percentage into a fraction: "12.5" becomes 0.125. Values up to 125 percent, or
        ' 1.25, are accepted, and anything outside 0..1.25 is ignored.
        If IsNumeric(cboxBright.Text.Trim) Then
            Dim newBr As Single
            Dim hadError As Boolean = False
            Try
                newBr = cboxBright.Text.Trim
                newBr = newBr / 100.0F

                If newBr >= 0 And newBr <= 1.25 Then
                    If lstCanvases.Items.Count > 0 Then
                        If lstCanvases.SelectedIndex >= 0 Then
                            Dim idx As Short = lstCanvases.SelectedIndex
                            If frmUI.aborting Then Return
                            ' Sends the fraction for the selected display, then stores the
                            ' original text for the current mode so the list can reselect it
                            ' later.
                            frmUI.mvp.setSignBrightness(idx, newBr)

                            If bDayTimeMode = True Then
                                glob_BrightnessColorsettings.clsBC(idx).sDayBrightnessPercentage = cboxBright.Text
                            Else
                                glob_BrightnessColorsettings.clsBC(idx).sNightBrightnessPercentage = cboxBright.Text
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                If ex.Message IsNot Nothing Then
                    ' Failures are logged rather than raised, so a bad entry leaves the stored
                    ' brightness unchanged.
                    LOG.AddMSG("diaBrightnessColor->ApplyBrightness->" & ex.Message, True)
                End If

                hadError = True
            End Try
        End If
    End Sub

    Private Sub txtRGB_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtRed.TextChanged
        ' Replaces only the red channel of the stored colour for the selected display, keeps green
        ' and blue, and forces alpha to 255.
        If IsNumeric(txtRed.Text) Then
            Try
                Dim newColor, oldColor As Color
                ' Text such as "12.6" passes IsNumeric and is rounded when converted to Integer.
                Dim val As Integer = txtRed.Text.Trim

                ' Values outside 0..255 are ignored, which leaves the stored colour and the
                ' applied mask unchanged.
                If val >= 0 And val <= 255 Then
                    If lstCanvases.Items.Count > 0 Then
                        If lstCanvases.SelectedIndex >= 0 Then
                            If bDayTimeMode = True Then
                                oldColor = Color.FromArgb(glob_BrightnessColorsettings.clsBC(lstCanvases.SelectedIndex).clrDayColorCorrection_ARGB)
                                ' Rebuilds the colour with the new red and the existing green and
                                ' blue, then packs it back into the day field.
                                newColor = Color.FromArgb(255, val, oldColor.G, oldColor.B)
                                glob_BrightnessColorsettings.clsBC(lstCanvases.SelectedIndex).clrDayColorCorrection_ARGB = newColor.ToArgb
                                ApplyNewColorMask()
                            Else
                                oldColor = Color.FromArgb(glob_BrightnessColorsettings.clsBC(lstCanvases.SelectedIndex).clrNightColorCorrection_ARGB)
                                newColor = Color.FromArgb(255, val, oldColor.G, oldColor.B)
                                glob_BrightnessColorsettings.clsBC(lstCanvases.SelectedIndex).clrNightColorCorrection_ARGB = newColor.ToArgb
                                ApplyNewColorMask()
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                LOG.AddMSG("diaBrightnessColor->ApplyRed->" & ex.Message, True)
            End Try
        End If
    End Sub


    Private Sub txtGreen_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtGreen.TextChanged
        ' Same flow as the red handler, except that only the green channel is replaced.
        If IsNumeric(txtGreen.Text) Then
            Try
                Dim newColor, oldColor As Color
                Dim val As Integer = txtGreen.Text.Trim

                If val >= 0 And val <= 255 Then
                    If lstCanvases.Items.Count > 0 Then
                        If lstCanvases.SelectedIndex >= 0 Then
                            If bDayTimeMode = True Then
                                oldColor = Color.FromArgb(glob_BrightnessColorsettings.clsBC(lstCanvases.SelectedIndex).clrDayColorCorrection_ARGB)
                                newColor = Color.FromArgb(255, oldColor.R, val, oldColor.B)
                                glob_BrightnessColorsettings.clsBC(lstCanvases.SelectedIndex).clrDayColorCorrection_ARGB = newColor.ToArgb
                                ApplyNewColorMask()
                            Else
                                oldColor = Color.FromArgb(glob_BrightnessColorsettings.clsBC(lstCanvases.SelectedIndex).clrNightColorCorrection_ARGB)
                                newColor = Color.FromArgb(255, oldColor.R, val, oldColor.B)
                                glob_BrightnessColorsettings.clsBC(lstCanvases.SelectedIndex).clrNightColorCorrection_ARGB = newColor.ToArgb
                                ApplyNewColorMask()
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                LOG.AddMSG("diaBrightnessColor->ApplyGreen->" & ex.Message, True)
            End Try
        End If
    End Sub


    Private Sub txtBlue_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtBlue.TextChanged
        ' Same flow as the red handler, except that only the blue channel is replaced.
        If IsNumeric(txtBlue.Text) Then
            Try
                Dim newColor, oldColor As Color
                Dim val As Integer = txtBlue.Text.Trim

                If val >= 0 And val <= 255 Then
                    If lstCanvases.Items.Count > 0 Then
                        If lstCanvases.SelectedIndex >= 0 Then
                            If bDayTimeMode = True Then
                                oldColor = Color.FromArgb(glob_BrightnessColorsettings.clsBC(lstCanvases.SelectedIndex).clrDayColorCorrection_ARGB)
                                newColor = Color.FromArgb(255, oldColor.R, oldColor.G, val)
                                glob_BrightnessColorsettings.clsBC(lstCanvases.SelectedIndex).clrDayColorCorrection_ARGB = newColor.ToArgb
                                ApplyNewColorMask()
                            Else
                                oldColor = Color.FromArgb(glob_BrightnessColorsettings.clsBC(lstCanvases.SelectedIndex).clrNightColorCorrection_ARGB)
                                newColor = Color.FromArgb(255, oldColor.R, oldColor.G, val)
                                glob_BrightnessColorsettings.clsBC(lstCanvases.SelectedIndex).clrNightColorCorrection_ARGB = newColor.ToArgb
                                ApplyNewColorMask()
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                LOG.AddMSG("diaBrightnessColor->ApplyBlue->" & ex.Message, True)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reads the stored colour for the selected display in the current mode and sends its channels
    ''' to frmUI.mvp with alpha fixed at 255. Each colour text handler calls it after storing its
    ''' change.
    ''' </summary>
    Private Sub ApplyNewColorMask()
        If lstCanvases.Items.Count > 0 Then
            If lstCanvases.SelectedIndex >= 0 Then
                Dim idx As Short = lstCanvases.SelectedIndex
                Dim tmpColor As Color
                If bDayTimeMode = True Then
                    tmpColor = Color.FromArgb(glob_BrightnessColorsettings.clsBC(idx).clrDayColorCorrection_ARGB)
                    ' The mask is not sent while frmUI.aborting is set; the stored value has
                    ' already been updated by the caller.
                    If frmUI.aborting Then Return
                    frmUI.mvp.setSignColorMask(idx, tmpColor.R, tmpColor.G, tmpColor.B, 255)
                    tmpColor = Nothing
                Else
                    tmpColor = Color.FromArgb(glob_BrightnessColorsettings.clsBC(idx).clrNightColorCorrection_ARGB)
                    If frmUI.aborting Then Return
                    frmUI.mvp.setSignColorMask(idx, tmpColor.R, tmpColor.G, tmpColor.B, 255)
                    tmpColor = Nothing
                End If
            End If
        End If
    End Sub

    Private Sub btnSave_Click_1(sender As System.Object, e As System.EventArgs) Handles btnSave.Click

    End Sub
End Class
