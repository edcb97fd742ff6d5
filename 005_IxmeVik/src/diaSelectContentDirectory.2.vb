' Presents a list of folder strings, preselects one, and returns the chosen entry through the
' public field when the dialog closes with OK. The constructor fills the list and preselects an
' entry. Showing the form starts a countdown timer whose expiry runs the same OK path as the
' button. Any selection change, mouse click or wheel on the list stops that countdown.
Imports System.Windows.Forms

Public Class diaSelectContentDirectory

    ''' <summary>
    ''' Stays empty unless the OK path finds a non-empty selected item; Cancel leaves it unchanged.
    ''' </summary>
    Public sSelectedFolder As String = ""

    ''' <summary>
    ''' Tick countdown: the title shows it only from 5 down to 0, and closing happens on the tick
    ''' that takes it below zero, so 31 ticks after Shown.
    ''' </summary>
    Private iAutoCloseDelay As Short = 30
    Private Sub tmrAutoClose_Tick(sender As Object, e As EventArgs) Handles tmrAutoClose.Tick
        If iAutoCloseDelay <= 5 Then
            Me.Text = "Select Content Directory - AutoClose in [" & iAutoCloseDelay.ToString & "] Seconds."
        End If
        iAutoCloseDelay -= 1S
        If iAutoCloseDelay < 0 Then
            Me.tmrAutoClose.Enabled = False
            ' With an empty list the OK path does nothing, so the dialog then stays open with the
            ' timer stopped.
            OK_Button_Clicked()
        End If
    End Sub

    Private Sub OK_Button_Click_1(sender As Object, e As EventArgs) Handles OK_Button.Click
        OK_Button_Clicked()
    End Sub
    Private Sub OK_Button_Clicked()
        ' An empty list leaves the dialog open; with items and no selection, the first entry is
        ' returned instead of nothing.
        If Me.lstbxAvailFolders.Items.Count > 0 Then
            If Me.lstbxAvailFolders.SelectedIndex = -1 Then
                Me.lstbxAvailFolders.SelectedIndex = 0
            End If
            If Me.lstbxAvailFolders.SelectedIndex >= 0 AndAlso Me.lstbxAvailFolders.Items(Me.lstbxAvailFolders.SelectedIndex).ToString <> "" Then
                sSelectedFolder = Me.lstbxAvailFolders.Items(Me.lstbxAvailFolders.SelectedIndex).ToString
            End If
            DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click_1(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub New(ByVal lstFolders As List(Of String), Optional ByVal sLastUsedFolder As String = "")
        Dim sItem As String

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If lstFolders IsNot Nothing AndAlso lstFolders.Count > 0 Then
            sItem = ""
            For Each sItem In lstFolders
                ' Null, empty and whitespace-only entries are skipped; duplicates are kept.
                If sItem IsNot Nothing AndAlso (Not String.IsNullOrEmpty(sItem.Trim)) Then
                    Me.lstbxAvailFolders.Items.Add(sItem)
                End If
            Next
        End If
        If Me.lstbxAvailFolders.Items.Count > 0 Then
            If Not String.IsNullOrEmpty(sLastUsedFolder) Then
                If sLastUsedFolder.EndsWith("\") Then
                    ' TrimEnd removes every trailing backslash, e.g. "D:\Media\\" becomes
                    ' "D:\Media", before the searches below.
                    sLastUsedFolder = sLastUsedFolder.TrimEnd("\"c)
                End If
                ' An exact item (with or without a trailing backslash) is preferred, ignoring case;
                ' otherwise FindString matches the first item that starts with the text.
                Dim idx As Integer = Me.lstbxAvailFolders.FindStringExact(sLastUsedFolder)
                If idx = -1 Then idx = Me.lstbxAvailFolders.FindStringExact(sLastUsedFolder & "\")
                If idx = -1 Then idx = Me.lstbxAvailFolders.FindString(sLastUsedFolder)
                If idx <> -1 Then
                    Me.lstbxAvailFolders.SetSelected(idx, True)
                Else
                    Me.lstbxAvailFolders.SelectedIndex = -1
                End If
            Else
                Me.lstbxAvailFolders.SelectedIndex = 0
            End If
        End If

    End Sub

    Private Sub diaSelectContentDirectory_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Enabling here, not in the constructor, keeps any SelectedIndexChanged raised by the
        ' preselection from cancelling the countdown.
        Me.tmrAutoClose.Enabled = True
    End Sub

    Private Sub lstbxAvailFolders_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstbxAvailFolders.SelectedIndexChanged
        ' Nothing re-enables the timer, so any interaction with the list ends auto-close for good.
        Me.tmrAutoClose.Enabled = False
    End Sub

    Private Sub lstbxAvailFolders_MouseDown(sender As Object, e As MouseEventArgs) Handles lstbxAvailFolders.MouseDown
        Me.tmrAutoClose.Enabled = False
    End Sub

    Private Sub lstbxAvailFolders_MouseWheel(sender As Object, e As MouseEventArgs) Handles lstbxAvailFolders.MouseWheel
        Me.tmrAutoClose.Enabled = False
    End Sub
End Class
