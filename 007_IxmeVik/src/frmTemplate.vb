' Edits a graphics template, whose state is held in myGfxTemplate. On load, it fills pickers for
' the two external data zones, the two StatCrew sources, web variables and date/time formats,
' reading each list from controls on frmUI. Zone controls are shown or hidden from frmUI's
' settings. LoadTemplate_CreateTemplateFile either names a new template or deserializes an XML
' file into myGfxTemplate, then adds the live and background video windows and syncs the wallpaper
' and intro-video controls. ResizeEnd and Shown lay out the canvas group, scrollbars and buttons
' before calling ReDraw, and the font button seeds a FontDialog from the "name, size" text in
' txtFont.
Imports System.Xml.Serialization
Imports System.IO

Partial Public Class frmTemplate
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblAddNew As System.Windows.Forms.Label
    Friend WithEvents lblAddPlayerPic As System.Windows.Forms.Label
    Friend WithEvents btnAddStatCrewPlayerHeadshot_GUEST As System.Windows.Forms.Button
    Friend WithEvents btnAddStatCrewPlayerHeadshot_HOME As System.Windows.Forms.Button
    Friend WithEvents chkUpdateAll As System.Windows.Forms.CheckBox
    Friend WithEvents tab_DateTime As System.Windows.Forms.TabPage
    Friend WithEvents btnAddDateTime As System.Windows.Forms.Button
    Friend WithEvents cbox_DateTime As System.Windows.Forms.ComboBox
    Friend WithEvents tab_RTD2 As System.Windows.Forms.TabPage
    Friend WithEvents cbox_Data2 As System.Windows.Forms.ComboBox
    Friend WithEvents btnAddDynamicText2 As System.Windows.Forms.Button
    Friend WithEvents chkForceUpper As System.Windows.Forms.CheckBox
    Friend WithEvents EditRulesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents gbox_WallPaper As System.Windows.Forms.GroupBox
    Friend WithEvents btnSetWallPaper As System.Windows.Forms.Button
    Friend WithEvents lblWallpaperPathDesc As System.Windows.Forms.Label
    Friend WithEvents AnimatedPNGOptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents gbox_IntroVid As System.Windows.Forms.GroupBox
    Friend WithEvents btnAddIntroVid As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tab_StatCrew2 As System.Windows.Forms.TabPage
    Friend WithEvents btnAddStatCrewObj2 As System.Windows.Forms.Button
    Friend WithEvents cbox_SCFields2 As System.Windows.Forms.ComboBox
    Friend WithEvents gbox_TextColor As System.Windows.Forms.GroupBox
    Friend WithEvents picTextColor2 As System.Windows.Forms.PictureBox
    Friend WithEvents lblIntroVideoPathDesc As System.Windows.Forms.Label
    Friend WithEvents AlignLeftEdgesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AlignTopEdgesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResizeFullScreenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents vsb_Pan As System.Windows.Forms.VScrollBar
    Friend WithEvents pnlToolBox As System.Windows.Forms.Panel
    Friend WithEvents chkApplyRulesInEditor As System.Windows.Forms.CheckBox

    Dim sTargetDisplay As String = ""
    Dim iTargetDisplayIndex As Integer = -1

#Region " Form states "

    'sizing, grid vis etc...
    Public GridVisible As Boolean = False
    ''' <summary>
    ''' Template being edited; LoadTemplate_CreateTemplateFile replaces it with a successfully
    ''' deserialized template and then corrects its intro video path and element colors in place.
    ''' </summary>
    Public myGfxTemplate As New clsGFXTemplate
    Dim ft_allowBGResize As Boolean = False
    Dim ft_allowLive As Boolean = False
#End Region

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

#Region " Form Load Area "
    ''' <summary>
    ''' Every picker is filled from frmUI controls here, so frmUI's data sources must already be set
    ''' up; the StatCrew description lists are read with .Count and must not be Nothing.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ShowExternalOptions()
        showStatCrewFields()
        showWebVBLs()
        showDateTimeVBLs()

    End Sub

#End Region

#Region " Resize/Layout Area "

    ''' <summary>
    ''' Pins Exit and Save 4 px above the tool box bottom and sizes the canvas to the space left of
    ''' the tool box. Example: tool box at (900,0), height 700, both scrollbars 17 px gives a canvas
    ''' of 878x678, hsb_Pan at (0,678) width 878, and vsb_Pan at (883,0) height 678, leaving a 5 px
    ''' gap.
    ''' </summary>
    Private Sub frmTemplate_ResizeEnd(sender As Object, e As System.EventArgs) Handles Me.ResizeEnd
        Dim btn_Location As New Point
        btn_Location = New Point(btnExit.Location.X, pnlToolBox.Location.Y + pnlToolBox.Height - btnExit.Height - 4)
        btnExit.Location = btn_Location

        btn_Location = New Point(btnSave.Location.X, pnlToolBox.Location.Y + pnlToolBox.Height - btnSave.Height - 4)
        btnSave.Location = btn_Location

        Dim Templatepanel_Size As New Size(pnlToolBox.Location.X - vsb_Pan.Width - 5, pnlToolBox.Height - hsb_Pan.Height - 5)
        gbox_parent.Size = Templatepanel_Size
        gbox_parent.Location = New Point(0, 0)
        'set scrollbars
        Dim hsb_loc As New Point(0, Templatepanel_Size.Height)
        hsb_Pan.Width = Templatepanel_Size.Width
        hsb_Pan.Location = hsb_loc

        Dim vsb_Loc As New Point(pnlToolBox.Location.X - vsb_Pan.Width, pnlToolBox.Location.Y)
        vsb_Pan.Location = vsb_Loc
        vsb_Pan.Height = Templatepanel_Size.Height

        ' Called after every size is set, so ReDraw works with the new canvas dimensions.
        Call ReDraw()

    End Sub

    ''' <summary>
    ''' Objects are listed and drawn once the form is visible; then the form is moved to the top of
    ''' the screen, keeping its X position.
    ''' </summary>
    Private Sub frmTemplate_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        ListGFXObjs()
        ReDraw()
        AutoSizeChild()
        Me.Location = New Point(Me.Location.X, 0)
    End Sub

    ''' <summary>
    ''' A zone whose connection method is NotSelected has its tab, field combo and add button
    ''' hidden; field names are still added to the combos afterwards regardless of visibility.
    ''' </summary>
    Private Sub ShowExternalOptions()
        'show/hide fields based on connection settings

        'SET ZONE 1 DATA SOURCE
        If frmUI.UcExternalData1._ConMeth.Method = ucExternalData.ConnectionMethod.ConMethods.NotSelected Then
            tab_RTD1.Visible = False
            cbox_Data1.Visible = False
            btnAddDynamicText1.Visible = False
        Else
            tab_RTD1.Visible = True
            cbox_Data1.Visible = True
            btnAddDynamicText1.Visible = True
        End If

        'SET ZONE 2 DATA SOURCE
        If frmUI.UcExternalData2._ConMeth.Method = ucExternalData.ConnectionMethod.ConMethods.NotSelected Then
            tab_RTD2.Visible = False
            cbox_Data2.Visible = False
            btnAddDynamicText2.Visible = False

        Else
            tab_RTD2.Visible = True
            cbox_Data2.Visible = True
            btnAddDynamicText2.Visible = True
        End If

        'populate fields if ext. arrays contain values....
        If frmUI.UcExternalData1.Supported_Data_Fields IsNot Nothing Then
            Dim s As String() = frmUI.UcExternalData1.Supported_Data_Fields
            If s IsNot Nothing Then
                If s.Length > 0 Then
                    For Each field As String In s
                        If Not field Is Nothing Then
                            cbox_Data1.Items.Add(field)
                        End If
                    Next
                End If
            End If
        End If


        If frmUI.UcExternalData2.Supported_Data_Fields IsNot Nothing Then
            Dim s As String() = frmUI.UcExternalData2.Supported_Data_Fields
            If s IsNot Nothing Then
                If s.Length > 0 Then
                    For Each field As String In s
                        If Not field Is Nothing Then
                            cbox_Data2.Items.Add(field)
                        End If

                    Next
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Unlike the external zones, visibility here depends only on whether the StatCrew description
    ''' list has entries, not on a connection setting.
    ''' </summary>
    Private Sub showStatCrewFields()
        'show/hide fields based on connection settings

        'SET ZONE 1 DATA SOURCE

        If frmUI.UcStatCrew1.StatCrew_Data_Field_Desc.Count > 0 Then
            cbox_SCFields.Visible = True
            btnAddStatCrewObj.Visible = True

            'populate fields
            Dim strWork As String = Nothing
            ' Nothing descriptions are skipped; duplicate descriptions are added as separate
            ' items.
            For Each strWork In frmUI.UcStatCrew1.StatCrew_Data_Field_Desc
                If Not strWork Is Nothing Then
                    cbox_SCFields.Items.Add(strWork)
                End If
            Next
            strWork = Nothing
        Else
            cbox_SCFields.Visible = False
            btnAddStatCrewObj.Visible = False
        End If

        If frmUI.UcStatCrew2.StatCrew_Data_Field_Desc.Count > 0 Then
            cbox_SCFields2.Visible = True
            btnAddStatCrewObj2.Visible = True

            'populate fields
            Dim strWork As String = Nothing
            For Each strWork In frmUI.UcStatCrew2.StatCrew_Data_Field_Desc
                If Not strWork Is Nothing Then
                    cbox_SCFields2.Items.Add(strWork)
                End If
            Next
            strWork = Nothing
        Else
            cbox_SCFields2.Visible = False
            btnAddStatCrewObj2.Visible = False

        End If

    End Sub


    ''' <summary>
    ''' Requests indices 0 through 32 inclusive (33 lookups); each GetVBL result is assigned back to
    ''' web_vbl and the next index is requested from that result.
    ''' </summary>
    Private Sub showWebVBLs()
        Dim web_vbl As New clsWebVBLs.classVBL
        cbox_UsrVbls.Visible = True


        For lg As Integer = 0 To 32
            web_vbl = web_vbl.GetVBL(lg)
            If Not web_vbl Is Nothing Then
                ' Only entries with a description reach the combo, so the combo index need not
                ' match the variable index.
                If Not web_vbl.VBLDesc Is Nothing Then
                    cbox_UsrVbls.Items.Add(web_vbl.VBLDesc)
                End If
            End If

        Next
        web_vbl = Nothing
    End Sub

    ''' <summary>
    ''' Cleared first, unlike the other pickers; each format comes from a new clsGFXElement and is
    ''' trimmed and upper-cased, so " hh:mm " is listed as "HH:MM".
    ''' </summary>
    Private Sub showDateTimeVBLs()
        cbox_DateTime.Items.Clear()
        cbox_DateTime.Visible = True
        Dim formats() As String = New clsGFXElement().SystemDateTimeFormats
        For Each f As String In formats
            If Not f Is Nothing Then cbox_DateTime.Items.Add(f.Trim.ToUpper)
        Next
    End Sub

    ''' <summary>
    ''' An empty path creates a new template and an existing file loads one; a non-empty path to a
    ''' missing file does nothing.
    ''' </summary>
    Sub LoadTemplate_CreateTemplateFile(ByVal sLoadTemplate As String)
        If sLoadTemplate = "" Then 'blank template name?
            'create new template
            'get  a name
            Dim textX As Integer = New Integer
            ' Width / 2 yields a Double that is rounded on assignment to Integer: Location.X 100
            ' and Width 801 give 500.5, stored as 500 (round half to even). The Y position uses
            ' only half the form height, not Location.Y.
            textX = (Location.X + Me.Width / 2)
            Dim textY As Integer = (Me.Height / 2)
            Dim loc As Point = New Point(textX, textY)
            Dim sNewName As String = InputBox("Enter Template Name", "New Template", "", loc.X, loc.Y)

            ' InputBox returns an empty string on Cancel too, so both fall back to an unpadded
            ' time stamp: 9:05:07 gives "957", which becomes "957.tmp".
            If sNewName = "" Then
                'ensure a valid name
                sNewName = Hour(Now()) & Minute(Now()) & Second(Now())
            End If
            myTemplateName = CleanString4Paths(sNewName) & ".tmp"

            'start new env
            AddLiveWindow()
            AddBGVideoWindow()
            Dim myUCMediaBTn As ucMediaBtn = Nothing
            If Not glob_Find_ucMediaButton(myUCMediaBTn, iButtonTag) Then
                Exit Sub
            End If

            If myUCMediaBTn Is Nothing Then
                Exit Sub
            End If

        ElseIf File.Exists(sLoadTemplate) Then
            'open file
            Dim fTemplate As New FileInfo(sLoadTemplate)

            ' Only the file name is kept; the directory part of sLoadTemplate is dropped.
            myTemplateName = fTemplate.Name ' only returns template filename
            fTemplate = Nothing
            Dim myTemplate As New clsGFXTemplate
            Dim ts As XmlSerializer
            ' The reader is opened before the Try, so an error opening the file is not caught by
            ' the handler below.
            ts = New XmlSerializer(myTemplate.GetType)
            Dim sw As New StreamReader(sLoadTemplate)

            Dim DS_Had_Errs As Boolean = False
            ' On a deserialize error the message is logged, the reader is closed and the method
            ' leaves without touching myGfxTemplate or adding windows, though myTemplateName has
            ' already changed.
            Try
                myTemplate = CType(ts.Deserialize(sw), clsGFXTemplate)
            Catch ex As Exception
                LOG.AddMSG("Deserializing Template: " & ex.Message, True)
                DS_Had_Errs = True
            End Try
            If DS_Had_Errs = True Then
                sw.Close()
                Exit Sub
            End If
            ' The current template is replaced only when deserialization returned an object.
            If Not myTemplate Is Nothing Then
                myGfxTemplate = myTemplate
            End If
            sw.Close()
            ts = Nothing
            sw.Dispose()
            sw = Nothing
            myTemplate = Nothing

            'start new env
            AddLiveWindow()
            ' The windows are added only after myGfxTemplate holds the loaded template.
            AddBGVideoWindow()


            ' The label shows the full stored path; the button caption becomes "CLR" when a
            ' non-blank path is set and "..." otherwise.
            lblWallpaperPathDesc.Text = myGfxTemplate.ParentCanvasWallPaper
            If lblWallpaperPathDesc.Text.Trim <> "" Then
                btnSetWallPaper.Text = "CLR"
            Else
                btnSetWallPaper.Text = "..."
            End If


            ' A blank path leaves the label and button as they are. A path to an existing file
            ' shows only its file name; a missing file's path is cleared from the template itself,
            ' so it is not carried forward.
            If myGfxTemplate.BugIntroVideo.Trim <> "" Then
                If File.Exists(myGfxTemplate.BugIntroVideo) Then
                    Dim vFile As New FileInfo(myGfxTemplate.BugIntroVideo)
                    lblIntroVideoPathDesc.Text = vFile.Name
                    vFile = Nothing
                    btnAddIntroVid.Text = "CLR"
                Else
                    myGfxTemplate.BugIntroVideo = ""
                    lblIntroVideoPathDesc.Text = ""
                    btnAddIntroVid.Text = "..."
                End If
            End If

            'SET COLOR 2 FOR DATA LOADED FROM TEMPLATEs WITH OLD VERSIONS
            For Each g As clsGFXElement In myGfxTemplate.GfxElements
                If Not g Is Nothing Then
                    If g.GraphicObjTextColor2 = 0 And g.GraphicObjTextColor <> 0 Then
                        g.GraphicObjTextColor2 = g.GraphicObjTextColor
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' txtFont must hold exactly one comma, as "name, size" ("Arial, 18" gives Arial 18 regular);
    ''' any other shape, a non-numeric or non-positive size, or a Font constructor error sets the
    ''' flag, so the default is used.
    ''' </summary>
    Private Sub btnShowFontDia_Click(sender As Object, e As System.EventArgs) Handles btnShowFontDia.Click
        Dim bLastSelectedFontIsNothing As Boolean = False
        'set default font
        If txtFont.Text.Trim <> "" Then
            If txtFont.Text.Trim.Contains(",") Then
                Dim s As String = txtFont.Text.Trim
                Dim newS() As String = s.Split(",")
                If Not newS Is Nothing Then
                    If newS.Length = 2 Then
                        Dim fn As String = newS(0).Trim
                        Dim ps As Integer = 0
                        If IsNumeric(newS(1)) Then
                            Try
                                ' CInt rounds, so "18.5" becomes 18; a number too large for
                                ' Integer throws, is caught, and the resulting 0 then falls
                                ' through to the default.
                                ps = CInt(newS(1))
                            Catch ex As Exception
                                ps = 0
                            End Try
                            If fn.Trim <> "" And ps > 0 Then
                                Try
                                    fLastSelectedFont = New Font(fn, ps, FontStyle.Regular)
                                    bLastSelectedFontIsNothing = False
                                Catch ex As Exception
                                    bLastSelectedFontIsNothing = True
                                End Try
                            Else
                                bLastSelectedFontIsNothing = True
                            End If
                        Else
                            bLastSelectedFontIsNothing = True
                        End If
                    Else
                        bLastSelectedFontIsNothing = True
                    End If
                Else
                    bLastSelectedFontIsNothing = True
                End If
            Else
                bLastSelectedFontIsNothing = True
            End If
        Else
            bLastSelectedFontIsNothing = True
        End If

        'set default font
        If bLastSelectedFontIsNothing Or fLastSelectedFont Is Nothing Then
            fLastSelectedFont = New Font("Impact", 22, FontStyle.Regular)
        End If

        myFontDialog.Font = fLastSelectedFont
        myFontDialog.AllowSimulations = True
        myFontDialog.AllowVectorFonts = True
        myFontDialog.AllowVerticalFonts = True
        Dim f_Result As Windows.Forms.DialogResult = Windows.Forms.DialogResult.None

        Try


            ' Script changes are disabled and the dialog is shown modally with this form as owner;
            ' any exception is shown, logged and turned into DialogResult.None, so no font update
            ' follows.
            myFontDialog.AllowScriptChange = False
            If Me Is Nothing Or Me.IsDisposed Then Exit Sub
            f_Result = myFontDialog.ShowDialog(Me)
        Catch ex As Exception
            MsgBox("Font Error: " & ex.Message, MsgBoxStyle.Exclamation, "Font Load Error")
            LOG.AddMSG("Font Error: " & ex.Message, False)
            f_Result = Windows.Forms.DialogResult.None
        End Try

        ' Only an OK or Yes result passes the dialog's choice on to UpdateFontStyles.
        If f_Result = Windows.Forms.DialogResult.OK Or f_Result = Windows.Forms.DialogResult.Yes Then
            UpdateFontStyles()
        End If

    End Sub

#End Region

#Region "Frame Display"

#End Region

End Class
