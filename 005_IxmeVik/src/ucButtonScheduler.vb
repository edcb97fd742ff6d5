''' <summary>
''' Runs button schedules from a timer. On each tick, unless the enable box is cleared, it switches
''' off schedules whose end date has passed, counts the ones still active and shows that count
''' beside the clock. For each active schedule it then tests the start date, end date, weekday bits,
''' exact hour and minute, and whether the schedule already ran today. It raises
''' CallTheseButtonGUIDs once with the GUID strings of every button that passes. State lives on the
''' shared glob_ButtonPage.MediaButtons array, which this control changes, plus a private dictionary
''' of full run dates.
''' </summary>
Public Class ucButtonScheduler

    ''' <summary>
    ''' Full date of each button's last run made by this instance, keyed by the button GUID string.
    ''' It starts empty, so until a button runs here the once-a-day check falls back to the stored
    ''' day of month.
    ''' </summary>
    Private dictLastExecutionDate As New Dictionary(Of String, DateTime)


    ''' <summary>
    ''' IsItTimeToRun matches to the minute, so the timer must tick at least once a minute or a
    ''' scheduled minute can pass unseen.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrMain.Tick
        lblTime.Text = Format(Now(), "H:mm")
        If chkEnabled.Checked = True Then
            lblTime.ForeColor = Color.White
            lblTime.Text = Format(Now(), "H:mm")
            ' ProcessSchedule may overwrite the label again, adding the active count in green.
            ProcessSchedule()
        Else
            lblTime.ForeColor = Color.Red
            lblTime.Text = "Paused"
        End If

    End Sub

    Public Sub ProcessSchedule()
        If glob_ButtonPage.MediaButtons Is Nothing = True Then Exit Sub

        'clean out any 'stale' schedules that are in the past
        ' so that the display doesn't show it is scheduled to run 
        ' any more times.
        CleanOldSchedules()

        Dim iCountItems As Integer = 0
        ' iCountItems is filled by reference. Due buttons are collected only when at least one
        ' schedule is active, which also means the array checks that ReturnGUIDsToCall relies on
        ' have passed.
        If AreThereScheduledItems(iCountItems) = True Then
            lblTime.ForeColor = Color.LightGreen
            lblTime.Text = Format(Now(), "H:mm") & " [" & iCountItems.ToString & "]"
            Dim lstButtonGUIDsToRun As New List(Of String)
            ReturnGUIDsToCall(lstButtonGUIDsToRun)
            If lstButtonGUIDsToRun Is Nothing = False Then
                If lstButtonGUIDsToRun.Count > 0 Then
                    ' Raised at most once per tick, carrying every due button together.
                    RaiseEvent CallTheseButtonGUIDs(lstButtonGUIDsToRun)
                End If
            End If
        Else
            ' With no active schedule, the label keeps the plain time set by the tick handler.
            lblTime.ForeColor = Color.White
        End If


    End Sub



#Region "Custom Events"
    Public Event CallTheseButtonGUIDs(ByVal lstGUIDS As List(Of String))
#End Region

    ''' <summary>
    ''' Clearing IsScheduled changes the shared button data for good, so expired buttons leave the
    ''' count and are never collected again.
    ''' </summary>
    Private Sub CleanOldSchedules()
        If glob_ButtonPage Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons.Length = 0 Then Exit Sub

        For SlideCounter As Integer = 0 To glob_ButtonPage.MediaButtons.Length - 1

            If Not glob_ButtonPage.MediaButtons(SlideCounter) Is Nothing Then
                If Not glob_ButtonPage.MediaButtons(SlideCounter).ButtonSchedule Is Nothing Then
                    If glob_ButtonPage.MediaButtons(SlideCounter).ButtonSchedule.IsScheduled = True Then

                        ' This is midnight today. An EndDate at any time today is not earlier than
                        ' this, so a schedule stays active through its last day.
                        Dim dtToday As DateTime = New DateTime(Now().Year, Now().Month, Now().Day)
                        'is the enddate BEFORE today? -1 if it is before, 
                        If glob_ButtonPage.MediaButtons(SlideCounter).ButtonSchedule.EndDate < dtToday Then
                            'yes so it is an old schedule, the enddate is in the past

                            'turn it off, no more running this schedule
                            glob_ButtonPage.MediaButtons(SlideCounter).ButtonSchedule.IsScheduled = False

                        End If
                    End If
                End If
            End If

        Next


    End Sub

    ''' <summary>
    ''' Counts buttons whose schedule is switched on, ignoring dates and time, and returns whether
    ''' that count is above zero. On a missing or empty array it returns False and leaves iItemCount
    ''' untouched.
    ''' </summary>
    Private Function AreThereScheduledItems(ByRef iItemCount As Integer) As Boolean
        If glob_ButtonPage Is Nothing Then Return False
        If glob_ButtonPage.MediaButtons Is Nothing Then Return False
        If glob_ButtonPage.MediaButtons.Length = 0 Then Return False

        iItemCount = 0
        For SlideCounter As Integer = 0 To glob_ButtonPage.MediaButtons.Length - 1

            If Not glob_ButtonPage.MediaButtons(SlideCounter) Is Nothing Then
                If Not glob_ButtonPage.MediaButtons(SlideCounter).ButtonSchedule Is Nothing Then
                    If glob_ButtonPage.MediaButtons(SlideCounter).ButtonSchedule.IsScheduled = True Then
                        iItemCount += 1
                    End If
                End If
            End If

        Next

        If iItemCount > 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Collects the due GUIDs and stamps each one as run. It assumes glob_ButtonPage and its array
    ''' exist, which ProcessSchedule ensures by its call order.
    ''' </summary>
    Private Sub ReturnGUIDsToCall(ByRef lstIDs As List(Of String))

        For SlideCounter As Integer = 0 To glob_ButtonPage.MediaButtons.Length - 1

            If Not glob_ButtonPage.MediaButtons(SlideCounter) Is Nothing Then
                If Not glob_ButtonPage.MediaButtons(SlideCounter).ButtonSchedule Is Nothing Then
                    If glob_ButtonPage.MediaButtons(SlideCounter).ButtonSchedule.IsScheduled = True Then

                        ' The already-ran test comes last. A button is added on the first tick of
                        ' its minute, and later ticks in that same minute are blocked.
                        If AreWePastStartDate(glob_ButtonPage.MediaButtons(SlideCounter)) = True And
                            AreWeBeforeEndDate(glob_ButtonPage.MediaButtons(SlideCounter)) = True AndAlso
                            DoesRecuranceMatch(glob_ButtonPage.MediaButtons(SlideCounter)) = True AndAlso
                            IsItTimeToRun(glob_ButtonPage.MediaButtons(SlideCounter)) = True AndAlso
                            HasThisScheduleAlreadyBeenRanToday(glob_ButtonPage.MediaButtons(SlideCounter)) = False Then

                            lstIDs.Add(glob_ButtonPage.MediaButtons(SlideCounter).ButtonGUID.ToString)
                            ' Only the day of the month is kept, so 14 stands for any 14th. The
                            ' full date is also kept here for the once-a-day check.
                            glob_ButtonPage.MediaButtons(SlideCounter).ButtonSchedule.DayOfLastExecution = DateTime.Today.Day
                            dictLastExecutionDate(glob_ButtonPage.MediaButtons(SlideCounter).ButtonGUID.ToString) = DateTime.Today
                        End If

                    End If
                End If
            End If
        Next

    End Sub

    Private Function AreWePastStartDate(ByVal btn As clsMediaButton) As Boolean

        Dim dtToday As DateTime = New DateTime(Now().Year, Now().Month, Now().Day)

        ' StartDate is compared with midnight today. A StartDate of today at 08:00 therefore fails
        ' until tomorrow.
        If btn.ButtonSchedule.StartDate <= dtToday Then
            Return True
        Else
            Return False
        End If

    End Function

    Private Function AreWeBeforeEndDate(ByVal btn As clsMediaButton) As Boolean

        Dim dtToday As DateTime = New DateTime(Now().Year, Now().Month, Now().Day)

        'is the enddate BEFORE today? -1 if it is before, 
        If btn.ButtonSchedule.EndDate < dtToday Then
            Return False
        End If

        Return True
    End Function

    Private Function IsItTimeToRun(ByVal btn As clsMediaButton) As Boolean

        ' Only the hour and minute of ExecueTime count, and seconds are zeroed on both sides. For
        ' 9:30, every tick from 9:30:00 to 9:30:59 matches.
        Dim dtExecTime As DateTime = New DateTime(Now.Year, Now.Month, Now.Day, btn.ButtonSchedule.ExecueTime.Hour, btn.ButtonSchedule.ExecueTime.Minute, 0)
        Dim dtNow As DateTime = New DateTime(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, 0)

        If dtExecTime = dtNow Then
            Return True
        Else
            Return False
        End If

    End Function

    Private Function DoesRecuranceMatch(ByVal btn As clsMediaButton) As Boolean

        ' A pattern of 0 means no weekday restriction.
        If btn.ButtonSchedule.RecurPattern = 0 Then Return True

        ' Bit n of RecurPattern, counted from the lowest bit, stands for weekday n. For example,
        ' 65 sets bits 0 and 6, so the button runs on Sunday and Saturday.
        Dim bitPattern As New System.Collections.BitArray(BitConverter.GetBytes(btn.ButtonSchedule.RecurPattern))
        If bitPattern Is Nothing Then Return False

        Dim today As Integer = Now.DayOfWeek  ' "index" of todays weekday, 0 = sunday...6 = saturday
        If today <= bitPattern.Length Then
            If bitPattern.Item(today) = True Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If


    End Function

    ''' <summary>
    ''' The full date in the dictionary is used when its day agrees with DayOfLastExecution. If the
    ''' last run was 14 March, then on 14 April the stored date is not today, so this returns False
    ''' and the button runs. With no usable entry, a stored 14 blocks every 14th.
    ''' </summary>
    Private Function HasThisScheduleAlreadyBeenRanToday(ByVal btn As clsMediaButton) As Boolean
        Dim dtLast As DateTime
        If dictLastExecutionDate.TryGetValue(btn.ButtonGUID.ToString, dtLast) AndAlso dtLast.Day = btn.ButtonSchedule.DayOfLastExecution Then Return dtLast = DateTime.Today
        Dim iToday As Integer = DateTime.Today.Day
        If btn.ButtonSchedule.DayOfLastExecution <> iToday Then
            Return False
        End If

        Return True
    End Function

End Class
