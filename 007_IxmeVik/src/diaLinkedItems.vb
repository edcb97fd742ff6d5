''' <summary>
''' Lets the user pick one of the page's Linked-type media buttons and adds the source button's GUID
''' to that button's LinkedGUIDList. Initialize must run first: it records the source GUID and fills
''' lstLinks while building LnkLookUpTBl. That table runs parallel to the list, and each entry
''' stores the index of its button in glob_ButtonPage.MediaButtons. OK maps the selected row through
''' the table and appends the GUID unless it is already present.
''' </summary>
Public Class diaLinkedItems

    ''' <summary>
    ''' Pairs one list row with its button's index in MediaButtons and the SRC_Path text shown for
    ''' that row.
    ''' </summary>
    Private Class LinkLookup

        Private myLinkBtnNum As Integer
        Private myLnkName As String

        Public Property LinkBtnNumber As Integer
            Get
                Return myLinkBtnNum
            End Get
            Set(value As Integer)
                myLinkBtnNum = value
            End Set
        End Property

        Public Property LinkName As String
            Get
                Return myLnkName
            End Get
            Set(value As String)
                myLnkName = value
            End Set
        End Property

    End Class


    Dim SRC_Media_Type As clsMediaButton.SRCTypes
    Dim SRC_Media_Target As Integer
    Dim SRC_Media_Path As String

    Dim SRC_MEDIA_GUID As String = ""

    ''' <summary>
    ''' Grows by one element for each Linked button, so element k describes lstLinks row k.
    ''' </summary>
    Dim LnkLookUpTBl() As LinkLookup

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click

        AddToLinkButton()

    End Sub

    Private Sub AddToLinkButton()

        ' Without a source GUID there is nothing to link, so the dialog stays open.
        If SRC_MEDIA_GUID.Trim = "" Then Exit Sub

        If lstLinks.SelectedIndex > -1 Then
            Dim nidx As Integer = -1
            ' For example, if buttons 2 and 5 are Linked, rows 0 and 1 map to indexes 2 and 5, so
            ' selecting row 1 targets MediaButtons(5).
            nidx = LnkLookUpTBl(lstLinks.SelectedIndex).LinkBtnNumber
            If nidx >= 0 Then
                If glob_ButtonPage IsNot Nothing AndAlso glob_ButtonPage.MediaButtons IsNot Nothing Then
                    If glob_ButtonPage.MediaButtons(nidx).LinkedGUIDList IsNot Nothing Then
                        Dim FoundMatch As Boolean = False
                        For Each a As String In glob_ButtonPage.MediaButtons(nidx).LinkedGUIDList
                            ' The comparison ignores case and surrounding spaces, so " ab " and
                            ' "AB" match; a match skips the Add but still closes the dialog with
                            ' OK.
                            If SRC_MEDIA_GUID.Trim.ToUpper = a.Trim.ToUpper Then
                                FoundMatch = True
                            End If
                        Next
                        If FoundMatch = False Then
                            glob_ButtonPage.MediaButtons(nidx).LinkedGUIDList.Add(SRC_MEDIA_GUID)
                        End If
                        Me.DialogResult = Windows.Forms.DialogResult.OK
                        Me.Close()
                        Me.Dispose()
                    Else
                        ' A button with no list yet gets a new one holding only this GUID.
                        glob_ButtonPage.MediaButtons(nidx).LinkedGUIDList = New List(Of String)
                        glob_ButtonPage.MediaButtons(nidx).LinkedGUIDList.Add(SRC_MEDIA_GUID)
                        Me.DialogResult = Windows.Forms.DialogResult.OK
                        Me.Close()
                        Me.Dispose()
                    End If
                End If
            End If
        End If
    End Sub


    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub Initialize(ByVal clsMB As clsMediaButton)

        lstLinks.Items.Clear()
        SRC_MEDIA_GUID = clsMB.ButtonGUID

        If SRC_MEDIA_GUID.Trim = "" Then
        End If

        For i As Integer = 0 To glob_ButtonPage.MediaButtons.Length - 1
            ' Only Linked buttons get rows, and the rest are skipped, so the row numbers stay
            ' contiguous.
            If glob_ButtonPage.MediaButtons(i).SRC_Type = clsMediaButton.SRCTypes.Linked Then
                If LnkLookUpTBl Is Nothing Then
                    ReDim LnkLookUpTBl(0)
                    LnkLookUpTBl(0) = New LinkLookup
                    LnkLookUpTBl(0).LinkBtnNumber = i
                    LnkLookUpTBl(0).LinkName = glob_ButtonPage.MediaButtons(i).SRC_Path
                    lstLinks.Items.Add(LnkLookUpTBl(0).LinkName)
                Else
                    ' Resizing to 0 To Length adds one slot at the end and keeps the earlier
                    ' entries.
                    ReDim Preserve LnkLookUpTBl(0 To LnkLookUpTBl.Length)
                    LnkLookUpTBl(LnkLookUpTBl.Length - 1) = New LinkLookup
                    LnkLookUpTBl(LnkLookUpTBl.Length - 1).LinkBtnNumber = i
                    LnkLookUpTBl(LnkLookUpTBl.Length - 1).LinkName = glob_ButtonPage.MediaButtons(i).SRC_Path
                    lstLinks.Items.Add(LnkLookUpTBl(LnkLookUpTBl.Length - 1).LinkName)
                End If
            End If
        Next

    End Sub

    Private Sub lstLinks_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstLinks.SelectedIndexChanged
        ' OK becomes enabled once a row is selected; this handler never disables it.
        If lstLinks.SelectedIndex <> -1 Then OK_Button.Enabled = True
    End Sub
End Class
