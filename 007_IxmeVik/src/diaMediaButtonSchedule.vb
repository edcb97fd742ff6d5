' A dialog that edits one media button's schedule and hands the result back through its public
' Selected_ fields. The constructor copies an existing schedule into the controls, turning the
' integer recurrence pattern into seven weekday checkboxes. OK asks for confirmation, then either
' copies the picker values and the rebuilt weekday code into the fields, or only clears the
' scheduled flag. The caller should read the fields once ShowDialog returns OK.
Option Strict Off

Public Class diaMediaButtonSchedule

    Private iSelectedButton As Integer = -1   'button index 
    ''Prep return data
    Public Selected_IsScheduled As Boolean = False
    Public Selected_StartDate As DateTime
    Public Selected_EndDate As DateTime
    Public Selected_ExeTime As DateTime
    ''' <summary>
    ''' Each weekday is one bit, with Sunday as bit 0 and Saturday as bit 6. The value stays -1
    ''' until a schedule is confirmed.
    ''' </summary>
    Public Selected_RecurCode As Integer = -1

    Public Sub New(ByVal iButtonIndex As Integer, ByVal btnSched As clsMediaButton.clsSchedule)
        ' This call is required by the designer.
        InitializeComponent()
        iSelectedButton = iButtonIndex

        ''Load controls
        chkItemIsScheduled.Checked = btnSched.IsScheduled
        Selected_IsScheduled = btnSched.IsScheduled

        If btnSched.IsScheduled Then
            dtPicker_Start.Value = btnSched.StartDate
            dtPicker_End.Value = btnSched.EndDate
            dtPicker_Time.Value = btnSched.ExecueTime
            ' On a little-endian machine, bit i of the array equals bit i of the pattern. For
            ' example, a pattern of 34 (2+32) checks Monday and Friday.
            Dim BA As New Collections.BitArray(BitConverter.GetBytes(btnSched.RecurPattern))
            chKSunday.Checked = BA(0)
            chkMonday.Checked = BA(1)
            chkTuesday.Checked = BA(2)
            chkWednesday.Checked = BA(3)
            chkThursday.Checked = BA(4)
            chkFriday.Checked = BA(5)
            chkSaturday.Checked = BA(6)
        End If
    End Sub

    Private Sub OK_Button_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        If chkItemIsScheduled.Checked Then
            Dim msg As New diaMsgBox("Are you sure you want to schedule this button to run automatically?", "Confirm", True, True, False, True, False, 1.0)
            Dim dr As DialogResult = msg.ShowDialog(Me)
            msg.Dispose()
            ' Any other answer leaves the dialog open and the fields unchanged.
            If dr = Windows.Forms.DialogResult.OK Or dr = Windows.Forms.DialogResult.Yes Then

                CollectScheduleInfo()
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        Else 'unscheduling
            Dim msg As New diaMsgBox("Remove item schedule?", "Confirm", True, True, False, True, False, 1.0)
            Dim dr As DialogResult = msg.ShowDialog(Me)
            msg.Dispose()
            If dr = Windows.Forms.DialogResult.OK Or dr = Windows.Forms.DialogResult.Yes Then
                ' Only the flag is cleared. The date, time and recurrence fields keep the values
                ' they already had.
                Me.Selected_IsScheduled = False
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        End If
    End Sub

    Private Sub Cancel_Button_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub CollectScheduleInfo()

        ' If the index is negative, nothing is copied, and Selected_IsScheduled keeps the value
        ' set in the constructor.
        If iSelectedButton >= 0 Then
            Me.Selected_StartDate = dtPicker_Start.Value
            Me.Selected_EndDate = dtPicker_End.Value
            Me.Selected_ExeTime = dtPicker_Time.Value
            Me.Selected_RecurCode = ReturnRecurCode()
            Me.Selected_IsScheduled = True
        End If


    End Sub

    Private Function ReturnRecurCode() As Integer


        ' This makes a 32-bit array with every bit false, so only the seven weekday bits can be
        ' set.
        Dim BA As New Collections.BitArray(BitConverter.GetBytes(0))
        BA(0) = chKSunday.Checked
        BA(1) = chkMonday.Checked
        BA(2) = chkTuesday.Checked
        BA(3) = chkWednesday.Checked
        BA(4) = chkThursday.Checked
        BA(5) = chkFriday.Checked
        BA(6) = chkSaturday.Checked

        Dim returnedRecurCode As Integer = 0
        returnedRecurCode = getIntFromBitArray(BA)
        Return returnedRecurCode

    End Function

    Private Function getIntFromBitArray(ByVal BA As Collections.BitArray) As Integer

        Dim results As Integer = 0
        ' This sums 2^pos for each set bit. For example, Monday and Friday give 2+32 = 34. Because
        ' only bits 0 to 6 are set, each term fits in Int16.
        For pos As Integer = 0 To BA.Length - 1
            If BA.Get(pos) Then
                results += Convert.ToInt16(Math.Pow(2, pos))
            End If
        Next
        Return results

    End Function

    Private Sub diaMediaButtonSchedule_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ''Setup date controls to ensures future dates
        dtPicker_Start.MinDate = DateTime.Today
        dtPicker_End.MinDate = DateTime.Today
        dtPicker_Time.ShowUpDown = True
        dtPicker_Time.Format = DateTimePickerFormat.Custom
        ' The time picker uses a spinner and a 24-hour hour:minute display.
        dtPicker_Time.CustomFormat = "H:mm"


    End Sub

    Private Sub chkItemIsScheduled_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkItemIsScheduled.CheckedChanged
        ' Both groups start disabled. Setting Checked in the constructor raises this event and
        ' enables them. Unchecking disables them again.
        If chkItemIsScheduled.Checked Then
            myGbxRecur.Enabled = True
            myGbxScheduleOptions.Enabled = True
        Else
            myGbxRecur.Enabled = False
            myGbxScheduleOptions.Enabled = False
        End If
    End Sub

End Class
