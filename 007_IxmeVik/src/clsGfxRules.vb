' Evaluates one configurable display rule. GetRuleResult normalizes the stored operator, then
' pulls operand A and operand B as strings from their configured sources: frmUI's data controls, a
' stored variable looked up by number, the current clock, or, for B only, a fixed user string. It
' then hands both strings to one private comparer. A comparer that succeeds picks ThenResult or
' ElseResult from its boolean outcome, and any extraction or parse failure picks ErrorResult. The
' two CALC operators write a formatted string into ReturnTextValue and do not pick an action.
Imports System.IO

''' <summary>
''' The class is serializable, so its private fields, including the enum fields stored as their
''' numeric values, make up a saved rule. Renumbering enum members changes what saved rules mean.
''' </summary>
<Serializable()> Public Class clsGfxRules
#Region " ENUMS "
    ''' <summary>
    ''' Sources for operand A. The numbering differs from ParamBTypes from 5 upward: XML2 is 5 here
    ''' but 6 there, and DateTime is 6 here but 7 there. A value must never be carried from one enum
    ''' to the other by number.
    ''' </summary>
    Enum ParamATypes
        None = 0
        RTD1 = 1
        RTD2 = 2
        XML = 3
        Registry = 4
        XML2 = 5
        DateTime = 6
    End Enum

    ''' <summary>
    ''' Sources for operand B. UserDefined takes 5 and pushes XML2 and DateTime up by one compared
    ''' with ParamATypes.
    ''' </summary>
    Enum ParamBTypes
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
    ''' The action handed back to the caller through GetRuleResult's ByRef argument. NONE is the
    ''' default for all three outcome fields.
    ''' </summary>
    Enum ResultActions
        NONE = 0
        [SHOW] = 1
        HIDE = 2
    End Enum
#End Region
#Region "PRIVATE Variables"
    ''' <summary>
    ''' With the default None, ExtractDataObjValues_ParamA returns False, so an unconfigured rule
    ''' always resolves to ErrorResult.
    ''' </summary>
    Private _ParamA As ParamATypes = ParamATypes.None
    ''' <summary>
    ''' -1 means no field is chosen. Any negative value makes extraction fail before the source is
    ''' read. Its meaning depends on the source: a position in ConsoleDataFields for RTD1/RTD2, a
    ''' position in StatCrew_Data_Field_Values for XML/XML2, a number passed to GetVBL for Registry,
    ''' or a clock format 0 to 2 for DateTime.
    ''' </summary>
    Private _ParamA_Idx As Integer = -1
    Private _ParamB As ParamBTypes = ParamBTypes.None
    ''' <summary>
    ''' Same meaning as the A index, except that UserDefined never reads it, so it may stay -1 for
    ''' that source.
    ''' </summary>
    Private _ParamB_Idx As Integer = -1
    ''' <summary>
    ''' Returned verbatim, with no trimming, and only when ParamB is UserDefined.
    ''' </summary>
    Private _ParamB_UserSting As String = ""
    ''' <summary>
    ''' The default "NONE" is rejected by CleanAndValidateOperator. GetRuleResult passes this field
    ''' ByRef, so every evaluation rewrites it either to its canonical upper-case name or to "".
    ''' </summary>
    Private _Operator As String = "NONE"
    ''' <summary>
    ''' ThenResult is chosen when a comparer succeeds with a true outcome, ElseResult when it
    ''' succeeds with a false outcome, and ErrorResult when an operator, extraction or parse step
    ''' fails.
    ''' </summary>
    Private _ThenResult As ResultActions = ResultActions.NONE
    Private _ElseResult As ResultActions = ResultActions.NONE
    Private _ErrorResult As ResultActions = ResultActions.NONE
    ''' <summary>
    ''' Written only by the CALC_DAYSUNTIL and CALC_PERCENTAGE branches, and set to "" when either
    ''' calculation fails.
    ''' </summary>
    Private _ReturnText As String = ""
#End Region
#Region "PUBLIC Properties"
    Public Property ParamA_SRC As ParamATypes
        Get
            Return _ParamA
        End Get
        Set(value As ParamATypes)
            _ParamA = value
        End Set
    End Property

    Public Property ParamA_Index As Integer
        Get
            Return _ParamA_Idx
        End Get
        Set(value As Integer)
            _ParamA_Idx = value
        End Set
    End Property

    Public Property ParamB_SRC As ParamBTypes
        Get
            Return _ParamB
        End Get
        Set(value As ParamBTypes)
            _ParamB = value
        End Set
    End Property

    Public Property ParamB_Index As Integer
        Get
            Return _ParamB_Idx
        End Get
        Set(value As Integer)
            _ParamB_Idx = value
        End Set
    End Property

    Public Property ParamB_UserString As String
        Get
            Return _ParamB_UserSting
        End Get
        Set(value As String)
            _ParamB_UserSting = value
        End Set
    End Property

    ''' <summary>
    ''' After any call to GetRuleResult, reading this property can return something other than what
    ''' was set. For example, " lessthan " reads back as "LESSTHAN" and an unknown name reads back
    ''' as "".
    ''' </summary>
    Public Property Param_Operator As String
        Get
            Return _Operator
        End Get
        Set(value As String)
            _Operator = value
        End Set
    End Property

    Public Property ThenResult As ResultActions
        Get
            Return _ThenResult
        End Get
        Set(value As ResultActions)
            _ThenResult = value
        End Set
    End Property

    Public Property ElseResult As ResultActions
        Get
            Return _ElseResult
        End Get
        Set(value As ResultActions)
            _ElseResult = value
        End Set
    End Property

    Public Property ErrorResult As ResultActions
        Get
            Return _ErrorResult
        End Get
        Set(value As ResultActions)
            _ErrorResult = value
        End Set
    End Property

    ''' <summary>
    ''' Callers read this after GetRuleResult for the CALC operators, because those branches deliver
    ''' their result here and not through the action argument.
    ''' </summary>
    Public Property ReturnTextValue As String
        Get
            Return _ReturnText
        End Get
        Set(value As String)
            _ReturnText = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Returns True only when a comparison operator completed, with raResultAction set to
    ''' ThenResult or ElseResult. Returns False with raResultAction set to ErrorResult on any
    ''' failure. For the CALC operators it returns False and leaves raResultAction as the caller
    ''' passed it.
    ''' </summary>
    Public Function GetRuleResult(ByRef raResultAction As ResultActions) As Boolean
        ' "NOTHING" is an in-band marker that means not filled. It is checked below, after both
        ' extractors have run.
        Dim sParamAResult As String = "NOTHING"
        Dim sParamBResult As String = "NOTHING"
        Dim bResult As Boolean = False

        ' _Operator is passed ByRef, so it is normalized in place. If it is Nothing, the Trim
        ' inside the validator throws a NullReferenceException instead of producing ErrorResult.
        If Me.CleanAndValidateOperator(_Operator) = True Then
            ' A is extracted before B. If A fails, B's source is never read.
            If ExtractDataObjValues_ParamA(sParamAResult) = False Then
                raResultAction = _ErrorResult
                Return False
            End If

            If ExtractDataObjValues_ParamB(sParamBResult) = False Then
                raResultAction = _ErrorResult
                Return False
            End If

            ' Catches an extractor that returned True but wrote Nothing, for example a UserDefined
            ' B whose user string was set to Nothing.
            If sParamAResult Is Nothing Or sParamBResult Is Nothing Then
                raResultAction = _ErrorResult
                Return False
            End If

            ' A source whose real value is exactly "NOTHING" also lands here and yields
            ' ErrorResult. The check is case-sensitive, so "nothing" passes through.
            If sParamAResult = "NOTHING" Or sParamBResult = "NOTHING" Then
                raResultAction = _ErrorResult
                Return False
            End If

            Dim bRulesResult As Boolean = False
            ' _Operator is already trimmed and upper-cased by the validator, so these Case labels
            ' match its canonical names exactly.
            Select Case _Operator.Trim.ToUpper
                Case "CALC_DAYSUNTIL"
                    Dim sReturnValue As String = ""
                    ' bResult is passed in but not used for this operator. Only the success flag
                    ' and sReturnValue matter.
                    bRulesResult = bCompare_CalcDaysUntil(sParamAResult, sParamBResult, bResult, sReturnValue)
                    If bRulesResult = True Then
                        If sReturnValue.Trim <> "" Then
                            _ReturnText = sReturnValue
                        Else
                            _ReturnText = ""
                        End If
                        ' Returns False even after a successful calculation, and raResultAction is
                        ' left untouched. The caller learns the outcome only through
                        ' ReturnTextValue.
                        Return False
                    Else
                        _ReturnText = ""
                        Return False
                    End If
                Case "CALC_PERCENTAGE"
                    Dim sReturnValue As String = ""
                    ' Same contract as CALC_DAYSUNTIL. On any failure, including a zero or
                    ' negative B, ReturnTextValue is cleared to "".
                    bRulesResult = bCompare_CalcPercentage(sParamAResult, sParamBResult, bResult, sReturnValue)
                    If bRulesResult = True Then
                        If sReturnValue.Trim <> "" Then
                            _ReturnText = sReturnValue
                        Else
                            _ReturnText = ""
                        End If
                        Return False
                    Else
                        _ReturnText = ""
                        Return False
                    End If
                Case "LESSTHAN_EQUALTO"
                    ' Every comparison case from here on follows one pattern. If the comparer
                    ' succeeds, bResult picks Then or Else and the method returns True. If the
                    ' comparer fails, which here means a non-numeric operand, ErrorResult is
                    ' chosen and the method returns False.
                    bRulesResult = bCompare_LessThanEqualTo(sParamAResult, sParamBResult, bResult)
                    If bRulesResult = True Then
                        If bResult = True Then
                            raResultAction = _ThenResult
                            Return True
                        Else
                            raResultAction = _ElseResult
                            Return True
                        End If
                    Else
                        raResultAction = _ErrorResult
                        Return False
                    End If

                Case "LESSTHAN"
                    bRulesResult = bCompare_LessThan(sParamAResult, sParamBResult, bResult)
                    If bRulesResult = True Then
                        If bResult = True Then
                            raResultAction = _ThenResult
                            Return True
                        Else
                            raResultAction = _ElseResult
                            Return True
                        End If
                    Else
                        raResultAction = _ErrorResult
                        Return False
                    End If

                Case "GREATERTHAN"
                    bRulesResult = bCompare_GreaterThan(sParamAResult, sParamBResult, bResult)
                    If bRulesResult = True Then
                        If bResult = True Then
                            raResultAction = _ThenResult
                            Return True
                        Else
                            raResultAction = _ElseResult
                            Return True
                        End If
                    Else
                        raResultAction = _ErrorResult
                        Return False
                    End If

                Case "GREATERTHAN_EQUALTO"
                    bRulesResult = bCompare_GreaterThanEqualTo(sParamAResult, sParamBResult, bResult)
                    If bRulesResult = True Then
                        If bResult = True Then
                            raResultAction = _ThenResult
                            Return True
                        Else
                            raResultAction = _ElseResult
                            Return True
                        End If
                    Else
                        raResultAction = _ErrorResult
                        Return False
                    End If

                Case "EQUALTO"
                    ' A success flag of False here comes only from a null operand or a number too
                    ' large for CInt. Text that differs still succeeds and yields ElseResult.
                    bRulesResult = bCompare_EqualTo(sParamAResult, sParamBResult, bResult)
                    If bRulesResult = True Then
                        If bResult = True Then
                            raResultAction = _ThenResult
                            Return True
                        Else
                            raResultAction = _ElseResult
                            Return True
                        End If
                    Else
                        raResultAction = _ErrorResult
                        Return False
                    End If

                Case "NOT_EQUALTO"
                    bRulesResult = bCompare_NotEqualTo(sParamAResult, sParamBResult, bResult)
                    If bRulesResult = True Then
                        If bResult = True Then
                            raResultAction = _ThenResult
                            Return True
                        Else
                            raResultAction = _ElseResult
                            Return True
                        End If
                    Else
                        raResultAction = _ErrorResult
                        Return False
                    End If

                Case "STARTS_WITH"
                    ' A blank B makes the comparer fail, so an empty prefix gives ErrorResult and
                    ' not ThenResult.
                    bRulesResult = bCompare_StartsWith(sParamAResult, sParamBResult, bResult)
                    If bRulesResult = True Then
                        If bResult = True Then
                            raResultAction = _ThenResult
                            Return True
                        Else
                            raResultAction = _ElseResult
                            Return True
                        End If
                    Else
                        raResultAction = _ErrorResult
                        Return False
                    End If

                Case "ENDS_WITH"
                    bRulesResult = bCompare_EndsWith(sParamAResult, sParamBResult, bResult)
                    If bRulesResult = True Then
                        If bResult = True Then
                            raResultAction = _ThenResult
                            Return True
                        Else
                            raResultAction = _ElseResult
                            Return True
                        End If
                    Else
                        raResultAction = _ErrorResult
                        Return False
                    End If

                Case "NUMBER_SPAN"
                    ' A malformed span or a non-numeric A gives ErrorResult. Only a well-formed
                    ' span decides between Then and Else.
                    bRulesResult = bCompare_NumberSpan(sParamAResult, sParamBResult, bResult)
                    If bRulesResult = True Then
                        If bResult = True Then
                            raResultAction = _ThenResult
                            Return True
                        Else
                            raResultAction = _ElseResult
                            Return True
                        End If
                    Else
                        raResultAction = _ErrorResult
                        Return False
                    End If

                Case "NOT_NULL"

                Case "IS_AN_IMAGE_FILE"
                    ' The comparer reports failure when no image is found, so a missing image
                    ' selects ErrorResult. ElseResult is never chosen for this operator.
                    bRulesResult = bCompare_ImageSRC(sParamAResult, sParamBResult, bResult)
                    If bRulesResult = True Then
                        If bResult = True Then
                            raResultAction = _ThenResult
                            Return True
                        Else
                            raResultAction = _ElseResult
                            Return True
                        End If
                    Else
                        raResultAction = _ErrorResult
                        Return False
                    End If

                Case "SHOW_FRAME_NUMBER"
                    ' A numeric A always gives ThenResult and a non-numeric A gives ErrorResult. B
                    ' is ignored, and ElseResult is never chosen.
                    bRulesResult = bCompare_GotoFrame(sParamAResult, sParamBResult, bResult)
                    If bRulesResult = True Then
                        If bResult = True Then
                            raResultAction = _ThenResult
                            Return True
                        Else
                            raResultAction = _ElseResult
                            Return True
                        End If
                    Else
                        raResultAction = _ErrorResult
                        Return False
                    End If

                Case "STOP_AT_FRAME_NUMBER"
                    ' Uses the same comparer as SHOW_FRAME_NUMBER, so both operators resolve
                    ' identically here. Any difference between them lies in how the caller uses
                    ' the returned action.
                    bRulesResult = bCompare_GotoFrame(sParamAResult, sParamBResult, bResult)
                    If bRulesResult = True Then
                        If bResult = True Then
                            raResultAction = _ThenResult
                            Return True
                        Else
                            raResultAction = _ElseResult
                            Return True
                        End If
                    Else
                        raResultAction = _ErrorResult
                        Return False
                    End If

            End Select
        Else
            raResultAction = _ErrorResult
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writes operand A into sParamAValue and returns True on success. When it returns False the
    ''' argument may still hold the caller's "NOTHING" or an empty string.
    ''' </summary>
    Public Function ExtractDataObjValues_ParamA(ByRef sParamAValue As String) As Boolean
        ' A negative index, such as the default -1, fails every source, including None and
        ' DateTime.
        If _ParamA_Idx >= 0 Then
            Select Case _ParamA
                Case ParamATypes.RTD1
                    ' The values are read live from frmUI at call time. A missing control, a null
                    ' array, or an index at or past the array length each return False.
                    If frmUI.UcExternalData1 IsNot Nothing Then
                        If frmUI.UcExternalData1.ConsoleDataFields IsNot Nothing Then
                            If frmUI.UcExternalData1.ConsoleDataFields.Length > _ParamA_Idx Then
                                sParamAValue = frmUI.UcExternalData1.ConsoleDataFields(_ParamA_Idx)
                                Return True
                            Else
                                Return False
                            End If
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If

                Case ParamATypes.RTD2
                    If frmUI.UcExternalData2 IsNot Nothing Then
                        If frmUI.UcExternalData2.ConsoleDataFields IsNot Nothing Then
                            If frmUI.UcExternalData2.ConsoleDataFields.Length > _ParamA_Idx Then
                                sParamAValue = frmUI.UcExternalData2.ConsoleDataFields(_ParamA_Idx)
                                Return True
                            Else
                                Return False
                            End If
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If

                Case ParamATypes.XML
                    ' A blank XPathDefinitionFile, an index past the end, or an empty element all
                    ' fall out of the nested Ifs without a Return. The function then ends and
                    ' returns the Boolean default, False.
                    If frmUI.UcStatCrew1 IsNot Nothing Then
                        If frmUI.UcStatCrew1.XPathDefinitionFile = "" Then
                        Else
                            If frmUI.UcStatCrew1.StatCrew_Data_Field_Values IsNot Nothing Then
                                If frmUI.UcStatCrew1.StatCrew_Data_Field_Values.Count > _ParamA_Idx Then
                                    If frmUI.UcStatCrew1.StatCrew_Data_Field_Values(_ParamA_Idx) <> Nothing Then
                                        sParamAValue = frmUI.UcStatCrew1.StatCrew_Data_Field_Values(_ParamA_Idx).ToString
                                        Return True
                                    End If
                                End If
                            Else
                                Return False
                            End If
                        End If
                    Else
                        Return False
                    End If

                Case ParamATypes.XML2
                    ' Same checks as XML, applied to the second control.
                    If frmUI.UcStatCrew2 IsNot Nothing Then
                        If frmUI.UcStatCrew2.XPathDefinitionFile = "" Then
                        Else
                            If frmUI.UcStatCrew2.StatCrew_Data_Field_Values IsNot Nothing Then
                                If frmUI.UcStatCrew2.StatCrew_Data_Field_Values.Count > _ParamA_Idx Then
                                    If frmUI.UcStatCrew2.StatCrew_Data_Field_Values(_ParamA_Idx) <> Nothing Then
                                        sParamAValue = frmUI.UcStatCrew2.StatCrew_Data_Field_Values(_ParamA_Idx).ToString
                                        Return True
                                    End If
                                End If
                            Else
                                Return False
                            End If
                        End If
                    Else
                        Return False
                    End If

                ' Index 0 gives a 12-hour time with no AM/PM, so 15:07 becomes "3:07". Index 1
                ' gives the culture's short date and index 2 its long date. Indexes above 2 fall
                ' through and the function returns False.
                Case ParamATypes.DateTime
                    If _ParamA_Idx >= 0 Then
                        Select Case _ParamA_Idx
                            Case 0 'Time column
                                sParamAValue = Now.ToString("h:mm")
                                Return True
                            Case 1 ' Day Column
                                sParamAValue = Now.ToString("d")
                                Return True
                            Case 2 ' Date Column  
                                sParamAValue = Now.ToString("D")
                                Return True
                        End Select
                    Else
                        Return False
                    End If

                Case ParamATypes.Registry
                    ' GetVBL is called on a new instance, and the object it returns replaces that
                    ' instance. A null result or a null VBLValue returns False with an empty
                    ' value.
                    Dim oVBLGet As clsWebVBLs.classVBL = New clsWebVBLs.classVBL
                    oVBLGet = oVBLGet.GetVBL(_ParamA_Idx)
                    If oVBLGet IsNot Nothing Then
                        If oVBLGet.VBLValue IsNot Nothing Then
                            ' The stored value is trimmed before comparison. A is also trimmed
                            ' again by most comparers.
                            sParamAValue = oVBLGet.VBLValue.Trim
                            Return True
                        Else
                            sParamAValue = ""
                            Return False
                        End If
                    End If
                    sParamAValue = ""
                    Return False

                Case ParamATypes.None
                    ' With no source configured, A can never be produced.
                    Return False

            End Select
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Mirrors ExtractDataObjValues_ParamA for operand B, with an extra UserDefined source and
    ''' different XML checks.
    ''' </summary>
    Public Function ExtractDataObjValues_ParamB(ByRef sParamBValue As String) As Boolean
        ' Checked before the index guard, so a UserDefined B works with an index of -1. The user
        ' string is not trimmed here.
        If _ParamB = ParamBTypes.UserDefined Then
            sParamBValue = _ParamB_UserSting
            Return True
        End If

        If _ParamB_Idx >= 0 Then
            Select Case _ParamB
                Case ParamBTypes.RTD1
                    If frmUI.UcExternalData1 IsNot Nothing Then
                        If frmUI.UcExternalData1.ConsoleDataFields IsNot Nothing Then
                            If frmUI.UcExternalData1.ConsoleDataFields.Length > _ParamB_Idx Then
                                sParamBValue = frmUI.UcExternalData1.ConsoleDataFields(_ParamB_Idx)
                                Return True
                            Else
                                Return False
                            End If
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If

                Case ParamBTypes.RTD2
                    If frmUI.UcExternalData2 IsNot Nothing Then
                        If frmUI.UcExternalData2.ConsoleDataFields IsNot Nothing Then
                            If frmUI.UcExternalData2.ConsoleDataFields.Length > _ParamB_Idx Then
                                sParamBValue = frmUI.UcExternalData2.ConsoleDataFields(_ParamB_Idx)
                                Return True
                            Else
                                Return False
                            End If
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If

                Case ParamBTypes.XML
                    ' Unlike ParamA's XML branch, this does not check XPathDefinitionFile. AndAlso
                    ' ensures the element is read only when the index is in range.
                    If frmUI.UcStatCrew1 IsNot Nothing Then
                        If frmUI.UcStatCrew1.StatCrew_Data_Field_Values IsNot Nothing Then
                            If frmUI.UcStatCrew1.StatCrew_Data_Field_Values.Count > _ParamB_Idx AndAlso frmUI.UcStatCrew1.StatCrew_Data_Field_Values(_ParamB_Idx) IsNot Nothing Then
                                sParamBValue = frmUI.UcStatCrew1.StatCrew_Data_Field_Values(_ParamB_Idx).ToString
                                Return True
                            End If
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If

                Case ParamBTypes.XML2
                    If frmUI.UcStatCrew2 IsNot Nothing Then
                        If frmUI.UcStatCrew2.StatCrew_Data_Field_Values IsNot Nothing Then
                            If frmUI.UcStatCrew2.StatCrew_Data_Field_Values.Count > _ParamB_Idx AndAlso frmUI.UcStatCrew2.StatCrew_Data_Field_Values(_ParamB_Idx) IsNot Nothing Then
                                sParamBValue = frmUI.UcStatCrew2.StatCrew_Data_Field_Values(_ParamB_Idx).ToString
                                Return True
                            End If
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If

                Case ParamBTypes.Registry
                    ' Same lookup as ParamA's Registry branch, keyed by the B index.
                    Dim oVBLGet As clsWebVBLs.classVBL = New clsWebVBLs.classVBL
                    oVBLGet = oVBLGet.GetVBL(_ParamB_Idx)
                    If oVBLGet IsNot Nothing Then
                        If oVBLGet.VBLValue IsNot Nothing Then
                            sParamBValue = oVBLGet.VBLValue.Trim
                            Return True
                        Else
                            sParamBValue = ""
                            Return False
                        End If
                    End If
                    sParamBValue = ""
                    Return False

                Case ParamBTypes.DateTime
                    ' Same formats as ParamA's DateTime source. Indexes above 2 drop to the final
                    ' Return.
                    If _ParamB_Idx >= 0 Then
                        Select Case _ParamB_Idx
                            Case 0 'Time column
                                sParamBValue = Now.ToString("h:mm")
                                Return True
                            Case 1 ' Day Column
                                sParamBValue = Now.ToString("d")
                                Return True
                            Case 2 ' Date Column  
                                sParamBValue = Now.ToString("D")
                                Return True
                        End Select
                    End If

                Case ParamBTypes.None
                    Return False

            End Select
        End If

        ' Nothing converts to False for a Boolean return. It is reached by XML misses, by DateTime
        ' indexes above 2, and by a negative index on sources other than UserDefined.
        Return Nothing
    End Function

#Region "PRIVATE Functions"

    ' Returns true if an image file named ParamA exists in one of the image folders
    Private Function bCompare_ImageSRC(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean) As Boolean

        ' Treats A as a file base name without extension. B is ignored. A blank name fails and
        ' gives ErrorResult.
        If sParamA Is Nothing Then Return False
        If sParamA.Trim = "" Then Return False

        ' The clip folder setting is read on every call, and a backslash is added so the folder
        ' names below can be joined directly.
        Dim sClipDirectory As String = glob_ProgramSettings.ClipDirectory
        If sClipDirectory.Trim.EndsWith("\") = False Then sClipDirectory += "\"
        ' A fixed temp subfolder under the user's local application data. It is typed Object, so
        ' the Trim and EndsWith calls on it are resolved at run time.
        Dim sTmpStatCrewDir As Object = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\tmpStatCrew\"
        If Not sTmpStatCrewDir.Trim.EndsWith("\") Then sTmpStatCrewDir &= "\"

        'CASE: Look in the clip directory for the Image file
        If File.Exists(sClipDirectory + sParamA + ".bmp") = True Or File.Exists(sClipDirectory + sParamA + ".png") = True Or File.Exists(sClipDirectory + sParamA + ".jpg") = True Or File.Exists(sClipDirectory + sParamA + ".apng") = True Then
            'CASE: Image was found
            bResult = True
            ' The search takes the first hit in this order: the clip folder, its Templates folder,
            ' headshots\home, headshots\visitor, then the temp folder. Each folder tries .bmp,
            ' .png, .jpg and .apng, and Or evaluates all four File.Exists calls.
            Return True
        End If

        'CASE: Look in the Clip Directory\Templates folder for the image file
        If File.Exists(sClipDirectory + "Templates\" + sParamA + ".bmp") = True Or File.Exists(sClipDirectory + "Templates\" + sParamA + ".png") = True Or File.Exists(sClipDirectory + "Templates\" + sParamA + ".jpg") = True Or File.Exists(sClipDirectory + "Templates\" + sParamA + ".apng") = True Then
            'CASE: Image was found
            bResult = True
            Return True
        End If

        'CASE: Look in the Clip Directory\Headshots\Home\ folder for the image
        If File.Exists(sClipDirectory + "headshots\home\" + sParamA + ".bmp") = True Or File.Exists(sClipDirectory + "headshots\home\" + sParamA + ".png") = True Or File.Exists(sClipDirectory + "headshots\home\" + sParamA + ".jpg") = True Or File.Exists(sClipDirectory + "headshots\home\" + sParamA + ".apng") = True Then
            'CASE: Image was found
            bResult = True
            Return True
        End If

        'CASE: The image is not in the Clip_Directory\Headshots\Home folder, so look in the Clip_Directory\Headshots\Visitor\ folder
        If File.Exists(sClipDirectory + "headshots\visitor\" + sParamA + ".bmp") = True Or File.Exists(sClipDirectory + "headshots\visitor\" + sParamA + ".png") = True Or File.Exists(sClipDirectory + "headshots\visitor\" + sParamA + ".jpg") = True Or File.Exists(sClipDirectory + "headshots\visitor\" + sParamA + ".apng") = True Then
            'CASE: Image was found
            bResult = True
            Return True
        End If

        'CASE: Look in C:\Users\[username]\AppData\Local\ObraVia\tmpStatCrew for the image
        If File.Exists(sTmpStatCrewDir & sParamA & ".bmp") = True Or File.Exists(sTmpStatCrewDir & sParamA & ".png") = True Or File.Exists(sTmpStatCrewDir & sParamA & ".jpg") = True Or File.Exists(sTmpStatCrewDir & sParamA & ".apng") = True Then
            'CASE: Image was found
            bResult = True
            Return True
        End If

        ' Reaching here returns False as well as a false outcome, so GetRuleResult treats an image
        ' that is not found as an error.
        bResult = False
        Return False
    End Function

    Private Function bCompare_GotoFrame(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean) As Boolean
        ' B is ignored. Only A's being numeric is tested.
        If sParamA Is Nothing Then Return False
        If sParamA.Trim = "" Then Return False

        ' IsNumeric accepts values such as " 7 " or "12.5". The value is converted but the
        ' converted copy is not used, so every numeric A succeeds with a true outcome.
        If IsNumeric(sParamA) = True Then
            Dim iNum As Integer = 0
            iNum = CInt(sParamA)
            sParamA = iNum.ToString

            bResult = True
            Return True
        Else
            Return False
        End If
    End Function

    ' Returns true if ParamA is a number within the span given in ParamB as "low>high"
    Private Function bCompare_NumberSpan(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean) As Boolean
        ' Example: A "15" with B "10>20" gives 10 <= 15 <= 20, so the outcome is true. A "25"
        ' gives false.
        If sParamA Is Nothing Or sParamB Is Nothing Then Return False
        If sParamB.Trim = "" Or sParamA.Trim = "" Then Return False

        If (IsNumeric(sParamA.Trim.ToUpper) = True) Then
            If sParamB.Contains(">") = True Then
                ' B must split into exactly two parts, so "10>20>30" fails. "10>" splits into "10"
                ' and "", and CInt("") throws, so the Catch marks an error.
                Dim aSpanNumbers As String() = sParamB.Split(">")
                If aSpanNumbers IsNot Nothing Then
                    If aSpanNumbers.Length = 2 Then
                        If (aSpanNumbers(0) IsNot Nothing) And (aSpanNumbers(1) IsNot Nothing) Then
                            ' -255 doubles as the not-parsed marker. A bound or value that really
                            ' equals -255, such as the span "-255>0", is also reported as a
                            ' failure.
                            Dim iMainNUM As Integer = -255
                            Dim iBottomNUM As Integer = -255
                            Dim iTopNUM As Integer = -255
                            Dim bTryCatchErrors As Boolean = False
                            Try
                                iBottomNUM = CInt(aSpanNumbers(0))
                                iTopNUM = CInt(aSpanNumbers(1))
                                iMainNUM = CInt(sParamA.Trim.ToUpper)
                            Catch ex As Exception
                                bTryCatchErrors = True
                            End Try

                            If (bTryCatchErrors = True) Or (iBottomNUM = -255) Or (iTopNUM = -255) Or (iMainNUM = -255) Then
                                Return False
                            Else
                                ' Both bounds are inclusive. A reversed span such as "20>10"
                                ' admits no value, so every numeric A yields false.
                                If (iMainNUM >= iBottomNUM) And (iMainNUM <= iTopNUM) = True Then
                                    bResult = True
                                    Return True
                                Else
                                    bResult = False
                                    Return True
                                End If
                            End If
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function

    Private Function bCompare_StartsWith(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean) As Boolean

        ' A null operand fails. A blank A is allowed and simply fails to match a non-blank B.
        If (sParamA Is Nothing = True) Or (sParamB Is Nothing = True) Then Return False
        If (sParamB.Trim = "") Then Return False

        ' A is trimmed but B is not, so spaces in B count. For example, A " Smith " with B "sm"
        ' gives "SMITH", which starts with "SM", so the outcome is true. B " sm" would not match.
        If (sParamA.Trim.ToUpper.StartsWith(sParamB.ToUpper) = True) Then
            bResult = True
            Return True
        Else
            bResult = False
            Return True
        End If

    End Function

    Private Function bCompare_EndsWith(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean) As Boolean

        If (sParamA Is Nothing = True) Or (sParamB Is Nothing = True) Then Return False
        If (sParamB.Trim = "") Then Return False

        ' Example: A "photo.PNG " with B ".png" compares "PHOTO.PNG" against ".PNG", so the
        ' outcome is true. As with StartsWith, spaces in B are kept.
        If (sParamA.Trim.ToUpper.EndsWith(sParamB.ToUpper) = True) Then
            bResult = True
            Return True
        Else
            bResult = False
            Return True
        End If
    End Function

    ' Returns true if ParamA is equal to ParamB if ParamB = "EMPTY" then this function will
    ' return true if ParamA value is an empty string
    Private Function bCompare_EqualTo(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean) As Boolean

        ' Only null operands fail outright. Every non-null pair produces an outcome unless the
        ' numeric conversion overflows.
        If (sParamA Is Nothing = True) Or (sParamB Is Nothing = True) Then Return False

        ' When both operands are numeric they are compared as integers after CInt, which rounds
        ' half to even. "2.5" becomes 2, so "2.5" equals "2", and "5.0" equals "5".
        If (IsNumeric(sParamA.Trim.ToUpper) = True) And (IsNumeric(sParamB.Trim.ToUpper) = True) Then
            Dim iNumA = 0
            Dim iNumB = 0
            Try
                iNumA = CInt(sParamA.Trim.ToUpper)
                iNumB = CInt(sParamB.Trim.ToUpper)
            Catch ex As Exception
                Return False
            End Try

            If iNumA = iNumB Then
                bResult = True
                Return True
            Else
                bResult = False
                Return True
            End If

        ElseIf (sParamB.Trim.ToUpper = "EMPTY" Or sParamB.Trim.ToUpper = "NULL") Then
            ' The keywords EMPTY or NULL in B, in any case, test whether A is blank or only
            ' whitespace. These keywords are never numeric, so the branch is always reached for
            ' them.
            If sParamA.Trim = "" Then
                bResult = True
                Return True
            Else
                bResult = False
                Return True
            End If
        Else
            ' Otherwise the comparison is trimmed and case-insensitive text, so " Home" equals
            ' "HOME". Two empty strings are also equal.
            If sParamA.Trim.ToUpper = sParamB.Trim.ToUpper Then
                bResult = True
                Return True
            Else
                bResult = False
                Return True
            End If
        End If


    End Function

    ' Returns true if ParamA is not equal to ParamB if ParamB = "NULL" then this function will
    ' return true if ParamA value is an not an empty string ""
    Private Function bCompare_NotEqualTo(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean) As Boolean
        ' Mirrors bCompare_EqualTo with every outcome inverted. Numeric pairs are compared after
        ' CInt rounding, so "3.4" and "3" are not unequal.
        If sParamA Is Nothing Or sParamB Is Nothing Then Return False

        If (IsNumeric(sParamA.Trim.ToUpper) = True) And (IsNumeric(sParamB.Trim.ToUpper) = True) Then
            Dim iNumA = 0
            Dim iNumB = 0
            Try
                iNumA = CInt(sParamA.Trim.ToUpper)
                iNumB = CInt(sParamB.Trim.ToUpper)
            Catch ex As Exception
                Return False
            End Try

            If iNumA <> iNumB Then
                bResult = True
                Return True
            Else
                bResult = False
                Return True
            End If
        ElseIf (sParamB.Trim.ToUpper = "EMPTY" Or sParamB.Trim.ToUpper = "NULL") Then
            ' With B set to EMPTY or NULL, the outcome is true whenever A has any non-whitespace
            ' content.
            If sParamA.Trim <> "" Then
                bResult = True
                Return True
            Else
                bResult = False
                Return True
            End If
        Else
            If sParamA.Trim.ToUpper <> sParamB.Trim.ToUpper Then
                bResult = True
                Return True
            Else
                bResult = False
                Return True
            End If
        End If
    End Function

    Private Function bCompare_GreaterThan(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean) As Boolean

        ' Both operands must be numeric. Any text makes this return False, which GetRuleResult
        ' turns into ErrorResult and not ElseResult.
        If sParamA Is Nothing Or sParamB Is Nothing Then Return False

        'PERFORM THIS FUNCTION IF BOTH VALUES ARE NUMERIC
        If (IsNumeric(sParamA.Trim.ToUpper) = True) And (IsNumeric(sParamB.Trim.ToUpper) = True) Then
            Dim iNumA = 0
            Dim iNumB = 0
            Try
                iNumA = CInt(sParamA.Trim.ToUpper)
                iNumB = CInt(sParamB.Trim.ToUpper)
            Catch ex As Exception
                Return False
            End Try

            ' The comparison uses the CInt-rounded values. "3.4" against "3" compares 3 with 3, so
            ' the outcome is false.
            If iNumA > iNumB Then 'GreaterThan Condition
                bResult = True
                Return True
            Else
                bResult = False
                Return True
            End If
        Else
            Return False
        End If
    End Function

    Private Function bCompare_GreaterThanEqualTo(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean) As Boolean

        ' Same numeric-only rule as bCompare_GreaterThan. The comparison includes equality.
        If sParamA Is Nothing Or sParamB Is Nothing Then Return False

        'PERFORM THIS FUNCTION IF BOTH VALUES ARE NUMERIC
        If (IsNumeric(sParamA.Trim.ToUpper) = True) And (IsNumeric(sParamB.Trim.ToUpper) = True) Then
            Dim iNumA = 0
            Dim iNumB = 0
            Try
                iNumA = CInt(sParamA.Trim.ToUpper)
                iNumB = CInt(sParamB.Trim.ToUpper)
            Catch ex As Exception
                Return False
            End Try

            If iNumA >= iNumB Then 'Greater Than or equal to Condition
                bResult = True
                Return True
            Else
                bResult = False
                Return True
            End If
        Else
            Return False
        End If
    End Function

    Private Function bCompare_LessThan(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean) As Boolean
        ' Numeric-only. Non-numeric text or an overflowing number gives a failure and not a false
        ' outcome.
        If sParamA Is Nothing Or sParamB Is Nothing Then Return False

        'PERFORM THIS FUNCTION IF BOTH VALUES ARE NUMERIC
        If (IsNumeric(sParamA.Trim.ToUpper) = True) And (IsNumeric(sParamB.Trim.ToUpper) = True) Then
            Dim iNumA = 0
            Dim iNumB = 0
            Try
                iNumA = CInt(sParamA.Trim.ToUpper)
                iNumB = CInt(sParamB.Trim.ToUpper)
            Catch ex As Exception
                Return False
            End Try

            If iNumA < iNumB Then 'LessThan Condition
                bResult = True
                Return True
            Else
                bResult = False
                Return True
            End If
        Else
            Return False
        End If
    End Function

    Private Function bCompare_LessThanEqualTo(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean) As Boolean
        ' Numeric-only. Equality counts as true, so "3.4" against "3" is true after rounding.
        If sParamA Is Nothing Or sParamB Is Nothing Then Return False

        'PERFORM THIS FUNCTION IF BOTH VALUES ARE NUMERIC
        If (IsNumeric(sParamA.Trim.ToUpper) = True) And (IsNumeric(sParamB.Trim.ToUpper) = True) Then
            Dim iNumA = 0
            Dim iNumB = 0
            Try
                iNumA = CInt(sParamA.Trim.ToUpper)
                iNumB = CInt(sParamB.Trim.ToUpper)
            Catch ex As Exception
                Return False
            End Try

            If iNumA <= iNumB Then 'LessThanEquals Condition
                bResult = True
                Return True
            Else
                bResult = False
                Return True
            End If
        Else
            Return False
        End If
    End Function

    Private Function bCompare_CalcPercentage(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean, ByRef sReturntextValue As String) As Boolean
        ' Computes A as a percentage of B and returns it as text such as "25%". bResult is not
        ' used.
        If sParamA Is Nothing Or sParamB Is Nothing Then Return False

        'PERFORM THIS FUNCTION IF BOTH VALUES ARE NUMERIC
        If (IsNumeric(sParamA.Trim.ToUpper) = True) And (IsNumeric(sParamB.Trim.ToUpper) = True) Then
            Dim iNumA As Integer = 0
            Dim iNumB As Integer = 0
            Dim dCalcPercentage As Decimal = New Decimal(0)
            Dim bTryCatchError As Boolean = False

            ' SET NUM A&B VALUES TO BE CALCULATED
            Try
                iNumA = CInt(sParamA.Trim.ToUpper)
                iNumB = CInt(sParamB.Trim.ToUpper)
            Catch ex As Exception
                bTryCatchError = True
            End Try

            'PERFORM PERCENTAGE CALCULATION IF NO ERRORS ARE OCCURED
            If bTryCatchError = False Then
                'VERIFY THAT NUMB B GREATER THAN ZERO
                If iNumB > 0 Then
                    ' The operands are divided as whole numbers after CInt and the result is
                    ' scaled to percent. 1 / 8 gives 12.5, and Math.Round on a Decimal rounds half
                    ' to even, giving "12%". 3 / 8 gives 37.5, which becomes "38%". A negative A
                    ' gives, for example, "-25%".
                    dCalcPercentage = iNumA / iNumB
                    dCalcPercentage = dCalcPercentage * 100
                    'SET RETURN VALUE
                    Try
                        sReturntextValue = Math.Round(dCalcPercentage) & "%"
                    Catch ex As Exception
                        sReturntextValue = ""
                        bTryCatchError = True
                    End Try

                    'RETURN TRUE IF PERCENTAGE WAS SUCCESSFUL
                    If bTryCatchError = False Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Else
                'RETURN FALSE IF ERRORS OCCUR
                Return False
            End If

        Else
            'RETURN FALSE IF ALL PARAMETERS ARE NOT NUMERIC
            Return False
        End If
        ' Reached when B is zero or negative. The If above has no Else, so Nothing returns False
        ' and GetRuleResult clears ReturnTextValue.
        Return Nothing
    End Function

    Private Function bCompare_CalcDaysUntil(ByVal sParamA As String, ByVal sParamB As String, ByRef bResult As Boolean, ByRef sReturntextValue As String) As Boolean
        ' Returns the time from A to B as display text. bResult is not used.
        If sParamA Is Nothing Or sParamB Is Nothing Then Return False

        'GET DATETIME VALUES FOR BOTH DATE PARAMETERS
        Dim dCurrentDate As Date
        ' An A that cannot be parsed, including an empty string, silently falls back to the
        ' current moment. Only B must be a valid date. Both parses follow the current culture.
        Try : dCurrentDate = Date.Parse(sParamA) : Catch ex As Exception : dCurrentDate = Date.Now() : End Try
        Dim bTryCatchError As Boolean = False
        Dim dFutureDate As Date
        Try : dFutureDate = Date.Parse(sParamB) : Catch ex As Exception : bTryCatchError = True : End Try

        'SEE IF DATES WERE GENERATED WITHOUT ERRORS: PERFORM DIFFERENCE CALCULATION
        If bTryCatchError = False Then
            Dim sReturnValue As String = ""
            Dim tsDifference As TimeSpan
            'CALC THE DIFFERENCE OF DATES
            tsDifference = dFutureDate - dCurrentDate
            'SET RETURN VALUE
            If dFutureDate.TimeOfDay.Hours = 0 And (dFutureDate.TimeOfDay.Minutes = 0 And dFutureDate.TimeOfDay.Seconds = 0) Then
                ' This branch runs when B has no time of day, where hours, minutes and seconds are
                ' all zero. It shows only the largest non-zero unit: 3 days 5 hours gives "3
                ' Days", exactly 1 day gives "1 Day", 2 hours 10 minutes gives "2 Hrs", and 40
                ' seconds gives "0 Days".
                If tsDifference.TotalMinutes >= 0 Then
                    If tsDifference.Days > 0 Then
                        If tsDifference.Days > 1 Then
                            sReturnValue = String.Format("{0} Days", tsDifference.Days)
                        Else
                            sReturnValue = String.Format("{0} Day", tsDifference.Days)
                        End If
                    ElseIf tsDifference.Hours > 0 Then
                        If tsDifference.Hours > 1 Then
                            sReturnValue = String.Format("{0} Hrs", tsDifference.Hours)
                        Else
                            sReturnValue = String.Format("{0} Hr", tsDifference.Hours)
                        End If
                    ElseIf tsDifference.Minutes > 0 Then
                        If tsDifference.Minutes > 1 Then
                            sReturnValue = String.Format("{0} Mins", tsDifference.Minutes)
                        Else
                            sReturnValue = String.Format("{0} Min", tsDifference.Minutes)
                        End If
                    Else
                        sReturnValue = "0 Days"
                    End If
                Else
                    ' A B earlier than A is clamped to "0 Days" and not shown as negative.
                    sReturnValue = "0 Days"
                End If
            Else
                If tsDifference.TotalMinutes >= 0 Then
                    ' When B has a time of day, the text gives days, hours and minutes. For
                    ' example, 1 day 2 hours 30 minutes gives "1 Days : 2 Hrs : 30 Mins", with
                    ' Days always plural. The seconds argument has no placeholder, so seconds are
                    ' not shown.
                    sReturnValue = String.Format("{0} Days : {1} Hrs : {2} Mins", tsDifference.Days, tsDifference.Hours, tsDifference.Minutes, tsDifference.Seconds)
                Else
                    ' A past B in this format is clamped to all zeros.
                    sReturnValue = "0 Days : 0 Hrs : 0 Mins"
                End If
            End If

            'RETURN TRUE AS CALCULATION WAS SUCCESS
            sReturntextValue = sReturnValue
            Return True
        Else
            'RETURN FALSE AS ONE OF THE DATES FAILD PARSING FROM STRING
            sReturntextValue = ""
            Return False
        End If
    End Function

    ''' <summary>
    ''' Checks the operator against the known names and rewrites the caller's variable, here the
    ''' _Operator field, with the canonical name or "". An argument of Nothing throws on Trim.
    ''' </summary>
    Private Function CleanAndValidateOperator(ByRef sOp As String) As Boolean
        Dim sOpp As String
        sOpp = sOp.Trim.ToUpper
        ' Blank and the default "NONE" are both treated as not configured and cleared.
        If (sOpp = "") Or (sOpp = "NONE") Then
            sOp = ""
            Return False
        Else
            Select Case sOpp
                Case "LESSTHAN_EQUALTO"
                    sOp = "LESSTHAN_EQUALTO"
                    Return True
                Case "LESSTHAN"
                    sOp = "LESSTHAN"
                    Return True
                Case "GREATERTHAN"
                    sOp = "GREATERTHAN"
                    Return True
                Case "GREATERTHAN_EQUALTO"
                    sOp = "GREATERTHAN_EQUALTO"
                    Return True
                Case "EQUALTO"
                    sOp = "EQUALTO"
                    Return True
                Case "NOT_EQUALTO"
                    sOp = "NOT_EQUALTO"
                    Return True
                Case "STARTS_WITH"
                    sOp = "STARTS_WITH"
                    Return True
                Case "ENDS_WITH"
                    sOp = "ENDS_WITH"
                    Return True
                Case "NUMBER_SPAN"
                    sOp = "NUMBER_SPAN"
                    Return True
                Case "IS_AN_IMAGE_FILE"
                    sOp = "IS_AN_IMAGE_FILE"
                    Return True
                Case "SHOW_FRAME_NUMBER"
                    sOp = "SHOW_FRAME_NUMBER"
                    Return True
                Case "STOP_AT_FRAME_NUMBER"
                    sOp = "STOP_AT_FRAME_NUMBER"
                    Return True
                Case "CALC_PERCENTAGE"
                    sOp = "CALC_PERCENTAGE"
                    Return True
                Case "CALC_DAYSUNTIL"
                    sOp = "CALC_DAYSUNTIL"
                    Return True
                Case "STARTS_WITH"
                    sOp = "STARTS_WITH"
                    Return True
                ' Any unknown name is cleared to "". The field then stays empty, so every later
                ' evaluation also gives ErrorResult until Param_Operator is set again.
                Case Else
                    sOp = ""
                    Return False
            End Select
        End If
    End Function
#End Region

End Class
