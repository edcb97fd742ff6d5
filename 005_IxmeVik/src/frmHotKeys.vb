''' <summary>
''' Lets the user see which media buttons on the shared glob_ButtonPage use a given hot key, RTD 1
''' to 4 data event or schedule, and then edit or clear that link. The radio buttons pick the mode,
''' and rb_CheckedChanged fills the left list with the keys or event names for that mode. Choosing
''' an entry runs one of the LoadButtons_ routines, which scans glob_ButtonPage.MediaButtons and
''' lists each match on the right as "Item[n] SourceFile: name". btnEditSelected reads n back out of
''' that text to open the matching dialog or clear the subscription. Scheduled mode skips the left
''' list and fills the right list straight away.
''' </summary>
Public Class frmHotKeys

    Private Sub lstAvailableHotKeys_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstAvailableHotKeys.SelectedIndexChanged
        ' Clearing the list in rb_CheckedChanged can leave no selection, so -1 is ignored rather
        ' than read as an item.
        If lstAvailableHotKeys.SelectedIndex > -1 Then
            lstCurrentButtons.Items.Clear()
            ' The key is trimmed and uppercased because every LoadButtons_ routine trims and
            ' uppercases the stored value before comparing, so " a " in either place matches "A".
            Dim sSelected_Key = lstAvailableHotKeys.Items(lstAvailableHotKeys.SelectedIndex).ToString.Trim.ToUpper
            ' The right list has already been cleared, so a blank entry leaves it empty.
            If sSelected_Key = "" Then
                Exit Sub
            End If
            If rbHotKeys.Checked Then
                LoadButtons_HotKeys(sSelected_Key)
            ElseIf rbRTD1_Events.Checked Then
                LoadButtons_RTD1Events(sSelected_Key)
            ElseIf rbRTD2_Events.Checked Then
                LoadButtons_RTD2Events(sSelected_Key)
            ElseIf rbRTD3_Events.Checked Or rbRTD4_Events.Checked Then
                LoadButtons_RTD34Events(sSelected_Key, rbRTD3_Events.Checked)
            ElseIf rbScheduled.Checked Then


            End If
        End If
    End Sub


    ''' <summary>
    ''' Lists every button whose ButtonSchedule exists and has IsScheduled set, whatever its key or
    ''' subscriptions.
    ''' </summary>
    Private Sub LoadButtons_Scheduled()
        'search buttons that are scheduled
        Dim iCounter As Integer
        Dim ButtonFile As System.IO.FileInfo
        If glob_ButtonPage Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons.Length <= 0 Then Exit Sub
        ' iCounter is the button's position in MediaButtons, and it is written into the "Item[n]"
        ' text so btnEditSelected can find the button again; changing the text format means
        ' changing that parser too.
        For iCounter = 0 To glob_ButtonPage.MediaButtons.Length - 1
            If glob_ButtonPage.MediaButtons(iCounter) Is Nothing = False Then
                If glob_ButtonPage.MediaButtons(iCounter).ButtonSchedule Is Nothing = False Then
                    If glob_ButtonPage.MediaButtons(iCounter).ButtonSchedule.IsScheduled = True Then
                        ButtonFile = New IO.FileInfo(glob_ButtonPage.MediaButtons(iCounter).SRC_Path.Trim)
                        If ButtonFile Is Nothing = False Then
                            ' FileInfo.Name drops the folder, so two buttons using files of the
                            ' same name in different folders differ here only by their index.
                            lstCurrentButtons.Items.Add("Item[" & iCounter.ToString & "] SourceFile: " & ButtonFile.Name)
                        End If
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Lists buttons whose RTD 3 subscription (bRTD3) or RTD 4 subscription matches the selected
    ''' event name.
    ''' </summary>
    Private Sub LoadButtons_RTD34Events(s As String, bRTD3 As Boolean)
        'search buttons subscribed to the specified data event
        Dim iCounter As Integer
        Dim ButtonFile As System.IO.FileInfo
        If glob_ButtonPage Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons.Length <= 0 Then Exit Sub
        For iCounter = 0 To glob_ButtonPage.MediaButtons.Length - 1
            If glob_ButtonPage.MediaButtons(iCounter) Is Nothing = False Then
                ' bRTD3 True reads RTD3_Subscription and False reads RTD4_Subscription; the match
                ' below is the same for both.
                Dim sSubscription As String = If(bRTD3, glob_ButtonPage.MediaButtons(iCounter).RTD3_Subscription, glob_ButtonPage.MediaButtons(iCounter).RTD4_Subscription)
                ' In Visual Basic a Nothing string compares equal to "", so buttons with no
                ' subscription at all are skipped before Trim is called.
                If sSubscription <> "" Then
                    If sSubscription.Trim.ToUpper = s Then
                        ButtonFile = New IO.FileInfo(glob_ButtonPage.MediaButtons(iCounter).SRC_Path.Trim)
                        If ButtonFile Is Nothing = False Then
                            lstCurrentButtons.Items.Add("Item[" & iCounter.ToString & "] SourceFile: " & ButtonFile.Name)
                        End If
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Same search as the RTD 3/4 routine, against RTD2_Subscription only.
    ''' </summary>
    Private Sub LoadButtons_RTD2Events(s As String)
        'search buttons subscribed to the specified data event
        Dim iCounter As Integer
        Dim ButtonFile As System.IO.FileInfo
        If glob_ButtonPage Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons.Length <= 0 Then Exit Sub
        For iCounter = 0 To glob_ButtonPage.MediaButtons.Length - 1
            If glob_ButtonPage.MediaButtons(iCounter) Is Nothing = False Then
                If glob_ButtonPage.MediaButtons(iCounter).RTD2_Subscription <> "" Then
                    If glob_ButtonPage.MediaButtons(iCounter).RTD2_Subscription.Trim.ToUpper = s Then
                        ButtonFile = New IO.FileInfo(glob_ButtonPage.MediaButtons(iCounter).SRC_Path.Trim)
                        If ButtonFile Is Nothing = False Then
                            lstCurrentButtons.Items.Add("Item[" & iCounter.ToString & "] SourceFile: " & ButtonFile.Name)
                        End If
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Same search as the RTD 3/4 routine, against RTD1_Subscription only.
    ''' </summary>
    Private Sub LoadButtons_RTD1Events(s As String)
        'search buttons subscribed to the specified data event
        Dim iCounter As Integer
        Dim ButtonFile As System.IO.FileInfo
        If glob_ButtonPage Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons.Length <= 0 Then Exit Sub
        For iCounter = 0 To glob_ButtonPage.MediaButtons.Length - 1
            If glob_ButtonPage.MediaButtons(iCounter) Is Nothing = False Then
                If glob_ButtonPage.MediaButtons(iCounter).RTD1_Subscription <> "" Then
                    If glob_ButtonPage.MediaButtons(iCounter).RTD1_Subscription.Trim.ToUpper = s Then
                        ButtonFile = New IO.FileInfo(glob_ButtonPage.MediaButtons(iCounter).SRC_Path.Trim)
                        If ButtonFile Is Nothing = False Then
                            lstCurrentButtons.Items.Add("Item[" & iCounter.ToString & "] SourceFile: " & ButtonFile.Name)
                        End If
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Lists buttons whose HotKeyChar matches the selected character.
    ''' </summary>
    Private Sub LoadButtons_HotKeys(s As String)
        'search buttons for Linked Media with specified hotkey
        Dim iCounter As Integer
        Dim ButtonFile As System.IO.FileInfo
        If glob_ButtonPage Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons.Length <= 0 Then Exit Sub
        For iCounter = 0 To glob_ButtonPage.MediaButtons.Length - 1
            If glob_ButtonPage.MediaButtons(iCounter) Is Nothing = False Then
                ' "NONE" is checked against the raw value with a case-sensitive comparison, before
                ' any trimming or uppercasing.
                If glob_ButtonPage.MediaButtons(iCounter).HotKeyChar <> "" And glob_ButtonPage.MediaButtons(iCounter).HotKeyChar <> "NONE" Then
                    If glob_ButtonPage.MediaButtons(iCounter).HotKeyChar.Trim.ToUpper = s Then
                        ' Unlike the event searches, a hot key match is only listed when its
                        ' source file exists or its untrimmed path ends in ".lnk", which is
                        ' matched case-sensitively.
                        If glob_FileExists(glob_ButtonPage.MediaButtons(iCounter).SRC_Path.Trim) Or glob_ButtonPage.MediaButtons(iCounter).SRC_Path.EndsWith(".lnk") Then
                            ButtonFile = New IO.FileInfo(glob_ButtonPage.MediaButtons(iCounter).SRC_Path.Trim)
                            If ButtonFile Is Nothing = False Then
                                lstCurrentButtons.Items.Add("Item[" & iCounter.ToString & "] SourceFile: " & ButtonFile.Name)
                            End If
                        End If
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' The edit button is shown only while a row in the result list is selected.
    ''' </summary>
    Private Sub lstCurrentButtons_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstCurrentButtons.SelectedIndexChanged
        If lstCurrentButtons.SelectedIndex >= 0 Then
            btnEditSelected.Visible = True
        Else
            btnEditSelected.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Gets the button index from the selected row's text, then acts by mode: hot keys open a
    ''' properties dialog, RTD modes offer to clear the subscription, and scheduled mode edits the
    ''' schedule.
    ''' </summary>
    Private Sub btnEditSelected_Click(sender As Object, e As EventArgs) Handles btnEditSelected.Click
        Dim iIndex As Integer = -1
        Dim iIndexEnd As Integer = -1
        Dim iSelected_Button As Integer = -1
        If lstCurrentButtons.SelectedIndex >= 0 Then
            Dim sItem As String = lstCurrentButtons.Items(lstCurrentButtons.SelectedIndex).ToString.Trim
            'get the index of the selected button
            'this will be between brackets like this : [12]
            If sItem.Contains("[") And sItem.Contains("]") Then
                ' The +1 moves past the bracket. For "Item[12] SourceFile: a.mp4", "[" is at 4, so
                ' iIndex is 5.
                iIndex = sItem.IndexOf("[") + 1
            End If
            If iIndex >= 1 Then
                ' The search for "]" starts after "[". In the example it finds 7, so the Substring
                ' below takes 2 characters from 5, which gives "12".
                iIndexEnd = sItem.IndexOf("]", iIndex)
                If iIndexEnd > iIndex Then
                    Dim s As String = String.Empty
                    Try
                        s = sItem.Substring(iIndex, iIndexEnd - iIndex)
                    Catch ex As Exception
                        s = String.Empty
                    End Try
                    ' IsNumeric guards the parse, and iSelected_Button stays 0 if TryParse still
                    ' fails.
                    If IsNumeric(s) Then
                        iSelected_Button = 0
                        Integer.TryParse(s, iSelected_Button)
                        ' The page may have changed since the list was built, so an index that is
                        ' now out of range or points to an empty slot ends the click quietly.
                        If glob_ButtonPage Is Nothing OrElse glob_ButtonPage.MediaButtons Is Nothing OrElse glob_ButtonPage.MediaButtons.Length <= iSelected_Button OrElse glob_ButtonPage.MediaButtons(iSelected_Button) Is Nothing Then Exit Sub
                        If rbHotKeys.Checked Then
                            ' Linked buttons get their own properties dialog. Every other source
                            ' type goes to the general options dialog.
                            If glob_ButtonPage.MediaButtons(iSelected_Button).SRC_Type = clsMediaButton.SRCTypes.Linked Then
                                Using dia As New diaLinkedProperties
                                    dia.Initialize(iSelected_Button)
                                    dia.ShowDialog(Me)
                                    dia.Dispose()

                                End Using
                            Else
                                'display the button options form
                                Using dia As New diaMediaBtnOptions
                                    dia.iSelectedBtn = iSelected_Button
                                    ' Both the button index and the mapped media type are set
                                    ' before MatchToButton runs and before the dialog is shown.
                                    dia.SelectedType = glob_ControlMediaType(glob_ButtonPage.MediaButtons(iSelected_Button).SRC_Type)
                                    dia.MatchToButton()
                                    dia.ShowDialog(Me)
                                    dia.Dispose()
                                End Using
                            End If
                        ElseIf rbRTD1_Events.Checked Then
                            ' Either OK or Yes from the confirmation counts as consent to clear
                            ' the subscription.
                            Dim dia As New diaMsgBox("Clear Data Subscription?", "Confirm", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                            Dim result As DialogResult = dia.ShowDialog(Me)
                            dia.Dispose()
                            If result = Windows.Forms.DialogResult.OK Or result = Windows.Forms.DialogResult.Yes Then
                                glob_ButtonPage.MediaButtons(iSelected_Button).RTD1_Subscription = ""
                            End If
                        ElseIf rbRTD2_Events.Checked Then
                            Dim dia As New diaMsgBox("Clear Data Subscription?", "Confirm", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                            Dim result As DialogResult = dia.ShowDialog(Me)
                            dia.Dispose()
                            If result = Windows.Forms.DialogResult.OK Or result = Windows.Forms.DialogResult.Yes Then
                                glob_ButtonPage.MediaButtons(iSelected_Button).RTD2_Subscription = ""
                            End If
                        ElseIf rbRTD3_Events.Checked Or rbRTD4_Events.Checked Then
                            Dim dia As New diaMsgBox("Clear Data Subscription?", "Confirm", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                            Dim result As DialogResult = dia.ShowDialog(Me)
                            dia.Dispose()
                            If result = Windows.Forms.DialogResult.OK Or result = Windows.Forms.DialogResult.Yes Then
                                ' The radio button still checked decides whether RTD3 or RTD4 is
                                ' cleared.
                                If rbRTD3_Events.Checked Then glob_ButtonPage.MediaButtons(iSelected_Button).RTD3_Subscription = "" Else glob_ButtonPage.MediaButtons(iSelected_Button).RTD4_Subscription = ""
                            End If
                        ElseIf rbScheduled.Checked Then
                            ' A button with no schedule object gets no dialog, because the results
                            ' are copied straight into that object.
                            If glob_ButtonPage.MediaButtons(iSelected_Button).ButtonSchedule Is Nothing Then Exit Sub
                            Using dia As New diaMediaButtonSchedule(iSelected_Button, glob_ButtonPage.MediaButtons(iSelected_Button).ButtonSchedule)
                                Dim result As DialogResult = dia.ShowDialog(Me)
                                If result = Windows.Forms.DialogResult.OK Or result = Windows.Forms.DialogResult.Yes Then
                                    'save the info to the button
                                    With glob_ButtonPage.MediaButtons(iSelected_Button).ButtonSchedule
                                        ' The schedule values are copied only on OK or Yes, and
                                        ' DayOfLastExecution is reset to 0 with them. Any other
                                        ' result leaves the button's schedule as it was.
                                        .IsScheduled = dia.Selected_IsScheduled
                                        .StartDate = dia.Selected_StartDate
                                        .EndDate = dia.Selected_EndDate
                                        .ExecueTime = dia.Selected_ExeTime
                                        .RecurPattern = dia.Selected_RecurCode
                                        .DayOfLastExecution = 0
                                    End With
                                    ' Only this branch calls frmUI.SaveButtonPage after its
                                    ' change.
                                    frmUI.SaveButtonPage(False, True)
                                End If
                                dia.Close()
                                dia.Dispose()

                            End Using
                        End If
                    End If
                End If
            End If
        End If
        ' The edit button is hidden after every click, so the next edit needs a row selection,
        ' which shows it again through lstCurrentButtons_SelectedIndexChanged.
        btnEditSelected.Visible = False
    End Sub

    ''' <summary>
    ''' OK and Cancel both just close the form, and the edits above have already been made on
    ''' glob_ButtonPage.
    ''' </summary>
    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' CheckedChanged fires for the radio that loses its check and for the one that gains it, so a
    ''' switch runs this twice; clearing both lists first lets the last run rebuild them from
    ''' scratch. Me.Update repaints the form at once.
    ''' </summary>
    Private Sub rb_CheckedChanged(sender As Object, e As EventArgs) Handles rbHotKeys.CheckedChanged, rbRTD1_Events.CheckedChanged, rbRTD2_Events.CheckedChanged, rbRTD3_Events.CheckedChanged, rbRTD4_Events.CheckedChanged, rbScheduled.CheckedChanged
        lstAvailableHotKeys.Items.Clear()
        lstCurrentButtons.Items.Clear()
        If rbHotKeys.Checked Then
            Populate_HotKeys()
            Me.Update()
        ElseIf rbRTD1_Events.Checked Then
            Populate_RTD1_Events()
            Me.Update()
        ElseIf rbRTD2_Events.Checked Then
            Populate_RTD2_Events()
            Me.Update()
        ElseIf rbRTD3_Events.Checked Then
            Populate_RTD3_Events()
            Me.Update()
        ElseIf rbRTD4_Events.Checked Then
            Populate_RTD4_Events()
            Me.Update()
        ElseIf rbScheduled.Checked Then
            Populate_ScheduledButtons()
            Me.Update()
        End If
    End Sub
    ''' <summary>
    ''' Fills the list with ASCII 48 to 57, "0" to "9", then 65 to 90, "A" to "Z". These are
    ''' uppercase already, so they match the uppercased HotKeyChar compare.
    ''' </summary>
    Private Sub Populate_HotKeys()
        Dim Counter As Integer
        'add numbers
        For Counter = 48 To 57
            Try
                lstAvailableHotKeys.Items.Add(Chr(Counter))
            Catch ex As Exception
            End Try
        Next
        'add letters
        For Counter = 65 To 90
            Try
                lstAvailableHotKeys.Items.Add(Chr(Counter))
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' The list is cleared again here so this routine gives the same result when called on its own.
    ''' The event names come from frmUI.UcExternalData1, and nothing is added if that control or its
    ''' array is missing or empty.
    ''' </summary>
    Private Sub Populate_RTD1_Events()
        lstAvailableHotKeys.Items.Clear()
        If frmUI.UcExternalData1 Is Nothing = False AndAlso frmUI.UcExternalData1.Available_Data_Events Is Nothing = False AndAlso frmUI.UcExternalData1.Available_Data_Events.Length > 0 Then
            Dim s As String = ""
            ' The loop uses s, declared above, as its variable. Each name is added as it stands,
            ' and any failed Add is skipped.
            For Each s In frmUI.UcExternalData1.Available_Data_Events
                Try
                    lstAvailableHotKeys.Items.Add(s)
                Catch ex As Exception
                End Try
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same as the RTD 1 loader, reading frmUI.UcExternalData2.
    ''' </summary>
    Private Sub Populate_RTD2_Events()
        lstAvailableHotKeys.Items.Clear()
        If frmUI.UcExternalData2 Is Nothing = False AndAlso frmUI.UcExternalData2.Available_Data_Events Is Nothing = False AndAlso frmUI.UcExternalData2.Available_Data_Events.Length > 0 Then
            Dim s As String = ""
            For Each s In frmUI.UcExternalData2.Available_Data_Events
                Try
                    lstAvailableHotKeys.Items.Add(s)
                Catch ex As Exception
                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same as the RTD 1 loader, reading frmUI.UcExternalData3.
    ''' </summary>
    Private Sub Populate_RTD3_Events()
        lstAvailableHotKeys.Items.Clear()
        If frmUI.UcExternalData3 Is Nothing = False AndAlso frmUI.UcExternalData3.Available_Data_Events Is Nothing = False AndAlso frmUI.UcExternalData3.Available_Data_Events.Length > 0 Then
            Dim s As String = ""
            For Each s In frmUI.UcExternalData3.Available_Data_Events
                Try
                    lstAvailableHotKeys.Items.Add(s)
                Catch ex As Exception
                End Try
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same as the RTD 1 loader, reading frmUI.UcExternalData4.
    ''' </summary>
    Private Sub Populate_RTD4_Events()
        lstAvailableHotKeys.Items.Clear()
        If frmUI.UcExternalData4 Is Nothing = False AndAlso frmUI.UcExternalData4.Available_Data_Events Is Nothing = False AndAlso frmUI.UcExternalData4.Available_Data_Events.Length > 0 Then
            Dim s As String = ""
            For Each s In frmUI.UcExternalData4.Available_Data_Events
                Try
                    lstAvailableHotKeys.Items.Add(s)
                Catch ex As Exception
                End Try
            Next
        End If
    End Sub


    ''' <summary>
    ''' The left list stays empty in this mode, and the scheduled buttons go straight into
    ''' lstCurrentButtons, ready for btnEditSelected.
    ''' </summary>
    Private Sub Populate_ScheduledButtons()
        lstAvailableHotKeys.Items.Clear()
        LoadButtons_Scheduled()
    End Sub

End Class
