''' <summary>
''' Shows the folder paths given to the constructor and hands the user's pick back through
''' sSelectedFolder. The constructor fills the list and preselects the last used folder. OK copies
''' the selection into sSelectedFolder, while Cancel leaves it unchanged.
''' </summary>
Public Class diaSelectContentDirectory
    Public sSelectedFolder As String = ""
    Private Sub OK_Button_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If lstbxAvailFolders.SelectedIndex >= 0 AndAlso Not lstbxAvailFolders.Items(lstbxAvailFolders.SelectedIndex).ToString = "" Then
            Me.sSelectedFolder = lstbxAvailFolders.Items(lstbxAvailFolders.SelectedIndex).ToString
        End If
        ' OK is returned even when nothing is selected; sSelectedFolder then stays empty, so
        ' callers should check it.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub New(ByVal lstFolders As List(Of String), Optional ByVal sLastUsedFolder As String = "")
        MyBase.New()

        InitializeComponent()

        If lstFolders IsNot Nothing AndAlso lstFolders.Count > 0 Then
            Dim dir As String = ""
            For Each dir In lstFolders
                ' Null, empty and whitespace-only paths are skipped, so every listed item is
                ' non-blank.
                If dir IsNot Nothing AndAlso Not String.IsNullOrEmpty(dir.Trim) Then
                    lstbxAvailFolders.Items.Add(dir)
                End If
            Next
        End If

        If Not String.IsNullOrEmpty(sLastUsedFolder) Then
            If sLastUsedFolder.EndsWith("\") Then
                ' TrimEnd strips every trailing backslash, so "C:\Data\\" becomes "C:\Data" before
                ' the lookups below.
                sLastUsedFolder = sLastUsedFolder.TrimEnd("\")
            End If
            ' An exact item (with or without a trailing backslash) is preferred, ignoring case;
            ' otherwise FindString matches the first item that begins with this text.
            Dim iNdx As Integer = lstbxAvailFolders.FindStringExact(sLastUsedFolder)
            If iNdx = -1 Then iNdx = lstbxAvailFolders.FindStringExact(sLastUsedFolder & "\")
            If iNdx = -1 Then iNdx = lstbxAvailFolders.FindString(sLastUsedFolder)

            If Not iNdx = -1 Then
                lstbxAvailFolders.SetSelected(iNdx, True)
            Else
                ' With no match nothing is selected, and OK then returns an empty folder.
                lstbxAvailFolders.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub diaSelectContentDirectory_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
