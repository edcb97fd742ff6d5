' Records clip playback rows into tables of the launchpad MySQL database, and creates and checks
' that database and its tables. Every method shares one MySqlConnection. The ConnectionString
' setter replaces it; otherwise a method creates it on first use. CreateDB and DoesDBExist build
' it from a fixed root connection string, and the other methods build it from ConnectionString.
' Each method opens the connection for a single statement and closes it again. Most methods run
' their statement only when they find it Closed. AddRecord needs a table made by TableMGMNT with
' CREATE, which needs the database made by CreateDB.
Imports MySql.Data.MySqlClient
Imports MySql.Data
Imports System.Text.RegularExpressions


Public Class clsDBLogger
    'CLASS USED TO LOG DATA TO THE MySQL DB
    Dim MySQL_Conn As MySqlConnection
    ''' <summary>
    ''' Only TestConnection sets this: True after a successful open/close probe and False after a
    ''' failed one. It stays False until the first probe.
    ''' </summary>
    Dim myWorking As Boolean
    Dim myConnStr As String = ""
    Public ReadOnly Property Working() As Boolean
        Get
            Return myWorking
        End Get
    End Property
    Public Property ConnectionString As String
        Get
            Return myConnStr
        End Get
        Set(value As String)
            myConnStr = value
            ' Every assignment replaces the connection object, so a changed string takes effect on
            ' the next call.
            MySQL_Conn = New MySqlConnection(myConnStr)
        End Set
    End Property

    ''' <summary>
    ''' Probes the server by opening the connection and closing it at once. If the connection is not
    ''' Closed when called, nothing is probed: the result is False and Working keeps its earlier
    ''' value.
    ''' </summary>
    Public Function TestConnection() As Boolean
        Dim myResult As Boolean = False
        Try

            If MySQL_Conn Is Nothing Then
                MySQL_Conn = New MySqlConnection(myConnStr)
            End If

            If MySQL_Conn.State = ConnectionState.Closed Then
                MySQL_Conn.Open()
                MySQL_Conn.Close()
                myWorking = True
                myResult = True
            End If
        Catch ex As Exception
            ' The driver's reason is appended to the log text, giving for example "mySQL
            ' TestConnection Failed: " followed by the exception message.
            Dim myMsg As String = "mySQL TestConnection Failed"
            If Not IsNothing(ex.Message) Then
                myMsg &= ": " & ex.Message
            End If
            LOG.AddMSG(myMsg, True)
            myWorking = False
            myResult = False
        End Try

        Return myResult
    End Function

    ''' <summary>
    ''' Creates the launchpad database and returns False if opening or executing fails, without
    ''' logging either error. MySQL rejects CREATE DATABASE without IF NOT EXISTS for a database
    ''' that already exists, so a second call after a success also returns False.
    ''' </summary>
    Public Function CreateDB() As Boolean
        Dim myHaveError As Boolean
        Dim myDBConnStr As String = "User id=root;server=127.0.0.1;password=YOUR_PASSWORD"
        Dim myQueryStr As String = "CREATE DATABASE launchpad"

        If MySQL_Conn Is Nothing Then
            MySQL_Conn = New MySqlConnection(myDBConnStr)
        End If
        If MySQL_Conn Is Nothing Then
            Return False
        End If

        If Not String.IsNullOrEmpty(myQueryStr) Then
            Dim myDBCommand As New MySqlCommand(myQueryStr, MySQL_Conn)
            ' The connection is opened here only if it is not already open, and it is closed after
            ' execution either way.
            If MySQL_Conn.State <> ConnectionState.Open Then
                Try
                    MySQL_Conn.Open()
                Catch ex As Exception
                    If ex.Message IsNot Nothing Then
                        myHaveError = True
                    End If
                End Try
                If myHaveError = True Then
                    Return False
                End If
            End If
            Try
                Dim myQueryResults As Integer = myDBCommand.ExecuteNonQuery()
            Catch ex As Exception
                Dim strErr As String = ex.Message
                myHaveError = True
            End Try
            MySQL_Conn.Close()
            If myHaveError Then
                Return False
            Else
                myDBCommand.Dispose()
                myDBCommand = Nothing
                Return True
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Looks for launchpad in the SHOW databases result. Names are lowercased before the
    ''' comparison, so "LaunchPad" also matches. The result is False on any logged error, and also
    ''' when the connection was not Closed, because the query then never runs.
    ''' </summary>
    Public Function DoesDBExist() As Boolean
        Dim myDBExists As Boolean = False
        Dim myDBConnStr As String = "User id=root;server=127.0.0.1;password=YOUR_PASSWORD"
        Dim myRetVal As Boolean = True

        Try
            If MySQL_Conn Is Nothing Then
                MySQL_Conn = New MySqlConnection(myDBConnStr)
            End If
            If MySQL_Conn Is Nothing Then
                myRetVal = False
            End If

        Catch ex As Exception
            Dim myMSG As String = "Error creating mySQLConnection "
            If ex.Message IsNot Nothing Then
                myMSG &= ex.Message.ToString
            End If
            LOG.AddMSG(myMSG, True)
            myRetVal = False
        End Try

        If myRetVal = False Then
            Return myRetVal
        End If

        Dim myQueryStr As String = "SHOW databases"

        Dim myDBCommand As New MySqlCommand(myQueryStr, MySQL_Conn)

        If myDBCommand Is Nothing Then
            Return False
        End If

        Try
            If MySQL_Conn.State = ConnectionState.Closed Then
                MySQL_Conn.Open()

                Dim myQueryResults As MySqlDataReader = myDBCommand.ExecuteReader()
                If myQueryResults.FieldCount > 0 Then
                    Do While myQueryResults.Read()
                        ' Column 0 of SHOW databases holds the database name. The loop stops at
                        ' the first match.
                        If myQueryResults.GetString(0).ToString.ToLower = "launchpad" Then
                            myDBExists = True
                            Exit Do
                        End If
                    Loop
                End If
                myQueryResults.Close()
                myQueryResults = Nothing

                myDBCommand.Dispose()
                myDBCommand = Nothing

                myQueryStr = Nothing

                MySQL_Conn.Close()
            End If

        Catch ex As Exception
            Dim myMSG As String = "Error opening DB Connection "
            If ex.Message IsNot Nothing Then
                myMSG &= ex.Message.ToString
            End If
            LOG.AddMSG(myMSG, True)
            Return False
        End Try

        Return myDBExists
    End Function

    ''' <summary>
    ''' Looks for TableName in SHOW TABLES FROM launchpad, ignoring case, so "Ch1" matches "ch1".
    ''' This method has no Catch, so a failed open or query reaches the caller after Finally closes
    ''' the reader and connection. It returns False without querying if the connection is not
    ''' Closed.
    ''' </summary>
    Public Function DoesTableExist(ByVal TableName As String) As Boolean
        Dim myTableExists As Boolean = False
        If MySQL_Conn Is Nothing Then
            MySQL_Conn = New MySqlConnection(myConnStr)
        End If
        If MySQL_Conn Is Nothing Then
            myTableExists = False
            Return myTableExists
        End If

        Dim myQueryStr As String = "SHOW TABLES FROM launchpad"
        Dim myDBCommand As New MySqlCommand(myQueryStr, MySQL_Conn)

        If myDBCommand Is Nothing Then
            myTableExists = False
            Return myTableExists
        End If

        If MySQL_Conn.State = ConnectionState.Closed Then
            Dim myQueryResults As MySqlDataReader = Nothing
            Try
                MySQL_Conn.Open()

                myQueryResults = myDBCommand.ExecuteReader()
                If myQueryResults.FieldCount > 0 Then
                    Do While myQueryResults.Read()
                        If myQueryResults.GetString(0).ToString.ToLower = TableName.ToLower Then
                            myTableExists = True
                            Exit Do
                        End If
                    Loop
                End If
                myQueryResults.Close()
                ' Clearing the reference keeps the Finally block from closing the reader a second
                ' time.
                myQueryResults = Nothing

                myDBCommand.Dispose()
                myDBCommand = Nothing

                myQueryStr = Nothing
            Finally
                If myQueryResults IsNot Nothing Then
                    myQueryResults.Close()
                End If
                MySQL_Conn.Close()
            End Try
        End If
        Return myTableExists
    End Function

    ''' <summary>
    ''' Returns the table names in the order the server lists them. The result is Nothing, not an
    ''' empty array, when there are no tables, when the connection was not Closed, or when opening
    ''' or reading fails. These errors are not logged.
    ''' </summary>
    Public Function GetTables() As String()
        Dim myHaveError As Boolean = False

        If MySQL_Conn Is Nothing Then
            MySQL_Conn = New MySqlConnection(myConnStr)
        End If
        If MySQL_Conn Is Nothing Then
            Return Nothing
        End If

        Dim myTables() As String = Nothing
        Dim myQueryStr As String = "SHOW TABLES FROM launchpad"

        Dim myDBCommand As New MySqlCommand(myQueryStr, MySQL_Conn)
        myQueryStr = Nothing

        If MySQL_Conn.State = ConnectionState.Closed Then
            Try
                MySQL_Conn.Open()
            Catch ex As Exception
                Dim strErr As String = ex.Message
                myHaveError = True
            End Try

            If myHaveError = True Then
                Return myTables
            End If

            Dim myQueryResults As MySqlDataReader = Nothing
            Try
                myQueryResults = myDBCommand.ExecuteReader()
            Catch ex As Exception
                Dim strErr As String = ex.Message
                myHaveError = True
            End Try

            If myHaveError = True Then
                MySQL_Conn.Close()
                Return myTables
            End If

            If myQueryResults Is Nothing Then
                MySQL_Conn.Close()
                Return myTables
            End If

            If myQueryResults.FieldCount > 0 Then
                Dim myI As Integer = 0
                Do While myQueryResults.Read()
                    ' The array grows by one slot per row, so after three rows it holds indices 0
                    ' to 2. It starts as Nothing, which is why an empty result returns Nothing.
                    ReDim Preserve myTables(myI)
                    myTables(myI) = myQueryResults.GetString(0).ToString
                    myI += 1
                Loop
            Else
                myQueryResults.Close()
                MySQL_Conn.Close()
                Return myTables
            End If

            myQueryResults.Close()
            myQueryResults = Nothing

            myDBCommand.Dispose()
            myDBCommand = Nothing

            MySQL_Conn.Close()

            Return myTables
        End If
        Return myTables
    End Function

    ''' <summary>
    ''' Runs CREATE TABLE or DROP TABLE IF EXISTS for TableName in launchpad. If both flags are
    ''' True, DROP is assigned second and wins. If neither is set, the query stays empty, is still
    ''' logged, and nothing runs. Execution errors are logged; open errors are not.
    ''' </summary>
    Public Sub TableMGMNT(ByVal TableName As String, Optional ByVal CREATE As Boolean = False, Optional ByVal DROP As Boolean = False)
        Dim myHaveError As Boolean = False

        If MySQL_Conn Is Nothing Then
            Try
                MySQL_Conn = New MySqlConnection(myConnStr)
            Catch ex As Exception
                If ex.Message IsNot Nothing Then
                    LOG.AddMSG("clsDBLogger->TableMGMNT->Create mySqlConnection " & ex.Message.ToString, True)
                    myHaveError = True
                End If
            End Try
            If myHaveError = True Then
                Exit Sub
            End If
        End If

        Dim myQueryStr As String = ""

        If CREATE = True Then
            ' Backticks in the name are doubled so the name stays one quoted identifier: a`b
            ' becomes `a``b`. The VARCHAR(45) text columns match the 45-character cap in
            ' CleanseData, and RunTime keeps one decimal place.
            myQueryStr = "CREATE TABLE `launchpad`.`" & TableName.Replace("`", "``") & "` (`ID` INTEGER UNSIGNED NOT NULL AUTO_INCREMENT,`Date` VARCHAR(45) NOT NULL,`Channel` VARCHAR(45) NOT NULL,`ClipName` VARCHAR(45) NOT NULL,`RunTime` DECIMAL(10,1) UNSIGNED NOT NULL,  PRIMARY KEY (`ID`))"
        End If

        If DROP = True Then
            myQueryStr = "DROP TABLE IF EXISTS `launchpad`.`" & TableName.Replace("`", "``") & "`"
        End If

        ' The query text is logged before it runs, even when it is empty.
        LOG.AddMSG("clsDBLogger->TableMGMNT->Query " & myQueryStr, False)

        If Not myQueryStr = "" Then
            Dim myDBCommand As New MySqlCommand(myQueryStr, MySQL_Conn)
            If MySQL_Conn.State <> ConnectionState.Open Then
                Try
                    MySQL_Conn.Open()
                Catch ex As Exception
                    If ex.Message IsNot Nothing Then
                        myHaveError = True
                    End If
                End Try
                If myHaveError = True Then
                    Exit Sub
                End If
            End If
            Try
                Dim myQueryResults As Integer = myDBCommand.ExecuteNonQuery()
            Catch ex As Exception
                Dim strErr As String = ex.Message
                LOG.AddMSG("clsDBLogger->TableMGMNT->Execute " & strErr, True)
                myHaveError = True
            End Try
            MySQL_Conn.Close()
            If myHaveError = False Then
                myDBCommand.Dispose()
                myDBCommand = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Inserts one playback row. Any empty name or a RunTime of exactly 0 skips the insert without
    ''' notice. A negative RunTime passes this check and is stored as 0. Insert errors are
    ''' logged and not raised.
    ''' </summary>
    Public Sub AddRecord(ByVal TableName As String, ByVal ChannelName As String, ByVal ClipName As String, ByVal RunTime As Double)
        If MySQL_Conn Is Nothing Then
            Dim myHaveError As Boolean = False
            Try
                MySQL_Conn = New MySqlConnection(myConnStr)
            Catch ex As Exception
                If ex.Message IsNot Nothing Then
                    myHaveError = True
                End If
            End Try
            If myHaveError = True Then
                Exit Sub
            End If
        End If
        If Not TableName = "" And Not ChannelName = "" And Not ClipName = "" And Not RunTime = 0 Then
            ' TableName is spliced into the SQL text as a quoted identifier, matching the CREATE,
            ' while the other values go in as parameters with character replacement and length limit.
            TableName = TableName.Replace("`", "``")
            ChannelName = CleanseData(ChannelName)
            ClipName = CleanseData(ClipName)
            'ADD UNDERSCORE IF TEXT IS NUMBER ONLY
            If IsNumeric(ChannelName) Then
                ChannelName = "_" & ChannelName
            End If

            If IsNumeric(ClipName) Then
                ClipName = "_" & ClipName
            End If

            'SHAVE RUNTIME
            Dim tmpDec As Decimal = Math.Round(RunTime, 2)
            If tmpDec < 0 Then
                tmpDec = 0
            End If

            Dim myQueryStr As String = "INSERT INTO `launchpad`.`" & TableName & "` (Date,Channel,ClipName,RunTime) VALUES(@Date,@Channel,@ClipName,@RunTime)"
            If Not myQueryStr = "" Then
                Dim myDBCommand As New MySqlCommand(myQueryStr, MySQL_Conn)
                ' CStr(Now()) gives the local time as culture-dependent text, which fits the
                ' VARCHAR Date column.
                myDBCommand.Parameters.AddWithValue("@Date", CStr(Now()))
                myDBCommand.Parameters.AddWithValue("@Channel", ChannelName)
                myDBCommand.Parameters.AddWithValue("@ClipName", ClipName)
                myDBCommand.Parameters.AddWithValue("@RunTime", tmpDec)
                ' The insert runs only if the connection is Closed. If it is already open, or if
                ' opening fails, the record is dropped without a log entry.
                If MySQL_Conn.State = ConnectionState.Closed Then
                    Dim myHaveError As Boolean = False
                    Try
                        MySQL_Conn.Open()
                    Catch ex As Exception
                        If ex.Message IsNot Nothing Then
                            myHaveError = True
                        End If
                    End Try
                    If myHaveError = True Then
                        Exit Sub
                    End If
                    Try
                        Dim myQueryResults As Integer = myDBCommand.ExecuteNonQuery()
                    Catch ex As Exception
                        If ex IsNot Nothing Then
                            Dim mystr As String = ex.Message
                            LOG.AddMSG("clsDBLogger->AddRecord->Insert " & mystr, True)
                        End If
                    End Try
                    MySQL_Conn.Close()
                    myDBCommand.Dispose()
                    myDBCommand = Nothing
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces each ASCII punctuation character in the three code ranges below, DEL included, with
    ''' an underscore, then caps the length. Letters, digits, spaces and codes 58 to 64 pass through
    ''' unchanged. For example, "Clip#1 (HD)" becomes "Clip_1 _HD_" with changeCount 3. An
    ''' underscore also matches and is counted although it stays the same. changeCount is written
    ''' only when something matched.
    ''' </summary>
    Private Function CleanseData(ByVal textToCleanse As String, Optional ByRef changeCount As Integer = 0) As String
        Dim replace As String = String.Empty
        ' Get ASCII printable – after the space. 
        For myI = 33 To 47
            replace += ChrW(myI)
        Next myI

        For myI = 91 To 96
            replace += ChrW(myI)
        Next myI

        For myI = 123 To 127
            replace += ChrW(myI)
        Next myI

        ' The characters are joined into one regex character class, so any single one of them is a
        ' match.
        Dim pattern As String = "[" & replace & "]"

        If Regex.IsMatch(textToCleanse, pattern) = True Then
            changeCount = Regex.Matches(textToCleanse, pattern).Count
            If Not String.IsNullOrEmpty(textToCleanse) Then
                textToCleanse = Regex.Replace(textToCleanse, pattern, "_", RegexOptions.IgnoreCase)
            End If
        End If

        'VALIDATE TABLE/FIELD NAME NOT TOO LONG
        'MAX SIZE IS 64
        If textToCleanse.Length > 45 Then
            ' Text longer than 45 characters is cut to its first 40 plus "...", 43 in all, so a
            ' 50-character value becomes 43. A value of exactly 45 passes unchanged and still fits
            ' the VARCHAR(45) columns.
            textToCleanse = textToCleanse.Remove(40, textToCleanse.Length - 40) & "..."
        End If
        Return textToCleanse
    End Function
End Class
