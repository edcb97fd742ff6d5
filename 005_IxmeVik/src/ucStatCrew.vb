Option Explicit On
Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports Newtonsoft.Json

''' <summary><para> This class displays Stat Crew values (XML or JSON) by designated line. </para>
''' <para> </para>
''' <para> This class is designed to accept real-time XML whose data changes over time.  Examples of usage include Stat Crew or NFL Game Statistics. </para>
''' <para> </para>
''' <para> This class periodically queries a HTTP site or FTP server that has XML using GET requests.  </para>
''' <para> This class periodically queries a Mapped Drive which has XML files that change.  </para>
''' <para> It then parses the XML for each element as stated in the definition file, and stores each corresponding XML value.</para>
''' <para> This class next checks for two things in the XML (independently of one another)...</para>
''' <para>    A) The Home Roster Node - If present, a Player Selector is available under the Home Player Logo.  When a player is selected, their stats will be loaded in the Dataline </para>
''' <para>    B) The Guest Roster Node - If present, a Player Selector is available under the Guest Player Logo.  When a player is selected, their stats will be loaded in the Dataline </para>
''' </summary>
Public Class ucStatCrew

    ''' <summary>
    ''' Paging state for column results. ParseXML sets _Enabled when a column entry exists and the
    ''' definition gives a positive row count and hold time, and sets _Disabled otherwise; _NotSet
    ''' holds until the first parse. tmrBlockMove_Tick handles _NotSet and _Disabled the same way.
    ''' </summary>
    Enum BlockTimerState
        _NotSet = 0
        _Enabled = 1
        _Disabled = 3
    End Enum
    ''' <summary>
    ''' Control heights in pixels applied by ShowAsFullSize: 68 when the player name labels are
    ''' shown, 35 when they are hidden.
    ''' </summary>
    Private Const _FULLHEIGHT As Integer = 68
    Private Const _HALFHEIGHT As Integer = 35
    Private _FullSizeInUI As Boolean = True
#Region " Initializing "
    ''' <summary>
    ''' Makes sure the local working folder exists under the user's local application data, because
    ''' the copy routines write the local file there. A failure to resolve or create the folder is
    ''' only logged; creation is skipped when GetFolderPath threw and left the path empty.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()
        Dim sStatCrewDataDIR As String = String.Empty
        Try
            sStatCrewDataDIR = Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\tmpStatCrew"
        Catch ex As Exception
            If LOG IsNot Nothing AndAlso ex.Message IsNot Nothing Then LOG.AddMSG("ucStatCrew New(): Error GetFolderPath LocalApplicationData, Use EMPTY " & ex.Message.ToString, False)
            sStatCrewDataDIR = String.Empty
        End Try
        If String.IsNullOrEmpty(sStatCrewDataDIR) = False Then
            If Directory.Exists(sStatCrewDataDIR) = False Then
                Try
                    Directory.CreateDirectory(sStatCrewDataDIR)
                Catch ex As Exception
                    If LOG IsNot Nothing AndAlso ex.Message IsNot Nothing Then LOG.AddMSG("ucStatCrew New(): Error CreateDirectory [" & sStatCrewDataDIR.ToString & "] " & ex.Message.ToString, False)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' The block timer first fires 10 seconds after load. From then on, tmrBlockMove_Tick sets its
    ''' own interval on each tick.
    ''' </summary>
    Private Sub ucStatCrew_Load(sender As Object, e As EventArgs) Handles Me.Load
        tmrBlockMove.Interval = 10000
        tmrBlockMove.Enabled = True
    End Sub
#End Region

#Region " LED Control "
    Dim LED_File As New Bulb.LedBulb
    Dim LED_Read As New Bulb.LedBulb
    Delegate Sub SetLED_Delegate(ByVal lState As LEDState)
    ''' <summary>
    ''' Paints the status light as the border colour of the XML group box. Worker threads reach this
    ''' through UpdateLEDStatus, and the InvokeRequired check re-posts the call onto the group box's
    ''' thread so the property is only touched there.
    ''' </summary>
    Private Sub SetLED(ByVal lState As LEDState)
        If MyGbx_XML.InvokeRequired Then
            MyGbx_XML.BeginInvoke(Sub() SetLED(lState))
        Else
            ' Gray means not set or unknown, red means a copy or parse error, light green means
            ' fresh or recent data, and yellow is used by the completion handler when data has not
            ' changed for over 30 seconds.
            Select Case lState
                Case LEDState._NotSet
                    MyGbx_XML.TextBorderColor = Color.DimGray
                    Exit Select
                Case LEDState._Error
                    MyGbx_XML.TextBorderColor = Color.Red
                    Exit Select
                Case LEDState._Success
                    MyGbx_XML.TextBorderColor = Color.LightGreen
                    Exit Select
                Case LEDState._Waiting
                    MyGbx_XML.TextBorderColor = Color.Yellow
                    Exit Select
                Case Else
                    MyGbx_XML.TextBorderColor = Color.DimGray
                    Exit Select
            End Select
            MyGbx_XML.Refresh()
            ' Recorded after painting and only on the UI thread. UpdateLEDStatus compares against
            ' it so it does not post a repaint for an unchanged state.
            _CurrentLEDState = lState
        End If
    End Sub
#End Region

#Region " Control Properties "
    ''' <summary>
    ''' Switching to mini mode hides the define and name labels and shrinks the control to 35
    ''' pixels; switching back shows them and restores 68 pixels.
    ''' </summary>
    <Category("Appearance"), Browsable(True), Description("Gets or sets if control is fullsize or mini")> _
    Public Property ShowAsFullSize() As Boolean
        Get
            Return _FullSizeInUI
        End Get
        Set(value As Boolean)
            _FullSizeInUI = value
            lblDefineHomePlayer.Visible = _FullSizeInUI
            lblDefineGuestPlayer.Visible = _FullSizeInUI
            lblSetGstPlayerDesc.Visible = _FullSizeInUI

            lblHomePlayerName.Visible = _FullSizeInUI
            lblGuestPlayerName.Visible = _FullSizeInUI

            If _FullSizeInUI = True Then
                Me.Height = _FULLHEIGHT
            Else
                Me.Height = _HALFHEIGHT
            End If
        End Set
    End Property
    ''' <summary>
    ''' Raised on the control's thread after a background run reports NoError, either from a full
    ''' poll or from a local re-read after a player change. Hosts read the new values in their
    ''' handler.
    ''' </summary>
    Public Event ReadyForReading()

    ''' <summary>
    ''' Declared WithEvents so OnFileChanged receives the helper's FileChanged events. It is only
    ''' created for a mapped-drive source in StartTimer or ForceReload, and it is stopped and
    ''' disposed when the control is disposed.
    ''' </summary>
    Private WithEvents watcher As clsFileWatcherHelper = Nothing
    Private _myTitleText As String = String.Empty
    ''' <summary>
    ''' Poll interval in seconds. HandleTimerTick multiplies it by 1000 after each poll, so the
    ''' default 5 gives a 5000 ms interval.
    ''' </summary>
    Private myRefreshTime As Integer = 5
    Private myXPathDef As String = ""
    Public Enum XMLSrcType
        NotSelected = 0
        MappedDrive = 1
        FTPServer = 2
        URL = 3
    End Enum
    ''' <summary>
    ''' Public and set by the host. With NotSelected, GetSRCXmlDate and CopySRC_XML return False,
    ''' HandleTimerTick exits early and tmrLoadXML_Tick disables the timer.
    ''' </summary>
    Public _srctype As XMLSrcType = XMLSrcType.NotSelected

    Private myXMLSrc As String = ""
    ''' <summary>
    ''' Folder for the local copy, ending in a backslash so that LocalCopyPath can append
    ''' LocalCopyName directly; with the default name the local file is this folder plus local.xml.
    ''' </summary>
    Private myXMLLCP As String = Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\tmpStatCrew\"
    Private myXMLLCN As String = "local.xml"

    Private Override_Data_Fields() As String

    ''' <summary>
    ''' Only StartTimer and ForceReload read this flag, for an FTP source. When it is True, the poll
    ''' timer starts only if both credentials are non-empty. GetModDateFTP and CopyViaFTP refuse to
    ''' run without credentials whatever the flag says.
    ''' </summary>
    Public _UseFTP As Boolean = False
    Public _FTPUsername As String = ""
    Public _FTPPassword As String = ""

    ''' <summary>
    ''' HTTP credentials are attached by CopyViaHTTP only when both the user name and the password
    ''' are non-empty; otherwise the request goes out anonymously.
    ''' </summary>
    Public _HTTPUsername As String = ""
    Public _HTTPPassword As String = ""

    ''' <summary>
    ''' Starts as _NotSet, the enum's zero value, so the first UpdateLEDStatus(_NotSet) is skipped
    ''' as unchanged.
    ''' </summary>
    Private _CurrentLEDState As LEDState

#End Region

#Region " Printable Properties "
    ''' <summary>
    ''' Setting Nothing stores it but leaves the group box caption as it was.
    ''' </summary>
    Public Property TitleText() As String
        Get
            Return _myTitleText
        End Get
        Set(ByVal value As String)
            _myTitleText = value
            If _myTitleText IsNot Nothing Then
                MyGbx_XML.Text = _myTitleText
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read on every poll, so a change takes effect after the next tick without restarting the
    ''' timer.
    ''' </summary>
    Public Property RefreshTime() As Integer
        Get
            Return myRefreshTime
        End Get
        Set(value As Integer)
            myRefreshTime = value
        End Set
    End Property
    ''' <summary>
    ''' StartTimer and ForceReload only load the definition when this path ends in .def, compared
    ''' without regard to case.
    ''' </summary>
    Public Property XPathDefinitionFile() As String
        Get
            Return myXPathDef
        End Get
        Set(value As String)
            myXPathDef = value
        End Set
    End Property

    Public Property XMLSrcPath() As String
        Get
            Return myXMLSrc
        End Get
        Set(value As String)
            myXMLSrc = value
        End Set
    End Property

    ''' <summary>
    ''' Computed on each read, so changing LocalCopyName while polling sends later copies and parses
    ''' to the new file.
    ''' </summary>
    ReadOnly Property LocalCopyPath() As String
        Get
            Return myXMLLCP & LocalCopyName
        End Get
    End Property
    Public Property LocalCopyName() As String
        Get
            Return myXMLLCN
        End Get
        Set(value As String)
            myXMLLCN = value
        End Set
    End Property

    Public Property ManualOverrideDataFields() As String()
        Get
            Return Override_Data_Fields
        End Get
        Set(value As String())
            Override_Data_Fields = value
        End Set
    End Property

#End Region

#Region " Printing Commands "

    ''' <summary>
    ''' Stops the file watcher and detaches both workers' handlers, so a worker that is still
    ''' running when the control goes away does not call back into it. Each detach is wrapped
    ''' separately so that one failure does not stop the other.
    ''' </summary>
    Private Sub ucStatCrew_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        If watcher IsNot Nothing Then
            watcher.StopWatching()
            watcher.Dispose()
            watcher = Nothing
        End If
        If bgWorker IsNot Nothing Then
            Try
                RemoveHandler bgWorker.RunWorkerCompleted, AddressOf bgWorker_RunWorkerCompleted
                RemoveHandler bgWorker.DoWork, AddressOf bgWorker_DoWork
            Catch ex As Exception
                If LOG IsNot Nothing AndAlso ex.Message IsNot Nothing Then LOG.AddMSG("ucStatCrew_Disposed: Error Removing Handler 1 " & ex.Message.ToString, False)
            End Try
        End If
        If bgWrkerLocalRead IsNot Nothing Then
            Try
                RemoveHandler bgWrkerLocalRead.RunWorkerCompleted, AddressOf bgWorker_ReReadCompleted
                RemoveHandler bgWrkerLocalRead.DoWork, AddressOf bgWorker_ParseLocalAgain
            Catch ex As Exception
                If LOG IsNot Nothing AndAlso ex.Message IsNot Nothing Then LOG.AddMSG("ucStatCrew_Disposed: Error Removing Handler 2 " & ex.Message.ToString, False)
            End Try
        End If
    End Sub

#Region " XPath Section "
    ''' <summary>
    ''' Holds the loaded definition: the ordered entries with their paths and formatting flags, the
    ''' roster XPaths, the selected player names and the column paging defaults. Both parsers and
    ''' the roster builder read it.
    ''' </summary>
    Dim xpDS As New clsXPathDataSRC
    ''' <summary>
    ''' Parallel lists indexed by entry position: descriptions come from the definition and values
    ''' are rewritten by each parse. Both are public, but writers take _dataLock, so outside readers
    ''' should go through SnapshotDataFields or SnapshotDataFieldValues.
    ''' </summary>
    Public StatCrew_Data_Field_Desc As New System.Collections.ArrayList
    Public StatCrew_Data_Field_Values As New System.Collections.ArrayList
    ''' <summary>
    ''' Lock object for the two lists and myResultColumns, which are touched by the worker threads,
    ''' the block timer and the snapshot methods.
    ''' </summary>
    Private ReadOnly _dataLock As New Object

    ''' <summary>
    ''' Loads the saved headshot rosters from MediaDir\headshots\hometeamheads.hds and
    ''' visitorteamheads.hds, adding the separator only when MediaDir lacks a trailing backslash. A
    ''' missing file leaves that roster object as it was, and a failed load is only logged.
    ''' SaveRosterFile writes to the same two paths.
    ''' </summary>
    Private Sub DeserializeHeadshotRoster()
        Dim sHomeTeamDef As String = ""
        Dim sVisitorTeamDef As String = ""

        If MediaDir.EndsWith("\") Then
            sHomeTeamDef = MediaDir & "headshots\hometeamheads.hds"
            sVisitorTeamDef = MediaDir & "headshots\visitorteamheads.hds"

        Else
            sHomeTeamDef = MediaDir & "\headshots\hometeamheads.hds"
            sVisitorTeamDef = MediaDir & "\headshots\visitorteamheads.hds"
        End If
        If glob_FileExists(sHomeTeamDef) Then
            If Not DeSerializeXmlData(sHomeTeamDef, clsHomeHeads) Then
                If LOG IsNot Nothing Then LOG.AddMSG("Failed to deserialize Home headshots XML", True)
            End If
        End If
        If glob_FileExists(sVisitorTeamDef) Then
            If Not DeSerializeXmlData(sVisitorTeamDef, clsVisitorHeads) Then
                If LOG IsNot Nothing Then LOG.AddMSG("Failed to deserialize Visitor headshots XML", True)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads the definition into xpDS, clears the description and value lists and the cached column
    ''' lists, then seeds one description and its default value for each entry that has a
    ''' description. Returns True only when the path is set, the file exists and deserialization
    ''' succeeds; any exception during the reset or seeding also yields False.
    ''' </summary>
    Private Function DeserializeDefinitionClass() As Boolean
        Dim iCounter As Integer
        If myXPathDef <> "" And glob_FileExists(myXPathDef) = True Then
            Try
                If Not DeSerializeXmlData(myXPathDef, xpDS) Then
                    If LOG IsNot Nothing Then LOG.AddMSG("DeserializeDefinitionClass Failed", True)
                    Return False
                End If
                ' Both lists are cleared inside one lock, so a snapshot taken during a reload
                ' never sees one list cleared and the other not.
                SyncLock _dataLock
                    If StatCrew_Data_Field_Desc IsNot Nothing Then
                        StatCrew_Data_Field_Desc.Clear()
                    End If
                    If StatCrew_Data_Field_Values IsNot Nothing Then
                        StatCrew_Data_Field_Values.Clear()
                    End If
                    ' Dropping the column lists stops the block timer from paging lists that
                    ' belonged to the previous definition into the new value slots.
                    myResultColumns = Nothing
                End SyncLock

                If xpDS IsNot Nothing Then
                    SetLabelText_ThreadSafe(lblStatCrew, xpDS.DataSRCDescription)
                    Dim xpVBL As clsXPathDataSRC.clsXPathVBL
                    ' Entries without a description are skipped here, but the parsers count every
                    ' non-null entry when they write values by position. The seeded lists
                    ' therefore line up with the entries only when no entry lacks a description.
                    For Each xpVBL In xpDS.XPathVBL
                        If xpVBL IsNot Nothing AndAlso String.IsNullOrEmpty(xpVBL.VBLDesc) = False Then
                            SyncLock _dataLock
                                StatCrew_Data_Field_Desc.Add(xpVBL.VBLDesc)
                                StatCrew_Data_Field_Values.Add(xpVBL.VBLDefaultValue)
                            End SyncLock
                            iCounter += 1
                        End If
                    Next
                    xpVBL = Nothing
                    iCounter = 0
                End If

                If xpDS IsNot Nothing Then
                    Return True
                End If

            Catch ex As Exception
                Return False
            End Try
        Else
            Return False
        End If
        Return False
    End Function
#End Region

#Region " Headshot Roster - Manual Edit "
    ''' <summary>
    ''' Opens the headshot editor on the current home roster and the player names from the latest
    ''' XML. On acceptance, the editor's roster replaces clsHomeHeads and is written to
    ''' hometeamheads.hds, so later lookups in SearchRosterForThisName use the edited paths.
    ''' </summary>
    Public Sub EditHomeHeadshots()
        If HomeRoster Is Nothing Then Exit Sub
        If Me Is Nothing Or Me.IsDisposed = True Then Exit Sub

        Using dlg As New diaHeadshotEditor
            dlg.Initialize_LoadHeads(clsHomeHeads, True, HomeRoster)
            Dim dlgResult As DialogResult = dlg.ShowDialog(Me)
            ' Both OK and Yes accept the edit. Any other result discards it and leaves the saved
            ' file untouched.
            If dlgResult = DialogResult.OK Or dlgResult = DialogResult.Yes Then
                SyncLock clsHomeHeads
                    clsHomeHeads = dlg.CurrentRoster
                    SaveRosterFile(True)
                End SyncLock

            End If
            dlg.Close()
            dlg.Dispose()
        End Using
    End Sub
    ''' <summary>
    ''' Same flow as EditHomeHeadshots for the visitor side, saving to visitorteamheads.hds.
    ''' </summary>
    Public Sub EditVisitorHeadshots()
        If Me Is Nothing Or Me.IsDisposed = True Then Exit Sub
        Using dlg As New diaHeadshotEditor
            dlg.Initialize_LoadHeads(clsVisitorHeads, False, GuestRoster)
            Dim dlgResult As DialogResult = dlg.ShowDialog(Me)
            If dlgResult = DialogResult.OK Or dlgResult = DialogResult.Yes Then
                SyncLock clsVisitorHeads
                    clsVisitorHeads = dlg.CurrentRoster
                    SaveRosterFile(False)
                End SyncLock
            End If
            dlg.Close()
            dlg.Dispose()
        End Using
    End Sub
#End Region

#Region " Headshot Roster - Search "
    ''' <summary>
    ''' Finds a headshot file for a player name by trying patterns in order and stopping at the
    ''' first file that passes IsValidFile. It tries the name as given, then the name with any
    ''' bracketed ID removed in first/last forms, then the ID itself, then any file name containing
    ''' the ID. For "John Smith [23]" that means "John Smith [23]", "John Smith", "JohnSmith",
    ''' "Smith_John", "23" and finally "*23*".
    ''' </summary>
    Public Sub SearchHeadshotDirForThisName(SearchPlayerName As String, ByRef ImagePath As String, IsHomeTeam As Boolean)
        Dim sPlayerHeadshotDirectory As String = MediaDir
        ' Images are searched below MediaDir\headshots\home or MediaDir\headshots\visitor,
        ' including subfolders, and the backslash is added only when MediaDir lacks one.
        If sPlayerHeadshotDirectory.EndsWith("\") = False Then sPlayerHeadshotDirectory &= "\"
        If IsHomeTeam = True Then
            sPlayerHeadshotDirectory &= "headshots\home"
        Else
            sPlayerHeadshotDirectory &= "headshots\visitor"
        End If
        SearchPlayerName = SearchPlayerName.Trim

        If SearchPlayerName <> "" Then
            Dim sTmpImgPath As String = ""
            SearchForName_Literal(sPlayerHeadshotDirectory, SearchPlayerName, sTmpImgPath)
            If String.IsNullOrEmpty(sTmpImgPath) = False Then
                If IsValidFile(sTmpImgPath) = True Then
                    ImagePath = sTmpImgPath
                    Exit Sub
                End If
            End If
            Dim sPlyerIDLiteral As String = ""
            ' SearchPlayerName is passed ByRef, so from here on the searches use the name with the
            ' brackets removed, and sPlyerIDLiteral holds the text that was inside them.
            NameHandler_Brackets(SearchPlayerName, sPlyerIDLiteral)

            SearchForName_FirstLast(sPlayerHeadshotDirectory, SearchPlayerName, sTmpImgPath)
            If String.IsNullOrEmpty(sTmpImgPath) = False Then
                If IsValidFile(sTmpImgPath) = True Then
                    ImagePath = sTmpImgPath
                    Exit Sub
                End If
            End If
            ' The ID searches run only when the name contained a bracketed part with text inside
            ' it.
            If sPlyerIDLiteral.Trim <> "" Then
                SearchForName_Literal(sPlayerHeadshotDirectory, sPlyerIDLiteral, sTmpImgPath)
                If String.IsNullOrEmpty(sTmpImgPath) = False Then
                    If IsValidFile(sTmpImgPath) = True Then
                        ImagePath = sTmpImgPath
                        Exit Sub
                    End If
                End If

                'Can't find exact match let's search for a partial match
                SearchForName_Containing(sPlayerHeadshotDirectory, sPlyerIDLiteral, sTmpImgPath)
                If String.IsNullOrEmpty(sTmpImgPath) = False Then
                    If IsValidFile(sTmpImgPath) = True Then
                        ImagePath = sTmpImgPath
                        Exit Sub
                    End If
                End If

            End If
        Else
            ' A blank name clears the path. A non-blank name that finds nothing leaves ImagePath
            ' as the caller passed it in.
            ImagePath = ""
        End If
    End Sub
    ''' <summary>
    ''' Accepts only an existing file whose extension is .jpg, .jpeg, .bmp or .png, ignoring case. A
    ''' match with another extension is logged and rejected, so the search goes on to the next
    ''' pattern.
    ''' </summary>
    Private Function IsValidFile(sFilePath) As Boolean
        If glob_FileExists(sFilePath) Then
            Dim fleInfo As IO.FileInfo = Nothing
            Try
                fleInfo = New FileInfo(sFilePath)
            Catch ex As Exception
                fleInfo = Nothing
            End Try
            If fleInfo Is Nothing Then
                Return False
            Else
                If fleInfo.Extension.ToLower.Trim = ".jpg" Or fleInfo.Extension.ToLower.Trim = ".jpeg" Or fleInfo.Extension.ToLower.Trim = ".bmp" Or fleInfo.Extension.ToLower.Trim = ".png" Then
                    Return True
                Else
                    If LOG IsNot Nothing Then LOG.AddMSG("Searching for selected player headshot, returned file was not a supported image", True)
                    Return False
                End If
            End If
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Splits the name into first and last parts, reading "Last, First" when a comma is present and
    ''' "First Last" when there is a space, and uses only the first two parts. With both parts
    ''' present, "Smith, John" is tried as "John Smith", "JohnSmith" and "Smith_John". When nothing
    ''' matches, sReturnPath keeps its prior value.
    ''' </summary>
    Private Sub SearchForName_FirstLast(sDIR As String, sSearchName As String, ByRef sReturnPath As String)
        Dim sFirstName As String = ""
        Dim sLastName As String = ""
        Dim sSearchString As String = ""
        Dim NameArr() As String

        If sSearchName.Contains(",") Then
            NameArr = sSearchName.Split(CChar(","))
            If NameArr IsNot Nothing Then
                If NameArr.Length >= 2 Then
                    sFirstName = NameArr(1).Trim()
                    sLastName = NameArr(0).Trim()
                End If
            End If
        ElseIf sSearchName.Contains(" ") Then
            NameArr = sSearchName.Split(CChar(" "))
            If NameArr IsNot Nothing Then
                If NameArr.Length >= 2 Then
                    sFirstName = NameArr(0).Trim()
                    sLastName = NameArr(1).Trim()
                End If
            End If
        End If
        ' Any brackets left in either part are removed in place; the IDs extracted here are
        ' discarded.
        If sFirstName.Contains("[") = True Then
            Dim sTempString As String = ""
            NameHandler_Brackets(sFirstName, sTempString)
        End If
        If sLastName.Contains("[") = True Then
            Dim sTempString As String = ""
            NameHandler_Brackets(sLastName, sTempString)
        End If
        Dim sRtnPth As String = ""
        ' The three spellings are tried in order and the first hit wins; SearchForName_Literal
        ' resets sRtnPth on each call, so an earlier miss cannot leak into a later check.
        If sFirstName.Trim <> "" And sLastName.Trim <> "" Then
            sSearchString = sFirstName & " " & sLastName
            SearchForName_Literal(sDIR, sSearchString, sRtnPth)
            If sRtnPth.Trim <> "" Then
                sReturnPath = sRtnPth
                Exit Sub
            End If
            sSearchString = sFirstName & sLastName
            SearchForName_Literal(sDIR, sSearchString, sRtnPth)
            If sRtnPth.Trim <> "" Then
                sReturnPath = sRtnPth
                Exit Sub
            End If
            sSearchString = sLastName & "_" & sFirstName
            SearchForName_Literal(sDIR, sSearchString, sRtnPth)
            If sRtnPth.Trim <> "" Then
                sReturnPath = sRtnPth
                Exit Sub
            End If
        Else
            ' With fewer than two parts, the whole search string is tried as written.
            sSearchString = sSearchName
            SearchForName_Literal(sDIR, sSearchString, sRtnPth)
            If sRtnPth.Trim <> "" Then
                sReturnPath = sRtnPth
            End If
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Looks for any file named exactly sSearchName with any extension, including subfolders, and
    ''' returns the first path in the order Directory.GetFiles gives. A missing folder or invalid
    ''' pattern throws inside GetFiles and becomes an empty result.
    ''' </summary>
    Private Sub SearchForName_Literal(sDIR As String, sSearchName As String, ByRef sReturnPath As String)
        Dim arr() As String = Nothing
        Try
            arr = Directory.GetFiles(sDIR, sSearchName & ".*", SearchOption.AllDirectories)
        Catch ex As Exception
            arr = Nothing
        End Try

        If arr Is Nothing Then
            sReturnPath = ""
        ElseIf arr.Length > 0 Then
            sReturnPath = arr(0)
        Else
            sReturnPath = ""
        End If

    End Sub
    ''' <summary>
    ''' Same as SearchForName_Literal but matches the text anywhere in the file name, so searching
    ''' for "23" also finds files such as "123.png" or "23_alt.jpg".
    ''' </summary>
    Private Sub SearchForName_Containing(sDIR As String, sSearchName As String, ByRef sReturnPath As String)
        Dim arr() As String = Nothing
        Try
            arr = Directory.GetFiles(sDIR, "*" & sSearchName & "*.*", SearchOption.AllDirectories)
        Catch ex As Exception
            arr = Nothing
        End Try
        If arr Is Nothing Then
            sReturnPath = ""
        ElseIf arr.Length > 0 Then
            sReturnPath = arr(0)
        Else
            sReturnPath = ""
        End If

    End Sub
    ''' <summary>
    ''' Uses the first "[" and the first "]": the text between them becomes sPlyID and the bracketed
    ''' span is cut out and the result trimmed. If exactly one comma remains, "Last, First" is
    ''' reordered to "First Last" without trimming the parts, so "Smith, John [7]" becomes " John
    ''' Smith" with ID "7". Without both brackets, or with "]" before "[", both arguments are left
    ''' unchanged.
    ''' </summary>
    Private Sub NameHandler_Brackets(ByRef SearchPlayerName As String, Optional ByRef sPlyID As String = "")
        If SearchPlayerName.Contains("[") = True Then
            If SearchPlayerName.Contains("]") = True Then
                Dim idxOpen As Integer = SearchPlayerName.IndexOf("[")
                Dim idxClse As Integer = SearchPlayerName.IndexOf("]")
                If idxClse > idxOpen Then
                    Try
                        sPlyID = SearchPlayerName.Substring(idxOpen + 1, idxClse - idxOpen - 1)
                    Catch ex As Exception
                        sPlyID = ""
                    End Try
                    Try
                        SearchPlayerName = SearchPlayerName.Remove(idxOpen, idxClse - idxOpen + 1).Trim
                    Catch ex As Exception
                        SearchPlayerName = ""
                    End Try
                    If SearchPlayerName.Contains(",") = True Then
                        Dim NameArr() As String = SearchPlayerName.Split(CChar(","))
                        If NameArr IsNot Nothing Then
                            If NameArr.Length = 2 Then
                                SearchPlayerName = NameArr(1) & " " & NameArr(0)
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Looks the name up in the saved headshot roster, comparing trimmed, upper-cased names, and
    ''' returns the first match's image path. Returns False and leaves ImagePath unchanged when the
    ''' roster or its player list is missing or no player matches.
    ''' </summary>
    Public Function SearchRosterForThisName(SearchPlayerName As String, ByRef ImagePath As String, IsHomeTeam As Boolean) As Boolean
        If IsHomeTeam = True Then
            If clsHomeHeads IsNot Nothing Then

                If clsHomeHeads._players IsNot Nothing Then
                    Dim ply As clsStatCrewRoster.Players
                    For Each ply In clsHomeHeads._players
                        If ply.PlayerName.Trim.ToUpper = SearchPlayerName.Trim.ToUpper Then
                            ImagePath = ply.HeadshotImagePath
                            Return True
                        End If
                    Next
                Else
                    Return False
                End If
                Return False
            Else
                Return False
            End If
        Else
            If clsVisitorHeads IsNot Nothing Then

                If clsVisitorHeads._players IsNot Nothing Then
                    Dim ply As clsStatCrewRoster.Players
                    For Each ply In clsVisitorHeads._players
                        If ply.PlayerName.Trim.ToUpper = SearchPlayerName.Trim.ToUpper Then
                            ImagePath = ply.HeadshotImagePath
                            Return True
                        End If
                    Next
                Else
                    Return False
                End If
                Return False
            Else
                Return False
            End If
        End If

    End Function
    ''' <summary>
    ''' Serializes the home or visitor headshot roster to MediaDir\headshots\ plus the team file
    ''' name, adding the leading separator only when MediaDir lacks a trailing backslash, so
    ''' "C:\Media" and "C:\Media\" both give C:\Media\headshots\hometeamheads.hds. Returns whatever
    ''' SerializeXmlData reports.
    ''' </summary>
    Private Function SaveRosterFile(IsHomeTeam As Boolean) As Boolean
        Dim sHeadshotXML As String = ""
        Dim retval As Boolean = False
        Dim sHSDIR As String = "headshots"
        If MediaDir.EndsWith("\") = False Then
            sHSDIR = "\" & sHSDIR
        End If
        If IsHomeTeam = True Then
            sHeadshotXML = MediaDir & sHSDIR & "\hometeamheads.hds"
        Else
            sHeadshotXML = MediaDir & sHSDIR & "\visitorteamheads.hds"
        End If
        If IsHomeTeam Then
            retval = SerializeXmlData(sHeadshotXML, clsHomeHeads)
        Else
            retval = SerializeXmlData(sHeadshotXML, clsVisitorHeads)
        End If

        Return retval
    End Function
#End Region

#Region " Copy Remote File - Over Time "

#Region " API "
    ''' <summary>
    ''' Decides whether a fresh copy is needed and returns the source timestamp through SRCMod. FTP
    ''' and mapped sources return True when the timestamp differs from _LastReadWriteDate. DoWork
    ''' treats a zero SRCMod as a copy error; the mapped branch sets zero explicitly on failure, and
    ''' the FTP branch leaves SRCMod as passed in and falls through to return False.
    ''' </summary>
    Private Function GetSRCXmlDate(ByRef SRCMod As DateTime) As Boolean
        Select Case _srctype
            Case XMLSrcType.FTPServer
                If GetModDateFTP(SRCMod) Then
                    ' _LastReadWriteDate is reset to Nothing by StopTimer, ClearAll and failed
                    ' runs, so after any of those the next comparison differs and forces a copy.
                    If _LastReadWriteDate <> SRCMod Then
                        SetLabelText_ThreadSafe(lblStatus, "FTP: Last<>SRC File Date " & SRCMod)
                        Return True
                    Else
                        SetLabelText_ThreadSafe(lblStatus, "FTP: Last=SRC File Date " & SRCMod)
                        Return False
                    End If
                Else
                    SetLabelText_ThreadSafe(lblStatus, "FTP: Get Mod ERROR")
                End If
            Case XMLSrcType.MappedDrive
                If GetModDateMapped(SRCMod) Then
                    If _LastReadWriteDate <> SRCMod Then
                        SetLabelText_ThreadSafe(lblStatus, "HDD: Last<>SRC File Date " & SRCMod)
                        Return True
                    Else
                        SetLabelText_ThreadSafe(lblStatus, "HDD: Last=SRC File Date " & SRCMod)
                        Return False
                    End If
                Else
                    SetLabelText_ThreadSafe(lblStatus, "Mapped Get Mod ERROR")
                    SRCMod = New DateTime
                    Return False
                End If
            ' A web source gives no timestamp, so each poll is told to download; DoWork then
            ' compares the downloaded text with the previous body to detect no change.
            Case XMLSrcType.URL
                SRCMod = Now
                Return True
            Case Else
                Return False
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Timestamp of the last source that was copied and parsed successfully; DoWork sets it only
    ''' after a parse succeeds.
    ''' </summary>
    Private _LastReadWriteDate As DateTime
    Private Function GetModDateFTP(ByRef SRCModDate As DateTime) As Boolean
        Dim bError As Boolean = False
        If String.IsNullOrEmpty(myXMLSrc) Then
            Return False
        End If
        If String.IsNullOrEmpty(_FTPPassword) Then
            Return False
        End If
        If String.IsNullOrEmpty(_FTPUsername) Then
            Return False
        End If

        Dim myURI As Uri = Nothing
        Try
            myURI = New Uri(myXMLSrc)
            ' bError flags failure in this function. A malformed address or a non-FTP scheme
            ' returns False before any request is made.
            If myURI.Scheme <> Uri.UriSchemeFtp Then ' Confirm the URI scheme is FTP.
                bError = True
            End If
        Catch ex As Exception
            bError = True
        End Try

        If bError Then
            Return False
        End If

        Try
            Dim request As FtpWebRequest = DirectCast(WebRequest.Create(myURI), FtpWebRequest)
            request.Credentials = New NetworkCredential(_FTPUsername, _FTPPassword)
            request.KeepAlive = False
            request.UseBinary = True
            ' GetDateTimestamp asks the server for the file's last-modified time only;
            ' LastModified on the response carries it back.
            request.Method = WebRequestMethods.Ftp.GetDateTimestamp
            Dim ftpresponse As FtpWebResponse = DirectCast(request.GetResponse(), FtpWebResponse)
            SRCModDate = ftpresponse.LastModified
        Catch ex As Exception
            bError = True
        End Try
        If bError Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Reads the source file's last write time. A missing source or an empty path sets SRCModDate
    ''' to the zero date and returns False, which DoWork reports as a copy error.
    ''' </summary>
    Private Function GetModDateMapped(ByRef SRCModDate As DateTime) As Boolean
        Dim bError As Boolean = False
        If myXMLSrc <> "" And glob_FileExists(myXMLSrc) Then
            Dim fleInfo As FileInfo = Nothing
            Try
                fleInfo = New FileInfo(myXMLSrc)
                If fleInfo IsNot Nothing Then
                    SRCModDate = fleInfo.LastWriteTime
                End If
            Catch ex As Exception
                bError = True
            End Try
            If bError Then
                Return False
            Else
                Return True
            End If
        Else
            SRCModDate = New DateTime
            Return False
        End If
    End Function

    ''' <summary>
    ''' Dispatches to the copy routine for _srctype. On failure, the routine's reason is returned in
    ''' sMessage and DoWork passes it on to the completion handler for logging.
    ''' </summary>
    Private Function CopySRC_XML(ByRef sMessage As String) As Boolean
        Select Case _srctype
            Case XMLSrcType.FTPServer
                If CopyViaFTP(sMessage) Then
                    Return True
                Else
                    Return False
                End If
            Case XMLSrcType.MappedDrive
                If CopyViaMapped(sMessage) Then
                    Return True
                Else
                    Return False
                End If
            Case XMLSrcType.URL
                If CopyViaHTTP(sMessage) Then
                    Return True
                Else
                    Return False
                End If
            Case Else
                Return False
        End Select
        Return False
    End Function
#End Region

#Region " FTP "
    ''' <summary>
    ''' Downloads the FTP source into LocalCopyPath. Each precondition has its own sMessage so that
    ''' the log shows which one failed. The body is read as UTF-8 text and written out in one piece,
    ''' replacing the previous local file.
    ''' </summary>
    Private Function CopyViaFTP(ByRef sMessage As String) As Boolean

        If String.IsNullOrEmpty(myXMLSrc) Then
            sMessage = "myXMLSrc NULL"
            Return False
        End If
        If String.IsNullOrEmpty(_FTPPassword) Then
            sMessage = "Password NULL"
            Return False
        End If
        If String.IsNullOrEmpty(_FTPUsername) Then
            sMessage = "UserName NULL"
            Return False
        End If
        If String.IsNullOrEmpty(LocalCopyPath) Then
            sMessage = "LocalCopyPath NULL"
            Return False
        End If

        Dim myURI As Uri = Nothing
        Try
            myURI = New Uri(myXMLSrc)
        Catch ex As Exception
            myURI = Nothing
            If ex.Message IsNot Nothing Then
                sMessage = ex.Message & " @ New URI"
            End If
        End Try
        If myURI Is Nothing Then
            Return False
        End If
        If myURI.Scheme <> Uri.UriSchemeFtp Then
            ' Confirm the URI scheme is FTP.
            sMessage = "myURI.Scheme <> Uri.UriSchemeFtp"
            Return False
        End If

        Dim request As FtpWebRequest = Nothing
        Dim bError As Boolean = False
        Try
            SetLabelText_ThreadSafe(lblStatus, "FTP: Getting Request...")
            request = DirectCast(WebRequest.Create(myURI), FtpWebRequest)
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                sMessage = ex.Message & " @Create FTPWebRequest"
            End If
            SetLabelText_ThreadSafe(lblStatus, "FTP: ERROR Getting Request")
            request = Nothing
            bError = True
        End Try
        If bError Then
            Return False
        End If

        Try
            request.Credentials = New NetworkCredential(_FTPUsername, _FTPPassword)
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                sMessage = ex.Message & " @New System.Net.NetworkCredential"
            End If
            If String.IsNullOrEmpty(ex.Message) = False Then
                Return False
            End If
        End Try
        If bError Then
            Return False
        End If

        ' KeepAlive False closes the control connection after the transfer, so each poll logs in
        ' afresh; UseBinary requests an image-mode transfer.
        request.KeepAlive = False
        request.UseBinary = True
        request.Method = WebRequestMethods.Ftp.DownloadFile

        Dim response As FtpWebResponse = Nothing
        Try
            response = DirectCast(request.GetResponse(), FtpWebResponse)
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                sMessage = ex.Message & " @request.GetResponse"
            End If
            bError = True
        End Try

        If bError Then
            Return False
        End If

        request = Nothing
        Dim responseStream As Stream = Nothing
        Dim reader As StreamReader = Nothing
        Dim writer As StreamWriter = Nothing

        Try

            responseStream = response.GetResponseStream()
            ' The whole response is read into memory and written through a StreamWriter opened
            ' with append False, so the local file holds only this download.
            reader = New StreamReader(responseStream, System.Text.Encoding.UTF8)
            If reader IsNot Nothing Then
                writer = New StreamWriter(LocalCopyPath, False)
                writer.Write(reader.ReadToEnd())
            End If
            SetLabelText_ThreadSafe(lblStatus, "FTP: File Downloaded.")
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                sMessage = ex.Message & " @GetResponseStream Block"
            End If
            SetLabelText_ThreadSafe(lblStatus, "FTP: ERROR File Downloaded.")
            ' On failure, each object opened so far is closed before returning False.
            If reader IsNot Nothing Then
                reader.Close()
                reader.Dispose()
                reader = Nothing
            End If
            If response IsNot Nothing Then
                response.Close()
                response = Nothing
            End If
            If writer IsNot Nothing Then
                writer.Close()
                writer.Dispose()
                writer = Nothing
            End If
            If responseStream IsNot Nothing Then
                responseStream.Close()
                responseStream.Dispose()
                responseStream = Nothing
            End If
            bError = True
        End Try
        If bError Then
            Return False
        End If

        If reader IsNot Nothing Then
            reader.Close()
            reader.Dispose()
            reader = Nothing
        End If

        If response IsNot Nothing Then
            response.Close()
            response = Nothing
        End If
        If writer IsNot Nothing Then
            writer.Close()
            writer.Dispose()
            writer = Nothing
        End If

        If responseStream IsNot Nothing Then
            responseStream.Close()
            responseStream.Dispose()
            responseStream = Nothing
        End If

        Return True

    End Function
#End Region

#Region " Mapped "
    ''' <summary>
    ''' Copies the mapped source over LocalCopyPath, overwriting the old copy. The source must
    ''' exist, and a copy that fails, for example because the source is locked while being written,
    ''' returns False with the exception text in sMessage.
    ''' </summary>
    Private Function CopyViaMapped(ByRef sMessage As String) As Boolean
        If String.IsNullOrEmpty(myXMLSrc) Then
            sMessage = " CopyViaMapped myXMLSrc NULL"
            Return False
        End If
        If String.IsNullOrEmpty(LocalCopyPath) Then
            sMessage = "CopyViaMapped LocalCopyPath NULL"
            Return False
        End If
        If Not glob_FileExists(myXMLSrc) Then
            sMessage = myXMLSrc.ToString & " Does Not Exist."
            Return False
        End If
        If myXMLSrc <> "" And glob_FileExists(myXMLSrc) And LocalCopyPath <> "" Then
            SetLabelText_ThreadSafe(lblStatus, "HDD: Getting File...")
            Try
                File.Copy(myXMLSrc, LocalCopyPath, True)
                SetLabelText_ThreadSafe(lblStatus, "HDD: Done Getting File.")
                Return True
            Catch ex As Exception
                If ex.Message IsNot Nothing Then
                    sMessage = ex.Message & " @File.Copy"
                End If
                SetLabelText_ThreadSafe(lblStatus, "HDD: ERROR Getting File.")
                Dim sErrMsg As String = ex.Message
                Return False
            End Try
        Else
            sMessage = "Missing Path or File does not exist."
            Return False
        End If
    End Function
#End Region

#Region " HTTP "
    ''' <summary>
    ''' Fetches the source with an HTTP GET into LocalCopyPath. Credentials are attached with
    ''' pre-authentication only when both are set. The local file is replaced only when the body has
    ''' non-blank text; its length is then checked after writing.
    ''' </summary>
    Private Function CopyViaHTTP(ByRef sMessage As String) As Boolean
        If myXMLSrc <> "" And LocalCopyPath <> "" Then

            SetLabelText_ThreadSafe(lblStatus, "HTTP: Getting File...")
            Try
                ' ServicePointManager.SecurityProtocol is a process-wide setting, so pinning TLS
                ' 1.2 here also applies to other web requests made later in the same process.
                System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
                Dim Url As String = myXMLSrc
                Dim Req As WebRequest = Nothing
                Req = WebRequest.Create(Url)
                Dim myHttpWebResponse As WebResponse = Nothing
                Dim GetStream As System.IO.Stream
                If _HTTPUsername <> "" And _HTTPPassword <> "" Then
                    Req.PreAuthenticate = True
                    Dim MyCredential As New NetworkCredential(_HTTPUsername, _HTTPPassword)
                    Req.Credentials = MyCredential
                End If
                Req.Method = "GET"
                Try
                    myHttpWebResponse = Req.GetResponse
                    Console.WriteLine(CType(myHttpWebResponse, HttpWebResponse).StatusDescription)
                    GetStream = myHttpWebResponse.GetResponseStream
                    Dim GetReader As System.IO.StreamReader
                    GetReader = New System.IO.StreamReader(GetStream)
                    Dim sGetText As String = GetReader.ReadToEnd
                    GetReader.Close()
                    GetReader.Dispose()
                    GetStream.Close()
                    GetStream = Nothing

                    ' File.WriteAllText writes UTF-8, so an XML declaration claiming UTF-16 is
                    ' rewritten to match the bytes actually saved; otherwise XmlReader would
                    ' decode the local file with the wrong encoding.
                    sGetText = sGetText.Replace("encoding=""utf-16""", "encoding=""utf-8""")
                    myHttpWebResponse.Close()
                    Req = Nothing
                    If sGetText.Trim <> "" Then
                        ' The old copy is deleted first; a delete failure, for example while
                        ' another reader holds the file open, aborts with that reason.
                        If glob_FileExists(LocalCopyPath) = True Then
                            Try
                                File.Delete(LocalCopyPath)
                            Catch ex As Exception
                                If ex.Message IsNot Nothing Then
                                    sMessage = ex.Message & " @HTTP File Delete "
                                End If
                                Return False
                            End Try
                        End If

                        File.WriteAllText(LocalCopyPath, sGetText)
                        sGetText = Nothing
                        Dim fleInfo As New FileInfo(LocalCopyPath)
                        If fleInfo.Length > 0 Then
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        ' A blank body counts as success without touching the local file. DoWork
                        ' then reads the previous copy, which reports NoChange when that body is
                        ' still stored.
                        Return True
                    End If

                Catch ex As Exception
                    If ex.Message IsNot Nothing Then
                        sMessage = ex.Message
                    End If
                    Return False
                Finally
                    ' Closes the response when an exception skipped the explicit Close above.
                    If myHttpWebResponse IsNot Nothing Then myHttpWebResponse.Close()
                End Try
            Catch ex As Exception
                If ex.Message IsNot Nothing Then
                    sMessage = ex.Message
                End If
                SetLabelText_ThreadSafe(lblStatus, "HTTP: ERROR Getting File.")
                If ex IsNot Nothing AndAlso ex.Message IsNot Nothing AndAlso LOG IsNot Nothing Then LOG.AddMSG("ucStatCrew: CopyViaHTTP: " & ex.Message, False)
                Return False
            End Try
        Else
            sMessage = "myXMLSrc or LocalCopyPath are NULL"
            Return False
        End If

    End Function
#End Region

#Region " Parsing "
    ''' <summary>
    ''' Parses the local copy as JSON when the definition marks the source as JSON. For each
    ''' non-null entry, it selects VBLXPathSRC as a token path, turns a blank result into
    ''' ReplaceNullStringWith, and stores it by position. An empty file, unreadable text or a root
    ''' that is not an object returns False, and an error on any entry stops the loop with earlier
    ''' entries already updated.
    ''' </summary>
    Private Function ParseJSON() As Boolean
        If LocalCopyPath <> "" And glob_FileExists(LocalCopyPath) Then
            Dim fleInfo As System.IO.FileInfo = Nothing
            Try
                fleInfo = New FileInfo(LocalCopyPath)
            Catch ex As Exception
                fleInfo = Nothing
            End Try
            If fleInfo IsNot Nothing Then
                If fleInfo.Length > 0 Then
                    'do nothing
                    fleInfo = Nothing
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If

        Dim myJSONText As String = String.Empty
        Try
            myJSONText = File.ReadAllText(LocalCopyPath)

        Catch ex As Exception
            myJSONText = String.Empty
        End Try
        If String.IsNullOrEmpty(myJSONText) Then
            Return False
        End If
        Dim bError As Boolean = False
        ' DeserializeObject returns an untyped object; assigning it to a JObject throws for an
        ' array or scalar root, and the Try turns that into a failed parse.
        Dim jsonTR As Newtonsoft.Json.Linq.JObject = New Newtonsoft.Json.Linq.JObject()
        Try
            jsonTR = JsonConvert.DeserializeObject(myJSONText)

        Catch ex As Exception
            bError = True
        End Try
        If bError Then
            Return False
        End If

        Dim xpvbl As New clsXPathDataSRC.clsXPathVBL
        Dim iCounter As Integer = 0
        ' A definition with no entries counts as a failure, so DoWork reports a parse error
        ' instead of NoError with nothing updated.
        If xpDS.XPathVBL Is Nothing Then
            Return False
        Else
            If xpDS.XPathVBL.Length <= 0 Then
                Return False
            End If
        End If
        For Each xpvbl In xpDS.XPathVBL
            If xpvbl IsNot Nothing Then
                Dim sPath As String = xpvbl.VBLXPathSRC
                bError = False
                Try
                    Dim sResult As String = ""
                    ' A path that matches nothing makes SelectToken return Nothing, and that is
                    ' turned into an empty string below.
                    sResult = CStr(jsonTR.SelectToken(sPath))

                    If sResult IsNot Nothing Then
                        If sResult.Trim = "" Then
                            If xpvbl.ReplaceNullStringWith IsNot Nothing Then
                                sResult = xpvbl.ReplaceNullStringWith
                            Else
                                sResult = ""
                            End If

                        End If
                    Else
                        sResult = New String(CType("", Char()))
                    End If

                    ' Column entries are skipped here, and ParseJSON registers no column lists, so
                    ' their slots keep whatever value they held.
                    If xpvbl.VBL_isColumnResult = False Then
                        SyncLock _dataLock
                            ' Values are written by entry position: when the list is shorter than
                            ' the position it grows by one, so with three seeded values the entry
                            ' at position 3 is appended as the fourth.
                            If StatCrew_Data_Field_Values.Count <= iCounter Then
                                StatCrew_Data_Field_Values.Add(sResult)
                            Else
                                StatCrew_Data_Field_Values(iCounter) = sResult
                            End If
                        End SyncLock
                    End If
                    sResult = Nothing


                Catch ex As XPathException
                    If ex.Message IsNot Nothing Then
                        Dim sNothing As String = ex.Message
                    End If
                    bError = True
                Catch ex As Exception
                    If ex.Message IsNot Nothing Then
                        Dim sNothing As String = ex.Message
                    End If
                    bError = True
                End Try
                If bError Then
                    Return False
                End If
                iCounter += 1
            End If
        Next
        xpvbl = Nothing
        Return True

    End Function
    ''' <summary>
    ''' Parses the local XML copy and writes one value per non-null entry, in definition order. For
    ''' each entry it substitutes the selected player into the path, selects nodes, reads either an
    ''' attribute or the text, and collects all matches for column entries. It then applies
    ''' leading-zero trimming, blank replacement, name isolation and currency formatting before
    ''' storing the result. Afterwards it decides whether column paging is on. Any exception stops
    ''' the loop with sMessage set, leaving earlier entries updated.
    ''' </summary>
    Private Function ParseXML(ByRef sMessage As String) As Boolean
        Dim xmlXPATHNav As XPathNavigator = Nothing
        Dim xmlXPATHNode As XPathNodeIterator
        Dim xmlNamespaceMGR As XmlNamespaceManager = Nothing

        If String.IsNullOrEmpty(LocalCopyPath) Then
            sMessage = "LocalCopyPath NULL"
            Return False
        End If
        If Not glob_FileExists(LocalCopyPath) Then
            sMessage = "LocalCopyPath Does Not Exist"
            Return False
        End If

        Dim myFileInfo As FileInfo = Nothing
        Try
            myFileInfo = New FileInfo(LocalCopyPath)
        Catch ex As Exception
            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                sMessage = ex.Message & " From New FileInfo()"
            End If
            myFileInfo = Nothing
        End Try
        ' A zero-length local file is rejected without a message.
        If myFileInfo IsNot Nothing Then
            If myFileInfo.Length > 0 Then
            Else
                Return False
            End If
        Else
            Return False
        End If

        Dim bError As Boolean
        bError = False
        Try
            ' DTDs are ignored and no resolver is set, so the parse never fetches external DTDs or
            ' entities named in the feed.
            Dim xmlSettings As New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Ignore, .XmlResolver = Nothing}
            Using xmlRdr As XmlReader = XmlReader.Create(LocalCopyPath, xmlSettings)
                ' XPathDocument reads the whole file into memory, so the navigator stays usable
                ' after the reader is disposed at End Using.
                Dim xmlXPATHDoc0 As New XPathDocument(xmlRdr)
                xmlXPATHNav = xmlXPATHDoc0.CreateNavigator()
                xmlNamespaceMGR = New XmlNamespaceManager(xmlXPATHNav.NameTable)
            End Using
        Catch ex As Exception
            bError = True
            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                sMessage = ex.Message & " From New XPathDoc Section"
            End If
        End Try
        If bError Then
            Return False
        End If

        Dim xpvbl As New clsXPathDataSRC.clsXPathVBL

        Dim iCounter As Integer = 0
        ' A definition with no entries counts as a failure and is reported as a parse error.
        If xpDS.XPathVBL Is Nothing Then
            sMessage = "xpDS.XPathVBL is NULL"
            Return False
        Else
            If xpDS.XPathVBL.Length <= 0 Then
                sMessage = "xpDS.XPathVBL.Length < 0"
                Return False
            End If
        End If

        For Each xpvbl In xpDS.XPathVBL
            If xpvbl IsNot Nothing Then
                Dim sPath As String = xpvbl.VBLXPathSRC

                ' For player-stat entries, a path containing <GUESTPLAYER> or <HOMEPLAYER> gets
                ' the selected name put in; the guest check runs first and is case-insensitive,
                ' but the replacement matches the upper-case tag only. For example
                ' //player[@name='<HOMEPLAYER>']/@yds with John Smith selected becomes
                ' //player[@name='John Smith']/@yds.
                If xpvbl.VBL_isPlayerStat = True Then
                    If sPath.Contains("<") = True And sPath.Contains(">") = True Then
                        If sPath.ToUpper.Contains("GUESTPLAYER") Then
                            Dim sGuestPlayer As String = xpDS.SelectedPlayer_GUEST.ToString.Trim
                            sPath = ReplacePlayerTag(sPath, "<GUESTPLAYER>", sGuestPlayer)
                        ElseIf sPath.ToUpper.Contains("HOMEPLAYER") Then
                            Dim sHomePlayer As String = xpDS.SelectedPlayer_HOME.ToString.Trim
                            sPath = ReplacePlayerTag(sPath, "<HOMEPLAYER>", sHomePlayer)
                        End If
                    End If
                End If

                bError = False
                Try
                    Dim myNodes As System.Xml.XPath.XPathNodeIterator
                    ' Select compiles and runs the path each time; a malformed path throws an
                    ' XPathException, which is logged and ends the parse.
                    myNodes = xmlXPATHNav.Select(sPath)

                    ' One MoveNext puts Current on the first match. Count evaluates the whole
                    ' match set separately, so it can be tested without moving the iterator.
                    myNodes.MoveNext()

                    Dim sResult As String = ""

                    If xpvbl.VBLXPathAttribute.Trim <> "" Then
                        ' With an attribute named, a non-column entry reads that attribute from
                        ' the first match; GetAttribute returns an empty string when the node
                        ' lacks it.
                        If myNodes.Count >= 1 And xpvbl.VBL_isColumnResult = False Then
                            sResult = myNodes.Current.GetAttribute(xpvbl.VBLXPathAttribute, xmlNamespaceMGR.DefaultNamespace)
                        ElseIf xpvbl.VBL_isColumnResult = True Then
                            ' Column entries collect the attribute from every match in document
                            ' order, writing "-" for a blank one, and register the list under this
                            ' entry's position for the block timer. Matches with values 12, blank
                            ' and 7 give the list 12, -, 7 and sResult 7; an empty match set
                            ' registers an empty list.
                            Dim iNodeIter As Integer = 0
                            Dim myWorkingString As String = ""
                            Dim myWorkingList As New List(Of String)
                            For iNodeIter = 0 To myNodes.Count - 1
                                myWorkingString = myNodes.Current.GetAttribute(xpvbl.VBLXPathAttribute, xmlNamespaceMGR.DefaultNamespace)
                                If myWorkingString.Trim = "" Then
                                    myWorkingString = "-"
                                End If
                                If Not String.IsNullOrEmpty(myWorkingString) Then
                                    myWorkingList.Add(myWorkingString)
                                End If

                                myNodes.MoveNext()
                            Next
                            sResult = myWorkingString
                            If myWorkingList IsNot Nothing Then
                                AddResultColumn(iCounter, myWorkingList)
                            End If
                        ElseIf myNodes.Count = 0 AndAlso xpvbl.VBLDefaultValue <> "" Then
                            sResult = xpvbl.VBLDefaultValue
                        End If

                    Else
                        'Attribute is not specified
                        If myNodes.CurrentPosition > 0 Then
                            ' This is reached only when the path matched at least one node after
                            ' the single MoveNext. A single match of a non-column entry gives its text value.
                            If myNodes.Count = 1 And xpvbl.VBL_isColumnResult = False Then
                                ' When a non-column path matches two or more nodes, neither branch
                                ' runs and the value stays empty, so it falls through to
                                ' ReplaceNullStringWith below.
                                sResult = myNodes.Current.Value.ToString
                            ElseIf xpvbl.VBL_isColumnResult = True Then
                                Dim iNodeIter As Integer = 0
                                Dim myWorkingString As String = ""
                                Dim myWorkingList As New List(Of String)
                                For iNodeIter = 0 To myNodes.Count - 1
                                    myWorkingString = myNodes.Current.Value.ToString
                                    If myWorkingString.Trim = "" Then
                                        myWorkingString = "-"
                                    End If
                                    If Not String.IsNullOrEmpty(myWorkingString) Then
                                        myWorkingList.Add(myWorkingString)
                                    End If

                                    myNodes.MoveNext()
                                Next
                                sResult = myWorkingString
                                If sResult.Trim = "" Then
                                    sResult = "-"
                                End If
                                If myWorkingList IsNot Nothing AndAlso myWorkingList.Count > 0 Then
                                    AddResultColumn(iCounter, myWorkingList)
                                End If

                            End If
                        Else
                            ' No match leaves the value empty; a column entry registers an empty
                            ' list, so the block timer clears its slot.
                            sResult = ""
                            If xpvbl.VBL_isColumnResult = True Then AddResultColumn(iCounter, New List(Of String))
                        End If
                    End If

                    ' Removes one leading zero from results of two or more characters and pads
                    ' with a space to keep the width: "07" becomes " 7" and "007" becomes " 07",
                    ' while "00" and single characters are left alone.
                    If sResult.Length >= 2 Then
                        If xpvbl.TrimLeadingZeros = True Then
                            If sResult.StartsWith("0") = True And sResult.ToUpper <> "00" Then
                                sResult = sResult.Substring(1, sResult.Length - 1)
                                sResult = " " & sResult
                            End If
                        End If
                    End If

                    ' A blank result takes the entry's replacement text when one is defined, so a
                    ' missing stat can show a placeholder instead of nothing.
                    If sResult.Trim = "" Then

                        If xpvbl.ReplaceNullStringWith IsNot Nothing Then
                            sResult = xpvbl.ReplaceNullStringWith
                        Else
                            sResult = ""
                        End If

                    End If

                    ' glob_ConvertToCamelCase receives the value and returns the last and first
                    ' name parts; when both isolate flags are set, the first name wins because it
                    ' is applied second.
                    If xpvbl.VBL_ConvertToCamelCase = True Then
                        Dim sLName As String = ""
                        Dim sFName As String = ""
                        glob_ConvertToCamelCase(sResult, sLName, sFName)
                        If xpvbl.Isolate_LastNAME = True Then
                            sResult = sLName
                        End If
                        If xpvbl.Isolate_FirstNAME = True Then
                            sResult = sFName
                        End If
                    End If

                    ' Currency formatting applies only to numeric values above zero, so zero,
                    ' negatives and text pass through unchanged. FormatCurrency uses the current
                    ' culture, for example 1500 becomes $1,500.00 under US English settings.
                    If xpvbl.VBL_FormatStringAs.Trim <> "" Then
                        If xpvbl.VBL_FormatStringAs.Trim.ToUpper = "CURRENCY" Then
                            If IsNumeric(sResult.Trim) = True Then
                                Dim sngTmp As Double = 0
                                Dim bErr As Boolean = False
                                Try
                                    sngTmp = CDbl(sResult.Trim)
                                Catch ex As Exception
                                    bErr = True
                                End Try
                                If bErr = False And sngTmp > 0 Then
                                    sResult = FormatCurrency(sngTmp, , TriState.UseDefault, TriState.True, TriState.True)
                                End If
                            End If
                        End If
                    End If

                    ' Stored by entry position, growing the list when it is shorter; column
                    ' entries are skipped because the block timer writes their slots.
                    If xpvbl.VBL_isColumnResult = False Then
                        SyncLock _dataLock

                            If StatCrew_Data_Field_Values.Count <= iCounter Then
                                StatCrew_Data_Field_Values.Add(sResult)
                            Else
                                StatCrew_Data_Field_Values(iCounter) = sResult
                            End If
                        End SyncLock
                    End If
                    sResult = Nothing

                Catch ex As XPathException
                    If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                        sMessage = ex.Message & " From New XPathDoc Section"
                    End If
                    If ex IsNot Nothing AndAlso ex.Message IsNot Nothing AndAlso LOG IsNot Nothing Then LOG.AddMSG("ucStatCrew: ParseXML: XPathException:  " & ex.Message, True)
                    bError = True
                Catch ex As Exception
                    If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                        sMessage = ex.Message & " From New XPathDoc Section"
                    End If
                    If ex IsNot Nothing AndAlso ex.Message IsNot Nothing AndAlso LOG IsNot Nothing Then LOG.AddMSG("ucStatCrew: ParseXML: " & ex.Message, True)
                    bError = True
                End Try
                If bError Then
                    Return False
                End If
                iCounter += 1
            End If
        Next

        ' Check for Column Mode....
        Dim bColMode As Boolean = False
        For Each xpvbl In xpDS.XPathVBL
            If xpvbl.VBL_isColumnResult = True Then
                ' Column mode needs a column entry plus a row count and a hold time both above
                ' zero. Otherwise the block timer pages nothing until a later parse enables it.
                If xpDS.DefaultHoldTimeRowsInResultsTable > 0 And xpDS.DefaultNumberOfRowsInResultsTable > 0 Then
                    ' Copies the definition's page size and hold time for tmrBlockMove_Tick and
                    ' ApplyResultsBlockMove; the first column entry that qualifies ends the
                    ' search.
                    iBlockSize_Blocks = xpDS.DefaultNumberOfRowsInResultsTable
                    iHoldTimeSec_Blocks = xpDS.DefaultHoldTimeRowsInResultsTable
                    bColMode = True
                    Exit For
                End If
            End If
        Next
        ' Only the state field changes; the block timer picks it up on its next tick without being
        ' restarted.
        If bColMode = False Then
            bBlockTimerState = BlockTimerState._Disabled
        Else
            bBlockTimerState = BlockTimerState._Enabled
        End If

        xpvbl = Nothing
        xmlNamespaceMGR = Nothing
        xmlXPATHNode = Nothing
        xmlXPATHNav = Nothing

        Return True
    End Function

    ''' <summary>
    ''' A name holding the quote character that encloses the token is written as a concat()
    ''' expression, e.g. O'Brien in a token quoted with ' gives concat('O', "'", 'Brien').
    ''' </summary>
    Private Function ReplacePlayerTag(ByVal sPath As String, ByVal sTag As String, ByVal sName As String) As String
        ' The tag's first occurrence decides the quoting: the characters just before and after it
        ' must be the same quote.
        Dim iPos As Integer = sPath.IndexOf(sTag)
        ' A tag at the very start or the very end of the path has no enclosing quote to inspect,
        ' so it is replaced plainly.
        If iPos < 1 OrElse iPos + sTag.Length >= sPath.Length Then Return sPath.Replace(sTag, sName)
        Dim cQuote As Char = sPath(iPos - 1)
        ' Plain replacement also applies when the tag is not enclosed by a matching quote pair or
        ' the name has no such quote, because then the quoted literal stays valid.
        If Not (cQuote = "'"c OrElse cQuote = """"c) OrElse sPath(iPos + sTag.Length) <> cQuote OrElse Not sName.Contains(cQuote) Then
            Return sPath.Replace(sTag, sName)
        End If
        Dim sOther As String = If(cQuote = "'"c, """", "'")
        ' Splitting the name on the quote and joining with closing quote, comma, the quote wrapped
        ' in the other quote kind, comma and reopening quote rebuilds it as separate literals. For
        ' example a"b in a double-quoted token gives concat("a", '"', "b"), and every quoted
        ' occurrence of the tag is replaced.
        Return sPath.Replace(cQuote & sTag & cQuote, "concat(" & cQuote & String.Join(cQuote & ", " & sOther & cQuote & sOther & ", " & cQuote, sName.Split(cQuote)) & cQuote & ")")
    End Function

#Region "Player Roster Handler"
    ''' <summary>
    ''' Distinct player names from the latest XML, rebuilt by BuildRoster_XML after each successful
    ''' parse and shown by the player selector; each list is locked on its own instance.
    ''' </summary>
    Private GuestRoster As New List(Of String)
    Private HomeRoster As New List(Of String)
    ''' <summary>
    ''' Saved headshot rosters loaded from the .hds files and replaced by the headshot editor;
    ''' SearchRosterForThisName matches selected players against them.
    ''' </summary>
    Private clsHomeHeads As New clsStatCrewRoster
    Private clsVisitorHeads As New clsStatCrewRoster

    ''' <summary>
    ''' Rebuilds the home or guest name list from the local copy. It does nothing when that side has
    ''' no roster XPath. Each match contributes its name attribute when one is configured, or else
    ''' its text value. Blank names are skipped, and duplicates are dropped by exact, case-sensitive
    ''' comparison.
    ''' </summary>
    Private Sub BuildRoster_XML(IsHome As Boolean)
        'Expected Results
        'GuestRoster - Complete List of Players from Guest Team
        'HomeRoster - Complete List of Player from Home Team
        If IsHome = True Then
            If xpDS.HomeRoster_XPath.Trim = "" Then
                Exit Sub
            End If
        Else
            If xpDS.GuestRoster_XPath.Trim = "" Then
                Exit Sub
            End If
        End If
        Dim xmlXPATHNav As XPathNavigator = Nothing
        Dim xmlXPATHNode As XPathNodeIterator
        Dim xmlNamespaceMGR As XmlNamespaceManager = Nothing

        Dim bError As Boolean = False


        If String.IsNullOrEmpty(LocalCopyPath) = False AndAlso glob_FileExists(LocalCopyPath) Then
            'Load the File
            Try
                Dim xmlSettings As New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Ignore, .XmlResolver = Nothing}
                Using xmlRdr As XmlReader = XmlReader.Create(LocalCopyPath, xmlSettings)
                    Dim xmlXPATHDoc0 As New XPathDocument(xmlRdr)
                    xmlXPATHNav = xmlXPATHDoc0.CreateNavigator()
                    xmlNamespaceMGR = New XmlNamespaceManager(xmlXPATHNav.NameTable)
                End Using
            Catch ex As Exception
                bError = True
            End Try
            ' If the file cannot be loaded, the method exits before clearing, so the selector
            ' keeps the previous names.
            If bError = True Then
                Exit Sub
            End If

            Dim iCounter As Integer = 0
            Dim sXPathToUse As String = ""
            ' The list is emptied only after the file loaded, then refilled from the matches.
            If IsHome = True Then
                sXPathToUse = xpDS.HomeRoster_XPath
                SyncLock HomeRoster
                    HomeRoster.Clear()
                End SyncLock
            Else
                sXPathToUse = xpDS.GuestRoster_XPath
                SyncLock GuestRoster
                    GuestRoster.Clear()
                End SyncLock
            End If
            If sXPathToUse = "" Then
                Exit Sub
            End If

            Dim myNodes As System.Xml.XPath.XPathNodeIterator
            Try
                myNodes = xmlXPATHNav.Select(sXPathToUse)

                ' The names are gathered in document order, and the first spelling of a repeated
                ' name is the one kept.
                While myNodes.MoveNext()
                    Dim myWorkingString As String = ""
                    If IsHome = True Then
                        If xpDS.HomeRoster_NameAttribute.Trim <> "" Then
                            myWorkingString = myNodes.Current.GetAttribute(xpDS.HomeRoster_NameAttribute.Trim, xmlNamespaceMGR.DefaultNamespace)
                        ElseIf myNodes.CurrentPosition > 0 Then
                            myWorkingString = myNodes.Current.Value.ToString
                        Else
                            myWorkingString = ""
                        End If
                    Else
                        If xpDS.GuestRoster_NameAttribute.Trim <> "" Then
                            myWorkingString = myNodes.Current.GetAttribute(xpDS.GuestRoster_NameAttribute.Trim, xmlNamespaceMGR.DefaultNamespace)
                        ElseIf myNodes.CurrentPosition > 0 Then
                            myWorkingString = myNodes.Current.Value.ToString
                        Else
                            myWorkingString = ""
                        End If
                    End If

                    If myWorkingString <> "" Then
                        If IsHome = True AndAlso myWorkingString <> "" Then
                            SyncLock HomeRoster
                                If HomeRoster.Contains(myWorkingString) = False Then
                                    HomeRoster.Add(myWorkingString)
                                End If
                            End SyncLock
                        ElseIf IsHome = False AndAlso myWorkingString <> "" Then
                            SyncLock GuestRoster
                                If GuestRoster.Contains(myWorkingString) = False Then
                                    GuestRoster.Add(myWorkingString)
                                End If
                            End SyncLock
                        End If
                        myWorkingString = ""
                    End If
                End While
            Catch ex As XPathException
                bError = True
            Catch ex As Exception
                bError = True
            End Try
            ' An XPath or navigation error exits with the list holding the names gathered before
            ' the failure.
            If bError = True Then
                Exit Sub
            End If

            iCounter += 1 ' Move Cursor to next VBL Node

            xmlNamespaceMGR = Nothing
            xmlXPATHNode = Nothing
            xmlXPATHNav = Nothing
        End If
    End Sub
#End Region


#End Region

#End Region

#Region " Player Selectors "
    ''' <summary>
    ''' Raised when the user picks a name in the selector; ShowSelectedPlayer does not apply the
    ''' choice itself, and SetSelectedPlayerFromRoster is the method that does.
    ''' </summary>
    Public Event ucStatCrew_PlayerSelected(ByVal bHomeTeam As Boolean, ByVal sPlayerName As String)
    ''' <summary>
    ''' Both the player name label and the define label open the home selector.
    ''' </summary>
    Private Sub lblDefineHomePlayer_Click(sender As Object, e As EventArgs) Handles lblHomePlayerName.Click, lblDefineHomePlayer.Click
        ShowSelectedPlayer(True)
    End Sub
    Private Sub lblDefineGuestPlayer_Click(sender As Object, e As EventArgs) Handles lblGuestPlayerName.Click, lblDefineGuestPlayer.Click
        ShowSelectedPlayer(False)
    End Sub

    ''' <summary>
    ''' Names and headshot paths of the current selections; the home name keeps its case while the
    ''' guest name is stored upper-cased.
    ''' </summary>
    Private _SelPlyerHome As String = ""
    Private _SelPlyerHome_IMG As String = ""
    Private _SelPlyerGuest As String = ""
    Private _SelPlyerGuest_IMG As String = ""
    ReadOnly Property SelectedPlayer_Home As String
        Get
            Return _SelPlyerHome
        End Get
    End Property
    Property SelectedPlayer_Home_HeadShotImagePath As String
        Get
            Return _SelPlyerHome_IMG
        End Get
        Set(value As String)
            _SelPlyerHome_IMG = value
        End Set
    End Property
    ReadOnly Property SelectedPlayer_Guest As String
        Get
            Return _SelPlyerGuest
        End Get
    End Property
    Property SelectedPlayer_Guest_HeadShotImagePath As String
        Get
            Return _SelPlyerGuest_IMG
        End Get
        Set(value As String)
            _SelPlyerGuest_IMG = value
        End Set
    End Property

    ''' <summary>
    ''' Loads the home or guest name list into the selector dialog and shows it modally. A non-blank
    ''' choice is raised as ucStatCrew_PlayerSelected; an empty list still opens the dialog with
    ''' nothing to pick.
    ''' </summary>
    Public Sub ShowSelectedPlayer(ShowHomePlayer As Boolean)
        Dim sSelName As String = ""

        Using dlg As New diaSelectPlayer
            If ShowHomePlayer = True Then
                If HomeRoster Is Nothing Then
                    ' The message box exits the method from inside its Using block, which still
                    ' disposes it.
                    Using d As New diaMsgBox("Home Roster is Empty.", "Error Loading Roster", False, False, False, True, False, 1.0, diaMsgBox.FontSize.Font_16)
                        d.ShowDialog(Me)
                        d.Close()
                        d.Dispose()
                        Exit Sub
                    End Using

                End If
                dlg.LoadRoster(HomeRoster)
            Else
                If GuestRoster Is Nothing Then
                    Using d As New diaMsgBox("Guest Roster is Empty.", "Error Loading Roster", False, False, False, True, False, 1.0, diaMsgBox.FontSize.Font_16)
                        d.ShowDialog(Me)
                        d.Close()
                        d.Dispose()
                        Exit Sub
                    End Using
                End If
                dlg.LoadRoster(GuestRoster)
            End If
            If Me Is Nothing Or Me.IsDisposed = True Then Exit Sub

            dlg.ShowDialog(Me)
            sSelName = dlg.sSelectedName
            dlg.Close()
            dlg.Dispose()
        End Using
        ' Cancelling or choosing nothing raises no event.
        If sSelName.Trim <> "" Then
            RaiseEvent ucStatCrew_PlayerSelected(ShowHomePlayer, sSelName)
        End If
    End Sub

    ''' <summary>
    ''' Applies a player choice. It stores the name where ParseXML's tag substitution reads it,
    ''' updates the labels, and looks for a headshot, first in the saved roster and then by
    ''' file-name search. It then re-parses the local copy in the background so the player's stats
    ''' update without waiting for a new download. Nothing happens without a source type, a
    ''' definition path, or a non-blank name.
    ''' </summary>
    Public Sub SetSelectedPlayerFromRoster(ByVal bHomeTeam As Boolean, ByVal sPlayerName As String)
        If _srctype = XMLSrcType.NotSelected Then Exit Sub
        If XPathDefinitionFile.Trim = "" Then Exit Sub
        If xpDS Is Nothing Then Exit Sub

        If String.IsNullOrEmpty(sPlayerName.Trim) Then Exit Sub
        If bHomeTeam = True Then
            ' xpDS gets the trimmed name for the <HOMEPLAYER> substitution, and _SelPlyerHome
            ' keeps the same text for SelectedPlayer_Home.
            xpDS.SelectedPlayer_HOME = sPlayerName.Trim.ToString
            _SelPlyerHome = sPlayerName.Trim.ToString

            SetLabelText_ThreadSafe(lblStatus, "HomePlayer Set to  = " & sPlayerName.Trim)
            SetLabelText_ThreadSafe(lblHomePlayerName, sPlayerName.Trim)

            Dim sPlyIMG As String = ""
            ' The roster hit is used only when its file still exists; otherwise the directory
            ' search runs, and an empty result clears the headshot path.
            SearchRosterForThisName(sPlayerName, sPlyIMG, bHomeTeam)
            If sPlyIMG <> "" And glob_FileExists(sPlyIMG) = True Then
                SelectedPlayer_Home_HeadShotImagePath = sPlyIMG
            Else
                SearchHeadshotDirForThisName(sPlayerName, sPlyIMG, True)
                If sPlyIMG <> "" Then
                    SelectedPlayer_Home_HeadShotImagePath = sPlyIMG
                Else
                    SelectedPlayer_Home_HeadShotImagePath = ""
                End If
            End If

            ' Stopping and starting the poll timer restarts its countdown, so a download tick does
            ' not fire straight into the local re-read.
            tmrLoadXML.Stop()
            bgWrkr_ReReadLocalXML()
            tmrLoadXML.Start()

        Else
            xpDS.SelectedPlayer_GUEST = sPlayerName.Trim.ToString
            ' The guest name shown and returned by SelectedPlayer_Guest is upper-cased, while xpDS
            ' keeps the original case for the XPath substitution.
            _SelPlyerGuest = sPlayerName.Trim.ToUpper.ToString

            SetLabelText_ThreadSafe(lblStatus, "GuestPlayer Set to = " & sPlayerName.Trim.ToUpper)
            SetLabelText_ThreadSafe(lblGuestPlayerName, sPlayerName.Trim.ToUpper)

            Dim sPlyIMG As String = ""
            SearchRosterForThisName(sPlayerName, sPlyIMG, bHomeTeam)
            If sPlyIMG <> "" And glob_FileExists(sPlyIMG) = True Then
                SelectedPlayer_Guest_HeadShotImagePath = sPlyIMG
            Else
                SearchHeadshotDirForThisName(sPlayerName, sPlyIMG, False)
                If sPlyIMG <> "" Then
                    SelectedPlayer_Guest_HeadShotImagePath = sPlyIMG
                Else
                    SelectedPlayer_Guest_HeadShotImagePath = ""
                End If
            End If

            tmrLoadXML.Stop()
            bgWrkr_ReReadLocalXML()
            tmrLoadXML.Start()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Needs both a definition path and a source. A .def definition is loaded along with the
    ''' headshot rosters, and one background cycle runs immediately so values show before the first
    ''' tick. The poll timer then starts for the chosen source; a mapped drive also gets a fresh
    ''' file watcher. A .dll definition, or any other ending, does nothing.
    ''' </summary>
    Public Sub StartTimer()
        If myXPathDef = "" Or myXMLSrc = "" Then Exit Sub

        If myXPathDef.ToLower.EndsWith(".def") = True Then
            If DeserializeDefinitionClass() Then
                DeserializeHeadshotRoster()
                RunBG()
                ' For FTP with _UseFTP set, polling waits until both credentials are filled in;
                ' the timer keeps whatever interval it had until HandleTimerTick sets RefreshTime
                ' seconds.
                If _srctype = XMLSrcType.FTPServer Then
                    If _UseFTP = True Then
                        If _FTPPassword <> "" And _FTPUsername <> "" Then
                            tmrLoadXML.Start()
                        End If
                    Else
                        tmrLoadXML.Start()
                    End If
                ElseIf _srctype = XMLSrcType.URL Then
                    tmrLoadXML.Start()
                ElseIf _srctype = XMLSrcType.MappedDrive Then
                    ' Any previous watcher is stopped and disposed before a new one is created, so
                    ' only one watcher raises events; a failure to start watching is ignored and
                    ' the poll timer still runs.
                    If watcher IsNot Nothing Then
                        watcher.StopWatching()
                        watcher.Dispose()
                    End If
                    watcher = New clsFileWatcherHelper
                    Try
                        watcher.StartWatchingFile(myXMLSrc)
                    Catch ex As Exception
                    End Try
                    tmrLoadXML.Start()
                End If

            End If
        ElseIf myXPathDef.ToLower.EndsWith(".dll") = True Then
        End If
    End Sub
    ''' <summary>
    ''' Clearing the stored body and timestamp makes the next start treat the source as changed and
    ''' copy and parse it again.
    ''' </summary>
    Public Sub StopTimer()
        tmrLoadXML.Stop()
        _LastXMLBody = String.Empty
        _LastReadWriteDate = Nothing
    End Sub
    ''' <summary>
    ''' Reloads the definition and headshots and runs a cycle at once, for use after the definition
    ''' file or source has been edited. FTP and web sources get a 1-second interval so the next poll
    ''' comes quickly; for a mapped drive, the watcher is recreated but the poll timer is not
    ''' started here. A path that does not end in .def is logged as the wrong format.
    ''' </summary>
    Public Sub ForceReload()
        If myXPathDef = "" Or myXMLSrc = "" Then
            If LOG IsNot Nothing Then LOG.AddMSG("Reloading XML Parser : Either DEF file or XML Path were NULL", True)
            Exit Sub
        End If
        If LOG IsNot Nothing Then LOG.AddMSG("Reloading XML Def : " & myXPathDef, False)
        If myXPathDef.ToLower.EndsWith(".def") = True Then
            If DeserializeDefinitionClass() Then
                RunBG()
                DeserializeHeadshotRoster()
                If _srctype = XMLSrcType.FTPServer Then
                    tmrLoadXML.Interval = 1000
                    If _UseFTP = True Then
                        If _FTPPassword <> "" And _FTPUsername <> "" Then
                            tmrLoadXML.Start()
                        End If
                    Else
                        tmrLoadXML.Start()
                    End If
                ElseIf _srctype = XMLSrcType.URL Then
                    tmrLoadXML.Interval = 1000
                    tmrLoadXML.Start()
                ElseIf _srctype = XMLSrcType.MappedDrive Then
                    If watcher IsNot Nothing Then
                        watcher.StopWatching()
                        watcher.Dispose()
                    End If
                    watcher = New clsFileWatcherHelper
                    Try
                        watcher.StartWatchingFile(myXMLSrc)
                    Catch ex As Exception
                    End Try
                End If
            End If
        ElseIf myXPathDef.ToLower.EndsWith(".dll") = True Then
            If LOG IsNot Nothing Then LOG.AddMSG("Reloading XML Parser : DEF file is incorrect format", True)
        Else
            If LOG IsNot Nothing Then LOG.AddMSG("Reloading XML Parser : DEF file is incorrect format", True)
        End If


    End Sub

    ''' <summary>
    ''' Returns the control to an unconfigured state: polling stops, the stored body and timestamp
    ''' are cleared, the source, credentials and paths are blanked, and the caption and status light
    ''' are reset. The description and value lists are left as they were.
    ''' </summary>
    Public Sub ClearAll()
        tmrLoadXML.Stop()
        _LastXMLBody = String.Empty
        _LastReadWriteDate = Nothing

        _srctype = XMLSrcType.NotSelected
        _FTPPassword = ""
        _FTPUsername = ""
        XMLSrcPath = ""
        XPathDefinitionFile = ""

        ' The define labels are set to the full-size flag rather than hidden, matching what
        ' ShowAsFullSize shows.
        HideLabel_ThreadSafe(lblDefineGuestPlayer, _FullSizeInUI)
        HideLabel_ThreadSafe(lblDefineHomePlayer, _FullSizeInUI)

        SetLabelText_ThreadSafe(lblStatCrew, "XML Stats")
        UpdateLEDStatus(LEDState._NotSet)
        SetLabelText_ThreadSafe(lblStatus, "")
    End Sub

#Region " BackgroundWorker Code "
    ''' <summary>
    ''' True from just before a worker starts until its completion handler runs; shared by the poll
    ''' worker and the local re-read worker, and HandleTimerTick skips polls while it is set.
    ''' </summary>
    Private bBGWorkerRunning As Boolean
    ''' <summary>
    ''' Time of the last NoError result; a NoChange more than 30 seconds later turns the light
    ''' yellow.
    ''' </summary>
    Private dtLastEventRaisedToUI As New DateTime
    Private bgWorker As System.ComponentModel.BackgroundWorker
    Private bgWrkerLocalRead As System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' Turns a poll worker's result into the status light and log entries, then discards the
    ''' worker. Copy and parse errors are logged and shown red. NoChange is green unless over 30
    ''' seconds have passed since fresh data, in which case it is yellow. NoError is green, records
    ''' the time and raises ReadyForReading; an exception escaping DoWork exits early with no light
    ''' change.
    ''' </summary>
    Private Sub bgWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            HideLabel_ThreadSafe(lblDefineGuestPlayer, _FullSizeInUI)
            HideLabel_ThreadSafe(lblDefineHomePlayer, _FullSizeInUI)
        Catch ex As Exception
        End Try


        Dim bParsed As Boolean = False
        Try

            If e IsNot Nothing Then
                ' An exception escaping DoWork arrives here; the worker is dropped and the flag
                ' cleared so the next tick can retry.
                If e.Error IsNot Nothing Then
                    'Exception was thrown
                    bBGWorkerRunning = False
                    bgWorker.Dispose()
                    bgWorker = Nothing
                    Exit Sub
                End If

                If e.Result IsNot Nothing Then
                    Dim myWorkerResult As Object = CType(e.Result, WorkerResult)
                    If myWorkerResult IsNot Nothing Then
                        ' NotSet changes nothing.
                        Select Case myWorkerResult.ResultError
                            Case LastError.NotSet
                            Case LastError.CopyError
                                If LOG IsNot Nothing Then
                                    If myWorkerResult.ResultDetails IsNot Nothing Then
                                        LOG.AddMSG("ucStatCrew.bgWorkerComplete : ERROR: Copy Error " & myWorkerResult.ResultDetails.ToString, True)
                                    End If
                                End If
                                UpdateLEDStatus(LEDState._Error)
                            Case LastError.DeserializeError
                                If LOG IsNot Nothing Then
                                    If myWorkerResult.ResultDetails IsNot Nothing Then
                                        LOG.AddMSG("ucStatCrew.bgWorkerComplete : ERROR: Deserialize Error " & myWorkerResult.ResultDetails.ToString, True)
                                    End If
                                End If
                                UpdateLEDStatus(LEDState._Error)
                            Case LastError.ParseError
                                If LOG IsNot Nothing Then
                                    If myWorkerResult.ResultDetails IsNot Nothing Then
                                        LOG.AddMSG("ucStatCrew.bgWorkerComplete : ERROR: Parse Error " & myWorkerResult.ResultDetails.ToString, True)
                                    End If
                                End If
                                UpdateLEDStatus(LEDState._Error)
                            Case LastError.NoChange
                                ' Before the first fresh data, the comparison time is still the
                                ' zero date, so NoChange shows green; later, a NoChange 31 seconds
                                ' after the last fresh data shows yellow, while one at 20 seconds
                                ' stays green.
                                If dtLastEventRaisedToUI <> Nothing Then
                                    If Now > dtLastEventRaisedToUI.AddSeconds(30) Then
                                        UpdateLEDStatus(LEDState._Waiting)
                                    Else
                                        UpdateLEDStatus(LEDState._Success)
                                    End If
                                Else
                                    UpdateLEDStatus(LEDState._Success)
                                End If

                            Case LastError.NoError
                                UpdateLEDStatus(LEDState._Success)
                                dtLastEventRaisedToUI = Now()
                                bParsed = True
                        End Select
                    End If
                End If
            End If

        Catch ex As Exception
        End Try
        ' Cleared after each completed run that reaches this point, so the next tick or file
        ' change can start a new worker.
        bBGWorkerRunning = False
        Try
            ' The worker is discarded after each run; RunBG creates a fresh one with its handlers
            ' attached.
            bgWorker.Dispose()
            bgWorker = Nothing
        Catch ex As Exception
        End Try
        Try
            SetLabelText_ThreadSafe(lblStatus, "Process Complete.")
        Catch ex As Exception

        End Try
        If bParsed = True Then
            Try
                ' BeginInvoke posts the event, so host handlers run on the control's thread after
                ' this handler returns.
                Dim d As New Data_Ready_Delegate(AddressOf Data_Ready_Handler)
                Try
                    Me.BeginInvoke(d)
                Catch ex As Exception

                End Try

            Catch ex As Exception

            End Try
        End If
    End Sub
    Private Sub Data_Ready_Handler()
        RaiseEvent ReadyForReading()
    End Sub
    ''' <summary>
    ''' Creations, changes and renames of the watched source start a cycle; RunBG drops the request
    ''' while a worker is busy, and deletions are ignored.
    ''' </summary>
    Private Sub OnFileChanged(sender As Object, e As FileChangeEventArgs) Handles watcher.FileChanged
        Select Case e.ChangeType
            Case IO.WatcherChangeTypes.Created, IO.WatcherChangeTypes.Changed, IO.WatcherChangeTypes.Renamed
                RunBG()
        End Select
    End Sub

    ''' <summary>
    ''' With no source selected the timer turns itself off, and HandleTimerTick then exits without
    ''' polling.
    ''' </summary>
    Private Sub tmrLoadXML_Tick(sender As Object, e As EventArgs) Handles tmrLoadXML.Tick
        If _srctype = XMLSrcType.NotSelected Then
            tmrLoadXML.Enabled = False
        End If
        HandleTimerTick()
    End Sub

    ''' <summary>
    ''' Public so a host can force a poll. It requires a definition, a source and a source type, and
    ''' skips polls while a worker runs. Otherwise it pauses the timer, stamps the status with the
    ''' time, starts a cycle, and sets the next interval to RefreshTime seconds, for example 5 gives
    ''' 5000 ms.
    ''' </summary>
    Public Sub HandleTimerTick()
        If String.IsNullOrEmpty(myXPathDef) Then
            Exit Sub
        End If
        If String.IsNullOrEmpty(myXMLSrc) Then
            Exit Sub
        End If
        If _srctype = XMLSrcType.NotSelected Then
            Exit Sub
        End If
        If bBGWorkerRunning = True Then
            Exit Sub
        Else
            tmrLoadXML.Enabled = False
            SetLabelText_ThreadSafe(lblStatus, Now.ToString("HH:mm:ss tt"))
            RunBG()
            tmrLoadXML.Interval = myRefreshTime * 1000
            tmrLoadXML.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Creates the poll worker on first use and starts it only when it is idle, so overlapping
    ''' triggers from the timer and the watcher are dropped rather than queued.
    ''' </summary>
    Private Sub RunBG()
        If bgWorker Is Nothing Then
            bgWorker = New System.ComponentModel.BackgroundWorker()
            AddHandler bgWorker.RunWorkerCompleted, AddressOf bgWorker_RunWorkerCompleted
            AddHandler bgWorker.DoWork, AddressOf bgWorker_DoWork
        End If

        bgWorker.WorkerReportsProgress = False
        bgWorker.WorkerSupportsCancellation = True

        If bgWorker.IsBusy = False And bgWorker.CancellationPending = False Then
            Try
                bBGWorkerRunning = True
                bgWorker.RunWorkerAsync()
            Catch ex As Exception
                If LOG IsNot Nothing Then LOG.AddMSG("ucStatCrew-> " & ex.Message, False)
                bBGWorkerRunning = False
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Starts a separate worker that only re-parses the existing local copy, with no copy and no
    ''' roster rebuild, after a player selection changes. It sets the shared running flag, so polls
    ''' are skipped until it completes.
    ''' </summary>
    Private Sub bgWrkr_ReReadLocalXML()
        If bgWrkerLocalRead Is Nothing Then
            bgWrkerLocalRead = New System.ComponentModel.BackgroundWorker()
            AddHandler bgWrkerLocalRead.RunWorkerCompleted, AddressOf bgWorker_ReReadCompleted
            AddHandler bgWrkerLocalRead.DoWork, AddressOf bgWorker_ParseLocalAgain
        End If

        bgWrkerLocalRead.WorkerReportsProgress = False
        bgWrkerLocalRead.WorkerSupportsCancellation = False

        If bgWrkerLocalRead.IsBusy = False And bgWrkerLocalRead.CancellationPending = False Then
            Try
                bBGWorkerRunning = True
                bgWrkerLocalRead.RunWorkerAsync()
            Catch ex As Exception
                If LOG IsNot Nothing Then LOG.AddMSG("ucStatCrew-> " & ex.Message, False)
                bBGWorkerRunning = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Clears the running flag, discards the worker and raises ReadyForReading on NoError; errors
    ''' are logged only and leave the status light unchanged.
    ''' </summary>
    Private Sub bgWorker_ReReadCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        bBGWorkerRunning = False
        Try
            bgWrkerLocalRead.Dispose()
            bgWrkerLocalRead = Nothing
        Catch ex As Exception
        End Try
        Try
            SetLabelText_ThreadSafe(lblStatus, "Local ReRead Complete.")
        Catch ex As Exception
            If LOG IsNot Nothing AndAlso ex.Message IsNot Nothing Then LOG.AddMSG("bgWorker_ReReadCompleted: Error Setting Label " & ex.Message.ToString, False)
        End Try
        ' A failed re-read already cleared the stored body and timestamp in its DoWork, so the
        ' next poll copies and parses again.
        If e IsNot Nothing AndAlso e.Error Is Nothing AndAlso e.Result IsNot Nothing Then
            Try
                Dim myWorkerResult As Object = CType(e.Result, WorkerResult)
                If myWorkerResult IsNot Nothing Then
                    Dim resultError As Object = myWorkerResult.ResultError
                    Select Case resultError
                        Case LastError.NoError
                            Dim d As New Data_Ready_Delegate(AddressOf Data_Ready_Handler)
                            Me.BeginInvoke(d)
                        Case LastError.NoChange, LastError.NotSet
                        Case Else
                            If (resultError = LastError.CopyError OrElse resultError = LastError.DeserializeError OrElse resultError = LastError.ParseError) AndAlso LOG IsNot Nothing AndAlso myWorkerResult.ResultDetails IsNot Nothing Then
                                LOG.AddMSG("bgWorker_ReReadCompleted: WorkerResult Error " & myWorkerResult.ResultDetails.ToString, False)
                            End If
                    End Select
                End If
            Catch ex As Exception
                If LOG IsNot Nothing AndAlso ex.Message IsNot Nothing Then LOG.AddMSG("bgWorker_ReReadCompleted: Error Casting WorkerResult " & ex.Message.ToString, False)
            End Try
        End If
    End Sub
#End Region

#End Region

#Region " TimerChanges "
#Region " Block Moves "
    ''' <summary>
    ''' Page size and hold time copied from the definition when column mode is on; the hold time
    ''' sets the block timer interval.
    ''' </summary>
    Dim iBlockSize_Blocks As Integer = 0
    Dim iHoldTimeSec_Blocks As Integer = 0
    ''' <summary>
    ''' One-based row where the next page starts; shared by all column entries.
    ''' </summary>
    Public iLastPointer_Blocks As Integer = 1
    ''' <summary>
    ''' List length when the last page was built; a different length restarts paging at row 1.
    ''' </summary>
    Dim iLastListCount_Blocks As Integer = 0

    ''' <summary>
    ''' Pairs an entry's position with the list of values its path matched, so the block timer knows
    ''' which value slot to fill with each page.
    ''' </summary>
    Private Class clsResultColumn
        Private _iVBL As Integer = -1
        Private myItems As List(Of String)
        Public Property VariableNumber As Integer
            Get
                Return _iVBL
            End Get
            Set(value As Integer)
                _iVBL = value
            End Set
        End Property
        Public Property ItemList() As List(Of String)
            Get
                Return myItems
            End Get
            Set(value As List(Of String))
                myItems = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Grown by AddResultColumn during parses, read by ApplyResultsBlockMove, and reset when a
    ''' definition is loaded.
    ''' </summary>
    Dim myResultColumns() As clsResultColumn

    ''' <summary>
    ''' Stores a column's match list under its entry position, replacing the list when the position
    ''' is already present and otherwise appending a new element. With positions 4 and 7 stored, a
    ''' new list for 7 replaces the old one while one for 9 grows the array to three.
    ''' </summary>
    Private Sub AddResultColumn(iVBL As Integer, lst As List(Of String))
        SyncLock _dataLock
            If myResultColumns Is Nothing Then
                ReDim myResultColumns(0)
                myResultColumns(0) = New clsResultColumn
                myResultColumns(0).VariableNumber = iVBL
                myResultColumns(0).ItemList = lst
            Else
                Dim iCount As Integer = 0
                Dim bSearch As Boolean = False
                For iCount = 0 To myResultColumns.Length - 1
                    If myResultColumns(iCount).VariableNumber = iVBL Then
                        bSearch = True
                        Exit For
                    End If
                Next
                If bSearch = True Then
                    myResultColumns(iCount).ItemList = lst
                Else
                    ' ReDim Preserve grows the array by exactly one element, keeping the existing
                    ' ones.
                    ReDim Preserve myResultColumns(myResultColumns.Length)
                    myResultColumns(myResultColumns.Length - 1) = New clsResultColumn
                    myResultColumns(myResultColumns.Length - 1).VariableNumber = iVBL
                    myResultColumns(myResultColumns.Length - 1).ItemList = lst
                End If
            End If
        End SyncLock
    End Sub
    Public bBlockTimerState As BlockTimerState = BlockTimerState._NotSet
    ''' <summary>
    ''' On each tick, either keeps polling for paging to become enabled or shows the next page of
    ''' every column and sets the next interval.
    ''' </summary>
    Private Sub tmrBlockMove_Tick(sender As Object, e As EventArgs) Handles tmrBlockMove.Tick
        ' The timer is stopped during each tick and restarted before the handler returns.
        tmrBlockMove.Enabled = False
        Select Case bBlockTimerState
            Case BlockTimerState._NotSet, BlockTimerState._Disabled
                ' Until a parse enables paging, the timer keeps checking every 11 seconds.
                tmrBlockMove.Interval = 11000
                tmrBlockMove.Enabled = True
            Case BlockTimerState._Enabled
                ' A hold time from 1 to 30 seconds becomes the interval, so 8 gives 8000 ms;
                ' anything else, such as 45 or 0, uses 5500 ms.
                If iHoldTimeSec_Blocks <= 30 And iHoldTimeSec_Blocks > 0 Then
                    tmrBlockMove.Interval = (iHoldTimeSec_Blocks * 1000)
                Else
                    tmrBlockMove.Interval = 5500
                End If
                ApplyResultsBlockMove()
                tmrBlockMove.Enabled = True
        End Select
    End Sub

    ''' <summary>
    ''' Applies the hold-time interval at once, with 5000 ms outside the 1 to 30 second range; the
    ''' next tick replaces it with its own value, which falls back to 5500.
    ''' </summary>
    Public Sub UpdateBlockIntervalValues()
        If iHoldTimeSec_Blocks <= 30 And iHoldTimeSec_Blocks > 0 Then
            tmrBlockMove.Interval = (iHoldTimeSec_Blocks * 1000)
        Else
            tmrBlockMove.Interval = 5000
        End If
    End Sub

    ''' <summary>
    ''' Writes one page of each registered column into its value slot, joining rows with CR LF. A
    ''' list longer than the page size shows rows from iLastPointer_Blocks onward, with rows past
    ''' the end shown as blank lines; a shorter list shows all rows, and an empty list clears the
    ''' slot. The start row then advances by one page or wraps to row 1.
    ''' </summary>
    Public Sub ApplyResultsBlockMove()
        If myResultColumns Is Nothing OrElse myResultColumns.Length = 0 Then Exit Sub
        Dim myResultColumn As New clsResultColumn
        Dim iCounter As Integer = 0
        For Each myResultColumn In myResultColumns
            If myResultColumn IsNot Nothing Then
                If myResultColumn.ItemList IsNot Nothing And myResultColumn.VariableNumber >= 0 Then
                    If myResultColumn.ItemList.Count > 0 Then
                        Dim sFinal As String = ""
                        ' Paging only applies when the list has more rows than fit on one page; a
                        ' list of five rows with a page size of five is shown whole on every tick.
                        If myResultColumn.ItemList.Count > iBlockSize_Blocks Then
                            ' A change in list length restarts at row 1, so a list that grows from
                            ' 12 to 13 rows starts again from the top.
                            If iLastListCount_Blocks <> myResultColumn.ItemList.Count Then
                                iLastPointer_Blocks = 1
                            End If
                            Dim sWorkingString As String = ""
                            ' The page covers rows iLastPointer_Blocks to iLastPointer_Blocks plus
                            ' page size minus 1, counted from 1; with 12 rows and a page size of
                            ' 5, the pages are 1–5, 6–10 and 11–15, where rows 13 to 15 are blank.
                            For iCounter = iLastPointer_Blocks To iLastPointer_Blocks + iBlockSize_Blocks - 1
                                If myResultColumn.ItemList.Count >= iCounter Then
                                    If String.IsNullOrEmpty(sFinal) Then
                                        sFinal = myResultColumn.ItemList(iCounter - 1)
                                    Else
                                        sFinal &= vbCr & vbLf & myResultColumn.ItemList(iCounter - 1)
                                    End If
                                Else
                                    If String.IsNullOrEmpty(sFinal) Then
                                        sFinal = ""
                                    Else
                                        sFinal &= vbCr & vbLf & ""
                                    End If
                                    SyncLock _dataLock
                                        StatCrew_Data_Field_Values.Item(myResultColumn.VariableNumber) = sFinal
                                    End SyncLock
                                End If
                            Next
                            ' Remembered so that the next tick can tell whether the list length
                            ' changed.
                            iLastListCount_Blocks = myResultColumn.ItemList.Count
                            'UPDATE the labels on the screen
                            SyncLock _dataLock
                                StatCrew_Data_Field_Values.Item(myResultColumn.VariableNumber) = sFinal
                            End SyncLock
                        Else
                            ' Lists that fit on one page are joined in full, skipping Nothing
                            ' entries.
                            Dim sWorkingString As String = ""
                            Dim sFinalString As String = ""
                            For Each sWorkingString In myResultColumn.ItemList
                                If sWorkingString IsNot Nothing Then
                                    If String.IsNullOrEmpty(sFinalString) Then
                                        sFinalString = sWorkingString
                                    Else
                                        sFinalString &= vbCr & vbLf & sWorkingString
                                    End If
                                End If
                            Next
                            'UPDATE the labels on the screen
                            SyncLock _dataLock
                                StatCrew_Data_Field_Values.Item(myResultColumn.VariableNumber) = sFinalString
                            End SyncLock
                        End If
                    Else
                        ' An empty list clears the slot, so a column whose path stopped matching
                        ' shows nothing.
                        SyncLock _dataLock
                            StatCrew_Data_Field_Values.Item(myResultColumn.VariableNumber) = ""
                        End SyncLock
                    End If

                End If
            End If
        Next 'END FOR LOOP

        ' The advance is decided from the last column in the array and iCounter after its page
        ' loop: with 12 rows and page size 5, the loop ends at 6 and then 11, so the start moves
        ' to 6 and then 11, and at 16 it wraps back to 1.
        If myResultColumn IsNot Nothing AndAlso myResultColumn.ItemList IsNot Nothing Then
            If myResultColumn.ItemList.Count >= iCounter Then
                iLastPointer_Blocks += iBlockSize_Blocks
            Else
                iLastPointer_Blocks = 1
            End If

        End If

    End Sub
#End Region

#Region " ReReadLocalCopy "
    ''' <summary>
    ''' DoWork for the local re-read: only ParseXML runs on the current local copy, so a new player
    ''' selection is applied without downloading.
    ''' </summary>
    Private Sub bgWorker_ParseLocalAgain(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        SetLabelText_ThreadSafe(lblStatus, "ReReading Local XML")
        Dim sMessage As String = String.Empty
        If ParseXML(sMessage) = False Then
            e.Result = New WorkerResult(LastError.ParseError, "ParseLocalAgain:ParseXML() Error " & sMessage)
            ' Clearing the stored body and timestamp on failure makes the next poll copy and parse
            ' again rather than report no change.
            _LastXMLBody = String.Empty
            _LastReadWriteDate = Nothing
            Exit Sub
        End If
        ' Raise new event
        e.Result = New WorkerResult(LastError.NoError)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Returns the file's text, or an empty string when it cannot be read; DoWork treats empty text
    ''' as nothing to compare and goes on to parse.
    ''' </summary>
    Private Function ReadLocalXMLFileBody(ByVal filePath As String) As String
        Try
            Return File.ReadAllText(filePath)
        Catch ex As FileNotFoundException
            Console.WriteLine("File not found: " & filePath)
            Return String.Empty
        Catch ex As UnauthorizedAccessException
            Console.WriteLine("Access denied: " & filePath)
            Return String.Empty
        Catch ex As Exception
            Console.WriteLine("Error reading file: " & ex.Message)
            Return String.Empty
        End Try
    End Function
#End Region

#Region " File Read Write "
    ''' <summary>
    ''' One poll cycle on the worker thread. It gets the source timestamp, reports a copy error when
    ''' none was obtained, and reports NoChange when the timestamp is unchanged. Otherwise it copies
    ''' the source and compares the new text with the stored body, reporting NoChange when they
    ''' match. Any other body is parsed as JSON or XML, and the copy and parse failures clear the
    ''' stored body and timestamp so the next poll retries.
    ''' </summary>
    Private Sub bgWorker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        SetLabelText_ThreadSafe(lblStatus, "Background Process Started.")

        'Step 1 - Test if file is ready to be coppied over
        Dim SRCModDate As New DateTime
        ' For a web source this is always the current time and True, so each poll downloads and
        ' the body comparison below decides whether anything changed.
        Dim bCopyReady As Boolean = GetSRCXmlDate(SRCModDate)
        Dim sMessage As String = "-"
        ' A zero timestamp means none was obtained: a missing mapped file or a failed FTP date
        ' request.
        If SRCModDate <> Nothing Then

            'Download XML to LocalCopy\
            If bCopyReady = True Then


                ' The copy writes over LocalCopyPath, which both parsers then read.
                If CopySRC_XML(sMessage) Then 'Copy File From Source to Local Dir


                    ' STEP 2.1: GET BODY TEXT OF NEW FILE
                    Dim sNewXMLBody As String = ReadLocalXMLFileBody(LocalCopyPath)

                    ' STEP 2.2: COMPARE BODY TEXT
                    If String.IsNullOrWhiteSpace(sNewXMLBody) = False Then

                        ' String.Compare here is case-sensitive and culture-aware; identical text
                        ' reports NoChange without re-parsing, which keeps the light green and
                        ' raises no event.
                        If String.Compare(sNewXMLBody, _LastXMLBody) = 0 Then
                            e.Result = New WorkerResult(LastError.NoChange, sMessage)

                            Exit Sub

                        Else
                            ' Stored before parsing; a failed parse clears it again so the same
                            ' body is retried on the next poll.
                            _LastXMLBody = sNewXMLBody
                        End If
                    End If 'REMaining code here will only be run if the xml filebody is different


                    '################################################################
                    '##################  IF JSON - DIFFERENT OBJECT #################

                    If xpDS.DataSRC_TypeJSON = True Then

                        ' JSON sources skip the roster rebuild, so the player selectors keep
                        ' whatever names they had.
                        If ParseJSON() = True Then

                            ' Raise new event
                            e.Result = New WorkerResult(LastError.NoError, sMessage)

                            ' Change File Read Time
                            _LastReadWriteDate = SRCModDate

                        Else
                            _LastXMLBody = String.Empty
                            _LastReadWriteDate = Nothing
                            e.Result = New WorkerResult(LastError.ParseError, sMessage)

                            Exit Sub
                        End If
                    Else 'IS NOT JSON
                        '##################################################################
                        '##################  DO ORIGINAL XML PARSING ######################

                        'STEP 2.3 - CONVERT FILE TO XMLDocument IF POSSIBLE
                        Dim sLastMsg As String = String.Empty

                        ' On success the timestamp is recorded so that an unchanged source is
                        ' skipped on later polls.
                        If ParseXML(sLastMsg) = True Then

                            ' Raise new event
                            e.Result = New WorkerResult(LastError.NoError, sMessage)

                            ' Change File Read Time
                            _LastReadWriteDate = SRCModDate

                            ' Rosters are rebuilt after the values, from the same local copy, home
                            ' first and then guest.
                            BuildRoster_XML(True)
                            BuildRoster_XML(False)
                        Else
                            _LastXMLBody = String.Empty
                            _LastReadWriteDate = Nothing
                            e.Result = New WorkerResult(LastError.ParseError, sLastMsg)

                            Exit Sub
                        End If

                    End If
                Else

                    'ReportProgress and send through Result
                    _LastReadWriteDate = Nothing
                    ' A failed copy clears both the stored body and the timestamp, so the next
                    ' poll copies again.
                    _LastXMLBody = String.Empty
                    e.Result = New WorkerResult(LastError.CopyError, sMessage)

                    Exit Sub
                End If
            Else
                ' An unchanged timestamp means no copy, and the result is reported as NoChange.
                e.Result = New WorkerResult(LastError.NoChange, sMessage)
                Exit Sub
            End If ' End Copy Check
        Else
            'ReportProgress and send through Result
            _LastXMLBody = String.Empty
            ' A source without a timestamp is reported as a copy error and clears the state so
            ' that the next poll tries from scratch.
            _LastReadWriteDate = Nothing
            e.Result = New WorkerResult(LastError.CopyError, sMessage)
            Exit Sub
        End If
    End Sub
#End Region

#Region " Worker Results "
    ''' <summary>
    ''' Full text of the last local copy that was accepted for parsing; DoWork compares each new
    ''' download against it.
    ''' </summary>
    Private _LastXMLBody As String = String.Empty
    ''' <summary>
    ''' Outcome codes passed from DoWork to the completion handlers; NoChange and NoError both count
    ''' as healthy, while the error codes turn the light red in the poll handler.
    ''' </summary>
    Public Enum LastError
        NotSet
        DeserializeError
        CopyError
        ParseError
        NoError
        NoChange
    End Enum
    ''' <summary>
    ''' Carried through e.Result from DoWork to the completion handlers, with the details defaulting
    ''' to an empty string.
    ''' </summary>
    Public Class WorkerResult
        Property ResultError() As LastError
        Property ResultDetails() As String

        Sub New(ByVal ErrorResult As LastError, Optional ErrorDetails As String = "")
            Me.ResultError = ErrorResult
            Me.ResultDetails = ErrorDetails
        End Sub
    End Class
#End Region

#End Region

#Region " Blank Thread Safe Code "
    Public Delegate Sub Data_Ready_Delegate()
    Public Delegate Sub SetLabelText_Delegate(Label As Label, text As String)
    ''' <summary>
    ''' Sets a label's text from any thread by posting the call through the control's BeginInvoke,
    ''' which re-enters this method on the UI thread. The call is queued, not awaited. BeginInvoke
    ''' failures, such as a control without a handle or one that is already disposed, are swallowed,
    ''' so status updates are dropped silently.
    ''' </summary>
    Private Sub SetLabelText_ThreadSafe(Label As Label, text As String)

        If Label Is Nothing Then Exit Sub
        If Label.InvokeRequired Then
            Dim d As New SetLabelText_Delegate(AddressOf SetLabelText_ThreadSafe)
            Try
                Me.BeginInvoke(d, New Object() {Label, text})
            Catch ex As Exception
            End Try
        Else
            Label.Text = text
        End If
    End Sub
    ''' <summary>
    ''' SetLED chooses colours by name, so the numeric values only matter where states are compared
    ''' for equality.
    ''' </summary>
    Public Enum LEDState
        _NotSet = 0
        _Success = 1
        _Waiting = 3
        _Error = 2
    End Enum
    ''' <summary>
    ''' Posts a repaint only when the state differs from the last painted one; failures to post are
    ''' swallowed, leaving the light as it was.
    ''' </summary>
    Private Sub UpdateLEDStatus(NewState As LEDState)
        Try
            If NewState = _CurrentLEDState Then Exit Sub

            Dim d As New SetLED_Delegate(AddressOf SetLED)
            Try
                Me.BeginInvoke(d, New Object() {NewState})
            Catch ex As Exception
                If ex IsNot Nothing Then
                    Dim sNothing As String = ex.Message
                End If
            End Try
        Catch ex As Exception
        End Try
    End Sub

    Public Delegate Sub HideLabel_Delegate(Label As Label, state As Boolean)
    ''' <summary>
    ''' Sets Visible from any thread through BeginInvoke, in the same way as
    ''' SetLabelText_ThreadSafe.
    ''' </summary>
    Private Sub HideLabel_ThreadSafe(Label As Label, state As Boolean)

        If Label Is Nothing Then Exit Sub
        If Label.InvokeRequired Then
            Dim d As New HideLabel_Delegate(AddressOf HideLabel_ThreadSafe)
            Try
                Me.BeginInvoke(d, New Object() {Label, state})
            Catch ex As Exception
            End Try
        Else
            Label.Visible = state
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Copies the values into a string array under the lock, so callers on other threads get a
    ''' stable snapshot; the override dialog calls it through its ValuesProvider to refresh its
    ''' view.
    ''' </summary>
    Public Function SnapshotDataFieldValues() As String()
        SyncLock _dataLock
            If StatCrew_Data_Field_Values Is Nothing Then
                Return New String() {}
            Else
                Return DirectCast(StatCrew_Data_Field_Values.ToArray(GetType(String)), String())
            End If
        End SyncLock
    End Function

    ''' <summary>
    ''' Copies descriptions and values inside one lock, so the two arrays reflect the same moment.
    ''' </summary>
    Public Sub SnapshotDataFields(ByRef Descriptions() As String, ByRef Values() As String)
        SyncLock _dataLock
            If StatCrew_Data_Field_Desc Is Nothing Then
                Descriptions = New String() {}
            Else
                Descriptions = DirectCast(StatCrew_Data_Field_Desc.ToArray(GetType(String)), String())
            End If
            If StatCrew_Data_Field_Values Is Nothing Then
                Values = New String() {}
            Else
                Values = DirectCast(StatCrew_Data_Field_Values.ToArray(GetType(String)), String())
            End If
        End SyncLock
    End Sub


    ''' <summary>
    ''' Opens the manual override dialog only when the definition has produced at least one
    ''' description, passing the current snapshot and a callback for fresh values.
    ''' </summary>
    Private Sub pbx_ManualOveride_Click(sender As Object, e As EventArgs) Handles pbx_ManualOveride.Click
        Dim sDesc() As String = Nothing
        Dim sData() As String = Nothing
        SnapshotDataFields(sDesc, sData)
        If sDesc IsNot Nothing AndAlso sDesc.Length > 0 Then
            Dim dlg As New diaExternalDataOverride() With {.Data_Field_Desc = sDesc, .Data_Fields = sData, .Manual_Data_Fields = Nothing, .ValuesProvider = New Func(Of String())(AddressOf SnapshotDataFieldValues)}
            dlg.ShowDialog(Me)
            dlg.Close()
            dlg.Dispose()
        End If


    End Sub
End Class
