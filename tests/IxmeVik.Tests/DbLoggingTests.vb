Imports System.Threading
Imports IxmeVik
Imports MySql.Data.MySqlClient

' Proof-of-play logging against the MariaDB server that .ci/run starts (root@127.0.0.1, the
' password the program names).
Public Class DbLoggingTests

    Private Const ServerConn As String = "User id=root;server=127.0.0.1;password=YOUR_DB_PASSWORD"

    Private Shared Function Query(sql As String) As List(Of String)
        Dim lst As New List(Of String)
        Using con As New MySqlConnection(ServerConn)
            con.Open()
            Using cmd As New MySqlCommand(sql, con)
                Using rd As MySqlDataReader = cmd.ExecuteReader()
                    While rd.Read()
                        lst.Add(String.Join("|", Enumerable.Range(0, rd.FieldCount).Select(Function(i) rd.GetValue(i).ToString)))
                    End While
                End Using
            End Using
        End Using
        Return lst
    End Function

    ' The rows the query finds once the logger's worker has written them (waits up to 5 s).
    Private Shared Function WrittenRows(sql As String) As List(Of String)
        Dim t0 As Date = Now
        Dim rows As List(Of String)
        Do
            Application.DoEvents()
            Thread.Sleep(50)
            rows = Query(sql)
        Loop While rows.Count = 0 AndAlso (Now - t0).TotalSeconds < 5
        Return rows
    End Function

    <Fact>
    Public Sub ClipThatEnds_IsRecordedInTheEventTable_EvenWhenTheDatabaseDidNotExist()
        Query("DROP DATABASE IF EXISTS launchpad")
        Glob("glob_ProgramSettings").POP_DB_EventName = ""
        Using pc As New uc_PlayCntrl_2
            pc.DisplayName = "Main"
            pc.InitializeDB()
            Assert.Contains("default_event", Query("SHOW TABLES FROM launchpad"))

            Run(pc, "UpdateDB_BGV", "C:\clips\intro.mp4")
            Thread.Sleep(1200)
            Run(pc, "UpdateDB_BGV", "")
            Dim rows As List(Of String) = WrittenRows("SELECT Channel, ClipName, RunTime FROM launchpad.default_event")
            Assert.Single(rows)
            Dim f() As String = rows(0).Split("|"c)
            Assert.Equal("Main", f(0))
            Assert.Equal("intro_mp4", f(1))
            Assert.InRange(CDbl(f(2)), 1.0, 3.0)
        End Using
    End Sub

    ' The other play control logs to the same database with the same account.
    <Fact>
    Public Sub ClipThatEnds_OnTheOtherPlayControl_IsRecordedInTheEventTable()
        Glob("glob_ProgramSettings").POP_DB_EventName = ""
        Using pc As New uc_PlayCntrl
            pc.DisplayName = "Main"
            pc.InitializeDB()
            Query("DELETE FROM launchpad.default_event")

            Run(pc, "UpdateDB_BGV", "C:\clips\outro.mp4")
            Thread.Sleep(1200)
            Run(pc, "UpdateDB_BGV", "")
            Assert.Single(WrittenRows("SELECT ClipName FROM launchpad.default_event WHERE ClipName = 'outro_mp4'"))
        End Using
    End Sub

    ' A clip that takes over straight from another is recorded from the moment it took over.
    <Fact>
    Public Sub ClipThatFollowsAnother_IsRecordedFromTheSwitch()
        Glob("glob_ProgramSettings").POP_DB_EventName = ""
        Using pc As New uc_PlayCntrl_2
            pc.DisplayName = "Main"
            pc.InitializeDB()
            Query("DELETE FROM launchpad.default_event")

            Run(pc, "UpdateDB_BGV", "C:\clips\intro.mp4")
            Thread.Sleep(300)
            Run(pc, "UpdateDB_BGV", "C:\clips\feature.mp4")
            Thread.Sleep(1200)
            Run(pc, "UpdateDB_BGV", "")
            Dim rows As List(Of String) = WrittenRows("SELECT RunTime FROM launchpad.default_event WHERE ClipName = 'feature_mp4'")
            Assert.Single(rows)
            Assert.InRange(CDbl(rows(0)), 1.0, 3.0)
        End Using
    End Sub

    <Fact>
    Public Sub EventDialog_ListsTheEventsAndCreatesANewOne()
        Dim db As New clsDBLogger
        If Not db.DoesDBExist() Then db.CreateDB()
        Query("CREATE TABLE IF NOT EXISTS launchpad.existing_event (ID INT)")
        Query("DROP TABLE IF EXISTS launchpad.spring_fair_")
        Dim listed As New List(Of String)
        Dim tmr As Windows.Forms.Timer = AnswerDialogs(Sub(f)
                                             Dim cbox As ComboBox = CType(f.Controls.Find("cboxExistingEvents", True)(0), ComboBox)
                                             listed.AddRange(cbox.Items.Cast(Of Object).Select(Function(o) o.ToString))
                                             f.Controls.Find("txtNewEvent", True)(0).Text = "Spring Fair!"
                                             CType(f.Controls.Find("OK_Button", True)(0), Button).PerformClick()
                                         End Sub)
        Try
            Run(MainWindow(), "ToolStripMenuItem1_Click", Nothing, EventArgs.Empty)
        Finally
            tmr.Stop()
        End Try
        Assert.Contains("existing_event", listed)
        Assert.Equal("spring_fair_", Glob("glob_ProgramSettings").POP_DB_EventName)
        Assert.Contains("spring_fair_", Query("SHOW TABLES FROM launchpad"))
    End Sub

    ' A clip that follows another while the record before it is still being written (a slow
    ' database, here a locked table) is recorded once the writer is free.
    <Fact>
    Public Sub ClipThatFollowsAnother_WhileTheLastRecordIsStillBeingWritten_IsRecordedLater()
        Glob("glob_ProgramSettings").POP_DB_EventName = ""
        Using pc As New uc_PlayCntrl_2
            pc.DisplayName = "Main"
            pc.InitializeDB()
            Query("DELETE FROM launchpad.default_event")
            Using con As New MySqlConnection(ServerConn)
                con.Open()
                Using cmd As New MySqlCommand("LOCK TABLES launchpad.default_event WRITE", con)
                    cmd.ExecuteNonQuery()
                End Using
                Run(pc, "UpdateDB_BGV", "C:\clips\intro.mp4")
                Thread.Sleep(100)
                Run(pc, "UpdateDB_BGV", "C:\clips\feature.mp4")
                Thread.Sleep(300)
                Run(pc, "UpdateDB_BGV", "C:\clips\closing.mp4")
                Using cmd As New MySqlCommand("UNLOCK TABLES", con)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
            Dim t0 As Date = Now
            While pc.db_BG_bgWorker.IsBusy AndAlso (Now - t0).TotalSeconds < 10
                Application.DoEvents()
                Thread.Sleep(50)
            End While
            Run(pc, "UpdateDB_BGV", "")
            Dim rows As List(Of String) = WrittenRows("SELECT ClipName FROM launchpad.default_event WHERE ClipName = 'feature_mp4'")
            Assert.Single(rows)
        End Using
    End Sub

End Class
