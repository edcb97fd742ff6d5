Imports IxmeVik

' Data in templates: the manual override of live data, stats and clock text, and an
' animation whose frame follows the data; the main window is brought up as TemplateTests does.
Public Class TemplateDataTests

    ''' <summary>
    ''' Polls the condition while pumping messages so UI timers and handlers can run, for at most 5
    ''' seconds; it returns quietly on timeout and leaves the failure to the next assert.
    ''' </summary>
    Private Shared Sub WaitFor(ByVal cond As Func(Of Boolean))
        Dim t0 As Date = Now
        While Not cond() AndAlso Now < t0.AddSeconds(5)
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    ' Adds the element the callback picks in the editor's data dialog, and returns it.
    Private Shared Function AddDataElement(ByVal ed As frmTemplate, ByVal pick As Action(Of Form)) As clsGFXElement
        ' Every dialog the editor opens goes to this callback: the data dialog gets the caller's
        ' pick and is then closed, and any other dialog is answered with an empty string. The
        ' timer is stopped in Finally so it cannot answer dialogs of later tests.
        Dim tmr As Timer = AnswerDialogs(Sub(f)
                                             If TypeOf f Is diaTemplateRTD Then
                                                 pick(f)
                                                 f.Close()
                                             Else
                                                 TemplateTests.Answer(f, "")
                                             End If
                                         End Sub)
        Try
            Run(ed, "btnData_Click", Nothing, EventArgs.Empty)
        Finally
            tmr.Stop()
        End Try
        ' The new element is taken to be the last one in the template's element list.
        Return CType(Member(ed, "myGfxTemplate"), clsGFXTemplate).GfxElements.Last
    End Function

    <Fact>
    Public Sub EmptyText_DrawnInTheEditor_KeepsItsEmptyText()
        Dim el As New clsGFXElement With {.GraphicObjType = clsGFXElement.ObjTypes.TextObj, .GraphicObjText = "",
                                          .GraphicObjRectangle = New Rectangle(0, 0, 200, 50)}
        Using bmp As New Bitmap(200, 50), g As Graphics = Graphics.FromImage(bmp)
            ' Drawn in editor mode, where an empty text gets a visible placeholder.
            el.GraphicObj_GoDraw(g, False, 0, 0, 1D, False, False)
        End Using
        Assert.Equal("", el.GraphicObjText) ' "[ ]" is only drawn, not kept for the save
    End Sub

    <Fact>
    Public Sub Rule_WithAnEmptyStatsFieldAsParamB_GivesItsErrorResult()
        Dim ui As frmUI = TemplateTests.UpWithOneChannel()
        Dim sc As ucStatCrew = Member(ui, "UcStatCrew1")
        Dim old As ArrayList = sc.StatCrew_Data_Field_Values
        ' The control's field list is shared, so the old list is put back in Finally for later
        ' tests.
        sc.StatCrew_Data_Field_Values = New ArrayList From {Nothing} ' a field with no default, before the file is read
        Try
            ' ParamB reads stats field 0, which is Nothing. Then and Else both give SHOW, so only
            ' the error path can yield HIDE.
            Dim rule As New clsGfxRules With {.ParamA_SRC = clsGfxRules.ParamATypes.DateTime, .ParamA_Index = 4, .ParamB_SRC = clsGfxRules.ParamBTypes.XML,
                                              .ParamB_Index = 0, .Param_Operator = "EQUALTO", .ThenResult = clsGfxRules.ResultActions.SHOW,
                                              .ElseResult = clsGfxRules.ResultActions.SHOW, .ErrorResult = clsGfxRules.ResultActions.HIDE}
            Dim ra As clsGfxRules.ResultActions
            rule.GetRuleResult(ra)
            Assert.Equal(clsGfxRules.ResultActions.HIDE, ra)
        Finally
            sc.StatCrew_Data_Field_Values = old
        End Try
    End Sub

    <Fact>
    Public Sub ManualOverride_FromTheDataSourcePanel_ReplacesTheLiveFieldInTheBoundText()
        TemplateTests.UpWithOneChannel()
        Dim src As ucExternalData = TemplateTests.DataSource1()
        TemplateTests.Feed("12:00,1,3,2")
        ' Field index 2 is the third comma-separated value, "3" in "12:00,1,3,2".
        Dim el As New clsGFXElement With {.GraphicObjType = clsGFXElement.ObjTypes.RTD1, .DynamicSRCDataField = 2}
        Assert.Equal("3", el.GetResolvedText())
        Dim sShown As Object = Nothing
        Dim tmr As Timer = AnswerDialogs(
            Sub(f)
                If TypeOf f Is diaExternalDataOverride Then
                    ' Row 2 is the field at index 2; column 2 shows its live value and column 3
                    ' takes the override.
                    Dim dgv As DataGridView = Member(f, "dgvRTDValues")
                    sShown = dgv.Rows(2).Cells(2).Value
                    dgv.CurrentCell = dgv.Rows(2).Cells(3)
                    ' Edited through the editing control and committed with EndEdit, as a user
                    ' would type it.
                    dgv.BeginEdit(True)
                    dgv.EditingControl.Text = "9"
                    dgv.EndEdit()
                    Run(f, "OK_Button_Click_1", Nothing, EventArgs.Empty)
                Else
                    f.Close()
                End If
            End Sub)
        Try
            Run(src, "pbx_ManualOveride_Click", Nothing, EventArgs.Empty)
        Finally
            tmr.Stop()
        End Try
        Assert.Equal("3", sShown) ' the live value, beside the override column
        Assert.Equal("9", el.GetResolvedText())
        TemplateTests.Feed("12:00,1,4,2") ' new live data: the override still stands
        Assert.Equal("9", el.GetResolvedText())
        ' An empty override lets the live value through again, now "4" from the latest feed.
        src.ManualOverrideDataFields(2) = ""
        Assert.Equal("4", el.GetResolvedText())
    End Sub

    <Fact>
    Public Sub StatsText_ShowsItsFieldOfTheStatsFile()
        Dim ui As frmUI = TemplateTests.UpWithOneChannel()
        Dim sXml As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".xml")
        ' A stats file with two team scores, plus a definition that maps each description to an
        ' XPath node and attribute.
        File.WriteAllText(sXml, "<game><team side='home' score='14'/><team side='guest' score='9'/></game>")
        Dim sDef As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".def")
        Dim def As New clsXPathDataSRC
        def.XPathVBL = {New clsXPathDataSRC.clsXPathVBL With {.VBLDesc = "Home Score", .VBLXPathSRC = "/game/team[@side='home']", .VBLXPathAttribute = "score"},
                        New clsXPathDataSRC.clsXPathVBL With {.VBLDesc = "Guest Score", .VBLXPathSRC = "/game/team[@side='guest']", .VBLXPathAttribute = "score"}}
        Glob("SerializeXmlData", sDef, def)
        Dim rtd As Object = Glob("glob_RTDSettings")
        rtd.StatCrewXMLSrcType = ucStatCrew.XMLSrcType.MappedDrive
        rtd.StatCrewXMLPath = sXml
        rtd.StatCrewXPathDef = sDef
        ' The file is reread every second, and the unique local copy name keeps separate runs from
        ' sharing one copy.
        rtd.StatCrewRefreshTimeInSeconds = "1"
        Dim sc As ucStatCrew = Member(ui, "UcStatCrew1")
        sc.LocalCopyName = Guid.NewGuid.ToString("N") & ".xml"
        Run(ui, "InitStatCrew")
        Dim ed As frmTemplate = Nothing
        Try
            ' Builds the template only once the values read include the guest score "9".
            WaitFor(Function() sc.SnapshotDataFieldValues().Contains("9"))
            ed = TemplateTests.NewTemplateInEditor(ui)
            Dim el As clsGFXElement = AddDataElement(ed, Sub(f)
                                                             Member(f, "cbox_SCFields").SelectedItem = "Guest Score"
                                                             Run(f, "btnAddStatCrewObj_Click", Nothing, EventArgs.Empty)
                                                         End Sub)
            Assert.Equal(clsGFXElement.ObjTypes.StatCrewObj, el.GraphicObjType)
            Assert.Equal("9", el.GetResolvedText())
        Finally
            ' Runs even when an assert fails, so the refresh timer stops and the editor closes.
            sc.StopTimer()
            If ed IsNot Nothing Then Run(ed, "btnExit_Click", Nothing, EventArgs.Empty)
        End Try
    End Sub

    <Fact>
    Public Sub ClockText_ShowsTheTimeNowInTheChosenFormat()
        Dim ui As frmUI = TemplateTests.UpWithOneChannel()
        Dim ed As frmTemplate = TemplateTests.NewTemplateInEditor(ui)
        Try
            Dim el As clsGFXElement = AddDataElement(ed, Sub(f)
                                                             Member(f, "cbox_DateTime").SelectedIndex = 1 ' the long time
                                                             Run(f, "btnAddDateTime_Click", Nothing, EventArgs.Empty)
                                                         End Sub)
            Assert.Equal(clsGFXElement.ObjTypes.SystemDateTime, el.GraphicObjType)
            Dim sPattern As String = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern
            ' The time is formatted before and after resolving; the seconds may tick in between,
            ' so either string is accepted.
            Dim sBefore As String = Now.ToString(sPattern)
            Dim sText As String = el.GetResolvedText()
            Assert.Contains(sText, {sBefore, Now.ToString(sPattern)})
        Finally
            Run(ed, "btnExit_Click", Nothing, EventArgs.Empty)
        End Try
    End Sub

    ' A two-frame animated PNG (red, then blue) made with StandInTests' PNG writers.
    Private Shared Function RedThenBlueApng() As String
        ' Reflection reaches StandInTests' private shared PNG helpers.
        Dim m As Func(Of String, MethodInfo) = Function(s) GetType(StandInTests).GetMethod(s, BindingFlags.NonPublic Or BindingFlags.Static)
        ' Invoke writes ByRef results back into the argument array: after each call, index 1 holds
        ' the IHDR body and index 2 the image data.
        Dim aRed As Object() = {Color.Red, Nothing, Nothing}, aBlue As Object() = {Color.Blue, Nothing, Nothing}
        m("EncodeFrame").Invoke(Nothing, aRed)
        m("EncodeFrame").Invoke(Nothing, aBlue)
        Dim be As Func(Of Integer, Byte()) = Function(i) CType(m("BigEndian").Invoke(Nothing, {i}), Byte())
        Dim sPath As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".apng")
        Using fs As New FileStream(sPath, FileMode.Create)
            fs.Write({137, 80, 78, 71, 13, 10, 26, 10}, 0, 8)
            Dim fc As Func(Of Integer, Byte()) = Function(i) CType(m("FrameControl").Invoke(Nothing, {i}), Byte())
            ' Same chunk order as the APNG test: IHDR, acTL for two frames, fcTL 0, red IDAT, fcTL
            ' 1, fdAT with sequence 2 and blue data, then IEND.
            For Each c In {Tuple.Create("IHDR", CType(aRed(1), Byte())), Tuple.Create("acTL", be(2).Concat(be(0)).ToArray), Tuple.Create("fcTL", fc(0)), Tuple.Create("IDAT", CType(aRed(2), Byte())),
                           Tuple.Create("fcTL", fc(1)), Tuple.Create("fdAT", be(2).Concat(CType(aBlue(2), Byte())).ToArray), Tuple.Create("IEND", New Byte() {})}
                m("WriteChunk").Invoke(Nothing, {fs, c.Item1, c.Item2})
            Next
        End Using
        Return sPath
    End Function

    <Fact>
    Public Sub Animation_OnTheChannel_ShowsTheFrameTheLiveDataNames()
        Dim ui As frmUI = TemplateTests.UpWithOneChannel()
        TemplateTests.DataSource1()
        TemplateTests.Feed("12:00,1,1,2") ' Home Score 1
        Dim sName As String = "anim" & Guid.NewGuid.ToString("N").Substring(0, 6)
        Dim tpl As New clsGFXTemplate
        ' The rule takes field 2 of the first live source, the home score, and the operator
        ' SHOW_FRAME_NUMBER turns it into the frame shown.
        tpl.GfxElements = {New clsGFXElement With {.GraphicObjName = "anim", .GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF, .GraphicObjMediaPath = RedThenBlueApng(),
                                                   .GraphicObjRectangle = New Rectangle(100, 100, 40, 30), .GraphicObjLocation = New Point(100, 100),
                                                   .Rule = New clsGfxRules With {.ParamA_SRC = clsGfxRules.ParamATypes.RTD1, .ParamA_Index = 2, .ParamB_SRC = clsGfxRules.ParamBTypes.UserDefined,
                                                                                 .ParamB_UserString = "0", .Param_Operator = "SHOW_FRAME_NUMBER", .ThenResult = clsGfxRules.ResultActions.SHOW}}}
        ' The unique name is what the later wait uses to tell this template is on the channel.
        Dim sTpl As String = Glob("MediaDir").ToString.Replace("\", "/") & sName & ".tmp"
        Assert.True(CBool(Glob("SerializeXmlData", sTpl, tpl)))
        ' Media button 4 is set to play this template on the main channel's foreground layer.
        Dim btn As clsMediaButton = Glob("glob_ButtonPage").MediaButtons(4)
        btn.SRC_Type = clsMediaButton.SRCTypes.Template : btn.SRC_Path = sTpl : btn.VideoDestination = "MAIN" : btn.ShowOnBackgroundLayer = False
        Run(ui, "PassButtonClick2Preview", 4, 0L)
        ' Waits until the channel has loaded a foreground template with this name.
        WaitFor(Function() Member(ui.ucPlayCntrl(0), "_ForegroundGfxTemplate")?.TemplateName = sName)
        Dim el As clsGFXElement = CType(Member(ui.ucPlayCntrl(0), "_ForegroundGfxTemplate"), clsGFXTemplate).GfxElements(0)
        Assert.Equal(2, el.Gif_Animatior.NumberOfFrames)

        ' The channel draws its overlay: frame 1 (blue) for a score of 1, frame 0 (red) for 0.
        For Each c In {Tuple.Create("1", Color.Blue), Tuple.Create("0", Color.Red)}
            TemplateTests.Feed("12:00,1," & c.Item1 & ",2")
            ui.ucPlayCntrl(0).Draw_FGOverlay()
            ' Pixel (120,115) lies 20 across and 15 down inside the 40x30 element placed at
            ' (100,100).
            Assert.Equal(c.Item2.ToArgb, CType(Member(ui.ucPlayCntrl(0), "_cachedFGBitmap"), Bitmap).GetPixel(120, 115).ToArgb)
        Next
        ' Takes the overlay down so it does not remain on the channel.
        ui.ucPlayCntrl(0).Hide_FGBug(True)
    End Sub

End Class
