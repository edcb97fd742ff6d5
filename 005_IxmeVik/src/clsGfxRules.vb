''' <summary>
''' Holds one configurable display rule and evaluates it: two operand strings are read from data
''' sources, combined by a named operator, and turned either into a show/hide action or into a
''' computed text. GetRuleResult is the entry point; it normalizes the stored operator through
''' CleanAndValidateOperator, then calls ExtractDataObjValues_ParamA and ExtractDataObjValues_ParamB
''' to read the operands from controls on frmUI, from clsWebVBLs.classVBL, or from the current
''' clock. Both strings then go to one private bCompare_ function per operator. Comparison functions
''' report through a ByRef flag and pick ThenResult, ElseResult or ErrorResult, while CALC_
''' functions write ReturnTextValue instead. Because the class is Serializable, every configured
''' source, index, operator and result travels with a serialized rule.
''' </summary>
<Serializable()> _
Public Class clsGfxRules

#Region "Public Properties and Enumerations"

    ''' <summary>
    ''' Sources for the first operand. The numeric values are separate from ParamBTypes, so a stored
    ''' number must be read back with the matching enum.
    ''' </summary>
    Public Enum ParamATypes
        None = 0
        RTD1 = 1
        RTD2 = 2
        XML = 3
        Registry = 4
        XML2 = 5
        DateTime = 6
        RTD3 = 7
        RTD4 = 8
    End Enum
    ''' <summary>
    ''' Sources for the second operand. UserDefined takes value 5 here, which shifts every later
    ''' member by one against ParamATypes. For example, XML2 is 5 in ParamATypes but 6 here, and 5
    ''' here means UserDefined. Casting a number from one enum to the other silently picks a
    ''' different source.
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
        RTD3 = 8
        RTD4 = 9
    End Enum
    ''' <summary>
    ''' Outcome handed back to the caller of GetRuleResult. NONE is also the default for all three
    ''' result fields, so an unconfigured rule yields NONE whichever branch is taken.
    ''' </summary>
    Public Enum ResultActions
        NONE = 0
        SHOW = 1
        HIDE = 2
    End Enum

    ''' <summary>
    ''' Nothing to set up here; every field gets its default from its own initializer below.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Chooses which branch of ExtractDataObjValues_ParamA runs. None makes that extraction fail,
    ''' so GetRuleResult falls to ErrorResult.
    ''' </summary>
    Private _ParamA As ParamATypes = ParamATypes.None
    Property ParamA_SRC() As ParamATypes
        Get
            Return _ParamA
        End Get
        Set(ByVal value As ParamATypes)
            _ParamA = value
        End Set
    End Property

    ''' <summary>
    ''' -1 marks "not set". ExtractDataObjValues_ParamA rejects any negative value before looking at
    ''' the source. The meaning of a non-negative value depends on _ParamA: an element position for
    ''' RTD and XML sources, a format selector for DateTime, and the argument to GetVBL for
    ''' Registry.
    ''' </summary>
    Dim _ParamA_Idx As Integer = -1
    Property ParamA_Index() As Integer
        Get
            Return _ParamA_Idx
        End Get
        Set(ByVal value As Integer)
            _ParamA_Idx = value
        End Set
    End Property

    ''' <summary>
    ''' Chooses which branch of ExtractDataObjValues_ParamB runs. UserDefined is the only source
    ''' that does not also need a valid _ParamB_Idx.
    ''' </summary>
    Private _ParamB As ParamBTypes = ParamBTypes.None
    Property ParamB_SRC() As ParamBTypes
        Get
            Return _ParamB
        End Get
        Set(ByVal value As ParamBTypes)
            _ParamB = value
        End Set
    End Property

    ''' <summary>
    ''' Same -1 convention as _ParamA_Idx. It is ignored entirely when _ParamB is UserDefined. The
    ''' DateTime selector values here do not match those used for ParamA.
    ''' </summary>
    Dim _ParamB_Idx As Integer = -1
    Property ParamB_Index() As Integer
        Get
            Return _ParamB_Idx
        End Get
        Set(ByVal value As Integer)
            _ParamB_Idx = value
        End Set
    End Property

    ''' <summary>
    ''' Returned unchanged as the second operand when _ParamB is UserDefined. An empty string is
    ''' still a successful extraction, so a rule can supply "" or, for EQUALTO and NOT_EQUALTO, the
    ''' words EMPTY or NULL.
    ''' </summary>
    Dim _ParamB_UserSting As String = ""
    Property ParamB_UserString() As String
        Get
            Return _ParamB_UserSting
        End Get
        Set(ByVal value As String)
            _ParamB_UserSting = value
        End Set
    End Property

    ''' <summary>
    ''' Operator name matched in GetRuleResult. CleanAndValidateOperator receives this field ByRef,
    ''' so every evaluation rewrites it to the trimmed upper-case name, or to "" if the name is not
    ''' recognised. After one failed evaluation the stored text is therefore gone.
    ''' </summary>
    Dim _Operator As String = "NONE"
    Property Param_Operator() As String
        Get
            Return _Operator
        End Get
        Set(ByVal value As String)
            _Operator = value
        End Set
    End Property

    ''' <summary>
    ''' Returned when a comparison operator succeeds and its condition holds.
    ''' </summary>
    Dim _ThenResult As ResultActions = ResultActions.NONE
    Property ThenResult() As ResultActions
        Get
            Return _ThenResult
        End Get
        Set(ByVal value As ResultActions)
            _ThenResult = value
        End Set
    End Property

    ''' <summary>
    ''' Returned when a comparison operator succeeds and its condition does not hold.
    ''' </summary>
    Dim _ElseResult As ResultActions = ResultActions.NONE
    Property ElseResult() As ResultActions
        Get
            Return _ElseResult
        End Get
        Set(ByVal value As ResultActions)
            _ElseResult = value
        End Set
    End Property

    ''' <summary>
    ''' Returned when the operator is unknown, when either operand cannot be extracted, or when the
    ''' bCompare_ function reports that it could not decide, for example on non-numeric input to
    ''' GREATERTHAN.
    ''' </summary>
    Dim _ErrorResult As ResultActions = ResultActions.NONE
    Property ErrorResult() As ResultActions
        Get
            Return _ErrorResult
        End Get
        Set(ByVal value As ResultActions)
            _ErrorResult = value
        End Set
    End Property

    ''' <summary>
    ''' Written only by the CALC_ operators in GetRuleResult. On a failed or blank calculation it is
    ''' set to "". Comparison operators never touch it, so it keeps whatever an earlier CALC_
    ''' evaluation left.
    ''' </summary>
    Dim _ReturnText As String = ""
    Property ReturnTextValue() As String
        Get
            Return _ReturnText
        End Get
        Set(ByVal value As String)
            _ReturnText = value
        End Set
    End Property


#End Region '"Public Properties and Enumerations"

#Region "Public Functions"

    ''' <summary>
    ''' Runs the whole rule. Validate the operator, extract A, extract B, reject missing values,
    ''' then dispatch on the operator name. For comparison operators raResultAction receives
    ''' ThenResult, ElseResult or ErrorResult. For CALC_ operators only _ReturnText changes and
    ''' raResultAction keeps the value the caller passed in. Any early exit before dispatch assigns
    ''' ErrorResult.
    ''' </summary>
    Public Sub GetRuleResult(ByRef raResultAction As ResultActions)
        'the final output is raResultAction As ResultActions

        Dim sParamA As String = "NOTHING"
        Dim sParamB As String = "NOTHING"
        ' Shared output slot for whichever bCompare_ function runs. The CALC_ branches never read
        ' it.
        Dim bResult As Boolean = False


        ' Must run before the dispatch below, because it rewrites _Operator in place to the
        ' canonical upper-case name that the Case labels expect. Unknown names, "" and "NONE" all
        ' land in the Case Else at the bottom.
        Select Case CleanAndValidateOperator(_Operator)
            Case True

                ' The first operand must extract successfully for every operator, including those
                ' that use only A.
                If Not ExtractDataObjValues_ParamA(sParamA) Then
                    raResultAction = _ErrorResult
                    Exit Sub
                Else
                    'do nothing - keep going...
                End If

                ' Extraction of B is required even for IS_AN_IMAGE_FILE, SHOW_FRAME_NUMBER and
                ' STOP_AT_FRAME_NUMBER, whose functions ignore B. Such a rule still needs a ParamB
                ' that extracts, for example UserDefined with any text.
                If Not ExtractDataObjValues_ParamB(sParamB) Then
                    raResultAction = _ErrorResult
                    Exit Sub
                Else
                    'do nothing - keep going
                End If

                'At this point - validate paramA and paramB. Make sure they both have values...
                If sParamA Is Nothing Or sParamB Is Nothing Then
                    raResultAction = _ErrorResult
                    Exit Sub
                End If

                ' Rejects the untouched sentinel. A source whose real value is the text "NOTHING"
                ' is treated the same way and yields ErrorResult.
                If sParamA = "NOTHING" Or sParamB = "NOTHING" Then
                    raResultAction = _ErrorResult
                    Exit Sub
                End If

                ' _Operator is already canonical here, so each Case compares against exactly the
                ' names CleanAndValidateOperator accepts.
                Select Case _Operator.Trim.ToUpper
                    ' Leaves raResultAction as the caller passed it in. For example, A =
                    ' "HOMETEAM" with B = "4" stores "HOME" in _ReturnText.
                    Case Is = "CALC_SUBSTRING"
                        Dim sSubstring As String = ""
                        'Called when the first param is being converted into the substring and the then / else / errordo not point to - a new place
                        Select Case bCompare_ReturnSubstring(sParamA, sParamB, bResult, sSubstring)
                            Case True
                                ' A result that is empty or only whitespace is stored as "" rather
                                ' than as the raw text.
                                Select Case (sSubstring.Trim = "")
                                    Case False
                                        _ReturnText = sSubstring
                                        Exit Sub
                                    Case Else
                                        _ReturnText = ""
                                        Exit Sub
                                End Select

                            Case False
                                _ReturnText = ""
                                Exit Sub
                        End Select

                    ' Stores A minus B as text. For example, "10" and "12.5" give "-2.5".
                    ' Non-numeric input stores "".
                    Case Is = "CALC_DIFFERENCE"
                        Dim sDifference As String = ""
                        'Called when the first param is being converted into the substring and the then / else / errordo not point to - a new place
                        Select Case bCompare_CalcDifference(sParamA, sParamB, bResult, sDifference)
                            Case True
                                Select Case (sDifference.Trim = "")
                                    Case False
                                        _ReturnText = sDifference
                                        Exit Sub
                                    Case Else
                                        _ReturnText = ""
                                        Exit Sub
                                End Select

                            Case False
                                _ReturnText = ""
                                Exit Sub
                        End Select

                    ' Stores A plus B as text. For example, "12.5" and "7" give "19.5".
                    ' Non-numeric input or Decimal overflow stores "".
                    Case Is = "CALC_SUM"
                        Dim sSum As String = ""
                        'Called when the first param is being converted into the substring and the then / else / errordo not point to - a new place
                        Select Case bCompare_CalcSum(sParamA, sParamB, bResult, sSum)
                            Case True
                                Select Case (sSum.Trim = "")
                                    Case False
                                        _ReturnText = sSum
                                        Exit Sub
                                    Case Else
                                        _ReturnText = ""
                                        Exit Sub
                                End Select

                            Case False
                                _ReturnText = ""
                                Exit Sub
                        End Select

                    ' Stores a countdown text from date A to date B, such as "2 Days" or "1 Days :
                    ' 3 Hrs : 15 Mins". An unparseable B stores "".
                    Case Is = "CALC_DAYSUNTIL"
                        Dim sDaysUntil As String = ""
                        'Called when the first param is being converted into the substring and the then / else / errordo not point to - a new place
                        Select Case bCompare_CalcDaysUntil(sParamA, sParamB, bResult, sDaysUntil)
                            Case True
                                Select Case (sDaysUntil.Trim = "")
                                    Case False
                                        _ReturnText = sDaysUntil
                                        Exit Sub
                                    Case Else
                                        _ReturnText = ""
                                        Exit Sub
                                End Select

                            Case False
                                _ReturnText = ""
                                Exit Sub
                        End Select

                    ' Stores A as a whole-number percentage of B. For example, "45" and "60" give
                    ' "75%". A B of zero or below stores "".
                    Case Is = "CALC_PERCENTAGE"
                        Dim sPcntg As String = ""
                        'Called when the first param is being converted into the substring and the then / else / errordo not point to - a new place
                        Select Case bCompare_CalcPercentage(sParamA, sParamB, bResult, sPcntg)
                            Case True
                                Select Case (sPcntg.Trim = "")
                                    Case False
                                        _ReturnText = sPcntg
                                        Exit Sub
                                    Case Else
                                        _ReturnText = ""
                                        Exit Sub
                                End Select

                            Case False
                                _ReturnText = ""
                                Exit Sub
                        End Select


                    ' Every comparison branch follows the same pattern: the function's return
                    ' value says whether a decision was made (False selects ErrorResult), and
                    ' bResult says which way it went (Then or Else). This one is numeric only: "4"
                    ' against "4.0" gives ThenResult, while "abc" gives ErrorResult.
                    Case Is = "LESSTHAN_EQUALTO"
                        Select Case bCompare_LessThanEqualTo(sParamA, sParamB, bResult)
                            Case True
                                Select Case bResult
                                    Case True
                                        raResultAction = _ThenResult
                                    Case Else
                                        raResultAction = _ElseResult
                                End Select
                            Case False
                                raResultAction = _ErrorResult
                        End Select

                    ' Numeric only, strict. For example, "3" against "5" gives ThenResult, "5"
                    ' against "5" gives ElseResult.
                    Case Is = "LESSTHAN"
                        Select Case bCompare_LessThan(sParamA, sParamB, bResult)
                            Case True
                                Select Case bResult
                                    Case True
                                        raResultAction = _ThenResult
                                    Case Else
                                        raResultAction = _ElseResult
                                End Select
                            Case False
                                raResultAction = _ErrorResult
                        End Select

                    ' Numeric only, strict. Non-numeric text on either side gives ErrorResult
                    ' rather than a string ordering.
                    Case Is = "GREATERTHAN"
                        Select Case bCompare_GreaterThan(sParamA, sParamB, bResult)
                            Case True
                                Select Case bResult
                                    Case True
                                        raResultAction = _ThenResult
                                    Case Else
                                        raResultAction = _ElseResult
                                End Select
                            Case False
                                raResultAction = _ErrorResult
                        End Select

                    ' Numeric only, inclusive. For example, "5" against "5.00" gives ThenResult.
                    Case Is = "GREATERTHAN_EQUALTO"
                        Select Case bCompare_GreaterThanEqualTo(sParamA, sParamB, bResult)
                            Case True
                                Select Case bResult
                                    Case True
                                        raResultAction = _ThenResult
                                    Case Else
                                        raResultAction = _ElseResult
                                End Select
                            Case False
                                raResultAction = _ErrorResult
                        End Select

                    ' Compares as decimals when both sides are numeric and as case-insensitive
                    ' trimmed text otherwise. B equal to EMPTY or NULL tests whether A is blank.
                    Case Is = "EQUALTO"
                        Select Case bCompare_EqualTo(sParamA, sParamB, bResult)
                            Case True
                                Select Case bResult
                                    Case True
                                        raResultAction = _ThenResult
                                    Case Else
                                        raResultAction = _ElseResult
                                End Select
                            Case False
                                raResultAction = _ErrorResult
                        End Select

                    ' Exact inverse of EQUALTO, with the same numeric, text and EMPTY/NULL
                    ' handling.
                    Case Is = "NOT_EQUALTO"
                        Select Case bCompare_NotEqualTo(sParamA, sParamB, bResult)
                            Case True
                                Select Case bResult
                                    Case True
                                        raResultAction = _ThenResult
                                    Case Else
                                        raResultAction = _ElseResult
                                End Select
                            Case False
                                raResultAction = _ErrorResult
                        End Select

                    ' Case-insensitive prefix test of trimmed A against B. An empty or blank B
                    ' gives ErrorResult.
                    Case Is = "STARTS_WITH"
                        Select Case bCompare_StartsWith(sParamA, sParamB, bResult)
                            Case True
                                Select Case bResult
                                    Case True
                                        raResultAction = _ThenResult
                                    Case Else
                                        raResultAction = _ElseResult
                                End Select
                            Case False
                                raResultAction = _ErrorResult
                        End Select

                    ' Case-insensitive suffix test of trimmed A against B. An empty or blank B
                    ' gives ErrorResult.
                    Case Is = "ENDS_WITH"
                        Select Case bCompare_EndsWith(sParamA, sParamB, bResult)
                            Case True
                                Select Case bResult
                                    Case True
                                        raResultAction = _ThenResult
                                    Case Else
                                        raResultAction = _ElseResult
                                End Select
                            Case False
                                raResultAction = _ErrorResult
                        End Select

                    ' B carries a range written as low>high. For example, A = "22" with B =
                    ' "20>25" gives ThenResult, and A = "30" gives ElseResult.
                    Case Is = "NUMBER_SPAN"
                        Select Case bCompare_NumberSpan(sParamA, sParamB, bResult)
                            Case True
                                Select Case bResult
                                    Case True
                                        raResultAction = _ThenResult
                                    Case Else
                                        raResultAction = _ElseResult
                                End Select
                            Case False
                                raResultAction = _ErrorResult
                        End Select

                    Case Is = "NOT_NULL"

                    ' bCompare_ImageSRC returns True only when it also sets bResult True. A found
                    ' file therefore gives ThenResult, and a missing file gives ErrorResult;
                    ' ElseResult is never chosen on this branch.
                    Case Is = "IS_AN_IMAGE_FILE"
                        Select Case bCompare_ImageSRC(sParamA, sParamB, bResult)
                            Case True
                                Select Case bResult
                                    Case True
                                        raResultAction = _ThenResult
                                    Case Else
                                        raResultAction = _ElseResult
                                End Select


                            Case False
                                raResultAction = _ErrorResult
                        End Select

                    ' Passes for any numeric A and fails for anything else. bResult is always True
                    ' on success, so the outcome is ThenResult or ErrorResult.
                    Case Is = "SHOW_FRAME_NUMBER"
                        Select Case bCompare_GotoFrame(sParamA, sParamB, bResult)
                            Case True
                                Select Case bResult
                                    Case True
                                        raResultAction = _ThenResult
                                    Case Else
                                        raResultAction = _ElseResult
                                End Select


                            Case False
                                raResultAction = _ErrorResult
                        End Select

                    ' Uses the same function as SHOW_FRAME_NUMBER, so both operators reach
                    ' identical results for the same operands.
                    Case Is = "STOP_AT_FRAME_NUMBER"
                        Select Case bCompare_GotoFrame(sParamA, sParamB, bResult)
                            Case True
                                Select Case bResult
                                    Case True
                                        raResultAction = _ThenResult
                                    Case Else
                                        raResultAction = _ElseResult
                                End Select


                            Case False
                                raResultAction = _ErrorResult
                        End Select

                End Select

            ' Reached when CleanAndValidateOperator returned False, which also means _Operator has
            ' just been set to "".
            Case Else 'None or invalid Op.
                raResultAction = _ErrorResult
                Exit Sub
        End Select

    End Sub

    ''' <summary>
    ''' Reads the first operand into sParamAValue and returns True only when a value was obtained.
    ''' The result starts as False, so every path that does not explicitly succeed reports failure.
    ''' Each RTD and XML branch walks the same chain: the frmUI control exists, its value collection
    ''' exists, and the index lies inside it. Only then is the element read.
    ''' </summary>
    Public Function ExtractDataObjValues_ParamA(ByRef sParamAValue As String) As Boolean
        'Called before all comparisons to extract the param values

        ExtractDataObjValues_ParamA = False

        ' A negative index fails every source here, DateTime and Registry included. Because the
        ' default index is -1, a rule with a source but no index always errors.
        Select Case _ParamA_Idx
            Case Is >= 0

                Select Case _ParamA
                    Case Is = ParamATypes.RTD1
                        ' RTD1 to RTD4 differ only in which frmUI control they read.
                        ' GetConsoleDataFields is called again for each check and for the read, so
                        ' the array is fetched up to three times.
                        Select Case frmUI.UcExternalData1 Is Nothing
                            Case True
                                ExtractDataObjValues_ParamA = False
                            Case Else
                                Select Case frmUI.UcExternalData1.GetConsoleDataFields Is Nothing
                                    Case True
                                        ExtractDataObjValues_ParamA = False
                                    Case Else
                                        ' Bounds check. For example, with 5 fields, index 4 reads
                                        ' the last one and index 5 fails.
                                        Select Case frmUI.UcExternalData1.GetConsoleDataFields.Length > _ParamA_Idx
                                            Case True
                                                sParamAValue = frmUI.UcExternalData1.GetConsoleDataFields(_ParamA_Idx)
                                                ExtractDataObjValues_ParamA = True
                                            Case Else
                                                ExtractDataObjValues_ParamA = False
                                        End Select
                                End Select

                        End Select

                    Case Is = ParamATypes.RTD2
                        Select Case frmUI.UcExternalData2 Is Nothing
                            Case True
                                ExtractDataObjValues_ParamA = False
                            Case Else
                                Select Case frmUI.UcExternalData2.GetConsoleDataFields Is Nothing
                                    Case True
                                        ExtractDataObjValues_ParamA = False
                                    Case Else
                                        Select Case frmUI.UcExternalData2.GetConsoleDataFields.Length > _ParamA_Idx
                                            Case True
                                                sParamAValue = frmUI.UcExternalData2.GetConsoleDataFields(_ParamA_Idx)
                                                ExtractDataObjValues_ParamA = True
                                            Case Else
                                                ExtractDataObjValues_ParamA = False
                                        End Select
                                End Select

                        End Select

                    Case Is = ParamATypes.RTD3
                        Select Case frmUI.UcExternalData3 Is Nothing
                            Case True
                                ExtractDataObjValues_ParamA = False
                            Case Else
                                Select Case frmUI.UcExternalData3.GetConsoleDataFields Is Nothing
                                    Case True
                                        ExtractDataObjValues_ParamA = False
                                    Case Else
                                        Select Case frmUI.UcExternalData3.GetConsoleDataFields.Length > _ParamA_Idx
                                            Case True
                                                sParamAValue = frmUI.UcExternalData3.GetConsoleDataFields(_ParamA_Idx)
                                                ExtractDataObjValues_ParamA = True
                                            Case Else
                                                ExtractDataObjValues_ParamA = False
                                        End Select
                                End Select

                        End Select

                    Case Is = ParamATypes.RTD4
                        Select Case frmUI.UcExternalData4 Is Nothing
                            Case True
                                ExtractDataObjValues_ParamA = False
                            Case Else
                                Select Case frmUI.UcExternalData4.GetConsoleDataFields Is Nothing
                                    Case True
                                        ExtractDataObjValues_ParamA = False
                                    Case Else
                                        Select Case frmUI.UcExternalData4.GetConsoleDataFields.Length > _ParamA_Idx
                                            Case True
                                                sParamAValue = frmUI.UcExternalData4.GetConsoleDataFields(_ParamA_Idx)
                                                ExtractDataObjValues_ParamA = True
                                            Case Else
                                                ExtractDataObjValues_ParamA = False
                                        End Select
                                End Select

                        End Select

                    Case Is = ParamATypes.XML
                        ' The XML sources for A also require a non-empty XPathDefinitionFile on
                        ' the control. The ParamB branches do not make this check.
                        Select Case frmUI.UcStatCrew1 Is Nothing
                            Case True
                                ExtractDataObjValues_ParamA = False
                            Case Else
                                Select Case frmUI.UcStatCrew1.XPathDefinitionFile
                                    Case Is = ""
                                        ExtractDataObjValues_ParamA = False
                                    Case Else
                                        Select Case frmUI.UcStatCrew1.StatCrew_Data_Field_Values Is Nothing
                                            Case True
                                                ExtractDataObjValues_ParamA = False
                                            Case Else
                                                ' Uses Count rather than Length, so this collection
                                                ' is not handled as an array. An in-range element
                                                ' must still compare unequal to Nothing before it is
                                                ' converted with ToString.
                                                Select Case frmUI.UcStatCrew1.StatCrew_Data_Field_Values.Count > _ParamA_Idx
                                                    Case True
                                                        Select Case frmUI.UcStatCrew1.StatCrew_Data_Field_Values(_ParamA_Idx) <> Nothing
                                                            Case True
                                                                sParamAValue = frmUI.UcStatCrew1.StatCrew_Data_Field_Values(_ParamA_Idx).ToString
                                                                ExtractDataObjValues_ParamA = True
                                                            Case Else
                                                                ExtractDataObjValues_ParamA = False
                                                        End Select
                                                    Case Else
                                                        ExtractDataObjValues_ParamA = False
                                                End Select
                                        End Select
                                End Select
                        End Select

                    Case Is = ParamATypes.XML2
                        ' Same chain as the first XML source, applied to the second XML control.
                        Select Case frmUI.UcStatCrew2 Is Nothing
                            Case True
                                ExtractDataObjValues_ParamA = False
                            Case Else
                                Select Case frmUI.UcStatCrew2.XPathDefinitionFile
                                    Case Is = ""
                                        ExtractDataObjValues_ParamA = False
                                    Case Else
                                        Select Case frmUI.UcStatCrew2.StatCrew_Data_Field_Values Is Nothing
                                            Case True
                                                ExtractDataObjValues_ParamA = False
                                            Case Else
                                                Select Case frmUI.UcStatCrew2.StatCrew_Data_Field_Values.Count > _ParamA_Idx
                                                    Case True
                                                        Select Case frmUI.UcStatCrew2.StatCrew_Data_Field_Values(_ParamA_Idx) <> Nothing
                                                            Case True
                                                                sParamAValue = frmUI.UcStatCrew2.StatCrew_Data_Field_Values(_ParamA_Idx).ToString
                                                                ExtractDataObjValues_ParamA = True
                                                            Case Else
                                                                ExtractDataObjValues_ParamA = False
                                                        End Select
                                                    Case Else
                                                        ExtractDataObjValues_ParamA = False
                                                End Select
                                        End Select
                                End Select
                        End Select

                    Case Is = ParamATypes.DateTime
                        ' Date and Time Format Strings from the User's Registry
                        '_ParamA_Idx' can have values:
                        'Short Time Pattern String
                        '       Long Time Pattern String
                        '       Short Date Pattern String
                        '       Long Date Pattern String
                        '       General String

                        If _ParamA_Idx >= 0 Then
                            ' Formats the current time with the current culture. 0 gives the short
                            ' time pattern, 1 the long time, 2 the short date, and 3 the long
                            ' date.
                            Select Case _ParamA_Idx
                                Case 0
                                    sParamAValue = DateTime.Now.ToString(Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern)
                                    ExtractDataObjValues_ParamA = True
                                Case 1

                                    sParamAValue = DateTime.Now.ToString(Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern)
                                    ExtractDataObjValues_ParamA = True
                                Case 2
                                    sParamAValue = DateTime.Now.ToString(Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern)
                                    ExtractDataObjValues_ParamA = True
                                Case 3
                                    sParamAValue = DateTime.Now.ToString(Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongDatePattern)
                                    ExtractDataObjValues_ParamA = True
                                Case 4
                                    ' Index 4 uses DateTime's default ToString, which combines the
                                    ' culture's short date and long time.
                                    sParamAValue = DateTime.Now.ToString
                                    ExtractDataObjValues_ParamA = True
                                ' Indices above 4 assign nothing, so the function keeps its
                                ' initial False.
                                Case Else

                            End Select
                        Else
                            ExtractDataObjValues_ParamA = False

                        End If

                    Case Is = ParamATypes.Registry

                        ' Looks up a value by index through classVBL.GetVBL, which replaces the
                        ' temporary instance. A missing entry or a Nothing VBLValue fails the
                        ' extraction and sets the operand to "".
                        Dim tmpVBL As New clsWebVBLs.classVBL
                        tmpVBL = tmpVBL.GetVBL(_ParamA_Idx)

                        If Not tmpVBL Is Nothing Then
                            If Not tmpVBL.VBLValue Is Nothing Then
                                ' The value is trimmed before comparison, so surrounding spaces in
                                ' the stored value never affect a match.
                                sParamAValue = tmpVBL.VBLValue.Trim
                                ExtractDataObjValues_ParamA = True

                            Else
                                sParamAValue = ""
                                ExtractDataObjValues_ParamA = False

                            End If
                        Else
                            sParamAValue = ""
                            ExtractDataObjValues_ParamA = False
                        End If

                        tmpVBL = Nothing

                    ' No source configured; report failure so GetRuleResult returns ErrorResult.
                    Case Is = ParamATypes.None

                        ExtractDataObjValues_ParamA = False


                    ' Covers any ParamATypes value outside the listed members, such as one cast
                    ' from an out-of-range number.
                    Case Else
                        'Do the source data sources test
                        ExtractDataObjValues_ParamA = False

                End Select

            Case Else

                ExtractDataObjValues_ParamA = False


        End Select

    End Function

    ''' <summary>
    ''' Reads the second operand into sParamBValue. It mirrors the first-operand extractor, but
    ''' UserDefined bypasses the index check, the XML sources skip the definition-file check, and
    ''' the DateTime selectors follow a different table.
    ''' </summary>
    Public Function ExtractDataObjValues_ParamB(ByRef sParamBValue As String) As Boolean
        'Called before all comparisons to extract the param values

        ExtractDataObjValues_ParamB = False

        Select Case _ParamB
            Case Is = ParamBTypes.UserDefined

                ' Any string is accepted, including "", and _ParamB_Idx is never consulted on this
                ' path.
                sParamBValue = _ParamB_UserSting
                ExtractDataObjValues_ParamB = True

            Case Else
                'Continue

                Select Case _ParamB_Idx
                    ' Every source other than UserDefined needs a non-negative index. Otherwise
                    ' the function returns False.
                    Case Is >= 0

                        Select Case _ParamB

                            ' Same existence, array and bounds chain as the first-operand RTD
                            ' branches. For example, with 3 fields an index of 3 fails.
                            Case Is = ParamBTypes.RTD1
                                Select Case frmUI.UcExternalData1 Is Nothing
                                    Case True
                                        ExtractDataObjValues_ParamB = False
                                    Case Else
                                        Select Case frmUI.UcExternalData1.GetConsoleDataFields Is Nothing
                                            Case True
                                                ExtractDataObjValues_ParamB = False
                                            Case Else
                                                Select Case frmUI.UcExternalData1.GetConsoleDataFields.Length > _ParamB_Idx
                                                    Case True
                                                        sParamBValue = frmUI.UcExternalData1.GetConsoleDataFields(_ParamB_Idx)
                                                        ExtractDataObjValues_ParamB = True
                                                    Case Else
                                                        ExtractDataObjValues_ParamB = False
                                                End Select
                                        End Select

                                End Select

                            Case Is = ParamBTypes.RTD2
                                Select Case frmUI.UcExternalData2 Is Nothing
                                    Case True
                                        ExtractDataObjValues_ParamB = False
                                    Case Else
                                        Select Case frmUI.UcExternalData2.GetConsoleDataFields Is Nothing
                                            Case True
                                                ExtractDataObjValues_ParamB = False
                                            Case Else
                                                Select Case frmUI.UcExternalData2.GetConsoleDataFields.Length > _ParamB_Idx
                                                    Case True
                                                        sParamBValue = frmUI.UcExternalData2.GetConsoleDataFields(_ParamB_Idx)
                                                        ExtractDataObjValues_ParamB = True
                                                    Case Else
                                                        ExtractDataObjValues_ParamB = False
                                                End Select
                                        End Select

                                End Select

                            Case Is = ParamBTypes.RTD3
                                Select Case frmUI.UcExternalData3 Is Nothing
                                    Case True
                                        ExtractDataObjValues_ParamB = False
                                    Case Else
                                        Select Case frmUI.UcExternalData3.GetConsoleDataFields Is Nothing
                                            Case True
                                                ExtractDataObjValues_ParamB = False
                                            Case Else
                                                Select Case frmUI.UcExternalData3.GetConsoleDataFields.Length > _ParamB_Idx
                                                    Case True
                                                        sParamBValue = frmUI.UcExternalData3.GetConsoleDataFields(_ParamB_Idx)
                                                        ExtractDataObjValues_ParamB = True
                                                    Case Else
                                                        ExtractDataObjValues_ParamB = False
                                                End Select
                                        End Select

                                End Select

                            Case Is = ParamBTypes.RTD4
                                Select Case frmUI.UcExternalData4 Is Nothing
                                    Case True
                                        ExtractDataObjValues_ParamB = False
                                    Case Else
                                        Select Case frmUI.UcExternalData4.GetConsoleDataFields Is Nothing
                                            Case True
                                                ExtractDataObjValues_ParamB = False
                                            Case Else
                                                Select Case frmUI.UcExternalData4.GetConsoleDataFields.Length > _ParamB_Idx
                                                    Case True
                                                        sParamBValue = frmUI.UcExternalData4.GetConsoleDataFields(_ParamB_Idx)
                                                        ExtractDataObjValues_ParamB = True
                                                    Case Else
                                                        ExtractDataObjValues_ParamB = False
                                                End Select
                                        End Select
                                End Select

                            ' Unlike the first operand, the definition-file path is not checked
                            ' here.
                            Case Is = ParamBTypes.XML
                                Select Case frmUI.UcStatCrew1 Is Nothing
                                    Case True
                                        ExtractDataObjValues_ParamB = False
                                    Case Else
                                        Select Case frmUI.UcStatCrew1.StatCrew_Data_Field_Values Is Nothing
                                            Case True
                                                ExtractDataObjValues_ParamB = False
                                            Case Else
                                                Select Case frmUI.UcStatCrew1.StatCrew_Data_Field_Values.Count > _ParamB_Idx
                                                    Case True
                                                        ' An element that is Nothing assigns nothing, so the
                                                        ' result keeps its initial False.
                                                        If Not frmUI.UcStatCrew1.StatCrew_Data_Field_Values(_ParamB_Idx) Is Nothing Then
                                                            sParamBValue = frmUI.UcStatCrew1.StatCrew_Data_Field_Values(_ParamB_Idx).ToString
                                                            ExtractDataObjValues_ParamB = True
                                                        End If
                                                    Case Else
                                                        ExtractDataObjValues_ParamB = False
                                                End Select
                                        End Select
                                End Select

                            ' Same checks as the first XML source, applied to the second XML
                            ' control.
                            Case Is = ParamBTypes.XML2
                                Select Case frmUI.UcStatCrew2 Is Nothing
                                    Case True
                                        ExtractDataObjValues_ParamB = False
                                    Case Else
                                        Select Case frmUI.UcStatCrew2.StatCrew_Data_Field_Values Is Nothing
                                            Case True
                                                ExtractDataObjValues_ParamB = False
                                            Case Else
                                                Select Case frmUI.UcStatCrew2.StatCrew_Data_Field_Values.Count > _ParamB_Idx
                                                    Case True
                                                        If Not frmUI.UcStatCrew2.StatCrew_Data_Field_Values(_ParamB_Idx) Is Nothing Then
                                                            sParamBValue = frmUI.UcStatCrew2.StatCrew_Data_Field_Values(_ParamB_Idx).ToString
                                                            ExtractDataObjValues_ParamB = True
                                                        End If
                                                    Case Else
                                                        ExtractDataObjValues_ParamB = False
                                                End Select
                                        End Select
                                End Select

                            Case Is = ParamBTypes.Registry
                                Dim tmpVBL As New clsWebVBLs.classVBL
                                ' Same lookup as for the first operand. Any failure sets the
                                ' operand to "" and reports False.
                                tmpVBL = tmpVBL.GetVBL(_ParamB_Idx)

                                If Not tmpVBL Is Nothing Then
                                    If Not tmpVBL.VBLValue Is Nothing Then
                                        sParamBValue = tmpVBL.VBLValue.Trim
                                        ExtractDataObjValues_ParamB = True

                                    Else
                                        sParamBValue = ""
                                        ExtractDataObjValues_ParamB = False

                                    End If
                                Else
                                    sParamBValue = ""
                                    ExtractDataObjValues_ParamB = False
                                End If

                                tmpVBL = Nothing

                            Case Is = ParamBTypes.DateTime
                                Select Case _ParamB_Idx >= 0
                                    Case True
                                        ' Differs from the first operand's table: 0 gives hours
                                        ' and minutes in "h:mm" form without an AM/PM marker, 1
                                        ' gives the standard short date "d", and 2 gives the
                                        ' standard long date "D". For example, a ParamA index of 2
                                        ' (short date) pairs with a ParamB index of 1.
                                        Select Case _ParamB_Idx
                                            Case 0
                                                sParamBValue = Now.ToString("h:mm")
                                                ExtractDataObjValues_ParamB = True
                                            Case 1
                                                sParamBValue = Now.ToString("d")
                                                ExtractDataObjValues_ParamB = True
                                            Case 2
                                                sParamBValue = Now.ToString("D")
                                                ExtractDataObjValues_ParamB = True
                                            ' Indices above 2 assign nothing, so extraction fails.
                                            Case Else

                                        End Select
                                    Case Else
                                        'do nothing - else clause catches it
                                End Select
                            ' No second source configured; GetRuleResult will return ErrorResult.
                            Case Is = ParamBTypes.None
                                'do not create param

                                ExtractDataObjValues_ParamB = False

                            Case Else
                                'Do the source data sources test
                                ExtractDataObjValues_ParamB = False


                        End Select

                    Case Else

                        ExtractDataObjValues_ParamB = False

                End Select
        End Select

    End Function

#End Region '"Public Functions"

#Region "Private Boolean Functions"

    ''' <summary>
    ''' Looks for an image named by A in a fixed list of folders and reports success only when a
    ''' file is found. B is not used. Success always comes with bResult True, so a missing file
    ''' returns False and the caller applies ErrorResult.
    ''' </summary>
    Private Function bCompare_ImageSRC(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean) As Boolean

        'Check PX
        If sParamA Is Nothing Then
            Return False
        End If
        ' Also rejects "" and all-whitespace names, which would otherwise probe paths such as
        ' "\.png" under each folder.
        If String.IsNullOrWhiteSpace(sParamA) Then
            Return False
        End If

        ' Ensures a trailing backslash so folder and file name join correctly. For example, a
        ' ClipDirectory of C:\Clips becomes C:\Clips\ and then C:\Clips\logo.png.
        Dim sClipPath As String = modGlobals.glob_ProgramSettings.ClipDirectory
        If Not sClipPath.Trim.EndsWith("\") Then
            sClipPath &= "\"
        End If

        ' Fixed subfolder under the per-user local application data folder. It is checked last,
        ' after the clip directory and its subfolders.
        Dim tmpPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\tmpStatCrew\"
        If Not tmpPath.Trim.EndsWith("\") Then
            tmpPath &= "\"
        End If


        Try
            ' Folders are searched in order: clip root, Templates, headshots\home,
            ' headshots\visitor, then the temp folder, and the first match wins. Within one folder
            ' the extensions tried are bmp, png, jpg and apng. Because Or is not short-circuiting,
            ' all four probes in a group run even when the first succeeds.
            If glob_FileExists(sClipPath & sParamA & ".bmp") Or _
                glob_FileExists(sClipPath & sParamA & ".png") Or _
                glob_FileExists(sClipPath & sParamA & ".jpg") Or _
                glob_FileExists(sClipPath & sParamA & ".apng") Then
                bResult = True
                Return True
            ElseIf glob_FileExists(sClipPath & "Templates\" & sParamA & ".bmp") Or _
                glob_FileExists(sClipPath & "Templates\" & sParamA & ".png") Or _
                glob_FileExists(sClipPath & "Templates\" & sParamA & ".jpg") Or _
                glob_FileExists(sClipPath & "Templates\" & sParamA & ".apng") Then
                bResult = True
                Return True
            ElseIf glob_FileExists(sClipPath & "headshots\home\" & sParamA & ".bmp") Or _
                glob_FileExists(sClipPath & "headshots\home\" & sParamA & ".png") Or _
                glob_FileExists(sClipPath & "headshots\home\" & sParamA & ".jpg") Or _
                glob_FileExists(sClipPath & "headshots\home\" & sParamA & ".apng") Then
                bResult = True
                Return True
            ElseIf glob_FileExists(sClipPath & "headshots\visitor\" & sParamA & ".bmp") Or _
                glob_FileExists(sClipPath & "headshots\visitor\" & sParamA & ".png") Or _
                glob_FileExists(sClipPath & "headshots\visitor\" & sParamA & ".jpg") Or _
                glob_FileExists(sClipPath & "headshots\visitor\" & sParamA & ".apng") Then
                bResult = True
                Return True
            ElseIf glob_FileExists(tmpPath & sParamA & ".bmp") Or _
                glob_FileExists(tmpPath & sParamA & ".png") Or _
                glob_FileExists(tmpPath & sParamA & ".jpg") Or _
                glob_FileExists(tmpPath & sParamA & ".apng") Then
                bResult = True
                Return True
            Else
                bResult = False
                Return False
            End If
        Catch
            bResult = False
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Accepts A only when it is non-blank and numeric. B is ignored, and bResult is set True on
    ''' every success.
    ''' </summary>
    Private Function bCompare_GotoFrame(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean) As Boolean

        'Check PX
        If sParamA Is Nothing Then
            Return False
        End If
        If sParamA.Trim = "" Then
            Return False
        End If

        ' IsNumeric accepts forms Integer.TryParse rejects. For example, "12.5" passes here,
        ' TryParse fails, and the local value falls back to 0. The function still returns True
        ' with bResult True.
        Select Case IsNumeric(sParamA)

            Case Is = True

                Dim newDFrame As Integer = 0
                Select Case Integer.TryParse(sParamA, newDFrame)
                    Case True
                        'Continue
                    Case Else
                        newDFrame = 0
                End Select
                ' Rewrites only the local copy of A; the caller's value is unchanged because the
                ' parameter is ByVal.
                sParamA = newDFrame.ToString
                bResult = True
                bCompare_GotoFrame = True

            Case Else

                Return False

        End Select

    End Function

    ''' <summary>
    ''' Tests whether integer A lies inside the inclusive range encoded in B as low&gt;high. It
    ''' returns False when either side is blank, A is not numeric, B has no "&gt;" or more than one
    ''' "&gt;", or any part fails to parse as an integer.
    ''' </summary>
    Private Function bCompare_NumberSpan(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean) As Boolean

        'Check PX
        If sParamA Is Nothing Or sParamB Is Nothing Then
            Return False
        End If

        Select Case sParamB.Trim = "" Or sParamA.Trim = ""
            Case True
                Return False
            Case Else
        End Select

        Select Case IsNumeric(sParamA.Trim.ToUpper)

            Case Is = True

                'The structure of paramB is [a]>[b]
                'ie: 20>25
                'If ParamA >= [a] && ParamA  <= [b]
                'THEN - result is true

                'Structure Checks
                'First, split sParamB into 2 values...delimited by ">"
                Select Case sParamB.Contains(">")

                    Case Is = True

                        ' "20>25" splits into two parts, "20" and "25". "20>25>30" gives three
                        ' parts and fails the length check below, and ">25" gives an empty first
                        ' part that fails to parse.
                        Dim outParts() As String = sParamB.Split(">"c)
                        Select Case outParts Is Nothing
                            Case False
                                Select Case (outParts.Length = 2)
                                    Case True
                                        Select Case ((outParts(0) Is Nothing) Or (outParts(1) Is Nothing))
                                            Case True
                                                Return False

                                            Case Else
                                                'Continue
                                                Dim pA As Integer = -9999
                                                Dim pB As Integer = -255
                                                Dim pC As Integer = -255
                                                Dim bError As Boolean = False
                                                Try
                                                    Select Case Integer.TryParse(outParts(0), pB)
                                                        Case True
                                                        Case Else
                                                            pB = -255
                                                    End Select
                                                    Select Case Integer.TryParse(outParts(1), pC)
                                                        Case True
                                                        Case Else
                                                            pC = -255
                                                    End Select
                                                    ' A must be an integer even though IsNumeric passed.
                                                    ' For example, "22.5" fails TryParse and returns
                                                    ' False.
                                                    Select Case Integer.TryParse(sParamA.Trim, pA)
                                                        Case True
                                                        Case Else
                                                            pA = -255
                                                    End Select

                                                Catch ex As Exception
                                                    bError = True
                                                End Try

                                                Select Case ((bError = True) Or (pB = -255) Or (pC = -255) Or (pA = -255))
                                                    Case True
                                                        Return False

                                                    Case Else
                                                        ' Both bounds are inclusive and must be in low>high
                                                        ' order. With B = "20>25", A of 20 or 25 gives True
                                                        ' and 26 gives False. With B = "25>20", no A can
                                                        ' satisfy both tests, so the result is always False.
                                                        Select Case ((pA >= pB) And (pA <= pC))
                                                            Case True
                                                                bResult = True
                                                                Return True
                                                            Case Else
                                                                bResult = False
                                                                Return True
                                                        End Select
                                                End Select
                                        End Select

                                    Case Else
                                        Return False
                                End Select

                            Case Else
                                Return False
                        End Select

                    Case Else
                        Return False

                End Select

            Case Else

                Return False

        End Select

    End Function

    ''' <summary>
    ''' Case-insensitive prefix test. A is trimmed before the test, while B is upper-cased but not
    ''' trimmed, so a leading space in B must also appear at the start of the trimmed A.
    ''' </summary>
    Private Function bCompare_StartsWith(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean) As Boolean

        'Check PX
        If sParamA Is Nothing Or sParamB Is Nothing Then
            Return False
        End If

        ' A blank B is refused instead of matching everything, since every string starts with "".
        Select Case sParamB.Trim = ""
            Case True
                Return False
            Case Else
        End Select

        ' For example, A = "  Home Team" with B = "home" gives True after trimming and
        ' upper-casing.
        Select Case sParamA.Trim.ToUpper.StartsWith(sParamB.ToUpper)
            Case True
                bResult = True
                Return True
            Case Else
                bResult = False
                Return True
        End Select

    End Function

    ''' <summary>
    ''' Case-insensitive suffix test, with the same trimming rules as the prefix test: A is trimmed,
    ''' B only upper-cased, so trailing spaces in B are kept.
    ''' </summary>
    Private Function bCompare_EndsWith(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean) As Boolean

        'Check PX
        If sParamA Is Nothing Or sParamB Is Nothing Then
            Return False
        End If

        Select Case sParamB.Trim = ""
            Case True
                Return False
            Case Else
        End Select

        ' For example, A = "Final Score" with B = "SCORE" gives True, while B = "score " with a
        ' trailing space gives False.
        Select Case sParamA.Trim.ToUpper.EndsWith(sParamB.ToUpper)
            Case True
                bResult = True
                Return True
            Case Else
                bResult = False
                Return True
        End Select

    End Function

    ''' <summary>
    ''' Three modes. If both sides are numeric, they are compared as decimals. Otherwise, a B of
    ''' EMPTY or NULL (any case) tests whether A is blank. Anything else is a case-insensitive
    ''' comparison of the trimmed text.
    ''' </summary>
    Private Function bCompare_EqualTo(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean) As Boolean

        'Check PX
        If sParamA Is Nothing Or sParamB Is Nothing Then
            Return False
        End If

        ' Comparing as numbers makes "5", " 5" and "5.00" all equal. A string that IsNumeric
        ' accepts but Decimal.TryParse rejects returns False, so the caller uses ErrorResult.
        If (IsNumeric(sParamA.Trim.ToUpper) And IsNumeric(sParamB.Trim.ToUpper)) Then 'Decimals. 
            Dim dA As Decimal = 0.0
            Dim dB As Decimal = 0.0
            Try
                Select Case Decimal.TryParse(sParamA.Trim.ToUpper, dA)
                    Case True
                    Case Else
                        Return False

                End Select

                Select Case Decimal.TryParse(sParamB.Trim.ToUpper, dB)
                    Case True
                    Case Else
                        Return False

                End Select

            Catch ex As Exception
                Return False
            End Try

            ' Decimal equality ignores scale, so 5 and 5.00 count as equal.
            If dA = dB Then
                bResult = True
                Return True 'Let caller know the determination was made

            Else
                bResult = False
                Return True 'Let caller know the determination was made

            End If

        Else
            'Simple string comparisons.
            If (sParamB.Trim.ToUpper = "EMPTY") Or (sParamB.Trim.ToUpper = "NULL") Then
                'Null comparison
                Select Case sParamA.Trim = ""
                    Case True
                        'Satisfied
                        bResult = True
                        Return True
                    Case Else
                        'Not satisfied
                        bResult = False
                        Return True
                End Select
            Else
                'Normal data comparison here
                Select Case (sParamA.Trim.ToUpper = sParamB.Trim.ToUpper)
                    ' Culture upper-casing makes "abc" and "ABC" equal, but "5" against "five" is
                    ' unequal because only one side is numeric.
                    Case True
                        'Satisfied
                        bResult = True
                        Return True
                    Case Else
                        'Not satisfied
                        bResult = False
                        Return True
                End Select

            End If
        End If

    End Function

    ''' <summary>
    ''' Mirrors the equality function with each decision inverted. Non-null input yields a decision
    ''' except when TryParse rejects a value IsNumeric accepted.
    ''' </summary>
    Private Function bCompare_NotEqualTo(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean) As Boolean

        'Check PX
        If sParamA Is Nothing Or sParamB Is Nothing Then
            Return False
        End If

        If (IsNumeric(sParamA.Trim.ToUpper) And IsNumeric(sParamB.Trim.ToUpper)) Then
            Dim dA As Decimal = 0.0
            Dim dB As Decimal = 0.0
            Try
                Select Case Decimal.TryParse(sParamA.Trim.ToUpper, dA)
                    Case True
                    Case Else
                        Return False
                End Select

                Select Case Decimal.TryParse(sParamB.Trim.ToUpper, dB)
                    Case True
                    Case Else
                        Return False

                End Select

            Catch ex As Exception
                Return False
            End Try

            If dA <> dB Then
                bResult = True
                Return True 'Let caller know the determination was made

            Else
                bResult = False
                Return True 'Let caller know the determination was made

            End If
        Else 'Strings
            ' With B set to EMPTY or NULL, a non-blank A satisfies the rule. For example, A = "  "
            ' gives False and A = "0" gives True.
            If (sParamB.Trim.ToUpper = "EMPTY") Or (sParamB.Trim.ToUpper = "NULL") Then
                'Null comparison
                Select Case sParamA.Trim <> ""
                    Case True
                        'Satisfied
                        bResult = True
                        Return True
                    Case Else
                        'Not satisfied
                        bResult = False
                        Return True
                End Select
            Else
                'Normal data comparison here
                Select Case (sParamA.Trim.ToUpper <> sParamB.Trim.ToUpper)
                    Case True
                        'Satisfied
                        bResult = True
                        Return True
                    Case Else
                        'Not satisfied
                        bResult = False
                        Return True
                End Select

            End If
        End If

    End Function

    ''' <summary>
    ''' Strictly numeric. Unlike the equality functions there is no string fallback, so any
    ''' non-numeric side returns False and the caller takes ErrorResult.
    ''' </summary>
    Private Function bCompare_GreaterThan(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean) As Boolean

        'Check PX
        If sParamA Is Nothing Or sParamB Is Nothing Then
            Return False
        End If

        If (IsNumeric(sParamA.Trim.ToUpper) And IsNumeric(sParamB.Trim.ToUpper)) Then
            Dim dA As Decimal = 0.0
            Dim dB As Decimal = 0.0
            Try
                Select Case Decimal.TryParse(sParamA.Trim.ToUpper, dA)
                    Case True
                    Case Else
                        Return False
                End Select

                Select Case Decimal.TryParse(sParamB.Trim.ToUpper, dB)
                    Case True
                    Case Else
                        Return False

                End Select

            Catch ex As Exception
                Return False
            End Try

            ' For example, "10" against "9.5" gives True, and "10" against "10.0" gives False.
            If dA > dB Then
                bResult = True
                Return True 'Let caller know the determination was made

            Else
                bResult = False
                Return True 'Let caller know the determination was made

            End If

        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Numeric-only inclusive comparison. Non-numeric input gives False.
    ''' </summary>
    Private Function bCompare_GreaterThanEqualTo(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean) As Boolean

        'Check PX
        If sParamA Is Nothing Or sParamB Is Nothing Then
            Return False
        End If

        If (IsNumeric(sParamA.Trim.ToUpper) And IsNumeric(sParamB.Trim.ToUpper)) Then
            Dim dA As Decimal = 0.0
            Dim dB As Decimal = 0.0
            Try
                Select Case Decimal.TryParse(sParamA.Trim.ToUpper, dA)
                    Case True
                    Case Else
                        Return False
                End Select

                Select Case Decimal.TryParse(sParamB.Trim.ToUpper, dB)
                    Case True
                    Case Else
                        Return False

                End Select

            Catch ex As Exception
                Return False
            End Try

            ' For example, "10" against "10.00" gives True.
            If dA >= dB Then
                bResult = True
                Return True 'Let caller know the determination was made

            Else
                bResult = False
                Return True 'Let caller know the determination was made

            End If

        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Numeric-only strict comparison, with the same error rules as the greater-than function.
    ''' </summary>
    Private Function bCompare_LessThan(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean) As Boolean

        'Check PX
        If sParamA Is Nothing Or sParamB Is Nothing Then
            Return False
        End If

        If (IsNumeric(sParamA.Trim.ToUpper) And IsNumeric(sParamB.Trim.ToUpper)) Then
            Dim dA As Decimal = 0.0
            Dim dB As Decimal = 0.0
            Try
                Select Case Decimal.TryParse(sParamA.Trim.ToUpper, dA)
                    Case True
                    Case Else
                        Return False
                End Select
                Select Case Decimal.TryParse(sParamB.Trim.ToUpper, dB)
                    Case True
                    Case Else
                        Return False
                End Select
            Catch
                Return False
            End Try

            If dA < dB Then
                bResult = True
                Return True 'Let caller know the determination was made
            Else
                bResult = False
                Return True 'Let caller know the determination was made
            End If

        Else
            Return False

        End If

    End Function

    ''' <summary>
    ''' Numeric-only inclusive comparison. Non-numeric input gives False.
    ''' </summary>
    Private Function bCompare_LessThanEqualTo(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean) As Boolean

        'Check PX
        If sParamA Is Nothing Or sParamB Is Nothing Then
            Return False
        End If

        If (IsNumeric(sParamA.Trim.ToUpper) And IsNumeric(sParamB.Trim.ToUpper)) Then
            Dim dA As Decimal = 0.0
            Dim dB As Decimal = 0.0

            Try

                Select Case Decimal.TryParse(sParamA.Trim.ToUpper, dA)
                    Case True
                    Case Else
                        Return False
                End Select

                Select Case Decimal.TryParse(sParamB.Trim.ToUpper, dB)
                    Case True
                    Case Else
                        Return False

                End Select

            Catch ex As Exception
                Return False
            End Try

            ' For example, "-3" against "0" gives True, and "0.01" against "0" gives False.
            If dA <= dB Then
                bResult = True
                Return True 'Let caller know the determination was made
            Else
                bResult = False
                Return True 'Let caller know the determination was made
            End If

        Else
            Return False

        End If

    End Function

    ''' <summary>
    ''' Formats A as a whole-number percentage of B and returns True only when that text was
    ''' produced. bResult is never set. The result stays False for non-numeric input, a parse
    ''' failure, or a B of zero or less.
    ''' </summary>
    Private Function bCompare_CalcPercentage(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean, ByRef sReturntextValue As String) As Boolean

        'Check PX
        If sParamA Is Nothing Or sParamB Is Nothing Then
            Return False
        End If
        ' Collects success across the nested branches so that every path that does not reach the
        ' end of the calculation reports False.
        Dim bRetFlag As Boolean = False
        'Calculate the percentage of paramA against ParamB
        If (IsNumeric(sParamA.Trim.ToUpper) And IsNumeric(sParamB.Trim.ToUpper)) Then
            Dim dParamA As Decimal = 0.0
            Dim dParamB As Decimal = 0.0
            Dim dReturn As Decimal = 0.0
            Dim bError As Boolean = False
            Try

                Select Case Decimal.TryParse(sParamA.Trim.ToUpper, dParamA)
                    Case True
                    Case Else
                        Return False
                End Select

                Select Case Decimal.TryParse(sParamB.Trim.ToUpper, dParamB)
                    Case True
                    Case Else
                        Return False

                End Select

            Catch ex As Exception
                bError = True
            End Try

            If bError = True Then

            Else
                ' Guards against division by zero and also rejects negative B. For example, A = 5
                ' with B = -10 returns False.
                Select Case (dParamB > 0)
                    Case True

                        'The Percentage Equation 
                        '(Param A x 100) / Param B
                        dReturn = (dParamA / dParamB)
                        ' For example, 45 / 60 = 0.75, which becomes 75.
                        dReturn *= 100
                        Try
                            ' Math.Round on a Decimal rounds halves to even. For example, 5 / 8
                            ' gives 62.5, which becomes "62%", while 7 / 8 gives 87.5, which
                            ' becomes "88%".
                            sReturntextValue = CStr(Math.Round(dReturn)) & "%"

                        Catch ex As Exception
                            sReturntextValue = ""
                            bError = True
                        End Try

                        Select Case bError
                            Case True

                            Case Else
                                bRetFlag = True
                        End Select

                End Select
            End If

        Else
            'Must be numbers
        End If

        bCompare_CalcPercentage = bRetFlag

    End Function

    ''' <summary>
    ''' Builds a countdown text from date A to date B. An unparseable A falls back to the current
    ''' time, but B must parse. bResult is never set. The output form depends on whether B falls
    ''' exactly at midnight.
    ''' </summary>
    Private Function bCompare_CalcDaysUntil(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean, ByRef sReturntextValue As String) As Boolean

        'Check PX
        If sParamA Is Nothing Or sParamB Is Nothing Then
            Return False
        End If

        Dim dtOne As DateTime
        Dim dtTwo As DateTime

        Try
            ' Parsing uses the current culture. A blank or invalid A means "count from now".
            dtOne = DateTime.Parse(sParamA) 'The From Date
        Catch ex As Exception
            'Assume today is dtOne
            dtOne = System.DateTime.Now
        End Try

        Dim bError As Boolean = False

        Try
            ' A B that cannot be parsed ends the function with an empty text and False.
            dtTwo = DateTime.Parse(sParamB) 'The delta / Until date
        Catch ex As Exception
            bError = True
        End Try

        If bError = True Then
            sReturntextValue = ""
            Return False 'Stop. Should only use dates for this function

        Else
            'Get the timespan between A and B - or A - B
            Dim tsD As TimeSpan = (dtTwo - dtOne)
            Dim sBuild As String = ""

            ' A time of exactly 00:00:00 on B selects the single-unit form. Any other time selects
            ' the combined days, hours and minutes form.
            Select Case dtTwo.TimeOfDay.Hours = 0 And dtTwo.TimeOfDay.Minutes = 0 And dtTwo.TimeOfDay.Seconds = 0
                Case True
                    'Returning days only
                    'Build -
                    'Until B, there are days, hours, and minutes remaining
                    'Until B, there are days remaining - go with days remaining - at midnight of B

                    'Check TS
                    Select Case tsD.TotalMinutes >= 0
                        Case True
                            ' Picks the largest non-zero unit. For example, 2 days 14 hours gives
                            ' "2 Days", and exactly 1 day gives "1 Day".
                            Select Case tsD.Days > 0
                                Case True
                                    If tsD.Days > 1 Then
                                        sBuild = String.Format("{0} Days", tsD.Days)
                                    Else
                                        sBuild = String.Format("{0} Day", tsD.Days)
                                    End If
                                Case Else

                                    ' Under one day, hours are shown instead. For example, 20
                                    ' hours 30 minutes gives "20 Hrs".
                                    Select Case tsD.Hours > 0
                                        Case True
                                            If tsD.Hours > 1 Then
                                                sBuild = String.Format("{0} Hrs", tsD.Hours)
                                            Else
                                                sBuild = String.Format("{0} Hr", tsD.Hours)
                                            End If
                                        Case Else

                                            ' Under one hour, minutes are shown. For example, 45
                                            ' minutes gives "45 Mins".
                                            Select Case tsD.Minutes > 0
                                                Case True
                                                    If tsD.Minutes > 1 Then
                                                        sBuild = String.Format("{0} Mins", tsD.Minutes)
                                                    Else
                                                        sBuild = String.Format("{0} Min", tsD.Minutes)
                                                    End If

                                                Case Else
                                                    ' Under one minute, including exactly zero, the
                                                    ' result is "0 Days".
                                                    sBuild = String.Format("{0} Days", 0)
                                            End Select

                                    End Select
                            End Select
                        ' A B earlier than A is clamped to "0 Days" rather than shown as a
                        ' negative count.
                        Case Else
                            sBuild = String.Format("{0} Days", 0)
                    End Select

                Case Else
                    'Returning Days, Hours, and Minutes
                    If tsD.TotalMinutes >= 0 Then
                        ' For example, 1 day 3 hours 15 minutes 40 seconds gives "1 Days : 3 Hrs :
                        ' 15 Mins". The seconds argument has no placeholder in the format and does
                        ' not appear, and "Days" stays plural even for 1.
                        sBuild = String.Format("{0} Days : {1} Hrs : {2} Mins", tsD.Days, tsD.Hours, tsD.Minutes, tsD.Seconds)
                    Else
                        ' A negative span in this form is shown as all zeros.
                        sBuild = String.Format("{0} Days : {1} Hrs : {2} Mins", 0, 0, 0)
                    End If


            End Select

            sReturntextValue = sBuild
            Return True

        End If

    End Function

    ''' <summary>
    ''' Adds A and B as decimals and writes the sum as text. It returns True with bResult True on
    ''' success. The text is cleared first, so every failure path leaves "".
    ''' </summary>
    Private Function bCompare_CalcSum(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean, ByRef sReturntextValue As String) As Boolean

        sReturntextValue = ""
        'Check PX
        If sParamA Is Nothing Or sParamB Is Nothing Then
            Return False
        End If

        Select Case (IsNumeric(sParamA.Trim.ToUpper)) And (IsNumeric(sParamB.Trim.ToUpper))

            Case Is = True
                'Calculate  ParamA + ParamB -  result is a numeric

                Dim dA As Decimal = 0.0
                Dim dB As Decimal = 0.0
                Dim bError As Boolean = False

                ' Decimal.TryParse does not throw on bad text; the Catch only covers unexpected
                ' errors and turns them into a False result.
                Try
                    Select Case Decimal.TryParse(sParamA.Trim.ToUpper, dA)
                        Case True
                        Case Else
                            'Not numeric
                            Return False
                    End Select

                    Select Case Decimal.TryParse(sParamB.Trim.ToUpper, dB)
                        Case True
                        Case Else
                            'Not numeric
                            Return False
                    End Select

                Catch
                    bError = True
                End Try

                If Not bError Then
                    'Addition
                    Try
                        ' Decimal addition that overflows throws rather than wrapping, and the
                        ' Catch below turns that into "" and False. For example, Decimal.MaxValue
                        ' plus 1 ends there.
                        Select Case (dA + dB) <= Decimal.MaxValue
                            Case True
                                ' CStr uses the current culture and keeps the decimal scale. For
                                ' example, 1.50 plus 2 gives "3.50".
                                sReturntextValue = CStr(dA + dB)
                            Case Else
                                sReturntextValue = ""
                                bError = True

                        End Select

                    Catch
                        sReturntextValue = ""
                        bError = True

                    End Try

                    Select Case bError
                        Case True
                            Return False
                        Case Else
                            bResult = True
                            Return True 'Let caller know the determination was made

                    End Select
                Else
                    Return False
                End If

            Case Else
                'Not numeric
                Return False

        End Select

    End Function

    ''' <summary>
    ''' Subtracts B from A as decimals and writes the difference as text. bResult is never set. The
    ''' return value is True only when the text was produced.
    ''' </summary>
    Private Function bCompare_CalcDifference(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean, ByRef sReturntextValue As String) As Boolean

        Dim bRetFlag As Boolean = False
        Dim bError As Boolean = False
        sReturntextValue = ""
        'Check PX
        If sParamA Is Nothing Or sParamB Is Nothing Then
            Return False
        End If

        Select Case (IsNumeric(sParamA.Trim.ToUpper)) And (IsNumeric(sParamB.Trim.ToUpper))

            Case Is = True
                'Calculate  ParamA - ParamB -  result is a numeric

                Dim dA As Decimal = 0.0
                Dim dB As Decimal = 0.0

                Try
                    Select Case Decimal.TryParse(sParamA.Trim.ToUpper, dA)
                        Case True
                        Case Else
                            'Not numeric
                            Return False
                    End Select

                    Select Case Decimal.TryParse(sParamB.Trim.ToUpper, dB)
                        Case True
                        Case Else
                            'Not numeric
                            Return False
                    End Select

                Catch
                    bError = True
                End Try

                'Subtraction
                If bError = False Then
                    Try
                        ' Decimal subtraction keeps the larger scale. For example, "10" minus
                        ' "2.50" gives "7.50", and an overflow is caught as a failure.
                        sReturntextValue = CStr(dA - dB)
                    Catch
                        sReturntextValue = ""
                        bError = True
                    End Try

                    If bError = False Then
                        bRetFlag = True 'Let caller know the determination was made
                    End If
                End If


            Case Else
                'Not numeric
                Return False

        End Select

        bCompare_CalcDifference = bRetFlag

    End Function

    ''' <summary>
    ''' Returns the first N characters of A, with N taken from B. Apart from Nothing input it always
    ''' reports success, so the caller always receives some text.
    ''' </summary>
    Private Function bCompare_ReturnSubstring(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean, ByRef sReturntextValue As String) As Boolean

        sReturntextValue = ""
        'Check PX
        If sParamA Is Nothing Or sParamB Is Nothing Then
            Return False
        End If
        'Check Substring Negative Semantics
        If String.IsNullOrEmpty(sParamA) Then
            ' An empty A gives an empty result but still counts as a decision.
            Return True 'Let caller know the determination was made

        End If

        'Returns the substring
        Dim intSubstringLen As Integer = 1

        ' B must be numeric to change the length. For example, "abc" keeps 1, and "2.5" passes
        ' IsNumeric but fails Integer.TryParse, so it also falls back to 1.
        Select Case IsNumeric(sParamB.Trim.ToUpper)
            Case Is = True

                Try
                    Select Case Integer.TryParse(sParamB, intSubstringLen)
                        Case True
                        Case Else
                            intSubstringLen = 1
                    End Select

                Catch ex As Exception
                    intSubstringLen = 1
                End Try

                ' Zero and negative lengths become 1. For example, B = "-3" takes one character.
                Select Case intSubstringLen <= 0
                    Case True
                        intSubstringLen = 1
                    Case Else

                End Select

            Case Else

        End Select

        'Take the substring -  substring(x,y) 
        'x is always 0
        'y is the length of the substring
        'If the length of paramA is less than the requested length, just return paramA

        'Test the substring length against the length of string A.
        If sParamA.Length >= intSubstringLen Then

            'Take substring of length intSubstringLen from param A
            Try
                ' For example, A = "HOMETEAM" with N = 4 gives "HOME". A is not trimmed, so
                ' leading spaces count toward N.
                sReturntextValue = sParamA.Substring(0, intSubstringLen)
            Catch
                sReturntextValue = ""
            End Try

        Else

            'Take the whole string. length is too short.
            Try
                ' A shorter than N is returned whole. For example, A = "AB" with N = 5 gives "AB".
                sReturntextValue = sParamA.Substring(0, sParamA.Length)
            Catch
                sReturntextValue = ""

            End Try
        End If

        Return True 'Send back the text value. This is always successful
    End Function
#End Region

#Region "Private String and Int Functions"

    ''' <summary>
    ''' Checks the operator name against the fixed list the dispatcher handles and writes the
    ''' canonical upper-case form back through sOp. Any other value, including "" and "NONE", sets
    ''' sOp to "" and returns False. sOp must not be Nothing, since Trim is called on it directly.
    ''' </summary>
    Private Function CleanAndValidateOperator(ByRef sOp As String) As Boolean
        Dim szOp As String = sOp.Trim.ToUpper
        ' Only an empty name exits here. "NONE" passes this test, then matches no Case below and
        ' also returns False through the final Case Else.
        Select Case (szOp <> "") Or (szOp = "NONE")
            Case True

            Case Else
                sOp = ""
                Return False
        End Select

        ' Matching happens after trimming and upper-casing. For example, " calc_sum " is accepted
        ' and stored back as "CALC_SUM". Adding a new operator needs a Case both here and in
        ' GetRuleResult.
        Select Case szOp
            Case Is = "LESSTHAN_EQUALTO"
                sOp = "LESSTHAN_EQUALTO"
                Return True

            Case Is = "LESSTHAN"
                sOp = "LESSTHAN"
                Return True

            Case Is = "GREATERTHAN"
                sOp = "GREATERTHAN"
                Return True

            Case Is = "GREATERTHAN_EQUALTO"
                sOp = "GREATERTHAN_EQUALTO"
                Return True

            Case Is = "EQUALTO"
                sOp = "EQUALTO"
                Return True

            Case Is = "NOT_EQUALTO"
                sOp = "NOT_EQUALTO"
                Return True

            Case Is = "STARTS_WITH"
                sOp = "STARTS_WITH"
                Return True

            Case Is = "ENDS_WITH"
                sOp = "ENDS_WITH"
                Return True

            Case Is = "NUMBER_SPAN"
                sOp = "NUMBER_SPAN"
                Return True

            Case Is = "IS_AN_IMAGE_FILE"
                sOp = "IS_AN_IMAGE_FILE"
                Return True
            Case Is = "SHOW_FRAME_NUMBER"
                sOp = "SHOW_FRAME_NUMBER"
                Return True
            Case Is = "STOP_AT_FRAME_NUMBER"
                sOp = "STOP_AT_FRAME_NUMBER"
                Return True

            Case Is = "CALC_PERCENTAGE"
                sOp = "CALC_PERCENTAGE"
                Return True
            Case Is = "CALC_SUM"
                sOp = "CALC_SUM"
                Return True
            Case Is = "CALC_SUBSTRING"
                sOp = "CALC_SUBSTRING"
                Return True
            Case Is = "CALC_DIFFERENCE"
                sOp = "CALC_DIFFERENCE"
                Return True
            Case Is = "CALC_DAYSUNTIL"
                sOp = "CALC_DAYSUNTIL"
                Return True

            ' Unknown names clear sOp, so GetRuleResult returns ErrorResult and the rule's stored
            ' _Operator becomes "".
            Case Else
                sOp = ""
                Return False

        End Select
    End Function

#End Region '"Private String and Int Functions"

End Class
