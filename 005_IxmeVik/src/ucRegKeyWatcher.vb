Public Class ucRegKeyWatcher
#Region "Events"
    Public Event Registry_Data_Ready()
    Public Event DateTime_Data_Ready()
#End Region

#Region " Properties "


    Private _Running As Boolean = False
    ''' <summary>
    ''' Holds 64 slots, 0 to 63. Nothing means not read yet, so the first pass counts every non-null
    ''' variable as changed.
    ''' </summary>
    Private sKeyValues(63) As String
#End Region

#Region " Functions "
    Public Property Running As Boolean
        Get
            Return _Running
        End Get
        Set(value As Boolean)
            _Running = value
            tmrReadKeys.Enabled = _Running
            ' These intervals override the designer's 2000 ms each time Running is set. Keys are
            ' read every 5 s and the clock ticks every 0.5 s.
            tmrReadKeys.Interval = 5000

            tmrSystemDateTime.Enabled = _Running
            tmrSystemDateTime.Interval = 500
        End Set
    End Property

    Private Sub tmrReadKeys_Tick(sender As Object, e As EventArgs) Handles tmrReadKeys.Tick
        ' Reads are skipped until frmUI.ucPlayCntrl exists.
        If frmUI.ucPlayCntrl IsNot Nothing Then
            tmrReadKeys.Enabled = False
            ReadKeysAndPublish()
            tmrReadKeys.Enabled = _Running
        End If
    End Sub

    Private Sub ReadKeysAndPublish()
        'Given an instance of clipset database, retrieve the current registry data and publish it into the 
        'propery variable arrays for sending to lan peers (there's a part 2 to this, connecting and publishing)

        Dim i As Integer = 0
        Dim bDataChanged As Boolean = False
        For i = 0 To sKeyValues.Length - 1
            Dim fLocalVBL As New IxmeVik.clsWebVBLs.classVBL
            ' A null result leaves the slot as it was and does not count as a change.
            fLocalVBL = fLocalVBL.GetVBL(i)
            'Update the value in the array if its changed
            If fLocalVBL IsNot Nothing AndAlso sKeyValues IsNot Nothing AndAlso sKeyValues.Length > i Then
                If sKeyValues(i) IsNot Nothing Then
                    If sKeyValues(i) <> fLocalVBL.VBLValue Then
                        sKeyValues(i) = fLocalVBL.VBLValue
                        bDataChanged = True
                    End If
                Else
                    sKeyValues(i) = fLocalVBL.VBLValue
                    bDataChanged = True
                End If
            End If
            fLocalVBL = Nothing
        Next i

        'If any information is changed that the LOCAL peers need to know about then trigger the event to
        'notify the subscriber of the changed variables
        If bDataChanged Then
            ' Raised at most once per pass, and it does not say which slots changed.
            RaiseEvent Registry_Data_Ready()
        End If
    End Sub

    ''' <summary>
    ''' The slot text must parse to 0 to 63, otherwise nothing happens. A value that trims to "NULL"
    ''' is not saved. Every argument is trimmed, so none may be Nothing.
    ''' </summary>
    Public Sub SetVariable(sDestinationVariable As String, VariableTextValue As String, VariableDescription As String)
        Dim iVariableNumber As Integer = -1
        Dim sNewValue As String = "NULL"
        Dim sNewDesc As String = ""

        If Integer.TryParse(sDestinationVariable.Trim, iVariableNumber) Then
            If iVariableNumber >= 0 AndAlso iVariableNumber <= sKeyValues.Length - 1 Then
                sNewValue = VariableTextValue.Trim
                sNewDesc = VariableDescription.Trim

                If iVariableNumber >= 0 And sNewValue <> "NULL" Then
                    Dim fWebVBL As New clsWebVBLs.classVBL
                    fWebVBL.VBLValue = sNewValue
                    fWebVBL.VBLType = clsWebVBLs.VblType.TextMSG
                    fWebVBL.VBLDesc = sNewDesc
                    fWebVBL.SaveVBL(iVariableNumber, fWebVBL)
                    fWebVBL = Nothing

                    'Now that array is updated, publish the info to any subscribers
                    'Disable timer momentarily
                    Dim bReEnable As Boolean = tmrReadKeys.Enabled
                    tmrReadKeys.Stop()
                    ReadKeysAndPublish()
                    tmrReadKeys.Enabled = bReEnable And _Running
                End If
            End If
        End If


    End Sub


    Private Sub ucRegKeyWatcher_Disposed(sender As Object, e As EventArgs) Handles MyBase.Disposed
        tmrReadKeys.Enabled = False
    End Sub

    Private Sub tmrSystemDateTime_Tick(sender As Object, e As EventArgs) Handles tmrSystemDateTime.Tick
        ' Fires every 500 ms while running and carries no data.
        RaiseEvent DateTime_Data_Ready()
    End Sub

#End Region
End Class
