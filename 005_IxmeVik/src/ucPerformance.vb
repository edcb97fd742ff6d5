' Polls system performance counters on a timer and shows the result, alternating between total CPU
' load (a coloured bar whose width follows the percentage, plus a text label) and available memory
' (text plus a coloured warning label). Each tick stops the timer, reads one counter chosen by a
' toggle flag, flips the flag and restarts the timer only if that read did not fail. A failed read
' logs the exception, hides the labels and leaves polling off until Running is set true again.
' Both counters live as long as the control and are disposed with it.
Option Explicit On

Imports System.Diagnostics

Public Class ucPerformance
    Private glob_CPU As New PerformanceCounter
    Private glob_RAM As New PerformanceCounter
    Private bGetCPUInfo As Boolean = True
    Private bReadFailed As Boolean = False

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' The first tick comes 10 seconds after polling starts; the tick handler then drops the
        ' interval to 3000 ms, so reads alternate every 3 seconds and each counter is read about
        ' every 6 seconds.
        tmrPollCPU.Interval = 10000
        ' Add any initialization after the InitializeComponent() call.
        With glob_CPU
            .CategoryName = "Processor"
            .CounterName = "% Processor Time"
            .InstanceName = "_Total"
        End With
        With glob_RAM
            .CategoryName = "Memory"
            .CounterName = "Available MBytes"
        End With
    End Sub

    ''' <summary>
    ''' Running maps straight onto the timer, so setting it true after a failed read resumes
    ''' polling.
    ''' </summary>
    Public Property Running As Boolean
        Get
            Return tmrPollCPU.Enabled
        End Get
        Set(value As Boolean)
            tmrPollCPU.Enabled = value
        End Set
    End Property
    Private Sub readMEM_Usage()
        Dim Available_MEMBytes As Single
        Dim readError As Boolean = False
        'Hide the CPU graph while RAM is shown
        If lblGraph.Visible = True Then
            lblGraph.Visible = False
            lblGraph.Invalidate()
        End If

        Try
            Available_MEMBytes = glob_RAM.NextValue()
        Catch ex As Exception
            readError = True
            If ex IsNot Nothing Then
                If ex.Message IsNot Nothing Then
                    If LOG IsNot Nothing Then LOG.AddMSG("Performance> " & ex.Message, True)
                End If
                If ex.InnerException IsNot Nothing Then
                    If ex.InnerException.Message IsNot Nothing Then
                        If LOG IsNot Nothing Then LOG.AddMSG("Performance> " & ex.InnerException.Message, True)
                    End If
                End If
            End If
        End Try

        If readError = False Then
            lblUI_Desc.Text = "RAM Avail: " & Available_MEMBytes.ToString("N0") & " MB"
            'Update warning based on ram load
            If Available_MEMBytes < 4096 Then
                lblWarning.BackColor = Color.Yellow
                If Available_MEMBytes < 2048 Then
                    lblWarning.BackColor = Color.Red
                    If LOG IsNot Nothing Then LOG.AddMSG("Available system RAM is below minimum of " & (2048).ToString & " Available RAM is " & Available_MEMBytes.ToString("N0") & " MB", True)
                End If
                lblWarning.Visible = True
            Else
                lblWarning.BackColor = Color.Green
                lblWarning.Visible = True
            End If
        Else
            If LOG IsNot Nothing Then LOG.AddMSG("Performance> Disable Performace Polling", False)
            ' The tick handler re-enables the timer after this call unless bReadFailed is set, so
            ' disabling the timer here alone would be undone.
            bReadFailed = True
            tmrPollCPU.Enabled = False
            lblUI_Desc.Visible = False
            lblWarning.Visible = False
        End If

    End Sub
    Private Sub readCPU_PercentTime()
        Dim iPercentage As String = ""
        Dim iPercentage_Raw As Single
        Dim readError As Boolean = False
        Try
            ' A percentage counter needs two samples, so the first reading is 0. Later readings
            ' average the load since the previous read, which here is roughly 6 seconds.
            iPercentage_Raw = glob_CPU.NextValue
            If iPercentage_Raw >= 0.0 Then
                ' CInt rounds, for example 37.6 becomes "38". A negative reading leaves the string
                ' empty, so the label and bar keep their previous state.
                iPercentage = CInt(iPercentage_Raw)
            End If
        Catch ex As Exception
            readError = True
            If ex IsNot Nothing Then
                If ex.Message IsNot Nothing Then
                    If LOG IsNot Nothing Then LOG.AddMSG("Performance> " & ex.Message, True)
                End If
                If ex.InnerException IsNot Nothing Then
                    If ex.InnerException.Message IsNot Nothing Then
                        If LOG IsNot Nothing Then LOG.AddMSG("Performance> " & ex.InnerException.Message, True)
                    End If
                End If
            End If

        End Try
        If readError = False Then
            If String.IsNullOrWhiteSpace(iPercentage) = False Then
                If IsNumeric(iPercentage) Then


                    'Update label
                    lblUI_Desc.Text = "CPU Usage: " & iPercentage & "%"

                    'Name the pieces before calculating the graph shown
                    Dim iWidth As Integer = 0
                    Dim iClr As Color = Color.Black

                    'Ensure that the CPU label is visible and refreshed
                    If lblGraph.Visible = False Then
                        lblGraph.Visible = True
                        lblGraph.Invalidate()
                    End If

                    'Calculate the differences between what's shown and can be shown for the label
                    If CalcWidth_Color(iPercentage, iWidth, iClr) Then
                        'Check if we need to resize the current label to show the newly processed value in the call above
                        If lblGraph.Width <> iWidth Or lblGraph.BackColor <> iClr Then
                            lblGraph.Width = iWidth
                            lblGraph.BackColor = iClr
                            lblGraph.Invalidate()
                        End If
                    End If
                End If
            End If
        Else

            If LOG IsNot Nothing Then LOG.AddMSG("Performance> Disable Performace Polling", False)
            bReadFailed = True
            tmrPollCPU.Enabled = False
            lblUI_Desc.Visible = False
            lblWarning.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Maps a percentage to a bar width on a 100-pixel scale and to one of four colour bands,
    ''' filling both ByRef outputs only when it returns True.
    ''' </summary>
    Private Function CalcWidth_Color(iPercentage As Integer, ByRef iWidth As Integer, ByRef iClr As Color) As Boolean
        'Returns a proper width/clr for the percentage painted
        'Returns FALSE if the CPU percentage is outside the normal range
        Dim iMax_Width As Integer = 100 'Maximum width of graph
        Dim bSuccess As Boolean = False

        'Check that iPercentage is within 0-100
        If iPercentage >= 0 And iPercentage <= 100 Then
            Dim fCoefficent As Decimal
            ' The "/" operator divides in floating point before the result is stored as Decimal,
            ' so 37 gives 0.37 and a width of 37. Across 0 to 100 the width equals the percentage.
            fCoefficent = iPercentage / 100
            'round width value
            iWidth = Convert.ToInt32(Decimal.Multiply(iMax_Width, fCoefficent))
            'Check <--- just in case FAILED!! 
            If iWidth < 0 Then iWidth = 0

            'Calculate the color mix
            Select Case iPercentage
                Case 0 To 24
                    iClr = Color.FromArgb(5, 133, 19)
                Case 25 To 49
                    iClr = Color.FromArgb(246, 249, 4)
                Case 50 To 74
                    iClr = Color.FromArgb(246, 111, 0)
                Case 75 To 100
                    iClr = Color.FromArgb(248, 4, 4)
                    ' The red band starts at 75, but the load is only logged above 90.
                    If iPercentage > 90 Then
                        If LOG IsNot Nothing Then LOG.AddMSG("System CPU load is " & iPercentage.ToString & " %", True)
                    End If
            End Select
            bSuccess = True

        Else
            'If out of bounds the just return all false
            bSuccess = False
        End If

        'Send back results
        Return bSuccess
    End Function

    Private Sub tmrPollCPU_Tick(sender As Object, e As EventArgs) Handles tmrPollCPU.Tick
        ' The timer is stopped during the read so no further tick fires until this one has decided
        ' whether polling continues.
        tmrPollCPU.Enabled = False
        tmrPollCPU.Interval = 3000
        ' The flag is cleared on every tick so that only the current read's failure can stop
        ' polling.
        bReadFailed = False
        If bGetCPUInfo = True Then
            readCPU_PercentTime()
        Else
            readMEM_Usage()
        End If
        ' The flag flips even after a failure, so when polling resumes it reads the other counter
        ' first.
        bGetCPUInfo = Not bGetCPUInfo
        If Not bReadFailed Then tmrPollCPU.Enabled = True
    End Sub

    ''' <summary>
    ''' Releases both counters when the control is disposed.
    ''' </summary>
    Private Sub ucPerformance_Disposed(sender As Object, e As EventArgs) Handles MyBase.Disposed
        glob_CPU.Dispose()
        glob_RAM.Dispose()
    End Sub
End Class
