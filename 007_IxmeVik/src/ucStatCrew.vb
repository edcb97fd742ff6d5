' Polls a stats feed on a timer, copies it from a mapped path, FTP or HTTP to a local file, and
' fills the public value list using paths from a definition loaded from a .def file. StartTimer or
' ForceReload must load that definition first, since it sizes the value list. Each load-timer tick
' runs a background worker that compares source dates, copies, parses and rebuilds rosters; its
' completion handler sets the LEDs and raises ReadyForReading. Column results are held apart and
' written into the value list a block of rows at a time by a second timer. Choosing a player fills
' placeholder paths, finds a headshot image and re-parses.
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.IO
Imports System.Net
Public Class ucStatCrew

#Region "Constructors"
    ''' <summary>
    ''' Creates the temporary folder under the user's local application data before any poll runs,
    ''' because LocalCopyPath points into it and the copy methods write there without creating
    ''' folders themselves.
    ''' </summary>
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        Dim myTmpDir As String
        myTmpDir = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\tmpStatCrew"
        If (Not System.IO.Directory.Exists(myTmpDir)) Then
            System.IO.Directory.CreateDirectory(myTmpDir)
        End If
        ' Add any initialization after the InitializeComponent() call.
    End Sub
#End Region

#Region "Members"
    Private _FullSizeInUI As Boolean = True
    ' use this rather than 3 arraylists 
    Private xpDS As New clsXPathDataSRC
    ''' <summary>
    ''' Two parallel lists indexed by definition variable: index N holds the N-th variable's
    ''' description and its current text. DeserializeDefinitionClass refills both in definition
    ''' order, ParseXML and ParseJSON overwrite values by the same index, and ApplyResultsBlockMove
    ''' writes column results into their slots.
    ''' </summary>
    Public StatCrew_Data_Field_Desc As New ArrayList
    Public StatCrew_Data_Field_Values As New ArrayList
    ''' <summary>
    ''' Status LEDs created in code and placed over pic_File and pic_Read on load; gray at start,
    ''' dark gray after ClearAll, and green or red according to the last poll result.
    ''' </summary>
    Private LED_File As New Bulb.LedBulb
    Private LED_Read As New Bulb.LedBulb
    ''' <summary>
    ''' Distinct player names read from the local copy by BuildRoster, used as the choices in the
    ''' selection and headshot dialogs. Both lists are created here and afterwards only cleared and
    ''' refilled.
    ''' </summary>
    Private GuestRoster As New List(Of String)
    Private HomeRoster As New List(Of String)
    ''' <summary>
    ''' Headshot rosters mapping player names to image paths, loaded from .hds files under the media
    ''' folder and replaced when an editor dialog is accepted; SearchRosterForThisName reads them
    ''' first when a player is chosen.
    ''' </summary>
    Private clsHomeHeads As New clsStatCrewRoster
    Private clsVisitorHeads As New clsStatCrewRoster
#End Region

#Region "Proeprties"
    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Description("Gets or sets if control is fullsize or mini")> _
    Public Property ShowAsFullSize() As Boolean
        Get
            Return _FullSizeInUI
        End Get
        Set(ByVal value As Boolean)
            _FullSizeInUI = value
            Refresh()
        End Set
    End Property
    ''' <summary>
    ''' Label visibility is reapplied on every paint rather than in the setter, so ShowAsFullSize
    ''' takes effect through the Refresh its setter calls.
    ''' </summary>
    Private Sub ucStatCrew_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        lblDefineHomePlayer.Visible = _FullSizeInUI
        lblDefineGuestPlayer.Visible = _FullSizeInUI
        lblSetGstPlayerDesc.Visible = _FullSizeInUI
    End Sub
#End Region

#Region "Events"
    ''' <summary>
    ''' Raised on the UI thread through BeginInvoke after a poll or a local re-read ends with
    ''' LastError.NoError; by then the value list holds the new values.
    ''' </summary>
    Public Event ReadyForReading()

#End Region

#Region "XML Properties"
    Private myRefreshTime As Integer = 5
    ''' <summary>
    ''' Seconds between polls. tmrLoadXML_Tick multiplies it by 1000 after each tick, so the default
    ''' 5 gives 5000 ms; the first tick after StartTimer uses whatever interval the timer already
    ''' had.
    ''' </summary>
    Property RefreshTime As Integer
        Get
            Return myRefreshTime
        End Get
        Set(value As Integer)
            myRefreshTime = value
        End Set
    End Property

    Private myXPathDef As String = ""
    Property XPathDefinitionFile As String
        Get
            Return myXPathDef
        End Get
        Set(value As String)
            myXPathDef = value
        End Set
    End Property

    ''' <summary>
    ''' Chooses which date and copy method the worker uses. NotSelected makes GetSRCXmlDate and
    ''' CopySRC_XML return False, which the worker reports as a copy error.
    ''' </summary>
    Public _srctype As XMLSrcType = XMLSrcType.NotSelected
    Private myXMLSrc As String = ""
    Property XMLSrcPath As String
        Get
            Return myXMLSrc
        End Get
        Set(value As String)
            myXMLSrc = value
        End Set
    End Property

    ''' <summary>
    ''' FTP credentials. With _UseFTP set, StartTimer and ForceReload start polling only when both
    ''' are non-empty, and the FTP date and copy methods return False when either is empty.
    ''' </summary>
    Public _UseFTP As Boolean = False
    Public _FTPUsername As String = ""
    Public _FTPPassword As String = ""

    ''' <summary>
    ''' Ends with a backslash so LocalCopyPath is this folder followed directly by LocalCopyName,
    ''' local.xml by default. The worker writes the copy here and both parsers and BuildRoster read
    ''' it back.
    ''' </summary>
    Private myXMLLCP As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\tmpStatCrew\"
    ReadOnly Property LocalCopyPath As String
        Get
            Return myXMLLCP & LocalCopyName
        End Get
    End Property

    Private myXMLLCN As String = "local.xml"
    Property LocalCopyName As String
        Get
            Return myXMLLCN
        End Get
        Set(value As String)
            myXMLLCN = value
        End Set
    End Property
#End Region

#Region "Block Move Results Properties"
    ''' <summary>
    ''' Column results, at most one entry per variable number, filled by ParseXML through
    ''' AddResultColumn and read by ApplyResultsBlockMove on each block tick. Set back to Nothing
    ''' whenever a definition is loaded.
    ''' </summary>
    Private myResultColumns() As clsResultColumn
    Private ReadOnly myResultColumnsLock As New Object

    ''' <summary>
    ''' Only these names are compared. ParseXML sets _Enabled when a column variable has table
    ''' defaults and _Disabled otherwise; _NotSet holds until the first XML parse that completes its
    ''' loop.
    ''' </summary>
    Public Enum BlockTimerState
        _NotSet = 0
        _Enabled = 1
        _Disabled = 3
    End Enum

    ''' <summary>
    ''' Keeps one column per variable number. A repeat replaces that column's list; otherwise the
    ''' array grows by one. The whole call holds myResultColumnsLock.
    ''' </summary>
    Private Sub AddResultColumn(ByVal iVBL As Integer, ByVal lst As List(Of String))
        SyncLock myResultColumnsLock
            If myResultColumns Is Nothing Then
                ReDim myResultColumns(0)
                myResultColumns(0) = New clsResultColumn
                myResultColumns(0).VariableNumber = iVBL
                myResultColumns(0).ItemList = lst
            Else
                Dim _k As Integer = 0
                Dim _preexisting As Boolean = False
                Dim _FPos As Integer = 0

                For _k = 0 To myResultColumns.Length - 1
                    If myResultColumns(_k).VariableNumber = iVBL Then
                        _preexisting = True
                        _FPos = _k
                        Exit For
                    End If
                Next
                If _preexisting Then
                    myResultColumns(_FPos).ItemList = lst
                    Exit Sub
                End If

                ' ReDim to the current length adds one slot, since the bound is an upper index:
                ' length 2 becomes indexes 0 to 2, and the new column goes in index 2.
                ReDim Preserve myResultColumns(myResultColumns.Length)
                myResultColumns(myResultColumns.Length - 1) = New clsResultColumn
                myResultColumns(myResultColumns.Length - 1).VariableNumber = iVBL
                myResultColumns(myResultColumns.Length - 1).ItemList = lst
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Block paging state shared by every column result: rows per block and seconds per block come
    ''' from the definition's table defaults, the 1-based pointer marks the next row to show, and
    ''' the last list count lets a changed list restart at row 1.
    ''' </summary>
    Private iBlockSize_Blocks As Integer = 0
    Private iHoldTimeSec_Blocks As Integer = 0
    Public iLastPointer_Blocks As Integer = 1
    Private iLastListCount_Blocks As Integer = 0
    Public bBlockTimerState As BlockTimerState = BlockTimerState._NotSet

    Private Sub tmrBlockMove_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrBlockMove.Tick
        ' The timer is off while the tick runs, and is turned back on before the handler returns.
        ' While the state is _Disabled, the state is checked again every 11 seconds.
        tmrBlockMove.Enabled = False

        If Not bBlockTimerState = BlockTimerState._NotSet Then
            If bBlockTimerState = BlockTimerState._Disabled Then
                tmrBlockMove.Interval = 11000
                tmrBlockMove.Enabled = True
            ElseIf bBlockTimerState = BlockTimerState._Enabled Then
                ' Hold times from 1 to 30 seconds are used as given, e.g. 8 gives 8000 ms; 0,
                ' negatives or anything over 30 fall back to 5500 ms. The interval is set before
                ' the block is applied so the next page follows one hold time later.
                If iHoldTimeSec_Blocks <= 30 And iHoldTimeSec_Blocks > 0 Then 'validate
                    tmrBlockMove.Interval = iHoldTimeSec_Blocks * 1000
                Else
                    tmrBlockMove.Interval = 5500
                End If
                ApplyResultsBlockMove()
                tmrBlockMove.Enabled = True
            End If
        Else
            tmrBlockMove.Interval = 11000
            tmrBlockMove.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Same 1 to 30 second check as the tick handler, but the fallback here is 5000 ms where the
    ''' tick uses 5500 ms.
    ''' </summary>
    Sub UpdateBlockIntervalValues()
        If iHoldTimeSec_Blocks <= 30 And iHoldTimeSec_Blocks > 0 Then 'validate
            tmrBlockMove.Interval = iHoldTimeSec_Blocks * 1000
        Else
            tmrBlockMove.Interval = 5000
        End If
    End Sub

    ''' <summary>
    ''' Writes each column result into its slot of the value list as one CRLF-joined string. Lists
    ''' longer than the block size are paged, showing iBlockSize_Blocks rows from the shared
    ''' pointer; shorter lists are shown whole. Runs on the block timer and has no effect until
    ''' ParseXML has stored columns.
    ''' </summary>
    Sub ApplyResultsBlockMove()
        If myResultColumns Is Nothing Then Exit Sub
        If myResultColumns.Length = 0 Then Exit Sub

        Dim _i As Integer = 0
        Dim _RC As New clsResultColumn

        For Each _RC In myResultColumns
            If Not _RC Is Nothing AndAlso (_RC.ItemList IsNot Nothing And _RC.VariableNumber >= 0) Then
                If _RC.ItemList.Count > 0 Then
                    Dim _s As String = ""
                    'Block Move initiates (colum results here own only 1 row)
                    If _RC.ItemList.Count > iBlockSize_Blocks Then
                        ' A list length different from the last paged pass means the rows changed,
                        ' so paging restarts at row 1.
                        If Not iLastListCount_Blocks = _RC.ItemList.Count Then iLastPointer_Blocks = 1

                        Dim _tv As String = ""

                        _s = ""
                        ' The pointer is 1-based, so row _i is ItemList(_i - 1). Past the end of
                        ' the list each missing row adds an empty line, keeping the block at a
                        ' fixed number of lines.
                        For _i = iLastPointer_Blocks To iLastPointer_Blocks + iBlockSize_Blocks - 1
                            If _RC.ItemList.Count >= _i Then
                                If String.IsNullOrEmpty(_s) Then
                                    _s = _RC.ItemList(_i - 1)
                                Else
                                    _s &= vbCrLf & _RC.ItemList(_i - 1)
                                End If
                            Else
                                If String.IsNullOrEmpty(_s) Then
                                    _s = ""
                                Else
                                    _s &= vbCrLf
                                End If
                                StatCrew_Data_Field_Values(_RC.VariableNumber) = _s
                            End If
                        Next
                        iLastListCount_Blocks = _RC.ItemList.Count

                        StatCrew_Data_Field_Values(_RC.VariableNumber) = _s
                        'table columns with dynamic rows
                    Else
                        ' Lists no longer than a block are shown in full, skipping Nothing
                        ' entries: {"A", "B"} with block size 3 gives "A" CRLF "B".
                        Dim _val As String = ""
                        _s = ""
                        For Each _val In _RC.ItemList
                            If Not _val Is Nothing Then
                                If String.IsNullOrEmpty(_s) Then
                                    _s = _val
                                Else
                                    _s &= vbCrLf & _val
                                End If
                            End If
                        Next

                        StatCrew_Data_Field_Values(_RC.VariableNumber) = _s
                    End If
                Else
                    ' An empty list, as ParseXML stores when the path matched nothing, clears the
                    ' field's text.
                    StatCrew_Data_Field_Values(_RC.VariableNumber) = ""
                End If
            End If
        Next
        'Array cleared, reset pointer for next run
        If Not _RC Is Nothing AndAlso _RC.ItemList IsNot Nothing Then
            ' The last column iterated, and the loop counter left one past the block's end, decide
            ' the next pointer. With block size 3 and 7 rows: pointer 1 shows rows 1 to 3, _i ends
            ' at 4, 7 >= 4, pointer becomes 4; then rows 4 to 6, pointer 7; then row 7 plus two
            ' empty lines, _i ends at 10, 7 < 10, pointer returns to 1.
            If _RC.ItemList.Count >= _i Then
                iLastPointer_Blocks = iLastPointer_Blocks + iBlockSize_Blocks
            Else
                iLastPointer_Blocks = 1
            End If
        End If

    End Sub

#End Region

#Region "Background Worker Functions/Members"
    ''' <summary>
    ''' Worker body for a re-read after a home player is chosen: parses the existing local copy
    ''' again so the new name reaches the placeholder paths, with no date check, copy or roster
    ''' rebuild. A failed parse clears the last date so the next poll copies again.
    ''' </summary>
    Private Sub bgWorker_ParseLocalAgain(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        SetLabelText_ThreadSafe(lblStatus, "ReReading Local XML")

        If ParseXML() Then
            e.Result = LastError.NoError
        Else
            _LastReadWriteDate = Nothing
            e.Result = LastError.ParseError
        End If
    End Sub

    ''' <summary>
    ''' Worker body for a poll. Only a source date differing from the last successfully parsed one
    ''' leads to a copy and parse; an equal date leaves e.Result unset, which the completion handler
    ''' reads as NotSet, changing no LED and raising no event. The date is recorded only after a
    ''' successful parse and cleared on any failure so the next poll retries.
    ''' </summary>
    Private Sub bgWorker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        SetLabelText_ThreadSafe(lblStatus, "Background Process Started.")

        Dim _SRCModDate As Date
        Dim _NewFileRead As Boolean = GetSRCXmlDate(_SRCModDate)

        ' Nothing here means no date was obtained: no source type, a missing mapped file, or an
        ' FTP lookup that did not return a date.
        If _SRCModDate = Nothing Then
            _LastReadWriteDate = Nothing
            e.Result = LastError.CopyError
        Else
            If _NewFileRead Then
                If CopySRC_XML() Then
                    ' The definition flags the source as JSON or XML. Rosters are rebuilt only on
                    ' the XML path and only after a successful parse, since BuildRoster reads the
                    ' local copy with XPath.
                    If xpDS.DataSRC_TypeJSON Then
                        If ParseJSON() Then 'if successfully parsed
                            e.Result = LastError.NoError
                            _LastReadWriteDate = _SRCModDate
                        Else
                            _LastReadWriteDate = Nothing
                            e.Result = LastError.ParseError
                        End If
                    Else
                        If ParseXML() Then 'if successfully parsed
                            e.Result = LastError.NoError
                            _LastReadWriteDate = _SRCModDate
                            BuildRoster(True)
                            BuildRoster(False)
                        Else
                            _LastReadWriteDate = Nothing
                            e.Result = LastError.ParseError
                        End If
                    End If
                Else
                    _LastReadWriteDate = Nothing
                    e.Result = LastError.CopyError
                End If
            End If
        End If
    End Sub

    Public Delegate Sub SetLabelText_Delegate(ByVal Label As Label, ByVal text As String)
    ''' <summary>
    ''' Marshals label updates from worker threads. BeginInvoke queues the call on the control's
    ''' thread and returns without waiting, so text set from DoWork appears once the UI thread
    ''' processes its queue.
    ''' </summary>
    Private Sub SetLabelText_ThreadSafe(ByVal Label As Label, ByVal text As String)
        ' InvokeRequired compares the thread ID of the calling thread to the thread ID of the creating thread. If these threads are different, it returns true. 
        If Label.InvokeRequired Then
            Dim d As New SetLabelText_Delegate(AddressOf SetLabelText_ThreadSafe)
            Me.BeginInvoke(d, New Object() {Label, text})
        Else
            Label.Text = text
        End If
    End Sub

    Public Delegate Sub HideLabel_Delegate(ByVal Label As Label, ByVal state As Boolean)
    Private Sub HideLabel_ThreadSafe(ByVal Label As Label, ByVal state As Boolean)
        ' InvokeRequired compares the thread ID of the calling thread to the thread ID of the creating thread. If these threads are different, it returns true. 
        If Label.InvokeRequired Then
            Dim d As New HideLabel_Delegate(AddressOf HideLabel_ThreadSafe)
            Me.BeginInvoke(d, New Object() {Label, state})
        Else
            Label.Visible = state
        End If
    End Sub


#End Region

#Region "New Dialog Windows"
    ''' <summary>
    ''' Loads both headshot rosters from hometeamheads.hds and visitorteamheads.hds in the headshots
    ''' folder of MediaDir, adding a separator only when MediaDir lacks a trailing one. A missing
    ''' file leaves that roster as it was; a file that fails to deserialize is logged and also
    ''' leaves it unchanged, since the field is assigned only after Deserialize returns.
    ''' </summary>
    Private Function DeserializeHeadshotRoster() As Boolean
        Dim myHomeHeadshotFile As String = ""
        Dim myVisitorHeadshotFile As String = ""
        If MediaDir.EndsWith("\") Then
            myHomeHeadshotFile = MediaDir & "headshots\hometeamheads.hds"
            myVisitorHeadshotFile = MediaDir & "headshots\visitorteamheads.hds"
        Else
            myHomeHeadshotFile = MediaDir & "\headshots\hometeamheads.hds"
            myVisitorHeadshotFile = MediaDir & "\headshots\visitorteamheads.hds"
        End If

        If IO.File.Exists(myHomeHeadshotFile) Then
            Try
                Dim _deserializer1 As New XmlSerializer(clsHomeHeads.GetType)
                Dim _tr1 As New StreamReader(myHomeHeadshotFile)
                Try
                    clsHomeHeads = _deserializer1.Deserialize(_tr1)
                Finally
                    _tr1.Close()
                End Try
                _tr1.Dispose()

            Catch ex As Exception
                LOG.AddMSG("Failed to deserialize Home headshots XML", True)
            End Try
        End If

        If IO.File.Exists(myVisitorHeadshotFile) Then
            Try
                Dim _deserializer2 As New XmlSerializer(clsVisitorHeads.GetType)
                Dim _tr2 As New StreamReader(myVisitorHeadshotFile)
                Try
                    clsVisitorHeads = _deserializer2.Deserialize(_tr2)
                Finally
                    _tr2.Close()
                End Try
                _tr2.Dispose()
            Catch ex As Exception
                LOG.AddMSG("Failed to deserialize Visitor headshots XML", True)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Opens the headshot editor on the home headshot roster and the names BuildRoster read; OK or
    ''' Yes replaces clsHomeHeads with the edited roster and writes it to hometeamheads.hds through
    ''' SaveRosterFile. Any other result discards the edits.
    ''' </summary>
    Sub EditHomeHeadshots()

        If HomeRoster Is Nothing Then Exit Sub 'something went wrong
        If Me Is Nothing Or Me.IsDisposed Then Exit Sub

        Using _frm As New diaHeadshotEditor
            _frm.Initialize_LoadHeads(clsHomeHeads, True, HomeRoster)

            Dim _result As DialogResult = _frm.ShowDialog(Me)

            If _result = Windows.Forms.DialogResult.OK _
              Or _result = Windows.Forms.DialogResult.Yes Then

                SyncLock clsHomeHeads
                    clsHomeHeads = _frm.CurrentRoster
                    Call SaveRosterFile(True)
                End SyncLock
            End If
            _frm.Close()
            _frm.Dispose()
        End Using
    End Sub

    ''' <summary>
    ''' Visitor counterpart of EditHomeHeadshots, using GuestRoster and writing
    ''' visitorteamheads.hds.
    ''' </summary>
    Sub EditVisitorHeadshots()
        If Me Is Nothing Or Me.IsDisposed Then Exit Sub

        Using _frm As New diaHeadshotEditor
            _frm.Initialize_LoadHeads(clsVisitorHeads, False, GuestRoster)

            Dim _result As DialogResult = _frm.ShowDialog(Me)

            If _result = Windows.Forms.DialogResult.OK _
              Or _result = Windows.Forms.DialogResult.Yes Then
                SyncLock clsVisitorHeads
                    clsVisitorHeads = _frm.CurrentRoster
                    Call SaveRosterFile(False)
                End SyncLock
            End If
            _frm.Close()
            _frm.Dispose()
        End Using

    End Sub
#End Region

#Region "Deserialization Functions"
    Private Function LoadDLLLibrary() As Boolean
    End Function

    ''' <summary>
    ''' Loads the definition from XPathDefinitionFile with XmlSerializer, replacing xpDS, then
    ''' rebuilds the state that depends on it: descriptions and values are cleared and refilled with
    ''' one description and one default value per variable, and stored column results are dropped.
    ''' Returns False for an empty or missing path or any exception; a file that fails to
    ''' deserialize leaves the earlier definition in xpDS.
    ''' </summary>
    Private Function DeserializeDefinitionClass() As Boolean
        'If File is not .def format then exit here
        If Not myXPathDef = "" And IO.File.Exists(myXPathDef) Then
            'File might be .def format
        Else
            'File is not .DEF
            Return False
        End If

        Try
            Dim _deserializer As New XmlSerializer(xpDS.GetType)
            Dim _tr As New StreamReader(myXPathDef)
            Try
                xpDS = _deserializer.Deserialize(_tr)
            Finally
                _tr.Close()
            End Try
            _tr.Dispose()
            'DEFINITION LOADED CORRECTLY
            '==========================================
            If StatCrew_Data_Field_Desc IsNot Nothing Then
                If StatCrew_Data_Field_Desc.Count > 0 Then
                    StatCrew_Data_Field_Desc.Clear()
                End If
            End If

            If StatCrew_Data_Field_Values IsNot Nothing Then
                If StatCrew_Data_Field_Values.Count > 0 Then
                    StatCrew_Data_Field_Values.Clear()
                End If
            End If

            ' Stored columns carry indexes into the old definition's variables, so they are
            ' dropped along with it.
            SyncLock myResultColumnsLock
                myResultColumns = Nothing
            End SyncLock

            Dim iCtr As Integer = 0
            Dim xpVBL As clsXPathDataSRC.clsXPathVBL

            If Not xpDS Is Nothing Then
                SetLabelText_ThreadSafe(lblStatCrew, xpDS.DataSRCDescription)

                ' Appending in definition order makes list index N match variable N, which
                ' ParseXML and ParseJSON rely on when they overwrite values by counter.
                For Each xpVBL In xpDS.XPathVBL
                    SyncLock StatCrew_Data_Field_Desc
                        StatCrew_Data_Field_Desc.Add(xpVBL.VBLDesc)
                    End SyncLock

                    SyncLock StatCrew_Data_Field_Values
                        StatCrew_Data_Field_Values.Add(xpVBL.VBLDefaultValue)
                    End SyncLock
                    iCtr += 1
                Next
                xpVBL = Nothing
                iCtr = 0
            End If

            _tr.Close()
            _deserializer = Nothing
            _tr.Dispose()
            _tr = Nothing

            If Not xpDS Is Nothing Then
                Return True
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

#Region "Source Date (Get Collection methods)"

    ''' <summary>
    ''' Source kinds for polling: FTPServer needs credentials and an ftp URI, URL is fetched with an
    ''' HTTP GET, and MappedDrive is any file path that File.Copy can read.
    ''' </summary>
    Public Enum XMLSrcType
        NotSelected = 0
        MappedDrive = 1
        FTPServer = 2
        URL = 3
    End Enum

    ''' <summary>
    ''' Worker result codes. A worker that sets no result, as when the source date is unchanged,
    ''' yields Nothing, which converts to NotSet (0) and matches no case in the completion handler.
    ''' </summary>
    Public Enum LastError
        NotSet = 0
        DeserializeError = 1
        CopyError = 2
        ParseError = 3
        NoError = 4
    End Enum

    ''' <summary>
    ''' Set before either worker starts and cleared in its completion handler; while set, load-timer
    ''' ticks do nothing, so one poll or re-read runs at a time. Each worker is disposed and set to
    ''' Nothing on completion and recreated by the next start.
    ''' </summary>
    Private bBGWorkerRunning As Boolean = False
    Private bgWorker As System.ComponentModel.BackgroundWorker
    Private bgWrkerLocalRead As System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' Modification stamp of the source file last copied and parsed successfully. Clearing it to
    ''' Nothing makes the next poll treat the source as changed.
    ''' </summary>
    Private _LastReadWriteDate As Date
    ''' <summary>
    ''' Fills SRCMod with the source's modification time and returns True only when it differs from
    ''' _LastReadWriteDate. FTP and mapped sources are compared; a failed FTP lookup falls out of
    ''' the Select and returns False.
    ''' </summary>
    Private Function GetSRCXmlDate(ByRef SRCMod As Date) As Boolean
        If _srctype = XMLSrcType.NotSelected Then Exit Function
        Select Case _srctype
            Case XMLSrcType.FTPServer
                If GetModDateFTP(SRCMod) Then
                    If Not _LastReadWriteDate = SRCMod Then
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
                    If Not _LastReadWriteDate = SRCMod Then
                        SetLabelText_ThreadSafe(lblStatus, "HDD: Last<>SRC File Date " & SRCMod)
                        Return True
                    Else
                        SetLabelText_ThreadSafe(lblStatus, "HDD: Last=SRC File Date " & SRCMod)
                        Return False
                    End If
                Else
                    SetLabelText_ThreadSafe(lblStatus, "Mapped Get Mod ERROR")
                    SRCMod = Nothing
                    Return False
                End If
            ' HTTP sources report the current time, so each poll differs from the last and the
            ' file is fetched every time.
            Case XMLSrcType.URL
                'HTTP copy of xml file
                SRCMod = Now()
                Return True
        End Select
    End Function

    ''' <summary>
    ''' Asks the server for the file's modification time with the FTP MDTM command and reads it from
    ''' LastModified. Needs a non-empty source, user name and password and an ftp scheme; otherwise,
    ''' or on an exception, returns False.
    ''' </summary>
    Private Function GetModDateFTP(ByRef SRCModDate As Date) As Boolean
        If myXMLSrc = "" Or _FTPPassword = "" Or _FTPUsername = "" Then Exit Function

        Try
            Dim uri As New Uri(myXMLSrc)
            If Not uri.Scheme = Uri.UriSchemeFtp Then
                Return False
            End If

            ' Get the object used to communicate with the server.
            Dim request As FtpWebRequest = DirectCast(FtpWebRequest.Create(uri), FtpWebRequest)
            request.Credentials = New NetworkCredential(_FTPUsername, _FTPPassword)
            request.KeepAlive = False
            request.UseBinary = True ' maintain file integrenty, text files have diffrent EOL marker on each OS
            request.Method = "MDTM"

            Dim response As FtpWebResponse = Nothing
            Try
                response = DirectCast(request.GetResponse(), FtpWebResponse)

                Dim _dt As Date = response.LastModified
                SRCModDate = _dt
                response = Nothing
                request = Nothing
                _dt = Nothing
                uri = Nothing
                Return True

            Catch ex As Exception
                SRCModDate = Nothing
                response.Close()
                response = Nothing
                request = Nothing
                uri = Nothing
                Return False
            Finally
                If response IsNot Nothing Then
                    response.Close()
                    response = Nothing
                End If
            End Try

        Catch ex As Exception
            SRCModDate = Nothing
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Reads the file's last write time. An empty or missing path clears the date and returns
    ''' False, which the worker reports as a copy error.
    ''' </summary>
    Private Function GetModDateMapped(ByRef SRCModDate As Date) As Boolean
        If myXMLSrc = "" Or Not IO.File.Exists(myXMLSrc) Then
            SRCModDate = Nothing
            Return False
        End If

        Try
            Dim _finfo As IO.FileInfo = New IO.FileInfo(myXMLSrc)
            If Not _finfo Is Nothing Then
                SRCModDate = _finfo.LastWriteTime
                Return True
            End If
            _finfo = Nothing
        Catch ex As Exception
            Return False
        End Try

    End Function
#End Region

#Region "Parser (XPath Implementation)"

#Region "Copy Methods"
    ''' <summary>
    ''' Dispatches the copy by source type and returns its result; NotSelected returns False.
    ''' </summary>
    Private Function CopySRC_XML() As Boolean
        If _srctype = XMLSrcType.NotSelected Then Exit Function
        Select Case _srctype
            Case XMLSrcType.FTPServer
                If CopyViaFTP() Then
                    Return True
                Else
                    Return False
                End If
            Case XMLSrcType.MappedDrive
                If CopyViaMapped() Then
                    Return True
                Else
                    Return False
                End If
            Case XMLSrcType.URL
                If CopyViaHTTP() Then
                    Return True
                Else
                    Return False
                End If
        End Select
    End Function

    ''' <summary>
    ''' Downloads the file over FTP in binary mode and writes it to LocalCopyPath, replacing any
    ''' earlier copy. Returns False when the source, user name, password or local path is empty,
    ''' when the URI is not ftp, or when creating the request, getting the response or writing
    ''' fails.
    ''' </summary>
    Private Function CopyViaFTP() As Boolean
        If myXMLSrc = "" Or _FTPPassword = "" Or _FTPUsername = "" Or LocalCopyPath = "" Then Exit Function

        Dim err As Boolean = False
        'Requires a uri with xml in the path/file URL
        Dim uri As New Uri(myXMLSrc)

        If Not uri.Scheme = Uri.UriSchemeFtp Then
            uri = Nothing
            Exit Function
        End If

        Dim srr As StreamReader
        Dim request As FtpWebRequest
        Dim responseStream As Stream
        Dim writer As StreamWriter

        Try
            SetLabelText_ThreadSafe(lblStatus, "FTP: Getting Request...")
            request = DirectCast(FtpWebRequest.Create(uri), FtpWebRequest)

        Catch ex As Exception
            SetLabelText_ThreadSafe(lblStatus, "FTP: ERROR Getting Request")
            uri = Nothing
            request = Nothing
            Return False
        End Try
        If err = True Then GoTo ErrOccured
        Try
            request.Credentials = New NetworkCredential(_FTPUsername, _FTPPassword)

        Catch ex As Exception
            If Not String.IsNullOrEmpty(ex.Message) Then
                Return False
            End If
        End Try
        If err = True Then GoTo ErrOccured
        request.KeepAlive = False ' Default -=False
        request.UseBinary = True ' maintain file integrenty, text files have diffrent EOL marker on each OS

        request.Method = System.Net.WebRequestMethods.Ftp.DownloadFile

        Dim response2 As System.Net.FtpWebResponse = Nothing
        Try
            response2 = DirectCast(request.GetResponse(), FtpWebResponse)
        Catch ex As Exception
            If Not String.IsNullOrEmpty(ex.Message) Then
                Return False
            End If
        End Try
        If err = True Then GoTo ErrOccured
        uri = Nothing
        request = Nothing

        responseStream = Nothing
        srr = Nothing
        writer = Nothing
        Try
            ' Get the stream containing content returned by the server.
            responseStream = response2.GetResponseStream()

            ' Open the stream using a StreamReader for easy access.
            srr = New StreamReader(responseStream, System.Text.Encoding.UTF8)
            ' Display the status.
            Console.WriteLine("Resource: {0}", response2.ResponseUri)

            If Not srr Is Nothing Then
                ' The reader decodes as UTF-8 and the whole body is read into memory, then written
                ' in one call; append is False so the file is overwritten.
                writer = New StreamWriter(LocalCopyPath, False)
                writer.Write(srr.ReadToEnd())
            End If

            SetLabelText_ThreadSafe(lblStatus, "FTP: File Downloaded.")

        Catch ex As Exception
            SetLabelText_ThreadSafe(lblStatus, "FTP: ERROR File Downloaded.")
            If Not srr Is Nothing Then
                srr.Close()
                srr.Dispose()
                srr = Nothing
            End If
            If Not response2 Is Nothing Then
                response2.Close()
                response2 = Nothing
            End If
            If Not writer Is Nothing Then
                writer.Close()
                writer.Dispose()
                writer = Nothing
            End If
            ' Close the response and response stream.

            If Not responseStream Is Nothing Then
                responseStream.Close()
                responseStream.Dispose()
                responseStream = Nothing
            End If

            Return False
        End Try


        If err = True Then GoTo ErrOccured
        ' Closing the writer flushes the text to disk, which the parse step reads right after this
        ' method returns.
        If Not srr Is Nothing Then
            srr.Close()
            srr.Dispose()
            srr = Nothing
        End If
        If Not response2 Is Nothing Then
            response2.Close()
            response2 = Nothing
        End If
        If Not writer Is Nothing Then
            writer.Close()
            writer.Dispose()
            writer = Nothing
        End If
        ' Close the response and response stream.

        If Not responseStream Is Nothing Then
            responseStream.Close()
            responseStream.Dispose()
            responseStream = Nothing
        End If
        Return True
ErrOccured:

    End Function


    ''' <summary>
    ''' Copies the source file over the local copy with File.Copy in overwrite mode. A missing
    ''' source or an exception returns False.
    ''' </summary>
    Private Function CopyViaMapped() As Boolean
        If myXMLSrc = "" Then Exit Function
        If Not IO.File.Exists(myXMLSrc) Then
            Return False
        End If
        If LocalCopyPath = "" Then
            Return False
        End If

        SetLabelText_ThreadSafe(lblStatus, "HDD: Getting File...")
        Try
            IO.File.Copy(myXMLSrc, LocalCopyPath, True)
            SetLabelText_ThreadSafe(lblStatus, "HDD: Done Getting File.")
            Return True
        Catch ex As Exception
            SetLabelText_ThreadSafe(lblStatus, "HDD: ERROR Getting File.")
            Dim _s As String = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Fetches the source with an HTTP GET, reads the body as text and writes it to LocalCopyPath.
    ''' A body of only whitespace returns True without touching the local file, so the parser reads
    ''' the previous copy; a written file of zero length returns False.
    ''' </summary>
    Private Function CopyViaHTTP() As Boolean
        If myXMLSrc = "" Or LocalCopyPath = "" Then Exit Function
        SetLabelText_ThreadSafe(lblStatus, "HTTP: Getting File...")
        Try

            ' ServicePointManager.SecurityProtocol is process-wide, so setting TLS 1.2 here
            ' applies to every later web request in the application.
            System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
            Dim _str As String = myXMLSrc
            Dim request As WebRequest = WebRequest.Create(_str)
            _str = Nothing

            request.Method = "GET"
            Dim _stream As IO.Stream
            Dim response As WebResponse = Nothing
            Try
                response = request.GetResponse()
                Console.WriteLine(DirectCast(response, HttpWebResponse).StatusDescription)
                _stream = response.GetResponseStream()
                Dim _srr As New StreamReader(_stream)
                Dim _txt As String = _srr.ReadToEnd()
                _srr.Close()
                _srr.Dispose()
                _srr = Nothing
                _stream.Close()
                _stream = Nothing
                response.Close()
                response = Nothing
                request = Nothing

                If Not _txt.Trim = "" Then
                    If IO.File.Exists(LocalCopyPath) Then
                        Try
                            IO.File.Delete(LocalCopyPath)
                        Catch ex As Exception
                            Return False
                        End Try
                    End If
                    IO.File.WriteAllText(LocalCopyPath, _txt)
                    _txt = Nothing

                    Dim _f As New IO.FileInfo(LocalCopyPath)

                    If _f.Length > 0 Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return True
                End If

            Catch ex As Exception
                Dim _s As String = ex.Message
                Return False
            Finally
                If response IsNot Nothing Then response.Close()
            End Try

        Catch ex As Exception
            SetLabelText_ThreadSafe(lblStatus, "HTTP: ERROR Getting File.")
            Dim _s As String = ex.Message
            Return False
        End Try
        Return False
    End Function

#End Region

#Region "Parse JSON"
    ''' <summary>
    ''' JSON counterpart of ParseXML: reads the local copy into a JObject and resolves each
    ''' variable's path with SelectToken. Blank results take ReplaceNullStringWith when set, and
    ''' column results are not stored. Any exception stops the run and returns False, leaving the
    ''' values written so far. Returns True only when the definition has at least one variable.
    ''' </summary>
    Private Function ParseJSON() As Boolean
        If LocalCopyPath = "" Then Exit Function
        If Not IO.File.Exists(LocalCopyPath) Then
            Return False
        Else
            Dim _localfile As IO.FileInfo = New IO.FileInfo(LocalCopyPath)
            If Not _localfile Is Nothing Then
                If Not _localfile.Length > 0 Then Return False
            Else
                Return False
            End If
            _localfile = Nothing
        End If

        Dim _JSON As String = IO.File.ReadAllText(LocalCopyPath)
        Dim err As Boolean = False
        Dim jo As New Newtonsoft.Json.Linq.JObject
        Try
            ' A document whose top level is not a JSON object cannot be held in the JObject and
            ' ends here as a failed parse.
            jo = Newtonsoft.Json.JsonConvert.DeserializeObject(_JSON)

        Catch e As Exception
            err = True
        End Try

        If err = True Then Return False

        Dim xpVBL As New clsXPathDataSRC.clsXPathVBL
        Dim iCtr As Integer = 0
        If xpDS.XPathVBL Is Nothing Then
            'OK - There are no XPath elements to process
        ElseIf xpDS.XPathVBL.Length > 0 Then
            For Each xpVBL In xpDS.XPathVBL
                If Not xpVBL Is Nothing Then
                    Dim _xPath As String = xpVBL.VBLXPathSRC
                    Dim _bErr As Boolean = False

                    Try
                        Dim _tmp As String = ""
                        _tmp = jo.SelectToken(_xPath)
                        If Not _tmp Is Nothing Then
                            If _tmp.Trim = "" Then
                                If Not xpVBL.ReplaceNullStringWith Is Nothing Then
                                    _tmp = xpVBL.ReplaceNullStringWith
                                Else
                                    _tmp = ""
                                End If
                            End If
                        Else

                            _tmp = New String("")
                        End If

                        If Not xpVBL.VBL_isColumnResult Then
                            If StatCrew_Data_Field_Values.Count <= iCtr Then
                                SyncLock StatCrew_Data_Field_Values
                                    StatCrew_Data_Field_Values.Add(_tmp)
                                End SyncLock
                            Else
                                SyncLock StatCrew_Data_Field_Values
                                    StatCrew_Data_Field_Values(iCtr) = _tmp
                                End SyncLock
                            End If
                        End If

                        _tmp = Nothing

                    Catch eXPathTrap As XPathException

                        If Not eXPathTrap.Message Is Nothing Then
                            If Not String.IsNullOrEmpty(eXPathTrap.Message) Then
                            End If
                        End If
                        Return False
                    Catch ex As Exception

                        If Not ex.Message Is Nothing Then
                            If Not String.IsNullOrEmpty(ex.Message) Then
                            End If
                        End If
                        Return False
                    End Try

                    If _bErr = True Then
                        GoTo Errorhandler
                    Else
                        iCtr += 1
                    End If
                End If
            Next


            Return True
        End If

Errorhandler:
        Return False
    End Function
#End Region

#Region "Parse XML"
    ''' <summary>
    ''' Parses the local copy into an XPathDocument and resolves each definition variable in order:
    ''' placeholders are filled, the path is queried, and the text or attribute result is stripped
    ''' of a leading zero, defaulted, optionally name-split and currency-formatted, then stored at
    ''' the variable's index. Column results go to AddResultColumn instead. It then sets the block
    ''' timer state. Any exception stops at that variable and returns False.
    ''' </summary>
    Private Function ParseXML() As Boolean

        Dim xpDoc As XPathDocument
        Dim navi As XPathNavigator
        Dim nsmgr As XmlNamespaceManager

        If LocalCopyPath = "" Then Exit Function
        If Not IO.File.Exists(LocalCopyPath) Then
            Return False
        Else
            Dim _localfile As IO.FileInfo = New IO.FileInfo(LocalCopyPath)
            If Not _localfile Is Nothing Then
                If Not _localfile.Length > 0 Then Return False
            Else
                Return False
            End If
            _localfile = Nothing

            Dim _bErr2 As Boolean = False

            Try
                ' DTDs are parsed, but with no resolver no external DTD or entity is fetched, and
                ' entity expansion is capped at 10,000,000 characters.
                Dim _xrs As New XmlReaderSettings
                _xrs.DtdProcessing = DtdProcessing.Parse
                _xrs.XmlResolver = Nothing
                _xrs.MaxCharactersFromEntities = 10000000
                Using _xr As XmlReader = XmlReader.Create(LocalCopyPath, _xrs)
                    xpDoc = New XPathDocument(_xr)
                End Using
                navi = xpDoc.CreateNavigator()
                nsmgr = New XmlNamespaceManager(navi.NameTable)

            Catch ex As Exception
                Return False
            End Try

            If _bErr2 = True Then
                GoTo FileErr
            End If
        End If

        Dim xpVBL As New clsXPathDataSRC.clsXPathVBL
        Dim iCtr As Integer = 0
        ' With no variables, Nothing or empty, control skips the loop and reaches the handler
        ' label, so the method returns False.
        If xpDS.XPathVBL Is Nothing Then
            'OK - There are no XPath elements to process
        ElseIf xpDS.XPathVBL.Length > 0 Then
            For Each xpVBL In xpDS.XPathVBL
                If Not xpVBL Is Nothing Then
                    ' Placeholders are replaced only for player stats. The name test ignores case,
                    ' but the replacement matches "<GUESTPLAYER>" and "<HOMEPLAYER>" exactly. A
                    ' path naming both gets only the guest name. A selected name containing the
                    ' quote character that encloses the placeholder is written as a concat()
                    ' expression.
                    Dim _xPath As String = xpVBL.VBLXPathSRC
                    'check for tags in xpath string like <GUESTPLAYER>
                    If xpVBL.VBL_isPlayerStat AndAlso (_xPath.Contains("<") And _xPath.Contains(">")) Then
                        If _xPath.ToUpper.Contains("GUESTPLAYER") Then
                            Dim sGST As String = xpDS.SelectedPlayer_GUEST.ToString.Trim
                            'SP10-96 - incorrect player being selected when stat has same last name
                            'reason: HOME player selection was overwriting value
                            _xPath = ReplacePlayerTag(_xPath, "<GUESTPLAYER>", sGST)
                        ElseIf _xPath.ToUpper.Contains("HOMEPLAYER") Then
                            Dim sHP As String = xpDS.SelectedPlayer_HOME.ToString.Trim
                            _xPath = ReplacePlayerTag(_xPath, "<HOMEPLAYER>", sHP)
                        End If

                    End If

                    'Perform XPath Query
                    Dim _bErr As Boolean = False

                    Try
                        ' MoveNext positions on the first match, so CurrentPosition is 1 when
                        ' anything matched and 0 when nothing did; the text form tests that below.
                        Dim oNodeIter As XPathNodeIterator = navi.Select(_xPath)
                        oNodeIter.MoveNext()
                        Dim _tmp As String = ""

                        If Not xpVBL.VBLXPathAttribute.Trim = "" Then

                            ' In the attribute form, a single value takes the first node's
                            ' attribute. A column result replaces its list with the nodes
                            ' matched, one or none as well. GetAttribute uses the empty default
                            ' namespace, so only unprefixed attributes are read.
                            If oNodeIter.Count >= 1 And Not xpVBL.VBL_isColumnResult Then
                                _tmp = oNodeIter.Current.GetAttribute(xpVBL.VBLXPathAttribute, nsmgr.DefaultNamespace)
                            ElseIf xpVBL.VBL_isColumnResult Then
                                ' check here for row based multiple results
                                'Go through results and make a list for this token
                                Dim _i As Integer = 0
                                Dim _value As String = ""
                                Dim _newlist As New List(Of String)

                                ' Reads the current node, then advances, Count times. Blank values
                                ' become "-" so each matched row keeps a line; _tmp ends as the
                                ' last row, but column values are not stored in the value list by
                                ' this method.
                                For _i = 0 To oNodeIter.Count - 1
                                    _value = oNodeIter.Current.GetAttribute(xpVBL.VBLXPathAttribute, nsmgr.DefaultNamespace)
                                    If _value.Trim = "" Then _value = "-"

                                    If Not String.IsNullOrEmpty(_value) Then
                                        _newlist.Add(_value)
                                    End If
                                    oNodeIter.MoveNext()
                                Next

                                _tmp = _value

                                If Not _newlist Is Nothing Then
                                    AddResultColumn(iCtr, _newlist)
                                End If
                            ElseIf oNodeIter.Count = 0 Then
                                '=========================================
                                ' No results returned, look for static stat
                                '=========================================
                                If Not xpVBL.VBLDefaultValue = "" Then
                                    _tmp = xpVBL.VBLDefaultValue
                                End If
                            End If
                        Else
                            '============================================================
                            ' Support for $PMG "result move" $DMG "line up" systems here
                            '============================================================
                            If oNodeIter.CurrentPosition > 0 Then
                                ' In the text form, a non-column variable matching more than one
                                ' node falls through both cases and stays empty.
                                If oNodeIter.Count = 1 And Not xpVBL.VBL_isColumnResult Then
                                    ' With exactly one match the node's string value is used,
                                    ' which for an element is all of its descendant text joined.
                                    _tmp = oNodeIter.Current.Value.ToString
                                ElseIf xpVBL.VBL_isColumnResult Then
                                    ' check here for row based multiple results
                                    'Go through results and make a list for this token
                                    Dim _i As Integer = 0
                                    Dim _value As String = ""
                                    Dim _newlist As New List(Of String)

                                    For _i = 0 To oNodeIter.Count - 1
                                        _value = oNodeIter.Current.Value.ToString
                                        If _value.Trim = "" Then _value = "-"
                                        If Not String.IsNullOrEmpty(_value) Then
                                            _newlist.Add(_value)
                                        End If
                                        oNodeIter.MoveNext()
                                    Next

                                    _tmp = _value
                                    If _tmp.Trim = "" Then
                                        _tmp = "-"
                                    End If
                                    If Not _newlist Is Nothing Then
                                        AddResultColumn(iCtr, _newlist)
                                    End If
                                End If
                            Else
                                ' no node found, label value is cleared
                                _tmp = ""
                                ' Storing an empty list lets ApplyResultsBlockMove clear this
                                ' column's text on its next tick.
                                If xpVBL.VBL_isColumnResult Then AddResultColumn(iCtr, New List(Of String))
                            End If
                        End If
                        '-----------------------------------------------------------------------------------------
                        'Check if string starts with "0" and has a length >= 2
                        'then replace zero with a space for clean up 
                        '-----------------------------------------------------------------------------------
                        If _tmp.Length >= 2 AndAlso xpVBL.TrimLeadingZeros AndAlso (_tmp.StartsWith("0") And Not _tmp.ToUpper = "00") Then
                            _tmp = _tmp.Substring(1, _tmp.Length - 1)
                            _tmp = " " & _tmp
                        End If

                        ' Blank results, including text that trims to nothing, take the
                        ' definition's replacement when one is set.
                        If _tmp.Trim = "" Then
                            If Not xpVBL.ReplaceNullStringWith Is Nothing Then
                                _tmp = xpVBL.ReplaceNullStringWith
                            Else
                                _tmp = ""
                            End If
                        End If

                        ' glob_ConvertToCamelCase fills the last and first names; when an isolate
                        ' flag is set, _tmp is replaced by that name, and with both set the first
                        ' name is kept because it is assigned second.
                        If xpVBL.VBL_ConvertToCamelCase Then
                            Dim _tmpLastName As String = ""
                            Dim _tmpFirstName As String = ""
                            glob_ConvertToCamelCase(_tmp, _tmpLastName, _tmpFirstName)

                            If xpVBL.Isolate_LastNAME Then
                                _tmp = _tmpLastName
                            End If
                            If xpVBL.Isolate_FirstNAME Then
                                _tmp = _tmpFirstName
                            End If
                        End If

                        ' Only "CURRENCY" is handled. Numeric text above zero is formatted with
                        ' the current culture's currency format, e.g. 1500 as "$1,500.00" under
                        ' en-US; zero, negatives and non-numeric text keep their original form.
                        If Not xpVBL.VBL_FormatStringAs.Trim = "" Then
                            If xpVBL.VBL_FormatStringAs.Trim.ToUpper = "CURRENCY" Then
                                If IsNumeric(_tmp.Trim) Then
                                    Dim _money As Double = 0
                                    Dim _bPErr As Boolean = False
                                    Try
                                        _money = CDbl(_tmp.Trim)
                                    Catch ex As Exception
                                        _bPErr = True
                                    End Try

                                    If Not _bPErr And _money > 0 Then
                                        _tmp = FormatCurrency(_money, , TriState.UseDefault, TriState.True, TriState.True)
                                    End If

                                End If
                            End If
                        End If

                        ' Single values are written at index iCtr, appending while the list is
                        ' still shorter. iCtr advances once per non-Nothing variable, so the index
                        ' follows definition order.
                        If Not xpVBL.VBL_isColumnResult Then
                            If StatCrew_Data_Field_Values.Count <= iCtr Then
                                SyncLock StatCrew_Data_Field_Values
                                    StatCrew_Data_Field_Values.Add(_tmp)
                                End SyncLock
                            Else
                                SyncLock StatCrew_Data_Field_Values
                                    StatCrew_Data_Field_Values(iCtr) = _tmp
                                End SyncLock
                            End If
                        End If

                        _tmp = Nothing

                    Catch eXPathTrap As XPathException

                        If Not eXPathTrap.Message Is Nothing Then
                            If Not String.IsNullOrEmpty(eXPathTrap.Message) Then
                            End If
                        End If
                        Return False
                    Catch ex As Exception

                        If Not ex.Message Is Nothing Then
                            If Not String.IsNullOrEmpty(ex.Message) Then
                            End If
                        End If
                        Return False
                    End Try

                    If _bErr = True Then
                        GoTo Errorhandler
                    Else
                        iCtr += 1
                    End If
                End If
            Next

            ' The first column variable found, when the definition gives both a row count and a
            ' hold time above zero, sets the block size and hold time and enables block paging;
            ' otherwise the block timer stays disabled and only checks its state every 11 seconds.
            Dim bColMode As Boolean = False
            For Each xpVBL In xpDS.XPathVBL
                If xpVBL.VBL_isColumnResult Then
                    If xpDS.DefaultHoldTimeRowsInResultsTable > 0 And xpDS.DefaultNumberOfRowsInResultsTable > 0 Then
                        iBlockSize_Blocks = xpDS.DefaultNumberOfRowsInResultsTable
                        iHoldTimeSec_Blocks = xpDS.DefaultHoldTimeRowsInResultsTable
                        bColMode = True
                        Exit For
                    End If
                End If
            Next

            If Not bColMode Then
                bBlockTimerState = BlockTimerState._Disabled
            Else
                bBlockTimerState = BlockTimerState._Enabled
            End If

            Return True
        End If

Errorhandler:
        Return False


FileErr:
        Return False


    End Function

    Private Function ReplacePlayerTag(ByVal sPath As String, ByVal sTag As String, ByVal sName As String) As String
        Dim _i As Integer = sPath.IndexOf(sTag)
        If _i < 1 OrElse _i + sTag.Length >= sPath.Length Then Return sPath.Replace(sTag, sName)
        Dim _q As Char = sPath(_i - 1)
        If Not (_q = "'"c OrElse _q = """"c) OrElse sPath(_i + sTag.Length) <> _q OrElse Not sName.Contains(_q) Then
            Return sPath.Replace(sTag, sName)
        End If
        Dim _o As String = If(_q = "'"c, """", "'")
        Dim _parts As String() = sName.Split(_q)
        Return sPath.Replace(_q & sTag & _q, "concat(" & _q & String.Join(_q & ", " & _o & _q & _o & ", " & _q, _parts) & _q & ")")
    End Function

    ''' <summary>
    ''' Rebuilds the home or guest name list from the local copy with that side's roster XPath,
    ''' taking each node's name attribute when one is configured and its text otherwise. Blank and
    ''' repeated names are skipped. Returns False without touching the list when the roster XPath is
    ''' blank or the file is missing or fails to load; a query that throws leaves the list partly
    ''' filled.
    ''' </summary>
    Private Function BuildRoster(ByVal IsHome As Boolean) As Boolean
        If IsHome Then
            If xpDS.HomeRoster_XPath.Trim = "" Then
                Return False
            End If
        Else
            If xpDS.GuestRoster_XPath.Trim = "" Then
                Return False
            End If
        End If

        Dim _bErr2 As Boolean = False
        Dim xpDoc As XPathDocument
        Dim navi As XPathNavigator
        Dim nsmgr As XmlNamespaceManager
        If Not LocalCopyPath = "" And IO.File.Exists(LocalCopyPath) Then
            Try
                Dim _xrs As New XmlReaderSettings
                _xrs.DtdProcessing = DtdProcessing.Parse
                _xrs.XmlResolver = Nothing
                _xrs.MaxCharactersFromEntities = 10000000
                Using _xr As XmlReader = XmlReader.Create(LocalCopyPath, _xrs)
                    xpDoc = New XPathDocument(_xr)
                End Using
                navi = xpDoc.CreateNavigator()
                nsmgr = New XmlNamespaceManager(navi.NameTable)

            Catch ex As Exception
                Return False
            End Try
        Else
            Return False
        End If

        If _bErr2 = True Then
            GoTo FileErr
        End If

        Dim iCtr As Integer = 0
        Dim _xPath As String = ""
        If IsHome Then
            _xPath = xpDS.HomeRoster_XPath
            SyncLock HomeRoster
                HomeRoster.Clear()
            End SyncLock

        Else
            _xPath = xpDS.GuestRoster_XPath
            SyncLock GuestRoster
                GuestRoster.Clear()
            End SyncLock

        End If
        If _xPath = "" Then Exit Function

        'Perform XPath Query
        Try
            Dim oNodeIter As XPathNodeIterator = navi.Select(_xPath)
            ' Each matched node is visited once and CurrentPosition is at least 1 inside the loop,
            ' so the text branch applies whenever no name attribute is configured.
            While (oNodeIter.MoveNext())
                Dim sTmpPlr As String = ""
                If IsHome Then
                    If Not xpDS.HomeRoster_NameAttribute.Trim = "" Then
                        sTmpPlr = oNodeIter.Current.GetAttribute(xpDS.HomeRoster_NameAttribute.Trim, nsmgr.DefaultNamespace)
                    ElseIf oNodeIter.CurrentPosition > 0 Then
                        sTmpPlr = oNodeIter.Current.Value.ToString
                    Else
                        sTmpPlr = ""
                    End If
                Else
                    If Not xpDS.GuestRoster_NameAttribute.Trim = "" Then
                        sTmpPlr = oNodeIter.Current.GetAttribute(xpDS.GuestRoster_NameAttribute.Trim, nsmgr.DefaultNamespace)
                    ElseIf oNodeIter.CurrentPosition > 0 Then
                        sTmpPlr = oNodeIter.Current.Value.ToString
                    Else
                        sTmpPlr = ""
                    End If
                End If

                If Not sTmpPlr = "" Then
                    If IsHome Then
                        SyncLock HomeRoster
                            If Not HomeRoster.Contains(sTmpPlr) Then HomeRoster.Add(sTmpPlr)
                        End SyncLock
                    Else
                        SyncLock GuestRoster
                            If Not GuestRoster.Contains(sTmpPlr) Then GuestRoster.Add(sTmpPlr)
                        End SyncLock
                    End If
                    sTmpPlr = ""
                End If
            End While

        Catch eXPathTrap As XPathException
            Return False
        Catch ex As Exception
            Return False
        End Try

        If _bErr2 = True Then
            GoTo Errorhandler
        End If

        iCtr += 1
        Return True

Errorhandler:
        Exit Function


FileErr:
        Exit Function
    End Function

#End Region

#End Region

#Region "Public Control & Event handlers"


    ''' <summary>
    ''' Starts polling only when both paths are set, the definition path ends in .def and loads, and
    ''' FTP credentials are present when FTP is used. Headshot rosters are loaded before the first
    ''' tick.
    ''' </summary>
    Sub StartTimer()
        If myXPathDef = "" Or myXMLSrc = "" Then Exit Sub
        If myXPathDef.ToLower.EndsWith(".def") Then
            If DeserializeDefinitionClass() Then
                DeserializeHeadshotRoster()

                If _UseFTP Then
                    If Not _FTPPassword = "" And Not _FTPUsername = "" Then
                        tmrLoadXML.Start()
                    End If
                Else
                    tmrLoadXML.Start()
                End If
            End If
        End If
    End Sub


    Sub StopTimer()
        tmrLoadXML.Stop()
    End Sub

    ''' <summary>
    ''' Like StartTimer, but logs why it cannot start and sets a 1000 ms interval so the first poll
    ''' follows about a second later; after that tick the interval returns to RefreshTime.
    ''' </summary>
    Sub ForceReload()
        If myXPathDef = "" Or myXMLSrc = "" Then
            modGlobals.LOG.AddMSG("Reloading XML Parser : Either DEF file or XML Path were NULL", True)
            Exit Sub
        End If
        modGlobals.LOG.AddMSG("Reloading XML Def : " & myXPathDef, False)
        If myXPathDef.ToLower.EndsWith(".def") Then
            If DeserializeDefinitionClass() Then
                DeserializeHeadshotRoster()
                If _UseFTP Then
                    If Not _FTPPassword = "" And Not _FTPUsername = "" Then

                        tmrLoadXML.Interval = 1000
                        tmrLoadXML.Start()
                    End If
                Else
                    tmrLoadXML.Interval = 1000
                    tmrLoadXML.Start()
                End If
            End If
        ElseIf myXPathDef.ToLower.EndsWith(".dll") Then
            modGlobals.LOG.AddMSG("Reloading XML Parser : DEF file is incorrect format", True)
        Else
            modGlobals.LOG.AddMSG("Reloading XML Parser : DEF file is incorrect format", True)
        End If
    End Sub

    ''' <summary>
    ''' Stops polling and clears the source, credentials and both paths, so StartTimer and
    ''' ForceReload will not start again until they are set. Values, rosters and the block timer are
    ''' left as they are.
    ''' </summary>
    Sub ClearAll()
        tmrLoadXML.Stop()
        _srctype = XMLSrcType.NotSelected
        _FTPPassword = ""
        _FTPUsername = ""
        XMLSrcPath = ""
        XPathDefinitionFile = ""

        ' set labels Values here
        HideLabel_ThreadSafe(lblDefineGuestPlayer, True)
        ' Passing True makes both player labels visible.
        HideLabel_ThreadSafe(lblDefineHomePlayer, True)

        SetLabelText_ThreadSafe(lblStatCrew, "XML Stats")

        LED_File.Color = Color.DarkGray
        LED_Read.Color = Color.DarkGray
        SetLabelText_ThreadSafe(lblStatus, "")

    End Sub

    ''' <summary>
    ''' Runs after each poll. NoError turns both LEDs green, a copy error turns both red, parse and
    ''' deserialize errors turn only the read LED red, and NotSet changes nothing. The worker is
    ''' then disposed and the busy flag cleared.
    ''' </summary>
    Private Sub bgWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)

        If Not _FullSizeInUI Then
        Else
            HideLabel_ThreadSafe(lblDefineGuestPlayer, True)
            HideLabel_ThreadSafe(lblDefineHomePlayer, True)
        End If
        ' Check local variable and decide
        'If result was good or not
        Dim bCleanRead As Boolean = False
        If Not e Is Nothing AndAlso e.Error Is Nothing Then
            Select Case CType(e.Result, LastError)
                Case LastError.CopyError
                    If Not LED_File.InvokeRequired Then
                        LED_File.Color = Color.Red
                    End If

                    If Not LED_Read.InvokeRequired Then
                        LED_Read.Color = Color.Red
                    End If
                Case LastError.DeserializeError
                    If Not LED_Read.InvokeRequired Then
                        LED_Read.Color = Color.Red
                    End If
                Case LastError.ParseError
                    If Not LED_Read.InvokeRequired Then
                        LED_Read.Color = Color.Red
                    End If
                Case LastError.NoError
                    If Not LED_File.InvokeRequired Then
                        LED_File.Color = Color.LightGreen
                    End If
                    If Not LED_Read.InvokeRequired Then
                        LED_Read.Color = Color.LightGreen
                    End If
                    bCleanRead = True
            End Select
        End If

        bBGWorkerRunning = False
        bgWorker.Dispose()
        bgWorker = Nothing
        SetLabelText_ThreadSafe(lblStatus, "Process Complete.")

        ' ReadyForReading is queued with BeginInvoke and runs after this handler returns, with the
        ' busy flag already cleared.
        If bCleanRead Then
            Dim d As New Data_Ready_Delegate(AddressOf Data_Ready_Handler) 'DELEGATE
            Me.BeginInvoke(d)
        End If
    End Sub


    Public Delegate Sub Data_Ready_Delegate() 'DELEGATE
    Private Sub Data_Ready_Handler()
        RaiseEvent ReadyForReading()
    End Sub

    ''' <summary>
    ''' Skips while a worker runs. RunBG only starts the worker, so the timer is re-enabled at once;
    ''' overlapping polls are held off by bBGWorkerRunning rather than by the timer.
    ''' </summary>
    Private Sub tmrLoadXML_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrLoadXML.Tick
        If bBGWorkerRunning Then
            Exit Sub
        End If

        tmrLoadXML.Enabled = False

        SetLabelText_ThreadSafe(lblStatus, Date.Now.ToString("HH:mm:ss tt"))
        RunBG()

        ' From the second tick on, the interval is RefreshTime seconds, e.g. 5 gives 5000 ms.
        tmrLoadXML.Interval = myRefreshTime * 1000
        tmrLoadXML.Enabled = True
    End Sub

    ''' <summary>
    ''' Creates the worker on demand and wires its handlers; the completion handler disposes it, so
    ''' each poll gets a fresh worker. If RunWorkerAsync throws, the busy flag is cleared so later
    ''' ticks can try again.
    ''' </summary>
    Private Sub RunBG()
        If bgWorker Is Nothing Then
            bgWorker = New System.ComponentModel.BackgroundWorker
            AddHandler bgWorker.RunWorkerCompleted, AddressOf bgWorker_RunWorkerCompleted
            AddHandler bgWorker.DoWork, AddressOf bgWorker_DoWork
        End If
        bgWorker.WorkerReportsProgress = False
        bgWorker.WorkerSupportsCancellation = False
        ' Check that the background worker is not already running.
        If Not bgWorker.IsBusy And Not bgWorker.CancellationPending Then
            Try
                bBGWorkerRunning = True
                bgWorker.RunWorkerAsync()
            Catch ex As Exception
                LOG.AddMSG("ucStatCrew-> " & ex.Message, False)
                bBGWorkerRunning = False
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Starts the local re-read worker, sharing bBGWorkerRunning with the poll worker so load-timer
    ''' ticks pause while it runs.
    ''' </summary>
    Private Sub bgWrkr_ReReadLocalXML()
        If bgWrkerLocalRead Is Nothing Then
            bgWrkerLocalRead = New System.ComponentModel.BackgroundWorker
            AddHandler bgWrkerLocalRead.RunWorkerCompleted, AddressOf bgWorker_ReReadCompleted
            AddHandler bgWrkerLocalRead.DoWork, AddressOf bgWorker_ParseLocalAgain
        End If
        bgWrkerLocalRead.WorkerReportsProgress = False
        bgWrkerLocalRead.WorkerSupportsCancellation = False
        ' Check that the background worker is not already running.
        If Not bgWrkerLocalRead.IsBusy And Not bgWrkerLocalRead.CancellationPending Then
            Try
                bBGWorkerRunning = True
                bgWrkerLocalRead.RunWorkerAsync()
            Catch ex As Exception
                LOG.AddMSG("ucStatCrew-> " & ex.Message, False)
                bBGWorkerRunning = False
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Clears the busy flag, disposes the re-read worker and raises ReadyForReading only for
    ''' NoError; unlike a poll, it leaves the LEDs unchanged.
    ''' </summary>
    Private Sub bgWorker_ReReadCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        bBGWorkerRunning = False
        bgWrkerLocalRead.Dispose()
        bgWrkerLocalRead = Nothing
        SetLabelText_ThreadSafe(lblStatus, "Local ReRead Complete.")

        If Not e Is Nothing AndAlso e.Error Is Nothing Then
            If CType(e.Result, LastError) = LastError.NoError Then
                Dim d As New Data_Ready_Delegate(AddressOf Data_Ready_Handler)
                Me.BeginInvoke(d)
            End If
        End If
    End Sub

#End Region

#Region "Child Classes"
    ''' <summary>
    ''' One column result: the variable index whose slot receives the rows, and the rows themselves.
    ''' VariableNumber starts at -1, which ApplyResultsBlockMove skips.
    ''' </summary>
    Private Class clsResultColumn
        Private _iVBL As Integer = -1
        Property VariableNumber As Integer
            Get
                Return _iVBL
            End Get
            Set(value As Integer)
                _iVBL = value
            End Set
        End Property
        Private myItems As List(Of String)
        Property ItemList As List(Of String)
            Get
                Return myItems
            End Get
            Set(value As List(Of String))
                myItems = value
            End Set
        End Property
    End Class
#End Region

#Region "Roster Properties"
    ''' <summary>
    ''' Names are set only by SetSelectedPlayerFromRoster; the guest name is kept uppercased and the
    ''' home name as entered, trimmed. Image paths hold the headshot found for that player, or empty
    ''' when none was found.
    ''' </summary>
    Public ReadOnly Property SelectedPlayer_Home As String
        Get
            Return _SelPlyerHome
        End Get
    End Property
    Private _SelPlyerHome As String = ""

    Public Property SelectedPlayer_Home_HeadShotImagePath As String
        Get
            Return _SelPlyerHome_IMG
        End Get
        Set(ByVal value As String)
            _SelPlyerHome_IMG = value
        End Set
    End Property
    Private _SelPlyerHome_IMG As String = ""

    Public ReadOnly Property SelectedPlayer_Guest As String
        Get
            Return _SelPlyerGuest
        End Get
    End Property
    Private _SelPlyerGuest As String = ""

    Public Property SelectedPlayer_Guest_HeadShotImagePath As String
        Get
            Return _SelPlyerGuest_IMG
        End Get
        Set(ByVal value As String)
            _SelPlyerGuest_IMG = value
        End Set
    End Property
    Private _SelPlyerGuest_IMG As String = ""
#End Region

#Region "Headshot Search Engine"

    ''' <summary>
    ''' True for an existing file ending in .jpg, .jpeg, .bmp or .png, case ignored. A missing file
    ''' returns False without logging; a wrong extension is logged.
    ''' </summary>
    Private Function IsValidFile(ByVal sFilePath) As Boolean
        If IO.File.Exists(sFilePath) Then
            Dim _finfo As New IO.FileInfo(sFilePath)
            If _
              _finfo.Extension.ToLower.Trim = ".jpg" Or _
              _finfo.Extension.ToLower.Trim = ".jpeg" Or _
              _finfo.Extension.ToLower.Trim = ".bmp" Or _
              _finfo.Extension.ToLower.Trim = ".png" Then
                Return True
            Else
                modGlobals.LOG.AddMSG("Searching for selected player headshot, returned file was not a supported image", True)
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Tries name variants in the headshot folder. "LAST, FIRST" splits at the comma and "FIRST
    ''' LAST" at spaces, taking the first two words, then bracketed IDs are removed from each part;
    ''' "SMITH, JOHN" tries JOHN SMITH, JOHNSMITH and SMITH_JOHN in that order. Without both parts
    ''' the whole name is tried as is. sReturnPath changes only when a file is found.
    ''' </summary>
    Private Sub SearchForName_FirstLast(ByVal sDIR As String, ByVal sSearchName As String, ByRef sReturnPath As String)
        Dim FN As String = ""
        Dim LN As String = ""

        Dim sTmpFilePath As String = ""
        Dim _tmpFirstName As String = ""

        If sSearchName.Contains(",") Then
            Dim parts = sSearchName.Split(",")
            If Not parts Is Nothing Then
                If parts.Length >= 2 Then
                    FN = parts(1).Trim
                    LN = parts(0).Trim
                End If
            End If
        ElseIf sSearchName.Contains(" ") Then
            Dim parts = sSearchName.Split(" ")
            If Not parts Is Nothing AndAlso parts.Length >= 2 Then
                FN = parts(0).Trim
                LN = parts(1).Trim
            End If
        End If

        If FN.Contains("[") Then
            NameHandler_Brackets(FN)
        End If

        If LN.Contains("[") Then
            NameHandler_Brackets(LN)
        End If

        sTmpFilePath = ""
        If Not FN.Trim = "" And Not LN.Trim = "" Then
            'First Name - Last Name match here
            _tmpFirstName = FN & " " & LN
            SearchForName_Literal(sDIR, _tmpFirstName, sTmpFilePath)
            If Not sTmpFilePath.Trim = "" Then
                sReturnPath = sTmpFilePath
                Exit Sub
            End If

            'Frist Name Last Name smushed together
            _tmpFirstName = FN & LN
            SearchForName_Literal(sDIR, _tmpFirstName, sTmpFilePath)
            If Not sTmpFilePath.Trim = "" Then
                sReturnPath = sTmpFilePath
                Exit Sub
            End If

            'Last Name Underline First Name Here
            _tmpFirstName = LN & "_" & FN

            SearchForName_Literal(sDIR, _tmpFirstName, sTmpFilePath)
            If Not sTmpFilePath.Trim = "" Then
                sReturnPath = sTmpFilePath
                Exit Sub
            End If
        Else
            _tmpFirstName = sSearchName

            SearchForName_Literal(sDIR, _tmpFirstName, sTmpFilePath)
            If Not sTmpFilePath.Trim = "" Then
                sReturnPath = sTmpFilePath
                Exit Sub
            End If

        End If

    End Sub
    ''' <summary>
    ''' Searches the folder and all subfolders for a file named exactly the search name with any
    ''' extension, returning the first hit or empty; the order of hits is not defined.
    ''' </summary>
    Private Sub SearchForName_Literal(ByVal sDIR As String, ByVal sSearchName As String, ByRef sReturnPath As String)
        If Not IO.Directory.Exists(sDIR) Then
            sReturnPath = ""
            Exit Sub
        End If
        'Try FIRST & Last version
        Dim _FilesTmp As String() = IO.Directory.GetFiles(sDIR, sSearchName & ".*", SearchOption.AllDirectories)
        If _FilesTmp.Length > 0 Then
            sReturnPath = _FilesTmp(0)
        Else
            sReturnPath = ""
        End If
    End Sub

    ''' <summary>
    ''' Same as SearchForName_Literal but matches the search text anywhere in the file name.
    ''' </summary>
    Private Sub SearchForName_Containing(ByVal sDIR As String, ByVal sSearchName As String, ByRef sReturnPath As String)
        If Not IO.Directory.Exists(sDIR) Then
            sReturnPath = ""
            Exit Sub
        End If
        'Try FIRST & Last version
        Dim _FilesTmp As String() = IO.Directory.GetFiles(sDIR, "*" & sSearchName & "*.*", SearchOption.AllDirectories)

        If _FilesTmp.Length > 0 Then
            sReturnPath = _FilesTmp(0)
        Else
            sReturnPath = ""
        End If
    End Sub

    ''' <summary>
    ''' Splits a bracketed ID from the name and turns "LAST,FIRST" into "FIRST LAST":
    ''' "[23]SMITH,JOHN" or "SMITH,JOHN [23]" gives the name "JOHN SMITH" and the ID "23". Anything
    ''' between the closing bracket and the name stays in the name. The name is unchanged unless a
    ''' "]" follows the first "[", and the swap happens only with exactly one comma.
    ''' </summary>
    Private Sub NameHandler_Brackets(ByRef SearchPlayerName As String, Optional ByRef sPlyID As String = "")
        'convert: [007]:<space>BOND,JAMES => JAMES BOND
        If SearchPlayerName.Contains("[") And SearchPlayerName.Contains("]") Then
            Dim _iBrktA As Integer = SearchPlayerName.IndexOf("[")
            Dim _iBrktB As Integer = SearchPlayerName.IndexOf("]")
            'check that the closing bracket comes after the opening one
            If _iBrktB > _iBrktA Then

                ' For "[23]SMITH,JOHN" the brackets are at 0 and 3, so the ID is Substring(1, 2) =
                ' "23" and Remove(0, 4) leaves "SMITH,JOHN".
                sPlyID = SearchPlayerName.Substring(_iBrktA + 1, _iBrktB - _iBrktA - 1)
                SearchPlayerName = SearchPlayerName.Remove(_iBrktA, _iBrktB - _iBrktA + 1).Trim
                If SearchPlayerName.Contains(",") Then
                    Dim _tkn As String() = SearchPlayerName.Split(",")
                    If Not _tkn Is Nothing AndAlso _tkn.Length = 2 Then
                        SearchPlayerName = _tkn(1) & " " & _tkn(0)
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Looks the name up in the home or visitor headshot roster, trimmed and case ignored,
    ''' returning the first match's image path. A missing roster or player list, or no match,
    ''' returns False and leaves ImagePath unchanged.
    ''' </summary>
    Public Function SearchRosterForThisName(ByVal SearchPlayerName As String, ByRef ImagePath As String, ByVal IsHomeTeam As Boolean) As Boolean
        Dim _ply As clsStatCrewRoster.Players
        If IsHomeTeam Then
            If Not clsHomeHeads Is Nothing Then
                If Not clsHomeHeads._players Is Nothing Then


                    For Each _ply In clsHomeHeads._players
                        If _ply.PlayerName.Trim.ToUpper = SearchPlayerName.Trim.ToUpper Then
                            ImagePath = _ply.HeadshotImagePath
                            Return True
                        End If
                    Next
                Else
                    Return False
                End If
            Else
                Return False
            End If

        Else

            If Not clsVisitorHeads Is Nothing Then
                If Not clsVisitorHeads._players Is Nothing Then
                    For Each _ply In clsVisitorHeads._players
                        If _ply.PlayerName.Trim.ToUpper = SearchPlayerName.Trim.ToUpper Then
                            ImagePath = _ply.HeadshotImagePath
                            Return True
                        End If
                    Next
                Else
                    Return False
                End If

            Else
                Return False
            End If
        End If

    End Function

    ''' <summary>
    ''' Searches MediaDir\headshots\home or \visitor, stopping at the first supported image. Order
    ''' for "[23]SMITH,JOHN": the literal name; then, after the ID is split off, JOHN SMITH,
    ''' JOHNSMITH and SMITH_JOHN; then a file named 23; then any file whose name contains 23.
    ''' ImagePath is left unchanged when nothing is found and set empty for a blank name.
    ''' </summary>
    Public Sub SearchHeadshotDirForThisName(ByVal SearchPlayerName As String, ByRef ImagePath As String, ByVal IsHomeTeam As Boolean)
        Dim hsDIR As String
        Dim FullPath As String = ""

        hsDIR = MediaDir
        If Not hsDIR.EndsWith("\") Then hsDIR = hsDIR & "\"
        If IsHomeTeam Then
            hsDIR = hsDIR & "headshots\home"
        Else
            hsDIR = hsDIR & "headshots\visitor"
        End If

        SearchPlayerName = SearchPlayerName.Trim

        'Look for file here (namesearch only)

        If Not SearchPlayerName = "" Then
            'Test Version #1 literal name
            Dim sTmpPath As String = ""
            SearchForName_Literal(hsDIR, SearchPlayerName, sTmpPath)
            If Not sTmpPath = "" AndAlso IsValidFile(sTmpPath) Then
                ImagePath = sTmpPath
                Exit Sub
            End If

            'Test Version #2 First & Last version
            Dim _tmpPlayerName As String = ""
            NameHandler_Brackets(SearchPlayerName, _tmpPlayerName)

            SearchForName_FirstLast(hsDIR, SearchPlayerName, sTmpPath)
            If Not sTmpPath = "" AndAlso IsValidFile(sTmpPath) Then
                ImagePath = sTmpPath
                Exit Sub
            End If
            If Not _tmpPlayerName.Trim = "" Then
                'this means that we have tested for first last name
                'and the brackets version of the player name
                'lets try to just lookup the ID now
                SearchForName_Literal(hsDIR, _tmpPlayerName, sTmpPath)
                If Not sTmpPath = "" AndAlso IsValidFile(sTmpPath) Then
                    ImagePath = sTmpPath
                    Exit Sub
                End If

                'If you didn't find the litteral ID then look for ID anywhere in the name
                SearchForName_Containing(hsDIR, _tmpPlayerName, sTmpPath)
                If Not sTmpPath = "" AndAlso IsValidFile(sTmpPath) Then
                    ImagePath = sTmpPath
                    Exit Sub
                End If
            End If

        Else
            ImagePath = ""
        End If
    End Sub

#End Region
#Region "Roster Functions"
    ''' <summary>
    ''' Builds the .hds path under MediaDir\headshots for the chosen side, adding a separator only
    ''' when MediaDir lacks one, and writes that roster with SerializeXmlData to the same files
    ''' DeserializeHeadshotRoster reads.
    ''' </summary>
    Private Function SaveRosterFile(ByVal IsHomeTeam As Boolean) As Boolean
        Dim DataDir As String
        Dim sHeadshotXML As String = ""
        Dim _RetBool As Boolean = False

        DataDir = "headshots"
        If Not MediaDir.EndsWith("\") Then
            DataDir = "\" & DataDir
        End If
        If IsHomeTeam Then
            sHeadshotXML = MediaDir & DataDir & "\hometeamheads.hds"
        Else
            sHeadshotXML = MediaDir & DataDir & "\visitorteamheads.hds"
        End If
        If IsHomeTeam Then
            _RetBool = SerializeXmlData(sHeadshotXML, clsHomeHeads)
        Else
            _RetBool = SerializeXmlData(sHeadshotXML, clsVisitorHeads)
        End If

    End Function

#End Region

#Region "Selected Player Dialog Functions"
    Public Event ucStatCrew_PlayerSelected(ByVal bHomeTeam As Boolean, ByVal sPlayerName As String)
    Private Sub lblDefineHomePlayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDefineHomePlayer.Click
        ShowSelectedPlayer(True)
    End Sub

    Private Sub lblDefineGuestPlayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDefineGuestPlayer.Click
        ShowSelectedPlayer(False)
    End Sub

    ''' <summary>
    ''' Shows the selection dialog over the chosen side's roster and raises
    ''' ucStatCrew_PlayerSelected with the picked name; a blank name means the dialog closed without
    ''' a choice and raises nothing. The lists exist from construction, so an empty roster still
    ''' opens the dialog rather than the error box.
    ''' </summary>
    Public Sub ShowSelectedPlayer(ByVal ShowHomePlayer As Boolean)
        Dim sTmpOut As String = ""

        Using _frm As New diaSelectPlayer
            If ShowHomePlayer Then
                If HomeRoster Is Nothing Then
                    Using _msg As New diaMsgBox("Home Roster is Empty.", "Error Loading Roster", False, False, False, True, False, 1.0) 'showerror
                        _msg.ShowDialog(Me)
                        _msg.Close()
                        _msg.Dispose()
                        Exit Sub
                    End Using
                Else
                    _frm.LoadRoster(HomeRoster)
                End If

            Else
                If GuestRoster Is Nothing Then
                    Using _msg As New diaMsgBox("Guest Roster is Empty.", "Error Loading Roster", False, False, False, True, False, 1.0) 'showerror
                        _msg.ShowDialog(Me)
                        _msg.Close()
                        _msg.Dispose()
                        Exit Sub
                    End Using
                Else
                    _frm.LoadRoster(GuestRoster)
                End If

            End If
            If Me Is Nothing Or Me.IsDisposed Then Exit Sub

            _frm.ShowDialog(Me)
            sTmpOut = _frm.sSelectedName
            _frm.Close()
            _frm.Dispose()
        End Using
        If sTmpOut.Trim = "" Then
            'user cancelled, do not update label
        Else
            RaiseEvent ucStatCrew_PlayerSelected(ShowHomePlayer, sTmpOut)
        End If
    End Sub
#End Region

#Region "Set SelectedPlayer Here"


    ''' <summary>
    ''' Applies a chosen player. Does nothing without a source type, definition path, definition or
    ''' non-blank name. The trimmed name goes into the definition for placeholder paths, the
    ''' headshot is sought in the roster and then on disk, and the values are rebuilt: the home side
    ''' re-parses the existing local copy, the guest side clears the last date and polls so the
    ''' source is copied again.
    ''' </summary>
    Public Sub SetSelectedPlayerFromRoster(ByVal bHomeTeam As Boolean, ByVal sPlayerName As String)
        If _srctype = XMLSrcType.NotSelected OrElse XPathDefinitionFile.Trim = "" _
            OrElse xpDS Is Nothing OrElse String.IsNullOrEmpty(sPlayerName.Trim) Then Exit Sub
        '=========================================================================
        'new roster code
        'collecting roster here before parsing xml
        '=========================================================================
        If bHomeTeam Then
            xpDS.SelectedPlayer_HOME = sPlayerName.Trim.ToString
            _SelPlyerHome = sPlayerName.Trim.ToString
            SetLabelText_ThreadSafe(lblStatus, "HomePlayer Set to  = " & sPlayerName.Trim)
            SetLabelText_ThreadSafe(lblHomePlayerName, sPlayerName.Trim)
            Dim _pathstring As String = ""

            Call SearchRosterForThisName(sPlayerName, _pathstring, bHomeTeam)

            If Not _pathstring = "" And IO.File.Exists(_pathstring) Then
                Me.SelectedPlayer_Home_HeadShotImagePath = _pathstring
            Else
                'SearchBackDoor here
                Call SearchHeadshotDirForThisName(sPlayerName, _pathstring, True)
                If Not _pathstring = "" Then
                    Me.SelectedPlayer_Home_HeadShotImagePath = _pathstring
                Else
                    Me.SelectedPlayer_Home_HeadShotImagePath = ""
                End If

            End If
            ' Stopping and starting the load timer restarts its countdown, so the next poll comes
            ' a full interval after the re-read begins.
            tmrLoadXML.Stop()
            bgWrkr_ReReadLocalXML()
            tmrLoadXML.Start()
        Else
            xpDS.SelectedPlayer_GUEST = sPlayerName.Trim.ToString
            ' The guest name is uppercased for the property and label, while the definition keeps
            ' the case as entered; the home side keeps the entered case for all three.
            _SelPlyerGuest = sPlayerName.Trim.ToUpper.ToString
            SetLabelText_ThreadSafe(lblStatus, "GuestPlayer Set to = " & sPlayerName.Trim.ToUpper)
            SetLabelText_ThreadSafe(lblGuestPlayerName, sPlayerName.Trim.ToUpper)
            Dim _pathstring As String = ""

            Call SearchRosterForThisName(sPlayerName, _pathstring, bHomeTeam)

            If Not _pathstring = "" And IO.File.Exists(_pathstring) Then
                Me.SelectedPlayer_Guest_HeadShotImagePath = _pathstring
            Else
                'SearchBackDoor here
                Call SearchHeadshotDirForThisName(sPlayerName, _pathstring, False)
                If Not _pathstring = "" Then
                    Me.SelectedPlayer_Guest_HeadShotImagePath = _pathstring
                Else
                    Me.SelectedPlayer_Guest_HeadShotImagePath = ""
                End If

            End If
            tmrLoadXML.Stop()
            _LastReadWriteDate = Nothing
            RunBG()
            tmrLoadXML.Start()

        End If
    End Sub

#End Region

#Region "Controls"
    ''' <summary>
    ''' Places the LEDs at the picture boxes' positions inside the group box, and starts the block
    ''' timer, whose first tick comes after 10 seconds and then follows the state ParseXML set.
    ''' </summary>
    Private Sub ucStatCrew_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        With LED_File
            .Size = pic_File.Size
            .Color = Color.Gray : .On = True
            .Location = pic_File.Location
        End With

        MyGbx_XML.Controls.Add(LED_File)

        With LED_Read
            .Size = pic_Read.Size
            .Color = Color.Gray : .On = True
            .Location = pic_Read.Location
        End With
        MyGbx_XML.Controls.Add(LED_Read)

        tmrBlockMove.Interval = 10000
        tmrBlockMove.Enabled = True

    End Sub

#End Region

End Class
