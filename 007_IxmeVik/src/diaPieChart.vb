' Lets the user set up to five pie slices, each with a color and a variable, and hands them to the
' caller through the public Slices array. On load, each of the five combo boxes gets the same list
' of variable descriptions. Clicking a color box opens the shared ColorDialog1, and each Show
' button reveals the next slice group only when the previous slice is enabled. OK builds a Slice
' for each enabled slice that has a variable chosen, then closes with DialogResult.OK. Cancel
' closes without writing to Slices, so the caller should read Slices only after an OK result.
Imports IxmeVik.clsPieChart
Imports IxmeVik.clsWebVBLs.classVBL
Imports System.Windows.Forms.Application

Public Class diaPieChart

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Slices is filled before DialogResult is set and the form closes, so it is complete by
        ' the time ShowDialog returns OK to the caller.
        CountEnabled()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    'count enabled slices
    Private Sub CountEnabled()
        Dim i As Integer
        ' Each pass handles one slice, and slice i is stored at Slices(i - 1). A slice that is
        ' unchecked or has no variable leaves its slot as it was, which is Nothing on a new
        ' dialog.
        For i = 1 To 5
            Select Case i
                Case 1
                    'issue slice 1
                    If chk_Enable1.Checked AndAlso cbox_UsrVbls1.SelectedIndex >= 0 Then
                        Slices(0) = New Slice
                        With Slices(0)
                            .SliceColor = picColor1.BackColor
                            ' A slice with no variable picked is not built. The list position is
                            ' the GetVBL index, as GetVBL returns a variable for every index.
                            .SliceWebVBLSrc = cbox_UsrVbls1.SelectedIndex
                        End With
                    End If

                Case 2
                    'issue slice 2
                    If chk_Enable2.Checked AndAlso cbox_UsrVbls2.SelectedIndex >= 0 Then
                        Slices(1) = New Slice
                        With Slices(1)
                            .SliceColor = picColor2.BackColor
                            .SliceWebVBLSrc = cbox_UsrVbls2.SelectedIndex
                        End With

                    End If

                Case 3
                    'issue slice 3
                    If chk_Enable3.Checked AndAlso cbox_UsrVbls3.SelectedIndex >= 0 Then
                        Slices(2) = New Slice
                        With Slices(2)
                            .SliceColor = picColor3.BackColor
                            .SliceWebVBLSrc = cbox_UsrVbls3.SelectedIndex
                        End With

                    End If

                Case 4
                    'issue slice 4
                    If chk_Enable4.Checked AndAlso cbox_UsrVbls4.SelectedIndex >= 0 Then
                        Slices(3) = New Slice
                        With Slices(3)
                            .SliceColor = picColor4.BackColor
                            .SliceWebVBLSrc = cbox_UsrVbls4.SelectedIndex
                        End With

                    End If

                Case 5
                    'issue slice 5
                    If chk_Enable5.Checked AndAlso cbox_UsrVbls5.SelectedIndex >= 0 Then
                        Slices(4) = New Slice
                        With Slices(4)
                            .SliceColor = picColor5.BackColor
                            .SliceWebVBLSrc = cbox_UsrVbls5.SelectedIndex
                        End With

                    End If
            End Select
        Next
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picColor1.Click

        ' One ColorDialog1 serves all five color boxes, so it opens on whatever color was picked
        ' last.
        Dim ds As DialogResult = ColorDialog1.ShowDialog()
        If ds = Windows.Forms.DialogResult.OK Then
            ' The box's BackColor is the only record of the chosen color, and CountEnabled reads
            ' it from there. If the dialog is cancelled, the color stays as it was.
            picColor1.BackColor = ColorDialog1.Color
        End If
    End Sub

    Private Sub picColor2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picColor2.Click

        Dim ds As DialogResult = ColorDialog1.ShowDialog()
        If ds = Windows.Forms.DialogResult.OK Then
            picColor2.BackColor = ColorDialog1.Color
        End If
    End Sub

    Private Sub picColor3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picColor3.Click

        Dim ds As DialogResult = ColorDialog1.ShowDialog()
        If ds = Windows.Forms.DialogResult.OK Then
            picColor3.BackColor = ColorDialog1.Color
        End If
    End Sub

    Private Sub picColor4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picColor4.Click

        Dim ds As DialogResult = ColorDialog1.ShowDialog()
        If ds = Windows.Forms.DialogResult.OK Then
            picColor4.BackColor = ColorDialog1.Color
        End If
    End Sub

    Private Sub picColor5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picColor5.Click

        Dim ds As DialogResult = ColorDialog1.ShowDialog()
        If ds = Windows.Forms.DialogResult.OK Then
            picColor5.BackColor = ColorDialog1.Color
        End If
    End Sub

    Private Sub diaPieChart_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        showWebVBLs()
    End Sub

    Private Sub showWebVBLs()
        Dim i As Integer
        Dim vbl As New clsWebVBLs.classVBL

        ' All five combo boxes are shown whether or not their slice group is visible yet.
        cbox_UsrVbls1.Visible = True
        cbox_UsrVbls2.Visible = True
        cbox_UsrVbls3.Visible = True
        cbox_UsrVbls4.Visible = True
        cbox_UsrVbls5.Visible = True

        ' Indexes 0 to 32 are looked up, which is 33 calls, and any index that returns Nothing
        ' adds no item.
        For i = 0 To 32
            vbl = vbl.GetVBL(i)

            If vbl IsNot Nothing Then
                ' The same description goes into all five boxes in the same order, so a given
                ' SelectedIndex names the same variable in every box.
                cbox_UsrVbls1.Items.Add(vbl.VBLDesc)
                cbox_UsrVbls2.Items.Add(vbl.VBLDesc)
                cbox_UsrVbls3.Items.Add(vbl.VBLDesc)
                cbox_UsrVbls4.Items.Add(vbl.VBLDesc)
                cbox_UsrVbls5.Items.Add(vbl.VBLDesc)
            End If
        Next


    End Sub

    Private Sub btnShow2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShow2.Click
        ' Slice 2 can only be revealed once slice 1 is checked. The Show buttons below follow the
        ' same chain, so slice n + 1 needs slice n to be checked.
        If chk_Enable1.Checked Then gbox_Slice2.Visible = True
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShow3.Click
        If chk_Enable2.Checked Then gbox_Slice3.Visible = True
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShow4.Click
        If chk_Enable3.Checked Then gbox_Slice4.Visible = True
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShow5.Click
        If chk_Enable4.Checked Then gbox_Slice5.Visible = True
    End Sub

    ''' <summary>
    ''' Upper bound 4 gives five slots, 0 through 4, one for each slice group on the form.
    ''' </summary>
    Public Slices(4) As Slice
End Class
