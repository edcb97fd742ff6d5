''' <summary>
''' Lets the user pick a display from a list filled from modGlobals.Displays, then opens a
''' frmTemplate dialog set up from that display's height, width, scaler and flags, passing along a
''' button tag number. Load fills the list and preselects its first entry. InitializeValues stores
''' the tag and, when exactly one display is listed, skips the choice and opens the template at
''' once, so it reads the list that InventoryDisplays filled. Disposing the form after Select or
''' Cancel raises Disposed, which calls frmUI.Update.
''' </summary>
Public Class frmSelectDisplays

    ''' <summary>
    ''' Trimmed, upper-cased name of the chosen display, used as the key for glob_GetIndexFromName.
    ''' </summary>
    Public sSelectedDisplay As String
    ''' <summary>
    ''' Tag given to InitializeValues and passed unchanged to frmTemplate.Set_child.
    ''' </summary>
    Public iSelectedButtonTagNumber As Integer

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click

        ' SelectedIndex is -1 when nothing is chosen, for example when the list was left empty
        ' because Displays is Nothing.
        If lstbx_Displays.SelectedIndex <> -1 Then
            'ensure it is capitalized
            sSelectedDisplay = (lstbx_Displays.Text.Trim).ToUpper
            'grab the index number from modGlobals
            Dim iDisplayNumber As Integer
            iDisplayNumber = modGlobals.glob_GetIndexFromName(sSelectedDisplay.Trim.ToUpper)
            'open template selection for specific display by name
            Using Tfrm As New frmTemplate
                ' Every setting passed here comes from the same Displays entry, found by the
                ' display's name.
                Tfrm.Set_child(modGlobals.Displays(iDisplayNumber).Sign_Height, modGlobals.Displays(iDisplayNumber).Sign_Width, _
                               sSelectedDisplay, iSelectedButtonTagNumber, modGlobals.Displays(iDisplayNumber).ExternalScaler, _
                               modGlobals.Displays(iDisplayNumber).bLiveCapture, modGlobals.Displays(iDisplayNumber).bAllowBGResize)
                Tfrm.LoadTemplate_CreateTemplateFile("")
                Tfrm.ShowDialog(Me)
                Tfrm.Close()
                Tfrm.Dispose()
            End Using

            Me.Dispose()
        Else
            'no selection, alert
            MsgBox("A target display must be selected", MsgBoxStyle.Critical, "No Selection")
        End If
    End Sub

    Private Sub frmSelectDisplays_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Disposed
        frmUI.Update()
    End Sub

    Private Sub frmSelectDisplays_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InventoryDisplays()
    End Sub

    Private Sub InventoryDisplays()
        'inventory displays

        If modGlobals.Displays Is Nothing Then
            MsgBox("Please setup a display!", MsgBoxStyle.Critical, "No displays")
        Else
            'load the listbox with current displays
            lstbx_Displays.Items.Clear()

            For i = 0 To modGlobals.Displays.Length - 1
                lstbx_Displays.Items.Add(modGlobals.Displays(i).DisplayName)
            Next
            ' Selecting the first entry lets Select work without a click and sets
            ' lstbx_Displays.Text, which InitializeValues reads when only one display exists.
            lstbx_Displays.SelectedIndex = 0
        End If
    End Sub

    Public Sub InitializeValues(ByVal iSelectedButtonTag As Integer)

        Me.iSelectedButtonTagNumber = iSelectedButtonTag
        'check how many displays we have
        'if only 1 display, load template

        If lstbx_Displays.Items.Count = 1 Then
            sSelectedDisplay = (lstbx_Displays.Text.Trim).ToUpper
            'grab the index number from modGlobals
            Dim iDisplayNumber As Integer
            iDisplayNumber = modGlobals.glob_GetIndexFromName(sSelectedDisplay.Trim.ToUpper)
            'open template selection for specific display by name
            Using Tfrm As New frmTemplate
                Tfrm.Set_child(modGlobals.Displays(iDisplayNumber).Sign_Height, modGlobals.Displays(iDisplayNumber).Sign_Width, _
                               sSelectedDisplay, iSelectedButtonTagNumber, modGlobals.Displays(iDisplayNumber).ExternalScaler, _
                               modGlobals.Displays(iDisplayNumber).bLiveCapture, modGlobals.Displays(iDisplayNumber).bAllowBGResize)
                Tfrm.LoadTemplate_CreateTemplateFile("")
                Tfrm.ShowDialog(Me)

                Tfrm.Close()
                Tfrm.Dispose()
            End Using

            Me.Dispose()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel closes the form without opening a template.
        Me.Dispose()
        frmUI.Update()
    End Sub
End Class
