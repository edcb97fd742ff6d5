''' <summary>
''' Lets the user choose one entry of the shared Displays array by its DisplayName. On Load the list
''' is refilled, and the caller reads lstbx_Displays.SelectedIndex afterwards, which Cancel resets
''' to -1.
''' </summary>
Public Class diaSelectDisplay

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Without a selection the form closes without setting an OK result.
        If lstbx_Displays.SelectedIndex <> -1 Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        lstbx_Displays.SelectedIndex = -1
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub diaSelectDisplay_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.InventoryDisplays()
    End Sub

    Private Sub InventoryDisplays()
        If Displays Is Nothing Then
            frm3DSurfaces.Show()
            Exit Sub
        End If

        lstbx_Displays.Items.Clear()
        Dim idx As Integer = 0
        For idx = 0 To Displays.Length - 1
            lstbx_Displays.Items.Add(Displays(idx).DisplayName)
        Next
        lstbx_Displays.SelectedIndex = 0
        lstbx_Displays.Focus()
        ' With a single display the choice is accepted automatically, and the form closes while it
        ' is still loading.
        If lstbx_Displays.Items.Count = 1 Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

End Class
