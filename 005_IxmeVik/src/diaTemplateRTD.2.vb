''' <summary>
''' Dialog that lets a template editor insert live-data text objects into the parent frmTemplate it
''' was given at construction. When shown, it fills combo boxes from several sources: two external
''' data sources, two StatCrew field lists, web VBL slots and system date/time formats. It also
''' hides the controls for sources that have nothing to offer. Each Add button checks that its combo
''' has a selection and then passes a source number, the selected index and, for some sources, the
''' item text to a method on the parent. The headshot buttons first make sure a media folder exists,
''' then ask the parent to add a home or guest headshot object.
''' </summary>
Public Class diaTemplateRTD
    ''' <summary>
    ''' The parent editor that receives every inserted object; it is set once in the constructor and
    ''' used by all the Add handlers.
    ''' </summary>
    Dim _frmTemplate As frmTemplate

    ''' <summary>
    ''' The combos are not filled here; that happens in the Shown handler, after the form is on
    ''' screen.
    ''' </summary>
    Sub New(ByRef parent As frmTemplate)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _frmTemplate = parent
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnAddDynamicText1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddDynamicText1.Click
        ' SelectedIndex is -1 when nothing is chosen, and Items(-1) would throw without this
        ' guard. The 1 selects external source 1, and the index is the field's position in that
        ' source's Supported_Data_Fields.
        If cbox_Data1.SelectedIndex <> -1 Then
            _frmTemplate.AddDynamicText(1, cbox_Data1.SelectedIndex, cbox_Data1.Items(cbox_Data1.SelectedIndex).ToString)
        End If
    End Sub
    Private Sub btnAddDynamicText2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddDynamicText2.Click
        If cbox_Data2.SelectedIndex <> -1 Then
            _frmTemplate.AddDynamicText(2, cbox_Data2.SelectedIndex, cbox_Data2.Items(cbox_Data2.SelectedIndex).ToString)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for StatCrew source 1; CStr turns the selected item into its display text
    ''' before it is passed on.
    ''' </summary>
    Private Sub btnAddStatCrewObj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddStatCrewObj.Click
        If cbox_SCFields.SelectedIndex <> -1 Then
            _frmTemplate.AddStatCrewText(1, cbox_SCFields.SelectedIndex, CStr(cbox_SCFields.Items(cbox_SCFields.SelectedIndex)))
        End If
    End Sub
    Private Sub btnAddStatCrewObj2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddStatCrewObj2.Click
        If cbox_SCFields2.SelectedIndex <> -1 Then
            _frmTemplate.AddStatCrewText(2, cbox_SCFields2.SelectedIndex, CStr(cbox_SCFields2.Items(cbox_SCFields2.SelectedIndex)))
        End If
    End Sub

    ''' <summary>
    ''' A _ConMeth of 0 hides that source's tab, combo and button, and any other value shows them.
    ''' Field names are still added to a combo whose controls are hidden.
    ''' </summary>
    Private Sub ShowExternalDataOptions()

        If frmUI.UcExternalData1._ConMeth = 0 Then                                  'DISABLE RTD1
            tab_RTD1.Visible = False
            cbox_Data1.Visible = False
            btnAddDynamicText1.Visible = False
        Else
            tab_RTD1.Visible = True
            cbox_Data1.Visible = True
            btnAddDynamicText1.Visible = True
        End If

        If frmUI.UcExternalData2._ConMeth = 0 Then                                  'DISABLE RTD2
            tab_RTD2.Visible = False
            cbox_Data2.Visible = False
            btnAddDynamicText2.Visible = False
        Else
            tab_RTD2.Visible = True
            cbox_Data2.Visible = True
            btnAddDynamicText2.Visible = True
        End If

        ' Null entries become empty strings instead of being dropped, so each combo index equals
        ' the array index later passed to AddDynamicText. For example, with fields {"Clock",
        ' Nothing, "Score"}, "Score" sits at index 2 in both.
        If frmUI.UcExternalData1.Supported_Data_Fields IsNot Nothing Then

            If frmUI.UcExternalData1.Supported_Data_Fields IsNot Nothing AndAlso frmUI.UcExternalData1.Supported_Data_Fields.Length > 0 Then
                For Each it In frmUI.UcExternalData1.Supported_Data_Fields
                    If it IsNot Nothing Then
                        cbox_Data1.Items.Add(it)  'Add to detected data combo of Add Dynamic Text Form
                    Else
                        cbox_Data1.Items.Add(String.Empty)
                    End If
                Next
            End If

        End If

        If frmUI.UcExternalData2.Supported_Data_Fields IsNot Nothing Then

            If frmUI.UcExternalData2.Supported_Data_Fields IsNot Nothing AndAlso frmUI.UcExternalData2.Supported_Data_Fields.Length > 0 Then
                For Each it In frmUI.UcExternalData2.Supported_Data_Fields
                    If it IsNot Nothing Then
                        cbox_Data2.Items.Add(it)  'Add to detected data combo of Add Dynamic Text Form
                    Else
                        cbox_Data2.Items.Add(String.Empty)
                    End If
                Next
            End If

        End If

    End Sub
    ''' <summary>
    ''' Each StatCrew source shows its combo and button only when its description list has at least
    ''' one entry. Null descriptions are kept as blanks so combo indexes match list positions.
    ''' </summary>
    Private Sub showStatCrewFields()

        If frmUI.UcStatCrew1.StatCrew_Data_Field_Desc.Count > 0 Then
            cbox_SCFields.Visible = True
            btnAddStatCrewObj.Visible = True
            Dim dat As String
            For Each dat In frmUI.UcStatCrew1.StatCrew_Data_Field_Desc
                If dat IsNot Nothing Then
                    cbox_SCFields.Items.Add(dat)
                Else
                    cbox_SCFields.Items.Add(String.Empty)
                End If
            Next
            dat = Nothing
        Else
            cbox_SCFields.Visible = False
            btnAddStatCrewObj.Visible = False
        End If

        If frmUI.UcStatCrew2.StatCrew_Data_Field_Desc.Count > 0 Then
            cbox_SCFields2.Visible = True
            btnAddStatCrewObj2.Visible = True
            Dim dat As String
            For Each dat In frmUI.UcStatCrew2.StatCrew_Data_Field_Desc
                If dat IsNot Nothing Then
                    cbox_SCFields2.Items.Add(dat)
                Else
                    cbox_SCFields2.Items.Add(String.Empty)
                End If
            Next
            dat = Nothing
        Else
            cbox_SCFields2.Visible = False
            btnAddStatCrewObj2.Visible = False
        End If

    End Sub

    Private Sub showWebVBLs()
        ' The first instance is only used to call GetVBL; each result replaces vbl, and a Nothing
        ' result or a missing description becomes a blank entry.
        Dim vbl As New clsWebVBLs.classVBL             'Get Other Sources  
        cbox_UsrVbls.Visible = True
        ' Slots 0 through 32 are tried, 33 in all. Slots with no description are kept as blank
        ' entries, so the index later passed to AddWebVBLText is the VBL number.
        For i = 0 To 32                                        'doesn't really matter how many we load in
            vbl = vbl.GetVBL(i)
            If vbl IsNot Nothing AndAlso vbl.VBLDesc IsNot Nothing Then           'If a valid formula then add to list
                cbox_UsrVbls.Items.Add(vbl.VBLDesc)
            Else
                cbox_UsrVbls.Items.Add(String.Empty)
            End If
        Next
        vbl = Nothing
    End Sub
    ''' <summary>
    ''' The list is cleared first, so a repeated call does not add duplicates. Each format is
    ''' trimmed and upper-cased for display, and null formats are skipped rather than kept as
    ''' blanks.
    ''' </summary>
    Private Sub showDateTimeVBLs()                        'Get Date/Time GFX

        cbox_DateTime.Items.Clear()

        cbox_DateTime.Visible = True
        Dim gfx As New clsGFXElement
        Dim strArr As String() = gfx.SystemDateTimeFormats
        For Each it In strArr
            If it IsNot Nothing Then
                cbox_DateTime.Items.Add(it.Trim.ToUpper)    'Add to detected data combo of Add Dynamic Text Form
            End If
        Next

    End Sub

    Private Sub diaTemplateRTD_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Load selects the first tab, and Shown selects it again after the lists have been filled.
        tab_Data.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' The lists are filled in this order each time the form is shown, and the tab selection is
    ''' reset at the end.
    ''' </summary>
    Private Sub diaTemplateRTD_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ShowExternalDataOptions()
        showStatCrewFields()
        showWebVBLs()
        showDateTimeVBLs()
        tab_Data.SelectedIndex = 0
    End Sub
    Private Sub btnAddStatCrewPlayerHeadshot_HOME_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddStatCrewPlayerHeadshot_HOME.Click
        ' Any failure to create the folder is swallowed, so the headshot object is added whether
        ' or not the folder exists. MediaDir is prefixed directly, so it must end with a path
        ' separator.
        Dim exists As Boolean = IO.Directory.Exists(MediaDir & "headshots\home\")
        If Not exists Then
            Try
                IO.Directory.CreateDirectory(MediaDir & "headshots\home\")
            Catch ex As Exception
            End Try
        End If
        ' True selects the home side; the guest handler passes False.
        _frmTemplate.AddStatCrewPlayerHeadShot(True)
    End Sub

    Private Sub btnAddStatCrewPlayerHeadshot_GUEST_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddStatCrewPlayerHeadshot_GUEST.Click
        ' Checks for and creates the headshots\visitor folder under MediaDir, then asks the parent
        ' for a guest headshot object.
        Dim exists As Boolean = IO.Directory.Exists(MediaDir & "headshots\visitor")
        If Not exists Then
            Try
                IO.Directory.CreateDirectory(MediaDir & "headshots\visitor\")
            Catch ex As Exception
            End Try
        End If
        _frmTemplate.AddStatCrewPlayerHeadShot(False)
    End Sub

    Private Sub btnAddUsrVBL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddUsrVBL.Click
        If cbox_UsrVbls.SelectedIndex <> -1 Then
            ' Only the index is passed, and it is the VBL slot number because blank entries keep
            ' the list aligned with slots 0 to 32.
            _frmTemplate.AddWebVBLText(cbox_UsrVbls.SelectedIndex)
        End If
    End Sub

    Private Sub btnAddDateTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddDateTime.Click
        ' Only the position in the displayed format list is passed on, not the format text itself.
        If cbox_DateTime.SelectedIndex <> -1 Then
            _frmTemplate.AddDateTimeText(cbox_DateTime.SelectedIndex)
        End If
    End Sub

End Class
