' Drives two indicators on this user control from Windows performance counters: total processor
' time as a text label plus a coloured bar, and available memory as a coloured warning label. The
' constructor names both counters and delays the first timer tick by 10 seconds. Each tick
' shortens the interval to 2 seconds, reads CPU and then memory, and re-arms the timer only if
' neither read failed. A failed read logs the exception, raises the shared failure flag, stops the
' timer and hides the labels, so polling stays off until Running is set True again.
Option Explicit On


Imports System

Public Class ucPerformance
    'CLASS: controls the update of the performance indicators
    '   ucPerformance.Running
    '       Turn on/off the status update

    Dim glob_CPU As New PerformanceCounter
    Dim glob_RAM As New PerformanceCounter
    ''' <summary>
    ''' Cleared at the start of each tick and set by either read when its counter throws; the tick
    ''' handler checks it to decide whether to re-enable the timer.
    ''' </summary>
    Dim glob_bPollFailed As Boolean = False

    Private Sub readMEM_Usage()
        Dim iMemLeft As Single
        Dim bError As Boolean = False
        Try
            ' Available MBytes comes back as a Single, so the thresholds below are in megabytes.
            iMemLeft = glob_RAM.NextValue
        Catch ex As Exception
            bError = True
            If Not ex Is Nothing Then
                If Not ex.Message Is Nothing Then
                    LOG.AddMSG("Performance> " & ex.Message, True)
                End If
                If Not ex.InnerException Is Nothing Then
                    If Not ex.InnerException.Message Is Nothing Then
                        LOG.AddMSG("Performance> " & ex.InnerException.Message, True)
                    End If
                End If
            End If
        End Try
        If Not bError Then
            ' Under 100 MB gives red, 100 to 499 gives yellow, and 500 or more gives green; for
            ' example 250 gives yellow. The label is made visible on every successful read.
            If iMemLeft < 500 Then
                lblMemoryWarning.BackColor = System.Drawing.Color.Yellow
                If iMemLeft < 100 Then
                    lblMemoryWarning.BackColor = System.Drawing.Color.Red
                End If
                lblMemoryWarning.Visible = True
            Else
                lblMemoryWarning.BackColor = System.Drawing.Color.Green
                lblMemoryWarning.Visible = True
            End If
        Else
            LOG.AddMSG("Performance> Disable Performace Polling", False)
            glob_bPollFailed = True
            tmrPollCPU.Enabled = False
            lblCpu_Desc.Visible = False
            lblMemoryWarning.Visible = False
        End If
    End Sub

    Private Sub readCPU_PercentTime()
        Dim sVal As String = ""
        Dim bError As Boolean = False
        Try
            ' NextValue returns a Single that CInt rounds to a whole percent, so 37.6 becomes 38.
            ' The first sample of this rate counter is 0, which CalcWidth_Color rejects, so the
            ' bar keeps its size until a later tick.
            sVal = CStr(CInt(glob_CPU.NextValue()))
        Catch ex As Exception
            bError = True
            If Not ex Is Nothing Then
                If Not ex.Message Is Nothing Then
                    LOG.AddMSG("Performance> " & ex.Message, True)
                End If
                If Not ex.InnerException Is Nothing Then
                    If Not ex.InnerException.Message Is Nothing Then
                        LOG.AddMSG("Performance> " & ex.InnerException.Message, True)
                    End If
                End If
            End If
        End Try
        If Not bError Then
            If sVal <> Nothing Then
                If IsNumeric(sVal) Then
                    lblCpu_Desc.Text = "CPU Usage: " & sVal & "%"
                    Dim iWidth As Integer = 0
                    Dim iClr As Color = Color.Black
                    ' The bar is resized and recoloured only for a percentage that CalcWidth_Color
                    ' accepts; otherwise only the text changes.
                    If CalcWidth_Color(CInt(sVal), iWidth, iClr) Then
                        lblCPU.Width = iWidth
                        lblCPU.BackColor = iClr
                    End If
                    Refresh()
                End If
            End If
        Else
            LOG.AddMSG("Performance> Disable Performace Polling", False)
            glob_bPollFailed = True
            tmrPollCPU.Enabled = False
            lblCpu_Desc.Visible = False
            lblMemoryWarning.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Maps a percentage from 1 to 100 onto a width within a 100-pixel block and one of four colour
    ''' bands. For 0 or anything out of range it returns False and leaves both ByRef outputs
    ''' untouched. Example: 37 gives 100 * 0.37 = 37 pixels in the 25 to 49 band.
    ''' </summary>
    Private Function CalcWidth_Color(ByVal iPercentage As Integer, ByRef iWidth As Integer, ByRef iClr As System.Drawing.Color) As Boolean
        Dim bSuccess As Boolean
        Dim iWidthBlock As Integer = 100
        If iPercentage > 0 And iPercentage <= 100 Then
            Dim dblPercent As Decimal = iPercentage / 100
            iWidth = Convert.ToInt32(iWidthBlock * dblPercent)
            If iWidth < 0 Then
                iWidth = 0
            End If
            Select Case iPercentage
                Case 0 To 24
                    iClr = Color.FromArgb(5, 133, 19)
                Case 25 To 49
                    iClr = Color.FromArgb(246, 249, 4)
                Case 50 To 74
                    iClr = Color.FromArgb(246, 111, 0)
                Case 75 To 100
                    iClr = Color.FromArgb(248, 4, 4)
            End Select
            bSuccess = True
        Else
            bSuccess = False
        End If
        Return bSuccess
    End Function

    Private Sub tmrPollCPU_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrPollCPU.Tick
        ' Stopping the timer first keeps a slow counter read from overlapping the next tick. After
        ' the first tick the interval drops from the constructor's 10 seconds to 2.
        tmrPollCPU.Enabled = False
        tmrPollCPU.Interval = 2000
        glob_bPollFailed = False
        readCPU_PercentTime()
        readMEM_Usage()
        If Not glob_bPollFailed Then
            tmrPollCPU.Enabled = True
        End If
    End Sub

    Private Sub ucPerformance_Disposed(sender As Object, e As EventArgs) Handles MyBase.Disposed
        glob_CPU.Dispose()
        glob_RAM.Dispose()
    End Sub

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        tmrPollCPU.Interval = 10000
        ' Setting these properties only names the counters; they are first read on the first tick.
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

    Public Property Running() As Boolean
        Get
            Running = tmrPollCPU.Enabled
        End Get
        Set(ByVal bState As Boolean)
            ' Setting True restarts polling even after a failed read has stopped it, at whatever
            ' interval the timer last had.
            tmrPollCPU.Enabled = bState
        End Set
    End Property

End Class
