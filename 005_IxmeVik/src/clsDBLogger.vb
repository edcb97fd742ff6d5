' Records timed clip entries in a MySQL database named launchpad, one row per call holding a text
' date, a channel, a clip name and a run time, in tables the caller names. Setting
' ConnectionString feeds one shared MySqlConnection that EnsureConnection builds but never opens;
' TestConnection, GetTables and TableMGMNT open and close that shared object around their work.
' CreateDB, DoesDBExist, DoesTableExist and AddRecord open their own short-lived connections
' instead. Server-level checks use ServerConnStr, which drops the database name so they work
' before launchpad exists. AddRecord only succeeds once the database and the table exist, so
' CreateDB and TableMGMNT with CREATE come first.
Imports MySql.Data.MySqlClient
Imports System.Text
Imports System.Text.RegularExpressions


Public Class clsDBLogger
    Implements IDisposable

    ''' <summary>
    ''' Shared connection used by TestConnection, GetTables and TableMGMNT; it is only constructed
    ''' here, and each of those methods opens it when needed.
    ''' </summary>
    Private MySQL_Conn As MySqlConnection
    Private disposed As Boolean = False
    ''' <summary>
    ''' Changed only by TestConnection: True after a successful open and close, False after a failed
    ''' one.
    ''' </summary>
    Private myWorking As Boolean
    Private myConnStr As String = ""

    Public ReadOnly Property Working As Boolean
        Get
            Return myWorking
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the connection string and ensures the connection is established if necessary.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return myConnStr
        End Get
        Set(value As String)
            ' A different string disposes the old connection so that EnsureConnection builds a
            ' fresh one from the new string; assigning the same string keeps the existing object.
            If MySQL_Conn IsNot Nothing AndAlso value <> myConnStr Then
                MySQL_Conn.Dispose()
                MySQL_Conn = Nothing
            End If
            myConnStr = value
            ' A blank or whitespace string is stored but no connection object is built for it.
            If Not String.IsNullOrEmpty(myConnStr.Trim()) Then
                EnsureConnection()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Ensures that the MySQL_Conn object is initialized.
    ''' </summary>
    ''' <returns>True if the connection is successfully initialized, False otherwise.</returns>
    Private Function EnsureConnection() As Boolean
        Try
            ' The connection is rebuilt when it is missing or Broken. Setting a new
            ' ConnectionString releases the old connection, so it is rebuilt here.
            If MySQL_Conn Is Nothing OrElse MySQL_Conn.State = ConnectionState.Broken Then
                MySQL_Conn?.Dispose()
                MySQL_Conn = New MySqlConnection(myConnStr)
            End If
        Catch ex As Exception
            ' Reached when the MySqlConnection constructor rejects the string, for example a
            ' malformed one; the failure is not logged.
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Tests the connection to the MySQL database.
    ''' </summary>
    ''' <returns>True if the connection test is successful, False otherwise.</returns>
    Public Function TestConnection() As Boolean
        Dim isSuccessful As Boolean = False
        Try
            If Not EnsureConnection() Then Return False
            ' Only a Closed connection is probed; in any other state the method returns False and
            ' leaves Working unchanged.
            If MySQL_Conn.State = ConnectionState.Closed Then
                MySQL_Conn.Open()
                MySQL_Conn.Close()
                myWorking = True
                isSuccessful = True
            End If
        Catch ex As Exception
            Dim ErrMSG As String = "mySQL TestConnection Failed"
            If ex.Message IsNot Nothing Then ErrMSG &= ": " & ex.Message
            LOG?.AddMSG(ErrMSG, True)
            myWorking = False
            isSuccessful = False
        End Try
        Return isSuccessful
    End Function

    ''' <summary>
    ''' Creates a new database in MySQL.
    ''' </summary>
    ''' <returns>True if the database creation is successful, False otherwise.</returns>
    Public Function CreateDB() As Boolean
        Dim noDBconn As String = ServerConnStr()
        ' The database name is fixed, and every statement in this class targets launchpad.
        Dim SQLcmd As String = "CREATE DATABASE launchpad"
        Using DBconn As New MySqlConnection(noDBconn)
            Try
                DBconn.Open()
                Using SQL_Command As New MySqlCommand(SQLcmd, DBconn)
                    SQL_Command.ExecuteNonQuery()
                    Return True
                End Using
            Catch ex As Exception
                If ex.Message IsNot Nothing Then LOG?.AddMSG("clsDBLogger->CreateDB: " & ex.Message.ToString, True)
                Return False
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Checks if a MySQL database exists.
    ''' </summary>
    ''' <returns>True if the database exists, False otherwise.</returns>
    Public Function DoesDBExist() As Boolean
        Dim dbExists As Boolean = False
        Dim ConnStr As String = ServerConnStr()
        Using con As New MySqlConnection(ConnStr)
            Try
                con.Open()

                Using cmd As New MySqlCommand("SHOW databases", con)
                    Using reader As MySqlDataReader = cmd.ExecuteReader()
                        If reader.FieldCount > 0 Then
                            While reader.Read()
                                ' Lowercasing makes the match case-insensitive, so a row reading
                                ' "LaunchPad" also counts.
                                If reader.GetString(0).ToString.ToLower = "launchpad" Then
                                    dbExists = True
                                    Exit While
                                End If
                            End While
                        End If
                    End Using
                End Using
            Catch ex As Exception
                Dim ExMsg As String = "Error checking database existence: "
                If ex.Message IsNot Nothing Then ExMsg &= ex.Message.ToString
                LOG?.AddMSG(ExMsg, True)
                ' Any error gives False, the same result as a missing database, so callers cannot
                ' tell the two apart.
                Return False
            End Try
        End Using

        Return dbExists
    End Function

    ''' <summary>
    ''' Checks if a table exists in the specified databases.
    ''' </summary>
    ''' <param name="TableName">The name of the table to check.</param>
    ''' <returns>True if the table exists, False otherwise.</returns>
    Public Function DoesTableExist(TableName As String) As Boolean
        Dim tableExists As Boolean = False
        ' Uses the full connection string rather than ServerConnStr; if launchpad does not exist
        ' the SHOW TABLES statement fails, is logged, and the result is False.
        Using con As New MySqlConnection(myConnStr)
            Try
                con.Open()

                Using cmd As New MySqlCommand("SHOW TABLES FROM launchpad", con)
                    Using reader As MySqlDataReader = cmd.ExecuteReader()
                        While reader.Read()
                            If String.Equals(reader.GetString(0), TableName, StringComparison.OrdinalIgnoreCase) Then
                                tableExists = True
                                Exit While
                            End If
                        End While
                    End Using
                End Using
            Catch ex As Exception
                LOG?.AddMSG("Error checking table existence: " & ex.Message, True)
                Return False
            End Try
        End Using

        Return tableExists
    End Function

    ''' <summary>
    ''' Retrieves the names of tables in the 'launchpad' database.
    ''' </summary>
    ''' <returns>An array of table names or Nothing if no tables are found or an error occurs.</returns>
    Public Function GetTables() As String()
        Dim myHaveError As Boolean = False

        'Ensure connection
        If Not EnsureConnection() Then Return Nothing
        If MySQL_Conn Is Nothing Then Return Nothing

        Dim TableList As New List(Of String)

        'Execute Command
        Dim cmdText As String = "SHOW TABLES FROM launchpad"
        Dim SQL_Command As New MySqlCommand(cmdText, MySQL_Conn)
        cmdText = Nothing

        ' The work runs only when the shared connection is Closed; any other state falls through
        ' and returns Nothing.
        If MySQL_Conn.State = ConnectionState.Closed Then

            Try
                MySQL_Conn.Open()
            Catch ex As Exception
                Dim errMsg As String = ex.Message
                myHaveError = True
            End Try

            ' Open failures are not logged; the caller sees only Nothing.
            If myHaveError Then Return Nothing

            Dim readerTablesResult As MySqlDataReader = Nothing

            'Check result
            Try
                readerTablesResult = SQL_Command.ExecuteReader()

            Catch ex As Exception
                Dim errMsg As String = ex.Message
                myHaveError = True
                MySQL_Conn.Close()
            End Try

            If myHaveError Then Return Nothing

            If readerTablesResult Is Nothing Then Return Nothing

            If readerTablesResult.FieldCount > 0 Then
                While readerTablesResult.Read
                    TableList.Add(readerTablesResult.GetString(0).ToString)
                End While
            Else
                Return Nothing
            End If

            readerTablesResult.Close()
            readerTablesResult = Nothing

            SQL_Command.Dispose()
            SQL_Command = Nothing

            MySQL_Conn.Close()

            ' Never returns an empty array: zero tables also yields Nothing.
            Return If(TableList.Count > 0, TableList.ToArray, Nothing)

        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Performs table management operations (create or drop) on the specified tables.
    ''' </summary>
    ''' <param name="TableName">The name of the table.</param>
    ''' <param name="CREATE">Flag to create the table.</param>
    ''' <param name="DROP">Flag to drop the table.</param>
    Public Sub TableMGMNT(TableName As String, Optional CREATE As Boolean = False, Optional DROP As Boolean = False)
        Dim sqlConnError As Boolean = False

        ' The table name is formatted straight into the SQL text, so it must pass IsValidTableName
        ' before any statement is built.
        If Not IsValidTableName(TableName) Then
            If LOG IsNot Nothing Then LOG.AddMSG("Invalid table name provided: " & TableName, True)
            Exit Sub
        End If

        If Not EnsureConnection() Then Exit Sub
        If MySQL_Conn Is Nothing Then Exit Sub
        Dim sqlCommand As String = ""

        If CREATE Then
            ' Channel and ClipName are VARCHAR(45), which matches the 45-character limit that
            ' CleanseData enforces in AddRecord.
            sqlCommand = String.Format("CREATE TABLE `launchpad`.`{0}` (`ID` INTEGER UNSIGNED NOT NULL AUTO_INCREMENT,`Date` VARCHAR(45) NOT NULL,`Channel` VARCHAR(45) NOT NULL,`ClipName` VARCHAR(45) NOT NULL,`RunTime` DECIMAL(10,1) UNSIGNED NOT NULL,  PRIMARY KEY (`ID`))", TableName)
        End If
        ' DROP is checked after CREATE and overwrites it, so passing both flags only drops the
        ' table; passing neither leaves the text empty and exits below.
        If DROP Then
            ' IF EXISTS makes dropping a missing table a no-op rather than an error.
            sqlCommand = String.Format("DROP TABLE IF EXISTS `launchpad`.`{0}`", TableName)
        End If

        If sqlCommand = "" Then Exit Sub

        Dim sqlCmd As New MySqlCommand(sqlCommand, MySQL_Conn)

        If MySQL_Conn.State <> ConnectionState.Open Then

            Try
                MySQL_Conn.Open()
            Catch ex As Exception
                If ex.Message IsNot Nothing Then sqlConnError = True
            End Try

            If sqlConnError Then Exit Sub

        End If

        Try
            sqlCmd.ExecuteNonQuery()
        Catch ex As Exception
            Dim errMsg As String = ex.Message
            sqlConnError = True
            LOG?.AddMSG("clsDBLogger->TableMGMNT: " & errMsg, True)
        End Try

        ' The shared connection is closed whether the statement succeeded or failed.
        MySQL_Conn.Close()

        If Not sqlConnError Then
            sqlCmd.Dispose()
            sqlCmd = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Adds a record to the specified table in the database.
    ''' </summary>
    ''' <param name="TableName">The name of the table to add the record to.</param>
    ''' <param name="ChannelName">The channel name for the record.</param>
    ''' <param name="ClipName">The clip name for the record.</param>
    ''' <param name="RunTime">The run time for the record (in seconds).</param>
    Public Sub AddRecord(TableName As String, ChannelName As String, ClipName As String, RunTime As Double)
        ' Rows with an empty table, channel or clip name are discarded without logging.
        If String.IsNullOrEmpty(TableName) OrElse String.IsNullOrEmpty(ChannelName) OrElse String.IsNullOrEmpty(ClipName) Then
            Return
        End If

        If Not IsValidTableName(TableName) Then
            If LOG IsNot Nothing Then LOG.AddMSG("Invalid table name provided: " & TableName, True)
            Exit Sub
        End If

        ChannelName = CleanseData(ChannelName)
        ClipName = CleanseData(ClipName)

        ' A purely numeric value gets a leading underscore, so "42" is stored as "_42".
        If IsNumeric(ChannelName) Then
            ChannelName = "_" & ChannelName
        End If
        If IsNumeric(ClipName) Then
            ClipName = "_" & ClipName
        End If

        ' Negative times clamp to 0 and the rest round to two places, so 7.456 becomes 7.46 and -3
        ' becomes 0.
        Dim runTime_Sec As Decimal = Math.Max(0, Math.Round(RunTime, 2))

        Using con As New MySqlConnection(myConnStr)
            Try
                con.Open()
                ' The timestamp uses local time and is stored as text, with the AM/PM designator
                ' taken from the current culture.
                Dim dateVal As String = DateTime.Now.ToString("M/d/yyyy h:mm:ss tt")
                ' Only the validated table name is placed in the SQL text; the date, channel, clip
                ' and run time are bound as parameters.
                Dim SQLcmd As String = String.Format("INSERT INTO launchpad.{0} (Date, Channel, ClipName, RunTime) VALUES (?date, ?channel, ?clip, ?runtime)", TableName)
                Using cmd As New MySqlCommand(SQLcmd, con)
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("?date", dateVal)
                    cmd.Parameters.AddWithValue("?channel", ChannelName)
                    cmd.Parameters.AddWithValue("?clip", ClipName)
                    cmd.Parameters.AddWithValue("?runtime", runTime_Sec)
                    cmd.Prepare()
                    cmd.ExecuteNonQuery()
                End Using
            Catch ex As Exception
                If ex.Message IsNot Nothing Then LOG?.AddMSG("clsDBLogger->AddRecord: " & ex.Message.ToString, True)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Built once when the type initializes and shared by every instance.
    ''' </summary>
    Private Shared ReadOnly BadCharsPattern As String = InitializeBadCharsPattern()

    ''' <summary>
    ''' Builds a regex character class from the ASCII symbols 33–47, 91–96 and 123–127; letters,
    ''' digits, space and 58–64 (colon through at sign) are left out and so survive cleansing.
    ''' Backslash and closing bracket are the only ones escaped, because they are the two that would
    ''' otherwise end or alter the class.
    ''' </summary>
    Private Shared Function InitializeBadCharsPattern() As String
        Dim temp As New StringBuilder
        temp.Append("[")
        For asciCntr = 33 To 47 ' Nbrs/Symb. 1 (33-47)
            temp.Append(ChrW(asciCntr))
        Next
        For asciCntr = 91 To 96 ' Nbrs/Symb. 3 (91-96)
            If asciCntr = 92 OrElse asciCntr = 93 Then temp.Append("\")
            temp.Append(ChrW(asciCntr))
        Next
        For asciCntr = 123 To 127 ' Nbrs/Symb. 4 (123-127)
            temp.Append(ChrW(asciCntr))
        Next
        temp.Append("]")
        Return temp.ToString
    End Function

    Private Function CleanseData(textToCleanse As String, Optional ByRef changeCount As Integer = 0) As String
        If String.IsNullOrEmpty(textToCleanse) Then
            Return textToCleanse
        End If

        ' A Static local in an instance method gives each instance one compiled Regex, created on
        ' its first call.
        Static dataFieldRegEx As New Regex(BadCharsPattern, RegexOptions.Compiled)

        If dataFieldRegEx.IsMatch(textToCleanse) Then
            ' changeCount reports how many characters were replaced; for example, "Tom's Clip!"
            ' gives 2 and becomes "Tom_s Clip_".
            changeCount = dataFieldRegEx.Matches(textToCleanse).Count
            textToCleanse = dataFieldRegEx.Replace(textToCleanse, "_")
        End If

        ' A 50-character value becomes its first 40 characters plus "...", or 43 in total, which
        ' fits VARCHAR(45); exactly 45 characters are kept unchanged.
        If textToCleanse.Length > 45 Then
            textToCleanse = textToCleanse.Substring(0, 40) & "..."
        End If

        Return textToCleanse
    End Function

    Private Function IsValidTableName(tableName As String) As Boolean
        ' The name must start with a letter and have at most 64 characters of letters, digits or
        ' underscores, so "Clips_2" passes and "2Clips" or "my-log" fails.
        Return Regex.IsMatch(tableName, "^[a-zA-Z][a-zA-Z0-9_]{0,63}$")
    End Function

    Private Function ServerConnStr() As String
        ' Before a connection string is set (the callers check and create the database first),
        ' the built-in local account is used.
        If String.IsNullOrWhiteSpace(myConnStr) Then Return "User id=root;server=127.0.0.1;password=YOUR_DB_PASSWORD"
        ' Clearing Database lets server-level statements connect whether or not launchpad exists;
        ' a string the builder cannot parse is returned unchanged.
        Try
            Dim csb As New MySqlConnectionStringBuilder(myConnStr)
            csb.Database = ""
            Return csb.ConnectionString
        Catch ex As Exception
            Return myConnStr
        End Try
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The flag makes any Dispose after the first one do nothing.
        If Not disposed Then
            If disposing Then
                MySQL_Conn?.Close()
                MySQL_Conn?.Dispose()
            End If
            MySQL_Conn = Nothing
            disposed = True
        End If
    End Sub

End Class
