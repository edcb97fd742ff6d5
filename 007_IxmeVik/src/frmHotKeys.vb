''' <summary>
''' A form that shows which media buttons in glob_ButtonPage are bound to a chosen hot key or
''' external data event, and lets the user edit or unbind one of them. Three radio buttons pick the
''' mode: the left list is filled with digits and letters, or with event names from one of frmUI's
''' two external data controls. Selecting an entry scans MediaButtons and lists the matches as
''' "Item[index] SourceFile: name". The edit button reads the index back out of that text, so the
''' two handlers depend on that format. In hot-key mode editing opens a properties dialog, while in
''' event modes it blanks the subscription after confirmation.
''' </summary>
Public Class frmHotKeys
    Private Sub lstAvailableHotKeys_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles lstAvailableHotKeys.SelectedIndexChanged
        Dim z As Integer
        Dim slctd_hotKey As String
        Dim fInf As IO.FileInfo

        ' SelectedIndex is -1 when nothing is selected, and in that case the right-hand list keeps
        ' its old contents.
        If lstAvailableHotKeys.SelectedIndex > -1 Then
            lstCurrentButtons.Items.Clear()
            ' Trimming and uppercasing here, and on each button's value below, makes the match
            ' ignore case and surrounding spaces.
            slctd_hotKey = lstAvailableHotKeys.Items(lstAvailableHotKeys.SelectedIndex).ToString.Trim.ToUpper

            ' A blank entry leaves lstCurrentButtons empty.
            If slctd_hotKey <> "" Then
                'Ok we have sumthing selected - get the keys used by glob_ButtonPage
                If rbHotKeys.Checked Then
                    'Get all associations with hotkeys
                    If glob_ButtonPage IsNot Nothing Then
                        If glob_ButtonPage.MediaButtons IsNot Nothing AndAlso glob_ButtonPage.MediaButtons.Length > 0 Then
                            For z = 0 To glob_ButtonPage.MediaButtons.Length - 1
                                If glob_ButtonPage.MediaButtons(z) IsNot Nothing Then
                                    ' Empty and "NONE" both mean the button has no key, so such
                                    ' buttons are never matched.
                                    If glob_ButtonPage.MediaButtons(z).HotKeyChar <> "" And glob_ButtonPage.MediaButtons(z).HotKeyChar <> "NONE" Then
                                        If glob_ButtonPage.MediaButtons(z).HotKeyChar.Trim.ToUpper = slctd_hotKey Then
                                            ' In hot-key mode a button is listed only if its
                                            ' source file exists on disk, or if its path ends in
                                            ' ".lnk" even when that file is absent.
                                            If IO.File.Exists(glob_ButtonPage.MediaButtons(z).SRC_Path.Trim) Or glob_ButtonPage.MediaButtons(z).SRC_Path.EndsWith(".lnk") Then
                                                fInf = New IO.FileInfo(glob_ButtonPage.MediaButtons(z).SRC_Path.Trim)
                                                If fInf IsNot Nothing Then
                                                    ' For example, button 3 with source
                                                    ' "C:\media\clip.mp4" gives "Item[3] SourceFile:
                                                    ' clip.mp4". btnEditSelected_Click recovers 3 from
                                                    ' between the brackets, so changing this text breaks
                                                    ' editing.
                                                    lstCurrentButtons.Items.Add("Item[" & z.ToString & "]" & " SourceFile: " & fInf.Name)
                                                End If
                                            End If

                                        End If
                                    End If

                                End If
                            Next
                        End If
                    End If
                ElseIf rbRTD1_Events.Checked Then
                    'Get all associations with External Data 1
                    If glob_ButtonPage IsNot Nothing Then
                        If glob_ButtonPage.MediaButtons IsNot Nothing AndAlso glob_ButtonPage.MediaButtons.Length > 0 Then
                            For Z = 0 To glob_ButtonPage.MediaButtons.Length - 1
                                If glob_ButtonPage.MediaButtons(Z) IsNot Nothing Then
                                    ' Unlike hot-key mode, the event modes list a matching button
                                    ' without checking that its source file exists.
                                    If glob_ButtonPage.MediaButtons(Z).RTD1_Subscription <> "" Then
                                        If glob_ButtonPage.MediaButtons(Z).RTD1_Subscription.Trim.ToUpper = slctd_hotKey Then
                                            ' FileInfo is used only to cut the path down to its
                                            ' file name for display.
                                            fInf = New IO.FileInfo(glob_ButtonPage.MediaButtons(Z).SRC_Path.Trim)
                                            If fInf IsNot Nothing Then
                                                lstCurrentButtons.Items.Add("Item[" & Z.ToString & "]" & " SourceFile: " & fInf.Name)
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                ElseIf rbRTD2_Events.Checked Then
                    ' Same scan as the first event mode, but it matches RTD2_Subscription.
                    If glob_ButtonPage IsNot Nothing Then
                        If glob_ButtonPage.MediaButtons IsNot Nothing AndAlso glob_ButtonPage.MediaButtons.Length > 0 Then
                            For Z = 0 To glob_ButtonPage.MediaButtons.Length - 1
                                If glob_ButtonPage.MediaButtons(Z) IsNot Nothing Then
                                    If glob_ButtonPage.MediaButtons(Z).RTD2_Subscription <> "" Then
                                        If glob_ButtonPage.MediaButtons(Z).RTD2_Subscription.Trim.ToUpper = slctd_hotKey Then
                                            fInf = New IO.FileInfo(glob_ButtonPage.MediaButtons(Z).SRC_Path.Trim)
                                            If fInf IsNot Nothing Then
                                                lstCurrentButtons.Items.Add("Item[" & Z.ToString & "]" & " SourceFile: " & fInf.Name)
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If

            End If
        End If
    End Sub

    Private Sub lstCurrentButtons_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles lstCurrentButtons.SelectedIndexChanged
        ' The edit button is offered only while a row is selected.
        If lstCurrentButtons.SelectedIndex >= 0 Then
            btnEditSelected.Visible = True
        Else
            btnEditSelected.Visible = False
        End If
    End Sub

    Private Sub btnEditSelected_Click(sender As Object, e As System.EventArgs) Handles btnEditSelected.Click
        If lstCurrentButtons.SelectedIndex >= 0 Then
            Const cBrackL As String = "["
            Const cBrackR As String = "]"
            Dim oStr As String
            Dim lngStr As String
            Dim iPos As Integer
            Dim iEndPos As Integer
            Dim iSelected_Button As Integer
            Dim rslt_ As DialogResult

            iPos = -1
            iEndPos = -1
            iSelected_Button = -1
            ' Take "Item[12] SourceFile: a.wav" as an example. IndexOf("[") is 4, so iPos is 5,
            ' the "]" searched from 5 is at 7, and Substring(5, 2) gives "12". The "Item[" prefix
            ' makes the first bracket the index, even if the file name has brackets.
            oStr = lstCurrentButtons.Items(lstCurrentButtons.SelectedIndex).ToString.Trim
            If oStr.Contains(cBrackL) And oStr.Contains(cBrackR) Then
                iPos = oStr.IndexOf(cBrackL) + 1
                If iPos >= 1 Then
                    iEndPos = oStr.IndexOf(cBrackR, iPos)
                    ' Empty brackets give iEndPos equal to iPos, and then nothing is done.
                    If iEndPos > iPos Then
                        lngStr = oStr.Substring(iPos, iEndPos - iPos)
                        ' Text that is not a number leaves iSelected_Button at -1 and nothing is
                        ' done.
                        If IsNumeric(lngStr) Then
                            iSelected_Button = CInt(lngStr)
                            ' The mode is read at click time. This matches the row's origin
                            ' because switching modes clears lstCurrentButtons.
                            If rbHotKeys.Checked Then
                                If glob_ButtonPage IsNot Nothing Then
                                    If glob_ButtonPage.MediaButtons IsNot Nothing Then
                                        If glob_ButtonPage.MediaButtons(iSelected_Button) IsNot Nothing Then
                                            ' Linked sources get a dialog that only needs the
                                            ' index. Other types get a dialog whose index and type
                                            ' are set before MatchToButton, and only then is it
                                            ' shown.
                                            If glob_ButtonPage.MediaButtons(iSelected_Button).SRC_Type = clsMediaButton.SRCTypes.Linked Then
                                                Using linkedProps As New diaLinkedProperties
                                                    linkedProps.Initialize(iSelected_Button)
                                                    linkedProps.ShowDialog(Me)
                                                    linkedProps.Dispose()
                                                End Using

                                            Else
                                                Using MBO As New diaMediaBtnOptions
                                                    MBO.iSelectedBtn = iSelected_Button
                                                    MBO.SelectedType = glob_ButtonPage.MediaButtons(iSelected_Button).SRC_Type
                                                    MBO.MatchToButton()
                                                    rslt_ = MBO.ShowDialog(Me)
                                                    MBO.Dispose()
                                                End Using
                                            End If
                                        End If
                                    End If
                                End If
                            ElseIf rbRTD1_Events.Checked Then
                                rslt_ = New DialogResult
                                ' Either OK or Yes below counts as confirmation, and any other
                                ' result leaves the subscription intact.
                                Dim _msgbox As diaMsgBox = New diaMsgBox("Clear Data Subscription?", "Confirm", True, True, False, True, False, 1)
                                rslt_ = _msgbox.ShowDialog(Me)
                                _msgbox.Dispose()
                                If rslt_ = DialogResult.OK Or rslt_ = DialogResult.Yes Then
                                    If glob_ButtonPage IsNot Nothing AndAlso glob_ButtonPage.MediaButtons IsNot Nothing AndAlso glob_ButtonPage.MediaButtons(iSelected_Button) IsNot Nothing Then
                                        ' The subscription is cleared directly on the shared
                                        ' button, but the row stays in lstCurrentButtons until the
                                        ' event is selected again.
                                        glob_ButtonPage.MediaButtons(iSelected_Button).RTD1_Subscription = ""
                                    End If
                                End If
                            ElseIf rbRTD2_Events.Checked Then
                                rslt_ = New DialogResult
                                Dim _msgbox As diaMsgBox = New diaMsgBox("Clear Data Subscription?", "Confirm", True, True, False, True, False, 1)
                                rslt_ = _msgbox.ShowDialog(Me)
                                _msgbox.Dispose()
                                If rslt_ = DialogResult.OK Or rslt_ = DialogResult.Yes Then
                                    If glob_ButtonPage IsNot Nothing AndAlso glob_ButtonPage.MediaButtons IsNot Nothing AndAlso glob_ButtonPage.MediaButtons(iSelected_Button) IsNot Nothing Then
                                        ' Same clearing as the first event mode, applied to
                                        ' RTD2_Subscription.
                                        glob_ButtonPage.MediaButtons(iSelected_Button).RTD2_Subscription = ""
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' The button is hidden after every click, whether or not anything was changed. It
        ' reappears only when the selection in lstCurrentButtons changes.
        btnEditSelected.Visible = False
    End Sub

    ''' <summary>
    ''' Edits are written straight into glob_ButtonPage, so closing here has nothing to save.
    ''' </summary>
    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closing does not undo subscriptions already cleared or changes made in the edit dialogs.
    ''' </summary>
    Private Sub Cancel_Button_Click(sender As System.Object, e As System.EventArgs) Handles Cancel_Button.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' One handler serves all three radio buttons. It fires for the one being unchecked as well as
    ''' the one being checked, and clearing both lists first keeps repeated calls from duplicating
    ''' entries.
    ''' </summary>
    Private Sub rb_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbHotKeys.CheckedChanged, rbRTD1_Events.CheckedChanged, rbRTD2_Events.CheckedChanged
        lstAvailableHotKeys.Items.Clear()
        lstCurrentButtons.Items.Clear()
        If rbHotKeys.Checked = True Then
            Populate_HotKeys()
            ' Update forces an immediate repaint after the list is refilled.
            Me.Update()
        ElseIf rbRTD1_Events.Checked Then
            Populate_RTD1_Events()
            Me.Update()
        ElseIf rbRTD2_Events.Checked Then
            Populate_RTD2_Events()
            Me.Update()
        End If
    End Sub

    Private Sub Populate_HotKeys()
        Dim intCount As Integer

        ' ASCII codes 48 to 57 are '0' to '9'. Together with 65 to 90 ('A' to 'Z') this gives 36
        ' entries, all uppercase to match the ToUpper comparison.
        For intCount = 48 To 57
            lstAvailableHotKeys.Items.Add(Chr(intCount))
        Next
        For intCount = 65 To 90
            lstAvailableHotKeys.Items.Add(Chr(intCount))
        Next
    End Sub

    Private Sub Populate_RTD1_Events()
        Dim oStr As String
        Dim lngStr As String

        ' Clearing here as well means calling this method on its own does not duplicate entries.
        lstAvailableHotKeys.Items.Clear()
        ' If the control or its event list is missing or empty, the left list stays empty and no
        ' event can be chosen.
        If frmUI.UcExternalData1 IsNot Nothing AndAlso frmUI.UcExternalData1.Available_Data_Events IsNot Nothing AndAlso frmUI.UcExternalData1.Available_Data_Events.Length > 0 Then
            oStr = ""
            lngStr = ""

            ' Names are added exactly as the control provides them, and case is ignored only
            ' later, when matching subscriptions.
            For Each oStr In frmUI.UcExternalData1.Available_Data_Events
                lngStr = oStr
                lstAvailableHotKeys.Items.Add(lngStr)

            Next
        End If
    End Sub

    Private Sub Populate_RTD2_Events()
        Dim oStr As String
        Dim lngStr As String

        lstAvailableHotKeys.Items.Clear()
        ' Same as Populate_RTD1_Events, but it reads frmUI's second external data control.
        If frmUI.UcExternalData2 IsNot Nothing AndAlso frmUI.UcExternalData2.Available_Data_Events IsNot Nothing AndAlso frmUI.UcExternalData2.Available_Data_Events.Length > 0 Then
            oStr = ""
            lngStr = ""

            For Each oStr In frmUI.UcExternalData2.Available_Data_Events
                lngStr = oStr
                lstAvailableHotKeys.Items.Add(lngStr)

            Next
        End If
    End Sub
End Class
