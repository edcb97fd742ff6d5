''' <summary>
''' Polls 64 numbered variables every 5 seconds and raises Registry_Data_Ready once for each sweep
''' in which any value changed, while a second timer raises DateTime_Data_Ready every second.
''' Running switches both timers and sets their intervals. The last seen values are kept in
''' sKeyValues, which the timed poll and SetVariable share; SetVariable saves a value and then
''' rereads at once, so listeners see the change without waiting for the next tick.
''' </summary>
Public Class ucRegKeyWatcher
    'CLASS: Polls the application specific variable values.

    'EVENT: Registry_Data_Ready
    '   -Occures when any of the variable values change
    Public Event Registry_Data_Ready()

    'EVENT: DateTime_Data_Ready
    '   -Occurs at 1 second intervals to update systems date/time timestamp
    Public Event DateTime_Data_Ready()

    'VARIABLE: Running
    '   ucRegKeyWatcher.Running
    '   -Set/Get polls 
    Dim _Running As Boolean = False

    'VARIABLE: sKeyValues
    '   Current value of variables
    Dim sKeyValues(63) As String

    'SUB: NEW
    Public Sub New()
        InitializeComponent()
    End Sub

    'PROPERTY: Poll Execution
    Public Property Running As Boolean
        Get
            Running = _Running
        End Get
        Set(value As Boolean)
            _Running = value
            Me.tmrReadKeys.Enabled = _Running
            ' Intervals are reassigned on every set, overriding any value the timers already had.
            Me.tmrReadKeys.Interval = 5000
            Me.tmrSystemDateTime.Enabled = _Running
            Me.tmrSystemDateTime.Interval = 1000
        End Set
    End Property

    'SUB: Read variables
    '   Reads current variable values
    '   Triggers Registry_Data_Ready event
    '   Skips the poll if application data is missing
    Private Sub tmrReadKeys_Tick(sender As System.Object, e As System.EventArgs) Handles tmrReadKeys.Tick
        ' The sweep is skipped while frmUI.ucPlayCntrl is Nothing; the timer stays enabled, so it
        ' tries again on the next tick.
        If frmUI.ucPlayCntrl IsNot Nothing Then
            ' The timer is held off during the sweep and then re-enabled from _Running, so
            ' clearing Running during a sweep leaves it off.
            Me.tmrReadKeys.Enabled = False
            ReadKeysAndPublish()
            tmrReadKeys.Enabled = _Running
        End If
    End Sub

    Private Sub ReadKeysAndPublish()
        Dim i As Integer = 0
        Dim bChangeFlag As Boolean = False
        ' Indexes 0 to 63 cover every slot; a slot whose lookup returns Nothing keeps its previous
        ' value.
        For i = 0 To sKeyValues.Length - 1
            Dim oVBL As New clsWebVBLs.classVBL
            oVBL = oVBL.GetVBL(i)
            If oVBL IsNot Nothing Then
                If (sKeyValues IsNot Nothing AndAlso sKeyValues.Length > i) Then
                    If sKeyValues(i) IsNot Nothing Then
                        ' This parses as (sKeyValues(i) = oVBL.VBLValue) = False, meaning the
                        ' stored value differs from the one just read.
                        If sKeyValues(i) = oVBL.VBLValue = False Then
                            sKeyValues(i) = oVBL.VBLValue
                            bChangeFlag = True
                        End If
                    Else
                        ' An empty slot counts as a change, so the first sweep that reads any
                        ' variable raises the event.
                        sKeyValues(i) = oVBL.VBLValue
                        bChangeFlag = True
                    End If
                End If
            End If
            oVBL = Nothing
        Next
        ' The event is raised once per sweep no matter how many slots changed; handlers must
        ' reread the values they need.
        If (bChangeFlag) Then
            RaiseEvent Registry_Data_Ready()
        End If
    End Sub

    Public Sub SetVariable(ByVal sDestinationVariable As String, ByVal VariableTextValue As String, ByVal VariableDescription As String)
        ' Only numeric variable numbers are accepted, and CInt then rounds them, so "3.6" writes
        ' variable 4.
        If IsNumeric(sDestinationVariable) Then
            Dim iVariableNumber As Integer = -1
            Dim sVBLValue As String = "NULL"
            Dim VBLdesc As String = ""
            Dim bError As Boolean = False
            Try
                iVariableNumber = CInt(sDestinationVariable.Trim)
                sVBLValue = VariableTextValue.Trim
                VBLdesc = VariableDescription.Trim
            Catch ex As Exception
                ' Calling Trim on an argument that is Nothing throws and ends up here, which
                ' cancels the save.
                bError = True
            End Try
            ' "NULL" marks a value that was never assigned, so a value whose trimmed text is
            ' exactly NULL is not saved either; negative numbers are also rejected.
            If Not bError And iVariableNumber >= 0 And sVBLValue <> "NULL" Then
                Dim oVBL As New clsWebVBLs.classVBL
                oVBL.VBLValue = sVBLValue
                oVBL.VBLType = clsWebVBLs.VblType.TextMSG
                oVBL.VBLDesc = VBLdesc
                oVBL.SaveVBL(iVariableNumber, oVBL)
                oVBL = Nothing
                ' The timer is stopped so that no tick sweeps alongside this immediate reread, and
                ' it restarts only if polling is on.
                Me.tmrReadKeys.Stop()
                ReadKeysAndPublish()
                If _Running Then tmrReadKeys.Start()
            End If
        End If
    End Sub

    Private Sub ucRegKeyWatcher_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        Me.tmrReadKeys.Enabled = False
    End Sub

    Private Sub tmrSystemDateTime_Tick(sender As System.Object, e As System.EventArgs) Handles tmrSystemDateTime.Tick
        RaiseEvent DateTime_Data_Ready()
    End Sub
End Class
