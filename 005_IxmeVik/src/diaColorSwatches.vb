''' <summary>
''' Lets the user pick one of the program's colour swatches (glob_ProgramSettings.iColorSwatches).
''' A click on a swatch closes the dialog with OK and leaves its index in SelectedColorIndex.
''' </summary>
Public Class diaColorSwatches

    ''' <summary>
    ''' Index into glob_ProgramSettings.iColorSwatches, or -1 when no swatch was picked.
    ''' </summary>
    Public SelectedColorIndex As Integer = -1

    Private Sub diaColorSwatches_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        flpSwatches.Controls.Clear()
        If glob_ProgramSettings Is Nothing OrElse glob_ProgramSettings.iColorSwatches Is Nothing Then Exit Sub

        For i As Integer = 0 To glob_ProgramSettings.iColorSwatches.Length - 1
            Dim lblSwatch As New Label
            lblSwatch.BackColor = Color.FromArgb(glob_ProgramSettings.iColorSwatches(i))
            lblSwatch.BorderStyle = BorderStyle.FixedSingle
            lblSwatch.Cursor = Cursors.Hand
            lblSwatch.Margin = New Padding(4)
            lblSwatch.Size = New Size(40, 40)
            lblSwatch.Tag = i
            AddHandler lblSwatch.Click, AddressOf lblSwatch_Click
            flpSwatches.Controls.Add(lblSwatch)
        Next
    End Sub

    Private Sub lblSwatch_Click(sender As Object, e As EventArgs)
        SelectedColorIndex = CInt(CType(sender, Label).Tag)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        SelectedColorIndex = -1
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
