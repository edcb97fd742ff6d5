Imports System.Text.RegularExpressions
Imports MySql.Data.MySqlClient
Imports MySql.Data

''' <summary>
''' Logs clip playback rows into tables of a MySQL database named launchpad, and creates and checks
''' that database and its tables. Each method opens the single shared connection just for its own
''' statement and closes it again, so several of them do their work only when they find the
''' connection closed.
''' </summary>
Public Class clsDBLogger
    ''' <summary>
    ''' Created by whichever method needs it first, or replaced when ConnectionString is set; all
    ''' methods share this one object.
    ''' </summary>
    Private MySQL_Conn As MySqlConnection
    ''' <summary>
    ''' Only TestConnection writes this flag, so it stays False until a probe succeeds.
    ''' </summary>
    Private myWorking As Boolean
    Private myConnStr As String = ""


    Public ReadOnly Property Working() As Boolean
        Get
            Working = myWorking
        End Get
    End Property

    Public Property ConnectionString() As String
        Get
            Return myConnStr
        End Get
        Set(ByVal value As String)
            myConnStr = value
            ' Each assignment builds a new connection object, so later calls use the new string.
            MySQL_Conn = New MySqlConnection(myConnStr)
        End Set
    End Property

    Public Function TestConnection() As Boolean
        If MySQL_Conn Is Nothing Then MySQL_Conn = New MySqlConnection(myConnStr)
        Try
            ' Only a closed connection is probed by opening and closing it; if it is already open,
            ' no Return runs, the function yields False and Working keeps its old value.
            If MySQL_Conn.State = ConnectionState.Closed Then
                MySQL_Conn.Open()
                MySQL_Conn.Close()
                myWorking = True
                Return True
            End If
        Catch ex As Exception
            myWorking = False
            Return False
        End Try
    End Function


    Public Function CreateDB() As Boolean
        ' This built-in local root login is used only when no connection exists yet; otherwise the
        ' statement runs on the existing connection with its configured credentials.
        Dim ConnStr As String = "User id=root;server=127.0.0.1;password=YOUR_DB_PASSWORD"
        Dim SQL_Stmt As String = "CREATE DATABASE launchpad"

        If MySQL_Conn Is Nothing Then MySQL_Conn = New MySqlConnection(ConnStr)
        If MySQL_Conn Is Nothing Then Return False
        If SQL_Stmt = "" Then Return False

        Dim SQLC As New MySqlCommand(SQL_Stmt, MySQL_Conn)
        Dim recCNT As Integer = 0
        Dim exitflg As Boolean = False

        If Not MySQL_Conn.State = ConnectionState.Open Then
            Try
                MySQL_Conn.Open()
            Catch ex As Exception
                If Not ex.Message Is Nothing Then exitflg = True
            End Try
            If exitflg Then Return False
        End If

        Try
            ' MySQL rejects CREATE DATABASE for a name that already exists, so a second call
            ' returns False; the error text is discarded.
            recCNT = SQLC.ExecuteNonQuery()
        Catch ex As Exception
            Dim msg = ex.Message
            exitflg = True
        End Try

        ' The connection is closed whether or not the statement failed, but the command is
        ' disposed only on success.
        MySQL_Conn.Close()
        If exitflg Then Return False

        SQLC.Dispose()
        SQLC = Nothing

        Return True

    End Function

    Public Function DoesDBExist() As Boolean
        Dim ConnStr As String = "User id=root;server=127.0.0.1;password=YOUR_DB_PASSWORD"
        ' Same fallback login as CreateDB, used only when no connection exists yet.
        If MySQL_Conn Is Nothing Then MySQL_Conn = New MySqlConnection(ConnStr)
        If MySQL_Conn Is Nothing Then Return False

        Dim SQL_Stmt As String = "SHOW databases"

        Dim SQLC As MySqlCommand
        SQLC = New MySqlCommand(SQL_Stmt, MySQL_Conn)
        If SQLC Is Nothing Then Return False

        ' The check runs only on a closed connection; otherwise the function returns its default
        ' False. Errors from Open or ExecuteReader are not caught here and reach the caller.
        If MySQL_Conn.State = ConnectionState.Closed Then
            MySQL_Conn.Open()

            Dim SQLR As MySqlDataReader = SQLC.ExecuteReader()

            If SQLR.FieldCount > 0 Then
                While SQLR.Read
                    ' Each row's first column holds one database name; the match ignores case and
                    ' stops at the first hit.
                    If SQLR.GetString(0).ToString.ToLower = "launchpad" Then
                        DoesDBExist = True
                        Exit While
                    End If
                End While
            End If

            SQLR.Close()
            SQLR = Nothing


            SQLC.Dispose()
            SQLC = Nothing

            SQL_Stmt = Nothing


            MySQL_Conn.Close()

        End If

    End Function

    Public Function DoesTableExist(TableName As String) As Boolean
        ' Unlike the database check, this falls back to the configured connection string.
        If MySQL_Conn Is Nothing Then MySQL_Conn = New MySqlConnection(myConnStr)
        If MySQL_Conn Is Nothing Then Return False

        Dim SQL_Stmt As String = "SHOW TABLES FROM launchpad"
        Dim SQLC As MySqlCommand
        SQLC = New MySqlCommand(SQL_Stmt, MySQL_Conn)
        If SQLC Is Nothing Then Return False

        ' As in DoesDBExist, an already open connection gives False, and exceptions from Open or
        ' ExecuteReader reach the caller.
        If MySQL_Conn.State = ConnectionState.Closed Then
            MySQL_Conn.Open()

            Dim SQLR As MySqlDataReader = SQLC.ExecuteReader()

            If SQLR.FieldCount > 0 Then
                While SQLR.Read
                    ' Both sides are lower-cased, so "Show1" matches a table listed as "show1".
                    If SQLR.GetString(0).ToString.ToLower = TableName.ToLower Then
                        DoesTableExist = True
                        Exit While
                    End If

                End While
            End If

            SQLR.Close()
            SQLR = Nothing


            SQLC.Dispose()
            SQLC = Nothing

            SQL_Stmt = Nothing

            MySQL_Conn.Close()

        End If
    End Function

    ''' <summary>
    ''' Returns the launchpad table names in server order, or Nothing when the connection is not
    ''' closed, cannot be opened, the query fails, the result has no column or no table exists.
    ''' </summary>
    Public Function GetTables() As String()
        Dim issue As Boolean = False

        If MySQL_Conn Is Nothing Then MySQL_Conn = New MySqlConnection(myConnStr)
        If MySQL_Conn Is Nothing Then Return Nothing

        Dim TableNames As String() = Nothing
        Dim SQL_Stmt As String = "SHOW TABLES FROM launchpad"
        Dim SQLC As MySqlCommand
        SQLC = New MySqlCommand(SQL_Stmt, MySQL_Conn)

        ' The command already holds the statement text, so clearing this variable does not change
        ' it.
        SQL_Stmt = Nothing

        If MySQL_Conn.State = ConnectionState.Closed Then
            Try
                MySQL_Conn.Open()
            Catch ex As Exception
                Dim msg = ex.Message
                issue = True
            End Try
            If issue Then Return TableNames

            Dim SQLR As MySqlDataReader = Nothing

            Try
                SQLR = SQLC.ExecuteReader()
            Catch ex As Exception
                Dim msg = ex.Message
                issue = True
                ' The connection is closed here because the early return below skips the normal
                ' close.
                MySQL_Conn.Close()
            End Try

            If issue Then Return TableNames
            If SQLR Is Nothing Then Return TableNames

            If SQLR.FieldCount > 0 Then
                Dim i As Integer = 0
                While SQLR.Read
                    ' The array grows by one slot per row: with three tables it is resized to
                    ' lengths 1, 2 and 3, and i ends at 3. With zero rows it stays Nothing.
                    ReDim Preserve TableNames(i)
                    TableNames(i) = SQLR.GetString(0).ToString
                    i += 1
                End While
            Else
                Return TableNames
            End If

            SQLR.Close()
            SQLR = Nothing


            SQLC.Dispose()
            SQLC = Nothing


            MySQL_Conn.Close()

            Return TableNames

        Else
            Return TableNames
        End If

    End Function

    ''' <summary>
    ''' Runs CREATE or DROP for one table in launchpad. When both flags are True, the DROP text is
    ''' assigned second and replaces the CREATE text. With neither flag, nothing runs.
    ''' </summary>
    Public Sub TableMGMNT(TableName As String, Optional CREATE As Boolean = False, Optional DROP As Boolean = False)
        Dim issue As Boolean = False
        If MySQL_Conn Is Nothing Then
            Try
                MySQL_Conn = New MySqlConnection(myConnStr)
            Catch ex As Exception
                If Not ex.Message Is Nothing Then issue = True
            End Try
            If issue Then Return
        End If

        ' Doubling backticks keeps the name inside the quoted identifier, so a`b becomes a``b;
        ' Nothing is treated as an empty name.
        Dim safeTableName As String = If(TableName, "").Replace("`", "``")

        Dim SQL_Stmt As String = ""
        ' This is the column layout that AddRecord fills: a text date, channel and clip names up
        ' to 45 characters, and RunTime with one decimal place.
        If CREATE Then SQL_Stmt = "CREATE TABLE `launchpad`.`" & safeTableName & "` (`ID` INTEGER UNSIGNED NOT NULL AUTO_INCREMENT,`Date` VARCHAR(45) NOT NULL,`Channel` VARCHAR(45) NOT NULL,`ClipName` VARCHAR(45) NOT NULL,`RunTime` DECIMAL(10,1) UNSIGNED NOT NULL,  PRIMARY KEY (`ID`))"
        If DROP Then SQL_Stmt = "DROP TABLE IF EXISTS `launchpad`.`" & safeTableName & "`"


        If SQL_Stmt = "" Then Return
        Dim SQLC As New MySqlCommand(SQL_Stmt, MySQL_Conn)

        Dim recCNT As Integer = 0

        ' Opens the connection unless it is already open. An open failure returns without logging,
        ' while an execute failure below is logged.
        If Not MySQL_Conn.State = ConnectionState.Open Then
            Try
                MySQL_Conn.Open()
            Catch ex As Exception
                If Not ex.Message Is Nothing Then issue = True
            End Try
            If issue Then Return

        End If

        Try
            recCNT = SQLC.ExecuteNonQuery()
        Catch ex As Exception
            Dim msg = ex.Message
            LOG.AddMSG("clsDBLogger->TableMGMNT " & msg, True)
            issue = True
        End Try

        MySQL_Conn.Close()
        If issue Then Return

        SQLC.Dispose()
        SQLC = Nothing

    End Sub

    Public Sub AddRecord(TableName As String, ChannelName As String, ClipName As String, RunTime As Double)
        If MySQL_Conn Is Nothing Then
            Dim issue As Boolean = False
            Try
                MySQL_Conn = New MySqlConnection(myConnStr)
            Catch ex As Exception
                If Not ex.Message Is Nothing Then issue = True
            End Try
            If issue Then Return
        End If

        ' VB treats Nothing as equal to "", so missing text also ends here; a zero RunTime means
        ' no row is written.
        If TableName = "" Or ChannelName = "" Or ClipName = "" Or RunTime = 0 Then Exit Sub

        ' Only the table name is escaped this way, while the two text values go through
        ' CleanseData.
        TableName = TableName.Replace("`", "``")
        ChannelName = CleanseData(ChannelName)
        ClipName = CleanseData(ClipName)

        ' A purely numeric name gets an underscore prefix, so "42" is stored as "_42".
        If IsNumeric(ChannelName) Then
            ChannelName = "_" & ChannelName
        End If
        If IsNumeric(ClipName) Then
            ClipName = "_" & ClipName
        End If


        ' Rounded to two places (3.14159 becomes 3.14), and negatives are clamped to 0 before
        ' binding.
        Dim nRunTime As Decimal = Math.Round(RunTime, 2)
        If nRunTime < 0 Then nRunTime = 0

        ' Only the table name is spliced into the SQL; the four values are bound as parameters.
        Dim SQL_Stmt As String = "INSERT INTO launchpad.`" & TableName & "` (Date,Channel,ClipName,RunTime) VALUES(@Date,@Channel,@ClipName,@RunTime)"
        If SQL_Stmt = "" Then Exit Sub


        Dim SQLC As New MySqlCommand(SQL_Stmt, MySQL_Conn)
        ' The date is stored as text in the current culture's default format.
        SQLC.Parameters.AddWithValue("@Date", CStr(Now))
        SQLC.Parameters.AddWithValue("@Channel", ChannelName)
        SQLC.Parameters.AddWithValue("@ClipName", ClipName)
        SQLC.Parameters.AddWithValue("@RunTime", nRunTime)
        Dim recCNT As Integer = 0

        Dim exitflg As Boolean

        ' The insert happens only when the connection is closed; if it is open, the record is
        ' dropped with no log entry. An execute error is logged, and the connection is still
        ' closed afterwards.
        If MySQL_Conn.State = ConnectionState.Closed Then
            exitflg = False
            Try
                MySQL_Conn.Open()
            Catch ex As Exception
                If Not ex.Message Is Nothing Then exitflg = True
            End Try
            If exitflg Then Return

            Try
                recCNT = SQLC.ExecuteNonQuery()
            Catch ex As Exception
                If Not ex Is Nothing Then
                    Dim msg = ex.Message
                    LOG.AddMSG("clsDBLogger->AddRecord " & msg, True)
                End If
            End Try

            MySQL_Conn.Close()

            SQLC.Dispose()
            SQLC = Nothing


        End If




    End Sub

    ''' <summary>
    ''' Replaces ASCII punctuation and symbols (codes 33–47, 91–96, 123–127) with underscores,
    ''' reports the match count through changeCount, and shortens long results to fit the
    ''' 45-character columns.
    ''' </summary>
    Private Function CleanseData(textToCleanse As String, Optional ByRef changeCount As Integer = 0) As String
        Dim removeChars As [String] = [String].Empty
        ' add the most common forbidden characters
        For i As Integer = 33 To 47
            removeChars += ChrW(i)
        Next
        For i As Integer = 91 To 96
            ' The backslash and the closing bracket get a leading backslash so that they stay
            ' literal inside the regex character class.
            If i = 92 Or i = 93 Then removeChars += "\"
            removeChars += ChrW(i)
        Next
        For i As Integer = 123 To 127
            removeChars += ChrW(i)
        Next
        Dim strRegex As String = "[" & removeChars & "]"
        ' For example, "a/b!c" has two matches, becomes "a_b_c" and sets changeCount to 2; spaces,
        ' letters and digits are kept.
        If Regex.IsMatch(textToCleanse, strRegex) Then
            changeCount = Regex.Matches(textToCleanse, strRegex).Count
            textToCleanse = Regex.Replace(textToCleanse, strRegex, "_", RegexOptions.IgnoreCase)
        End If
        ' A result over 45 characters keeps its first 40 and gains "...", giving 43 characters.
        If textToCleanse.Length > 45 Then
            textToCleanse = textToCleanse.Remove(40, textToCleanse.Length - 40) & "..."
        End If
        Return textToCleanse

    End Function

End Class
