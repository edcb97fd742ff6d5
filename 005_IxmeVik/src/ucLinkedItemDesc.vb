''' <summary>
''' A user control that filters drag operations by button and reports check-box clicks to its host.
''' DragEnter accepts a drag only from a Button whose Tag equals TargetDisplayIndex. The drop effect
''' then depends on that button's source type in glob_ButtonPage.MediaButtons. Clicking the video or
''' bug check box raises CheckChanged with a fixed item name, the box's new state and the Index
''' string, so one handler can serve many instances.
''' </summary>
Public Class ucLinkedItemDesc

    ''' <summary>
    ''' Defaults to 255, and DragEnter compares it with a button's Tag converted to an integer.
    ''' </summary>
    Private myTarget As Integer = 255
    ''' <summary>
    ''' Passed unchanged in every CheckChanged event and stays empty until the host sets Index.
    ''' </summary>
    Private myIndex As String = ""

    Public Property TargetDisplayIndex() As Integer
        Get
            Return myTarget
        End Get
        Set(ByVal value As Integer)
            myTarget = value
        End Set
    End Property

    Public Property Index() As String
        Get
            Return myIndex
        End Get
        Set(ByVal value As String)
            myIndex = value
        End Set
    End Property

    Private Sub ucLinkedItemDesc_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        Dim mybutton As Button = TryCast(sender, Button)
        Dim i As Integer
        ' Any sender other than a Button leaves e.Effect as it was.
        If sender.gettype.Name = "Button" Then
            ' The Tag also serves as the index into MediaButtons, so a Tag of 3 with a target of 3
            ' looks up MediaButtons(3).
            If myTarget = CInt(mybutton.Tag) Then
                e.Effect = DragDropEffects.Copy
                i = CInt(mybutton.Tag)
                ' A Linked source keeps Copy only if the drag carries text, while any other source
                ' keeps the Copy set above.
                If glob_ButtonPage.MediaButtons(i).SRC_Type = clsMediaButton.SRCTypes.Linked Then
                    'linked to video, I can drag/ stop 
                    If e.Data.GetDataPresent(DataFormats.Text) Then
                        e.Effect = DragDropEffects.Copy
                    Else
                        e.Effect = DragDropEffects.None
                    End If
                Else
                    'I cannot be linked to myself,
                    '--> if this can be done then stopping the video might always stop the video,
                    'independant of the playpause stop behaviour
                End If
            Else
                e.Effect = DragDropEffects.None
            End If
        Else
            'do not allow other objects than buttons
        End If

    End Sub

    Private Sub cbox_Video_Click(sender As Object, e As System.EventArgs) Handles cbox_Video.Click
        RaiseEvent CheckChanged("VIDEO", cbox_Video.Checked, myIndex)
    End Sub

    Private Sub cbox_Bug_Click(sender As System.Object, e As System.EventArgs) Handles cbox_Bug.Click
        RaiseEvent CheckChanged("BUG", cbox_Bug.Checked, myIndex)
    End Sub

    Private Sub cbox_Audio_Click(sender As System.Object, e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' As raised here, Item is "VIDEO" or "BUG" and bCurrentState is the box's Checked value after
    ''' the click.
    ''' </summary>
    Public Event CheckChanged(ByVal Item As String, ByVal bCurrentState As Boolean, ByVal sndrIndex As String)

    Private Sub cbox_Bug_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles cbox_Bug.CheckedChanged

    End Sub
End Class
