''' <summary>
''' Watches the stored variables in slots 0 to 63 and signals when their values change, and also
''' signals once per new minute of the clock. While Running is true, one timer re-reads every slot
''' through classVBL.GetVBL every 5 seconds and compares each value with a local cache. If any slot
''' differs, it raises Registry_Data_Ready once for the whole pass. A second timer raises
''' DateTime_Data_Ready when the minute changes. SetVariable writes a text value into a chosen slot
''' through SaveVBL, and the next read pass then picks it up.
''' </summary>
Public Class ucRegKeyWatcher
    Public Event Registry_Data_Ready()
    Public Event DateTime_Data_Ready()
    Private _Running As Boolean = False
    ''' <summary>
    ''' The array index is the slot number passed to GetVBL. Every entry starts as Nothing, so the
    ''' first pass counts each slot that returns an object as changed.
    ''' </summary>
    Private sKeyValues(63) As String
    ''' <summary>
    ''' Starts at 0, so a first tick that lands in minute 0 raises no event.
    ''' </summary>
    Private iLastMinuteSent As Integer = 0
    Property Running() As Boolean
        Get
            Return _Running
        End Get
        Set(ByVal value As Boolean)
            _Running = value
            tmrReadKeys.Enabled = _Running
            tmrReadKeys.Interval = 5000
            tmrSystemDateTime.Enabled = _Running
            tmrSystemDateTime.Interval = 5000
        End Set
    End Property


    Private Sub tmrReadKeys_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrReadKeys.Tick
        ' The pass is skipped while frmUI.ucPlayCntrl is Nothing and is retried on the next tick.
        If frmUI.ucPlayCntrl Is Nothing Then
            Exit Sub
        End If

        tmrReadKeys.Enabled = False

        Dim bidx As Integer = 0
        Dim bAnyChanged As Boolean = False

        For bidx = 0 To sKeyValues.Length - 1
            Dim oVBL As New clsWebVBLs.classVBL
            oVBL = oVBL.GetVBL(bidx)
            ' When GetVBL returns Nothing, the cached value is kept and that slot is not counted
            ' as changed.
            If Not oVBL Is Nothing Then
                If Not sKeyValues Is Nothing AndAlso sKeyValues.Length > bidx Then
                    If Not sKeyValues(bidx) Is Nothing Then
                        If sKeyValues(bidx) <> oVBL.VBLValue Then
                            sKeyValues(bidx) = oVBL.VBLValue
                            bAnyChanged = True
                        End If
                    Else
                        sKeyValues(bidx) = oVBL.VBLValue
                        bAnyChanged = True
                    End If
                End If
            End If
            oVBL = Nothing

        Next

        If bAnyChanged Then
            RaiseEvent Registry_Data_Ready()
        End If

        ' Restarts the timer only if Running is still true, so setting Running to False during a
        ' pass stops polling.
        tmrReadKeys.Enabled = _Running
    End Sub

    Public Sub SetVariable(ByVal sDestinationVariable As String, ByVal VariableTextValue As String, ByVal VariableDescription As String)
        If IsNumeric(sDestinationVariable) = False Then
            Exit Sub
        End If

        Dim iDestVar As Integer = -1
        Dim sValue As String = "NULL"
        Dim sDesc As String = ""
        Dim bError As Boolean = False

        Try
            ' A null value or description makes Trim throw. The catch then sets the error flag and
            ' nothing is saved.
            iDestVar = CInt(sDestinationVariable.Trim)
            sValue = VariableTextValue.Trim
            sDesc = VariableDescription.Trim
        Catch ex As Exception
            bError = True
        End Try

        If bError Then
            Exit Sub
        End If

        ' Nothing is saved for a negative slot or for a value whose text is exactly "NULL".
        ' Example: (" 5 ", "Hi ", "x") saves "Hi" in slot 5 as a TextMSG.
        If iDestVar >= 0 And sValue <> "NULL" Then
            Dim oVBL As New clsWebVBLs.classVBL
            oVBL.VBLValue = sValue
            oVBL.VBLType = clsWebVBLs.VblType.TextMSG
            oVBL.VBLDesc = sDesc

            Call oVBL.SaveVBL(iDestVar, oVBL)

            oVBL = Nothing
        End If

    End Sub

    Private Sub ucRegKeyWatcher_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        tmrReadKeys.Enabled = False
    End Sub

    Private Sub tmrSystemDateTime_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrSystemDateTime.Tick
        ' This fires only when the minute value differs from the last one sent, so the 5 second
        ' ticks give at most one event per minute.
        If iLastMinuteSent <> Now.TimeOfDay.Minutes Then
            iLastMinuteSent = Now.TimeOfDay.Minutes
            RaiseEvent DateTime_Data_Ready()
        End If

    End Sub
End Class
