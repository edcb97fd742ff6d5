' Implements a modal dialog for picking one name from a roster. The caller must pass the names to
' LoadRoster before showing the dialog. Each edit to the filter box rebuilds the list from that
' stored roster and selects the first match. Up and Down move the selection, while Enter or OK
' store the chosen name in sSelectedName and close with OK. Cancel clears the name.
Option Explicit On
Option Infer Off

Public Class diaSelectPlayer
    ''' <summary>
    ''' The caller reads this after the dialog closes; it is empty after Cancel, or after OK or
    ''' Enter with no row selected.
    ''' </summary>
    Public sSelectedName As String = ""
    Private lFullRoster As New List(Of String)

    Private Sub OK_Button_Click_1(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
        SaveSelectedItem()
    End Sub


    Private Sub Cancel_Button_Click_1(sender As System.Object, e As System.EventArgs) Handles Cancel_Button.Click
        sSelectedName = ""
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub diaSelectPlayer_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        txtFilterNames.Focus()
    End Sub

    ''' <summary>
    ''' Returns False and adds nothing for a null or empty roster. Otherwise it keeps the caller's
    ''' list as the filter source, and because Sorted stays True, rows added later while filtering
    ''' are also kept in alphabetical order.
    ''' </summary>
    Public Function LoadRoster(ByVal Roster As List(Of String)) As Boolean
        If Roster Is Nothing Then Return False
        If Roster.Count <= 0 Then Return False
        lFullRoster = Roster
        Dim bAns As Boolean = True
        For Each sString As String In lFullRoster
            lstRosterNames.Items.Add(sString)
        Next
        lstRosterNames.Sorted = True
        Return bAns
    End Function

    Private Sub SaveSelectedItem()
        If lstRosterNames.SelectedIndex <> -1 Then
            sSelectedName = lstRosterNames.Items.Item(lstRosterNames.SelectedIndex).ToString
        Else
            sSelectedName = ""
        End If
        ' The result is OK even with nothing selected, so callers should check sSelectedName for
        ' emptiness.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub


    Private Sub txtFilterNames_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles txtFilterNames.KeyDown
        If e.KeyCode = Keys.Enter Then
            SaveSelectedItem()
        ElseIf e.KeyCode = Keys.Down Then
            MoveSelectionDown()
        ElseIf e.KeyCode = Keys.Up Then
            MoveSelectionUp()
        End If
    End Sub

    Private Sub MoveSelectionDown()
        Dim idx As Integer

        idx = lstRosterNames.SelectedIndex
        ' With no selection (-1) the arrow keys do nothing.
        If idx > -1 Then
            ' dont exceed the list count boundary
            If idx < lstRosterNames.Items.Count - 1 Then
                lstRosterNames.SelectedIndex = idx + 1
            End If
        End If
        idx = 0
    End Sub

    Private Sub MoveSelectionUp()
        Dim idx As Integer

        idx = lstRosterNames.SelectedIndex
        If idx > -1 Then
            ' Dont go less than 
            If idx >= 1 Then
                If lstRosterNames.Items.Count >= idx + 1 Then
                    lstRosterNames.SelectedIndex = idx - 1
                End If

            End If
        End If
        idx = 0
    End Sub

    Private Sub txtFilterNames_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtFilterNames.TextChanged
        Dim iIndex As Integer

        ' A return of 0 selects the alphabetically first match; e.g. "an" over Anna, Bob, Dan
        ' leaves Anna and Dan, with Anna selected.
        iIndex = FindMyString(txtFilterNames.Text)
        If iIndex > -1 Then
            If lstRosterNames.Items.Count >= iIndex + 1 Then
                lstRosterNames.SelectedIndex = iIndex    ' Select the current index
            End If
        Else
            Me.Text = "NOTHING"
        End If
    End Sub
    Private Function FindMyString(ByVal searchString As String) As Integer
        Dim result As Integer

        ' This is a case-insensitive substring match, and an empty filter matches every name,
        ' which restores the full roster.
        Dim listResults = From x In lFullRoster Where x.ToString.IndexOf(searchString, StringComparison.CurrentCultureIgnoreCase) >= 0
        lstRosterNames.BeginUpdate()
        lstRosterNames.Items.Clear()

        For Each item As Object In listResults
            lstRosterNames.Items.Add(item.ToString)
        Next

        lstRosterNames.EndUpdate()
        ' Otherwise result keeps its default of 0, meaning the first row.
        If lstRosterNames.Items.Count = 0 Then result = -1

        Return result
    End Function

End Class
