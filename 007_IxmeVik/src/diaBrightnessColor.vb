''' <summary>
''' A dialog that adjusts the brightness and RGB color correction of one display canvas at a time,
''' for day or night settings depending on bDayTimeMode. When the dialog is shown, the canvas list
''' fills from Displays. Selecting a canvas loads its stored ARGB color into the red, green and blue
''' scrollbars and its stored percentage into the brightness box. Scrollbar moves update the text
''' boxes, and each text box handler replaces one channel in glob_BrightnessColorsettings and pushes
''' the mask through frmUI.mvp at once. A Kelvin control converts color temperature to RGB and feeds
''' the same chain, while the ND and stop lists pick a brightness item. OK and Cancel only set
''' DialogResult, so edits already written stay in the settings.
''' </summary>
Public Class diaBrightnessColor
    ''' <summary>
    ''' Chooses between the day and the night fields for every load and store. It is read on each
    ''' event, so the caller must set it before the dialog is shown.
    ''' </summary>
    Public bDayTimeMode As Boolean
    ''' <summary>
    ''' Holds intermediate results for getRGBfromTemperature.
    ''' </summary>
    Private d As Double
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sets only the result. Brightness and color were already stored and applied while the user
    ''' edited.
    ''' </summary>
    Private Sub OK_Button_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Maps a neutral density value to its transmission percentage. Density d passes 10^-d of the
    ''' light, so ND0.3 gives 0.501, about 50, and ND0.15 gives 0.708, about 70. Selecting the item
    ''' fires cboxBright_SelectedIndexChanged, which applies it. Text that matches no case leaves
    ''' the brightness unchanged.
    ''' </summary>
    Private Sub cbox_ND_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbox_ND.SelectedIndexChanged
        ' Trimming, uppercasing and removing spaces lets "nd 0.3" match "ND0.3".
        Select Case cbox_ND.Text.Trim.ToUpper().Replace(" ", "")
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

    ''' <summary>
    ''' Each photographic stop halves the light, so 2 stops gives 25 and 4 stops gives 6.25. These
    ''' are the same items the ND list selects.
    ''' </summary>
    Private Sub cbox_Stops_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbox_Stops.SelectedIndexChanged
        Select Case cbox_Stops.Text.Trim.ToUpper().Replace(" ", "")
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

    ''' <summary>
    ''' Falls back to 100 when the brightness text is not a number.
    ''' </summary>
    Private Sub txtPercentage_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not IsNumeric(cboxBright.Text.Trim) Then

            cboxBright.SelectedItem = "100"
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Filling the list selects index 0, which fires lstCanvases_SelectedIndexChanged and loads
    ''' that canvas into the controls.
    ''' </summary>
    Private Sub diaBrightnessColor_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        populateCanvases()
    End Sub

    ''' <summary>
    ''' Items are added in Displays order, so a list index is also the index into Displays and
    ''' clsBC. The other handlers rely on this.
    ''' </summary>
    Private Sub populateCanvases()
        If Not Displays Is Nothing AndAlso Displays.Length > 0 Then
            For i As Integer = 0 To Displays.Length - 1

                lstCanvases.Items.Add(Displays(i).DisplayName.ToString)
            Next
            If lstCanvases.Items.Count > 0 Then lstCanvases.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' Converts a color temperature to RGB with a piecewise curve fit on hundreds of kelvin,
    ''' clamping each channel to 0..255. For example, 2000 K becomes 20. Red is 255, green is
    ''' 99.47*ln(20)-161.12 = 136.9, which gives 137, and blue is 138.52*ln(10)-305.04 = 13.9, which
    ''' gives 14.
    ''' </summary>
    Private Sub getRGBfromTemperature(ByRef r As Long, ByRef g As Long, ByRef b As Long, ByVal tmpKelvin As Long)
        If tmpKelvin < 1000 Then tmpKelvin = 1000
        If tmpKelvin > 40000 Then tmpKelvin = 40000
        ' Integer division truncates, so 6614 becomes 66 and takes the branches for 66 and below.
        tmpKelvin \= 100
        If tmpKelvin <= 66 Then
            r = 255
        Else
            ' Above 6600 K, red falls off as a power curve. For example, 10000 K gives d = 40 and
            ' red = 329.7*40^-0.1332 = 201.7, so 202.
            d = tmpKelvin - 60
            d = 329.698727446 * (d ^ -0.1332047592)
            ' Assigning the Double to a Long rounds it to a whole number before the clamp.
            r = d
            If (r < 0) Then r = 0
            If (r > 255) Then r = 255

        End If

        If tmpKelvin <= 66 Then
            d = tmpKelvin
            ' At 66 this gives 255.6, which rounds to 256 and is clamped to 255. So 6614 K yields
            ' 255,255,255.
            d = 99.4708025861 * System.Math.Log(d) - 161.1195681661
            g = d
            If (g < 0) Then g = 0
            If (g > 255) Then g = 255
        Else
            d = tmpKelvin - 60
            d = 288.1221695283 * (d ^ -0.0755148492)
            g = d
            If (g < 0) Then g = 0
            If (g > 255) Then g = 255
        End If

        ' Blue is full from 6600 K up and zero at 1900 K and below.
        If tmpKelvin >= 66 Then
            b = 255
        Else
            If tmpKelvin <= 19 Then
                b = 0
            Else
                d = tmpKelvin - 10
                d = 138.5177312231 * System.Math.Log(d) - 305.0447927307
                b = d
                If (b < 0) Then b = 0
                If (b > 255) Then b = 255
            End If
        End If

    End Sub

    ''' <summary>
    ''' Copies only values inside the range the conversion clamps to. Writing txtKelvin runs the
    ''' conversion.
    ''' </summary>
    Private Sub sbKelvin_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles sbKelvin.Scroll
        If sbKelvin.Value >= 1000 And sbKelvin.Value <= 40000 Then
            txtKelvin.Text = sbKelvin.Value.ToString()
        End If
    End Sub

    ''' <summary>
    ''' Converts numeric text to RGB and sets the scrollbars. Each Value change cascades through the
    ''' text boxes to store the channel and apply the mask. Red is set before green and blue, so an
    ''' exception partway through leaves the earlier channels changed.
    ''' </summary>
    Private Sub txtKelvin_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtKelvin.TextChanged

        If IsNumeric(txtKelvin.Text.Trim) Then
            Dim hadError As Boolean = False
            Dim r As Long, g As Long, b As Long, k As Long
            Try
                k = CLng(txtKelvin.Text.Trim)
                getRGBfromTemperature(r, g, b, k)

                sbRed.Value = CInt(r) : sbGreen.Value = CInt(g) : sbBlue.Value = CInt(b)
            Catch ex As Exception
                hadError = True
            End Try
            If hadError = True Then Exit Sub
        End If


    End Sub


    ''' <summary>
    ''' Pushes the scrollbar value into txtRed, whose TextChanged handler stores and applies it. The
    ''' green and blue handlers below work the same way.
    ''' </summary>
    Private Sub sbRed_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sbRed.ValueChanged
        txtRed.Text = sbRed.Value.ToString()

    End Sub

    Private Sub sbGreen_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sbGreen.ValueChanged
        txtGreen.Text = sbGreen.Value.ToString()
    End Sub

    Private Sub sbBlue_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sbBlue.ValueChanged
        txtBlue.Text = sbBlue.Value.ToString()
    End Sub

    ''' <summary>
    ''' Unlike the Scroll handler, this copies any value without a range check.
    ''' </summary>
    Private Sub sbKelvin_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sbKelvin.ValueChanged
        txtKelvin.Text = sbKelvin.Value.ToString
    End Sub

    ''' <summary>
    ''' 6614 K converts to 255,255,255, as traced in getRGBfromTemperature.
    ''' </summary>
    Private Sub btnKelvinReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKelvinReset.Click
        txtKelvin.Text = "6614"
    End Sub

    ''' <summary>
    ''' Loads the stored settings of the selected canvas into the controls. Loading happens only
    ''' when both Displays and clsBC have an entry at that index. Setting the scrollbars fires the
    ''' channel handlers, so selecting a canvas also writes its color back and re-sends the mask.
    ''' </summary>
    Private Sub lstCanvases_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstCanvases.SelectedIndexChanged
        If Not lstCanvases.Items Is Nothing AndAlso lstCanvases.Items.Count > 0 Then

            Dim i As Integer = lstCanvases.SelectedIndex
            If i < 0 Then Exit Sub


            gbox_Color.Enabled = True
            gboxBrightness.Enabled = True
            If Not Displays Is Nothing AndAlso Displays.Length >= i + 1 Then
                If Not glob_BrightnessColorsettings Is Nothing AndAlso Not glob_BrightnessColorsettings.clsBC Is Nothing AndAlso glob_BrightnessColorsettings.clsBC.Length > i Then
                    'set the color controls to represent the current settings of the selected canvas
                    If bDayTimeMode Then
                        ' Unpacks alpha, red, green and blue from the packed ARGB integer stored
                        ' for the canvas.
                        Dim newC As Color = Color.FromArgb(glob_BrightnessColorsettings.clsBC(i).clrDayColorCorrection_ARGB)
                        If newC.R > -1 And newC.R <= 255 Then sbRed.Value = CInt(newC.R)

                        If newC.G > -1 And newC.G <= 255 Then sbGreen.Value = CInt(newC.G)

                        If newC.B > -1 And newC.B <= 255 Then sbBlue.Value = CInt(newC.B)

                        ' The stored value is rounded to two decimals and converted to text. It is
                        ' selected only if it matches a list item exactly, such as "50".
                        cboxBright.SelectedItem = Math.Round(glob_BrightnessColorsettings.clsBC(i).sDayBrightnessPercentage, 2).ToString

                    Else
                        Dim newC As Color = Color.FromArgb(glob_BrightnessColorsettings.clsBC(i).clrNightColorCorrection_ARGB)
                        If newC.R > -1 And newC.R <= 255 Then sbRed.Value = CInt(newC.R)
                        If newC.G > -1 And newC.G <= 255 Then sbGreen.Value = CInt(newC.G)
                        If newC.B > -1 And newC.B <= 255 Then sbBlue.Value = CInt(newC.B)
                        cboxBright.SelectedItem = Math.Round(glob_BrightnessColorsettings.clsBC(i).sNightBrightnessPercentage, 2).ToString

                    End If

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies a brightness percentage to the selected canvas. The text is divided by 100, so
    ''' "12.5" becomes 0.125. Values from 0 to 125 percent are accepted, and anything else is
    ''' ignored.
    ''' </summary>
    Private Sub cboxBright_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboxBright.SelectedIndexChanged
        If IsNumeric(cboxBright.Text.Trim) Then
            Dim failed As Boolean = False
            Dim newBr As Single = 0
            Try
                newBr = CSng(cboxBright.Text.Trim)
                newBr = newBr / 100
                If newBr >= 0 And newBr <= 1.25 Then
                    If lstCanvases.Items.Count > 0 AndAlso lstCanvases.SelectedIndex >= 0 Then
                        ' The list index doubles as the sign index and the clsBC index.
                        Dim idx As Short = lstCanvases.SelectedIndex
                        ' While the main form is aborting, nothing is sent or stored.
                        If frmUI.aborting Then Exit Sub
                        Dim b As Boolean = frmUI.mvp.setSignBrightness(idx, newBr)
                        If bDayTimeMode = True Then 'daytime 
                            ' The exact percentage is stored, so 12.5 stays 12.5 and 6.25 stays
                            ' 6.25.
                            glob_BrightnessColorsettings.clsBC(idx).sDayBrightnessPercentage = CSng(cboxBright.Text)
                        Else
                            glob_BrightnessColorsettings.clsBC(idx).sNightBrightnessPercentage = CSng(cboxBright.Text)
                        End If
                    End If

                End If

            Catch ex As Exception
                ' Errors are logged, and the settings keep their previous percentage.
                If Not ex.Message Is Nothing Then LOG.AddMSG("diaBrightnessColor->ApplyBrightness->" & ex.Message, True)
                failed = True
            End Try
            If failed = True Then Exit Sub

        End If
    End Sub

    ''' <summary>
    ''' Only the red channel is replaced. Green and blue come from the stored value and alpha is
    ''' forced to 255. Exceptions, including a settings array shorter than the list, are logged.
    ''' </summary>
    Private Sub txtRGB_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRed.TextChanged
        If IsNumeric(txtRed.Text) Then

            Try
                ' IsNumeric accepts decimals, and CInt rounds them, so "12.7" is handled as 13.
                Dim r As Integer = CInt(txtRed.Text.Trim)

                If r >= 0 And r <= 255 Then

                    If lstCanvases.Items.Count > 0 AndAlso lstCanvases.SelectedIndex >= 0 Then
                        If bDayTimeMode = True Then

                            Dim oldColor As Color = Color.FromArgb(glob_BrightnessColorsettings.clsBC(lstCanvases.SelectedIndex).clrDayColorCorrection_ARGB)
                            ' The cast cannot overflow because the range was checked above.
                            Dim newColor As Color = Color.FromArgb(255, CByte(r), oldColor.G, oldColor.B)
                            glob_BrightnessColorsettings.clsBC(lstCanvases.SelectedIndex).clrDayColorCorrection_ARGB = newColor.ToArgb

                            ' The new color is stored first, because ApplyNewColorMask reads it
                            ' back from the settings.
                            ApplyNewColorMask()
                        Else
                            Dim oldColor As Color = Color.FromArgb(glob_BrightnessColorsettings.clsBC(lstCanvases.SelectedIndex).clrNightColorCorrection_ARGB)
                            Dim newColor As Color = Color.FromArgb(255, CByte(r), oldColor.G, oldColor.B)
                            glob_BrightnessColorsettings.clsBC(lstCanvases.SelectedIndex).clrNightColorCorrection_ARGB = newColor.ToArgb

                            ApplyNewColorMask()
                        End If
                    End If

                End If

            Catch ex As Exception
                LOG.AddMSG("diaBrightnessColor->ApplyRed->" & ex.Message, True)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the red handler but replaces only green, keeping red and blue from the stored color.
    ''' </summary>
    Private Sub txtGreen_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGreen.TextChanged
        If IsNumeric(txtGreen.Text) Then

            Try
                Dim r As Integer = CInt(txtGreen.Text.Trim)

                If r >= 0 And r <= 255 Then

                    If lstCanvases.Items.Count > 0 AndAlso lstCanvases.SelectedIndex >= 0 Then
                        If bDayTimeMode = True Then

                            Dim oldColor As Color = Color.FromArgb(glob_BrightnessColorsettings.clsBC(lstCanvases.SelectedIndex).clrDayColorCorrection_ARGB)
                            Dim newColor As Color = Color.FromArgb(255, oldColor.R, CByte(r), oldColor.B)
                            glob_BrightnessColorsettings.clsBC(lstCanvases.SelectedIndex).clrDayColorCorrection_ARGB = newColor.ToArgb

                            ApplyNewColorMask()
                        Else
                            Dim oldColor As Color = Color.FromArgb(glob_BrightnessColorsettings.clsBC(lstCanvases.SelectedIndex).clrNightColorCorrection_ARGB)
                            Dim newColor As Color = Color.FromArgb(255, oldColor.R, CByte(r), oldColor.B)
                            glob_BrightnessColorsettings.clsBC(lstCanvases.SelectedIndex).clrNightColorCorrection_ARGB = newColor.ToArgb

                            ApplyNewColorMask()
                        End If
                    End If

                End If

            Catch ex As Exception
                LOG.AddMSG("diaBrightnessColor->ApplyGreen->" & ex.Message, True)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the red handler but replaces only blue, keeping red and green from the stored color.
    ''' </summary>
    Private Sub txtBlue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBlue.TextChanged
        If IsNumeric(txtBlue.Text) Then

            Try
                Dim r As Integer = CInt(txtBlue.Text.Trim)

                If r >= 0 And r <= 255 Then

                    If lstCanvases.Items.Count > 0 AndAlso lstCanvases.SelectedIndex >= 0 Then
                        If bDayTimeMode = True Then

                            Dim oldColor As Color = Color.FromArgb(glob_BrightnessColorsettings.clsBC(lstCanvases.SelectedIndex).clrDayColorCorrection_ARGB)
                            Dim newColor As Color = Color.FromArgb(255, oldColor.R, oldColor.G, CByte(r))
                            glob_BrightnessColorsettings.clsBC(lstCanvases.SelectedIndex).clrDayColorCorrection_ARGB = newColor.ToArgb

                            ApplyNewColorMask()
                        Else
                            Dim oldColor As Color = Color.FromArgb(glob_BrightnessColorsettings.clsBC(lstCanvases.SelectedIndex).clrNightColorCorrection_ARGB)
                            Dim newColor As Color = Color.FromArgb(255, oldColor.R, oldColor.G, CByte(r))
                            glob_BrightnessColorsettings.clsBC(lstCanvases.SelectedIndex).clrNightColorCorrection_ARGB = newColor.ToArgb

                            ApplyNewColorMask()
                        End If
                    End If

                End If

            Catch ex As Exception
                LOG.AddMSG("diaBrightnessColor->ApplyBlue->" & ex.Message, True)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Sends the stored day or night color of the selected canvas to the sign, with 255 as the
    ''' fourth channel. Callers must write the settings before calling this. Nothing is sent while
    ''' the main form is aborting.
    ''' </summary>
    Private Sub ApplyNewColorMask()
        If lstCanvases.Items.Count > 0 AndAlso lstCanvases.SelectedIndex >= 0 Then

            Dim idx As Short = lstCanvases.SelectedIndex
            If bDayTimeMode = True Then

                Dim tmpColor As Color = Color.FromArgb(glob_BrightnessColorsettings.clsBC(idx).clrDayColorCorrection_ARGB)
                If frmUI.aborting Then Exit Sub
                frmUI.mvp.setSignColorMask(idx, tmpColor.R, tmpColor.G, tmpColor.B, CByte(255))
                tmpColor = Nothing
            Else
                Dim tmpColor As Color = Color.FromArgb(glob_BrightnessColorsettings.clsBC(idx).clrNightColorCorrection_ARGB)
                If frmUI.aborting Then Exit Sub
                frmUI.mvp.setSignColorMask(idx, tmpColor.R, tmpColor.G, tmpColor.B, CByte(255))
                tmpColor = Nothing
            End If
        End If
    End Sub

End Class
