''' <summary>
''' Evaluates one configurable rule that either compares two values drawn from live data sources and
''' maps the outcome to a show or hide action, or combines them into a piece of text. GetRuleResult
''' first normalises and validates the operator string. It then fills both operands through
''' ExtractDataObjValues_ParamA and ExtractDataObjValues_ParamB, which read from the external-data
''' controls, the XML field lists on frmUI, a clsWebVBLs lookup or the clock, and for operand B
''' alone a fixed user string. Comparison operators hand the pair to a private bCompare_ helper that
''' returns success plus a Boolean determination, and GetRuleResult turns those into ThenResult,
''' ElseResult or ErrorResult. CALC_ operators instead write their formatted result into the
''' ReturnTextValue state and leave the action argument untouched. All configuration lives in
''' instance fields set through the properties before the call, and validation rewrites the stored
''' operator itself.
''' </summary>
<Serializable()>
Public Class clsGfxRules

    ''' <summary>
    ''' Selects where operand A is read from; ExtractDataObjValues_ParamA fails for None and for any
    ''' value it has no branch for. The numbers differ from ParamBTypes from XML2 onward (XML2 is 5
    ''' here and 6 there), so convert between the two enums by name rather than by casting the
    ''' number.
    ''' </summary>
    Public Enum ParamATypes
        None = 0
        RTD1 = 1
        RTD2 = 2
        XML = 3
        Registry = 4
        XML2 = 5
        DateTime = 6
    End Enum
    ''' <summary>
    ''' Same sources as ParamATypes plus UserDefined, which takes operand B from the stored user
    ''' string and ignores the index. Because UserDefined takes the value 5, XML2 and DateTime sit
    ''' one higher than their ParamATypes counterparts.
    ''' </summary>
    Public Enum ParamBTypes
        None = 0
        RTD1 = 1
        RTD2 = 2
        XML = 3
        Registry = 4
        UserDefined = 5
        XML2 = 6
        DateTime = 7
    End Enum
    ''' <summary>
    ''' The actions a comparison rule can hand back; SHOW and HIDE take the implicit values 1 and 2.
    ''' NONE is the default for all three outcome fields, so a rule whose outcomes were never set
    ''' yields NONE on every branch.
    ''' </summary>
    Public Enum ResultActions As Integer
        NONE = 0
        SHOW
        HIDE
    End Enum

    ''' <summary>
    ''' None until set, which makes operand A fail to extract and GetRuleResult return ErrorResult.
    ''' </summary>
    Private _ParamA As ParamATypes = ParamATypes.None
    ''' <summary>
    ''' -1 means no field chosen; both extractors reject a negative index before touching any
    ''' source, except that operand B ignores its index when its source is UserDefined.
    ''' </summary>
    Private _ParamA_Idx As Integer = -1
    Private _ParamB As ParamBTypes = ParamBTypes.None
    Private _ParamB_Idx As Integer = -1
    ''' <summary>
    ''' Read only when _ParamB is UserDefined; it is passed on unchanged, so an empty string is a
    ''' valid operand, while Nothing ends in ErrorResult.
    ''' </summary>
    Private _ParamB_UserSting As String = ""
    ''' <summary>
    ''' "NONE" is not among the names CleanAndValidateOperator accepts, so a rule whose operator was
    ''' never set evaluates to ErrorResult.
    ''' </summary>
    Private _Operator As String = "NONE"
    ''' <summary>
    ''' The three outcome fields are copied into the caller's argument by the comparison operators
    ''' only; CALC_ operators never read them.
    ''' </summary>
    Private _ThenResult As ResultActions = ResultActions.NONE
    Private _ElseResult As ResultActions = ResultActions.NONE
    Private _ErrorResult As ResultActions = ResultActions.NONE
    ''' <summary>
    ''' Output of the CALC_ operators; GetRuleResult sets it to the computed text, or to an empty
    ''' string when the calculation fails or produces blank text.
    ''' </summary>
    Private _ReturnText As String = ""

#Region "*** PUBLIC OBJECT VARIABLES ***"

    ''' <summary>
    ''' Read at evaluation time by ExtractDataObjValues_ParamA, so changing it between calls
    ''' switches the source used by the next evaluation.
    ''' </summary>
    Public Property ParamA_SRC() As ParamATypes
        Get
            Return _ParamA
        End Get
        Set(ByVal value As ParamATypes)
            _ParamA = value
        End Set
    End Property

    ''' <summary>
    ''' The meaning depends on ParamA_SRC: a position in an external-data field array or an XML
    ''' value list, a DateTime format selector where only 0, 1 and 2 yield text, or the argument
    ''' handed to GetVBL for Registry.
    ''' </summary>
    Public Property ParamA_Index() As Integer
        Get
            Return _ParamA_Idx
        End Get
        Set(ByVal value As Integer)
            _ParamA_Idx = value
        End Set
    End Property

    ''' <summary>
    ''' When set to UserDefined, ParamB_Index is ignored and ParamB_UserString supplies the operand
    ''' instead.
    ''' </summary>
    Public Property ParamB_SRC() As ParamBTypes
        Get
            Return _ParamB
        End Get
        Set(ByVal value As ParamBTypes)
            _ParamB = value
        End Set
    End Property

    ''' <summary>
    ''' Interpreted against ParamB_SRC just as ParamA_Index is against ParamA_SRC; not consulted at
    ''' all for UserDefined.
    ''' </summary>
    Public Property ParamB_Index() As Integer
        Get
            Return _ParamB_Idx
        End Get
        Set(ByVal value As Integer)
            _ParamB_Idx = value
        End Set
    End Property

    ''' <summary>
    ''' The literal right-hand operand, for example a threshold "10", a span "3&gt;10", the keyword
    ''' EMPTY or NULL, or a letter count for CALC_SUBSTRING.
    ''' </summary>
    Public Property ParamB_UserString() As String
        Get
            Return _ParamB_UserSting
        End Get
        Set(ByVal value As String)
            _ParamB_UserSting = value
        End Set
    End Property

    ''' <summary>
    ''' GetRuleResult passes the backing field ByRef to CleanAndValidateOperator, so after an
    ''' evaluation this returns the trimmed uppercase form, or an empty string if the name was not
    ''' recognised; an empty value keeps failing until it is set again.
    ''' </summary>
    Public Property Param_Operator() As String
        Get
            Return _Operator
        End Get
        Set(ByVal value As String)
            _Operator = value
        End Set
    End Property

    ''' <summary>
    ''' Action handed back when a comparison helper succeeds and its determination is true.
    ''' </summary>
    Public Property ThenResult() As ResultActions
        Get
            Return _ThenResult
        End Get
        Set(ByVal value As ResultActions)
            _ThenResult = value
        End Set
    End Property

    ''' <summary>
    ''' Action handed back when a comparison succeeds with a false determination; the image and
    ''' frame helpers never report that combination, so this value is not reached for those
    ''' operators.
    ''' </summary>
    Public Property ElseResult() As ResultActions
        Get
            Return _ElseResult
        End Get
        Set(ByVal value As ResultActions)
            _ElseResult = value
        End Set
    End Property

    ''' <summary>
    ''' Handed back for an invalid operator, a failed operand fetch, the NOTHING sentinel, or a
    ''' comparison helper that reports failure, which includes non-numeric input to the ordering
    ''' operators.
    ''' </summary>
    Public Property ErrorResult() As ResultActions
        Get
            Return _ErrorResult
        End Get
        Set(ByVal value As ResultActions)
            _ErrorResult = value
        End Set
    End Property

    ''' <summary>
    ''' Read this after calling GetRuleResult with a CALC_ operator; comparison operators leave it
    ''' as it was.
    ''' </summary>
    Public Property ReturnTextValue() As String
        Get
            Return _ReturnText
        End Get
        Set(ByVal value As String)
            _ReturnText = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Works in a fixed order: validate the operator, fetch A, fetch B, reject missing values, then
    ''' dispatch on the operator. Each failure before the dispatch assigns ErrorResult and returns
    ''' at once, so a later step never runs with an unfetched operand. The action goes back through
    ''' the ByRef argument; CALC_ operators do not assign it, so the caller gets back whatever it
    ''' passed in and must read ReturnTextValue instead.
    ''' </summary>
    Public Sub GetRuleResult(ByRef raResultAction As ResultActions)
        ' Shared output slot for every helper; it starts False and carries meaning only when the
        ' helper returns True.
        Dim bResultDetermination As Boolean

        'we first extract out values based on selected datra source idx for the params and thier type
        Dim sParamAValue As String = "NOTHING"
        ' "NOTHING" is a sentinel for an operand the extractor never assigned; a source whose real
        ' value is the text NOTHING cannot be told apart from that and also ends in ErrorResult.
        Dim sParamBValue As String = "NOTHING"

        'next we perform a check on the Operator that was given
        If CleanAndValidateOperator(_Operator) = False Then
            ' Validation has already rewritten _Operator, so the Select Case below sees the
            ' normalised name, and on this path the field has become an empty string.
            raResultAction = ErrorResult
            Exit Sub
        End If

        'get the data values of the passed params
        If ExtractDataObjValues_ParamA(sParamAValue) = False Then
            ' Operand A is fetched before B; if A fails, the source for B is never read.
            raResultAction = ErrorResult
            Exit Sub
        End If
        If ExtractDataObjValues_ParamB(sParamBValue) = False Then
            raResultAction = ErrorResult
            Exit Sub
        End If

        'check for nothing data that hasn't filled the vars.
        If sParamAValue Is Nothing Or sParamBValue Is Nothing Then
            ' Catches a source that assigned Nothing yet reported success, such as
            ' ParamB_UserString set to Nothing under UserDefined.
            raResultAction = ErrorResult
            Exit Sub
        End If
        If sParamAValue = "NOTHING" Or sParamBValue = "NOTHING" Then
            raResultAction = ErrorResult
            Exit Sub
        End If

        'One final operation we can do is trim and make the operation uppercase
        Select Case _Operator.Trim.ToUpper

            ' CALC_ cases produce text rather than a decision: the helper's Boolean says whether
            ' the calculation worked, and a failed or blank result stores an empty string. For
            ' example, A "Wildcats" with B "3" stores "Wil".
            Case "CALC_SUBSTRING"
                Dim sReturnTextValue As String = ""
                If bCompare_ReturnSubstring(sParamAValue, sParamBValue, bResultDetermination, sReturnTextValue) Then
                    If sReturnTextValue.Trim <> "" Then
                        _ReturnText = sReturnTextValue
                        Exit Sub
                    Else
                        _ReturnText = ""
                        Exit Sub
                    End If
                Else
                    _ReturnText = ""
                    Exit Sub
                End If
            ' Example: A "10" and B "3" store "7"; A "3" and B "10" store "-7", which is not blank
            ' and is kept.
            Case "CALC_DIFFERENCE"
                Dim sReturnTextValue As String = ""
                If bCompare_CalcDifference(sParamAValue, sParamBValue, bResultDetermination, sReturnTextValue) Then
                    If sReturnTextValue.Trim <> "" Then
                        _ReturnText = sReturnTextValue
                        Exit Sub
                    Else
                        _ReturnText = ""
                        Exit Sub
                    End If
                Else
                    _ReturnText = ""
                    Exit Sub
                End If
            ' Example: "12" and "30" store "42"; a non-numeric operand makes the helper fail and
            ' stores an empty string.
            Case "CALC_SUM"
                Dim sReturnTextValue As String = ""
                If bCompare_CalcSum(sParamAValue, sParamBValue, bResultDetermination, sReturnTextValue) Then
                    If sReturnTextValue.Trim <> "" Then
                        _ReturnText = sReturnTextValue
                        Exit Sub
                    Else
                        _ReturnText = ""
                        Exit Sub
                    End If
                Else
                    _ReturnText = ""
                    Exit Sub
                End If
            ' A is the starting moment and B the target; bCompare_CalcDaysUntil decides between
            ' the single-unit and the three-part text.
            Case "CALC_DAYSUNTIL"
                Dim sReturnTextValue As String = ""
                If bCompare_CalcDaysUntil(sParamAValue, sParamBValue, bResultDetermination, sReturnTextValue) Then
                    If sReturnTextValue.Trim <> "" Then
                        _ReturnText = sReturnTextValue
                        Exit Sub
                    Else
                        _ReturnText = ""
                        Exit Sub
                    End If
                Else
                    _ReturnText = ""
                    Exit Sub
                End If

            ' Example: A "77" with B "100" stores "77%"; a B of "0" fails and stores an empty
            ' string.
            Case "CALC_PERCENTAGE"
                Dim sReturnTextValue As String = ""
                If bCompare_CalcPercentage(sParamAValue, sParamBValue, bResultDetermination, sReturnTextValue) Then
                    If sReturnTextValue.Trim <> "" Then
                        _ReturnText = sReturnTextValue
                        Exit Sub
                    Else
                        _ReturnText = ""
                        Exit Sub
                    End If
                Else
                    _ReturnText = ""
                    Exit Sub
                End If
            ' Every comparison case maps the helper the same way: False gives ErrorResult, True
            ' with a true determination gives ThenResult, True with a false one gives ElseResult.
            ' Here A "4" with B "4" gives ThenResult, A "5" gives ElseResult and A "abc" gives
            ' ErrorResult.
            Case "LESSTHAN_EQUALTO"
                If bCompare_LessThanEqualTo(sParamAValue, sParamBValue, bResultDetermination) Then
                    If bResultDetermination Then
                        'return the ThenResult
                        raResultAction = _ThenResult
                        Exit Sub
                    Else
                        'return the ElseResult
                        raResultAction = _ElseResult
                        Exit Sub
                    End If
                Else
                    'return the error results
                    raResultAction = _ErrorResult
                    Exit Sub
                End If
            Case "LESSTHAN"
                If bCompare_LessThan(sParamAValue, sParamBValue, bResultDetermination) Then
                    If bResultDetermination Then
                        'return the ThenResult
                        raResultAction = _ThenResult
                        Exit Sub
                    Else
                        'return the ElseResult
                        raResultAction = _ElseResult
                        Exit Sub
                    End If
                Else
                    'return the error results
                    raResultAction = _ErrorResult
                    Exit Sub
                End If
            ' Strict ordering on integers: A "7" with B "3" gives ThenResult, while a text operand
            ' such as "N/A" gives ErrorResult rather than ElseResult.
            Case "GREATERTHAN"
                If bCompare_GreaterThan(sParamAValue, sParamBValue, bResultDetermination) Then
                    If bResultDetermination Then
                        'return the ThenResult
                        raResultAction = _ThenResult
                        Exit Sub
                    Else
                        'return the ElseResult
                        raResultAction = _ElseResult
                        Exit Sub
                    End If
                Else
                    'return the error results
                    raResultAction = _ErrorResult
                    Exit Sub
                End If
            Case "GREATERTHAN_EQUALTO"
                If bCompare_GreaterThanEqualTo(sParamAValue, sParamBValue, bResultDetermination) Then
                    If bResultDetermination Then
                        'return the ThenResult
                        raResultAction = _ThenResult
                        Exit Sub
                    Else
                        'return the ElseResult
                        raResultAction = _ElseResult
                        Exit Sub
                    End If
                Else
                    'return the error results
                    raResultAction = _ErrorResult
                    Exit Sub
                End If
            ' Numeric operands are compared as integers and other text case-insensitively after
            ' trimming, so "abc" against "ABC " gives ThenResult.
            Case "EQUALTO"
                If bCompare_EqualTo(sParamAValue, sParamBValue, bResultDetermination) Then
                    If bResultDetermination Then
                        'return the ThenResult
                        raResultAction = _ThenResult
                        Exit Sub
                    Else
                        'return the ElseResult
                        raResultAction = _ElseResult
                        Exit Sub
                    End If
                Else
                    'return the error results
                    raResultAction = _ErrorResult
                    Exit Sub
                End If
            Case "NOT_EQUALTO"
                If bCompare_NotEqualTo(sParamAValue, sParamBValue, bResultDetermination) Then
                    If bResultDetermination Then
                        'return the ThenResult
                        raResultAction = _ThenResult
                        Exit Sub
                    Else
                        'return the ElseResult
                        raResultAction = _ElseResult
                        Exit Sub
                    End If
                Else
                    'return the error results
                    raResultAction = _ErrorResult
                    Exit Sub
                End If
            ' Case-insensitive prefix test: A "Home Team" with B "home" gives ThenResult.
            Case "STARTS_WITH"
                If bCompare_StartsWith(sParamAValue, sParamBValue, bResultDetermination) Then
                    If bResultDetermination Then
                        'return the ThenResult
                        raResultAction = _ThenResult
                        Exit Sub
                    Else
                        'return the ElseResult
                        raResultAction = _ElseResult
                        Exit Sub
                    End If
                Else
                    'return the error results
                    raResultAction = _ErrorResult
                    Exit Sub
                End If
            Case "ENDS_WITH"
                If bCompare_EndsWith(sParamAValue, sParamBValue, bResultDetermination) Then
                    If bResultDetermination Then
                        'return the ThenResult
                        raResultAction = _ThenResult
                        Exit Sub
                    Else
                        'return the ElseResult
                        raResultAction = _ElseResult
                        Exit Sub
                    End If
                Else
                    'return the error results
                    raResultAction = _ErrorResult
                    Exit Sub
                End If
            ' B holds an inclusive range written low>high: A "5" with B "3>10" gives ThenResult, A
            ' "2" gives ElseResult.
            Case "NUMBER_SPAN"
                If bCompare_NumberSpan(sParamAValue, sParamBValue, bResultDetermination) Then
                    If bResultDetermination Then
                        'return the ThenResult
                        raResultAction = _ThenResult
                        Exit Sub
                    Else
                        'return the ElseResult
                        raResultAction = _ElseResult
                        Exit Sub
                    End If
                Else
                    'return the error results
                    raResultAction = _ErrorResult
                    Exit Sub
                End If
            Case "NOT_NULL"

            ' The helper reports success only when a file is found, so a missing image ends in
            ' ErrorResult rather than ElseResult.
            Case "IS_AN_IMAGE_FILE"
                If bCompare_ImageSRC(sParamAValue, sParamBValue, bResultDetermination) Then
                    If bResultDetermination Then
                        'return the ThenResult
                        raResultAction = _ThenResult
                        Exit Sub
                    Else
                        'return the ElseResult
                        raResultAction = _ElseResult
                        Exit Sub
                    End If
                Else
                    'return the error results
                    raResultAction = _ErrorResult
                    Exit Sub
                End If
            ' Both frame operators use the same helper, which only checks that A is a whole
            ' number: numeric A gives ThenResult, anything else ErrorResult, and B is not
            ' examined.
            Case "SHOW_FRAME_NUMBER"
                If bCompare_GotoFrame(sParamAValue, sParamBValue, bResultDetermination) Then
                    If bResultDetermination Then
                        'return the ThenResult
                        raResultAction = _ThenResult
                        Exit Sub
                    Else
                        'return the ElseResult
                        raResultAction = _ElseResult
                        Exit Sub
                    End If
                Else
                    'return the error results
                    raResultAction = _ErrorResult
                    Exit Sub
                End If
            ' Evaluated exactly as SHOW_FRAME_NUMBER; nothing in this class treats the two names
            ' differently.
            Case "STOP_AT_FRAME_NUMBER"
                If bCompare_GotoFrame(sParamAValue, sParamBValue, bResultDetermination) Then
                    If bResultDetermination Then
                        'return the ThenResult
                        raResultAction = _ThenResult
                        Exit Sub
                    Else
                        'return the ElseResult
                        raResultAction = _ElseResult
                        Exit Sub
                    End If
                Else
                    'return the error results
                    raResultAction = _ErrorResult
                    Exit Sub
                End If

        End Select


    End Sub

    ''' <summary>
    ''' Fills sParamAValue from the source chosen by _ParamA at position _ParamA_Idx and returns
    ''' True only when a value was assigned. Most failure paths leave the ByRef argument untouched,
    ''' which is why GetRuleResult seeds it with its NOTHING sentinel; the Registry branch instead
    ''' clears it to an empty string. A negative index fails before any source is consulted.
    ''' </summary>
    Public Function ExtractDataObjValues_ParamA(ByRef sParamAValue As String) As Boolean
        Dim retBool As Boolean = False

        'first we determine the data source type
        'next we see if it has an idx -1
        If _ParamA_Idx >= 0 Then
            'param idx valid, extract based on the source 
            Select Case _ParamA
                ' Each external-data branch checks the control, then its field array, then the
                ' bound before indexing: with five fields, index 4 is read and index 5 fails.
                ' GetConsoleDataFields is read again for the bound check and for the element, so
                ' the check relies on those reads agreeing.
                Case ParamATypes.RTD1
                    If frmUI.UcExternalData1 Is Nothing = True Then
                        'errorcheck
                        retBool = False
                    Else
                        If frmUI.UcExternalData1.GetConsoleDataFields Is Nothing = True Then
                            'errorcheck
                            retBool = False
                        Else
                            If frmUI.UcExternalData1.GetConsoleDataFields.Length > _ParamA_Idx Then
                                sParamAValue = frmUI.UcExternalData1.GetConsoleDataFields(_ParamA_Idx)
                                retBool = True
                            Else
                                retBool = False
                            End If
                        End If
                    End If
                ' Same checks as RTD1, against the second external-data control.
                Case ParamATypes.RTD2
                    If frmUI.UcExternalData2 Is Nothing = True Then
                        'errorcheck
                        retBool = False
                    Else
                        If frmUI.UcExternalData2.GetConsoleDataFields Is Nothing = True Then
                            'errorcheck
                            retBool = False
                        Else
                            If frmUI.UcExternalData2.GetConsoleDataFields.Length > _ParamA_Idx Then
                                sParamAValue = frmUI.UcExternalData2.GetConsoleDataFields(_ParamA_Idx)
                                retBool = True
                            Else
                                retBool = False
                            End If
                        End If
                    End If
                ' Operand A from an XML list also needs a non-empty XPathDefinitionFile; the B
                ' extractor has no such check, so the same source and index can succeed for B and
                ' fail for A.
                Case ParamATypes.XML
                    If frmUI.UcStatCrew1 Is Nothing = True Then
                        retBool = False
                    Else
                        If frmUI.UcStatCrew1.XPathDefinitionFile = "" Then
                            retBool = False
                            Exit Select
                        End If
                        If frmUI.UcStatCrew1.StatCrew_Data_Field_Values Is Nothing = True Then
                            'errorcheck
                            retBool = False
                        Else
                            If frmUI.UcStatCrew1.StatCrew_Data_Field_Values.Count > _ParamA_Idx Then
                                'EXTRACT VALUES
                                'check to see if the value is NULL
                                If Not (frmUI.UcStatCrew1.StatCrew_Data_Field_Values(_ParamA_Idx) <> Nothing) Then
                                    ' The test uses the <> operator against Nothing rather than Is
                                    ' Nothing, so an element equal to its type's default value is
                                    ' rejected as well as a null one.
                                    retBool = False
                                    Exit Select
                                End If

                                ' The element is converted with ToString, so numbers arrive as
                                ' text and are parsed again by the comparison helpers.
                                sParamAValue = frmUI.UcStatCrew1.StatCrew_Data_Field_Values(_ParamA_Idx).ToString
                                retBool = True
                            Else
                                retBool = False
                            End If
                        End If
                    End If
                ' Mirrors the XML branch against the second XML control, including the
                ' XPathDefinitionFile check.
                Case ParamATypes.XML2
                    If frmUI.UcStatCrew2 Is Nothing = True Then
                        retBool = False
                    Else
                        If frmUI.UcStatCrew2.XPathDefinitionFile = "" Then
                            retBool = False
                            Exit Select
                        End If
                        If frmUI.UcStatCrew2.StatCrew_Data_Field_Values Is Nothing = True Then
                            'errorcheck
                            retBool = False
                        Else
                            If frmUI.UcStatCrew2.StatCrew_Data_Field_Values.Count > _ParamA_Idx Then
                                'EXTRACT VALUES
                                'check to see if the value is NULL
                                If Not (frmUI.UcStatCrew2.StatCrew_Data_Field_Values(_ParamA_Idx) <> Nothing) Then
                                    retBool = False
                                    Exit Select
                                End If

                                sParamAValue = frmUI.UcStatCrew2.StatCrew_Data_Field_Values(_ParamA_Idx).ToString
                                retBool = True
                            Else
                                retBool = False
                            End If
                        End If
                    End If
                Case ParamATypes.DateTime
                    If _ParamA_Idx >= 0 Then
                        'EXTRACT VALUES
                        Select Case _ParamA_Idx
                            ' The index picks a format of the current local time: 0 gives 12-hour
                            ' hours and minutes with no AM/PM marker (e.g. "3:07"), 1 the
                            ' culture's short date, 2 its long date. Any other index leaves
                            ' retBool False.
                            Case 0
                                sParamAValue = Now.ToString("h:mm")
                                retBool = True
                            Case 1
                                sParamAValue = Now.ToString("d")
                                retBool = True
                            Case 2
                                sParamAValue = Now.ToString("D")
                                retBool = True
                        End Select
                    Else
                        retBool = False
                    End If
                Case ParamATypes.Registry
                    ' A new classVBL is created only to call GetVBL, and the variable is then
                    ' replaced by the returned object. A Nothing result or a Nothing VBLValue
                    ' fails and clears the operand to an empty string; a found value is trimmed.
                    Dim classVBL As New clsWebVBLs.classVBL
                    classVBL = classVBL.GetVBL(_ParamA_Idx)
                    If classVBL Is Nothing = False Then
                        If classVBL.VBLValue Is Nothing = False Then
                            sParamAValue = classVBL.VBLValue.Trim
                            retBool = True
                        Else
                            sParamAValue = ""
                            retBool = False
                        End If
                    Else
                        sParamAValue = ""
                        retBool = False
                    End If
                    classVBL = Nothing
                Case ParamATypes.None
                    retBool = False
                Case Else
                    retBool = False
            End Select
        Else
            retBool = False
        End If

        Return retBool
    End Function

    ''' <summary>
    ''' Follows the A extractor, but tests UserDefined first so the stored string is used with no
    ''' index check or source lookup; every other source needs a non-negative index. A negative
    ''' index returns False without assigning the operand.
    ''' </summary>
    Public Function ExtractDataObjValues_ParamB(ByRef sParamBValue As String) As Boolean
        Dim retBool As Boolean = False

        'first we see if the B param is set to 'UserDefined' type in which case we pass the 
        ' user defined string as the sParamBValue value, and, the retBOOL = True
        If _ParamB = ParamBTypes.UserDefined Then
            ' Passed on untrimmed, so leading or trailing spaces reach the helpers; STARTS_WITH
            ' and ENDS_WITH compare B without trimming it.
            sParamBValue = _ParamB_UserSting
            retBool = True
        Else
            'next, see if the ParamB_Idx is not < 0 (error:-1)
            If _ParamB_Idx >= 0 Then
                Select Case _ParamB
                    ' Same bound rule as for operand A: the index must be below the length of the
                    ' field array.
                    Case ParamBTypes.RTD1
                        If frmUI.UcExternalData1 Is Nothing = True Then
                            'errorcheck
                            retBool = False
                        Else
                            If frmUI.UcExternalData1.GetConsoleDataFields Is Nothing = True Then
                                'errorcheck
                                retBool = False
                            Else
                                If frmUI.UcExternalData1.GetConsoleDataFields.Length > _ParamB_Idx Then
                                    sParamBValue = frmUI.UcExternalData1.GetConsoleDataFields(_ParamB_Idx)
                                    retBool = True
                                Else
                                    retBool = False
                                End If
                            End If
                        End If
                    Case ParamBTypes.RTD2
                        If frmUI.UcExternalData2 Is Nothing = True Then
                            'errorcheck
                            retBool = False
                        Else
                            If frmUI.UcExternalData2.GetConsoleDataFields Is Nothing = True Then
                                'errorcheck
                                retBool = False
                            Else
                                If frmUI.UcExternalData2.GetConsoleDataFields.Length > _ParamB_Idx Then
                                    sParamBValue = frmUI.UcExternalData2.GetConsoleDataFields(_ParamB_Idx)
                                    retBool = True
                                Else
                                    retBool = False
                                End If
                            End If
                        End If
                    Case ParamBTypes.XML
                        If frmUI.UcStatCrew1 Is Nothing = True Then
                            retBool = False
                        Else
                            If frmUI.UcStatCrew1.StatCrew_Data_Field_Values Is Nothing = True Then
                                'errorcheck
                                retBool = False
                            Else
                                ' The list, the index bound and a null element are checked before
                                ' reading, and the element's ToString is used as it is.
                                If frmUI.UcStatCrew1.StatCrew_Data_Field_Values.Count > _ParamB_Idx Then
                                    'EXTRACT VALUES
                                    If frmUI.UcStatCrew1.StatCrew_Data_Field_Values(_ParamB_Idx) Is Nothing Then
                                        ' Is Nothing rejects only a null element, so unlike
                                        ' operand A an element equal to its default value, such as
                                        ' an empty string, is accepted.
                                        retBool = False
                                        Exit Select
                                    End If
                                    sParamBValue = frmUI.UcStatCrew1.StatCrew_Data_Field_Values(_ParamB_Idx).ToString
                                    retBool = True
                                Else
                                    retBool = False
                                End If
                            End If
                        End If
                    Case ParamBTypes.XML2
                        If frmUI.UcStatCrew2 Is Nothing = True Then
                            retBool = False
                        Else
                            If frmUI.UcStatCrew2.StatCrew_Data_Field_Values Is Nothing = True Then
                                'errorcheck
                                retBool = False
                            Else
                                If frmUI.UcStatCrew2.StatCrew_Data_Field_Values.Count > _ParamB_Idx Then
                                    'EXTRACT VALUES
                                    If frmUI.UcStatCrew2.StatCrew_Data_Field_Values(_ParamB_Idx) Is Nothing Then
                                        retBool = False
                                        Exit Select
                                    End If
                                    sParamBValue = frmUI.UcStatCrew2.StatCrew_Data_Field_Values(_ParamB_Idx).ToString
                                    retBool = True
                                Else
                                    retBool = False
                                End If
                            End If
                        End If
                    ' Same lookup as for operand A using _ParamB_Idx; a missing entry or value
                    ' clears the operand and fails.
                    Case ParamBTypes.Registry
                        Dim classVBL As New clsWebVBLs.classVBL
                        classVBL = classVBL.GetVBL(_ParamB_Idx)
                        If classVBL Is Nothing = False Then
                            If classVBL.VBLValue Is Nothing = False Then
                                sParamBValue = classVBL.VBLValue.Trim
                                retBool = True
                            Else
                                sParamBValue = ""
                                retBool = False
                            End If
                        Else
                            sParamBValue = ""
                            retBool = False
                        End If
                        classVBL = Nothing

                    Case ParamBTypes.DateTime
                        If _ParamB_Idx >= 0 Then
                            'EXTRACT VALUES
                            Select Case _ParamB_Idx
                                ' Same formats as operand A: 0 for 12-hour time, 1 for the short
                                ' date, 2 for the long date; any other index fails.
                                Case 0
                                    sParamBValue = Now.ToString("h:mm")
                                    retBool = True
                                Case 1
                                    sParamBValue = Now.ToString("d")
                                    retBool = True
                                Case 2
                                    sParamBValue = Now.ToString("D")
                                    retBool = True
                            End Select
                        Else
                            retBool = False
                        End If
                    Case ParamBTypes.None
                        retBool = False
                    Case Else
                        retBool = False
                End Select
            End If
        End If

        Return retBool
    End Function

    'One private function per operator can go here.
    Private Function bCompare_ImageSRC(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean) As Boolean
        ' Returns True only when a matching file exists; the name in A is used untrimmed with each
        ' of four extensions appended, and the folders are tried in the order listed below, the
        ' first hit winning. B is ignored. A blank name or no match returns False with no separate
        ' false outcome, so the caller treats a missing image as an error rather than as the Else
        ' case.
        Dim bRetBool As Boolean = False
        'Logic: if Paramater A names an image file (.bmp, .png, .jpg, .apng) that exists in one of
        '                                 the clip directory
        '                                 clip directory & "templates\" 
        '                                 clip directory & "headshots\home\" 
        '                                 clip directory & "headshots\visitor\" 
        '                                 %LOCALAPPDATA%\ObraVia\tmpStatCrew\
        ' then the result is True
        If sParamA Is Nothing Then
            'return false
            bRetBool = False
        Else
            If sParamA.Trim = "" Then
                'return false
                bRetBool = False
            Else
                ' The configured clip directory gets a trailing backslash if it lacks one (the
                ' test ignores surrounding spaces), so subfolder names and file names can be
                ' appended directly.
                Dim sClipDirPath As String = modGlobals.glob_ProgramSettings.ClipDirectory
                If sClipDirPath.Trim.EndsWith("\") = False Then sClipDirPath = sClipDirPath & "\"
                ' Built from the per-user local application data folder plus fixed subfolders, and
                ' already ends with a backslash.
                Dim sUserAppsDataDir = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\tmpStatCrew\"
                If sUserAppsDataDir.Trim.EndsWith("\") = False Then sUserAppsDataDir = sUserAppsDataDir & "\"

                'check simple file in ClipDir
                If System.IO.File.Exists(sClipDirPath & sParamA & ".bmp") Or _
                    System.IO.File.Exists(sClipDirPath & sParamA & ".png") Or _
                    System.IO.File.Exists(sClipDirPath & sParamA & ".jpg") Or _
                    System.IO.File.Exists(sClipDirPath & sParamA & ".apng") Then

                    ' The four File.Exists calls in each group are joined with Or, which does not
                    ' short-circuit, so all four run even when the first one matches.
                    bResult = True
                    bRetBool = True
                ElseIf System.IO.File.Exists(sClipDirPath & "Templates\" & sParamA & ".bmp") Or _
                    System.IO.File.Exists(sClipDirPath & "Templates\" & sParamA & ".png") Or _
                    System.IO.File.Exists(sClipDirPath & "Templates\" & sParamA & ".jpg") Or _
                    System.IO.File.Exists(sClipDirPath & "Templates\" & sParamA & ".apng") Then

                    bResult = True
                    bRetBool = True
                ElseIf System.IO.File.Exists(sClipDirPath & "headshots\home\" & sParamA & ".bmp") Or _
                    System.IO.File.Exists(sClipDirPath & "headshots\home\" & sParamA & ".png") Or _
                    System.IO.File.Exists(sClipDirPath & "headshots\home\" & sParamA & ".jpg") Or _
                    System.IO.File.Exists(sClipDirPath & "headshots\home\" & sParamA & ".apng") Then

                    bResult = True
                    bRetBool = True
                ElseIf System.IO.File.Exists(sClipDirPath & "headshots\visitor\" & sParamA & ".bmp") Or _
                    System.IO.File.Exists(sClipDirPath & "headshots\visitor\" & sParamA & ".png") Or _
                    System.IO.File.Exists(sClipDirPath & "headshots\visitor\" & sParamA & ".jpg") Or _
                    System.IO.File.Exists(sClipDirPath & "headshots\visitor\" & sParamA & ".apng") Then

                    bResult = True
                    bRetBool = True
                ElseIf System.IO.File.Exists(sUserAppsDataDir & sParamA & ".bmp") Or _
                    System.IO.File.Exists(sUserAppsDataDir & sParamA & ".png") Or _
                    System.IO.File.Exists(sUserAppsDataDir & sParamA & ".jpg") Or _
                    System.IO.File.Exists(sUserAppsDataDir & sParamA & ".apng") Then

                    bResult = True
                    bRetBool = True
                Else
                    bResult = False
                    bRetBool = False
                End If

            End If
        End If

        Return bRetBool
    End Function

    ''' <summary>
    ''' Only checks that A can be read as an Integer; B is ignored and bResult is only ever set to
    ''' True. Example: "12" succeeds, "3.5" passes IsNumeric and converts to 4 under VB rounding,
    ''' and "abc" fails.
    ''' </summary>
    Private Function bCompare_GotoFrame(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean) As Boolean
        Dim bRetBool As Boolean = False
        If sParamA Is Nothing Then
            bRetBool = False
        Else
            If sParamA.Trim = "" Then
                bRetBool = False
            Else
                'frame number is passed as ParamA, the value must be numeric.
                If IsNumeric(sParamA) = True Then
                    Dim _framenumber As Integer = 0
                    Try
                        ' "3000000000" passes IsNumeric but does not fit in an Integer, so the
                        ' conversion throws and the function returns False.
                        _framenumber = CType(sParamA, Integer)
                    Catch ex As Exception
                        Return False
                    End Try
                    ' Assigns to a ByVal copy only; the converted frame number does not leave this
                    ' function.
                    sParamA = _framenumber.ToString
                    bResult = True
                    bRetBool = True
                Else
                    bRetBool = False
                End If
            End If
        End If

        Return bRetBool
    End Function

    ''' <summary>
    ''' Tests whether integer A lies within the inclusive range written in B as "low&gt;high".
    ''' Example: A "10" with "3&gt;10" is True because both bounds are inclusive, while with
    ''' "10&gt;3" no A can pass both tests. A B with no "&gt;" or with more than one, such as
    ''' "1&gt;2&gt;3", fails.
    ''' </summary>
    Private Function bCompare_NumberSpan(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean) As Boolean
        Dim bRetBool As Boolean = False
        If sParamA Is Nothing Or sParamB Is Nothing Then
            bRetBool = False
        Else
            If sParamB.Trim = "" Or sParamA.Trim = "" Then
                bRetBool = False
            Else
                ' example Param A= 2 ; paramB= 3>10 (span of numbers )
                If IsNumeric(sParamA.Trim.ToUpper) = True Then
                    If sParamB.Contains(">") Then
                        'break the span of numbers string into 2 numbers
                        Dim _spanParts As String() = sParamB.Split(">"c)
                        If _spanParts Is Nothing = False Then
                            If _spanParts.Length = 2 Then
                                'examine the parts that should be numeric strings
                                If _spanParts(0) Is Nothing = False And _spanParts(1) Is Nothing = False Then
                                    ' -255 is both the starting value and the error marker, so a
                                    ' bound or value that really equals -255, as in B "-300>-255",
                                    ' is treated as a conversion failure.
                                    Dim iSingleNumber As Integer = -255
                                    Dim iSpanNumberValue1 As Integer = -255
                                    Dim iSpanNumberValue2 As Integer = -255
                                    Dim bErr As Boolean = False
                                    'convert the values to integers
                                    Try
                                        iSpanNumberValue1 = CType(_spanParts(0), Integer)
                                        iSpanNumberValue2 = CType(_spanParts(1), Integer)
                                        iSingleNumber = CType(sParamA.Trim.ToUpper, Integer)
                                    Catch ex As Exception
                                        bErr = True
                                    End Try
                                    If bErr Or iSpanNumberValue1 = -255 Or iSpanNumberValue2 = -255 Or iSingleNumber = -255 Then
                                        bRetBool = False
                                    Else
                                        'compare
                                        If iSingleNumber >= iSpanNumberValue1 And iSingleNumber <= iSpanNumberValue2 Then
                                            bResult = True
                                            bRetBool = True
                                        Else
                                            bResult = False
                                            bRetBool = True
                                        End If

                                    End If

                                Else
                                    bRetBool = False
                                End If
                            Else
                                bRetBool = False
                            End If
                        Else
                            bRetBool = False
                        End If
                    Else
                        bRetBool = False
                    End If

                Else
                    bRetBool = False

                End If

            End If
        End If

        Return bRetBool
    End Function

    ''' <summary>
    ''' A is trimmed and uppercased but B is only uppercased, so B " ab" never matches because A has
    ''' lost its leading spaces. A blank B fails rather than matching everything, and an empty A
    ''' with a non-blank B succeeds with a false result. String.StartsWith here compares using the
    ''' current culture.
    ''' </summary>
    Private Function bCompare_StartsWith(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean) As Boolean
        Dim bRetBool As Boolean = False
        If sParamA Is Nothing Or sParamB Is Nothing Then
            bRetBool = False
        Else
            If sParamB.Trim = "" Then
                bRetBool = False
            Else
                If sParamA.Trim.ToUpper.StartsWith(sParamB.ToUpper) = True Then
                    bResult = True
                    bRetBool = True
                Else
                    bResult = False
                    bRetBool = True
                End If
            End If
        End If

        Return bRetBool
    End Function

    ''' <summary>
    ''' Same rules applied at the end of the string: A "Wildcats " becomes "WILDCATS" and matches B
    ''' "cats", while trailing spaces in B prevent a match.
    ''' </summary>
    Private Function bCompare_EndsWith(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean) As Boolean
        Dim bRetBool As Boolean = False
        If sParamA Is Nothing Or sParamB Is Nothing Then
            bRetBool = False
        Else
            If sParamB.Trim = "" Then
                bRetBool = False
            Else
                If sParamA.Trim.ToUpper.EndsWith(sParamB.ToUpper) = True Then
                    bResult = True
                    bRetBool = True
                Else
                    bResult = False
                    bRetBool = True
                End If
            End If
        End If

        Return bRetBool
    End Function

    ''' <summary>
    ''' Three modes are tried in order: integer comparison when both sides are numeric, an emptiness
    ''' test when B is the keyword EMPTY or NULL, otherwise trimmed case-insensitive text. Integer
    ''' conversion rounds, so "2.5" equals "2" and "3.5" equals "4". Numeric strings too large for
    ''' an Integer fail instead of falling back to text.
    ''' </summary>
    Private Function bCompare_EqualTo(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean) As Boolean
        Dim bRetBool As Boolean = False

        If sParamA Is Nothing Or sParamB Is Nothing Then
            bRetBool = False
        Else
            'check the 2 args to see if they are both strings or numbers.
            'if either one is not an int, the we do a boilerplate compare assuming
            ' a string comparison
            If IsNumeric(sParamA.Trim.ToUpper) = True And IsNumeric(sParamB.Trim.ToUpper) = True Then
                'both are numbers so we must try an INT compare.
                Dim _iParamA As Integer = 0
                Dim _iParamB As Integer = 0
                Try
                    _iParamA = CType(sParamA.Trim.ToUpper, Integer)
                    _iParamB = CType(sParamB.Trim.ToUpper, Integer)
                Catch ex As Exception
                    bRetBool = False
                    Exit Function
                End Try

                ' now we can compare 
                If _iParamA = _iParamB Then
                    bResult = True
                    bRetBool = True
                Else
                    bResult = False
                    bRetBool = True
                End If
            ElseIf sParamB.Trim.ToUpper = "EMPTY" Or sParamB.Trim.ToUpper = "NULL" Then
                ' With B "EMPTY" or "NULL", A "" or "   " gives True and any other text False; a
                ' numeric A such as "0" also lands here, because B is not numeric, and gives
                ' False.
                If sParamA.Trim = "" Then
                    bResult = True
                    bRetBool = True
                Else
                    bResult = False
                    bRetBool = True
                End If
            Else
                'both (or neither) are strings so we just do the compare
                If sParamA.Trim.ToUpper = sParamB.Trim.ToUpper Then
                    ' "Team A" against " team a" is True; "10" against "ten" is False, since only
                    ' one side is numeric and the text differs.
                    bResult = True
                    bRetBool = True
                Else
                    bResult = False
                    bRetBool = True
                End If
            End If
        End If

        Return bRetBool
    End Function

    ''' <summary>
    ''' Negation of bCompare_EqualTo for the same inputs, including the rounding and keyword rules;
    ''' its failure cases are the same, so an error never turns into True.
    ''' </summary>
    Private Function bCompare_NotEqualTo(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean) As Boolean
        Dim bRetBool As Boolean = False

        If sParamA Is Nothing Or sParamB Is Nothing Then
            bRetBool = False
        Else
            'check the 2 args to see if they are both strings or numbers.
            'if either one is not an int, the we do a boilerplate compare assuming
            ' a string comparison
            If IsNumeric(sParamA.Trim.ToUpper) = True And IsNumeric(sParamB.Trim.ToUpper) = True Then
                'both are numbers so we must try an INT compare.
                Dim _iParamA As Integer = 0
                Dim _iParamB As Integer = 0
                Try
                    _iParamA = CType(sParamA.Trim.ToUpper, Integer)
                    _iParamB = CType(sParamB.Trim.ToUpper, Integer)
                Catch ex As Exception
                    bRetBool = False
                    Exit Function
                End Try

                ' now we can compare 
                If Not _iParamA = _iParamB Then
                    bResult = True
                    bRetBool = True
                Else
                    bResult = False
                    bRetBool = True
                End If
            ElseIf sParamB.Trim.ToUpper = "EMPTY" Or sParamB.Trim.ToUpper = "NULL" Then
                ' With B "EMPTY" or "NULL", any non-blank A gives True.
                If Not sParamA.Trim = "" Then
                    bResult = True
                    bRetBool = True
                Else
                    bResult = False
                    bRetBool = True
                End If
            Else
                'both (or neither) are strings so we just do the compare
                If Not sParamA.Trim.ToUpper = sParamB.Trim.ToUpper Then
                    bResult = True
                    bRetBool = True
                Else
                    bResult = False
                    bRetBool = True
                End If
            End If
        End If

        Return bRetBool
    End Function

    ''' <summary>
    ''' Both operands must be numeric and fit in an Integer, otherwise it returns False, so text
    ''' input never reaches the Else outcome. Example: "7" against "3" is True; "3.4" against "3" is
    ''' False because 3.4 rounds to 3.
    ''' </summary>
    Private Function bCompare_GreaterThan(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean) As Boolean
        Dim bRetBool As Boolean = False

        If sParamA Is Nothing Or sParamB Is Nothing Then
            bRetBool = False
        Else
            'check the 2 args to see if they are both numbers.
            'if either one is not an int, the we return false

            If IsNumeric(sParamA.Trim.ToUpper) = True And IsNumeric(sParamB.Trim.ToUpper) = True Then
                'both are numbers so we must try an INT compare.
                Dim _iParamA As Integer = 0
                Dim _iParamB As Integer = 0
                Try
                    _iParamA = CType(sParamA.Trim.ToUpper, Integer)
                    _iParamB = CType(sParamB.Trim.ToUpper, Integer)
                Catch ex As Exception
                    bRetBool = False
                    Exit Function
                End Try


                ' now we can compare 
                If _iParamA > _iParamB Then
                    bResult = True
                    bRetBool = True
                Else
                    bResult = False
                    bRetBool = True
                End If
            Else
                bRetBool = False
            End If
        End If

        Return bRetBool
    End Function

    ''' <summary>
    ''' Inclusive form of the greater-than test: "3" against "3" is True, and "2.6" against "3" is
    ''' True because 2.6 rounds to 3.
    ''' </summary>
    Private Function bCompare_GreaterThanEqualTo(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean) As Boolean
        Dim bRetBool As Boolean = False

        If sParamA Is Nothing Or sParamB Is Nothing Then
            bRetBool = False
        Else
            'check the 2 args to see if they are both numbers.
            'if either one is not an int, the we return false
            If IsNumeric(sParamA.Trim.ToUpper) = True And IsNumeric(sParamB.Trim.ToUpper) = True Then
                'both are numbers so we must try an INT compare.
                Dim _iParamA As Integer = 0
                Dim _iParamB As Integer = 0
                Try
                    _iParamA = CType(sParamA.Trim.ToUpper, Integer)
                    _iParamB = CType(sParamB.Trim.ToUpper, Integer)
                Catch ex As Exception
                    bRetBool = False
                    Exit Function
                End Try

                ' now we can compare 
                If _iParamA >= _iParamB Then
                    bResult = True
                    bRetBool = True
                Else
                    bResult = False
                    bRetBool = True
                End If
            Else
                bRetBool = False
            End If
        End If

        Return bRetBool
    End Function

    ''' <summary>
    ''' Strict less-than on rounded integers: "2" against "3" is True, while "3.2" against "3" is
    ''' False because both become 3.
    ''' </summary>
    Private Function bCompare_LessThan(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean) As Boolean
        Dim bRetBool As Boolean = False

        If sParamA Is Nothing Or sParamB Is Nothing Then
            bRetBool = False
        Else
            'check the 2 args to see if they are both numbers.
            'if either one is not an int, the we return false

            If IsNumeric(sParamA.Trim.ToUpper) = True And IsNumeric(sParamB.Trim.ToUpper) = True Then
                'both are numbers so we must try an INT compare.
                Dim _iParamA As Integer = 0
                Dim _iParamB As Integer = 0
                Try
                    _iParamA = CType(sParamA.Trim.ToUpper, Integer)
                    _iParamB = CType(sParamB.Trim.ToUpper, Integer)
                Catch ex As Exception
                    bRetBool = False
                    Exit Function
                End Try


                ' now we can compare 
                If _iParamA < _iParamB Then
                    bResult = True
                    bRetBool = True
                Else
                    bResult = False
                    bRetBool = True
                End If
            Else
                bRetBool = False
            End If
        End If

        Return bRetBool
    End Function

    ''' <summary>
    ''' Inclusive less-than: "3" against "3" is True; a non-numeric side returns False and so
    ''' ErrorResult.
    ''' </summary>
    Private Function bCompare_LessThanEqualTo(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean) As Boolean
        Dim bRetBool As Boolean = False

        If sParamA Is Nothing Or sParamB Is Nothing Then
            bRetBool = False
        Else
            'check the 2 args to see if they are both numbers.
            'if either one is not an int, the we return false

            If IsNumeric(sParamA.Trim.ToUpper) = True And IsNumeric(sParamB.Trim.ToUpper) = True Then
                'both are numbers so we must try an INT compare.
                Dim _iParamA As Integer = 0
                Dim _iParamB As Integer = 0
                Try
                    _iParamA = CType(sParamA.Trim.ToUpper, Integer)
                    _iParamB = CType(sParamB.Trim.ToUpper, Integer)
                Catch ex As Exception
                    bRetBool = False
                    Exit Function
                End Try


                ' now we can compare 
                If _iParamA <= _iParamB Then
                    bResult = True
                    bRetBool = True
                Else
                    bResult = False
                    bRetBool = True
                End If
            Else
                bRetBool = False
            End If
        End If

        Return bRetBool
    End Function

    ''' <summary>
    ''' Formats A as a whole-number percentage of B; bResult is not set. B must be a positive
    ''' integer: zero, a negative B or non-numeric input returns False without assigning the text.
    ''' </summary>
    Private Function bCompare_CalcPercentage(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean, ByRef sReturntextValue As String) As Boolean
        Dim bRetBool As Boolean = False
        Dim bRetSuccess As Boolean = False
        'examines and then calculates a percentile "77%" based on 2 passed args
        ' each must be integers
        If sParamA Is Nothing Or sParamB Is Nothing Then
            bRetBool = False
        Else
            'check the 2 args to see if they are both numbers
            'if either one is not an int, the we just return false
            If IsNumeric(sParamA.Trim.ToUpper) = True And IsNumeric(sParamB.Trim.ToUpper) = True Then
                Dim _iParamA As Integer = 0
                Dim _iParamB As Integer = 0
                Dim _fPercentage As Decimal = 0.0
                Dim bErr As Boolean = False
                Try
                    _iParamA = CType(sParamA.Trim.ToUpper, Integer)
                    _iParamB = CType(sParamB.Trim.ToUpper, Integer)
                Catch ex As Exception
                    bErr = True
                End Try

                'now if all is well and the ParamB is > 0 then we divide and multiply the quotient by 100 
                ' to get a % and return that as the 'true(yes)' so by omission then a 0 returns False(no)
                If bErr = False Then
                    If _iParamB > 0 Then
                        ' Integer / performs floating-point division, so 1/8 gives 0.125 rather
                        ' than 0; the quotient is converted to Decimal before scaling by 100.
                        _fPercentage = CType(_iParamA / _iParamB, Decimal)
                        _fPercentage = _fPercentage * 100
                        Try
                            ' Math.Round on a Decimal rounds halves to the nearest even number:
                            ' 1/8 gives 12.5 and becomes "12%", 3/8 gives 37.5 and becomes "38%".
                            ' A larger than B is allowed, so 150 and 100 give "150%".
                            sReturntextValue = Math.Round(_fPercentage) & "%"
                        Catch ex As Exception
                            sReturntextValue = ""
                            bErr = True
                        End Try
                        If bErr = False Then
                            bRetSuccess = True
                        End If
                    End If
                End If
            Else
                bRetBool = False
            End If
        End If

        ' The result comes only from bRetSuccess, which is set once the text has been built.
        bRetBool = bRetSuccess
        Return bRetBool
    End Function

    ''' <summary>
    ''' Measures the time from A to B and formats what remains; bResult is not set. An unparseable A
    ''' becomes the current time, while an unparseable B fails. Both are parsed with DateTime.Parse
    ''' under the current culture.
    ''' </summary>
    Private Function bCompare_CalcDaysUntil(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean, ByRef sReturntextValue As String) As Boolean
        Dim bRetBool As Boolean = False
        Dim bRetSuccess As Boolean = False
        'examines and then calculates the time remaining from sParamA:DateA until sParamB:DateB
        ' each must be Datetime format MM/DD/YY HH:MM:SS either 24 or 12 hour and passed as strings

        If sParamA Is Nothing Or sParamB Is Nothing Then
            bRetBool = False
        Else

            Dim _dtA, _dtB As DateTime
            Try
                _dtA = DateTime.Parse(sParamA)
            Catch ex As Exception
                ' Because of this fallback, any text in A that does not parse, such as a label,
                ' yields the time left from now.
                _dtA = DateTime.Now
            End Try

            Dim _bErr As Boolean = False

            Try
                _dtB = DateTime.Parse(sParamB)
            Catch ex As Exception
                _bErr = True
            End Try

            If _bErr = True Then
                sReturntextValue = ""
                bRetBool = False
            Else
                ' Positive when B is later than A; a target already passed gives a negative span,
                ' reported as zero below.
                Dim tsDiff As TimeSpan = _dtB - _dtA
                Dim sBuild As String = ""
                ' A B whose time part is zero to the second selects the single-unit text; any
                ' other time of day selects the three-part text.
                If _dtB.TimeOfDay.Hours = 0 And _dtB.TimeOfDay.Minutes = 0 And _dtB.TimeOfDay.Seconds = 0 Then
                    ' DateB has no time of day, so we return a single down-scaled measurement:
                    ' days, or else hours, or else minutes remaining
                    Select Case tsDiff.TotalMinutes
                        Case Is >= 0
                            ' Units are tested largest first on the span's components: 1 day 14
                            ' hours gives "1 Day", 5 hours 30 minutes gives "5 Hrs", 1 minute 40
                            ' seconds gives "1 Min". Less than a minute reaches the final branch.
                            If tsDiff.Days > 0 Then
                                If tsDiff.Days > 1 Then
                                    sBuild = String.Format("{0} Days", tsDiff.Days)
                                Else
                                    sBuild = String.Format("{0} Day", tsDiff.Days)
                                End If
                            ElseIf tsDiff.Hours > 0 Then
                                If tsDiff.Hours > 1 Then
                                    sBuild = String.Format("{0} Hrs", tsDiff.Hours)
                                Else
                                    sBuild = String.Format("{0} Hr", tsDiff.Hours)
                                End If
                            ElseIf tsDiff.Minutes > 0 Then
                                If tsDiff.Minutes > 1 Then
                                    sBuild = String.Format("{0} Mins", tsDiff.Minutes)
                                Else
                                    sBuild = String.Format("{0} Min", tsDiff.Minutes)
                                End If
                            Else
                                'all values of time remaining are 0 or less
                                sBuild = "0 Days"
                            End If

                        ' Negative span: B is earlier than A.
                        Case Else
                            ' the number ofdays remaining are negative so we dont show them
                            sBuild = "0 Days"
                    End Select
                Else
                    'DateB has a time of day
                    If tsDiff.TotalMinutes >= 0 Then
                        ' Example: a span of 2 days 3 hours 15 minutes 40 seconds gives "2 Days :
                        ' 3 Hrs : 15 Mins"; seconds do not appear in the text.
                        sBuild = String.Format("{0} Days : {1} Hrs : {2} Mins", tsDiff.Days, tsDiff.Hours, tsDiff.Minutes, tsDiff.Seconds)
                        ' so the 'return' value is the difference
                    Else
                        ' the number of days remaining are negative so we dont show them
                        sBuild = "0 Days : 0 Hrs : 0 Mins"
                    End If
                End If

                ' Every path that parsed B stores its text here and reports success.
                sReturntextValue = sBuild
                bRetBool = True
            End If

        End If

        Return bRetBool
    End Function

    ''' <summary>
    ''' Adds two integer operands and returns the sum as text: "12" and "30" give "42". Operands are
    ''' rounded on conversion, so "2.5" plus "1" gives "3".
    ''' </summary>
    Private Function bCompare_CalcSum(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean, ByRef sReturntextValue As String) As Boolean
        Dim bRetBool As Boolean = False
        ' Cleared first so every failure path leaves an empty string.
        sReturntextValue = ""
        'examines the 2 passed args with 'sum of the values' and returns text(sum)
        ' each arg must be values, and must be integers
        If sParamA Is Nothing Or sParamB Is Nothing Then
            bRetBool = False
        Else
            'check the 2 args to see if they are both numbers
            'if either one is not an int, the we just return false
            If IsNumeric(sParamA.Trim.ToUpper) = True And IsNumeric(sParamB.Trim.ToUpper) = True Then
                Dim _iParamA As Integer = 0
                Dim _iParamB As Integer = 0
                Dim _fsum As Integer = 0
                Dim bErr As Boolean = False
                Try
                    _iParamA = CType(sParamA.Trim.ToUpper, Integer)
                    _iParamB = CType(sParamB.Trim.ToUpper, Integer)
                Catch ex As Exception
                    bErr = True
                End Try

                'now if all is well.
                If bErr = False Then
                    Try
                        ' If the addition throws, for instance on Integer overflow as with
                        ' 2147483647 plus 1, the exception is caught and the function fails with
                        ' empty text.
                        _fsum = _iParamA + _iParamB
                        sReturntextValue = CType(_fsum, String)
                    Catch ex As Exception
                        sReturntextValue = ""
                        bErr = True
                    End Try
                    If bErr = False Then
                        ' bResult is set here, but GetRuleResult ignores it for CALC_ operators.
                        bResult = True
                        bRetBool = True
                    End If
                Else
                    bRetBool = False
                End If
            Else
                bRetBool = False
            End If
        End If

        Return bRetBool
    End Function

    ''' <summary>
    ''' Computes A minus B as text: "10" and "3" give "7", "3" and "10" give "-7". Success is
    ''' carried only by bRetSuccess; bResult is not set.
    ''' </summary>
    Private Function bCompare_CalcDifference(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean, ByRef sReturntextValue As String) As Boolean
        Dim bRetBool As Boolean = False
        Dim bRetSuccess As Boolean = False
        sReturntextValue = ""
        'examines the 2 passed args with 'difference of the values' and returns text(difference)
        ' each arg must be values, and must be integers
        If sParamA Is Nothing Or sParamB Is Nothing Then
            bRetBool = False
        Else
            'check the 2 args to see if they are both numbers
            'if either one is not an int, the we just return false
            If IsNumeric(sParamA.Trim.ToUpper) = True And IsNumeric(sParamB.Trim.ToUpper) = True Then
                Dim _iParamA As Integer = 0
                Dim _iParamB As Integer = 0
                Dim _iDiff As Integer = 0
                Dim bErr As Boolean = False
                Try
                    _iParamA = CType(sParamA.Trim.ToUpper, Integer)
                    _iParamB = CType(sParamB.Trim.ToUpper, Integer)
                Catch ex As Exception
                    bErr = True
                End Try

                'now if all is well.
                If bErr = False Then
                    Try
                        ' An exception from the subtraction, such as Integer overflow, is caught
                        ' and reported as failure with empty text.
                        _iDiff = _iParamA - _iParamB
                        sReturntextValue = CType(_iDiff, String)
                    Catch ex As Exception
                        sReturntextValue = ""
                        bErr = True
                    End Try
                    If bErr = False Then
                        bRetSuccess = True
                    End If
                Else
                    bRetBool = False
                End If
            Else
                bRetBool = False
            End If
        End If

        bRetBool = bRetSuccess
        Return bRetBool
    End Function

    ''' <summary>
    ''' Returns the first N characters of A, with N taken from B. An empty A returns True with empty
    ''' text, and Nothing on either side fails. N defaults to 1 for a non-numeric B and is raised to
    ''' 1 for zero or a negative B. A is not trimmed, so leading spaces count toward N.
    ''' </summary>
    Private Function bCompare_ReturnSubstring(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean, ByRef sReturntextValue As String) As Boolean
        Dim bRetBool As Boolean = False
        sReturntextValue = ""
        'returns the first letters of the source string
        ' ParamA = source string, ParamB = number of lettlers to go in
        If sParamA Is Nothing Or sParamB Is Nothing Then
            Return False
        End If

        If String.IsNullOrEmpty(sParamA) Then
            Return True
        End If
        'the number of letters given in ParamB (e.g. "3") returns the
        'first 3 letters of the source string.
        'Veriables Init and Declaration
        Dim iLettersToReturn As Integer = 1
        If IsNumeric(sParamB.Trim.ToUpper) = True Then
            'default = 1
            Try
                ' B is converted untrimmed and rounded, so "2.5" gives 2; a value too large for an
                ' Integer throws and falls back to 1.
                iLettersToReturn = CType(sParamB, Integer)
            Catch ex As Exception
                iLettersToReturn = 1
            End Try

            If iLettersToReturn <= 0 Then
                iLettersToReturn = 1
            End If
        End If

        ' Example: A "Wildcats" with B "3" gives "Wil"; B "20" exceeds the length and falls to the
        ' branch below.
        If sParamA.Length >= iLettersToReturn Then
            Try
                sReturntextValue = sParamA.Substring(0, iLettersToReturn)
            Catch ex As Exception
                sReturntextValue = ""
            End Try
        Else
            'let the value be whatever string length the source string is, not more not less
            Try
                ' Taking the full length returns all of A, so a count longer than the source never
                ' throws.
                sReturntextValue = sParamA.Substring(0, sParamA.Length)
            Catch ex As Exception
                sReturntextValue = ""
            End Try
        End If

        bRetBool = True

        Return bRetBool
    End Function

    ''' <summary>
    ''' Trims and uppercases the operator, writes the canonical name back through sOp on success or
    ''' an empty string on failure, and reports whether it is one of the seventeen recognised names.
    ''' Each accepted name has its own branch in GetRuleResult. sOp must not be Nothing, since Trim
    ''' is called on it directly.
    ''' </summary>
    Private Function CleanAndValidateOperator(ByRef sOp As String) As Boolean
        Dim bRetBool As Boolean = False
        'Here we simply check to see if the string value passed is part of a decision making
        'true enum string, by way of a select case. We also trim and set uppercase
        Dim _sHolder As String = sOp.Trim.ToUpper
        ' Not applies only to the first comparison, so this reads as (not empty) Or (equals NONE):
        ' "NONE" enters the Select Case and is rejected by Case Else, while an empty or all-space
        ' name takes the Else branch. Example: " lessthan " becomes "LESSTHAN" and passes.
        If Not _sHolder = "" Or _sHolder = "NONE" Then
            Select Case _sHolder
                Case "LESSTHAN_EQUALTO"
                    sOp = "LESSTHAN_EQUALTO"
                    bRetBool = True
                Case "LESSTHAN"
                    sOp = "LESSTHAN"
                    bRetBool = True
                Case "GREATERTHAN"
                    sOp = "GREATERTHAN"
                    bRetBool = True
                Case "GREATERTHAN_EQUALTO"
                    sOp = "GREATERTHAN_EQUALTO"
                    bRetBool = True
                Case "EQUALTO"
                    sOp = "EQUALTO"
                    bRetBool = True
                Case "NOT_EQUALTO"
                    sOp = "NOT_EQUALTO"
                    bRetBool = True
                Case "STARTS_WITH"
                    sOp = "STARTS_WITH"
                    bRetBool = True
                Case "ENDS_WITH"
                    sOp = "ENDS_WITH"
                    bRetBool = True
                Case "NUMBER_SPAN"
                    sOp = "NUMBER_SPAN"
                    bRetBool = True
                Case "IS_AN_IMAGE_FILE"
                    sOp = "IS_AN_IMAGE_FILE"
                    bRetBool = True
                Case "SHOW_FRAME_NUMBER"
                    sOp = "SHOW_FRAME_NUMBER"
                    bRetBool = True
                Case "STOP_AT_FRAME_NUMBER"
                    sOp = "STOP_AT_FRAME_NUMBER"
                    bRetBool = True
                Case "CALC_PERCENTAGE"
                    sOp = "CALC_PERCENTAGE"
                    bRetBool = True
                Case "CALC_SUM"
                    sOp = "CALC_SUM"
                    bRetBool = True
                Case "CALC_SUBSTRING"
                    sOp = "CALC_SUBSTRING"
                    bRetBool = True
                Case "CALC_DIFFERENCE"
                    sOp = "CALC_DIFFERENCE"
                    bRetBool = True
                Case "CALC_DAYSUNTIL"
                    sOp = "CALC_DAYSUNTIL"
                    bRetBool = True
                Case Else
                    ' Unknown names, "NONE" among them, clear the operator, and because the caller
                    ' passes its field ByRef the stored operator is cleared too.
                    sOp = ""
                    bRetBool = False
            End Select
        Else
            sOp = ""
            bRetBool = False
        End If
        Return bRetBool
    End Function

End Class
