Imports System.Collections.Concurrent
Imports System.Threading
Imports System.Threading.Tasks
Imports System.IO

''' <summary>
''' Queues plain-text log lines and memory lines and writes each to its own file on a dedicated
''' task, so callers never wait on disk I/O. A file is trimmed to about half size once it passes
''' MaxFileSize.
''' </summary>
Public Class clsLog
    Implements IDisposable
    Public LogLoc As String = ""
    Public MemoryLogLoc As String = ""

    ''' <summary>
    ''' This is the rotation threshold in bytes. After rotation the file keeps roughly MaxFileSize \
    ''' 2 = 250000 bytes of the newest lines.
    ''' </summary>
    Private Const MaxFileSize As Integer = 500000 ' 500KB max file size
    Private _messageQueue As BlockingCollection(Of String)
    Private _memoryQueue As BlockingCollection(Of String)
    Private _writerTask As Task
    Private _memoryWriterTask As Task
    Private _cancellationTokenSource As CancellationTokenSource
    Private _logStream As FileStream ' Persistent file stream
    Private _logWriter As StreamWriter ' Persistent stream writer
    Private _memoryStream As FileStream ' Persistent file stream for memory log
    Private _memoryWriter As StreamWriter ' Persistent stream writer for memory log
    Private _disposed As Boolean = False
    ''' <summary>
    ''' Each queue holds at most this many pending lines. Further adds are dropped, not blocked.
    ''' </summary>
    Private ReadOnly _maxQueueSize As Integer = 10000 ' Prevent unbounded growth

    ''' <summary>
    ''' Stamps the message with the current culture's short date and a 12-hour time with
    ''' milliseconds. Empty messages and calls after disposal are ignored.
    ''' </summary>
    Public Sub AddMSG(ByVal MSG As String, Optional ByVal bIsError As Boolean = False)
        If String.IsNullOrEmpty(MSG) OrElse _disposed Then Return

        Try
            ' Format the message once here instead of in background task
            MSG = MSG.Replace(vbCr, String.Empty).Replace(vbLf, String.Empty) ' Clean up newlines
            If bIsError Then
                MSG = "[ERROR] " & Now.ToString("d") & " " & Now.ToString("hh:mm:ss.fff tt") & " -> " & MSG
            Else
                MSG = "[INFO] " & Now.ToString("d") & " " & Now.ToString("hh:mm:ss.fff tt") & " -> " & MSG
            End If
            MSG &= vbCrLf

            ' Add to queue without waiting if the queue is full (bounded)
            If _messageQueue IsNot Nothing Then
                ' A zero timeout means a full queue drops the message at once instead of stalling
                ' the caller.
                _messageQueue.TryAdd(MSG, 0) ' Non-blocking with immediate return
            End If
        Catch ex As Exception
            ' Don't use LogSys here to avoid recursion
        End Try
    End Sub

    ''' <summary>
    ''' Appends working set and private bytes in kilobytes, e.g. 104857600 bytes shows as
    ''' "102,400K". Invariant culture keeps the grouping the same on every locale.
    ''' </summary>
    Public Sub LogMemory(ByVal Msg As String)
        If _disposed Then Return

        Try
            ' The Process object is disposed after reading, so repeated calls do not hold process
            ' handles.
            Using MyProc As Process = Process.GetCurrentProcess
                Msg = "[" & Msg & "]"
                Msg &= " WorkingSet " & String.Format(Globalization.CultureInfo.InvariantCulture, "{0:N0}", MyProc.WorkingSet64 / 1024) & "K" & " |  PrivateMemorySize " & String.Format(Globalization.CultureInfo.InvariantCulture, "{0:N0}", MyProc.PrivateMemorySize64 / 1024) & "K"
                Msg &= vbCrLf
                ' Add to memory queue
                If _memoryQueue IsNot Nothing Then
                    _memoryQueue.TryAdd(Msg, 0)
                End If
            End Using
        Catch ex As Exception
            ' Don't use LogSys here to avoid recursion
        End Try
    End Sub

    Public Sub DeleteMemoryLog()
        If glob_FileExists(MemoryLogLoc) Then
            Try
                ' A failed delete is ignored.
                File.Delete(MemoryLogLoc)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns 0 when the file is missing or its FileInfo cannot be created.
    ''' </summary>
    Private Function GetFileSize(ByVal MyFilePath As String) As Long
        If glob_FileExists(MyFilePath) = True Then
            Dim MyFI As IO.FileInfo

            Try
                MyFI = New IO.FileInfo(MyFilePath)
            Catch ex As Exception
                MyFI = Nothing
            End Try

            If MyFI Is Nothing Then
                Return 0
            Else
                GetFileSize = MyFI.Length
                MyFI = Nothing ' Release the FileInfo object
                Return GetFileSize
            End If
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Rotation runs inline on this task between writes, so no queued message is written while the
    ''' file is being trimmed.
    ''' </summary>
    Private Sub ProcessLogQueue()
        Try
            ' The loop ends when the queue is marked complete and drained, or when the token is
            ' cancelled.
            For Each MessageToLog In _messageQueue.GetConsumingEnumerable(_cancellationTokenSource.Token)
                ' The per-message Try keeps one failed write from ending the loop.
                Try
                    ' Write to log using persistent writer
                    If _logWriter IsNot Nothing Then
                        _logWriter.Write(MessageToLog)
                        _logWriter.Flush()

                        ' Check if we need to rotate the log file
                        If _logStream.Length > MaxFileSize Then
                            ' Length is read after the flush, so it includes the message just
                            ' written.
                            RotateLogFile()
                        End If
                    End If
                Catch ex As Exception
                    ' Don't use LogSys here to avoid recursion
                End Try
            Next
        Catch ex As OperationCanceledException
            ' Expected when cancellation is requested
        Catch ex As Exception
            ' Handle unexpected exceptions silently
        Finally
            ' This runs however the loop ends, so text already handed to the writer is flushed
            ' before close.
            If _logWriter IsNot Nothing Then
                Try
                    _logWriter.Flush()
                    _logWriter.Close()
                Catch
                End Try
            End If
        End Try
    End Sub

    Private Sub ProcessMemoryQueue()
        Try
            For Each MessageToLog In _memoryQueue.GetConsumingEnumerable(_cancellationTokenSource.Token)
                Try
                    ' Write to memory log using persistent writer
                    If _memoryWriter IsNot Nothing Then
                        _memoryWriter.Write(MessageToLog)
                        _memoryWriter.Flush()

                        ' Check if we need to rotate the memory log file
                        If _memoryStream.Length > MaxFileSize Then
                            RotateMemoryLogFile()
                        End If
                    End If
                Catch ex As Exception
                    ' Don't use LogSys here to avoid recursion
                End Try
            Next
        Catch ex As OperationCanceledException
            ' Expected when cancellation is requested
        Catch ex As Exception
            ' Handle unexpected exceptions silently
        Finally
            If _memoryWriter IsNot Nothing Then
                Try
                    _memoryWriter.Flush()
                    _memoryWriter.Close()
                Catch
                End Try
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Closes the streams, rewrites the file with only its newest lines, then reopens it for
    ''' append. The streams are closed first because the delete and move below need the file free of
    ''' this process's handle.
    ''' </summary>
    Private Sub RotateLogFile()
        Try
            ' Close current stream
            _logWriter.Close()
            _logStream.Close()

            ' Rotate file - keep recent content (about 50% of max size)
            If File.Exists(LogLoc) Then
                Dim tempFile As String = LogLoc & ".tmp"
                ' 500000 \ 2 = 250000.
                Dim targetSize As Long = MaxFileSize \ 2 ' Target about half the max size
                Dim linesToKeep As New List(Of String)

                Try
                    ' Read all lines and keep the last portion
                    linesToKeep.AddRange(File.ReadAllLines(LogLoc))
                Catch ex As Exception
                    ' If reading fails, just delete and start fresh
                    File.Delete(LogLoc)
                    GoTo ReopenStreams
                End Try

                ' Find how many lines to keep to get to approximately targetSize
                Dim currentSize As Long = 0
                ' If the lines never add up to targetSize, startIndex stays at Count and the file
                ' is rewritten empty.
                Dim startIndex As Integer = linesToKeep.Count
                For i As Integer = linesToKeep.Count - 1 To 0 Step -1
                    ' Counts characters plus two for CRLF, which equals bytes for ASCII text, e.g.
                    ' a 48-character line counts as 50.
                    currentSize += linesToKeep(i).Length + 2 ' +2 for CrLf
                    ' The scan walks back from the newest line. The line that crosses targetSize
                    ' is kept, so the result ends slightly over 250000.
                    If currentSize >= targetSize Then
                        startIndex = i
                        Exit For
                    End If
                Next

                ' Keep only the recent lines
                Dim recentLines As New List(Of String)
                If startIndex < linesToKeep.Count Then
                    For i As Integer = startIndex To linesToKeep.Count - 1
                        recentLines.Add(linesToKeep(i))
                    Next
                End If

                Try
                    ' Write recent content to temp file
                    File.WriteAllLines(tempFile, recentLines)

                    ' Replace old file with temp file
                    File.Delete(LogLoc)
                    ' The trimmed copy goes to a temp file first, so the old log is deleted only
                    ' after that copy has been written.
                    File.Move(tempFile, LogLoc)
                Catch ex As Exception
                    ' If rotation fails, try to ensure we have a valid log file
                    If File.Exists(tempFile) Then File.Delete(tempFile)
                    ' If the replace fails, both files are removed and logging restarts from an
                    ' empty file.
                    If File.Exists(LogLoc) Then File.Delete(LogLoc)
                End Try
            End If

ReopenStreams:
            ' Reopen streams
            _logStream = New FileStream(LogLoc, FileMode.Append, FileAccess.Write, FileShare.Read)
            _logWriter = New StreamWriter(_logStream)
            _logWriter.AutoFlush = True
        Catch ex As Exception
            ' If rotation fails, try to continue with existing stream
            Try
                ' Ensure streams are still valid
                If _logStream IsNot Nothing AndAlso Not _logStream.CanWrite Then
                    ' The stream is reopened only if the old one can no longer write. A stream
                    ' that is still writable is kept.
                    _logStream = New FileStream(LogLoc, FileMode.Append, FileAccess.Write, FileShare.Read)
                    _logWriter = New StreamWriter(_logStream)
                    _logWriter.AutoFlush = True
                End If
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as RotateLogFile, applied to the memory file.
    ''' </summary>
    Private Sub RotateMemoryLogFile()
        Try
            ' Close current stream
            _memoryWriter.Close()
            _memoryStream.Close()

            ' Rotate file - keep recent content (about 50% of max size)
            If File.Exists(MemoryLogLoc) Then
                Dim tempFile As String = MemoryLogLoc & ".tmp"
                Dim targetSize As Long = MaxFileSize \ 2 ' Target about half the max size
                Dim linesToKeep As New List(Of String)

                Try
                    ' Read all lines and keep the last portion
                    linesToKeep.AddRange(File.ReadAllLines(MemoryLogLoc))
                Catch ex As Exception
                    ' If reading fails, just delete and start fresh
                    File.Delete(MemoryLogLoc)
                    GoTo ReopenStreams
                End Try

                ' Find how many lines to keep to get to approximately targetSize
                Dim currentSize As Long = 0
                Dim startIndex As Integer = linesToKeep.Count
                For i As Integer = linesToKeep.Count - 1 To 0 Step -1
                    currentSize += linesToKeep(i).Length + 2 ' +2 for CrLf
                    If currentSize >= targetSize Then
                        startIndex = i
                        Exit For
                    End If
                Next

                ' Keep only the recent lines
                Dim recentLines As New List(Of String)
                If startIndex < linesToKeep.Count Then
                    For i As Integer = startIndex To linesToKeep.Count - 1
                        recentLines.Add(linesToKeep(i))
                    Next
                End If

                Try
                    ' Write recent content to temp file
                    File.WriteAllLines(tempFile, recentLines)

                    ' Replace old file with temp file
                    File.Delete(MemoryLogLoc)
                    File.Move(tempFile, MemoryLogLoc)
                Catch ex As Exception
                    ' If rotation fails, try to ensure we have a valid log file
                    If File.Exists(tempFile) Then File.Delete(tempFile)
                    If File.Exists(MemoryLogLoc) Then File.Delete(MemoryLogLoc)
                End Try
            End If

ReopenStreams:
            ' Reopen streams
            _memoryStream = New FileStream(MemoryLogLoc, FileMode.Append, FileAccess.Write, FileShare.Read)
            _memoryWriter = New StreamWriter(_memoryStream)
            _memoryWriter.AutoFlush = True
        Catch ex As Exception
            ' If rotation fails, try to continue with existing stream
            Try
                ' Ensure streams are still valid
                If _memoryStream IsNot Nothing AndAlso Not _memoryStream.CanWrite Then
                    _memoryStream = New FileStream(MemoryLogLoc, FileMode.Append, FileAccess.Write, FileShare.Read)
                    _memoryWriter = New StreamWriter(_memoryStream)
                    _memoryWriter.AutoFlush = True
                End If
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Opens both files and starts both writers. If any stream fails to open, the instance disposes
    ''' itself, and later AddMSG and LogMemory calls return at once.
    ''' </summary>
    Public Sub New()
        ' Determine log location with fallback
        Dim OkAtDefault As Boolean
        ' The log folder sits under the per-user local application data path.
        Dim LogFldr As String = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + "\ObraVia\Launchpad"

        If System.IO.Directory.Exists(LogFldr) = False Then
            Try
                System.IO.Directory.CreateDirectory(LogFldr)
            Catch ex As Exception
                ' Log fails to create in intended location
                OkAtDefault = True
            End Try
        End If

        ' The root-of-drive paths are used only when creating the folder throws. An existing
        ' folder is used as is.
        If OkAtDefault = True Then
            LogLoc = "C:\" & "Log.txt"
            MemoryLogLoc = "C:\" & "Memory.txt"
        Else
            LogLoc = LogFldr & "\Log.txt"
            MemoryLogLoc = LogFldr & "\Memory.txt"
        End If

        _messageQueue = New BlockingCollection(Of String)(_maxQueueSize)
        _memoryQueue = New BlockingCollection(Of String)(_maxQueueSize)
        _cancellationTokenSource = New CancellationTokenSource()

        ' Initialize the log file writer with persistent stream
        Try
            ' Open persistent file stream and writer
            _logStream = New FileStream(LogLoc, FileMode.Append, FileAccess.Write, FileShare.Read)
            _logWriter = New StreamWriter(_logStream)
            _logWriter.AutoFlush = True ' Ensure data is written immediately

            ' Open persistent memory log stream and writer
            _memoryStream = New FileStream(MemoryLogLoc, FileMode.Append, FileAccess.Write, FileShare.Read)
            _memoryWriter = New StreamWriter(_memoryStream)
            _memoryWriter.AutoFlush = True

            ' Start background writer tasks
            _writerTask = Task.Factory.StartNew(AddressOf ProcessLogQueue, TaskCreationOptions.LongRunning)
            _memoryWriterTask = Task.Factory.StartNew(AddressOf ProcessMemoryQueue, TaskCreationOptions.LongRunning)
        Catch ex As Exception
            ' Clean up on failure
            Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Dispose of resources and cancel background writing task
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Order matters here. CompleteAdding lets each loop drain and exit, each wait allows up to 5
    ''' seconds, and only then is the token cancelled and the streams closed.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not _disposed Then
            ' Set first so AddMSG and LogMemory stop enqueuing during teardown, and a second call
            ' does nothing.
            _disposed = True

            If disposing Then
                Try
                    ' Complete the message queue to stop accepting new messages
                    If _messageQueue IsNot Nothing Then
                        _messageQueue.CompleteAdding()
                    End If
                    If _memoryQueue IsNot Nothing Then
                        _memoryQueue.CompleteAdding()
                    End If

                    ' Wait for background tasks to complete processing existing messages
                    If _writerTask IsNot Nothing Then
                        _writerTask.Wait(TimeSpan.FromSeconds(5)) ' Give 5 seconds to finish
                    End If

                    If _memoryWriterTask IsNot Nothing Then
                        _memoryWriterTask.Wait(TimeSpan.FromSeconds(5)) ' Give 5 seconds to finish
                    End If

                    ' Cancel any remaining processing
                    If _cancellationTokenSource IsNot Nothing Then
                        ' Stops a loop still draining after its wait ran out. Lines left in its
                        ' queue are not written.
                        _cancellationTokenSource.Cancel()
                        _cancellationTokenSource.Dispose()
                    End If

                    ' Close the persistent file writers and streams
                    If _logWriter IsNot Nothing AndAlso _logWriter.BaseStream IsNot Nothing Then
                        _logWriter.Flush()
                        _logWriter.Close()
                        _logWriter.Dispose()
                    End If
                    If _logStream IsNot Nothing Then
                        _logStream.Close()
                        _logStream.Dispose()
                    End If

                    If _memoryWriter IsNot Nothing AndAlso _memoryWriter.BaseStream IsNot Nothing Then
                        _memoryWriter.Flush()
                        _memoryWriter.Close()
                        _memoryWriter.Dispose()
                    End If
                    If _memoryStream IsNot Nothing Then
                        _memoryStream.Close()
                        _memoryStream.Dispose()
                    End If

                    ' Dispose of the collections
                    If _messageQueue IsNot Nothing Then
                        _messageQueue.Dispose()
                    End If
                    If _memoryQueue IsNot Nothing Then
                        _memoryQueue.Dispose()
                    End If
                Catch ex As Exception
                    ' Handle any exceptions during disposal
                End Try
            End If
        End If
    End Sub
End Class
