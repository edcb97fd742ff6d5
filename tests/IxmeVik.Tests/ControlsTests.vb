Public Class ControlsTests

    ' The template editor opens for a 1920x1080 surface: its canvas is zoomed to fit the window and
    ' the object list has its name, visibility and rule columns.
    <Fact>
    Public Sub TemplateEditor_Opens_WithCanvasZoomedToFit()
        Using frm As New IxmeVik.frmTemplate()
            frm.Set_child(1080, 1920, "", 0, "", False, False)
            frm.Show()
            Application.DoEvents()
            Dim zoom As Integer = CInt(frm.Controls.Find("cbox_ZoomLevels", True)(0).Text)
            Assert.InRange(zoom, 20, 99)
            Assert.Equal(3, CType(frm.Controls.Find("dgvGfxObjs", True)(0), DataGridView).Columns.Count)
        End Using
    End Sub

    ' The sample group box of frmMyGroupBox paints its panel in GroupPanelColor (its blank panel
    ' image lets the colour through) and its border only while DrawGroupBorder is set.
    <Fact>
    Public Sub GroupBox_PaintsPanelColourAndBorderFromItsProperties()
        Using frm As New IxmeVik.frmMyGroupBox()
            Dim gbox = CType(frm.Controls.Find("gbox_Sample", True)(0), IxmeVik.myGroupbox)
            gbox.Visible = True
            frm.Show()
            gbox.GroupPanelColor = Color.Red
            gbox.GroupBorderColor = Color.Lime
            Dim bmp As New Bitmap(gbox.Width, gbox.Height)
            gbox.DrawToBitmap(bmp, New Rectangle(0, 0, gbox.Width, gbox.Height))
            Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(gbox.Width \ 2, gbox.Height \ 2).ToArgb())
            Assert.Equal(Color.Lime.ToArgb(), bmp.GetPixel(0, gbox.Height \ 2).ToArgb())

            gbox.DrawGroupBorder = False
            gbox.DrawToBitmap(bmp, New Rectangle(0, 0, gbox.Width, gbox.Height))
            Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(0, gbox.Height \ 2).ToArgb())
        End Using
    End Sub

End Class
