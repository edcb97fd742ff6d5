''' <summary>
''' Runs every file in a Startup or Shutdown folder under a media path by handing each to the shell,
''' and creates the folder instead when it is missing. The constructor normalises the path,
''' RunStartupScripts or RunShutdownScripts picks the folder, and SearchDir launches its files;
''' errors are swallowed throughout.
''' </summary>
Public Class clsScripts
    Public Sub New(ByVal MediaPath As String)
        ' Adds a trailing backslash so the folder names below join correctly, e.g. "D:\Content"
        ' becomes "D:\Content\Startup".
        If MediaPath.EndsWith("\") = False Then MediaPath &= "\"
        myMediaPath = MediaPath
    End Sub
    Private myMediaPath As String
    Public Sub RunStartupScripts()
        ' On a first run the folder is only created and nothing is launched; scripts run from the
        ' next call on.
        If IO.Directory.Exists(myMediaPath & "Startup") = True Then
            SearchDir(True)
            Exit Sub
        Else
            Try
                IO.Directory.CreateDirectory(myMediaPath & "Startup")
            Catch ex As Exception
            End Try
        End If
    End Sub
    Public Sub RunShutdownScripts()
        If IO.Directory.Exists(myMediaPath & "Shutdown") = True Then
            SearchDir(False)
            Exit Sub
        Else
            Try
                IO.Directory.CreateDirectory(myMediaPath & "Shutdown")
            Catch ex As Exception
            End Try
        End If
    End Sub
    Private Sub SearchDir(ByVal Startup As Boolean)
        If Startup Then
            Dim strFilename() As String
            'Startup
            Try : strFilename = IO.Directory.GetFiles(myMediaPath & "Startup")
            Catch ex As Exception
                strFilename = Nothing
            End Try
            If strFilename Is Nothing = False Then
                For Z As Integer = 0 To strFilename.Length - 1
                    ' Files start in the order GetFiles returns them and are not waited on, so
                    ' several scripts may run at once.
                    If IO.File.Exists(strFilename(Z)) Then
                        Try
                            Process.Start(strFilename(Z))
                        Catch ex As Exception
                        End Try
                    End If
                Next
            Else
                Exit Sub
            End If
        Else
            Dim strFilename() As String
            Try : strFilename = IO.Directory.GetFiles(myMediaPath & "Shutdown")
            Catch ex As Exception
                strFilename = Nothing
            End Try
            If strFilename Is Nothing = False Then
                For Z As Integer = 0 To strFilename.Length - 1
                    Try
                        Process.Start(strFilename(Z))
                    Catch ex As Exception

                    End Try
                Next
            End If
        End If
    End Sub
End Class
