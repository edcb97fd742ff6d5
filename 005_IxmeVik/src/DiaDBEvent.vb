Imports System.Text.RegularExpressions
Public Class DiaDBEvent

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim mDB As New clsDBLogger
        mDB.ConnectionString = "User id=root;database=launchpad;server=127.0.0.1;password=YOUR_DB_PASSWORD"
        ' Only one source is used. If both are filled, or the text holds only spaces, neither
        ' branch runs and the dialog still returns OK.
        If txtNewEvent.Text.Trim <> "" And cboxExistingEvents.SelectedIndex = -1 Then
            txtNewEvent.Text = CleanseData(txtNewEvent.Text.Trim)
            ' A name of only digits gets a leading underscore, e.g. "2024" becomes "_2024".
            If IsNumeric(txtNewEvent.Text.Trim) Then
                txtNewEvent.Text = "_" & txtNewEvent.Text.Trim
            End If
            ' The name is saved before the connection test, so it stays set even when the table
            ' cannot be created.
            glob_ProgramSettings.POP_DB_EventName = txtNewEvent.Text.Trim.ToLower
            SaveGlobProgramSettings()
            If mDB.TestConnection = True Then
                If mDB.DoesTableExist(glob_ProgramSettings.POP_DB_EventName) = False Then
                    mDB.TableMGMNT(glob_ProgramSettings.POP_DB_EventName, True, False)
                End If
            End If
        End If


        If cboxExistingEvents.SelectedIndex > -1 And txtNewEvent.Text = "" Then
            glob_ProgramSettings.POP_DB_EventName = cboxExistingEvents.Items(cboxExistingEvents.SelectedIndex).ToString.ToLower
            SaveGlobProgramSettings()
            If mDB.TestConnection = True Then
                If mDB.DoesTableExist(glob_ProgramSettings.POP_DB_EventName) = False Then
                    mDB.TableMGMNT(glob_ProgramSettings.POP_DB_EventName, True, False)
                End If
            End If
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DiaDBEvent_Load(sender As Object, e As EventArgs) Handles Me.Load
        lblCurrEvent.Text = "Current Event Name is " & glob_ProgramSettings.POP_DB_EventName
        Dim mDB As New clsDBLogger
        mDB.ConnectionString = "User id=root;database=launchpad;server=127.0.0.1;password=YOUR_DB_PASSWORD"
        If mDB.TestConnection = True Then
            Dim DBtables() As String = Nothing
            DBtables = mDB.GetTables
            If DBtables IsNot Nothing Then
                Dim sl As String = ""
                For Each sl In DBtables
                    cboxExistingEvents.Items.Add(sl)
                Next
            End If
        Else
            LOG.AddMSG("DiaDBEvent_Load: DB Connection Failed!", True)
        End If

        mDB = Nothing
    End Sub

    Private Function CleanseData(textToCleanse As String, Optional ByRef changeCount As Integer = 0) As String
        'Purpose:   To eliminate any occurence of Whitespace or special Characters from the input
        Dim s As String = String.Empty

        Dim replacementCharacter As String
        Dim specialCharactersToRemove As String
        Dim pattern As String

        replacementCharacter = "_"
        'Here the String cntains elements like 0x20 to 0x2F which together with the below set of elements means ALL THE NON-ALPHANUMERIC CHARACTERS. Also 0x20 is a space. 
        For i As Integer = 32 To 47
            s &= ChrW(i)
        Next


        For i As Integer = 91 To 96
            s &= ChrW(i)
        Next

        For i As Integer = 123 To 127
            s &= ChrW(i)
        Next

        specialCharactersToRemove = "[" & s & "]"
        pattern = specialCharactersToRemove
        ' The set is 32 to 47, 91 to 96 and 123 to 127, so letters, digits, 58 to 64 and anything
        ' above 127 pass through. "_" is in the set and counts as a change. Example: "Spring
        ' Fair!" gives "Spring_Fair_" with changeCount 2.
        If Regex.IsMatch(textToCleanse, pattern) Then
            changeCount = Regex.Matches(textToCleanse, pattern).Count   'Here if the textToCleanse Matches any of a text pattern then the count of occurences of the matched text patterns is returned back to the calling sub.
            If Not String.IsNullOrEmpty(textToCleanse) Then
                textToCleanse = Regex.Replace(textToCleanse, pattern, replacementCharacter) 'If you match the pattern then you had to replace all occurences of that pattern with your own Characters.
            End If
        End If

        Return textToCleanse
    End Function

    ''' <summary>
    ''' Clicking one input clears the other so only one branch in OK_Button_Click matches. Typing
    ''' does not clear it.
    ''' </summary>
    Private Sub cboxExistingEvents_MouseDown(sender As Object, e As MouseEventArgs) Handles cboxExistingEvents.MouseDown
        txtNewEvent.Text = ""
    End Sub

    Private Sub txtNewEvent_MouseDown(sender As Object, e As MouseEventArgs) Handles txtNewEvent.MouseDown
        cboxExistingEvents.SelectedIndex = -1
    End Sub

End Class
