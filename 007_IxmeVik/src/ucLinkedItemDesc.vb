''' <summary>
''' A user control that gates drag-enter by comparing the sending button's Tag with
''' TargetDisplayIndex, and reports its checkbox clicks through the CheckChanged event. A drop is
''' allowed only when the Tag matches. If the matching media button is a linked source, the drop is
''' also limited to text data. Each event carries the item name, the new checked state and this
''' control's Index.
''' </summary>
Public Class ucLinkedItemDesc

    ''' <summary>
    ''' Compared with the sending button's Tag in DragEnter.
    ''' </summary>
    Private myTarget As Integer = 255
    Private myIndex As String = ""

    Public Property TargetDisplayIndex() As Integer
        Get
            Return (myTarget)
        End Get
        Set(ByVal value As Integer)
            myTarget = value
        End Set
    End Property

    Public Property Index() As String
        Get
            Return (myIndex)
        End Get
        Set(ByVal value As String)
            myIndex = value
        End Set
    End Property

    Private Sub ucLinkedItemDesc_DragEnter(sender As Object, e As DragEventArgs) Handles Me.DragEnter

        Dim i As Integer
        Dim Tag As Integer
        Dim myButton As System.Windows.Forms.Button
        Dim myType As System.Type

        myButton = TryCast(sender, System.Windows.Forms.Button)
        myType = sender.GetType

        ' The check matches the exact type name, so a subclass of Button fails it, and any other
        ' sender leaves e.Effect unchanged.
        If myType.Name = "Button" Then

            Tag = myButton.Tag

            If myTarget = Tag Then
                e.Effect = DragDropEffects.Copy
                i = Tag

                'determine if linked item
                With glob_ButtonPage.MediaButtons(i)
                    ' For linked sources, Copy holds only when text data is present. Other source
                    ' types keep the Copy set above.
                    If .SRC_Type = clsMediaButton.SRCTypes.Linked Then
                        If e.Data.GetDataPresent(DataFormats.Text) = True Then
                            e.Effect = DragDropEffects.Copy
                        Else
                            e.Effect = DragDropEffects.None
                        End If
                    End If
                End With

            Else
                e.Effect = DragDropEffects.None
            End If

        End If

    End Sub

    Public Delegate Sub CheckChangedEventHandler(ByVal Item As String, ByVal bCurrentState As Boolean, ByVal sndrIndex As String)
    Public Event CheckChanged As CheckChangedEventHandler

    Private Sub cbox_Video_Click(sender As Object, e As EventArgs) Handles cbox_Video.Click
        ' Passing myIndex lets a listener tell which instance raised the event.
        RaiseEvent CheckChanged("VIDEO", cbox_Video.Checked, myIndex)
    End Sub

    Private Sub cbox_Bug_Click(sender As Object, e As EventArgs) Handles cbox_Bug.Click
        RaiseEvent CheckChanged("BUG", cbox_Bug.Checked, myIndex)
    End Sub

    Private Sub cbox_Audio_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub cbox_Bug_CheckedChanged(sender As Object, e As EventArgs) Handles cbox_Bug.CheckedChanged

    End Sub
End Class
