''' <summary>
''' Test form that drives an HTML layer through frmUI.mvp. The open button reads a sign index and a
''' layer, sets the resize, transition and easing options for the next clip, then opens the chosen
''' page or address. The other buttons send JSON to that layer or close it. The layer picked at open
''' time is kept in sLayer and reused by close and update, so those act on the last opened layer,
''' not the current selection. Before any open, sLayer is zero. Each handler shows its call's
''' Boolean result in Label1.
''' </summary>
Public Class frmEMPTY

    Private sLayer As Int16

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btnOPEN.Click

        ' CType throws if the text is not numeric or is outside the Int16 range.
        Dim sSignIDX As Int16 = CType(txtSignIDX.Text, Int16)

        sLayer = CShort(cbxLayers.SelectedValue)

        Dim bReturn As Boolean = False
        ' Only the openHTML result is kept, because each call overwrites bReturn.
        bReturn = frmUI.mvp.setClipResizeOption(sSignIDX, sLayer, _ResizeOptions._Stretch, 1)
        bReturn = frmUI.mvp.setNextClipTransition(sSignIDX, sLayer, "Crossfade", 0.5)
        bReturn = frmUI.mvp.setNextClipEasingCurve(sSignIDX, sLayer, "InCubic", 0.0R, 0.0R, 0.0R)

        bReturn = frmUI.mvp.openHTML(sSignIDX, sLayer, ComboBox1.Text)

        Label1.Text = "openHTML Returned " & bReturn.ToString

    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click

        Dim sSignIDX As Int16 = CType(txtSignIDX.Text, Int16)

        Dim bReturn As Boolean = frmUI.mvp.closeHTML(sSignIDX, sLayer)

        Label1.Text = "closeHTML Returned " & bReturn.ToString

    End Sub

    Private Sub frmEMPTY_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ComboBox1.Items.Add("D:\Users\Launchpad User\Documents\My Projects\ExampleStudio\mvplay2\mvplay2\browser\Sample\clock-basic.html")
        ComboBox1.Items.Add("D:\Users\Launchpad User\Documents\My Projects\ExampleStudio\mvplay2\mvplay2\browser\Sample\clock-Advanced2.html")
        ComboBox1.Items.Add("http://www.examplestudio.example")

        Dim items = New List(Of ListItem)(New ListItem() {
                            New ListItem("BG Template", 4),
                            New ListItem("FG Template", 6),
                            New ListItem("BG Clips", 2),
                            New ListItem("FG Clips", 7)
                        })
        cbxLayers.DataSource = items
        cbxLayers.DisplayMember = "Text"
        cbxLayers.ValueMember = "Value"

    End Sub

    ''' <summary>
    ''' The property names Text and Value must match the DisplayMember and ValueMember strings set
    ''' in the load handler.
    ''' </summary>
    Public Class ListItem
        Public Property Text As String
        Public Property Value As Integer
        Public Sub New(text As String, value As Integer)
            Me.Text = text
            Me.Value = value
        End Sub
    End Class

    Private Sub btnSendJSON_Click(sender As Object, e As EventArgs) Handles btnSendJSON.Click
        Dim sSignIDX As Int16 = CType(txtSignIDX.Text, Int16)
        Dim bReturn As Boolean = frmUI.mvp.updateHTML(sSignIDX, sLayer, txtJSON.Text)
        Label1.Text = "updateHTML Returned " & bReturn.ToString
    End Sub
End Class
