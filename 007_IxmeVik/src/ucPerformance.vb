''' <summary>
''' Shows live CPU load and available memory by polling two Windows performance counters on a timer.
''' The constructor sets up the counters and a 10 second first interval. Each tick stops the timer,
''' reads CPU and then memory, and restarts the timer at 2 seconds. If either read throws, the error
''' is logged, the labels are hidden and polling stays off until Running is set to True again.
''' </summary>
Public Class ucPerformance
    Public Property Running() As Boolean
        Get
            Return tmrPollCPU.Enabled
        End Get
        Set(ByVal value As Boolean)
            tmrPollCPU.Enabled = value
        End Set
    End Property
    ''' <summary>
    ''' Set up in New and released in the Disposed handler. Memory counter has no instance name
    ''' because that category is single-instance.
    ''' </summary>
    Dim glob_CPU As New PerformanceCounter
    Dim glob_RAM As New PerformanceCounter
    ''' <summary>
    ''' Cleared at the start of each tick and set by whichever reader hits an exception. The tick
    ''' reads it after both reads to decide whether to restart the timer.
    ''' </summary>
    Dim glob_bPollFailed As Boolean = False

    Private Sub readMEM_Usage()


        Dim msg As String = ""
        Dim bError As Boolean = False

        Dim lngMEM_Avail As Single

        Try
            ' The counter reports available megabytes, so the thresholds below are in MB.
            lngMEM_Avail = glob_RAM.NextValue()
        Catch ex As Exception
            bError = True
            If ex Is Nothing = False Then
                If ex.Message Is Nothing = False Then
                    LOG.AddMSG("Performance> " & ex.Message, True)
                End If
                If ex.InnerException Is Nothing = False _
                AndAlso ex.InnerException.Message Is Nothing = False Then
                    LOG.AddMSG("Performance> " & ex.InnerException.Message, True)
                End If
            End If
        End Try

        If bError = False Then
            ' Example: 300 MB shows yellow, 80 MB shows red and 800 MB shows green. The warning
            ' label is made visible in every case.
            If lngMEM_Avail < 500 Then
                lblMemoryWarning.BackColor = Color.Yellow
                If lngMEM_Avail < 100 Then
                    lblMemoryWarning.BackColor = Color.Red
                End If
                lblMemoryWarning.Visible = True
            Else
                lblMemoryWarning.BackColor = Color.Green
                lblMemoryWarning.Visible = True
            End If
        Else
            LOG.AddMSG("Performance> Disable Performace Polling", False)
            ' The tick handler sees this flag after both reads and leaves the timer stopped.
            glob_bPollFailed = True
            tmrPollCPU.Enabled = False
            lblCpu_Desc.Visible = False
            lblMemoryWarning.Visible = False
        End If

    End Sub

    Private Sub readCPU_PercentTime()


        Dim msg As String = ""
        Dim bError As Boolean = False
        Dim lngCPUprct As Single

        Try
            lngCPUprct = Me.glob_CPU.NextValue()
            ' CInt rounds the reading before it is stored as text, so 37.6 becomes "38". The
            ' checks below then gate on that string.
            msg = CInt(lngCPUprct)
        Catch ex As Exception
            bError = True
            If ex Is Nothing = False Then
                If ex.Message Is Nothing = False Then
                    LOG.AddMSG("Performance> " & ex.Message, True)
                End If
                If ex.InnerException Is Nothing = False _
                AndAlso ex.InnerException.Message Is Nothing = False Then
                    LOG.AddMSG("Performance> " & ex.InnerException.Message, True)
                End If
            End If
        End Try

        If bError = False Then
            If msg <> Nothing Then
                If IsNumeric(msg) = True Then
                    lblCpu_Desc.Text = "CPU Usage: " & msg & "%"

                    Dim iWidth As Integer = 0
                    Dim iColor As System.Drawing.Color = Color.Black

                    ' A reading of 0 makes this return False, so the bar keeps its previous width
                    ' and color while the text still updates.
                    If CalcWidth_Color(CInt(msg), iWidth, iColor) = True Then
                        lblCPU.Width = iWidth
                        lblCPU.BackColor = iColor

                    End If

                    Call Me.Refresh()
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
    Private Function CalcWidth_Color(ByVal iPercentage As Integer, _
                                     ByRef iWidth As Integer, _
                                     ByRef iClr As System.Drawing.Color) As Boolean

        Dim iMaxBarWidth As Integer = 100

        ' Only 1 to 100 is accepted. Any other value leaves both ByRef outputs unchanged and
        ' returns False.
        If iPercentage > 0 And iPercentage <= 100 Then
            Dim dblPercent As Decimal = iPercentage / 100
            ' The bar is at most 100 pixels wide, so 38 percent gives 0.38 and a width of 38.
            iWidth = iMaxBarWidth * dblPercent
            If iWidth < 0 Then iWidth = 0

            ' Four bands, each 25 points wide, pick the bar color.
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

            Return True
        End If

        Return False
    End Function

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        tmrPollCPU.Interval = 10000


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

    Private Sub tmrPollCPU_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrPollCPU.Tick
        ' The timer is stopped while the counters are read so that slow reads cannot overlap the
        ' next tick.
        tmrPollCPU.Enabled = False
        tmrPollCPU.Interval = 2000
        glob_bPollFailed = False
        Call readCPU_PercentTime()
        Call readMEM_Usage()
        If Not glob_bPollFailed Then tmrPollCPU.Enabled = True
    End Sub

    Private Sub ucPerformance_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        glob_CPU.Dispose()
        glob_RAM.Dispose()
    End Sub
End Class
