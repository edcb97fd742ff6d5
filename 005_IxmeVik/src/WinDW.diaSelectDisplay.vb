''' <summary>
''' Lets the user pick one entry from the shared Displays array, listed by DisplayName; a caller
''' reads the result from DialogResult and the list's SelectedIndex.
''' </summary>
Public Class diaSelectDisplay

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        ' Without a selection, DialogResult is left unset, so closing does not report OK.
        If lstbx_Displays.SelectedIndex <> -1 Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        ' Clearing the selection means a caller reading SelectedIndex after Cancel sees -1.
        lstbx_Displays.SelectedIndex = -1
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub diaSelectDisplay_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        InventoryDisplays()
    End Sub

    Private Sub InventoryDisplays()
        If Displays Is Nothing Then
            My.Forms.frm3DSurfaces.Show()
            Exit Sub
        End If
        lstbx_Displays.Items.Clear()
        Dim lngCounter As Integer = 0
        For lngCounter = 0 To Displays.Length - 1
            lstbx_Displays.Items.Add(Displays(lngCounter).DisplayName)
        Next
        lstbx_Displays.SelectedIndex = 0
        lstbx_Displays.Focus()
        ' With exactly one display there is nothing to choose, so it is accepted at load time.
        If lstbx_Displays.Items.Count = 1 Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

End Class
