' Appends timestamped text messages and process memory readings to two text files in a fixed
' subfolder of the local application data folder. Each file is capped by size: once too large, it
' is deleted and restarted with the new entry. Write errors are swallowed, so a failed write loses
' that entry without notice.
Imports System
Public Class clsLog
    Public LogLoc As String = ""
    Public MemoryLogLoc As String = ""
    Sub AddMSG(ByVal MSG As String, Optional ByVal bIsError As Boolean = False)


        If MSG Is Nothing Then : Exit Sub : End If
        If String.IsNullOrEmpty(MSG) Then : Exit Sub : End If
        If MSG = "" Then : Exit Sub : End If

        ' Entries are tagged [ERROR] or [INFO], followed by the current culture's short date and a
        ' 12-hour time with milliseconds and AM/PM.
        If bIsError = True Then
            MSG = "[ERROR] " & Now.ToString("d") & " " & Now.ToString("hh:mm:ss.fff tt") & " -> " & MSG
        Else
            MSG = "[INFO] " & Now.ToString("d") & " " & Now.ToString("hh:mm:ss.fff tt") & " -> " & MSG
        End If
        MSG += vbNewLine
        If Not System.IO.File.Exists(LogLoc) Then
            Try
                System.IO.File.WriteAllText(LogLoc, MSG)
            Catch ex As Exception
            End Try
            Exit Sub
        End If
        ' Over 2,500,000 bytes the old log is discarded, not kept aside. If the delete fails, this
        ' message is dropped.
        If GetFileSize(LogLoc) > 2500000 Then '' gt 2.5mb
            Dim bErr As Boolean = False
            Try
                System.IO.File.Delete(LogLoc)
            Catch ex As Exception
                bErr = True
            End Try
            If bErr Then : Exit Sub : End If


            Try
                System.IO.File.WriteAllText(LogLoc, MSG)
            Catch ex As Exception
            End Try


            Exit Sub
        End If
        Try
            System.IO.File.AppendAllText(LogLoc, MSG)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Records the current process's working set and private memory in kilobytes, using invariant
    ''' thousands separators; for example, a working set of 52,428,800 bytes is written as 51,200K.
    ''' </summary>
    Sub LogMemory(ByVal Msg As String)

        Dim ThisProg As System.Diagnostics.Process = System.Diagnostics.Process.GetCurrentProcess

        Msg = "[" & Msg & "]"
        Msg &= " WorkingSet " & String.Format(System.Globalization.CultureInfo.InvariantCulture, _
                          "{0:N0}", ThisProg.WorkingSet64 / 1024) & "K |  PrivateMemorySize " & _
                          String.Format(System.Globalization.CultureInfo.InvariantCulture, _
                          "{0:N0}", ThisProg.PrivateMemorySize64 / 1024) & "K"
        Msg += vbNewLine
        If Not System.IO.File.Exists(MemoryLogLoc) Then
            Try
                System.IO.File.WriteAllText(MemoryLogLoc, Msg)
            Catch ex As Exception
            End Try
            Exit Sub
        End If
        ' The memory log has a lower cap of 500,000 bytes and restarts the same way.
        If GetFileSize(MemoryLogLoc) > 500000 Then '' gt 0.5mb
            Dim bErr As Boolean = False
            Try
                System.IO.File.Delete(MemoryLogLoc)
            Catch ex As Exception
                bErr = True
            End Try
            If bErr Then : Exit Sub : End If


            Try
                System.IO.File.WriteAllText(MemoryLogLoc, Msg)
            Catch ex As Exception
            End Try
            Exit Sub
        End If
        Try
            System.IO.File.AppendAllText(MemoryLogLoc, Msg)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Errors are ignored; the next LogMemory call creates the file again.
    ''' </summary>
    Sub DeleteMemoryLog()
        If System.IO.File.Exists(MemoryLogLoc) Then
            Try
                System.IO.File.Delete(MemoryLogLoc)
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Returns 0 when the file is missing, because a function that reaches End Function returns its
    ''' type's default.
    ''' </summary>
    Private Function GetFileSize(ByVal MyFilePath As String) As Long
        If System.IO.File.Exists(MyFilePath) Then
            Dim MyFile As New System.IO.FileInfo(MyFilePath)
            Return MyFile.Length

        End If
    End Function

    ''' <summary>
    ''' The folder is created before the file names are appended, and only here. A LogLoc or
    ''' MemoryLogLoc later pointed at a missing folder therefore fails silently on every write.
    ''' Folder creation errors are not caught and escape from the constructor.
    ''' </summary>
    Sub New()
        LogLoc = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\Launchpad"
        MemoryLogLoc = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\Launchpad"
        If Not (System.IO.Directory.Exists(LogLoc)) Then
            System.IO.Directory.CreateDirectory(LogLoc)
        End If
        LogLoc &= "\Log.txt"
        MemoryLogLoc &= "\Memory.txt"
    End Sub
End Class
