''' <summary>
''' On each timer tick, while enabled, the control scans glob_ButtonPage.MediaButtons and finds the
''' scheduled buttons that are due now. A button is due when today falls within its date range, its
''' weekday pattern matches and its hour:minute equals the current time. It then raises
''' CallTheseButtonGUIDs with the GUIDs of those buttons. ProcessSchedule first disables expired
''' schedules, then counts scheduled buttons for the label, then collects due buttons, marking each
''' as run so later ticks skip it. Run state is kept both in each schedule's DayOfLastExecution and
''' in dictLastExecutionDate.
''' </summary>
Public Class ucButtonScheduler

    ''' <summary>
    ''' Full date of each run made by this instance, keyed by the button GUID string, so a
    ''' day-of-month match can be checked against the real date.
    ''' </summary>
    Private dictLastExecutionDate As New Dictionary(Of String, Date)

    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles tmrMain.Tick
        lblTime.Text = Format(Now(), "H:mm")
        ' While unchecked, no schedule is evaluated, so a button whose minute passes during the
        ' pause is not fired afterwards.
        If chkEnabled.Checked = True Then
            lblTime.ForeColor = Color.White
            lblTime.Text = Format(Now(), "H:mm")
            ProcessSchedule()
        Else
            lblTime.ForeColor = Color.Red
            lblTime.Text = "Paused"
        End If
    End Sub

    Public Sub ProcessSchedule()
        'if we have no buttons then bail
        If glob_ButtonPage.MediaButtons Is Nothing Then Exit Sub

        'clean up any buttons that are out of date
        CleanOldSchedules()

        'now figure out if we have any buttons to call today that match the time
        Dim iLastItemCount As Integer = 0
        ' The count covers every button with IsScheduled set, not just those due now; with three
        ' scheduled buttons the label reads like "14:05 [3]".
        If AreThereScheduledItems(iLastItemCount) = True Then
            lblTime.ForeColor = Color.LightGreen
            lblTime.Text = Format(Now(), "H:mm") & " [" & iLastItemCount.ToString & "]"
            Dim lstGUIDsToCall As New List(Of String)
            ReturnGUIDsToCall(lstGUIDsToCall)
            If lstGUIDsToCall Is Nothing = False Then
                If lstGUIDsToCall.Count > 0 Then
                    ' Raised only when at least one button is due, carrying GUID strings rather
                    ' than button objects.
                    RaiseEvent CallTheseButtonGUIDs(lstGUIDsToCall)
                End If
            End If
        Else
            lblTime.ForeColor = Color.White
        End If
    End Sub

    Public Event CallTheseButtonGUIDs(lstGUIDS As List(Of String))

    Private Sub CleanOldSchedules()
        For i = 0 To glob_ButtonPage.MediaButtons.Length - 1
            If glob_ButtonPage.MediaButtons(i).ButtonSchedule.IsScheduled Then
                ' Compared against today's midnight, so a schedule ending yesterday is switched
                ' off permanently here, while one ending today stays active until midnight.
                If glob_ButtonPage.MediaButtons(i).ButtonSchedule.EndDate < New Date(Now().Year, Now().Month, Now().Day) Then
                    glob_ButtonPage.MediaButtons(i).ButtonSchedule.IsScheduled = False
                End If
            End If
        Next
    End Sub

    Private Function AreThereScheduledItems(ByRef iItemCount As Integer) As Boolean
        If glob_ButtonPage Is Nothing Then Return False
        If glob_ButtonPage.MediaButtons Is Nothing Then Return False
        If glob_ButtonPage.MediaButtons.Length = 0 Then Return False

        Dim iCount As Integer = 0
        Dim bTheyAre As Boolean = False
        For i = 0 To glob_ButtonPage.MediaButtons.Length - 1
            If glob_ButtonPage.MediaButtons(i).ButtonSchedule.IsScheduled Then
                iCount = iCount + 1
            End If
        Next
        ' The count is handed back through the ByRef argument even when it is zero.
        iItemCount = iCount
        If iCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub ReturnGUIDsToCall(ByRef lstIDs As List(Of String))
        For i = 0 To glob_ButtonPage.MediaButtons.Length - 1
            If glob_ButtonPage.MediaButtons(i).ButtonSchedule.IsScheduled Then
                If AreWePastStartDate(glob_ButtonPage.MediaButtons(i)) And AreWeBeforeEndDate(glob_ButtonPage.MediaButtons(i)) Then
                    If DoesRecuranceMatch(glob_ButtonPage.MediaButtons(i)) Then
                        If IsItTimeToRun(glob_ButtonPage.MediaButtons(i)) Then
                            If HasThisScheduleAlreadyBeenRanToday(glob_ButtonPage.MediaButtons(i)) = False Then
                                lstIDs.Add(glob_ButtonPage.MediaButtons(i).ButtonGUID.ToString)
                                ' Recording the run immediately matters because several ticks can
                                ' fall within the matching minute, and without it each of them
                                ' would raise the event again.
                                glob_ButtonPage.MediaButtons(i).ButtonSchedule.DayOfLastExecution = Date.Today.Day
                                dictLastExecutionDate(glob_ButtonPage.MediaButtons(i).ButtonGUID.ToString) = Date.Today
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    Private Function AreWePastStartDate(btn As clsMediaButton) As Boolean
        Dim datToday As New Date(Now().Year, Now().Month, Now().Day)
        If btn.ButtonSchedule.StartDate <= datToday Then
            Return True
        End If
        Return False
    End Function

    Private Function AreWeBeforeEndDate(btn As clsMediaButton) As Boolean
        Dim datToday As New Date(Now().Year, Now().Month, Now().Day)
        If btn.ButtonSchedule.EndDate >= datToday Then
            Return True
        End If
        Return False
    End Function

    Private Function IsItTimeToRun(btn As clsMediaButton) As Boolean
        ' Seconds are dropped from both values, so an ExecueTime of 14:05 matches on every tick
        ' from 14:05:00 to 14:05:59.
        Dim datExecution As New Date(Now().Year, Now().Month, Now().Day, btn.ButtonSchedule.ExecueTime.Hour, btn.ButtonSchedule.ExecueTime.Minute, 0)
        Dim datNow As New Date(Now().Year, Now().Month, Now().Day, Now().Hour, Now().Minute, 0)
        If datExecution = datNow Then Return True
        Return False
    End Function

    Private Function DoesRecuranceMatch(btn As clsMediaButton) As Boolean
        ' A pattern of 0 means every day; otherwise bit n of the pattern's bytes stands for
        ' DayOfWeek n (Sunday is 0). For example, 65 sets bits 0 and 6, meaning Sunday and
        ' Saturday on a little-endian machine.
        If btn.ButtonSchedule.RecurPattern = 0 Then Return True
        Dim bit1 As New System.Collections.BitArray(System.BitConverter.GetBytes(btn.ButtonSchedule.RecurPattern))
        If bit1 Is Nothing Then Return False
        Dim iDayOfWeek As Integer = Now().DayOfWeek
        If iDayOfWeek <= bit1.Length Then
            If bit1(iDayOfWeek) = True Then Return True
            Return False
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Compares the full date of a run made since this control was created, otherwise only the
    ''' day-of-month number.
    ''' </summary>
    Private Function HasThisScheduleAlreadyBeenRanToday(btn As clsMediaButton) As Boolean
        Dim datLast As Date
        ' Because the full date decides here, a run on the 5th of last month does not block the
        ' 5th of this month. When there is no entry, only the day number is compared.
        If dictLastExecutionDate.TryGetValue(btn.ButtonGUID.ToString, datLast) AndAlso datLast.Day = btn.ButtonSchedule.DayOfLastExecution Then Return datLast = Date.Today
        Dim iToday As Integer = Date.Today.Day
        If btn.ButtonSchedule.DayOfLastExecution = iToday Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
