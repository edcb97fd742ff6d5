''' <summary>
''' Writes a message to the Windows Application event log under one fixed source, and creates that
''' source first if it is not yet registered. The flag picks the Error or Information entry type,
''' and a null or empty message writes nothing.
''' </summary>
Module modEventLogWriter

    Private sourceName As String = "ObraVia LaunchPad"

    Public Sub glob_WriteSystemLog(ByVal message As String, ByVal IsError As Boolean)
        If Not String.IsNullOrEmpty(message) Then

            Dim myLog As EventLog

            If Not EventLog.SourceExists(sourceName) Then
                EventLog.CreateEventSource(sourceName, "Application")
            End If

            myLog = New EventLog()
            myLog.Source = sourceName

            If IsError Then
                myLog.WriteEntry(message, EventLogEntryType.Error)
            Else
                myLog.WriteEntry(message, EventLogEntryType.Information)
            End If


            myLog.Dispose()

            myLog = Nothing

        End If

    End Sub

End Module
