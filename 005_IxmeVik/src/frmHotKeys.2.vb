''' <summary>
''' Lists the media buttons on the shared glob_ButtonPage that are bound to a chosen hotkey
''' character or external data event, then lets the user edit a listed button or clear its data
''' subscription. The radio buttons pick the mode: rb_CheckedChanged refills the available list
''' through one of the three Populate methods. Selecting an available entry scans MediaButtons and
''' writes lines of the form "Item[index] SourceFile: name". btnEditSelected_Click reads the index
''' back out of that text, so the line format and the parser must stay in step. The edit button is
''' visible only while a button line is selected, and it is hidden again after each edit.
''' </summary>
Public Class frmHotKeys
    Private Sub lstAvailableHotKeys_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lstAvailableHotKeys.SelectedIndexChanged
        ' SelectedIndex is -1 when the list has just been cleared by a mode switch, so nothing is
        ' scanned then.
        If lstAvailableHotKeys.SelectedIndex > -1 Then
            ' The previous results are cleared before the blank-entry check, so a blank selection
            ' still empties the button list.
            lstCurrentButtons.Items.Clear()

            ' Both sides of each comparison are trimmed and upper-cased, so a button whose
            ' HotKeyChar is " a" matches the entry "A".
            Dim sSelectedKey As String = lstAvailableHotKeys.Items(lstAvailableHotKeys.SelectedIndex).ToString.Trim.ToUpper

            If sSelectedKey = "" Then
                Return
            End If

            If rbHotKeys.Checked Then
                'Look through all current buttons for this hotKEy character
                If glob_ButtonPage IsNot Nothing AndAlso _
                glob_ButtonPage.MediaButtons IsNot Nothing AndAlso _
                glob_ButtonPage.MediaButtons.Length > 0 Then
                    ' ii is the slot in the MediaButtons array, not a list position;
                    ' btnEditSelected_Click uses it to address the button directly.
                    For ii As Integer = 0 To glob_ButtonPage.MediaButtons.Length - 1
                        If Not glob_ButtonPage.MediaButtons(ii) Is Nothing Then

                            ' An empty HotKeyChar or the literal "NONE" means the button has no
                            ' hotkey, so it is skipped before the trimmed comparison.
                            If (Not glob_ButtonPage.MediaButtons(ii).HotKeyChar = "" And Not glob_ButtonPage.MediaButtons(ii).HotKeyChar = "NONE") AndAlso _
                            glob_ButtonPage.MediaButtons(ii).HotKeyChar.Trim.ToUpper = sSelectedKey Then
                                ' In hotkey mode, a button is listed only if its source file
                                ' exists or its path ends in ".lnk"; the two RTD branches make no
                                ' such check.
                                If (IO.File.Exists(glob_ButtonPage.MediaButtons(ii).SRC_Path.Trim) Or _
                                 glob_ButtonPage.MediaButtons(ii).SRC_Path.EndsWith(".lnk")) Then
                                    ' All good, add it in
                                    Dim ButtonFile As New IO.FileInfo(glob_ButtonPage.MediaButtons(ii).SRC_Path.Trim)
                                    If ButtonFile IsNot Nothing Then
                                        ' FileInfo.Name keeps only the file name, so
                                        ' "C:\Media\clip.mp4" at slot 3 shows as "Item[3]
                                        ' SourceFile: clip.mp4".
                                        lstCurrentButtons.Items.Add("Item[" & ii.ToString & "] SourceFile: " & ButtonFile.Name)
                                    End If
                                End If
                            End If
                        End If
                    Next ii
                End If

            ElseIf rbRTD1_Events.Checked Then
                'Look through all current buttons for this RTD1 subscription string
                If glob_ButtonPage IsNot Nothing AndAlso _
                glob_ButtonPage.MediaButtons IsNot Nothing AndAlso _
                glob_ButtonPage.MediaButtons.Length > 0 Then
                    For ii As Integer = 0 To glob_ButtonPage.MediaButtons.Length - 1
                        If Not glob_ButtonPage.MediaButtons(ii) Is Nothing Then
                            ' The whole subscription string is the key here. It is matched against
                            ' event names from frmUI.UcExternalData1.
                            If glob_ButtonPage.MediaButtons(ii).RTD1_Subscription <> "" AndAlso _
                            glob_ButtonPage.MediaButtons(ii).RTD1_Subscription.Trim.ToUpper = sSelectedKey Then
                                ' Add it to the list
                                Dim ButtonFile As New IO.FileInfo(glob_ButtonPage.MediaButtons(ii).SRC_Path.Trim)
                                If ButtonFile IsNot Nothing Then
                                    lstCurrentButtons.Items.Add("Item[" & ii.ToString & "] SourceFile: " & ButtonFile.Name)
                                End If
                            End If
                        End If
                    Next ii
                End If
            ElseIf rbRTD2_Events.Checked Then
                'Look through all current buttons for this RTD2 subscription string
                If glob_ButtonPage IsNot Nothing AndAlso _
                glob_ButtonPage.MediaButtons IsNot Nothing AndAlso _
                glob_ButtonPage.MediaButtons.Length > 0 Then

                    For ii As Integer = 0 To glob_ButtonPage.MediaButtons.Length - 1
                        If Not glob_ButtonPage.MediaButtons(ii) Is Nothing Then
                            ' This branch mirrors the RTD1 branch but reads RTD2_Subscription,
                            ' matched against names from UcExternalData2.
                            If glob_ButtonPage.MediaButtons(ii).RTD2_Subscription <> "" AndAlso _
                            glob_ButtonPage.MediaButtons(ii).RTD2_Subscription.Trim.ToUpper = sSelectedKey Then
                                ' Add it to the list
                                Dim ButtonFile As New IO.FileInfo(glob_ButtonPage.MediaButtons(ii).SRC_Path.Trim)
                                If ButtonFile IsNot Nothing Then
                                    lstCurrentButtons.Items.Add("Item[" & ii.ToString & "] SourceFile: " & ButtonFile.Name)
                                End If
                            End If
                        End If
                    Next ii
                End If
            End If  '  <=========================== END Option Buttons
        End If

    End Sub


    Private Sub lstCurrentButtons_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lstCurrentButtons.SelectedIndexChanged
        ' This keeps the edit button tied to whether a button line is selected.
        If lstCurrentButtons.SelectedIndex >= 0 Then
            btnEditSelected.Visible = True
        Else
            btnEditSelected.Visible = False
        End If

    End Sub

    Private Sub btnEditSelected_Click(sender As System.Object, e As System.EventArgs) Handles btnEditSelected.Click
        If lstCurrentButtons.SelectedIndex >= 0 Then

            Dim iValue As Integer = -1
            Dim iEndchar As Integer = -1
            ' The text parsed here is the line built in lstAvailableHotKeys_SelectedIndexChanged.
            Dim sValue As String = lstCurrentButtons.Items(lstCurrentButtons.SelectedIndex).ToString.Trim

            ' Find an Integer looking like [00]----- it becomes 0 (From String Value "00")

            If sValue.Contains("[") And sValue.Contains("]") Then
                ' For "Item[12] SourceFile: a.mp3", "[" is at 4, so iValue is 5. The "]" is found
                ' at 7, and Substring(5, 2) gives "12".
                iValue = sValue.IndexOf("[") + 1
                If iValue >= 1 Then
                    iEndchar = sValue.IndexOf("]", iValue)
                    ' Empty brackets "[]" make iEndchar equal iValue, so nothing is parsed.
                    If iEndchar > iValue Then
                        Dim sString As String = String.Empty

                        Try
                            sString = sValue.Substring(iValue, iEndchar - iValue)

                        Catch ex As Exception
                            sString = String.Empty
                        End Try
                        ' A non-numeric or empty extract leaves the click doing nothing except
                        ' hiding the edit button.
                        If IsNumeric(sString) Then
                            Dim iNum As Integer = CInt(sString)
                            If rbHotKeys.Checked Then
                                If glob_ButtonPage IsNot Nothing AndAlso _
                                glob_ButtonPage.MediaButtons IsNot Nothing AndAlso _
                                Not glob_ButtonPage.MediaButtons(iNum) Is Nothing Then
                                    ' Linked sources open their own properties dialog. Other types
                                    ' go to the media button options dialog.
                                    If glob_ButtonPage.MediaButtons(iNum).SRC_Type = clsMediaButton.SRCTypes.Linked Then
                                        'Linked File
                                        Using dia As New diaLinkedProperties
                                            'Pass in the select item
                                            dia.Initialize(iNum)
                                            dia.ShowDialog(Me)
                                            dia.Dispose()
                                        End Using
                                    Else
                                        'Item is not linked File
                                        Using dia As New diaMediaBtnOptions
                                            ' The index and type are set before MatchToButton,
                                            ' which runs before the dialog is shown.
                                            dia.iSelectedBtn = iNum
                                            dia.SelectedType = glob_ButtonPage.MediaButtons(iNum).SRC_Type
                                            dia.MatchToButton()
                                            dia.ShowDialog(Me)
                                            dia.Dispose()
                                        End Using
                                    End If
                                End If
                            ElseIf rbRTD1_Events.Checked Then
                                ' Confirm
                                Dim dia As New diaMsgBox("Clear Data Subscription?", "Confirm", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                                ' In the RTD modes, "edit" means clearing the button's
                                ' subscription after the user confirms.
                                Dim result As DialogResult = dia.ShowDialog(Me)
                                dia.Dispose()
                                ' Either OK or Yes counts as consent, whichever the message box
                                ' returns.
                                If result = Windows.Forms.DialogResult.OK Or result = Windows.Forms.DialogResult.Yes Then
                                    ' Clear the subscription
                                    If Not glob_ButtonPage Is Nothing AndAlso _
                                        Not glob_ButtonPage.MediaButtons Is Nothing AndAlso _
                                        Not glob_ButtonPage.MediaButtons(iNum) Is Nothing Then
                                        ' The change is written straight to the shared button
                                        ' object. The list is not rebuilt, so the button stays
                                        ' listed until the entry is selected again.
                                        glob_ButtonPage.MediaButtons(iNum).RTD1_Subscription = ""
                                    End If
                                End If
                            ElseIf rbRTD2_Events.Checked Then
                                ' Confirm
                                Dim dia As New diaMsgBox("Clear Data Subscription?", "Confirm", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                                Dim result As DialogResult = dia.ShowDialog(Me)
                                dia.Dispose()
                                If result = Windows.Forms.DialogResult.OK Or result = Windows.Forms.DialogResult.Yes Then
                                    ' Clear the subscription
                                    If Not glob_ButtonPage Is Nothing AndAlso _
                                        Not glob_ButtonPage.MediaButtons Is Nothing AndAlso _
                                        Not glob_ButtonPage.MediaButtons(iNum) Is Nothing Then
                                        ' This clears the second source's subscription in the same
                                        ' way, with the same list behaviour.
                                        glob_ButtonPage.MediaButtons(iNum).RTD2_Subscription = ""
                                    End If

                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' The button is hidden after every click, even when no index was parsed; selecting a line
        ' shows it again.
        btnEditSelected.Visible = False
    End Sub

    ''' <summary>
    ''' Changes made while the form is open are already applied to the shared buttons, so closing
    ''' here only dismisses the form.
    ''' </summary>
    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
        Me.Close()

    End Sub

    ''' <summary>
    ''' Cancel closes the same way as OK; a subscription cleared earlier stays cleared.
    ''' </summary>
    Private Sub Cancel_Button_Click(sender As System.Object, e As System.EventArgs) Handles Cancel_Button.Click
        Me.Close()

    End Sub

    ''' <summary>
    ''' One handler serves all three radio buttons. A switch raises CheckedChanged on both the
    ''' button losing its check and the one gaining it, and each run rebuilds the lists from empty.
    ''' </summary>
    Private Sub rb_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbHotKeys.CheckedChanged, rbRTD1_Events.CheckedChanged, rbRTD2_Events.CheckedChanged
        'Radio button changed, Repopulate Available list
        lstAvailableHotKeys.Items.Clear()
        lstCurrentButtons.Items.Clear()

        If rbHotKeys.Checked Then
            Populate_HotKeys()
            ' Update forces an immediate repaint of the refilled list.
            Me.Update()
        ElseIf rbRTD1_Events.Checked Then
            Populate_RTD1_Events()
            Me.Update()
        ElseIf rbRTD2_Events.Checked Then
            Populate_RTD2_Events()
            Me.Update()
        End If

    End Sub

    Private Sub Populate_HotKeys()
        ' Codes 48 to 57 add "0" to "9", then codes 65 to 90 add "A" to "Z", giving 36 upper-case
        ' entries that match the upper-cased HotKeyChar comparison.
        Dim ii As Integer = 48
        Do
            Try
                lstAvailableHotKeys.Items.Add(Chr(ii))
            Catch ex As Exception
                ' dont add it
            End Try
            ii = ii + 1
        Loop Until ii > 57
        ii = 65
        Do
            Try
                lstAvailableHotKeys.Items.Add(Chr(ii))
            Catch ex As Exception
                ' dont add it
            End Try
            ii = ii + 1
        Loop Until ii > 90

    End Sub
    Private Sub Populate_RTD1_Events()
        lstAvailableHotKeys.Items.Clear()

        ' The event names come from the external data control on frmUI. If that control or its
        ' array is missing or empty, the list stays empty.
        If frmUI.UcExternalData1 IsNot Nothing AndAlso _
        frmUI.UcExternalData1.Available_Data_Events IsNot Nothing AndAlso _
        frmUI.UcExternalData1.Available_Data_Events.Length > 0 Then
            Dim s As String = ""
            For Each s In frmUI.UcExternalData1.Available_Data_Events
                Try
                    ' Each name added here becomes a key matched, trimmed and upper-cased, against
                    ' RTD1_Subscription.
                    lstAvailableHotKeys.Items.Add(s)
                Catch ex As Exception
                    'Do not add it
                End Try
            Next

        End If
    End Sub
    Private Sub Populate_RTD2_Events()
        lstAvailableHotKeys.Items.Clear()

        ' This follows the same rule as the first source, reading UcExternalData2; its names are
        ' matched against RTD2_Subscription.
        If frmUI.UcExternalData2 IsNot Nothing AndAlso _
        frmUI.UcExternalData2.Available_Data_Events IsNot Nothing AndAlso _
        frmUI.UcExternalData2.Available_Data_Events.Length > 0 Then
            Dim s As String = ""
            For Each s In frmUI.UcExternalData2.Available_Data_Events
                Try
                    lstAvailableHotKeys.Items.Add(s)
                Catch ex As Exception
                    'Do not add it
                End Try
            Next

        End If
    End Sub
End Class
