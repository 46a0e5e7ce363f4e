''' <summary>
''' Writes a message to the local Application event log under a fixed source, registering the source
''' first if it is missing. Any exception, such as lacking rights to create the source, is
''' swallowed, so logging cannot fail the caller.
''' </summary>
Friend Class Logger

    Friend Shared Sub Write(message As String, type As EventLogEntryType)
        Try
            Dim sourceName As String = "syreZo AsyncRater"
            Dim logName As String = "Application"
            Dim machineName As String = "."

            If Not System.Diagnostics.EventLog.SourceExists(sourceName, machineName) Then
                System.Diagnostics.EventLog.CreateEventSource(New System.Diagnostics.EventSourceCreationData(sourceName, logName))
            End If

            Using myLog As New System.Diagnostics.EventLog(logName, machineName, sourceName)
                myLog.WriteEntry(message, type)
            End Using
        Catch ex As Exception
        End Try
    End Sub

End Class
