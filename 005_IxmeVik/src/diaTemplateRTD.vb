Imports System.IO

''' <summary>
''' Picker dialog that hands the chosen live data item to the owning template form. Each add button
''' passes the combo's SelectedIndex, so each combo's item order must follow its source list's
''' order.
''' </summary>
Public Class diaTemplateRTD
    Private _frmTemplate As frmTemplate

    ''' <summary>
    ''' The parent template form receives every AddDynamicText, AddStatCrewText, AddWebVBLText,
    ''' AddDateTimeText and AddStatCrewPlayerHeadShot call made from this dialog.
    ''' </summary>
    Public Sub New(ByRef parent As frmTemplate)
        InitializeComponent()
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

    Private Sub btnAddDynamicText(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnAddDynamicText1.Click,
                                                                                                btnAddDynamicText2.Click,
                                                                                                btnAddDynamicText3.Click,
                                                                                                btnAddDynamicText4.Click
        ' The feed number is chosen by the button's Name string, so renaming a button in the
        ' designer makes its click fall silently into Case Else.
        Dim btnName As String = CType(sender, Control).Name

        Select Case (btnName)
            Case "btnAddDynamicText1"
                'ensure we have a valid selection from the listbox
                If cbox_Data1.SelectedIndex = -1 Then Return

                'add the data object
                _frmTemplate.AddDynamicText(1, cbox_Data1.SelectedIndex, cbox_Data1.Items(cbox_Data1.SelectedIndex).ToString())

            Case "btnAddDynamicText2"
                'ensure we have a valid selection from the listbox
                If cbox_Data2.SelectedIndex = -1 Then Return

                'add the data object
                _frmTemplate.AddDynamicText(2, cbox_Data2.SelectedIndex, cbox_Data2.Items(cbox_Data2.SelectedIndex).ToString())

            Case "btnAddDynamicText3"
                'ensure we have a valid selection from the listbox
                If cbox_Data3.SelectedIndex = -1 Then Return

                'add the data object
                _frmTemplate.AddDynamicText(3, cbox_Data3.SelectedIndex, cbox_Data3.Items(cbox_Data3.SelectedIndex).ToString())

            Case "btnAddDynamicText4"
                'ensure we have a valid selection from the listbox
                If cbox_Data4.SelectedIndex = -1 Then Return

                'add the data object
                _frmTemplate.AddDynamicText(4, cbox_Data4.SelectedIndex, cbox_Data4.Items(cbox_Data4.SelectedIndex).ToString())

            Case Else
                'do nothing
        End Select

    End Sub

    Private Sub btnAddStatCrewObj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddStatCrewObj.Click
        'ensure we have a valid selection from the listbox
        If cbox_SCFields.SelectedIndex = -1 Then Return

        'add the data object
        _frmTemplate.AddStatCrewText(1, cbox_SCFields.SelectedIndex, cbox_SCFields.Items(cbox_SCFields.SelectedIndex))
    End Sub

    Private Sub btnAddStatCrewObj2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddStatCrewObj2.Click
        'ensure we have a valid selection from the listbox
        If cbox_SCFields2.SelectedIndex = -1 Then Return

        'add the data object
        _frmTemplate.AddStatCrewText(2, cbox_SCFields2.SelectedIndex, cbox_SCFields2.Items(cbox_SCFields2.SelectedIndex))
    End Sub


    Private Sub ShowExternalDataOptions()
        'set visibility levels
        SetRTDVisibility2(frmUI.UcExternalData1,
                          tab_RTD1,
                          cbox_Data1,
                          btnAddDynamicText1)
        SetRTDVisibility2(frmUI.UcExternalData2,
                          tab_RTD2,
                          cbox_Data2,
                          btnAddDynamicText2)
        SetRTDVisibility2(frmUI.UcExternalData3,
                          tab_RTD3,
                          cbox_Data3,
                          btnAddDynamicText3)
        SetRTDVisibility2(frmUI.UcExternalData4,
                          tab_RTD4,
                          cbox_Data4,
                          btnAddDynamicText4)

        'populate supported fields
        PopulateSupportedFields(frmUI.UcExternalData1, cbox_Data1)
        PopulateSupportedFields(frmUI.UcExternalData2, cbox_Data2)
        PopulateSupportedFields(frmUI.UcExternalData3, cbox_Data3)
        PopulateSupportedFields(frmUI.UcExternalData4, cbox_Data4)
    End Sub

    ''' <summary>
    ''' externalData is late bound, so a missing Supported_Data_Fields member fails only at run
    ''' time. Nothing entries are shown as blank entries, so a combo index always equals the field
    ''' index.
    ''' </summary>
    Private Sub PopulateSupportedFields(ByVal externalData As Object, ByVal comboBox As ComboBox)
        Dim fields As String() = TryCast(externalData.Supported_Data_Fields, String())
        If fields Is Nothing OrElse fields.Length <= 0 Then Return

        For Each field As String In fields
            If field Is Nothing Then
                comboBox.Items.Add(String.Empty)
                Continue For
            End If
            comboBox.Items.Add(field)
        Next
    End Sub

    Private Sub SetRTDVisibility2(ByVal externalData As Object, ByVal ParamArray controls() As Control)
        ' The tab, combo and add button for a feed are shown only when that feed has a connection
        ' method selected.
        Dim visible As Boolean = (externalData._ConMeth.Method <> ucExternalData.ConnectionMethod.ConMethods.NotSelected)
        For Each control As Control In controls
            control.Visible = visible
        Next
    End Sub

    Private Sub showStatCrewFields()
        ' With no descriptions loaded the combo and add button stay hidden, so the operator cannot
        ' add a field from that source.
        If (frmUI.UcStatCrew1.StatCrew_Data_Field_Desc.Count > 0) Then
            cbox_SCFields.Visible = True
            btnAddStatCrewObj.Visible = True
            'add to combobox
            For Each desc As String In frmUI.UcStatCrew1.StatCrew_Data_Field_Desc
                cbox_SCFields.Items.Add(If(desc, String.Empty))
            Next
        Else
            cbox_SCFields.Visible = False
            btnAddStatCrewObj.Visible = False
        End If

        If (frmUI.UcStatCrew2.StatCrew_Data_Field_Desc.Count > 0) Then
            cbox_SCFields2.Visible = True
            btnAddStatCrewObj2.Visible = True
            'add to combobox
            For Each desc As String In frmUI.UcStatCrew2.StatCrew_Data_Field_Desc
                cbox_SCFields2.Items.Add(If(desc, String.Empty))
            Next
        Else
            cbox_SCFields2.Visible = False
            btnAddStatCrewObj2.Visible = False
        End If

    End Sub

    Private Sub showWebVBLs()
        'create classes
        Dim tmpVbl As clsWebVBLs.classVBL = New clsWebVBLs.classVBL


        cbox_UsrVbls.Visible = True

        'fill the combobox with available UsrVBLs
        For i As Integer = 0 To 63
            ' The VBL numbers run 0 to 63, and AddWebVBLText receives the combo index, so a
            ' VBL without a description is kept as a blank entry.
            tmpVbl = tmpVbl.GetVBL(i)
            If tmpVbl IsNot Nothing AndAlso tmpVbl.VBLDesc IsNot Nothing Then cbox_UsrVbls.Items.Add(tmpVbl.VBLDesc) Else cbox_UsrVbls.Items.Add(String.Empty)
        Next
        tmpVbl = Nothing

    End Sub

    Private Sub showDateTimeVBLs()
        'clear existing options
        cbox_DateTime.Items.Clear()

        cbox_DateTime.Visible = True
        For Each format As String In New clsGFXElement().SystemDateTimeFormats
            If (format Is Nothing) Then Continue For
            ' Formats are shown trimmed and upper-cased. AddDateTimeText receives only the index,
            ' so the display text is not what gets stored.
            cbox_DateTime.Items.Add(format.Trim.ToUpper())
        Next

    End Sub

    Private Sub diaTemplateRTD_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'set initial tab
        tab_Data.SelectedIndex = 0
    End Sub

    Private Sub diaTemplateRTD_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        'show/hide controls
        ShowExternalDataOptions()
        showStatCrewFields()
        showWebVBLs()
        showDateTimeVBLs()
        'set initial tab
        tab_Data.SelectedIndex = 0
    End Sub

    Private Sub btnAddStatCrewPlayerHeadshot_HOME_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddStatCrewPlayerHeadshot_HOME.Click
        'ensure folders exist
        If Not Directory.Exists(MediaDir & "headshots\home\") Then
            Try
                ' A failure to create the folder is ignored and the headshot object is still
                ' added.
                Directory.CreateDirectory(MediaDir & "headshots\home\")
            Catch ex As Exception

            End Try

        End If

        'add the data object
        _frmTemplate.AddStatCrewPlayerHeadShot(True)
    End Sub

    Private Sub btnAddStatCrewPlayerHeadshot_GUEST_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddStatCrewPlayerHeadshot_GUEST.Click
        'ensure folders exist
        If Not Directory.Exists(MediaDir & "headshots\visitor") Then
            Try
                Directory.CreateDirectory(MediaDir & "headshots\visitor\")
            Catch ex As Exception

            End Try

        End If

        'add the data object
        _frmTemplate.AddStatCrewPlayerHeadShot(False)
    End Sub


    Private Sub btnAddUsrVBL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddUsrVBL.Click
        'ensure we have a valid selection from the listbox
        If cbox_UsrVbls.SelectedIndex = -1 Then Return

        'add the data object
        _frmTemplate.AddWebVBLText(cbox_UsrVbls.SelectedIndex)
    End Sub

    Private Sub btnAddDateTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddDateTime.Click
        'ensure we have a valid selection from the listbox
        If cbox_DateTime.SelectedIndex = -1 Then Return

        'add the data object
        _frmTemplate.AddDateTimeText(cbox_DateTime.SelectedIndex)
    End Sub



End Class
