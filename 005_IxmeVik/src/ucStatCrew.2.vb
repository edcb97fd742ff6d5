' Polls a stats source on a timer, copies it to a local file and pulls named values out of it,
' using XPath for XML or token paths for JSON as listed in a deserialized definition object
' (xpDS). StartTimer or ForceReload load that definition and the headshot rosters, then start
' tmrLoadXML. Each tick runs a BackgroundWorker that checks the source date, copies, parses and
' rebuilds the player rosters. Its completion handler colours the two LEDs and raises
' ReadyForReading on the UI thread. Scalar results go into StatCrew_Data_Field_Values by variable
' position, and multi-row column results are paged into the same list by tmrBlockMove. Choosing a
' player stores the name for XPath substitution, finds a headshot image and triggers a reparse.
Imports System.Xml.XPath
Imports System.Xml
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class ucStatCrew

    ''' <summary>
    ''' Read by the Paint handler, which applies label visibility and control height from it, so
    ''' changing it only takes effect on the next paint.
    ''' </summary>
    Private _FullSizeInUI As Boolean = True

    ''' <summary>
    ''' Read by tmrBlockMove_Tick. ParseXML sets _Enabled or _Disabled after each successful parse,
    ''' and the value stays _NotSet until the first one.
    ''' </summary>
    Public Enum BlockTimerState
        _NotSet = 0
        _Enabled = 1
        _Disabled = 3
    End Enum

    <System.ComponentModel.Category("Appearance")> _
   <ComponentModel.Description("Gets or sets if control is fullsize or mini")> _
   <System.ComponentModel.Browsable(True)> _
    Public Property ShowAsFullSize() As Boolean
        Get
            ShowAsFullSize = _FullSizeInUI
        End Get
        Set(ByVal value As Boolean)
            _FullSizeInUI = value
            ' Refresh forces a repaint, and the Paint handler is where the labels and height are
            ' actually changed.
            MyBase.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Visibility and height are reapplied on every paint: 79 pixels with the player labels in full
    ''' mode, 34 pixels in mini mode with them hidden.
    ''' </summary>
    Private Sub ucStatCrew_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        lblDefineHomePlayer.Visible = _FullSizeInUI
        lblDefineGuestPlayer.Visible = _FullSizeInUI
        lblSetGstPlayerDesc.Visible = _FullSizeInUI
        lblHomePlayerName.Visible = _FullSizeInUI
        lblGuestPlayerName.Visible = _FullSizeInUI
        If _FullSizeInUI Then
            MyBase.Height = 79
        Else
            MyBase.Height = 34
        End If
    End Sub

#Region "EVENTS"

    ''' <summary>
    ''' Raised through BeginInvoke, so handlers run on the UI thread after a full poll or a local
    ''' re-read finishes with LastError.NoError.
    ''' </summary>
    Public Event ReadyForReading()

#End Region

#Region "PROPERTIES"

    ''' <summary>
    ''' Sets or Gets the RefreshTime for reading (Refreshing the Monitored Object)
    ''' </summary>
    ''' <value>In seconds</value>
    ''' <returns>(In Seconds) as Integer</returns>
    ''' <remarks></remarks>
    Public Property RefreshTime() As Integer
        Get
            RefreshTime = myRefreshTime
        End Get
        Set(value As Integer)
            myRefreshTime = value
        End Set
    End Property

    ''' <summary>
    ''' SET or GET the XPath Source Definition (Keys) File to be used when locating "Keys" in the Monitored Object (XML)
    ''' </summary>
    ''' <value>XML File containing XPath Definitions to get Values</value>
    ''' <returns>A Fully Qualified System Path to the Definition File containing the Field Keys and XPath to Values in the Monitored File (XML)</returns>
    ''' <remarks></remarks>
    Public Property XPathDefinitionFile() As String
        Get
            XPathDefinitionFile = myXPathDef
        End Get
        Set(ByVal value As String)
            myXPathDef = value
        End Set
    End Property

    ''' <summary>
    ''' Sets or Gets the Source path for the (apx) xml stat file
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property XMLSrcPath() As String
        Get
            XMLSrcPath = myXMLSrc
        End Get
        Set(ByVal value As String)
            myXMLSrc = value

        End Set
    End Property

    Public ReadOnly Property LocalCopyPath() As String
        Get
            ' The folder part already ends with a backslash, so only the name is appended. Every
            ' copy method writes here, and both parsers and BuildRoster_XML read from here.
            LocalCopyPath = myXMLLCP & LocalCopyName
        End Get
    End Property
    Public Property LocalCopyName() As String
        Get
            LocalCopyName = myXMLLCN
        End Get
        Set(ByVal value As String)
            myXMLLCN = value
        End Set
    End Property

#End Region

#Region "ResultsChute"

    ''' <summary>
    ''' One multi-row result: the index of its slot in StatCrew_Data_Field_Values and the rows read
    ''' for it on the last parse.
    ''' </summary>
    Private Class clsResultColumn
        Public Sub New()

        End Sub
        ''' <summary>
        ''' -1 marks an unassigned slot. ApplyResultsBlockMove skips any column with a negative
        ''' number.
        ''' </summary>
        Private _iVBL As Integer = -1
        Public Property VariableNumber() As Integer
            Get
                VariableNumber = _iVBL
            End Get
            Set(ByVal value As Integer)
                _iVBL = value
            End Set
        End Property

        Private myItems As List(Of String)
        Public Property ItemList() As List(Of String)
            Get
                ItemList = myItems
            End Get
            Set(ByVal value As List(Of String))
                myItems = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Adds a column or updates one, keyed by variable number, under myResultColumnsLock. If number
    ''' 7 already exists, its list is replaced. Adding number 9 to an array of two grows it to
    ''' three. The lock keeps the resize from racing with another caller.
    ''' </summary>
    Private Sub AddResultColumn(ByVal iVBL As Integer, ByVal lst As List(Of String))
        SyncLock myResultColumnsLock
            If myResultColumns Is Nothing Then
                ReDim myResultColumns(0)
                myResultColumns(0) = New clsResultColumn
                myResultColumns(0).VariableNumber = iVBL
                myResultColumns(0).ItemList = lst
            Else
                Dim iLoc As Integer = 0
                Dim bFound As Boolean = False
                ' When a match is found, Exit For leaves iLoc on the matching index, and that
                ' index is used below only when bFound is True.
                Dim iEnd As Integer = myResultColumns.Length - 1
                For iLoc = 0 To iEnd
                    If myResultColumns(iLoc).VariableNumber = iVBL Then
                        bFound = True
                        Exit For
                    End If
                Next
                If bFound Then
                    myResultColumns(iLoc).ItemList = lst
                Else
                    ' The new upper bound equals the old length, so exactly one slot is added at
                    ' the end and existing entries are kept.
                    ReDim Preserve myResultColumns(myResultColumns.Length)
                    myResultColumns(myResultColumns.Length - 1) = New clsResultColumn
                    myResultColumns(myResultColumns.Length - 1).VariableNumber = iVBL
                    myResultColumns(myResultColumns.Length - 1).ItemList = lst
                End If
            End If
        End SyncLock
    End Sub

    Private Sub tmrBlockMove_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrBlockMove.Tick
        ' The timer is stopped while the interval is recalculated and the page is written, then
        ' restarted, so ticks never overlap.
        tmrBlockMove.Enabled = False

        ' While _Disabled, the state is checked again every 11 s, so a later parse that enables
        ' paging starts it.
        If (bBlockTimerState = BlockTimerState._Disabled) Then
            tmrBlockMove.Interval = 11000
            tmrBlockMove.Enabled = True
        ElseIf (bBlockTimerState = BlockTimerState._Enabled) Then
            ' Hold times from 1 to 30 seconds are used as given, and anything else falls back to
            ' 5500 ms. For example, 8 gives 8000 ms and 45 gives 5500 ms.
            If (iHoldTimeSec_Blocks <= 30 And (iHoldTimeSec_Blocks > 0)) Then
                tmrBlockMove.Interval = iHoldTimeSec_Blocks * 1000
            Else
                tmrBlockMove.Interval = 5500
            End If
            ' The next page is written before the timer restarts, so the new interval counts from
            ' the moment the rows are shown.
            ApplyResultsBlockMove()
            tmrBlockMove.Enabled = True
        ElseIf (bBlockTimerState = BlockTimerState._NotSet) Then
            ' No parse has set the state yet, so the state is checked again every 11 s.
            tmrBlockMove.Interval = 11000
            tmrBlockMove.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Uses the same 1 to 30 second range as the tick handler, but falls back to 5000 ms. The new
    ''' interval is applied to the timer as it stands and does not restart it.
    ''' </summary>
    Public Sub UpdateBlockIntervalValues()
        If (iHoldTimeSec_Blocks <= 30 And (iHoldTimeSec_Blocks > 0)) Then
            tmrBlockMove.Interval = iHoldTimeSec_Blocks * 1000
        Else
            tmrBlockMove.Interval = 5000
        End If
    End Sub

    ''' <summary>
    ''' For each column, builds one newline-joined block of iBlockSize_Blocks rows starting at the
    ''' 1-based iLastPointer_Blocks and writes it into the value slot at VariableNumber. A list no
    ''' longer than the block size is shown whole. All columns share one pointer, which advances
    ''' once per call after the loop.
    ''' </summary>
    Public Sub ApplyResultsBlockMove()
        If myResultColumns Is Nothing Then Exit Sub
        If myResultColumns.Length = 0 Then Exit Sub
        ' aColumn is reused as the loop variable, so after the loop it holds the last entry of the
        ' array. The pointer update below relies on that.
        Dim aColumn As New clsResultColumn
        Dim iLastGET As Integer = 0
        For Each aColumn In myResultColumns
            If aColumn IsNot Nothing Then
                If aColumn.ItemList IsNot Nothing And aColumn.VariableNumber >= 0 Then
                    If aColumn.ItemList.Count > 0 Then

                        Dim sStartValue As String = ""

                        If aColumn.ItemList.Count > iBlockSize_Blocks Then

                            ' A change in row count since the last stored count restarts paging
                            ' from row 1, so a list that grew or shrank starts from the top
                            ' instead of landing mid-block. The stored count is whatever the
                            ' previously processed column left.
                            If iLastListCount_Blocks <> aColumn.ItemList.Count Then
                                iLastPointer_Blocks = 1
                            End If

                            sStartValue = ""

                            ' Row numbers are 1-based, hence the -1 when indexing. With block size
                            ' 5 and pointer 6, rows 6 to 10 are read from list indexes 5 to 9.
                            For iLastGET = iLastPointer_Blocks To (iLastPointer_Blocks + iBlockSize_Blocks) - 1
                                ' Rows beyond the list's end become blank lines, so every block
                                ' has the same height. With pointer 11, block size 5 and 12 rows,
                                ' the block is rows 11 and 12 followed by three empty lines.
                                If aColumn.ItemList.Count >= iLastGET Then
                                    ' string ACTUALLY CONTAINS


                                    If String.IsNullOrEmpty(sStartValue) Then
                                        sStartValue = aColumn.ItemList.Item(iLastGET - 1)
                                    Else
                                        sStartValue = sStartValue & vbNewLine & aColumn.ItemList.Item(iLastGET - 1)
                                    End If
                                Else
                                    ' aColumn.ItemList.Count is LESS than iBlockLines
                                    ' string DOSE NOT CONTAIN ENOUGH LINES : Pad With Empty Lines
                                    If String.IsNullOrEmpty(sStartValue) Then
                                        sStartValue = ""
                                    Else
                                        sStartValue = sStartValue & vbNewLine & ""
                                    End If

                                    SyncLock StatCrew_Data_Field_Values
                                        ' Writes the partly padded block, and the write after the
                                        ' loop stores the final version of the same value.
                                        StatCrew_Data_Field_Values.Item(aColumn.VariableNumber) = sStartValue
                                    End SyncLock
                                End If

                            Next

                            ' Stored so the next call can detect a change in list length and reset
                            ' the pointer.
                            iLastListCount_Blocks = aColumn.ItemList.Count

                            SyncLock StatCrew_Data_Field_Values
                                StatCrew_Data_Field_Values.Item(aColumn.VariableNumber) = sStartValue
                            End SyncLock

                        Else ' We have LESS than BLOCK SIZE of Rows BLOCKS, just show all
                            ' The list fits within one block: all non-null rows are joined in
                            ' order, no paging is done and the pointer is not reset.
                            Dim sVal As String = ""
                            sStartValue = ""
                            For Each sVal In aColumn.ItemList
                                If sVal IsNot Nothing Then
                                    If String.IsNullOrEmpty(sStartValue) Then
                                        sStartValue = sVal
                                    Else
                                        sStartValue = sStartValue & vbNewLine & sVal
                                    End If
                                End If
                            Next

                            SyncLock StatCrew_Data_Field_Values
                                StatCrew_Data_Field_Values.Item(aColumn.VariableNumber) = sStartValue
                            End SyncLock
                        End If
                    Else
                        SyncLock StatCrew_Data_Field_Values
                            ' A column with no rows clears its slot, so stale rows from an earlier
                            ' parse are not left on display.
                            StatCrew_Data_Field_Values.Item(aColumn.VariableNumber) = ""
                        End SyncLock
                    End If
                End If
            End If
        Next

        ' After the loop, iLastGET is one past the last row read. With block size 5 and 12 rows,
        ' the pointer goes 1, 6, 11 and then back to 1, because 12 is less than 16. If no column
        ' took the paging branch, iLastGET is still 0 and the pointer advances anyway.
        If aColumn IsNot Nothing Then
            If aColumn.ItemList IsNot Nothing Then
                If aColumn.ItemList.Count >= iLastGET Then
                    iLastPointer_Blocks += iBlockSize_Blocks
                Else
                    'massage needed or reset
                    iLastPointer_Blocks = 1
                End If
            End If
        End If
    End Sub

#End Region

#Region "Read from SRC to LC"

    ''' <summary>
    ''' Reparses the existing local copy without downloading. It always calls ParseXML, whatever
    ''' DataSRC_TypeJSON says. SetSelectedPlayerFromRoster uses this so a new home player's stats
    ''' show without waiting for the source to change.
    ''' </summary>
    Private Sub bgWorker_ParseLocalAgain(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        SetLabelText_ThreadSafe(lblStatus, "ReReading Local XML")
        Dim bParseOK As Boolean = False

        bParseOK = ParseXML()


        If bParseOK Then
            e.Result = LastError.NoError
        Else
            ' Clearing the date makes GetSRCXmlDate report a change on the next poll, so a failed
            ' parse is followed by a fresh copy.
            _LastReadWriteDate = DateTime.MinValue
            e.Result = LastError.ParseError
        End If
    End Sub

    ''' <summary>
    ''' The full poll: read the source date, copy when it changed, parse as JSON or XML, and for XML
    ''' rebuild both rosters. e.Result carries a LastError to bgWorker_RunWorkerCompleted.
    ''' </summary>
    Private Sub bgWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        SetLabelText_ThreadSafe(lblStatus, "Background Process Started.")

        Dim bCopyOK As Boolean = False
        Dim sdt As DateTime
        bCopyOK = GetSRCXmlDate(sdt)
        ' A DateTime that is never assigned equals MinValue, so a failed FTP date read lands here
        ' just like a missing mapped file.
        If (sdt = DateTime.MinValue) Then
            _LastReadWriteDate = DateTime.MinValue
            e.Result = LastError.CopyError
            Exit Sub
        End If

        ' A False result with a valid date means the source is unchanged. e.Result then stays
        ' unset, and the completion handler treats it as NotSet: LEDs unchanged and no
        ' ReadyForReading.
        If bCopyOK Then
            If CopySRC_XML() Then
                If xpDS.DataSRC_TypeJSON Then
                    If ParseJSON() Then
                        e.Result = LastError.NoError
                        ' The date is recorded only after a successful parse, so the same source
                        ' version is fetched again after any failure.
                        _LastReadWriteDate = sdt
                        Exit Sub
                    Else
                        _LastReadWriteDate = DateTime.MinValue
                        e.Result = LastError.ParseError
                        Exit Sub
                    End If
                Else
                    If ParseXML() Then
                        e.Result = LastError.NoError
                        _LastReadWriteDate = sdt
                        ' Rosters are rebuilt only on the XML path and only after a good parse,
                        ' both reading the same local copy.
                        BuildRoster_XML(True)
                        BuildRoster_XML(False)

                        Exit Sub
                    Else
                        _LastReadWriteDate = DateTime.MinValue
                        e.Result = LastError.ParseError
                        Exit Sub
                    End If
                End If
            Else
                _LastReadWriteDate = DateTime.MinValue
                e.Result = LastError.CopyError
            End If
        End If
    End Sub

#End Region

#Region "Thread-Safe Label"

    Public Delegate Sub SetLabelText_Delegate(ByVal Label As Label, ByVal text As String)
    ''' <summary>
    ''' When called from a worker thread, re-enters itself on the UI thread through the control's
    ''' BeginInvoke and returns without waiting. BeginInvoke fails if the window handle does not
    ''' exist yet, and the empty catch drops the update in that case.
    ''' </summary>
    Private Sub SetLabelText_ThreadSafe(ByVal Label As Label, ByVal text As String)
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

    Public Delegate Sub HideLabel_Delegate(ByVal Label As Label, ByVal state As Boolean)
    ''' <summary>
    ''' Sets Visible to the given state, marshalled the same way as SetLabelText_ThreadSafe, so True
    ''' shows the label.
    ''' </summary>
    Private Sub HideLabel_ThreadSafe(ByVal Label As Label, ByVal state As Boolean)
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

#Region "Deserialize/Serialize Headshot Rosters"

    ''' <summary>
    ''' Loads the home and visitor headshot rosters from MediaDir\headshots. A missing file leaves
    ''' the current roster object as it is, and a failed home load stops before the visitor file is
    ''' read.
    ''' </summary>
    Private Sub DeserializeHeadshotRoster()
        Dim sHEadShotXMLPath_HomeTeamHeads As String = ""
        Dim sHEadShotXMLPath_VisitorTeamHeads As String = ""

        ' Adds the separator only when MediaDir lacks a trailing backslash, so both forms give the
        ' same path.
        If MediaDir.EndsWith("\") Then
            sHEadShotXMLPath_HomeTeamHeads = MediaDir & "headshots\hometeamheads.hds"
            sHEadShotXMLPath_VisitorTeamHeads = MediaDir & "headshots\visitorteamheads.hds"
        Else
            sHEadShotXMLPath_HomeTeamHeads = MediaDir & "\headshots\hometeamheads.hds"
            sHEadShotXMLPath_VisitorTeamHeads = MediaDir & "\headshots\visitorteamheads.hds"
        End If

        If IO.File.Exists(sHEadShotXMLPath_HomeTeamHeads) Then
            If Not DeSerializeXmlData(sHEadShotXMLPath_HomeTeamHeads, clsHomeHeads) Then
                LOG.AddMSG("Failed to deserialize Home headshots XML", True)
                Exit Sub
            End If
        End If

        If IO.File.Exists(sHEadShotXMLPath_VisitorTeamHeads) Then
            If Not DeSerializeXmlData(sHEadShotXMLPath_VisitorTeamHeads, clsVisitorHeads) Then
                LOG.AddMSG("Failed to deserialize Visitor headshots XML", True)
            End If
        End If
    End Sub

#End Region

#Region "Functions"

    ''' <summary>
    ''' Loads the definition into xpDS, then rebuilds the description and default-value lists and
    ''' drops the result columns. Only variables with a non-empty description get a slot. ParseXML
    ''' counts every non-null variable, so the two indexes line up only when each non-null variable
    ''' has a description.
    ''' </summary>
    Private Function DeserializeDefinitionClass() As Boolean
        If myXPathDef <> "" And IO.File.Exists(myXPathDef) Then
            Try
                If Not DeSerializeXmlData(myXPathDef, xpDS) Then
                    LOG.AddMSG("DeserializeDefinitionClass Failed", True)
                    Return False
                End If

                If StatCrew_Data_Field_Desc IsNot Nothing Then
                    If StatCrew_Data_Field_Desc.Count > 0 Then
                        SyncLock StatCrew_Data_Field_Desc
                            StatCrew_Data_Field_Desc.Clear()
                        End SyncLock
                    End If
                End If

                If StatCrew_Data_Field_Values IsNot Nothing Then
                    If StatCrew_Data_Field_Values.Count > 0 Then
                        SyncLock StatCrew_Data_Field_Values
                            StatCrew_Data_Field_Values.Clear()
                        End SyncLock
                    End If
                End If
                SyncLock myResultColumnsLock
                    ' Stale columns from the previous definition would otherwise keep paging rows
                    ' into slots that now mean something else.
                    myResultColumns = Nothing
                End SyncLock

                If xpDS IsNot Nothing Then
                    ' The definition's description becomes the control's caption.
                    SetLabelText_ThreadSafe(lblStatCrew, xpDS.DataSRCDescription)
                    Dim variable As New clsXPathDataSRC.clsXPathVBL
                    Dim iVar As Integer = 0
                    For Each variable In xpDS.XPathVBL
                        If variable IsNot Nothing Then
                            If Not (String.IsNullOrEmpty(variable.VBLDesc)) Then
                                SyncLock StatCrew_Data_Field_Desc
                                    StatCrew_Data_Field_Desc.Add(variable.VBLDesc)
                                End SyncLock

                                SyncLock StatCrew_Data_Field_Values
                                    StatCrew_Data_Field_Values.Add(variable.VBLDefaultValue)
                                End SyncLock

                                iVar += 1
                            End If
                        End If
                    Next
                    variable = Nothing
                    iVar = 0
                End If

                ' Any exception during loading or list rebuilding ends in False, and the callers
                ' then do not start the poll timer.
                If xpDS IsNot Nothing Then
                    Return True
                End If
            Catch ex As Exception
                Return False
            End Try
        End If
        Return False
    End Function

    ''' <summary>
    ''' Opens the headshot editor on the current home roster and the roster names. On OK or Yes, it
    ''' takes the edited roster and writes it to hometeamheads.hds.
    ''' </summary>
    Public Sub EditHomeHeadshots()
        If HomeRoster Is Nothing Then Exit Sub
        If Me Is Nothing Or Me.IsDisposed Then Exit Sub

        Using dlgSLEHE As New diaHeadshotEditor
            dlgSLEHE.Initialize_LoadHeads(clsHomeHeads, True, HomeRoster)

            Dim dr As DialogResult = dlgSLEHE.ShowDialog(Me)
            If dr = Windows.Forms.DialogResult.OK Or dr = Windows.Forms.DialogResult.Yes Then
                SyncLock clsHomeHeads
                    ' The editor's roster object replaces the field, so later searches and saves
                    ' use the edited version.
                    clsHomeHeads = dlgSLEHE.CurrentRoster
                    SaveRosterFile(True)
                End SyncLock
            End If
            dlgSLEHE.Close()
            dlgSLEHE.Dispose()
        End Using
    End Sub

    ''' <summary>
    ''' Same flow as EditHomeHeadshots for the visitor roster and visitorteamheads.hds, without the
    ''' empty-roster check.
    ''' </summary>
    Public Sub EditVisitorHeadshots()
        If Me Is Nothing Or Me.IsDisposed Then Exit Sub

        Using dlgSLEHE As New diaHeadshotEditor
            dlgSLEHE.Initialize_LoadHeads(clsVisitorHeads, False, GuestRoster)
            Dim dr As DialogResult = dlgSLEHE.ShowDialog(Me)

            If dr = Windows.Forms.DialogResult.OK Or dr = Windows.Forms.DialogResult.Yes Then
                SyncLock clsVisitorHeads
                    clsVisitorHeads = dlgSLEHE.CurrentRoster
                    SaveRosterFile(False)
                End SyncLock
            End If
            dlgSLEHE.Close()
            dlgSLEHE.Dispose()
        End Using
    End Sub

    ''' <summary>
    ''' Searches MediaDir\headshots\home or \visitor and all subfolders, in this order: the literal
    ''' name, first and last name combinations of the bracket-stripped name, the bracketed ID, then
    ''' any file name containing that ID. A hit is accepted only if IsValidFile passes. With no hit,
    ''' ImagePath is left unchanged, and it is cleared only for a blank name.
    ''' </summary>
    Public Sub SearchHeadshotDirForThisName(ByVal SearchPlayerName As String, ByRef ImagePath As String, ByVal IsHomeTeam As Boolean)
        Dim sTargetDirectory As String = MediaDir
        If Not sTargetDirectory.EndsWith("\") Then
            sTargetDirectory = sTargetDirectory & "\"
        End If

        If IsHomeTeam Then
            sTargetDirectory = sTargetDirectory & "headshots\home"
        Else
            sTargetDirectory = sTargetDirectory & "headshots\visitor"
        End If

        SearchPlayerName = SearchPlayerName.Trim

        If Not (SearchPlayerName = "") Then


            'need to check for name in brackets here as we want to search subsequent streams for whatever is in the brackets
            ' AND then for the "Player Name" is good do it again coz' it's easier
            Dim sFilePath As String = ""

            ' First Try NAME LITERAL
            SearchForName_Literal(sTargetDirectory, SearchPlayerName, sFilePath)
            If Not String.IsNullOrEmpty(sFilePath) Then
                If (IsValidFile(sFilePath)) Then
                    ImagePath = sFilePath
                    Exit Sub
                End If
            End If

            Dim sNameAsID As String = ""
            ' SearchPlayerName is rewritten in place: "Smith,John [1234]" becomes "John Smith" and
            ' sNameAsID becomes "1234". Names without brackets pass through unchanged.
            NameHandler_Brackets(SearchPlayerName, sNameAsID)

            ' Next Try Combinations 
            SearchForName_FirstLast(sTargetDirectory, SearchPlayerName, sFilePath)


            If Not String.IsNullOrEmpty(sFilePath) Then
                If (IsValidFile(sFilePath)) Then
                    ImagePath = sFilePath
                    Exit Sub
                End If
            End If

            ' Now we do the ID search as we have EXHAUSTED the first/last combinations
            '  'sNameAS ID is the actual value
            If sNameAsID.Trim <> "" Then


                SearchForName_Literal(sTargetDirectory, sNameAsID, sFilePath)


                If Not String.IsNullOrEmpty(sFilePath) Then
                    If (IsValidFile(sFilePath)) Then
                        ImagePath = sFilePath
                        Exit Sub
                    End If
                End If

                ' Or Finally try name containing
                SearchForName_Containing(sTargetDirectory, sNameAsID, sFilePath)


                If Not String.IsNullOrEmpty(sFilePath) Then
                    If (IsValidFile(sFilePath)) Then
                        ImagePath = sFilePath
                        Exit Sub
                    End If
                End If
            End If

        Else
            ImagePath = ""
        End If
    End Sub

    ''' <summary>
    ''' Accepts an existing file with a .jpg, .jpeg, .bmp or .png extension, in any case. Other
    ''' existing files are logged and rejected.
    ''' </summary>
    Private Function IsValidFile(ByVal sFilePath) As Boolean
        If System.IO.File.Exists(sFilePath) Then
            Dim fi As IO.FileInfo = Nothing
            Try
                fi = New IO.FileInfo(sFilePath)
            Catch ex As Exception
                fi = Nothing
            End Try
            If fi Is Nothing Then Return False
            If (fi.Extension.ToLower.Trim = ".jpg" Or _
            fi.Extension.ToLower.Trim = ".jpeg" Or _
            fi.Extension.ToLower.Trim = ".bmp" Or _
            fi.Extension.ToLower.Trim = ".png") Then

                Return True
            Else
                LOG.AddMSG("Searching for selected player headshot, returned file was not a supported image", True)
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Splits the name into first and last parts. A comma wins over a space: "Smith, John" and
    ''' "John Smith" both give first "John" and last "Smith". With spaces, only the first two words
    ''' are used, so "Anna Lee Park" gives first "Anna" and last "Lee". It then tries "John Smith",
    ''' "JohnSmith" and "Smith_John" as literal file names.
    ''' </summary>
    Private Sub SearchForName_FirstLast(ByVal sDIR As String, ByVal sSearchName As String, ByRef sReturnPath As String)
        Dim sFN As String = ""
        Dim sLN As String = ""

        Dim sSearch As String = ""
        If sSearchName.Contains(",") Then
            'need to check for name in brackets here as we want to search subsequent streams for whatever is in the brackets
            ' AND then for the "Player Name" is good do it again coz' it's easier
            Dim parts() As String = sSearchName.Split(",")
            If parts IsNot Nothing Then
                If parts.Length >= 2 Then
                    ' parts should be [LastName, FirstName]
                    sFN = parts(1).Trim
                    sLN = parts(0).Trim
                End If
            End If
        ElseIf sSearchName.Contains(" ") Then
            'need to check for name in brackets here as we want to search subsequent streams for whatever is in the brackets
            ' AND then for the "Player Name" is good do it again coz' it's easier
            Dim parts() As String = sSearchName.Split(" ")
            If parts IsNot Nothing Then
                If parts.Length >= 2 Then
                    ' parts should be [FirstName, LastName]
                    sFN = parts(0).Trim
                    sLN = parts(1).Trim
                End If
            End If
        End If

        ' RE CHECK for id in first name:
        If sFN.Contains("[") Then
            Dim pNUM As String = ""
            NameHandler_Brackets(sFN, pNUM)
        End If

        ' RE CHECK for id in last name:
        If sLN.Contains("[") Then
            Dim pNUM As String = ""
            NameHandler_Brackets(sLN, pNUM)
        End If

        Dim sRtnPth As String = ""
        Dim sHeadShotName As String = ""

        ' With only one usable part, such as a one-word name, the whole search name is tried
        ' literally instead.
        If sFN.Trim() <> "" And sLN.Trim() <> "" Then
            sHeadShotName = sFN & " " & sLN
            SearchForName_Literal(sDIR, sHeadShotName, sRtnPth)
            If sRtnPth.Trim <> "" Then
                sReturnPath = sRtnPth
                Exit Sub
            End If

            sHeadShotName = sFN & sLN
            SearchForName_Literal(sDIR, sHeadShotName, sRtnPth)
            If sRtnPth.Trim <> "" Then
                sReturnPath = sRtnPth
                Exit Sub
            End If

            sHeadShotName = sLN & "_" & sFN
            SearchForName_Literal(sDIR, sHeadShotName, sRtnPth)
            If sRtnPth.Trim <> "" Then
                sReturnPath = sRtnPth
                Exit Sub
            End If
        Else

            sHeadShotName = sSearchName
            SearchForName_Literal(sDIR, sHeadShotName, sRtnPth)
            If sRtnPth.Trim <> "" Then
                sReturnPath = sRtnPth
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Matches files named exactly sSearchName with any extension, in sDIR and all subfolders, and
    ''' returns the first entry found. A missing folder or bad pattern throws inside GetFiles, which
    ''' is turned into an empty result.
    ''' </summary>
    Private Sub SearchForName_Literal(ByVal sDIR As String, ByVal sSearchName As String, ByRef sReturnPath As String)

        Dim aFiles() As String = Nothing

        Try
            aFiles = System.IO.Directory.GetFiles(sDIR, (sSearchName & ".*"), System.IO.SearchOption.AllDirectories)
        Catch ex As Exception
            aFiles = Nothing
        End Try

        If aFiles Is Nothing Then
            sReturnPath = ""
            Exit Sub
        Else
            If aFiles.Length > 0 Then
                sReturnPath = aFiles(0)
            Else
                sReturnPath = ""
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same as the literal search, but the pattern "*name*.*" matches any file whose name contains
    ''' the text, for example every file with "1234" in its name.
    ''' </summary>
    Private Sub SearchForName_Containing(ByVal sDIR As String, ByVal sSearchName As String, ByRef sReturnPath As String)
        Dim aFiles() As String = Nothing

        Try
            aFiles = System.IO.Directory.GetFiles(sDIR, ("*" & sSearchName & "*.*"), System.IO.SearchOption.AllDirectories)
        Catch ex As Exception
            aFiles = Nothing
        End Try

        If aFiles Is Nothing Then
            sReturnPath = ""
            Exit Sub
        Else
            If aFiles.Length > 0 Then
                sReturnPath = aFiles(0)
            Else
                sReturnPath = ""
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only the first "[" and the first "]" are used, and the bracketed ID is cut out of the name.
    ''' "[1234]Smith,John" and "Smith,John [1234]" give ID "1234" and name "John Smith".
    ''' </summary>
    Private Sub NameHandler_Brackets(ByRef SearchPlayerName As String, Optional ByRef sPlyID As String = "")
        ' ok so we can handle cases where the "Name" of the Player is in fact "Player ID" in the HeadshotDIR
        ' the pattern should be 
        '      Last Name, First Name [ID.ext]
        ' so the "PLAYER NAME" should be "First Name Last Name"

        ' But lets make it even easier. Let's assume IF the name contains brackets then
        ' then it must be the option that the PlayerNAME passed as string SearchPlayerName contains
        ' the PlyerID (Number between brackets [#####]) and the Player's name is ALWAYS in LastNAME GAP FirstNAME

        ' so lets build our SplayNAME as FIRSTNAME GAP LASTNAME
        ' USING a ', ' BROKEN INTO TWO PARTS and swapped over
        ' PLUS we will ISOLATE into a new variable string the PlayerID

        If SearchPlayerName.Contains("[") And SearchPlayerName.Contains("]") Then
            ' IndexOf finds the first "[" and the first "]", so only the first bracket pair
            ' counts.
            Dim firstBracket As Integer = SearchPlayerName.IndexOf("[")
            Dim lastBracket As Integer = SearchPlayerName.IndexOf("]")
            ' When "]" comes before "[", the name and ID are left as they were passed in.
            If lastBracket > firstBracket Then
                ' we should be able to get a sub for the players ID
                Try
                    ' The length lastBracket - firstBracket - 1 covers only the text between the
                    ' brackets. For "[12]" that is 4 - 0 - 1 = 3... with "]" at index 3 it is 2
                    ' characters, "12".
                    sPlyID = SearchPlayerName.Substring((firstBracket + 1), (lastBracket - firstBracket - 1))
                Catch ex As Exception
                    sPlyID = String.Empty
                End Try

                ' and then remove BrackETED NUMBER from name
                Try
                    ' The removal count includes both brackets, and Trim removes the space that
                    ' was next to them.
                    SearchPlayerName = SearchPlayerName.Remove(firstBracket, (lastBracket - firstBracket + 1)).Trim
                Catch ex As Exception
                    SearchPlayerName = String.Empty
                End Try

                'OK NOW the Player is NOT brakCet than we can use his name
                If SearchPlayerName.Contains(",") Then
                    ''"Player Names" are ONLY in this form if they are present in the CrewHeads
                    ''and sreched with "," that is in the form of LN,FN 
                    Dim parts() As String = SearchPlayerName.Split(",")


                    If parts IsNot Nothing Then
                        ' Only an exact two-part split is reordered, so "Smith,John,Jr" is left as
                        ' it is. The pieces are not trimmed, so any space after the comma stays at
                        ' the front of the result.
                        If parts.Length = 2 Then
                            ' parts should be [LastName, FirstName]

                            'So we will reconstruct
                            SearchPlayerName = parts(1) & " " & parts(0)
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Gets the headshotfile for the selected player
    ''' if the search cannot be arranged to give a result then nothing is returned in ImagePath (optimisation)
    ''' </summary>
    ''' <param name="SearchPlayerName">Name to search for</param>
    ''' <param name="ImagePath">returned file name</param>
    ''' <param name="IsHomeTeam">Search home or visitor list</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SearchRosterForThisName(ByVal SearchPlayerName As String, ByRef ImagePath As String, ByVal IsHomeTeam As Boolean) As Boolean
        ' Matches the name exactly, ignoring case and surrounding spaces, against the selected
        ' team's roster. The first match wins and its stored path is returned even if empty. On a
        ' miss, ImagePath is not touched.
        If IsHomeTeam Then
            If clsHomeHeads IsNot Nothing Then
                If clsHomeHeads._players IsNot Nothing Then
                    For Each ply As clsStatCrewRoster.Players In clsHomeHeads._players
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
                    For Each ply As clsStatCrewRoster.Players In clsVisitorHeads._players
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
    ''' Writes the team's roster object to the same hometeamheads.hds or visitorteamheads.hds path
    ''' that DeserializeHeadshotRoster reads, so edits are picked up on the next StartTimer or
    ''' ForceReload.
    ''' </summary>
    Private Function SaveRosterFile(ByVal IsHomeTeam As Boolean) As Boolean
        Dim sTHeadShotXMLPath_FULL As String = ""
        Dim bGood As Boolean = False
        Dim sHSDIR As String = "headshots"

        ' The leading separator is added only when MediaDir lacks a trailing backslash, which
        ' matches the path building in DeserializeHeadshotRoster.
        If Not MediaDir.EndsWith("\") Then
            sHSDIR = "\" & sHSDIR
        End If

        If IsHomeTeam Then
            sTHeadShotXMLPath_FULL = MediaDir & sHSDIR & "\hometeamheads.hds"
            bGood = SerializeXmlData(sTHeadShotXMLPath_FULL, clsHomeHeads)
        Else
            sTHeadShotXMLPath_FULL = MediaDir & sHSDIR & "\visitorteamheads.hds"
            bGood = SerializeXmlData(sTHeadShotXMLPath_FULL, clsVisitorHeads)
        End If

        Return bGood
    End Function

    ''' <summary>
    ''' Returns True when a copy is needed, meaning the source timestamp differs from the last
    ''' successfully parsed one. The URL type has no timestamp and reports Now, so every poll
    ''' downloads and parses again. On a mapped read failure SRCMod is set to MinValue. On FTP
    ''' failure and for an unknown type it is left as the caller passed it.
    ''' </summary>
    Private Function GetSRCXmlDate(ByRef SRCMod As DateTime) As Boolean
        Select Case _srctype
            Case XMLSrcType.MappedDrive
                If GetModDateMapped(SRCMod) Then
                    If DateTime.Compare(_LastReadWriteDate, SRCMod) <> 0 Then
                        SetLabelText_ThreadSafe(lblStatus, "HDD: Last<>SRC File Date " & SRCMod)
                        Return True
                    Else
                        SetLabelText_ThreadSafe(lblStatus, "HDD: Last=SRC File Date " & SRCMod)
                        Return False
                    End If
                Else
                    SetLabelText_ThreadSafe(lblStatus, "Mapped Get Mod ERROR")
                    SRCMod = DateTime.MinValue
                    Return False
                End If

            Case XMLSrcType.FTPServer
                If GetModDateFTP(SRCMod) Then
                    If DateTime.Compare(_LastReadWriteDate, SRCMod) <> 0 Then
                        SetLabelText_ThreadSafe(lblStatus, "FTP: Last<>SRC File Date " & SRCMod)
                        Return True
                    Else
                        SetLabelText_ThreadSafe(lblStatus, "FTP: Last=SRC File Date " & SRCMod)
                        Return False
                    End If
                Else
                    SetLabelText_ThreadSafe(lblStatus, "FTP: Get Mod ERROR")
                End If
                Return False
            Case XMLSrcType.URL
                SRCMod = Now()
                Return True
            Case Else
                Return False
        End Select
    End Function

    Private Function GetModDateFTP(ByRef SRCModDate As DateTime) As Boolean
        Dim bError As Boolean = False
        If String.IsNullOrEmpty(myXMLSrc) Then Return False
        If String.IsNullOrEmpty(_FTPPassword) Then Return False
        If String.IsNullOrEmpty(_FTPUsername) Then Return False

        Dim FilenameRemote As Uri = Nothing
        Try
            FilenameRemote = New Uri(myXMLSrc)
            If FilenameRemote.Scheme <> Uri.UriSchemeFtp Then
                bError = True
            End If
        Catch ex As Exception
            bError = True
        End Try

        If bError Then
            Return False
        End If

        Try
            Dim ftp As System.Net.FtpWebRequest = CType(System.Net.FtpWebRequest.Create(FilenameRemote), System.Net.FtpWebRequest)
            ftp.Credentials = New System.Net.NetworkCredential(_FTPUsername, _FTPPassword)
            ftp.KeepAlive = False
            ftp.UseBinary = True
            ftp.Method = System.Net.WebRequestMethods.Ftp.GetDateTimestamp
            Dim ServerDateModified As DateTime
            ServerDateModified = CType(ftp.GetResponse, System.Net.FtpWebResponse).LastModified
            SRCModDate = ServerDateModified
        Catch ex As Exception
            bError = True
        End Try

        If bError Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Uses the file's LastWriteTime. A blank or missing path sets MinValue and returns False,
    ''' which bgWorker_DoWork reports as a copy error.
    ''' </summary>
    Private Function GetModDateMapped(ByRef SRCModDate As DateTime) As Boolean
        Dim bError As Boolean = False
        If Not (myXMLSrc = "") And IO.File.Exists(myXMLSrc) Then
            Dim fi As IO.FileInfo = Nothing
            Try
                fi = New IO.FileInfo(myXMLSrc)
                If fi IsNot Nothing Then
                    SRCModDate = fi.LastWriteTime
                End If
            Catch ex As Exception
                bError = True
            End Try
            If bError Then
                Return False
            End If

            Return True
        Else
            SRCModDate = DateTime.MinValue
            Return False
        End If
    End Function

    ''' <summary>
    ''' Picks the copy method from _srctype. NotSelected, or any failed copy, gives False.
    ''' </summary>
    Private Function CopySRC_XML() As Boolean
        Select Case _srctype
            Case XMLSrcType.FTPServer
                If CopyViaFTP() Then
                    Return True
                End If
            Case XMLSrcType.MappedDrive
                If CopyViaMapped() Then
                    Return True
                End If
            Case XMLSrcType.URL
                If CopyViaHTTP() Then
                    Return True
                End If
        End Select
        Return False
    End Function

    Private Function CopyViaFTP() As Boolean
        If String.IsNullOrEmpty(myXMLSrc) Then Return False
        If String.IsNullOrEmpty(_FTPPassword) Then Return False
        If String.IsNullOrEmpty(_FTPUsername) Then Return False
        If String.IsNullOrEmpty(LocalCopyPath) Then Return False

        Dim FTPSRC As Uri = Nothing
        Try
            FTPSRC = New Uri(myXMLSrc)
        Catch ex As Exception
            FTPSRC = Nothing
        End Try
        If FTPSRC Is Nothing Then
            Return False
        End If

        If FTPSRC.Scheme <> Uri.UriSchemeFtp Then
            Return False
        End If

        Dim request As System.Net.FtpWebRequest = Nothing
        Dim bError As Boolean = False

        Try
            SetLabelText_ThreadSafe(lblStatus, "FTP: Getting Request...")
            request = CType(Net.WebRequest.Create(FTPSRC), System.Net.FtpWebRequest)
        Catch ex As Exception
            SetLabelText_ThreadSafe(lblStatus, "FTP: ERROR Getting Request")
            request = Nothing
            bError = True
        End Try

        If bError Then
            Return False
        End If

        Try
            request.Credentials = New Net.NetworkCredential(_FTPUsername, _FTPPassword)
        Catch ex As Exception
            If Not (String.IsNullOrEmpty(ex.Message)) Then
                Return False
            End If
        End Try

        If bError Then
            Return False
        End If

        request.KeepAlive = False
        request.UseBinary = True
        request.Method = Net.WebRequestMethods.Ftp.DownloadFile

        Dim response As Net.FtpWebResponse = Nothing
        Try
            response = CType(request.GetResponse(), System.Net.FtpWebResponse)
        Catch ex As Exception
            bError = True
        End Try

        If bError Then
            Return False
        End If

        ' The request is no longer needed once the response is held.
        request = Nothing

        Dim responseStream As IO.Stream = Nothing
        Dim reader As IO.StreamReader = Nothing
        Dim writer As IO.StreamWriter = Nothing

        Try
            responseStream = response.GetResponseStream()

            reader = New IO.StreamReader(responseStream, System.Text.Encoding.UTF8)


            If Not reader Is Nothing Then
                ' The second argument False makes the writer overwrite the local copy instead of
                ' appending to it.
                writer = New IO.StreamWriter(LocalCopyPath, False)
                writer.Write(reader.ReadToEnd)
            End If
            SetLabelText_ThreadSafe(lblStatus, "FTP: File Downloaded.")
        Catch ex As Exception
            SetLabelText_ThreadSafe(lblStatus, "FTP: ERROR File Downloaded.")
            If Not reader Is Nothing Then
                reader.Close()
                reader.Dispose()
                reader = Nothing
            End If
            If Not response Is Nothing Then
                response.Close()
                response = Nothing
            End If
            If Not writer Is Nothing Then
                writer.Close()
                writer.Dispose()
                writer = Nothing
            End If
            If Not responseStream Is Nothing Then
                responseStream.Close()
                responseStream.Dispose()
                responseStream = Nothing
            End If

            bError = True
        End Try

        If bError Then
            Return False
        End If

        If Not reader Is Nothing Then
            reader.Close()
            reader.Dispose()
            reader = Nothing
        End If
        If Not response Is Nothing Then
            response.Close()
            response = Nothing
        End If
        If Not writer Is Nothing Then
            writer.Close()
            writer.Dispose()
            writer = Nothing
        End If
        If Not responseStream Is Nothing Then
            responseStream.Close()
            responseStream.Dispose()
            responseStream = Nothing
        End If

        Return True
    End Function
    ''' <summary>
    ''' Copies the source file over the local copy. Any IO error, such as the file being locked
    ''' while the source writes it, returns False.
    ''' </summary>
    Private Function CopyViaMapped() As Boolean

        If Not (myXMLSrc = "") And IO.File.Exists(myXMLSrc) And Not (LocalCopyPath = "") Then
            SetLabelText_ThreadSafe(lblStatus, "HDD: Getting File...")
            Try
                IO.File.Copy(myXMLSrc, LocalCopyPath, True)
                SetLabelText_ThreadSafe(lblStatus, "HDD: Done Getting File.")
                Return True
            Catch ex As Exception
                SetLabelText_ThreadSafe(lblStatus, "HDD: ERROR Getting File.")
                Dim estr As String = ex.Message
                Return False
            End Try
        End If
        Return False
    End Function

    ''' <summary>
    ''' Fetches the source with GET, sending credentials only when both the HTTP username and
    ''' password are set. A blank or whitespace-only body leaves the previous local copy in place
    ''' and still returns True, so the old data is parsed again.
    ''' </summary>
    Private Function CopyViaHTTP() As Boolean
        If Not (myXMLSrc = "") And Not (LocalCopyPath = "") Then
            SetLabelText_ThreadSafe(lblStatus, "HTTP: Getting File...")
            Try
                ' This property is process-wide, so the setting also applies to every later web
                ' request the application makes.
                System.Net.ServicePointManager.SecurityProtocol = 3072

                Dim request As Net.WebRequest = Nothing
                Dim responseStream As System.IO.Stream = Nothing

                request = Net.WebRequest.Create(myXMLSrc)

                If Not String.IsNullOrEmpty(_HTTPUsername) And Not String.IsNullOrEmpty(_HTTPPassword) Then
                    request.PreAuthenticate = True

                    Dim tnw As New System.Net.NetworkCredential(_HTTPUsername, _HTTPPassword)
                    request.Credentials = tnw
                End If


                request.Method = "GET"
                Dim response As Net.WebResponse = Nothing
                Try
                    response = request.GetResponse()
                    ' The cast succeeds only for HTTP responses. Any other scheme ends in the
                    ' catch below and returns False.
                    Console.WriteLine(CType(response, Net.HttpWebResponse).StatusDescription)

                    responseStream = response.GetResponseStream()

                    Dim reader As New IO.StreamReader(responseStream)
                    Dim strResponse As String = reader.ReadToEnd()
                    reader.Close()
                    reader.Dispose()
                    responseStream.Close()
                    responseStream = Nothing

                    response.Close()
                    request = Nothing

                    If Not (String.IsNullOrEmpty(strResponse.Trim)) Then
                        ' The old copy is deleted first, so a failed delete returns False before
                        ' anything is written.
                        If IO.File.Exists(LocalCopyPath) Then
                            Try
                                IO.File.Delete(LocalCopyPath)
                            Catch ex As Exception
                                Return False
                            End Try
                        End If
                        IO.File.WriteAllText(LocalCopyPath, strResponse)

                        strResponse = Nothing

                        Dim finfo = New IO.FileInfo(LocalCopyPath)
                        ' A file written with zero length returns False, which bgWorker_DoWork
                        ' reports as a copy error.
                        If (finfo.Length > 0) Then
                            Return True
                        Else
                            Return False
                        End If
                    End If

                    Return True

                Catch ex As Exception
                    If Not ex.Message Is Nothing Then
                        LOG.AddMSG(ex.Message, False)
                    End If
                    Return False
                Finally
                    If response IsNot Nothing Then response.Close()
                End Try

            Catch ex As Exception
                SetLabelText_ThreadSafe(lblStatus, "HTTP: ERROR Getting File.")
                Dim estr As String = ex.Message
                Return False
            End Try

        End If
        Return False
    End Function

    ''' <summary>
    ''' A name holding the quote character that encloses the token is written as a concat()
    ''' expression, e.g. O'Brien in a token quoted with ' gives concat('O', "'", 'Brien').
    ''' </summary>
    Private Function ReplacePlayerTag(ByVal sPath As String, ByVal sTag As String, ByVal sName As String) As String
        Dim iPos As Integer = sPath.IndexOf(sTag)
        ' A tag at the very start or end cannot be enclosed in quotes, so it gets a plain replace.
        ' When the tag is absent, IndexOf gives -1 and the replace does nothing.
        If iPos < 1 OrElse iPos + sTag.Length >= sPath.Length Then Return sPath.Replace(sTag, sName)
        Dim cQuote As Char = sPath(iPos - 1)
        ' Escaping is needed only when the same quote character sits on both sides of the tag and
        ' the name contains that character. Every other case is a plain substitution.
        If Not (cQuote = "'"c OrElse cQuote = """"c) OrElse sPath(iPos + sTag.Length) <> cQuote OrElse Not sName.Contains(cQuote) Then
            Return sPath.Replace(sTag, sName)
        End If
        ' The quote character itself is written as a literal wrapped in the other kind of quote.
        Dim sOther As String = If(cQuote = "'"c, """", "'")
        ' The name is split on the quote and the pieces are joined with ', "'", ' separators. So
        ' O'Neil's gives concat('O', "'", 'Neil', "'", 's'). Only occurrences of the tag enclosed
        ' by that quote are replaced.
        Return sPath.Replace(cQuote & sTag & cQuote, "concat(" & cQuote & String.Join(cQuote & ", " & sOther & cQuote & sOther & ", " & cQuote, sName.Split(cQuote)) & cQuote & ")")
    End Function

    ''' <summary>
    ''' Reads the whole local copy as one JSON object and, for each non-null variable, uses
    ''' VBLXPathSRC as a SelectToken path. Missing tokens become empty strings, and blank ones take
    ''' ReplaceNullStringWith. Player-tag substitution, leading-zero trimming, name splitting and
    ''' currency formatting are not applied on this path.
    ''' </summary>
    Private Function ParseJSON() As Boolean

        If Not (LocalCopyPath = "") And IO.File.Exists(LocalCopyPath) Then
            Dim fi As IO.FileInfo = Nothing
            Try
                fi = New IO.FileInfo(LocalCopyPath)
            Catch ex As Exception
                fi = Nothing
            End Try
            If fi IsNot Nothing Then
                If fi.Length <= 0 Then
                    Return False
                End If
            Else
                Return False
            End If
            fi = Nothing

        Else
            Return False
        End If

        Dim sJSON As String = String.Empty
        Try
            sJSON = IO.File.ReadAllText(LocalCopyPath)
        Catch ex As Exception
            sJSON = String.Empty
        End Try

        If String.IsNullOrEmpty(sJSON) Then
            Return False
        End If

        Dim bError As Boolean = False
        Dim JsonObject As New JObject
        Try
            ' A JSON array at the root does not cast to JObject and ends in False.
            JsonObject = CType(JsonConvert.DeserializeObject(sJSON), JObject)
        Catch ex As Exception
            bError = True
        End Try
        If bError Then
            Return False
        End If

        Dim RVar As New clsXPathDataSRC.clsXPathVBL
        Dim fVBL As Integer = 0

        If xpDS.XPathVBL Is Nothing Then Return False
        If xpDS.XPathVBL.Length <= 0 Then Return False

        For Each RVar In xpDS.XPathVBL
            If RVar IsNot Nothing Then
                Dim sXPath As String = RVar.VBLXPathSRC
                bError = False

                Try
                    Dim sVAL As String = ""
                    ' Casting a token that is an object or an array to String throws, which aborts
                    ' the whole parse.
                    sVAL = CType(JsonObject.SelectToken(sXPath), String)
                    If Not sVAL Is Nothing Then
                        If sVAL.Trim = "" Then
                            If Not RVar.ReplaceNullStringWith Is Nothing Then
                                sVAL = RVar.ReplaceNullStringWith
                            Else
                                sVAL = ""
                            End If
                        End If
                    Else
                        sVAL = New String("")
                    End If

                    ' Column variables write nothing here but still advance fVBL, keeping later
                    ' indexes aligned with ParseXML.
                    If (RVar.VBL_isColumnResult = False) Then
                        ' Add appends at the end, which is index fVBL only when Count equals fVBL.
                        ' With slots pre-filled by DeserializeDefinitionClass, the existing slot
                        ' is overwritten.
                        If Not StatCrew_Data_Field_Values.Count > fVBL Then
                            SyncLock StatCrew_Data_Field_Values
                                StatCrew_Data_Field_Values.Add(sVAL)
                            End SyncLock
                        Else
                            SyncLock StatCrew_Data_Field_Values
                                StatCrew_Data_Field_Values.Item(fVBL) = sVAL
                            End SyncLock
                        End If
                    End If

                    sVAL = Nothing

                Catch ex As XPathException
                    If Not ex.Message Is Nothing Then
                        If Not String.IsNullOrEmpty(ex.Message) Then
                        End If
                    End If
                    bError = True
                Catch ex As Exception
                    If Not ex.Message Is Nothing Then
                        If Not String.IsNullOrEmpty(ex.Message) Then
                        End If
                    End If
                    bError = True
                End Try

                ' The first variable that fails stops the parse. Values already written in this
                ' pass stay in the list.
                If bError Then
                    Return False
                End If

                fVBL += 1
            End If
        Next
        RVar = Nothing

        Return True
    End Function

    ''' <summary>
    ''' Loads the local copy as an XPathDocument and, for each non-null variable, substitutes the
    ''' selected player into player-stat paths and selects nodes. It reads a scalar or a list of
    ''' column rows, then trims leading zeros, replaces blanks, splits names and formats currency as
    ''' configured. Scalars go to StatCrew_Data_Field_Values at the variable's position, and columns
    ''' go to AddResultColumn. It finishes by setting the block-paging size, hold time and timer
    ''' state.
    ''' </summary>
    Private Function ParseXML() As Boolean
        If String.IsNullOrEmpty(LocalCopyPath) Then
            Return False
        ElseIf Not (IO.File.Exists(LocalCopyPath)) Then
            Return False
        Else
            Dim fi As IO.FileInfo = Nothing
            Try
                fi = New IO.FileInfo(LocalCopyPath)
            Catch ex As Exception
                fi = Nothing
            End Try
            If fi IsNot Nothing Then
                If fi.Length <= 0 Then
                    Return False
                End If
            Else
                Return False
            End If
            fi = Nothing
        End If

        Dim xpNav As XPathNavigator = Nothing
        Dim navResults As XPathNodeIterator
        Dim namespaceMgr As XmlNamespaceManager = Nothing
        Dim bError As Boolean

        bError = False
        Try
            ' The whole file is loaded at once. Malformed XML or a locked file makes the parse
            ' fail before any value changes.
            Dim xmlDoc As New XPathDocument(LocalCopyPath)
            xpNav = xmlDoc.CreateNavigator
            namespaceMgr = New XmlNamespaceManager(xpNav.NameTable)
        Catch ex As Exception
            bError = True
        End Try
        If bError Then
            Return False
        End If

        Dim RVar As New clsXPathDataSRC.clsXPathVBL
        Dim fVBL As Integer = 0

        If xpDS.XPathVBL Is Nothing Then Return False
        If xpDS.XPathVBL.Length <= 0 Then Return False

        ' This will throw an exception on incompatability.
        For Each RVar In xpDS.XPathVBL
            If RVar IsNot Nothing Then
                Dim sXPath As String = RVar.VBLXPathSRC

                ' SHORTCODE HACK
                If RVar.VBL_isPlayerStat Then
                    ' Substitution runs only for player-stat variables whose path contains both <
                    ' and >. The guest tag is checked first, and the replacement itself needs the
                    ' exact upper-case tag text.
                    If sXPath.Contains("<") And sXPath.Contains(">") Then
                        ' it CONATINS shortcode
                        If sXPath.ToUpper.Contains("GUESTPLAYER") Then
                            Dim sGuestPlayer As String = Me.xpDS.SelectedPlayer_GUEST.ToString.Trim
                            sXPath = ReplacePlayerTag(sXPath, "<GUESTPLAYER>", sGuestPlayer)

                        ElseIf sXPath.ToUpper.Contains("HOMEPLAYER") Then
                            Dim sHomePlayer As String = Me.xpDS.SelectedPlayer_HOME.ToString.Trim
                            sXPath = ReplacePlayerTag(sXPath, "<HOMEPLAYER>", sHomePlayer)
                        End If
                    End If
                End If

                Try
                    ' An invalid expression throws XPathException here, which aborts the whole
                    ' parse.
                    navResults = xpNav.Select(sXPath)
                    ' The first MoveNext positions the iterator on the first match, so
                    ' CurrentPosition is 1 when anything matched and 0 otherwise.
                    navResults.MoveNext()
                    Dim sVAL As String = ""

                    ' changes to check for column
                    If RVar.VBLXPathAttribute.Trim <> "" Then
                        ' A scalar attribute variable takes the attribute of the first match only.
                        If navResults.Count >= 1 And RVar.VBL_isColumnResult = False Then
                            sVAL = navResults.Current.GetAttribute(RVar.VBLXPathAttribute, namespaceMgr.DefaultNamespace)
                        Else
                            ' A column replaces its list with the matches, one or none as well.
                            If RVar.VBL_isColumnResult Then
                                Dim iC As Integer = 0
                                Dim sT As String = ""
                                Dim myItemsList As New List(Of String)
                                ' Walks all Count matches from the first, so the list length
                                ' equals the match count. A blank attribute becomes "-" so the row
                                ' still takes up a line in the paged block. sVAL ends up holding
                                ' the last row.
                                For iC = 0 To (navResults.Count - 1)
                                    sT = navResults.Current.GetAttribute(RVar.VBLXPathAttribute, namespaceMgr.DefaultNamespace)
                                    If sT.Trim = "" Then
                                        sT = "-"
                                    End If
                                    If Not String.IsNullOrEmpty(sT) Then
                                        myItemsList.Add(sT)
                                    End If

                                    navResults.MoveNext()
                                Next
                                sVAL = sT
                                ' Add Items to Column
                                If myItemsList IsNot Nothing Then
                                    AddResultColumn(fVBL, myItemsList)
                                End If
                            Else
                                ' Only a non-column attribute variable with no match uses the
                                ' definition default here. With an empty default it falls through
                                ' to ReplaceNullStringWith below.
                                If navResults.Count = 0 Then
                                    If Not (RVar.VBLDefaultValue = "") Then
                                        sVAL = RVar.VBLDefaultValue
                                    End If
                                End If
                            End If
                        End If
                    Else
                        ' At least one node matched.
                        If navResults.CurrentPosition > 0 Then
                            ' A non-column variable that matches two or more nodes gets no value
                            ' in this branch, so sVAL stays "" and ReplaceNullStringWith applies
                            ' below.
                            If navResults.Count = 1 And Not RVar.VBL_isColumnResult Then
                                sVAL = navResults.Current.Value.ToString
                            Else
                                ' MULTIVALUE:.. 
                                If RVar.VBL_isColumnResult Then
                                    Dim iC As Integer = 0
                                    Dim sT As String = ""
                                    Dim myItemsList As New List(Of String)
                                    For iC = 0 To (navResults.Count - 1)
                                        sT = navResults.Current.Value.ToString
                                        If sT.Trim = "" Then
                                            sT = "-"
                                        End If
                                        If Not String.IsNullOrEmpty(sT) Then
                                            myItemsList.Add(sT)
                                        End If
                                        navResults.MoveNext()
                                    Next
                                    sVAL = sT
                                    If sVAL.Trim = "" Then
                                        sVAL = "-"
                                    End If

                                    ' Add Items to Column
                                    If myItemsList IsNot Nothing Then
                                        AddResultColumn(fVBL, myItemsList)
                                    End If

                                End If
                            End If
                        Else
                            sVAL = ""
                            ' A column with no matches gets an empty list, which
                            ' ApplyResultsBlockMove turns into an empty slot.
                            If RVar.VBL_isColumnResult Then AddResultColumn(fVBL, New List(Of String))
                        End If
                    End If

                    If sVAL.Length >= 2 Then
                        If RVar.TrimLeadingZeros Then
                            ' One leading zero is swapped for a space, so the text keeps its
                            ' width: "07" becomes " 7" and "007" becomes " 07". "00" and
                            ' one-character values are left as they are.
                            If sVAL.StartsWith("0") And Not (sVAL.ToUpper = "00") Then
                                sVAL = sVAL.Substring(1, sVAL.Length - 1)
                                sVAL = " " & sVAL
                            End If
                        End If
                    End If

                    ' If STILL Nothing then use Default
                    If (sVAL.Trim = "") Then
                        If Not RVar.ReplaceNullStringWith Is Nothing Then
                            sVAL = RVar.ReplaceNullStringWith
                        Else
                            sVAL = ""
                        End If
                    End If

                    ' When neither isolate flag is set, sVAL keeps the value it has after the
                    ' helper call.
                    If RVar.VBL_ConvertToCamelCase = True Then
                        Dim sLName As String = ""
                        Dim sFName As String = ""
                        glob_ConvertToCamelCase(sVAL, sLName, sFName)
                        ' Isolate_LastNAME takes sLName and Isolate_FirstNAME takes sFName. If both
                        ' are set, sFName wins.
                        If RVar.Isolate_LastNAME = True Then
                            sVAL = sLName
                        End If
                        If RVar.Isolate_FirstNAME = True Then
                            sVAL = sFName
                        End If
                    End If

                    ' Put Number into Currency Format
                    If Not (RVar.VBL_FormatStringAs.Trim = "") Then
                        ' Only positive numeric text is formatted, using the current culture with
                        ' a leading zero digit and parentheses for negatives. Under en-US, "1500"
                        ' becomes "$1,500.00". Zero and negative values are left as plain text.
                        If (RVar.VBL_FormatStringAs.Trim.ToUpper = "CURRENCY") And IsNumeric(sVAL.Trim) Then
                            Dim iCur As Double = 0
                            Dim bErr As Boolean = False
                            Try
                                iCur = CDbl(sVAL.Trim)
                            Catch ex As Exception
                                bErr = True
                            End Try
                            If Not bErr And iCur > 0 Then
                                sVAL = FormatCurrency(iCur, , , TriState.True, TriState.True)
                            End If
                        End If
                    End If

                    ' Column slots are not written here. ApplyResultsBlockMove fills them, using
                    ' fVBL as their VariableNumber.
                    If (RVar.VBL_isColumnResult = False) Then
                        If Not StatCrew_Data_Field_Values.Count > fVBL Then
                            SyncLock StatCrew_Data_Field_Values
                                StatCrew_Data_Field_Values.Add(sVAL)
                            End SyncLock
                        Else
                            SyncLock StatCrew_Data_Field_Values
                                StatCrew_Data_Field_Values.Item(fVBL) = sVAL
                            End SyncLock
                        End If
                    End If

                    sVAL = Nothing


                Catch ex As XPathException
                    If Not ex.Message Is Nothing Then
                        If Not String.IsNullOrEmpty(ex.Message) Then
                        End If
                    End If
                    bError = True
                Catch ex As Exception
                    If Not ex.Message Is Nothing Then
                        If Not String.IsNullOrEmpty(ex.Message) Then
                        End If
                    End If
                    bError = True
                End Try

                If bError Then
                    Return False
                End If

                ' fVBL counts every non-null variable, column variables included, so each slot
                ' index is the variable's position among the non-null entries.
                fVBL += 1
            End If
        Next

        Dim bColumn_Exsists As Boolean = False

        ' The first column variable with both a positive hold time and a positive row count sets
        ' the paging values. If none qualifies, even when columns exist, paging is switched to
        ' _Disabled.
        For Each RVar In xpDS.XPathVBL
            If RVar.VBL_isColumnResult Then
                If xpDS.DefaultHoldTimeRowsInResultsTable > 0 And xpDS.DefaultNumberOfRowsInResultsTable > 0 Then
                    iBlockSize_Blocks = xpDS.DefaultNumberOfRowsInResultsTable
                    iHoldTimeSec_Blocks = xpDS.DefaultHoldTimeRowsInResultsTable
                    bColumn_Exsists = True
                    Exit For
                End If
            End If
        Next

        If Not bColumn_Exsists Then
            bBlockTimerState = BlockTimerState._Disabled
        Else
            bBlockTimerState = BlockTimerState._Enabled
        End If


        RVar = Nothing
        namespaceMgr = Nothing
        navResults = Nothing
        xpNav = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Distinct player names read from the roster XPaths, which feed the selection dialog and the
    ''' headshot editor.
    ''' </summary>
    Dim GuestRoster As New List(Of String)
    Dim HomeRoster As New List(Of String)

    ''' <summary>
    ''' Reloads the local copy and rebuilds one team's roster from its XPath. It takes the
    ''' configured name attribute, or the node's text when no attribute is set, and keeps each
    ''' distinct non-empty name in document order. The list is cleared only after the document
    ''' loads, so a load failure keeps the previous roster. An error during the walk leaves a
    ''' partial list.
    ''' </summary>
    Private Sub BuildRoster_XML(ByVal IsHome As Boolean)
        If IsHome Then
            If xpDS.HomeRoster_XPath.Trim = "" Then Exit Sub
        Else
            If xpDS.GuestRoster_XPath.Trim = "" Then Exit Sub
        End If

        Dim xpNav As XPathNavigator = Nothing
        Dim navResults As XPathNodeIterator
        Dim namespaceMgr As XmlNamespaceManager = Nothing
        Dim bError As Boolean = False

        If String.IsNullOrEmpty(LocalCopyPath) Then
            Exit Sub
        End If
        If Not IO.File.Exists(LocalCopyPath) Then
            Exit Sub
        End If

        Dim iCount As Integer = 0

        Try
            Dim xmlDoc As New XPathDocument(LocalCopyPath)
            xpNav = xmlDoc.CreateNavigator
            namespaceMgr = New XmlNamespaceManager(xpNav.NameTable)
        Catch ex As Exception
            bError = True
        End Try

        If bError Then
            Exit Sub
        End If

        iCount = 0

        ' HOMEROSTER
        Dim sXPathRoster As String = ""
        Dim sRosterAttribute As String = ""
        If IsHome Then
            sXPathRoster = xpDS.HomeRoster_XPath
            SyncLock HomeRoster
                HomeRoster.Clear()
            End SyncLock
        Else
            sXPathRoster = xpDS.GuestRoster_XPath
            SyncLock GuestRoster
                GuestRoster.Clear()
            End SyncLock
        End If

        If Not (sXPathRoster = "") Then
            Try
                navResults = xpNav.Select(sXPathRoster)

                While navResults.MoveNext
                    Dim sPName As String = ""
                    If IsHome Then
                        If xpDS.HomeRoster_NameAttribute.Trim <> "" Then
                            sPName = navResults.Current.GetAttribute(xpDS.HomeRoster_NameAttribute.Trim, namespaceMgr.DefaultNamespace)
                        Else
                            ' Inside the MoveNext loop the position is at least 1, so this reads
                            ' the node text.
                            If navResults.CurrentPosition > 0 Then
                                sPName = navResults.Current.Value.ToString
                            Else
                                sPName = ""
                            End If
                        End If
                    Else
                        If xpDS.GuestRoster_NameAttribute.Trim <> "" Then
                            sPName = navResults.Current.GetAttribute(xpDS.GuestRoster_NameAttribute.Trim, namespaceMgr.DefaultNamespace)
                        Else
                            If navResults.CurrentPosition > 0 Then
                                sPName = navResults.Current.Value.ToString
                            Else
                                sPName = ""
                            End If
                        End If
                    End If


                    If Not (sPName = "") Then
                        If IsHome Then
                            SyncLock HomeRoster
                                ' Contains is case-sensitive, so names differing only in case are
                                ' both kept.
                                If Not HomeRoster.Contains(sPName) Then
                                    HomeRoster.Add(sPName)
                                End If
                            End SyncLock
                        Else
                            SyncLock GuestRoster
                                If Not GuestRoster.Contains(sPName) Then
                                    GuestRoster.Add(sPName)
                                End If
                            End SyncLock
                        End If
                        sPName = ""
                    End If

                End While

            Catch ex As XPathException
                bError = True
            Catch ex As Exception
                bError = True
            End Try
            If bError Then

            Else
                iCount += 1

                namespaceMgr = Nothing
                navResults = Nothing
                xpNav = Nothing
            End If
        End If

    End Sub

#End Region

#Region "XML Stat Info Source"

    ''' <summary>
    ''' Chooses both the timestamp check in GetSRCXmlDate and the copy method in CopySRC_XML.
    ''' NotSelected stops HandleTimerTick from polling.
    ''' </summary>
    Public Enum XMLSrcType
        NotSelected = 0
        MappedDrive = 1
        FTPServer = 2
        URL = 3
    End Enum

    ''' <summary>
    ''' Values placed in e.Result by the workers. NotSet (0) is also what an unset result converts
    ''' to, which is the case when the source has not changed.
    ''' </summary>
    Public Enum LastError
        NotSet = 0
        DeserializeError = 1
        CopyError = 2
        ParseError = 3
        NoError = 4
    End Enum

    Private myRefreshTime As Integer = 5
    Private myXPathDef As String = ""
    Public _srctype As XMLSrcType = XMLSrcType.NotSelected
    Private myXMLSrc As String = ""
    ''' <summary>
    ''' A folder under the local application data folder, ending in a backslash so LocalCopyPath can
    ''' append the file name. The constructor creates the same folder.
    ''' </summary>
    Private myXMLLCP As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\tmpStatCrew\"
    Private myXMLLCN As String = "local.xml"
    ''' <summary>
    ''' Only gates whether StartTimer and ForceReload require FTP credentials. The transfer method
    ''' itself comes from _srctype.
    ''' </summary>
    Public _UseFTP As Boolean = False
    Public _FTPUsername As String = ""
    Public _FTPPassword As String = ""
    Public _HTTPUsername As String = ""
    Public _HTTPPassword As String = ""
    ''' <summary>
    ''' Two parallel lists indexed by variable position: descriptions from the definition, and the
    ''' current value of each. Every write locks on the list itself, so readers elsewhere should
    ''' take the same lock.
    ''' </summary>
    Public StatCrew_Data_Field_Desc As New ArrayList
    Public StatCrew_Data_Field_Values As New ArrayList
    ''' <summary>
    ''' Replaced when DeserializeDefinitionClass loads a definition. It also carries the selected
    ''' home and guest player names used for XPath substitution.
    ''' </summary>
    Private xpDS As New clsXPathDataSRC

#End Region

#Region "Bulb"

    ''' <summary>
    ''' Status lights added over pic_File and pic_Read on Load. The completion handler colours them
    ''' from each poll's LastError.
    ''' </summary>
    Dim LED_File As New Bulb.LedBulb
    Dim LED_Read As New Bulb.LedBulb

#End Region

#Region "New / Close"

    ''' <summary>
    ''' Creates the local copy folder up front. If that fails, the error is ignored and later copies
    ''' to LocalCopyPath fail and report a copy error.
    ''' </summary>
    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' INITIALISE DIRECTORY
        Dim LocalDir As String = String.Empty
        Try
            LocalDir = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\tmpStatCrew"
        Catch ex As Exception
            LocalDir = String.Empty
        End Try

        If Not String.IsNullOrEmpty(LocalDir) Then
            If Not IO.Directory.Exists(LocalDir) Then
                Try
                    IO.Directory.CreateDirectory(LocalDir)
                Catch ex As Exception
                End Try
            End If
        End If

    End Sub

#End Region

#Region "Roster Def Object"

    ''' <summary>
    ''' Headshot roster objects, replaced by DeserializeHeadshotRoster and by the headshot editors,
    ''' and saved by SaveRosterFile.
    ''' </summary>
    Dim clsHomeHeads As New clsStatCrewRoster
    Dim clsVisitorHeads As New clsStatCrewRoster


    ''' <summary>
    ''' Source timestamp of the last copy that parsed successfully. Setting MinValue forces the next
    ''' poll to copy and parse again.
    ''' </summary>
    Dim _LastReadWriteDate As DateTime = DateTime.MinValue

    ''' <summary>
    ''' Grown by AddResultColumn during ParseXML, reset by DeserializeDefinitionClass, and read by
    ''' ApplyResultsBlockMove. All three take myResultColumnsLock except the reader.
    ''' </summary>
    Dim myResultColumns() As clsResultColumn
    Private ReadOnly myResultColumnsLock As New Object
    Dim iBlockSize_Blocks As Integer = 0
    Dim iHoldTimeSec_Blocks As Integer = 0
    ''' <summary>
    ''' 1-based row number of the next block, shared by all columns and wrapped back to 1 by
    ''' ApplyResultsBlockMove.
    ''' </summary>
    Public iLastPointer_Blocks As Integer = 1
    Dim iLastListCount_Blocks As Integer = 0
    Public bBlockTimerState As BlockTimerState = BlockTimerState._NotSet
#End Region

#Region "Player Selected Event"

    ''' <summary>
    ''' Raised with the name picked in the selection dialog. Applying the choice is done by
    ''' SetSelectedPlayerFromRoster, which is not called from here.
    ''' </summary>
    Public Event ucStatCrew_PlayerSelected(ByVal bHomeTeam As Boolean, sPlayerName As String)

    Private Sub lblDefineHomePlayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDefineHomePlayer.Click
        ShowSelectedPlayer(True)
    End Sub

    Private Sub lblDefineGuestPlayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDefineGuestPlayer.Click
        ShowSelectedPlayer(False)
    End Sub


    ''' <summary>
    ''' The home name is stored trimmed, while the guest name is stored trimmed and upper-cased.
    ''' </summary>
    Private _SelPlyerHome As String = ""
    Private _SelPlyerHome_IMG As String = ""
    Private _SelPlyerGuest As String = ""
    Private _SelPlyerGuest_IMG As String = ""

    ''' <summary>
    ''' Returns Selected Home Player Name
    ''' </summary>
    ''' <value></value>
    ''' <returns>As String, the SelectedPlayer Name if Selected, empty string if not.</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SelectedPlayer_Home() As String
        Get
            Return _SelPlyerHome
        End Get
    End Property

    Public Property SelectedPlayer_Home_HeadShotImagePath As String
        Get
            Return _SelPlyerHome_IMG
        End Get
        Set(value As String)
            _SelPlyerHome_IMG = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Selected [PLAYER] name, by constant string comparison to name identifier attribute "name" attribute.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SelectedPlayer_Guest() As String
        Get
            Return _SelPlyerGuest
        End Get
    End Property

    Public Property SelectedPlayer_Guest_HeadShotImagePath As String
        Get
            Return _SelPlyerGuest_IMG
        End Get
        Set(value As String)
            _SelPlyerGuest_IMG = value
        End Set
    End Property

    ''' <summary>
    ''' Opens the selection dialog on the chosen team's roster and raises ucStatCrew_PlayerSelected
    ''' when a non-blank name comes back. The rosters are created with New, so an empty roster still
    ''' opens the dialog rather than showing the message box.
    ''' </summary>
    Public Sub ShowSelectedPlayer(ByVal ShowHomePlayer As Boolean)
        ' This will show the Player Selection Form
        Dim sPlyRet As String = ""
        Using dlgSSP As New diaSelectPlayer
            If ShowHomePlayer Then
                If HomeRoster Is Nothing Then
                    Using diaM As New diaMsgBox("Home Roster is Empty.", "Error Loading Roster", False, False, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                        diaM.ShowDialog(Me)
                        diaM.Close()
                        diaM.Dispose()
                    End Using
                    Exit Sub
                Else
                    dlgSSP.LoadRoster(HomeRoster)
                End If
            Else
                If GuestRoster Is Nothing Then
                    Using diaM As New diaMsgBox("Guest Roster is Empty.", "Error Loading Roster", False, False, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                        diaM.ShowDialog(Me)
                        diaM.Close()
                        diaM.Dispose()
                    End Using
                    Exit Sub
                Else
                    dlgSSP.LoadRoster(GuestRoster)
                End If
            End If

            If Me Is Nothing Or Me.IsDisposed Then Exit Sub


            Dim dr As DialogResult = dlgSSP.ShowDialog(Me)


            ' The name is read whatever the dialog result is, so a cancelled dialog that still
            ' holds a name raises the event.
            sPlyRet = dlgSSP.sSelectedName
            dlgSSP.Close()
            dlgSSP.Dispose()
        End Using

        If Not (sPlyRet.Trim = "") Then
            RaiseEvent ucStatCrew_PlayerSelected(ShowHomePlayer, sPlyRet)
        End If
    End Sub


    ''' <summary>
    ''' Applies a chosen player when a source type, a definition path and a non-blank name are all
    ''' present. The name goes into xpDS for XPath substitution, and the labels are updated. The
    ''' headshot comes from the roster if its file exists, otherwise from a directory search. A home
    ''' choice reparses the existing local copy, while a guest choice forces a full poll.
    ''' </summary>
    Public Sub SetSelectedPlayerFromRoster(ByVal bHomeTeam As Boolean, ByVal sPlayerName As String)
        If _srctype = XMLSrcType.NotSelected Then Exit Sub
        If Not (XPathDefinitionFile.Trim = "") Then
            If xpDS IsNot Nothing Then
                If Not String.IsNullOrEmpty(sPlayerName.Trim) Then
                    Dim sPlyIMG As String

                    If bHomeTeam Then
                        xpDS.SelectedPlayer_HOME = sPlayerName.Trim.ToString
                        _SelPlyerHome = sPlayerName.Trim.ToString
                        SetLabelText_ThreadSafe(lblStatus, "HomePlayer Set to  = " & sPlayerName.Trim)
                        SetLabelText_ThreadSafe(lblHomePlayerName, sPlayerName.Trim)

                        sPlyIMG = ""

                        ' The Boolean result is ignored. The found path counts only if it is
                        ' non-empty and the file exists.
                        SearchRosterForThisName(sPlayerName, sPlyIMG, bHomeTeam)
                        If Not (sPlyIMG = "") And IO.File.Exists(sPlyIMG) Then
                            SelectedPlayer_Home_HeadShotImagePath = sPlyIMG
                        Else
                            SearchHeadshotDirForThisName(sPlayerName, sPlyIMG, True)
                            If Not (sPlyIMG = "") Then
                                SelectedPlayer_Home_HeadShotImagePath = sPlyIMG
                            Else
                                SelectedPlayer_Home_HeadShotImagePath = ""
                            End If
                        End If

                        ' The timer is stopped and restarted around the re-read so the next poll
                        ' counts a full interval from now. The re-read sets bBGWorkerRunning,
                        ' which makes timer ticks skip until it completes.
                        tmrLoadXML.Stop()
                        bgWrkr_ReReadLocalXML()
                        tmrLoadXML.Start()
                    Else
                        ' xpDS gets the trimmed name in its original case for XPath matching,
                        ' while the field and label show it upper-cased.
                        xpDS.SelectedPlayer_GUEST = sPlayerName.Trim.ToString
                        _SelPlyerGuest = sPlayerName.Trim.ToUpper.ToString
                        SetLabelText_ThreadSafe(lblStatus, "GuestPlayer Set to = " & sPlayerName.Trim.ToUpper)
                        SetLabelText_ThreadSafe(lblGuestPlayerName, sPlayerName.Trim.ToUpper)

                        sPlyIMG = ""

                        SearchRosterForThisName(sPlayerName, sPlyIMG, bHomeTeam)
                        If Not (sPlyIMG = "") And IO.File.Exists(sPlyIMG) Then
                            SelectedPlayer_Guest_HeadShotImagePath = sPlyIMG
                        Else
                            SearchHeadshotDirForThisName(sPlayerName, sPlyIMG, False)
                            If Not (sPlyIMG = "") Then
                                SelectedPlayer_Guest_HeadShotImagePath = sPlyIMG
                            Else
                                SelectedPlayer_Guest_HeadShotImagePath = ""
                            End If
                        End If

                        tmrLoadXML.Stop()
                        ' Clearing the date makes the poll below copy and parse even if the source
                        ' file is unchanged.
                        _LastReadWriteDate = DateTime.MinValue
                        RunBG()
                        tmrLoadXML.Start()
                    End If


                End If
            End If
        End If
    End Sub

#End Region

#Region "(Start/Stop)Timer, ForceReload, ClearAll"

    ''' <summary>
    ''' Starts polling only when both paths are set, the definition ends in ".def", and the
    ''' definition and headshot rosters load. With _UseFTP set, both FTP credentials must be present
    ''' too. The interval is not changed, so the first poll waits a full current interval.
    ''' </summary>
    Public Sub StartTimer()
        If myXPathDef <> "" And myXMLSrc <> "" Then
            If myXPathDef.ToLower.EndsWith(".def") Then
                If DeserializeDefinitionClass() Then
                    DeserializeHeadshotRoster()
                    If _UseFTP Then
                        If (Not _FTPPassword = "") And (Not _FTPUsername = "") Then
                            tmrLoadXML.Start()
                        End If
                    Else
                        tmrLoadXML.Start()
                    End If
                End If
            End If
        End If
    End Sub
    Public Sub StopTimer()
        tmrLoadXML.Stop()
    End Sub
    ''' <summary>
    ''' Same checks and loading as StartTimer, but the first poll comes after 1 second.
    ''' HandleTimerTick then resets the interval from RefreshTime.
    ''' </summary>
    Public Sub ForceReload()
        If myXPathDef <> "" And myXMLSrc <> "" Then
            LOG.AddMSG("Reloading XML Def : " & myXPathDef, False)
            If myXPathDef.ToLower.EndsWith(".def") Then
                If DeserializeDefinitionClass() Then
                    DeserializeHeadshotRoster()
                    If _UseFTP Then
                        If (Not _FTPPassword = "") And (Not _FTPUsername = "") Then
                            tmrLoadXML.Interval = 1000
                            tmrLoadXML.Start()
                        End If
                    Else
                        tmrLoadXML.Interval = 1000
                        tmrLoadXML.Start()
                    End If
                End If
            ElseIf myXPathDef.ToLower.EndsWith(".dll") Then
                LOG.AddMSG("Reloading XML Parser : DEF file is incorrect format", True)
            Else
                LOG.AddMSG("Reloading XML Parser : DEF file is incorrect format", True)
            End If
        Else
            LOG.AddMSG("Reloading XML Parser : Either DEF file or XML Path were NULL", True)
        End If
    End Sub
    ''' <summary>
    ''' Stops polling and clears the source type, FTP credentials and both paths, resetting the
    ''' caption, status text and LEDs. Value lists, rosters, selected players and HTTP credentials
    ''' are kept.
    ''' </summary>
    Public Sub ClearAll()
        tmrLoadXML.Stop()
        _srctype = XMLSrcType.NotSelected
        _FTPPassword = ""
        _FTPUsername = ""
        XMLSrcPath = ""
        XPathDefinitionFile = ""
        ' Passing True sets Visible to True, so these labels are shown.
        HideLabel_ThreadSafe(lblDefineGuestPlayer, True)
        HideLabel_ThreadSafe(lblDefineHomePlayer, True)
        SetLabelText_ThreadSafe(lblStatCrew, "XML Stats")
        LED_File.Color = Drawing.Color.DarkGray
        LED_Read.Color = Drawing.Color.DarkGray
        SetLabelText_ThreadSafe(lblStatus, "")
    End Sub

#End Region

#Region "Handle BG Completions"

    ''' <summary>
    ''' NoError turns both LEDs green. CopyError turns both red. ParseError and DeserializeError
    ''' turn only the read LED red. An unset result, meaning the source was unchanged, changes
    ''' nothing. The InvokeRequired checks skip colour changes when this runs off the UI thread.
    ''' </summary>
    Private Sub bgWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        If _FullSizeInUI Then
            HideLabel_ThreadSafe(lblDefineGuestPlayer, True)
            HideLabel_ThreadSafe(lblDefineHomePlayer, True)
        End If
        Dim bCanRead As Boolean = False

        ' When DoWork threw, e.Error is set and reading e.Result would throw, so the result is
        ' examined only when there was no error.
        If Not e Is Nothing AndAlso e.Error Is Nothing Then
            Select Case CType(e.Result, LastError)
                Case LastError.NoError
                    If Not LED_File.InvokeRequired Then
                        LED_File.Color = Drawing.Color.LightGreen
                    End If
                    If Not LED_Read.InvokeRequired Then
                        LED_Read.Color = Drawing.Color.LightGreen
                    End If
                    bCanRead = True
                Case LastError.CopyError
                    If Not LED_File.InvokeRequired Then
                        LED_File.Color = Drawing.Color.Red
                    End If
                    If Not LED_Read.InvokeRequired Then
                        LED_Read.Color = Drawing.Color.Red
                    End If
                Case LastError.ParseError
                    If Not LED_Read.InvokeRequired Then
                        LED_Read.Color = Drawing.Color.Red
                    End If
                Case LastError.DeserializeError
                    If Not LED_Read.InvokeRequired Then
                        LED_Read.Color = Drawing.Color.Red
                    End If
            End Select
        End If

        ' The worker is disposed and dropped, so RunBG creates and wires a new one for the next
        ' poll.
        bBGWorkerRunning = False
        bgWorker.Dispose()
        bgWorker = Nothing
        SetLabelText_ThreadSafe(lblStatus, "Process Complete.")
        If bCanRead Then
            Dim d As New Data_Ready_Delegate(AddressOf Data_Ready_Handler)
            Try
                ' BeginInvoke queues the event on the UI thread, so ReadyForReading handlers run
                ' after this completion handler has returned.
                Me.BeginInvoke(d)
            Catch ex As Exception

            End Try
        End If
        Exit Sub
    End Sub

    Public Delegate Sub Data_Ready_Delegate()
    Private Sub Data_Ready_Handler()
        RaiseEvent ReadyForReading()
    End Sub

#End Region

#Region "Run Timer Handles"

    Private Sub tmrLoadXML_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrLoadXML.Tick
        HandleTimerTick()
    End Sub

    ''' <summary>
    ''' Public so a poll can be started without waiting for the timer. It polls only when the
    ''' definition, source and source type are set and no worker is running, so ticks during a poll
    ''' are skipped rather than queued. The interval is reset each time to RefreshTime seconds.
    ''' </summary>
    Public Sub HandleTimerTick()

        If Not String.IsNullOrEmpty(myXPathDef) Then
            If Not String.IsNullOrEmpty(myXMLSrc) Then
                If Not _srctype = XMLSrcType.NotSelected Then
                    If Not bBGWorkerRunning Then

                        ' RunBG returns as soon as the worker starts, so disabling the timer here
                        ' only covers the start-up call.
                        tmrLoadXML.Enabled = False
                        SetLabelText_ThreadSafe(lblStatus, Date.Now.ToString("HH:mm:ss tt"))
                        RunBG()

                        tmrLoadXML.Interval = (myRefreshTime * 1000)
                        tmrLoadXML.Enabled = True

                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shared by the poll worker and the re-read worker, so either one running blocks new polls.
    ''' </summary>
    Private bBGWorkerRunning As Boolean
    Dim bgWorker As System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' Creates and wires the worker on first use or after the completion handler drops it. The
    ''' running flag is set before RunWorkerAsync, and is cleared if the start throws.
    ''' </summary>
    Private Sub RunBG()
        If bgWorker Is Nothing Then
            bgWorker = New System.ComponentModel.BackgroundWorker
            AddHandler bgWorker.RunWorkerCompleted, AddressOf bgWorker_RunWorkerCompleted
            AddHandler bgWorker.DoWork, AddressOf bgWorker_DoWork
        End If

        bgWorker.WorkerReportsProgress = False
        bgWorker.WorkerSupportsCancellation = False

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

#End Region

#Region "Copy Handles"

    ''' <summary>
    ''' Separate from the poll worker so a reparse does not replace its handlers. The completion
    ''' handler disposes it as well.
    ''' </summary>
    Dim bgWrkerLocalRead As System.ComponentModel.BackgroundWorker
    Private Sub bgWrkr_ReReadLocalXML()
        If bgWrkerLocalRead Is Nothing Then
            bgWrkerLocalRead = New System.ComponentModel.BackgroundWorker
            AddHandler bgWrkerLocalRead.RunWorkerCompleted, AddressOf bgWorker_ReReadCompleted
            AddHandler bgWrkerLocalRead.DoWork, AddressOf bgWorker_ParseLocalAgain
        End If

        bgWrkerLocalRead.WorkerReportsProgress = False
        bgWrkerLocalRead.WorkerSupportsCancellation = False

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
    ''' Unlike the poll completion, this leaves the LEDs unchanged, and ReadyForReading is raised
    ''' only for NoError.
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

#Region "DRAW Mini"

#Region "Handlers"

#Region "LoadControl - Code Added by Loading"

    ''' <summary>
    ''' Places the two LEDs over the picture-box markers inside the group box and starts block
    ''' paging, with the first tick after 10 s.
    ''' </summary>
    Private Sub ucStatCrew_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        With LED_File
            .Size = pic_File.Size
            .Color = Drawing.Color.Gray
            .On = True
            .Location = pic_File.Location
        End With
        MyGbx_XML.Controls.Add(LED_File)
        With LED_Read
            .Size = pic_Read.Size
            .Color = Drawing.Color.Gray
            .On = True
            .Location = pic_Read.Location
        End With
        MyGbx_XML.Controls.Add(LED_Read)

        tmrBlockMove.Interval = 10000
        tmrBlockMove.Enabled = True
    End Sub

#End Region

#End Region

#End Region

    Private Sub MyGbx_XML_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles MyGbx_XML.Enter

    End Sub

End Class
