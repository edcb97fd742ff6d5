''' <summary>
''' Edits one media button's schedule: whether it runs automatically, its start and end dates, a
''' daily time, and which weekdays it repeats on. The constructor loads an existing
''' clsMediaButton.clsSchedule into the pickers and day checkboxes, unpacking its recurrence number
''' bit by bit. On OK, after a confirmation box, the chosen values are copied into the public
''' Selected_ fields and DialogResult becomes OK, so the caller should read those fields only after
''' that result. When scheduling is unchecked, only Selected_IsScheduled is set on exit.
''' </summary>
Public Class diaMediaButtonSchedule

    ''' <summary>
    ''' Stays -1 unless the constructor sets it, and CollectScheduleInfo copies nothing while it is
    ''' negative.
    ''' </summary>
    Private iSelectedButton As Integer = -1
    Public Selected_IsScheduled As Boolean = False
    Public Selected_StartDate As DateTime
    Public Selected_EndDate As DateTime
    Public Selected_ExeTime As DateTime
    Public Selected_RecurCode As Integer = -1

    Public Sub New(iButtonIndex As Integer, btnSched As clsMediaButton.clsSchedule)
        InitializeComponent()
        iSelectedButton = iButtonIndex
        Me.chkItemIsScheduled.Checked = btnSched.IsScheduled
        Selected_IsScheduled = btnSched.IsScheduled
        If btnSched.IsScheduled Then
            Me.dtPicker_Start.Value = btnSched.StartDate
            Me.dtPicker_End.Value = btnSched.EndDate
            Me.dtPicker_Time.Value = btnSched.ExecueTime
            ' Bits 0 to 6 of the pattern map to Sunday through Saturday, so a pattern of 65 (1 +
            ' 64) checks Sunday and Saturday.
            Dim bitarray As New BitArray(BitConverter.GetBytes(btnSched.RecurPattern))
            Me.chKSunday.Checked = bitarray(0)
            Me.chkMonday.Checked = bitarray(1)
            Me.chkTuesday.Checked = bitarray(2)
            Me.chkWednesday.Checked = bitarray(3)
            Me.chkThursday.Checked = bitarray(4)
            Me.chkFriday.Checked = bitarray(5)
            Me.chkSaturday.Checked = bitarray(6)
        End If
    End Sub

    Private Sub OK_Button_Click_1(sender As Object, e As EventArgs) Handles OK_Button.Click

        If chkItemIsScheduled.Checked Then
            Dim msg As New diaMsgBox("Are you sure you want to schedule this button to run automatically?", "Confirm",
                               True, True, False, True, False, 1.0F, diaMsgBox.FontSize.Font_16)
            Dim dr = msg.ShowDialog(Me)
            msg.Dispose()
            ' Only OK or Yes confirms; any other answer leaves the dialog open for further
            ' editing.
            If dr = DialogResult.OK Or dr = DialogResult.Yes Then
                CollectScheduleInfo()
                Me.DialogResult = DialogResult.OK
                Me.Close()
            End If
        Else
            Dim msg As New diaMsgBox("Remove item schedule?", "Confirm",
                               True, True, False, True, False, 1.0F, diaMsgBox.FontSize.Font_16)
            Dim dr = msg.ShowDialog(Me)
            msg.Dispose()
            If dr = DialogResult.OK Or dr = DialogResult.Yes Then
                ' Only the flag changes here, so the date, time and recurrence fields keep their
                ' earlier values.
                Me.Selected_IsScheduled = False
                Me.DialogResult = DialogResult.OK
                Me.Close()
            End If
        End If

    End Sub
    Private Sub Cancel_Button_Click_1(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub CollectScheduleInfo()
        If iSelectedButton >= 0 Then
            Selected_StartDate = dtPicker_Start.Value
            Selected_EndDate = dtPicker_End.Value
            Selected_ExeTime = dtPicker_Time.Value
            Selected_RecurCode = ReturnRecurCode()
            Selected_IsScheduled = True
        End If
    End Sub
    Private Function ReturnRecurCode() As Integer
        ' Starts as 32 cleared bits, of which only the first seven are then set.
        Dim Bitarray As New BitArray(BitConverter.GetBytes(0))
        Bitarray(0) = chKSunday.Checked
        Bitarray(1) = chkMonday.Checked
        Bitarray(2) = chkTuesday.Checked
        Bitarray(3) = chkWednesday.Checked
        Bitarray(4) = chkThursday.Checked
        Bitarray(5) = chkFriday.Checked
        Bitarray(6) = chkSaturday.Checked
        Return getIntFromBitArray(Bitarray)
    End Function
    Private Function getIntFromBitArray(BA As BitArray) As Integer
        Dim val = 0
        For x = 0 To BA.Length - 1
            If BA.Item(x) = True Then
                ' Each checked day x adds 2^x, so the result ranges from 0 to 127; Monday and
                ' Friday give 2 + 32 = 34.
                val += Convert.ToInt16(Math.Pow(2, x))
            End If
        Next
        Return val
    End Function

    Private Sub diaMediaButtonSchedule_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Runs after the constructor has filled the pickers, and stops earlier dates from being
        ' picked.
        dtPicker_Start.MinDate = Date.Today
        dtPicker_End.MinDate = Date.Today
        dtPicker_Time.ShowUpDown = True
        dtPicker_Time.Format = DateTimePickerFormat.Custom
        ' Shows the time as a 24-hour spinner without a calendar drop-down.
        dtPicker_Time.CustomFormat = "H:mm"
    End Sub

    ''' <summary>
    ''' Setting Checked in the constructor also raises this, so the group boxes start enabled to
    ''' match the loaded schedule.
    ''' </summary>
    Private Sub chkItemIsScheduled_CheckedChanged(sender As Object, e As EventArgs) Handles chkItemIsScheduled.CheckedChanged
        If chkItemIsScheduled.Checked Then
            myGbxRecur.Enabled = True
            myGbxScheduleOptions.Enabled = True
        Else
            myGbxRecur.Enabled = False
            myGbxScheduleOptions.Enabled = False
        End If
    End Sub
End Class
