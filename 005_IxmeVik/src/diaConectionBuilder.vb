''' <summary>
''' Collects scaler connection details from the list and text boxes, packs them into a clsScalerInfo
''' and serializes it to JSON through glob_JSON_SerializeObject. The JSON is shown in txtOutput and
''' held in the public field for the caller to read. Picking a manufacturer refills the model list.
''' OK and Cancel only set DialogResult and close the dialog.
''' </summary>
Public Class diaConectionBuilder

    ''' <summary>
    ''' Stays empty until Build runs and serialization reports success.
    ''' </summary>
    Public sScalerConnection_JSON As String = ""

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub lstManuf_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lstManuf.SelectedIndexChanged
        Dim mfg As String = lstManuf.Items(lstManuf.SelectedIndex).ToString
        ' Matching is a case-insensitive substring test, so "TVONE 1T" becomes "tvone 1t" and gets
        ' C2 and C3. Any other maker just clears the old models.
        If mfg.Trim.ToLower.Contains("analog") Then
            lstModel.Items.Clear()
            lstModel.Items.Add("Midra")
        ElseIf mfg.Trim.ToLower.Contains("tvone") Then
            lstModel.Items.Clear()
            lstModel.Items.Add("C2")
            lstModel.Items.Add("C3")
        Else
            lstModel.Items.Clear()
        End If
    End Sub

    Private Sub btnBuild_Click(sender As System.Object, e As System.EventArgs) Handles btnBuild.Click

        Dim sManufacturer As String = ""
        ' An unselected list gives an empty string. Values are lowercased, so model "C2" is stored
        ' as "c2".
        If lstManuf.SelectedIndex >= 0 Then : sManufacturer = lstManuf.Items(lstManuf.SelectedIndex).ToString.ToLower : Else : sManufacturer = "" : End If
        Dim sModel As String = ""
        If lstModel.SelectedIndex >= 0 Then : sModel = lstModel.Items(lstModel.SelectedIndex).ToString.ToLower : Else : sModel = "" : End If
        Dim sScreen As String = ""
        If lstScreen.SelectedIndex >= 0 Then : sScreen = lstScreen.Items(lstScreen.SelectedIndex).ToString.ToLower : Else : sScreen = "" : End If

        Dim scalerInfo As New clsScalerInfo()
        scalerInfo.ip = txtIP.Text.Trim.ToLower
        scalerInfo.manu = sManufacturer
        scalerInfo.model = sModel
        ' User and password are trimmed but keep their case, unlike the IP.
        scalerInfo.usr = txtUser.Text.Trim
        scalerInfo.pswd = txtPass.Text.Trim
        scalerInfo.screen = sScreen

        ' The text box updates only when this returns True. Otherwise it keeps its previous text.
        If glob_JSON_SerializeObject(scalerInfo, sScalerConnection_JSON) Then
            txtOutput.Text = sScalerConnection_JSON
        End If

    End Sub

End Class
