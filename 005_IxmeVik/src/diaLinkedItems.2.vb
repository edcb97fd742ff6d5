''' <summary>
''' Lets the user choose one of the current page's "Linked" media buttons and attach the selected
''' button to it. Initialize scans glob_ButtonPage.MediaButtons. For each button whose SRC_Type is
''' Linked, it adds that button's SRC_Path to lstLinks and records the button's index in
''' LnkLookUpTBl at the same position. On OK, the chosen row is mapped back to its button index and
''' passed with the source button index to frmUI.AddItemToLinkButton. Initialize must run first,
''' because AddToLinkButton does nothing without a non-blank GUID and a non-negative source index.
''' </summary>
Public Class diaLinkedItems


    Dim SRC_Media_Type As clsMediaButton.SRCTypes
    Dim SRC_Media_Target As Integer
    Dim SRC_Media_Path As String
    Dim SRC_MEDIA_GUID As String = ""
    ''' <summary>
    ''' The -255 default keeps AddToLinkButton inert until Initialize stores a real index, which
    ''' must be zero or more.
    ''' </summary>
    Dim SRC_ButtonTagNumber As Integer = -255

    ''' <summary>
    ''' Entry i holds the button index behind list row i, since Initialize adds rows and entries
    ''' together.
    ''' </summary>
    Private LnkLookUpTBl() As LinkLookup

    Private Class LinkLookup
        Private myLinkBtnNum As Integer
        Private myLnkName As String

        Property LinkBtnNumber As Integer
            Get
                Return myLinkBtnNum
            End Get
            Set(value As Integer)
                myLinkBtnNum = value
            End Set
        End Property
        Property LinkName As String
            Get
                Return myLnkName
            End Get
            Set(value As String)
                myLnkName = value
            End Set
        End Property
    End Class

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        AddToLinkButton()

    End Sub
    Private Sub AddToLinkButton()
        ' If any check fails, the dialog simply stays open with no message.
        If SRC_MEDIA_GUID.Trim <> "" AndAlso SRC_ButtonTagNumber >= 0 Then
            If lstLinks.SelectedIndex > -1 Then
                Dim NewLinkButton As Integer = -1
                ' If buttons 2 and 5 are the Linked ones, row 0 maps to button 2 and row 1 maps to
                ' button 5.
                NewLinkButton = LnkLookUpTBl(lstLinks.SelectedIndex).LinkBtnNumber
                If NewLinkButton >= 0 Then
                    frmUI.AddItemToLinkButton(SRC_ButtonTagNumber, NewLinkButton)

                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                    Me.Dispose()
                End If
            End If
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' SelectedButtonIndex identifies the source button that is later attached to the chosen link.
    ''' </summary>
    Public Sub Initialize(ByVal clsMB As clsMediaButton, ByVal SelectedButtonIndex As Integer)
        lstLinks.Items.Clear()
        SRC_MEDIA_GUID = clsMB.ButtonGUID
        SRC_ButtonTagNumber = SelectedButtonIndex
        If SRC_MEDIA_GUID.Trim <> "" Then

        End If
        If glob_ButtonPage IsNot Nothing Then
            If glob_ButtonPage.MediaButtons IsNot Nothing Then
                If glob_ButtonPage.MediaButtons.Length > 0 Then
                    For B = 0 To glob_ButtonPage.MediaButtons.Length - 1
                        If glob_ButtonPage.MediaButtons(B) IsNot Nothing Then
                            If glob_ButtonPage.MediaButtons(B).SRC_Type = clsMediaButton.SRCTypes.Linked Then
                                If LnkLookUpTBl Is Nothing Then
                                    ReDim LnkLookUpTBl(0)
                                    LnkLookUpTBl(0) = New LinkLookup

                                    LnkLookUpTBl(0).LinkBtnNumber = B
                                    LnkLookUpTBl(0).LinkName = glob_ButtonPage.MediaButtons(B).SRC_Path
                                    lstLinks.Items.Add(LnkLookUpTBl(0).LinkName)
                                Else
                                    ' Using the old Length as the new upper bound grows the array
                                    ' by exactly one, so the new slot is Length - 1.
                                    ReDim Preserve LnkLookUpTBl(LnkLookUpTBl.Length)
                                    LnkLookUpTBl(LnkLookUpTBl.Length - 1) = New LinkLookup

                                    LnkLookUpTBl(LnkLookUpTBl.Length - 1).LinkBtnNumber = B
                                    LnkLookUpTBl(LnkLookUpTBl.Length - 1).LinkName = glob_ButtonPage.MediaButtons(B).SRC_Path
                                    lstLinks.Items.Add(LnkLookUpTBl(LnkLookUpTBl.Length - 1).LinkName)
                                End If

                            End If
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    Private Sub lstLinks_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstLinks.SelectedIndexChanged
        ' OK is only ever enabled here, and clearing the selection does not disable it again.
        If lstLinks.SelectedIndex <> -1 Then
            OK_Button.Enabled = True
        End If
    End Sub
End Class
