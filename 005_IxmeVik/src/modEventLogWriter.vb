''' <summary>
''' Writes non-empty messages to the Windows event log under a fixed source name, first registering
''' that source in the Application log if it does not exist. Each call opens and disposes its own
''' EventLog instance, and the IsError flag chooses Error or Information as the entry type.
''' </summary>
Module modEventLogWriter
    Private sourceName As String = "ObraVia LaunchPad"
    Public Sub glob_WriteSystemLog(message As String, IsError As Boolean)
        If String.IsNullOrEmpty(message) = False Then

            If Not System.Diagnostics.EventLog.SourceExists(sourceName) Then
                System.Diagnostics.EventLog.CreateEventSource(sourceName, "Application")
            End If


            Dim myLog As New System.Diagnostics.EventLog()

            myLog.Source = sourceName

            If IsError = True Then
                myLog.WriteEntry(message, EventLogEntryType.[Error])
            Else
                myLog.WriteEntry(message, EventLogEntryType.Information)
            End If


            myLog.Dispose()
            myLog = Nothing

        End If


    End Sub
End Module
