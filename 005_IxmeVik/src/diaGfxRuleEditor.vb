''' <summary>
''' Edits one display rule held in CurrentRules. When the dialog is shown, it fills the data-source
''' drop-downs from the external-data, stat and variable sources on frmUI, then selects the tabs,
''' items and list entries that match the rule. A rule compares a first value (ParamA) with a second
''' value (ParamB, either another data field or typed text) through an operator, and picks THEN,
''' ELSE and error actions. Only OK copies the controls back into CurrentRules through
''' SetValuesToClass, and Remove resets the rule. Stored indexes are positions in the drop-downs, so
''' the lists must be filled the same way every time a rule is loaded and saved.
''' </summary>
Public Class diaGfxRuleEditor

    'NOTE: These are available to be accessed for integration with RULES edits in the RULES editor

    Public CurrentRules As New clsGfxRules


    ''' <summary>
    ''' Runs when the dialog first appears. The four fill calls must come first because each restore
    ''' step below checks the stored index against the drop-down's Items.Count. An unfilled list
    ''' would fail that check and leave every selection blank.
    ''' </summary>
    Private Sub diaGfxRuleEditor_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ShowExternalOptions()
        showStatCrewFields()
        showWebVBLs()
        showDateTime()
        ' If CurrentRules is Nothing, the lists are filled but no control is set from a rule.
        If Me.CurrentRules IsNot Nothing Then
            'UPDATE THE DIALOG TO MATCH THE RULES THAT WERE PASSED TO IT
            'check which source type is ParamA, then open the correct tab
            Select Case Me.CurrentRules.ParamA_SRC
                ' Each ParamA case makes its drop-down visible, opens the tab at a fixed position
                ' (0 to 7) and selects the stored index. SetValuesToClass reads the tab back by
                ' its caption instead, so tab order and captions must stay in step.
                Case clsGfxRules.ParamATypes.RTD1
                    Me.cbox_Data1_A.Visible = True
                    Me.tab_DataParamA.SelectTab(0)
                    ' The index is applied only when it is in range. With ParamA_Index = 5 and
                    ' three items, the test 3 > 5 fails and the combo keeps no selection, which
                    ' SetValuesToClass later treats as keeping the old value.
                    If Me.CurrentRules.ParamA_Index >= 0 AndAlso Me.cbox_Data1_A.Items.Count > Me.CurrentRules.ParamA_Index _
                                        Then Me.cbox_Data1_A.SelectedIndex = Me.CurrentRules.ParamA_Index

                Case clsGfxRules.ParamATypes.RTD2
                    Me.cbox_Data2_A.Visible = True
                    Me.tab_DataParamA.SelectTab(1)
                    If Me.CurrentRules.ParamA_Index >= 0 AndAlso Me.cbox_Data2_A.Items.Count > Me.CurrentRules.ParamA_Index _
                                    Then Me.cbox_Data2_A.SelectedIndex = Me.CurrentRules.ParamA_Index

                Case clsGfxRules.ParamATypes.RTD3
                    Me.cbox_Data3_A.Visible = True
                    Me.tab_DataParamA.SelectTab(2)
                    If Me.CurrentRules.ParamA_Index >= 0 AndAlso Me.cbox_Data3_A.Items.Count > Me.CurrentRules.ParamA_Index _
                                        Then Me.cbox_Data3_A.SelectedIndex = Me.CurrentRules.ParamA_Index

                Case clsGfxRules.ParamATypes.RTD4
                    Me.cbox_Data4_A.Visible = True
                    Me.tab_DataParamA.SelectTab(3)
                    If Me.CurrentRules.ParamA_Index >= 0 AndAlso Me.cbox_Data4_A.Items.Count > Me.CurrentRules.ParamA_Index _
                                        Then Me.cbox_Data4_A.SelectedIndex = Me.CurrentRules.ParamA_Index

                Case clsGfxRules.ParamATypes.XML
                    ' Making the combo visible here overrides showStatCrewFields, which hides it
                    ' when that source has no fields; the list may then be empty and the index
                    ' check above skips the selection.
                    Me.cbox_SCFields_A.Visible = True
                    Me.tab_DataParamA.SelectTab(4)
                    If Me.CurrentRules.ParamA_Index >= 0 AndAlso Me.cbox_SCFields_A.Items.Count > Me.CurrentRules.ParamA_Index _
                        Then Me.cbox_SCFields_A.SelectedIndex = Me.CurrentRules.ParamA_Index

                Case clsGfxRules.ParamATypes.XML2
                    Me.cbox_SCFields2_A.Visible = True
                    Me.tab_DataParamA.SelectTab(5)
                    If Me.CurrentRules.ParamA_Index >= 0 AndAlso Me.cbox_SCFields2_A.Items.Count > Me.CurrentRules.ParamA_Index _
                        Then Me.cbox_SCFields2_A.SelectedIndex = Me.CurrentRules.ParamA_Index

                Case clsGfxRules.ParamATypes.Registry
                    Me.cbox_UsrVbls_A.Visible = True
                    Me.tab_DataParamA.SelectTab(6)
                    If Me.CurrentRules.ParamA_Index >= 0 AndAlso Me.cbox_UsrVbls_A.Items.Count > Me.CurrentRules.ParamA_Index _
                        Then Me.cbox_UsrVbls_A.SelectedIndex = Me.CurrentRules.ParamA_Index

                Case clsGfxRules.ParamATypes.DateTime
                    Me.cbox_DateTimeA.Visible = True
                    Me.tab_DataParamA.SelectTab(7)
                    If Me.CurrentRules.ParamA_Index >= 0 AndAlso Me.cbox_DateTimeA.Items.Count > Me.CurrentRules.ParamA_Index _
                        Then Me.cbox_DateTimeA.SelectedIndex = Me.CurrentRules.ParamA_Index

                ' None selects no tab, so the tab control stays on whichever tab is already
                ' active.
                Case clsGfxRules.ParamATypes.None
                    'do nothing

            End Select
            'check which source type is ParamB, then open the correct tab
            Select Case Me.CurrentRules.ParamB_SRC
                Case clsGfxRules.ParamBTypes.RTD1
                    Me.cbox_Data1_B.Visible = True
                    ' When this changes the check state, the rbtn_DynDataSrc CheckedChanged
                    ' handler runs, showing tab_DataParamB and hiding the user text box.
                    Me.rbtn_DynDataSrc.Checked = True
                    Me.tab_DataParamB.SelectTab(0)
                    If Me.CurrentRules.ParamB_Index >= 0 AndAlso Me.cbox_Data1_B.Items.Count > Me.CurrentRules.ParamB_Index _
                                        Then Me.cbox_Data1_B.SelectedIndex = Me.CurrentRules.ParamB_Index

                Case clsGfxRules.ParamBTypes.RTD2
                    Me.cbox_Data2_B.Visible = True
                    Me.rbtn_DynDataSrc.Checked = True
                    Me.tab_DataParamB.SelectTab(1)
                    If Me.CurrentRules.ParamB_Index >= 0 AndAlso Me.cbox_Data2_B.Items.Count > Me.CurrentRules.ParamB_Index _
                                    Then Me.cbox_Data2_B.SelectedIndex = Me.CurrentRules.ParamB_Index

                Case clsGfxRules.ParamBTypes.RTD3
                    Me.cbox_Data3_B.Visible = True
                    Me.rbtn_DynDataSrc.Checked = True
                    Me.tab_DataParamB.SelectTab(2)
                    If Me.CurrentRules.ParamB_Index >= 0 AndAlso Me.cbox_Data3_B.Items.Count > Me.CurrentRules.ParamB_Index _
                                        Then Me.cbox_Data3_B.SelectedIndex = Me.CurrentRules.ParamB_Index

                Case clsGfxRules.ParamBTypes.RTD4
                    Me.cbox_Data4_B.Visible = True
                    Me.rbtn_DynDataSrc.Checked = True
                    Me.tab_DataParamB.SelectTab(3)
                    If Me.CurrentRules.ParamB_Index >= 0 AndAlso Me.cbox_Data4_B.Items.Count > Me.CurrentRules.ParamB_Index _
                                        Then Me.cbox_Data4_B.SelectedIndex = Me.CurrentRules.ParamB_Index

                Case clsGfxRules.ParamBTypes.XML
                    Me.cbox_SCFields_B.Visible = True
                    Me.rbtn_DynDataSrc.Checked = True
                    Me.tab_DataParamB.SelectTab(4)
                    If Me.CurrentRules.ParamB_Index >= 0 AndAlso Me.cbox_SCFields_B.Items.Count > Me.CurrentRules.ParamB_Index _
                        Then Me.cbox_SCFields_B.SelectedIndex = Me.CurrentRules.ParamB_Index

                Case clsGfxRules.ParamBTypes.XML2
                    Me.cbox_SCFields2_B.Visible = True
                    Me.rbtn_DynDataSrc.Checked = True
                    Me.tab_DataParamB.SelectTab(5)
                    If Me.CurrentRules.ParamB_Index >= 0 AndAlso Me.cbox_SCFields2_B.Items.Count > Me.CurrentRules.ParamB_Index _
                        Then Me.cbox_SCFields2_B.SelectedIndex = Me.CurrentRules.ParamB_Index

                Case clsGfxRules.ParamBTypes.Registry
                    Me.cbox_UsrVbls_B.Visible = True
                    Me.rbtn_DynDataSrc.Checked = True
                    Me.tab_DataParamB.SelectTab(6)
                    If Me.CurrentRules.ParamB_Index >= 0 AndAlso Me.cbox_UsrVbls_B.Items.Count > Me.CurrentRules.ParamB_Index _
                        Then Me.cbox_UsrVbls_B.SelectedIndex = Me.CurrentRules.ParamB_Index

                Case clsGfxRules.ParamBTypes.DateTime
                    Me.cbox_DateTimeB.Visible = True
                    Me.rbtn_DynDataSrc.Checked = True
                    Me.tab_DataParamB.SelectTab(7)
                    If Me.CurrentRules.ParamB_Index >= 0 AndAlso Me.cbox_DateTimeB.Items.Count > Me.CurrentRules.ParamB_Index _
                        Then Me.cbox_DateTimeB.SelectedIndex = Me.CurrentRules.ParamB_Index

                Case clsGfxRules.ParamBTypes.UserDefined
                    ' The user-typed case also shows txtUserValue directly, so the text box is
                    ' visible even if no CheckedChanged event fires; the stored string is trimmed
                    ' before display.
                    Me.rbtn_User.Checked = True
                    Me.txtUserValue.Visible = True
                    Me.txtUserValue.Text = Me.CurrentRules.ParamB_UserString.Trim()

                Case clsGfxRules.ParamBTypes.None
                    'do nothing

            End Select
            'check which operator is selected
            Me.lstOperators.SelectedIndex = Me.lstOperators.FindString(Me.CurrentRules.Param_Operator.Trim().ToUpper())

            'check if the result operator is selected
            Me.lstTHEN.SelectedIndex = Me.lstTHEN.FindString(Me.CurrentRules.ThenResult.ToString().Trim().ToUpper())
            ' FindString does a case-insensitive prefix match and returns the first matching item,
            ' or -1, which clears the selection. For the operator above, the item order therefore
            ' decides whether a stored LESSTHAN selects LESSTHAN or LESSTHAN_EQUALTO, and that
            ' assignment also raises lstOperators_SelectedIndexChanged to fill the description
            ' label.
            Me.lstELSE.SelectedIndex = Me.lstELSE.FindString(Me.CurrentRules.ElseResult.ToString().Trim().ToUpper())
            ' Results are enum values, so FindString looks for their ToString names, such as HIDE
            ' or SHOW.
            Me.lstError.SelectedIndex = Me.lstError.FindString(Me.CurrentRules.ErrorResult.ToString().Trim().ToUpper())

        End If

    End Sub
    ''' <summary>
    ''' Copies the control state into CurrentRules and is called only from btnOK_Click. Most parts
    ''' write only when their control has a selection, so an unselected combo or list leaves the
    ''' rule's earlier value in place rather than clearing it.
    ''' </summary>
    Private Sub SetValuesToClass()
        Dim val As String

        '----- TAB SECTION .. GET PARAM A
        If (Me.tab_DataParamA.SelectedIndex >= 0) Then
            ' The active tab is matched by its uppercased caption, not its position. A caption not
            ' listed below falls to Case Else and resets ParamA to None with index -1.
            Select Case Me.tab_DataParamA.SelectedTab.Text.ToUpper()
                Case "RTD1"
                    ' With no item picked on the active tab, ParamA keeps the source and index it
                    ' already had.
                    If Me.cbox_Data1_A.SelectedIndex >= 0 Then
                        Me.CurrentRules.ParamA_SRC = clsGfxRules.ParamATypes.RTD1
                        Me.CurrentRules.ParamA_Index = Me.cbox_Data1_A.SelectedIndex
                    End If

                Case "RTD2"
                    If Me.cbox_Data2_A.SelectedIndex >= 0 Then
                        Me.CurrentRules.ParamA_SRC = clsGfxRules.ParamATypes.RTD2
                        Me.CurrentRules.ParamA_Index = Me.cbox_Data2_A.SelectedIndex
                    End If

                Case "RTD3"
                    If Me.cbox_Data3_A.SelectedIndex >= 0 Then
                        Me.CurrentRules.ParamA_SRC = clsGfxRules.ParamATypes.RTD3
                        Me.CurrentRules.ParamA_Index = Me.cbox_Data3_A.SelectedIndex
                    End If

                Case "RTD4"
                    If Me.cbox_Data4_A.SelectedIndex >= 0 Then
                        Me.CurrentRules.ParamA_SRC = clsGfxRules.ParamATypes.RTD4
                        Me.CurrentRules.ParamA_Index = Me.cbox_Data4_A.SelectedIndex
                    End If

                ' Caption XML STATS is saved as the XML source type; the loading code opens that
                ' type as tab 4.
                Case "XML STATS"
                    If Me.cbox_SCFields_A.SelectedIndex >= 0 Then
                        Me.CurrentRules.ParamA_SRC = clsGfxRules.ParamATypes.XML
                        Me.CurrentRules.ParamA_Index = Me.cbox_SCFields_A.SelectedIndex
                    End If

                ' OTHER SOURCES holds the variable list filled by showWebVBLs and is saved as the
                ' Registry source type.
                Case "OTHER SOURCES"
                    If Me.cbox_UsrVbls_A.SelectedIndex >= 0 Then
                        Me.CurrentRules.ParamA_SRC = clsGfxRules.ParamATypes.Registry
                        Me.CurrentRules.ParamA_Index = Me.cbox_UsrVbls_A.SelectedIndex
                    End If

                Case "XML SRC 2"
                    If Me.cbox_SCFields2_A.SelectedIndex >= 0 Then
                        Me.CurrentRules.ParamA_SRC = clsGfxRules.ParamATypes.XML2
                        Me.CurrentRules.ParamA_Index = Me.cbox_SCFields2_A.SelectedIndex
                    End If

                Case "DATETIME"
                    If Me.cbox_DateTimeA.SelectedIndex >= 0 Then
                        Me.CurrentRules.ParamA_SRC = clsGfxRules.ParamATypes.DateTime
                        Me.CurrentRules.ParamA_Index = Me.cbox_DateTimeA.SelectedIndex
                    End If

                Case Else
                    Me.CurrentRules.ParamA_SRC = clsGfxRules.ParamATypes.None
                    Me.CurrentRules.ParamA_Index = -1

            End Select
        End If

        '----- GET OPERATOR
        val = ""
        ' With no operator selected, an empty string is stored, so unlike the other fields the
        ' operator is overwritten on every save.
        If Me.lstOperators.SelectedIndex >= 0 Then val = Me.lstOperators.Items.Item(Me.lstOperators.SelectedIndex).ToString()
        Me.CurrentRules.Param_Operator = val

        '----- GET PARAM B
        'CHECK IF PARAM B IS A DATA SRC OR A USER VAL
        If Me.rbtn_DynDataSrc.Checked Then
            'THIS IS A DYNAIMC DATA SRC
            If (Me.tab_DataParamB.SelectedIndex >= 0) Then
                ' ParamB is read from the tabs only when the dynamic-source radio button is
                ' checked, using the same caption matching and keep-on-no-selection rules as
                ' ParamA.
                Select Case Me.tab_DataParamB.SelectedTab.Text.ToUpper()
                    Case "RTD1"
                        If Me.cbox_Data1_B.SelectedIndex >= 0 Then
                            Me.CurrentRules.ParamB_SRC = clsGfxRules.ParamBTypes.RTD1
                            Me.CurrentRules.ParamB_Index = Me.cbox_Data1_B.SelectedIndex
                        End If

                    Case "RTD2"
                        If Me.cbox_Data2_B.SelectedIndex >= 0 Then
                            Me.CurrentRules.ParamB_SRC = clsGfxRules.ParamBTypes.RTD2
                            Me.CurrentRules.ParamB_Index = Me.cbox_Data2_B.SelectedIndex
                        End If

                    Case "RTD3"
                        If Me.cbox_Data3_B.SelectedIndex >= 0 Then
                            Me.CurrentRules.ParamB_SRC = clsGfxRules.ParamBTypes.RTD3
                            Me.CurrentRules.ParamB_Index = Me.cbox_Data3_B.SelectedIndex
                        End If

                    Case "RTD4"
                        If Me.cbox_Data4_B.SelectedIndex >= 0 Then
                            Me.CurrentRules.ParamB_SRC = clsGfxRules.ParamBTypes.RTD4
                            Me.CurrentRules.ParamB_Index = Me.cbox_Data4_B.SelectedIndex
                        End If

                    Case "XML STATS"
                        If Me.cbox_SCFields_B.SelectedIndex >= 0 Then
                            Me.CurrentRules.ParamB_SRC = clsGfxRules.ParamBTypes.XML
                            Me.CurrentRules.ParamB_Index = Me.cbox_SCFields_B.SelectedIndex
                        End If

                    Case "OTHER SOURCES"
                        If Me.cbox_UsrVbls_B.SelectedIndex >= 0 Then
                            Me.CurrentRules.ParamB_SRC = clsGfxRules.ParamBTypes.Registry
                            Me.CurrentRules.ParamB_Index = Me.cbox_UsrVbls_B.SelectedIndex
                        End If

                    Case "XML SRC 2"
                        If Me.cbox_SCFields2_B.SelectedIndex >= 0 Then
                            Me.CurrentRules.ParamB_SRC = clsGfxRules.ParamBTypes.XML2
                            Me.CurrentRules.ParamB_Index = Me.cbox_SCFields2_B.SelectedIndex
                        End If

                    Case "DATETIME"
                        If Me.cbox_DateTimeB.SelectedIndex >= 0 Then
                            Me.CurrentRules.ParamB_SRC = clsGfxRules.ParamBTypes.DateTime
                            Me.CurrentRules.ParamB_Index = Me.cbox_DateTimeB.SelectedIndex
                        End If

                    Case Else
                        Me.CurrentRules.ParamB_SRC = clsGfxRules.ParamBTypes.None
                        Me.CurrentRules.ParamB_Index = -1

                End Select
            End If

        ElseIf Me.rbtn_User.Checked Then
            'THIS IS NOT DYNAMIC
            Me.CurrentRules.ParamB_SRC = clsGfxRules.ParamBTypes.UserDefined
            ' The user-text branch sets the source to UserDefined and leaves ParamB_Index
            ' unchanged. If neither radio button is checked, ParamB is not touched at all.
            Me.CurrentRules.ParamB_UserString = Me.txtUserValue.Text.Trim()

        End If

        '----- GET RESULTS
        If Me.lstTHEN.SelectedIndex >= 0 Then
            ' Result text is trimmed and uppercased before matching, so " hide " maps to HIDE and
            ' any other entry maps to NONE. An unselected list leaves ThenResult unchanged.
            Select Case Me.lstTHEN.Items.Item(Me.lstTHEN.SelectedIndex).ToString().Trim().ToUpper()
                Case "HIDE"
                    Me.CurrentRules.ThenResult = clsGfxRules.ResultActions.HIDE

                Case "SHOW"
                    Me.CurrentRules.ThenResult = clsGfxRules.ResultActions.SHOW

                Case Else
                    Me.CurrentRules.ThenResult = clsGfxRules.ResultActions.NONE

            End Select
        End If

        ' ELSE uses the same text-to-action mapping as THEN.
        If Me.lstELSE.SelectedIndex >= 0 Then
            Select Case Me.lstELSE.Items.Item(Me.lstELSE.SelectedIndex).ToString().Trim().ToUpper()
                Case "HIDE"
                    Me.CurrentRules.ElseResult = clsGfxRules.ResultActions.HIDE

                Case "SHOW"
                    Me.CurrentRules.ElseResult = clsGfxRules.ResultActions.SHOW

                Case Else
                    Me.CurrentRules.ElseResult = clsGfxRules.ResultActions.NONE

            End Select
        End If

        ' The error result uses the same mapping, and it also stays unchanged when nothing is
        ' selected.
        If Me.lstError.SelectedIndex >= 0 Then
            Select Case Me.lstError.Items.Item(Me.lstError.SelectedIndex).ToString().Trim().ToUpper()
                Case "HIDE"
                    Me.CurrentRules.ErrorResult = clsGfxRules.ResultActions.HIDE

                Case "SHOW"
                    Me.CurrentRules.ErrorResult = clsGfxRules.ResultActions.SHOW

                Case Else
                    Me.CurrentRules.ErrorResult = clsGfxRules.ResultActions.NONE

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Saves the controls into CurrentRules before setting DialogResult, so a caller that receives
    ''' OK can read the edited rule from this form.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.SetValuesToClass()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cancel closes without calling SetValuesToClass, so CurrentRules keeps the values it had when
    ''' the dialog opened.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Handles the four external sources as A and B control pairs: visibility is set first, then
    ''' each source's field names are appended to both of its drop-downs, so index n means the same
    ''' field on either side.
    ''' </summary>
    Private Sub ShowExternalOptions()
        SetRTDVisibility(frmUI.UcExternalData1, Me.tab_RTD1_A, Me.tab_RTD1_B, Me.cbox_Data1_A, Me.cbox_Data1_B)
        SetRTDVisibility(frmUI.UcExternalData2, Me.tab_RTD2_A, Me.tab_RTD2_B, Me.cbox_Data2_A, Me.cbox_Data2_B)
        SetRTDVisibility(frmUI.UcExternalData3, Me.tab_RTD3_A, Me.tab_RTD3_B, Me.cbox_Data3_A, Me.cbox_Data3_B)
        SetRTDVisibility(frmUI.UcExternalData4, Me.tab_RTD4_A, Me.tab_RTD4_B, Me.cbox_Data4_A, Me.cbox_Data4_B)


        PopulateComboBoxes(frmUI.UcExternalData1, Me.cbox_Data1_A, Me.cbox_Data1_B)
        PopulateComboBoxes(frmUI.UcExternalData2, Me.cbox_Data2_A, Me.cbox_Data2_B)
        PopulateComboBoxes(frmUI.UcExternalData3, Me.cbox_Data3_A, Me.cbox_Data3_B)
        PopulateComboBoxes(frmUI.UcExternalData4, Me.cbox_Data4_A, Me.cbox_Data4_B)
    End Sub
    ''' <summary>
    ''' externalData is typed Object, so _ConMeth.Method is resolved by late binding at run time.
    ''' Non-combo controls in the list, such as the tab pages, are always made visible; only
    ''' ComboBoxes are hidden when the connection method is NotSelected.
    ''' </summary>
    Private Sub SetRTDVisibility(externalData As Object, ParamArray controls() As Control)
        Dim shouldShow As Boolean = (externalData._ConMeth.Method <> ucExternalData.ConnectionMethod.ConMethods.NotSelected)
        For Each item As Control In controls
            If TypeOf item Is ComboBox Then
                item.Visible = shouldShow
            Else
                item.Visible = True
            End If
        Next
    End Sub
    Private Sub PopulateComboBoxes(externalData As Object, ParamArray comboBoxes() As ComboBox)

        ' Supported_Data_Fields is late-bound and passed through TryCast, so any value that is not
        ' a String array becomes Nothing and no items are added.
        Dim tmpList() As String = TryCast(externalData.Supported_Data_Fields, String())

        If tmpList IsNot Nothing AndAlso tmpList.Length > 0 Then
            For Each item As String In tmpList
                ' Null entries are skipped, so combo positions count only non-null fields. With
                ' fields {"A", Nothing, "C"}, "C" sits at index 1, and that is the index a rule
                ' stores.
                If item IsNot Nothing Then
                    For Each targetBox As ComboBox In comboBoxes
                        ' Items are appended; this method does not clear the combos first.
                        targetBox.Items.Add(item)
                    Next
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Fills the stat-field lists, one A/B pair per stat source, and hides a pair whose source has
    ''' no field descriptions.
    ''' </summary>
    Private Sub showStatCrewFields()
        Dim fieldDesc As String
        If frmUI.UcStatCrew1.StatCrew_Data_Field_Desc.Count > 0 Then
            Me.cbox_SCFields_A.Visible = True
            Me.cbox_SCFields_B.Visible = True

            ' Each non-null description goes into both the A and B lists, keeping their indexes
            ' aligned.
            For Each fieldDesc In frmUI.UcStatCrew1.StatCrew_Data_Field_Desc
                If fieldDesc IsNot Nothing Then
                    Me.cbox_SCFields_A.Items.Add(fieldDesc)
                    Me.cbox_SCFields_B.Items.Add(fieldDesc)
                End If
            Next fieldDesc
            fieldDesc = Nothing
        Else
            Me.cbox_SCFields_A.Visible = False
            Me.cbox_SCFields_B.Visible = False
        End If

        Dim fieldDesc2 As String
        ' The second stat source follows the same rules and fills the pair used by the XML SRC 2
        ' tab.
        If frmUI.UcStatCrew2.StatCrew_Data_Field_Desc.Count > 0 Then
            Me.cbox_SCFields2_A.Visible = True
            Me.cbox_SCFields2_B.Visible = True

            For Each fieldDesc2 In frmUI.UcStatCrew2.StatCrew_Data_Field_Desc
                If fieldDesc2 IsNot Nothing Then
                    Me.cbox_SCFields2_A.Items.Add(fieldDesc2)
                    Me.cbox_SCFields2_B.Items.Add(fieldDesc2)
                End If
            Next fieldDesc2
            fieldDesc2 = Nothing
        Else
            Me.cbox_SCFields2_A.Visible = False
            Me.cbox_SCFields2_B.Visible = False
        End If

    End Sub
    ''' <summary>
    ''' Lists the descriptions of variable slots 0 through 63 in both UsrVbls combos. Slots with no
    ''' object or no description are skipped, so a combo index counts only described slots.
    ''' </summary>
    Private Sub showWebVBLs()
        Dim tmpVbl As New clsWebVBLs.classVBL

        Me.cbox_UsrVbls_A.Visible = True
        Me.cbox_UsrVbls_B.Visible = True

        For i As Integer = 0 To 63 Step 1
            ' GetVBL is called on the object returned by the previous iteration, starting from a
            ' fresh classVBL, and its result replaces tmpVbl.
            tmpVbl = tmpVbl.GetVBL(i)
            If tmpVbl IsNot Nothing AndAlso tmpVbl.VBLDesc IsNot Nothing Then
                Me.cbox_UsrVbls_A.Items.Add(tmpVbl.VBLDesc)
                Me.cbox_UsrVbls_B.Items.Add(tmpVbl.VBLDesc)
            End If
        Next i
        tmpVbl = Nothing
    End Sub
    ''' <summary>
    ''' Unlike the other fill methods, this one clears both date-time lists first. It then adds each
    ''' non-null format from a new clsGFXElement, trimmed and uppercased, so a stored index is a
    ''' position in that filtered list.
    ''' </summary>
    Private Sub showDateTime()
        Dim tmpElement As clsGFXElement

        Me.cbox_DateTimeA.Visible = True
        Me.cbox_DateTimeB.Visible = True

        Me.cbox_DateTimeA.Items.Clear()
        Me.cbox_DateTimeB.Items.Clear()


        Me.cbox_DateTimeA.Visible = True
        Me.cbox_DateTimeB.Visible = True

        tmpElement = New clsGFXElement

        ' Because each format is uppercased here, format strings that differ only in letter case
        ' appear as identical entries.
        For Each tmpDateFormat As String In tmpElement.SystemDateTimeFormats
            If tmpDateFormat IsNot Nothing Then
                Me.cbox_DateTimeA.Items.Add(tmpDateFormat.Trim().ToUpper())
                Me.cbox_DateTimeB.Items.Add(tmpDateFormat.Trim().ToUpper())
            End If
        Next
    End Sub


    ''' <summary>
    ''' Keeps only one ParamB editor on screen: the data-source tabs when dynamic source is checked,
    ''' otherwise the free-text box. It also runs when the Shown handler changes the check state.
    ''' </summary>
    Private Sub rbtn_DynDataSrc_CheckedChanged(sender As Object, e As EventArgs) Handles rbtn_DynDataSrc.CheckedChanged
        If Me.rbtn_DynDataSrc.Checked Then
            Me.tab_DataParamB.Visible = True
            Me.txtUserValue.Visible = False
        Else
            Me.tab_DataParamB.Visible = False
            Me.txtUserValue.Visible = True
        End If
    End Sub

    Private Sub btnRemoveRule_Click(sender As Object, e As EventArgs) Handles btnRemoveRule.Click
        ' The confirmation dialog is disposed right after ShowDialog returns, once its result has
        ' been captured in diagResult.
        Dim confirmDiag As diaMsgBox = New diaMsgBox("Are you Sure?", "Confirm Rule Removal", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
        Dim diagResult As DialogResult = confirmDiag.ShowDialog(Me)
        If confirmDiag IsNot Nothing Then confirmDiag.Dispose()

        ' Either OK or Yes counts as confirmation; any other result leaves the rule and this
        ' dialog open and unchanged.
        If (diagResult = Windows.Forms.DialogResult.OK) Or (diagResult = Windows.Forms.DialogResult.Yes) Then
            'USER CONFIRMED .. CLEAR ALL PROPS AND CLOSE
            Dim tmpRules As clsGfxRules = Me.CurrentRules

            ' Every rule field is reset to its empty state. The operator becomes the text NONE,
            ' whereas SetValuesToClass stores an empty string when no operator is picked.
            tmpRules.ElseResult = clsGfxRules.ResultActions.NONE
            tmpRules.ErrorResult = clsGfxRules.ResultActions.NONE
            tmpRules.Param_Operator = "NONE"
            tmpRules.ParamA_Index = -1
            tmpRules.ParamA_SRC = clsGfxRules.ParamATypes.None
            tmpRules.ParamB_Index = -1
            tmpRules.ParamB_SRC = clsGfxRules.ParamBTypes.None
            tmpRules.ParamB_UserString = ""
            tmpRules.ThenResult = clsGfxRules.ResultActions.NONE


            ' Closing with OK rather than Cancel means a caller checking for OK takes the cleared
            ' values as the result, even though SetValuesToClass does not run.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Shows a one-line description of the chosen operator, and also runs when the Shown handler
    ''' selects the stored operator. No selection, or an operator name not listed below, leaves the
    ''' label text unchanged.
    ''' </summary>
    Private Sub lstOperators_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstOperators.SelectedIndexChanged
        If Me.lstOperators.SelectedItem IsNot Nothing Then
            Select Case Me.lstOperators.SelectedItem.ToString.ToUpper
                Case "LESSTHAN"
                    Me.lblOperatorDesc.Text = "Is the first value less than the second? (Requires two numbers)"

                Case "LESSTHAN_EQUALTO"
                    Me.lblOperatorDesc.Text = "Is the first value less than or equal to the second? (Requires two numbers)"

                Case "GREATERTHAN"
                    Me.lblOperatorDesc.Text = "Is the first value greater then the second? (Requires two numbers)"

                Case "GREATERTHAN_EQUALTO"
                    Me.lblOperatorDesc.Text = "Is the first value greater or equal to the second? (Requires two numbers)"

                Case "EQUALTO"
                    Me.lblOperatorDesc.Text = "Is the first value equal to the second? (Requires two numbers or strings)"

                Case "NOT_EQUALTO"
                    Me.lblOperatorDesc.Text = "Is the first value not equal to the second? (Requires two numbers or strings)"

                Case "STARTS_WITH"
                    Me.lblOperatorDesc.Text = "Does the first value start with the second? (Requires two strings)"

                Case "ENDS_WITH"
                    Me.lblOperatorDesc.Text = "Does the first value end with the second? (Requires two strings)"

                Case "NUMBER_SPAN"
                    Me.lblOperatorDesc.Text = "Is the first value between the expression in the second? (Second must be '10>20' to define range)"

                Case "IS_AN_IMAGE_FILE"
                    Me.lblOperatorDesc.Text = "Used on images. Is the first value an image file in our libray? (Second value is ignored)"

                Case "SHOW_FRAME_NUMBER"
                    Me.lblOperatorDesc.Text = "Used on .APNG files. Play the frame number defined by the first value. Second value must be >= 0. The second value will be added to the first. (Second value is ignored)"

                Case "STOP_AT_FRAME_NUMBER"
                    Me.lblOperatorDesc.Text = "Used on .APNG files. Stop playback at the frame number defined by the first value."

                Case "CALC_PERCENTAGE"
                    Me.lblOperatorDesc.Text = "Used on text object. First value / Second Value, then multiplied by 100. (Requires two numbers)"

                Case "CALC_SUM"
                    Me.lblOperatorDesc.Text = "Used on text object. First value plus Second Value. (Requires two numbers)"

                Case "CALC_DIFFERENCE"
                    Me.lblOperatorDesc.Text = "Used on text object. First value minus Second Value. (Requires two numbers)"

                Case "CALC_DAYSUNTIL"
                    Me.lblOperatorDesc.Text = "Used on text object. Find time difference between second value (future) minus first value. (Requires two date formatted strings. If first value is not date format, Now is used)"

                Case "CALC_SUBSTRING"
                    Me.lblOperatorDesc.Text = "Used on text object. Return the first X# characters from the first value, X# defined by second value.(Requires string and number)"

            End Select

        End If
    End Sub

End Class
