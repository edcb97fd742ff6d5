''' <summary>
''' Dialog for choosing which real-time data event, from each of two external data sources, one
''' media button subscribes to. The caller sets iSelectedBtn before showing it. On Shown the button
''' is looked up in glob_ButtonPage. Each source's combo box is filled from its available events,
''' and a source's combo and remove button are hidden when it has no connection method. The button's
''' stored subscriptions are then preselected. OK writes the choices back to the button and its
''' array slot, while Cancel changes nothing.
''' </summary>
Public Class diaRTDSubscribe

    ''' <summary>
    ''' Index into glob_ButtonPage.MediaButtons; with -1 OK only closes the dialog.
    ''' </summary>
    Public iSelectedBtn As Integer = -1
    ''' <summary>
    ''' Stays Nothing when the lookup fails, which makes OK skip the write-back.
    ''' </summary>
    Private tmpMdaBtn As clsMediaButton

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        If Not tmpMdaBtn Is Nothing AndAlso iSelectedBtn > -1 Then
            ' A combo with no items keeps the button's existing subscription; a filled combo with
            ' nothing selected clears it to an empty string.
            If Not tmpMdaBtn Is Nothing And cbox_Data1.Items.Count > 0 Then
                If cbox_Data1.SelectedIndex < 0 Then
                    tmpMdaBtn.RTD1_Subscription = ""
                Else
                    tmpMdaBtn.RTD1_Subscription = cbox_Data1.SelectedItem.ToString
                End If
            End If
            If Not tmpMdaBtn Is Nothing And cbox_Data2.Items.Count > 0 Then
                If cbox_Data2.SelectedIndex < 0 Then
                    tmpMdaBtn.RTD2_Subscription = ""
                Else
                    tmpMdaBtn.RTD2_Subscription = cbox_Data2.SelectedItem.ToString
                End If
            End If
            ' Stores the edited button back into the same slot it was read from.
            glob_ButtonPage.MediaButtons(iSelectedBtn) = tmpMdaBtn
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub diaRTDSubscribe_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown

        ' On a failed lookup the combos stay empty and keep their designer visibility.
        If Not FindMediaBtn() Then Exit Sub

        ShowExternalOptions()

        If tmpMdaBtn Is Nothing Then Exit Sub

        ' Runs after ShowExternalOptions so the items exist to match; Trim requires the stored
        ' subscription to be non-Nothing.
        If Not String.IsNullOrEmpty(tmpMdaBtn.RTD1_Subscription.Trim) Then
            cbox_Data1.SelectedItem = tmpMdaBtn.RTD1_Subscription.Trim
        End If

        If Not String.IsNullOrEmpty(tmpMdaBtn.RTD2_Subscription.Trim) Then
            cbox_Data2.SelectedItem = tmpMdaBtn.RTD2_Subscription.Trim
        End If

    End Sub

    Private Function FindMediaBtn() As Boolean

        ' Index 255 is rejected the same as a negative one.
        If iSelectedBtn < 0 Or iSelectedBtn = 255 Then
            Return False
        End If

        ' With 4 buttons, indices 0 to 3 pass; index 4 gives 4 < 5 and fails.
        If glob_ButtonPage.MediaButtons.Length < iSelectedBtn + 1 Then Return False

        tmpMdaBtn = glob_ButtonPage.MediaButtons(iSelectedBtn)
        If tmpMdaBtn Is Nothing Then Return False

        Return True

    End Function

    Private Sub ShowExternalOptions()

        If frmUI.UcExternalData1._ConMeth.Method = ucExternalData.ConnectionMethod.ConMethods.NotSelected Then
            cbox_Data1.Visible = False
            btnRemoveRTD1_Subscription.Visible = False
        Else
            cbox_Data1.Visible = True
            btnRemoveRTD1_Subscription.Visible = True

        End If

        If frmUI.UcExternalData2._ConMeth.Method = ucExternalData.ConnectionMethod.ConMethods.NotSelected Then
            cbox_Data2.Visible = False
            btnRemoveRTD2_Subscription.Visible = False
        Else
            cbox_Data2.Visible = True
            btnRemoveRTD2_Subscription.Visible = True
        End If

        If frmUI.UcExternalData1.Available_Data_Events IsNot Nothing Then
            Dim Data1_Events() As String
            Data1_Events = frmUI.UcExternalData1.Available_Data_Events

            If Data1_Events IsNot Nothing Then
                If Data1_Events.Length > 0 Then

                    For Each s As String In Data1_Events
                        ' Nothing entries are skipped; the rest are appended in the source's
                        ' order.
                        If s IsNot Nothing Then cbox_Data1.Items.Add(s)
                    Next
                End If
            End If
        End If

        If frmUI.UcExternalData2.Available_Data_Events IsNot Nothing Then
            Dim Data2_Events() As String
            Data2_Events = frmUI.UcExternalData2.Available_Data_Events
            If Data2_Events IsNot Nothing Then
                If Data2_Events.Length > 0 Then

                    For Each s As String In Data2_Events
                        If s IsNot Nothing Then cbox_Data2.Items.Add(s)
                    Next
                End If
            End If
        End If
    End Sub

    Private Sub btnRemoveRTD2_Subscription_Click(sender As Object, e As System.EventArgs) Handles btnRemoveRTD2_Subscription.Click
        ' With the selection cleared, OK saves an empty RTD2 subscription if the combo has items.
        cbox_Data2.SelectedIndex = -1
    End Sub

    Private Sub btnRemoveRTD1_Subscription_Click(sender As Object, e As System.EventArgs) Handles btnRemoveRTD1_Subscription.Click
        cbox_Data1.SelectedIndex = -1
    End Sub
End Class
