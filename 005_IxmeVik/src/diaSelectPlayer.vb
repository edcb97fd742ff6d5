''' <summary>
''' Lets the user pick one name from a roster in a modal dialog. The caller passes names to
''' LoadRoster, which keeps that list and shows its non-empty names sorted. Each edit of the filter
''' box rebuilds the list from the kept roster, showing only names that contain the typed text,
''' ignoring case, and selects the first match. Up and Down in the filter box move the list
''' selection, so focus can stay in the text box. Enter or OK stores the selected name in
''' sSelectedName and closes with OK; Cancel clears it.
''' </summary>
Public Class diaSelectPlayer
    ''' <summary>
    ''' Empty after Cancel, and also after OK with nothing selected, so callers should check for an
    ''' empty name as well as the dialog result.
    ''' </summary>
    Public sSelectedName As String = ""
    Private lFullRoster As New List(Of String)

    Private Sub OK_Button_Click_1(sender As Object, e As EventArgs) Handles OK_Button.Click
        SaveSelectedItem()
    End Sub

    Private Sub Cancel_Button_Click_1(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        sSelectedName = ""
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub diaSelectPlayer_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        txtFilterNames.Focus()
    End Sub

    Public Function LoadRoster(Roster As List(Of String)) As Boolean
        If Roster Is Nothing Then
            Return False
        End If

        If Roster.Count <= 0 Then
            Return False
        End If

        ' Holds the caller's own list, not a copy; FindMyString filters it on every keystroke.
        lFullRoster = Roster
        Dim sPlayerName As String = String.Empty
        Dim tempRoster As New ArrayList

        For Each sPlayerName In lFullRoster
            If sPlayerName Is Nothing = False AndAlso String.IsNullOrEmpty(sPlayerName) = False Then
                tempRoster.Add(sPlayerName)
            End If
        Next

        If tempRoster Is Nothing = False AndAlso tempRoster.Count > 0 Then
            tempRoster.Sort()
            lstRosterNames.Items.AddRange(tempRoster.ToArray())
        End If
        Return True
    End Function

    Private Sub SaveSelectedItem()
        ' SelectedIndex is -1 when no row is selected; the dialog still closes with OK.
        If lstRosterNames.SelectedIndex <> -1 Then
            sSelectedName = lstRosterNames.Items.Item(lstRosterNames.SelectedIndex).ToString
        Else
            sSelectedName = ""
        End If
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub txtFilterNames_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtFilterNames.KeyDown
        If e.KeyCode = Keys.Enter Then
            SaveSelectedItem()
        ElseIf e.KeyCode = Keys.Down Then
            MoveSelectionDown()
        ElseIf e.KeyCode = Keys.Up Then
            MoveSelectionUp()
        End If
    End Sub


    Private Sub MoveSelectionDown()
        Dim iTemp As Integer = lstRosterNames.SelectedIndex
        ' Does nothing when no row is selected or the last row is selected; with 3 rows, index 2
        ' stays 2.
        If iTemp > -1 AndAlso iTemp < lstRosterNames.Items.Count - 1 Then
            lstRosterNames.SelectedIndex = iTemp + 1
        End If
        iTemp = 0

    End Sub
    Private Sub MoveSelectionUp()
        Dim iTemp As Integer = lstRosterNames.SelectedIndex
        ' Moves only from index 1 or higher, so the first row stays selected.
        If iTemp > -1 AndAlso iTemp >= 1 AndAlso lstRosterNames.Items.Count >= iTemp + 1 Then
            lstRosterNames.SelectedIndex = iTemp - 1
        End If
        iTemp = 0
    End Sub

    Private Sub txtFilterNames_TextChanged(sender As Object, e As System.EventArgs) Handles txtFilterNames.TextChanged
        Dim iIndex As Integer = FindMyString(txtFilterNames.Text)
        ' FindMyString returns 0 whenever any name matches, so the alphabetically first match is
        ' selected; with no match the list is left empty.
        If iIndex > -1 AndAlso lstRosterNames.Items.Count >= iIndex + 1 Then
            lstRosterNames.SelectedIndex = iIndex
        End If
    End Sub

    Private Function FindMyString(searchString As String) As Integer

        ' The query runs in the loop below. An empty filter matches every non-empty name, because
        ' IndexOf with an empty search string returns 0.
        Dim listResults As Object = (From it In lFullRoster Where Not String.IsNullOrEmpty(it) AndAlso it.ToString().IndexOf(searchString, StringComparison.CurrentCultureIgnoreCase) >= 0 Order By it)

        ' Stops the list from repainting for each added item until EndUpdate.
        lstRosterNames.BeginUpdate()
        lstRosterNames.Items.Clear()

        Dim current As Object
        For Each current In listResults
            lstRosterNames.Items.Add(current.ToString())
        Next
        lstRosterNames.EndUpdate()

        If lstRosterNames.Items.Count > 0 Then
            Return 0
        Else
            Return -1
        End If
    End Function
End Class
