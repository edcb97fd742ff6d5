''' <summary>
''' A dialog that edits the four RTD subscription strings of one media button, chosen by index
''' through iSelectedBtn. When shown, it fetches that button from glob_ButtonPage.MediaButtons and
''' shows or hides each combo box and its remove button by the connection method of the matching
''' external data control. It then fills each box with that control's available events and
''' preselects the stored subscription. OK writes the four selections onto the same button object
''' and puts it back at its index; Cancel only closes. iSelectedBtn must be set before the dialog is
''' shown, because the Shown handler reads it.
''' </summary>
Public Class diaRTDSubscribe

    ''' <summary>
    ''' Index into glob_ButtonPage.MediaButtons; -1 means no button is selected.
    ''' </summary>
    Public iSelectedBtn As Integer = -1

    ''' <summary>
    ''' Set only by FindMediaBtn; while it is Nothing, OK skips the write-back.
    ''' </summary>
    Private tmpMdaBtn As clsMediaButton

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If tmpMdaBtn IsNot Nothing AndAlso iSelectedBtn > -1 Then
            ' Each lambda assigns one property, so one helper serves all four slots.
            SetRTDSubscription(tmpMdaBtn, cbox_Data1, Sub(v As String)
                                                          tmpMdaBtn.RTD1_Subscription = v
                                                      End Sub)
            SetRTDSubscription(tmpMdaBtn, cbox_Data2, Sub(v As String)
                                                          tmpMdaBtn.RTD2_Subscription = v
                                                      End Sub)
            SetRTDSubscription(tmpMdaBtn, cbox_Data3, Sub(v As String)
                                                          tmpMdaBtn.RTD3_Subscription = v
                                                      End Sub)
            SetRTDSubscription(tmpMdaBtn, cbox_Data4, Sub(v As String)
                                                          tmpMdaBtn.RTD4_Subscription = v
                                                      End Sub)
            glob_ButtonPage.MediaButtons(iSelectedBtn) = tmpMdaBtn
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub SetRTDSubscription(ByVal button As clsMediaButton, ByVal comboBox As ComboBox, ByVal setPropertyAction As Action(Of String))
        ' A box with no items leaves the stored subscription unchanged. A box with items but no
        ' selection, for example after its remove button, writes an empty string.
        If button IsNot Nothing AndAlso comboBox.Items.Count > 0 Then
            Dim sValue As String = If(comboBox.SelectedIndex < 0, "", comboBox.SelectedItem.ToString)
            setPropertyAction.Invoke(sValue)
        End If
    End Sub
    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub diaRTDSubscribe_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Boxes are filled before any selection is made, because SelectSubscription searches the
        ' items already in each box.
        If FindMediaBtn() Then
            ShowExternalOptions()
            If tmpMdaBtn IsNot Nothing Then
                SelectSubscription(cbox_Data1, tmpMdaBtn.RTD1_Subscription)
                SelectSubscription(cbox_Data2, tmpMdaBtn.RTD2_Subscription)
                SelectSubscription(cbox_Data3, tmpMdaBtn.RTD3_Subscription)
                SelectSubscription(cbox_Data4, tmpMdaBtn.RTD4_Subscription)
            End If
        End If
    End Sub
    Private Sub SelectSubscription(ByVal comboBox As ComboBox, ByVal sSubscription As String)
        If Not String.IsNullOrWhiteSpace(sSubscription) Then
            Dim sTrimmed As String = sSubscription.Trim

            ' A stored "NOTSET", in any letter case, leaves the box with nothing selected.
            If Not String.Equals(sTrimmed, "NOTSET", StringComparison.OrdinalIgnoreCase) Then
                For idx As Integer = 0 To comboBox.Items.Count - 1
                    ' Both sides are trimmed and compared without case, so a stored " price "
                    ' selects an item "Price".
                    If comboBox.Items(idx) IsNot Nothing AndAlso String.Equals(comboBox.Items(idx).ToString.Trim, sTrimmed, StringComparison.OrdinalIgnoreCase) Then
                        comboBox.SelectedIndex = idx
                        Return
                    End If
                Next
                ' If nothing matches, the stored value is appended and selected so it stays
                ' visible. An empty box gets nothing, which also lets SetRTDSubscription keep the
                ' stored value.
                If comboBox.Items.Count > 0 Then
                    '   adding some value, for visual validation.
                    comboBox.SelectedIndex = comboBox.Items.Add(sTrimmed)
                End If
            End If
        End If
    End Sub
    Private Function FindMediaBtn() As Boolean
        FindMediaBtn = False
        ' Negative indexes and 255 are treated as no selection.
        If iSelectedBtn < 0 Or iSelectedBtn = 255 Then
            Exit Function
        End If
        ' Bounds check: with 4 buttons, index 3 passes (4 >= 4) and index 4 fails, leaving
        ' tmpMdaBtn unset.
        If glob_ButtonPage.MediaButtons.Length >= iSelectedBtn + 1 Then
            tmpMdaBtn = glob_ButtonPage.MediaButtons(iSelectedBtn)
            FindMediaBtn = tmpMdaBtn IsNot Nothing
        End If
    End Function
    Private Sub ShowExternalOptions()
        SetRTDControlsVisibility(frmUI.UcExternalData1._ConMeth.Method, cbox_Data1, btnRemoveRTD1_Subscription)
        SetRTDControlsVisibility(frmUI.UcExternalData2._ConMeth.Method, cbox_Data2, btnRemoveRTD2_Subscription)
        SetRTDControlsVisibility(frmUI.UcExternalData3._ConMeth.Method, cbox_Data3, btnRemoveRTD3_Subscription)
        SetRTDControlsVisibility(frmUI.UcExternalData4._ConMeth.Method, cbox_Data4, btnRemoveRTD4_Subscription)

        PopulateComboBox(frmUI.UcExternalData1.Available_Data_Events, cbox_Data1)
        PopulateComboBox(frmUI.UcExternalData2.Available_Data_Events, cbox_Data2)
        PopulateComboBox(frmUI.UcExternalData3.Available_Data_Events, cbox_Data3)
        PopulateComboBox(frmUI.UcExternalData4.Available_Data_Events, cbox_Data4)
    End Sub
    Private Sub SetRTDControlsVisibility(ByVal connectionMethod As ucExternalData.ConnectionMethod.ConMethods,
                                         ByVal comboBox As ComboBox, ByVal removeButton As Button)
        ' Only the disabled method hides the pair; every other method shows it.
        Select Case connectionMethod
            Case ucExternalData.ConnectionMethod.disabled
                comboBox.Visible = False
                removeButton.Visible = False
            Case Else
                comboBox.Visible = True
                removeButton.Visible = True
        End Select
    End Sub
    Private Sub PopulateComboBox(ByVal dataArray() As String, ByVal comboBox As ComboBox)
        ' Items are appended without removing duplicates, and null entries are skipped.
        If dataArray IsNot Nothing AndAlso dataArray.Length > 0 Then
            For Each eachString As String In dataArray
                If eachString IsNot Nothing Then
                    comboBox.Items.Add(eachString)
                End If
            Next
        End If
    End Sub
    Private Sub RemoveRTD1_Subscription(sender As Object, e As EventArgs) Handles _
            btnRemoveRTD1_Subscription.Click, btnRemoveRTD2_Subscription.Click, btnRemoveRTD3_Subscription.Click, btnRemoveRTD4_Subscription.Click

        ' One handler serves all four buttons and chooses the box by control name, so renaming a
        ' button in the designer silently disables it. Clearing the selection makes OK store an
        ' empty string for that slot.
        Select Case DirectCast(sender, Control).Name
            Case "btnRemoveRTD1_Subscription"
                cbox_Data1.SelectedIndex = -1
            Case "btnRemoveRTD2_Subscription"
                cbox_Data2.SelectedIndex = -1
            Case "btnRemoveRTD3_Subscription"
                cbox_Data3.SelectedIndex = -1
            Case "btnRemoveRTD4_Subscription"
                cbox_Data4.SelectedIndex = -1
        End Select
    End Sub
End Class
