' Handles a few editor form events that work on the template held in myGfxTemplate and on the
' element chosen by SelectedObjIndex. One handler opens an options dialog for the selected
' animated element and writes the accepted settings back to that element's Gif_Animatior. Pressing
' Enter in one of four data combo boxes adds text through AddStatCrewText or AddDynamicText,
' passing 1 or 2 to say which box was used. A checkbox controls whether pnl_Child shows rule
' results while editing.
Partial Public Class frmTemplate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Kinds of mouse interaction, where NA (0) means no action is in progress.
    ''' </summary>
    Private Enum eMouseActions
        NA = 0
        Dragging = 1
        Scale = 2
        StretchHorizontallyRight = 3
        StretchVerticallyDown = 4
        StretchHorizontallyLeft = 5
        StretchVerticallyUp = 6
    End Enum
    Public Delegate Sub pnl_Child_DelegateMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)

    Private Sub AnimatedPNGOptionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnimatedPNGOptionsToolStripMenuItem.Click
        ' Nothing happens if the template has no element array or no element is selected (-1).
        If myGfxTemplate.GfxElements Is Nothing Then Exit Sub
        If SelectedObjIndex = -1 Then Exit Sub
        ' Keeps the index in range: with 3 elements, index 2 passes (3 >= 3) but index 3 fails (3
        ' >= 4 is false).
        If myGfxTemplate.GfxElements.Length >= SelectedObjIndex + 1 Then
            ' Only elements of type Animated_GIF have these options, so for any other type the
            ' menu item does nothing.
            If myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF Then
                Using f As New diaAPNG_Options
                    ' Fills the dialog with the element's current settings so the user edits them
                    ' rather than starting from defaults.
                    f.LoadExisting(myGfxTemplate.GfxElements(SelectedObjIndex).Gif_Animatior.AutoStart, myGfxTemplate.GfxElements(SelectedObjIndex).Gif_Animatior.LoopGif, _
                                   myGfxTemplate.GfxElements(SelectedObjIndex).Gif_Animatior.BlockChildernUntilFinished, myGfxTemplate.GfxElements(SelectedObjIndex).Gif_Animatior.KeepOpenAtEnd)
                    ' Only OK or Yes writes the settings back; any other result leaves the element
                    ' as it was.
                    Select Case f.ShowDialog(Me)
                        Case Windows.Forms.DialogResult.OK, Windows.Forms.DialogResult.Yes
                            myGfxTemplate.GfxElements(SelectedObjIndex).Gif_Animatior.AutoStart = True
                            myGfxTemplate.GfxElements(SelectedObjIndex).Gif_Animatior.LoopGif = f.APNG_Loop
                            myGfxTemplate.GfxElements(SelectedObjIndex).Gif_Animatior.BlockChildernUntilFinished = f.APNG_BlockChildren
                            myGfxTemplate.GfxElements(SelectedObjIndex).Gif_Animatior.KeepOpenAtEnd = f.APNG_KeepOpenAtEnd
                    End Select
                    f.Close()
                    f.Dispose()
                End Using
            End If
        End If
    End Sub


    ''' <summary>
    ''' Enter adds the chosen field as text, with 1 marking the first box; with no item selected the
    ''' key is ignored.
    ''' </summary>
    Private Sub cbox_SCFields_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbox_SCFields.KeyUp
        If e.KeyCode = Keys.Enter Then
            If cbox_SCFields.SelectedIndex = -1 Then Exit Sub
            Call AddStatCrewText(1)

        End If
    End Sub

    ''' <summary>
    ''' Same as the first box but passes 2, so AddStatCrewText knows which box to read.
    ''' </summary>
    Private Sub cbox_SCFields2_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbox_SCFields2.KeyUp
        If e.KeyCode = Keys.Enter Then
            If cbox_SCFields2.SelectedIndex = -1 Then Exit Sub
            Call AddStatCrewText(2)

        End If
    End Sub

    ''' <summary>
    ''' Enter with an item selected adds dynamic text from data box 1; with no selection the key is
    ''' ignored.
    ''' </summary>
    Private Sub cbox_Data1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbox_Data1.KeyUp
        If e.KeyCode = Keys.Enter Then
            If cbox_Data1.SelectedIndex = -1 Then Exit Sub
            Call AddDynamicText(1)
        End If
    End Sub

    Private Sub cbox_Data2_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbox_Data2.KeyUp
        If e.KeyCode = Keys.Enter Then
            If cbox_Data2.SelectedIndex = -1 Then Exit Sub
            Call AddDynamicText(2)

        End If
    End Sub

    Private Sub chkUpdateAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUpdateAll.CheckedChanged

    End Sub

    ''' <summary>
    ''' Copies the checkbox state to the editor panel on every change, so the panel follows the
    ''' checkbox.
    ''' </summary>
    Private Sub chkApplyRulesInEditor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkApplyRulesInEditor.CheckedChanged
        pnl_Child.ShowRuleResultInEditor = chkApplyRulesInEditor.Checked
    End Sub
End Class
