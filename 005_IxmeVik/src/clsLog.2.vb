' Writes timestamped one-line messages to a text log and process memory figures to a separate
' memory log. Both files sit in a fixed subfolder of the local application-data folder, which the
' constructor sets up. Each file is deleted and started again once it passes its size limit. All
' file errors are caught and dropped, so logging never raises an exception to the caller.
Imports System.Runtime.InteropServices
Imports System.IO

Public Class clsLog


    Public LogLoc As String = ""
    Public MemoryLogLoc As String = ""

    ''' <summary>
    ''' Ignores Nothing or empty messages. Otherwise it writes a tagged, timestamped line and starts
    ''' a new file when the log exceeds 5,000,000 bytes.
    ''' </summary>
    Public Sub AddMSG(ByVal MSG As String, Optional ByVal bIsError As Boolean = False)
        If String.IsNullOrEmpty(MSG) = False Then


            Try
                ' Removing line breaks keeps each message on exactly one line of the log.
                MSG = MSG.Replace(vbCr, String.Empty)
                MSG = MSG.Replace(vbLf, String.Empty)
            Catch ex As Exception

            End Try

            If bIsError = True Then
                ' The prefix is the short date in the current culture, then 12-hour time with
                ' milliseconds, as in "[ERROR] <date> 03:15:07.042 PM -> text".
                MSG = "[ERROR] " & Now.ToString("d") & " " & Now.ToString("hh:mm:ss.fff tt") & " -> " & MSG
            Else
                MSG = "[INFO] " & Now.ToString("d") & " " & Now.ToString("hh:mm:ss.fff tt") & " -> " & MSG
            End If


            MSG = MSG & vbCrLf

            Dim bIsError2 As Boolean = False

            If System.IO.File.Exists(LogLoc) = False Then
                Try
                    System.IO.File.WriteAllText(LogLoc, MSG)
                Catch ex As Exception
                    bIsError2 = True
                End Try
            Else
                If GetFileSize(LogLoc) > 5000000 Then
                    Try
                        System.IO.File.Delete(LogLoc)
                    Catch ex As Exception
                        bIsError2 = True
                    End Try

                    ' A new file is written only when the delete succeeded, so a locked log is
                    ' left as it is.
                    If bIsError2 = False Then
                        Try
                            System.IO.File.WriteAllText(LogLoc, MSG)
                        Catch ex As Exception
                            bIsError2 = True
                        End Try
                    End If

                Else
                    Try
                        System.IO.File.AppendAllText(LogLoc, MSG)
                    Catch ex As Exception
                        bIsError2 = True
                    End Try

                End If

            End If

        End If

    End Sub


    ''' <summary>
    ''' Records the working set and private bytes in kilobytes. For example, 52,428,800 bytes
    ''' divided by 1024 prints as "51,200K", with the comma from the invariant culture.
    ''' </summary>
    Public Sub LogMemory(ByVal Msg As String)
        Dim proc As Process = Process.GetCurrentProcess()

        Msg = "[" & Msg & "]"
        Msg = Msg & " WorkingSet " & _
            String.Format(System.Globalization.CultureInfo.InvariantCulture, _
                          "{0:N0}", proc.WorkingSet64 / 1024) & _
            "K |  PrivateMemorySize " & _
            String.Format(System.Globalization.CultureInfo.InvariantCulture, _
                          "{0:N0}", proc.PrivateMemorySize64 / 1024) & "K"

        Msg = Msg & vbCrLf


        If System.IO.File.Exists(MemoryLogLoc) = False Then
            Try
                System.IO.File.WriteAllText(MemoryLogLoc, Msg)
            Catch ex As Exception
            End Try
        Else
            ' The memory log starts over at a lower limit of 500,000 bytes.
            If GetFileSize(MemoryLogLoc) > (500000) Then
                Dim bErr As Boolean = False
                Try
                    System.IO.File.Delete(MemoryLogLoc)
                Catch ex As Exception
                    bErr = True
                End Try
                If bErr = False Then
                    Try
                        System.IO.File.WriteAllText(MemoryLogLoc, Msg)
                    Catch ex As Exception
                    End Try
                End If

            Else
                Try
                    System.IO.File.AppendAllText(MemoryLogLoc, Msg)
                Catch ex As Exception
                End Try

            End If

        End If
    End Sub

    Public Sub DeleteMemoryLog()
        If System.IO.File.Exists(MemoryLogLoc) = True Then
            Try
                System.IO.File.Delete(MemoryLogLoc)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns the size in bytes, or 0 when the file is missing or its information cannot be read,
    ''' so the size checks then take the append path.
    ''' </summary>
    Private Function GetFileSize(ByVal MyFilePath As String) As Long
        If System.IO.File.Exists(MyFilePath) = True Then
            Dim myFileInfo As FileInfo
            Try
                myFileInfo = New FileInfo(MyFilePath)
            Catch ex As Exception
                myFileInfo = Nothing
            End Try
            If myFileInfo Is Nothing Then
                Return 0
            Else
                Dim FileSizeLongm As Long = myFileInfo.Length
                myFileInfo = Nothing
                Return FileSizeLongm
            End If
        Else
            Return 0
        End If
    End Function

    Public Sub New()
        LogLoc = System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\Launchpad"
        MemoryLogLoc = System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\Launchpad"


        Dim bIsError As Boolean
        If Directory.Exists(LogLoc) = False Then
            Try
                Directory.CreateDirectory(LogLoc)
            Catch ex As Exception
                bIsError = True
            End Try
        End If

        ' If the folder could not be created, both fields keep the bare folder path, so later
        ' writes fail inside their Try blocks and nothing is logged.
        If bIsError = False Then
            LogLoc = LogLoc & "\Log.txt"
            MemoryLogLoc = MemoryLogLoc & "\Memory.txt"
        End If

    End Sub


End Class
