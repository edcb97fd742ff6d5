' Wraps a FileSystemWatcher that watches either a single file or a whole folder, and re-publishes
' its notifications as FileChanged, FileRenamed and WatcherError. Create, change and delete
' notifications go to a BackgroundWorker, which logs file details to the console and then raises
' FileChanged on the worker's thread. Renames raise both FileRenamed and FileChanged directly on
' the watcher's thread. The last watch mode, path, filter and subfolder flag are stored, so
' OnError can rebuild the same watcher after a pause. Dispose stops the watcher before releasing
' the worker.
Imports System.IO
Imports System.Threading
Imports System.ComponentModel

Public Class clsFileWatcherHelper

    Private WithEvents fileWatcher As FileSystemWatcher
    Private backgroundWorker As BackgroundWorker
    Private watchPath As String
    ''' <summary>
    ''' Tells OnError which start method to call again, and lets OnFileRenamed tell single-file
    ''' renames from folder renames.
    ''' </summary>
    Private watchIsFile As Boolean
    Private watchFilter As String = "*.*"
    Private watchIncludeSubdirectories As Boolean = True

    Public Event FileChanged(ByVal sender As Object, ByVal e As FileChangeEventArgs)
    Public Event FileRenamed(ByVal sender As Object, ByVal e As FileRenameEventArgs)
    ''' <summary>
    ''' The argument is only the error message text, not the exception.
    ''' </summary>
    Public Event WatcherError(ByVal sender As Object, ByVal e As String)

    Public Sub New()
        backgroundWorker = New BackgroundWorker()
        ' Handlers are attached once here and reused by every RunWorkerAsync call for the life of
        ' this object.
        backgroundWorker.WorkerSupportsCancellation = True
        AddHandler backgroundWorker.DoWork, AddressOf BackgroundWorker_DoWork
        AddHandler backgroundWorker.RunWorkerCompleted, AddressOf BackgroundWorker_RunWorkerCompleted
    End Sub

    Public Sub StartWatchingFile(filePathToWatch As String)
        Try
            If String.IsNullOrEmpty(filePathToWatch) Then
                Return
            End If

            ' Watching one file means watching its folder with the file name as the filter. For
            ' C:\data\a.txt the watcher path is C:\data and the filter is a.txt. A bare name such
            ' as a.txt gives an empty folder, so the existence check returns without watching.
            Dim directoryPath As String = IO.Path.GetDirectoryName(filePathToWatch)
            Dim fileName As String = IO.Path.GetFileName(filePathToWatch)

            ' This early return happens before StopWatching, so any watcher already running is
            ' left in place.
            If Not Directory.Exists(directoryPath) Then
                Return
            End If

            ' Stored before the new watcher exists, so a later error can rebuild it through
            ' OnError.
            watchPath = filePathToWatch
            watchIsFile = True

            ' Stop any existing watcher
            StopWatching()

            fileWatcher = New FileSystemWatcher()

            ' Set the path to watch
            fileWatcher.Path = directoryPath
            fileWatcher.Filter = fileName
            fileWatcher.IncludeSubdirectories = False

            ' Configure what changes to watch for
            fileWatcher.NotifyFilter = NotifyFilters.LastWrite Or
                                      NotifyFilters.FileName Or
                                      NotifyFilters.Size Or
                                      NotifyFilters.CreationTime

            ' Register event handlers
            AddHandler fileWatcher.Created, AddressOf OnFileChanged
            AddHandler fileWatcher.Changed, AddressOf OnFileChanged
            AddHandler fileWatcher.Deleted, AddressOf OnFileChanged
            AddHandler fileWatcher.Renamed, AddressOf OnFileRenamed
            ' All three change kinds share OnFileChanged, while renames get their own handler
            ' because they carry both an old and a new name.
            AddHandler fileWatcher.Error, AddressOf OnError

            ' Enable the watcher
            fileWatcher.EnableRaisingEvents = True

        Catch ex As Exception
            ' Failures while building the watcher are reported through WatcherError instead of
            ' being thrown to the caller.
            If Not ex Is Nothing Then
                Dim errorMsg As String = ex.Message
                RaiseEvent WatcherError(Me, errorMsg)
            End If

        End Try
    End Sub
    'Start watching a specific path
    Public Sub StartWatching(pathToWatch As String, Optional filter As String = "*.*", Optional includeSubdirectories As Boolean = True)
        Try
            ' Validate the path
            If Not Directory.Exists(pathToWatch) Then
                ' A missing folder is only written to the console and does not raise WatcherError.
                ' As in the single-file method, the current watcher keeps running.
                Console.WriteLine($"Error: Path '{pathToWatch}' does not exist or is not accessible.")
                Return
            End If

            watchPath = pathToWatch
            watchIsFile = False
            watchFilter = filter
            watchIncludeSubdirectories = includeSubdirectories
            ' Stop any existing watcher
            StopWatching()

            ' Create new FileSystemWatcher
            fileWatcher = New FileSystemWatcher()

            ' Set the path to watch
            fileWatcher.Path = pathToWatch
            ' Unlike single-file mode, DirectoryName is added to the notify filter below, so
            ' folder creates, deletes and renames are reported too.
            fileWatcher.Filter = filter
            fileWatcher.IncludeSubdirectories = includeSubdirectories

            ' Configure what changes to watch for
            fileWatcher.NotifyFilter = NotifyFilters.LastWrite Or
                                      NotifyFilters.FileName Or
                                      NotifyFilters.DirectoryName Or
                                      NotifyFilters.Size Or
                                      NotifyFilters.CreationTime

            ' Register event handlers
            AddHandler fileWatcher.Created, AddressOf OnFileChanged
            AddHandler fileWatcher.Changed, AddressOf OnFileChanged
            AddHandler fileWatcher.Deleted, AddressOf OnFileChanged
            AddHandler fileWatcher.Renamed, AddressOf OnFileRenamed
            AddHandler fileWatcher.Error, AddressOf OnError

            ' Enable the watcher
            fileWatcher.EnableRaisingEvents = True
        Catch ex As Exception
            If Not ex Is Nothing Then
                Dim errorMsg As String = ex.Message
                RaiseEvent WatcherError(Me, errorMsg)
            End If
        End Try
    End Sub

    'Stop watching
    Public Sub StopWatching()
        ' Disables events before disposing. Calling this again does nothing once the field is
        ' Nothing.
        If fileWatcher IsNot Nothing Then
            fileWatcher.EnableRaisingEvents = False
            fileWatcher.Dispose()
            fileWatcher = Nothing
        End If
    End Sub

    'Handle file change events
    Private Sub OnFileChanged(sender As Object, e As FileSystemEventArgs)
        ' The worker handles one change at a time. A change that arrives while it is still running
        ' is not queued and produces no FileChanged event.
        If Not backgroundWorker.IsBusy Then
            ' Create a small data structure to pass to background worker
            Dim changeInfo As New FileChangeInfo() With {
            .ChangeType = e.ChangeType,
            .FullPath = e.FullPath,
            .Name = e.Name,
            .Timestamp = DateTime.Now
        }

            ' The change details are copied into a FileChangeInfo here, so the worker does not
            ' depend on the watcher's event arguments after this handler returns.
            backgroundWorker.RunWorkerAsync(changeInfo)
        End If
    End Sub

    Private Sub OnFileRenamed(sender As Object, e As RenamedEventArgs)
        Try
            ' Runs on the watcher's thread, not the worker's, so subscribers get these events on a
            ' different thread from other changes and must marshal to the UI themselves.
            If e Is Nothing Then Return

            ' When a single file is watched, a rename onto its name counts as a rename, otherwise as a delete
            Dim expectedFileName As String = Path.GetFileName(watchPath)
            ' Example, watching C:\data\a.txt: renaming b.txt to a.txt gives a.txt here, which
            ' matches and is reported as Renamed with the new path. Renaming a.txt to b.txt gives
            ' b.txt, which does not match and is reported as Deleted with the old path
            ' C:\data\a.txt.
            Dim currentFileName As String = Path.GetFileName(e.FullPath)

            ' With no watchPath, or a watched folder, every rename is reported as Renamed with the new path.
            Dim useDeleteCreateBehavior As Boolean = True
            If Not String.IsNullOrEmpty(watchPath) AndAlso watchIsFile Then
                ' The comparison ignores case, so A.TXT matches a watched a.txt.
                useDeleteCreateBehavior = String.Equals(currentFileName, expectedFileName, StringComparison.OrdinalIgnoreCase)
            End If

            ' Starts with the delete form built from the old path and name, and switches to the
            ' rename form only when the flag above is set.
            Dim synthesisedChangeType As WatcherChangeTypes = WatcherChangeTypes.Deleted
            Dim synthesisedFullPath As String = e.OldFullPath
            Dim synthesisedName As String = e.OldName

            If useDeleteCreateBehavior Then
                synthesisedChangeType = WatcherChangeTypes.Renamed
                synthesisedFullPath = e.FullPath
                synthesisedName = e.Name
            End If

            ' Raise renamed event with old/new details
            RaiseEvent FileRenamed(Me, New FileRenameEventArgs() With {
                .OldName = e.OldName,
                .NewName = e.Name,
                .FullPath = e.FullPath,
                .OldFullPath = e.OldFullPath,
                .Timestamp = DateTime.Now
            })

            ' Also raise FileChanged so subscribers of FileChanged see the rename
            RaiseEvent FileChanged(Me, New FileChangeEventArgs() With {
                .ChangeType = synthesisedChangeType,
                .FullPath = synthesisedFullPath,
                .Name = synthesisedName,
                .Timestamp = DateTime.Now
            })

        Catch ex As Exception
            If Not ex Is Nothing Then
                Dim errorMsg As String = ex.Message
            End If
        End Try
    End Sub

    'Handle watcher errors
    Private Sub OnError(sender As Object, e As ErrorEventArgs)
        ' Falls back to fixed text when the error carries no exception.
        RaiseEvent WatcherError(Me, If(e?.GetException()?.Message, "File watcher error"))
        ' Blocks the thread that raised the error for five seconds before retrying.
        Thread.Sleep(5000)
        Try
            ' Restart watching if there is an error
            If Not String.IsNullOrEmpty(watchPath) Then
                ' Restarting through the same start method disposes the failed watcher inside it
                ' and builds a new one with the stored settings.
                If watchIsFile Then
                    StartWatchingFile(watchPath)
                Else
                    StartWatching(watchPath, watchFilter, watchIncludeSubdirectories)
                End If
            End If
        Catch ex As Exception
            If Not ex Is Nothing Then
                Dim errorMsg As String = ex.Message
                RaiseEvent WatcherError(Me, errorMsg)
            End If
        End Try
    End Sub

    'Background worker to process file changes
    Private Sub BackgroundWorker_DoWork(sender As Object, e As DoWorkEventArgs)
        ' The argument is always the FileChangeInfo passed by OnFileChanged.
        Dim changeInfo As FileChangeInfo = CType(e.Argument, FileChangeInfo)

        Try
            ' Process based on change type
            Select Case changeInfo.ChangeType
                ' Renamed never reaches this switch, because renames are handled by OnFileRenamed
                ' and never start the worker.
                Case WatcherChangeTypes.Created
                    ProcessCreatedFile(changeInfo.FullPath)

                Case WatcherChangeTypes.Changed
                    ProcessModifiedFile(changeInfo.FullPath)

                Case WatcherChangeTypes.Deleted
                    ProcessDeletedFile(changeInfo.FullPath)

            End Select

            ' Raise the event
            Dim args As New FileChangeEventArgs() With {
            .ChangeType = changeInfo.ChangeType,
            .FullPath = changeInfo.FullPath,
            .Name = changeInfo.Name,
            .Timestamp = changeInfo.Timestamp
        }

            ' Raised on the worker's thread, after the console logging above has finished.
            RaiseEvent FileChanged(Me, args)

        Catch ex As Exception
            If Not ex Is Nothing Then
                Dim errorMsg As String = ex.Message
            End If
        End Try
    End Sub

    'Runs when background worker completes
    Private Sub BackgroundWorker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs)
        ' DoWork catches its own exceptions, so this sees an error only if something escapes that
        ' handler.
        If e IsNot Nothing AndAlso e.Error IsNot Nothing Then
            Dim errorMsg As String = e.Error.Message
        End If
    End Sub


    Private Sub ProcessCreatedFile(filePath As String)
        Try
            ' The file may already be gone by the time the worker runs, so existence is checked
            ' before reading its size.
            If System.IO.File.Exists(filePath) Then
                Dim fileInfo As New System.IO.FileInfo(filePath)
                Console.WriteLine($"    -> Size: {fileInfo.Length} bytes")
            End If

        Catch ex As Exception
            If Not ex Is Nothing Then
                Dim errorMsg As String = ex.Message
            End If
        End Try

    End Sub

    Private Sub ProcessModifiedFile(filePath As String)
        Try
            ' Check if file still exists and is accessible
            If System.IO.File.Exists(filePath) Then
                ' The file may still be locked or half written. Errors here are printed and do not
                ' stop FileChanged from being raised.
                Dim fileInfo As New System.IO.FileInfo(filePath)
                Console.WriteLine($"    -> Modified size: {fileInfo.Length} bytes, Last write: {fileInfo.LastWriteTime}")
            End If
        Catch ex As Exception
            Console.WriteLine($"    -> Error accessing file: {ex.Message}")
            If Not ex Is Nothing Then
                Dim errorMsg As String = ex.Message
            End If
        End Try
    End Sub

    Private Sub ProcessDeletedFile(filePath As String)
    End Sub

    Public Sub Dispose()
        ' The watcher is stopped first so no new change can start the worker while it is being
        ' disposed.
        StopWatching()
        If backgroundWorker IsNot Nothing Then
            backgroundWorker.Dispose()
        End If
    End Sub
End Class

''' <summary>
''' Sent by FileChanged, both from the worker and from OnFileRenamed, where ChangeType is either
''' Renamed or Deleted.
''' </summary>
Public Class FileChangeEventArgs
    Inherits EventArgs

    Public Property ChangeType As WatcherChangeTypes
    Public Property FullPath As String
    Public Property Name As String
    Public Property Timestamp As DateTime
End Class

''' <summary>
''' Carries both the old and the new names and full paths of a rename, taken unchanged from the
''' watcher.
''' </summary>
Public Class FileRenameEventArgs
    Inherits EventArgs

    Public Property OldName As String
    Public Property NewName As String
    Public Property FullPath As String

    Public Property OldFullPath As String
    Public Property Timestamp As DateTime
End Class

''' <summary>
''' Internal carrier passed to RunWorkerAsync. It has the same fields as FileChangeEventArgs and is
''' copied into one inside DoWork.
''' </summary>
Public Class FileChangeInfo
    Public Property ChangeType As WatcherChangeTypes
    Public Property FullPath As String
    Public Property Name As String
    Public Property Timestamp As DateTime
End Class
