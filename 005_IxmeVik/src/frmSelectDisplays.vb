''' <summary>
''' Lets the user pick an entry from the global Displays array and opens a frmTemplate editor
''' configured from that display's fields. Load fills the list box and preselects the first entry. A
''' caller can then pass a button tag to InitializeValues, which skips the choice when there is only
''' one display. Both paths show the editor modally and then dispose this form, and its Disposed
''' handler refreshes frmUI.
''' </summary>
Public Class frmSelectDisplays

    Public sSelectedDisplay As String
    Public iSelectedButtonTagNumber As Integer

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        If lstbx_Displays.SelectedIndex <> -1 Then
            ' The trimmed, upper-cased name goes to glob_GetIndexFromName, and the Displays entry
            ' at the index it returns supplies the sizes and flags passed to Set_child.
            sSelectedDisplay = lstbx_Displays.Text.Trim.ToUpper
            Dim i As Integer = glob_GetIndexFromName(sSelectedDisplay.Trim.ToUpper)

            Using Canvas As New frmTemplate
                Canvas.Set_child(Displays(i).Sign_Height, Displays(i).Sign_Width, sSelectedDisplay, iSelectedButtonTagNumber, Displays(i).ExternalScalerPreset, Displays(i).bLiveCapture, Displays(i).bAllowBGResize)
                Canvas.LoadTemplate_CreateTemplateFile("")
                Canvas.ShowDialog(Me)
                Canvas.Close()
                Canvas.Dispose()
            End Using

            ' Disposing after the modal editor returns raises Disposed, which runs frmUI.Update.
            Me.Dispose()
        Else
            MsgBox("A target display must be selected", MsgBoxStyle.Critical, "No Selection")
        End If
    End Sub

    Private Sub frmSelectDisplays_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        frmUI.Update()
    End Sub
    Private Sub frmSelectDisplays_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call InventoryDisplays()
    End Sub

    Private Sub InventoryDisplays()
        ' When Displays is Nothing the list stays empty, so Select shows the no-selection message.
        If Displays Is Nothing Then
            MsgBox("Please setup a display!", MsgBoxStyle.Critical, "No displays")
            Exit Sub
        End If

        lstbx_Displays.Items.Clear()
        Dim j As Integer = 0
        For j = 0 To Displays.Length - 1
            lstbx_Displays.Items.Add(Displays(j).DisplayName)
        Next
        ' With index 0 preselected, Select works without a click and InitializeValues can read
        ' lstbx_Displays.Text.
        lstbx_Displays.SelectedIndex = 0
    End Sub
    Public Sub InitializeValues(ByVal iSelectedButtonTag As Integer)
        iSelectedButtonTagNumber = iSelectedButtonTag

        ' This shortcut depends on Load having filled and preselected the list, so it needs to run
        ' after the form has loaded.
        If lstbx_Displays.Items.Count = 1 Then
            sSelectedDisplay = lstbx_Displays.Text.Trim.ToUpper
            Dim i As Integer = glob_GetIndexFromName(sSelectedDisplay.Trim.ToUpper)

            Using Canvas As New frmTemplate
                Canvas.Set_child(Displays(i).Sign_Height, Displays(i).Sign_Width, sSelectedDisplay, iSelectedButtonTagNumber, Displays(i).ExternalScalerPreset, Displays(i).bLiveCapture, Displays(i).bAllowBGResize)
                Canvas.LoadTemplate_CreateTemplateFile("")
                Canvas.ShowDialog(Me)
                Canvas.Close()
                Canvas.Dispose()
            End Using

            Me.Dispose()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Dispose already raises the Disposed handler, which calls frmUI.Update before this line
        ' runs.
        Me.Dispose()
        frmUI.Update()
    End Sub
End Class
