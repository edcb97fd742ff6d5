Option Strict On

Public Class diaRTDSubscribe

    ''' <summary>
    ''' Stays -1 unless the caller sets it before showing; then nothing is loaded and OK saves
    ''' nothing.
    ''' </summary>
    Public iSelectedBtn As Integer = -1 'ID of the button to edits.

    Private tmpMdaBtn As clsMediaButton ' MediaButton to edit.

    'OK Button
    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click

        'Check if edit was sucessfull.
        If tmpMdaBtn IsNot Nothing AndAlso iSelectedBtn > -1 Then

            ' When this list has no items the stored RTD1 subscription is left unchanged rather
            ' than cleared, so an unavailable source never wipes it.
            If tmpMdaBtn IsNot Nothing And cbox_Data1.Items.Count > 0 Then
                ' No selection, either never made or cleared with the X button, is saved as an
                ' empty string, which removes the subscription.
                If cbox_Data1.SelectedIndex < 0 Then
                    tmpMdaBtn.RTD1_Subscription = ""
                Else
                    tmpMdaBtn.RTD1_Subscription = cbox_Data1.SelectedItem.ToString()
                End If
            End If

            ' Same rule as RTD1: an empty list keeps the stored RTD2 subscription.
            If tmpMdaBtn IsNot Nothing And cbox_Data2.Items.Count > 0 Then
                If cbox_Data2.SelectedIndex < 0 Then
                    tmpMdaBtn.RTD2_Subscription = ""
                Else
                    tmpMdaBtn.RTD2_Subscription = cbox_Data2.SelectedItem.ToString()
                End If
            End If

            'Update the button.
            glob_ButtonPage.MediaButtons(iSelectedBtn) = tmpMdaBtn
        End If

        ' OK is returned even when no button was found and nothing was saved.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    'Cancel Button
    Private Sub Cancel_Button_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub diaRTDSubscribe_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        'First find the media button associated with the ID.
        If FindMediaBtn() Then

            ShowExternalOptions() ' Shows or hides external data options based on which RTD's have a connection method configured.

            If tmpMdaBtn IsNot Nothing Then
                'Show the media buttons current subscription to RTD1
                If Not String.IsNullOrEmpty(tmpMdaBtn.RTD1_Subscription.Trim()) Then
                    ' Runs after ShowExternalOptions has filled the lists, because the selection
                    ' can only match an item already added.
                    cbox_Data1.SelectedItem = tmpMdaBtn.RTD1_Subscription.Trim()
                End If

                'Show the media buttons current subscription to RTD2
                If Not String.IsNullOrEmpty(tmpMdaBtn.RTD2_Subscription.Trim()) Then
                    cbox_Data2.SelectedItem = tmpMdaBtn.RTD2_Subscription.Trim()
                End If

            End If

        End If

    End Sub

    Private Function FindMediaBtn() As Boolean

        ' Rejects negative IDs and 255; the length check below then blocks IDs past the array end,
        ' e.g. length 10 accepts 0 to 9.
        If iSelectedBtn < 0 Or iSelectedBtn = 255 Then Return False

        'Just a quick validation, no need to loop every index in the MediaButtons() array
        If glob_ButtonPage.MediaButtons.Length < iSelectedBtn + 1 Then Return False

        'Since it passes validation, set tmpMdaBtn to the associated media button.
        tmpMdaBtn = glob_ButtonPage.MediaButtons(iSelectedBtn)

        If tmpMdaBtn IsNot Nothing Then
            Return True
        Else
            Return False
        End If

    End Function

    'Enables/disables options and fills the combobox with available RTD data.
    Private Sub ShowExternalOptions()

        'RTD 1
        If frmUI.UcExternalData1._ConMeth.Method = IxmeVik.clsExternalDataCtrl.ConnectMethod.Disabled Then
            ' Hidden when the source is disabled, but its list is still filled below.
            cbox_Data1.Visible = False : btnRemoveRTD1_Subscription.Visible = False
        Else
            cbox_Data1.Visible = True : btnRemoveRTD1_Subscription.Visible = True
        End If

        'RTD 2
        If frmUI.UcExternalData2._ConMeth.Method = IxmeVik.clsExternalDataCtrl.ConnectMethod.Disabled Then
            cbox_Data2.Visible = False : btnRemoveRTD2_Subscription.Visible = False
        Else
            cbox_Data2.Visible = True : btnRemoveRTD2_Subscription.Visible = True
        End If

        '==== Start filling combox from RTD controls =====

        '-- #1
        If frmUI.UcExternalData1.Available_Data_Events IsNot Nothing Then
            Dim s As String() = frmUI.UcExternalData1.Available_Data_Events
            If s IsNot Nothing AndAlso s.Length > 0 Then
                For Each sName In s
                    ' Null names are skipped so ToString on the selected item is never called on a
                    ' null.
                    If sName IsNot Nothing Then
                        cbox_Data1.Items.Add(sName)
                    End If
                Next sName
            End If
        End If

        '-- #2
        If frmUI.UcExternalData2.Available_Data_Events IsNot Nothing Then
            Dim s As String() = frmUI.UcExternalData2.Available_Data_Events
            If s IsNot Nothing AndAlso s.Length > 0 Then
                For Each sName In s
                    If sName IsNot Nothing Then
                        cbox_Data2.Items.Add(sName)
                    End If
                Next sName
            End If
        End If

    End Sub

    Private Sub btnRemoveRTD2_Subscription_Click(sender As Object, e As EventArgs) Handles btnRemoveRTD2_Subscription.Click
        cbox_Data2.SelectedIndex = -1
    End Sub

    Private Sub btnRemoveRTD1_Subscription_Click(sender As Object, e As EventArgs) Handles btnRemoveRTD1_Subscription.Click
        cbox_Data1.SelectedIndex = -1
    End Sub

End Class
