' Manages the form's button pages: it saves the global page as an XML .btn file under
' MediaDir\ButtonPages with a timestamped backup copy, opens a page and fits it to the form's
' button capacity, and searches the page's buttons. Saving runs from SaveButtonPage to
' ButtonPage_SaveCurrentName or ButtonPage_SaveAsNewName, then ButtonPage_BuildFullPath,
' ButtonPage_CreateBackup and ButtonPage_SaveXML, which also records the file as the last used
' page in program settings. Opening runs OpenButtonPage and DeserializeButtonPageXML, which
' replaces glob_ButtonPage only after a valid read. ApplyButtonPageToMediaButtons then resizes
' MediaButtons against iMaxButtonIndex, forces looping on images, and publishes the buttons and
' tab names to the controls. These steps share glob_ButtonPage, glob_ProgramSettings and
' iMaxButtonIndex, and they set control properties, which WinForms requires on the UI thread.
Imports System.Threading
Imports System.Runtime.Serialization.Formatters
Imports System.IO
Imports System.ServiceProcess
Imports MySql.Data.MySqlClient
Imports System.Management
Imports System.Xml
Imports Bulb
Imports Newtonsoft.Json
Imports WebSocketSharp
Imports DxPlay

Partial Public Class frmUI
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Narrows a named control to fit a row of buttons. Only the form's direct children are
    ''' searched, matched case-insensitively and ignoring surrounding spaces, and every match is
    ''' resized, not just the first.
    ''' </summary>
    Private Sub AdjustPanelSize_Location(ByVal sPanelName As String, ByVal TotalButtonRowWidth As Integer)
        If Not String.IsNullOrEmpty(sPanelName.Trim()) Then
            Dim tmpPanel As Control = Nothing
            For Each ctl As Control In Me.Controls
                If ctl IsNot Nothing Then
                    If ctl.Name.Trim.ToLower = sPanelName.Trim.ToLower Then
                        tmpPanel = ctl
                        ' The vertical scrollbar width is taken off first, so the comparison uses
                        ' the width that buttons can actually occupy.
                        Dim iPanelWidth As Integer = tmpPanel.Width - SystemInformation.VerticalScrollBarWidth
                        ' When the buttons need at least the usable width, the panel is left
                        ' exactly as it was.
                        If TotalButtonRowWidth < iPanelWidth Then
                            'Buttons require less width than panel
                            Dim iWidthDifference As Integer = (iPanelWidth - TotalButtonRowWidth) / 2
                            ' Example: panel 800 and scrollbar 17 give 783. A row of 600 gives
                            ' (783-600)/2 = 91.5, which the Integer conversion rounds to 92. The
                            ' width becomes 691 and X moves right by 92, so the right edge ends at
                            ' the old X plus 783.
                            tmpPanel.Width = iPanelWidth - iWidthDifference
                            tmpPanel.Location = New Point(tmpPanel.Location.X + iWidthDifference, tmpPanel.Location.Y)
                        End If
                    End If
                End If
            Next


        End If
    End Sub


    ''' <summary>
    ''' Allocates a fresh page of iMaxButtonIndex empty buttons, with upper bound iMaxButtonIndex-1,
    ''' and numbers each one by its index.
    ''' </summary>
    Private Sub InstanceCLSButtons()
        Dim tmpIndex As Integer = 0
        ' ReDim without Preserve discards any buttons already in the array.
        ReDim glob_ButtonPage.MediaButtons(iMaxButtonIndex - 1)
        For tmpIndex = 0 To iMaxButtonIndex - 1
            glob_ButtonPage.MediaButtons(tmpIndex) = New clsMediaButton
            glob_ButtonPage.MediaButtons(tmpIndex).ButtonItemNumber = tmpIndex
        Next
    End Sub


    ''' <summary>
    ''' Passes the autosave flag. In SaveButtonPage this reaches the same ButtonPage_SaveCurrentName
    ''' call as a plain save.
    ''' </summary>
    Private Sub SaveButtonsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveButtonsToolStripMenuItem.Click
        SaveButtonPage(False, True)
    End Sub

    ''' <summary>
    ''' Save As always prompts for a name, even when the page already has one.
    ''' </summary>
    Private Sub SaveButtonPageAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveButtonPageAsToolStripMenuItem.Click
        SaveButtonPage(True)
    End Sub

    ''' <summary>
    ''' Saves under the stored page name and backs up the existing file first, so the previous
    ''' version stays on disk. A page that has never been named is sent to Save As instead, which
    ''' writes no backup.
    ''' </summary>
    Private Sub ButtonPage_SaveCurrentName()
        If glob_ButtonPage.ButtonPageName.Trim = String.Empty Then
            ButtonPage_SaveAsNewName() 'Page Has not been saved before. New Name is required before saving object
        Else
            Dim sName As String = glob_ButtonPage.ButtonPageName
            If Not String.IsNullOrEmpty(sName) Then
                Dim sFullPath As String = ButtonPage_BuildFullPath(sName).Trim
                If Not String.IsNullOrEmpty(sFullPath) Then
                    ' Order matters: the backup must copy the old file before ButtonPage_SaveXML
                    ' overwrites it.
                    ButtonPage_CreateBackup(sFullPath)
                    ButtonPage_SaveXML(sFullPath)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds MediaDir\ButtonPages\&lt;FileName&gt;.btn. For example, MediaDir "C:\Media" and
    ''' "Show" give "C:\Media\ButtonPages\Show.btn". It also appends a trailing backslash to the
    ''' shared MediaDir field itself, so later readers see the normalized value.
    ''' </summary>
    Private Function ButtonPage_BuildFullPath(ByVal FileName As String) As String
        Dim sReturn As String = ""
        If Not MediaDir.EndsWith("\") Then MediaDir = MediaDir & "\"

        sReturn = MediaDir & "ButtonPages\"
        ' A failure to create the folder is swallowed, and the path is returned regardless.
        If Not Directory.Exists(sReturn) Then
            Try
                Directory.CreateDirectory(sReturn)
            Catch ex As Exception
            End Try
        End If
        ' FileName is appended unchanged. Save As passes a name already run through
        ' CleanString4Paths, while the current-name save passes the stored page name.
        sReturn = sReturn & FileName
        sReturn = sReturn & ".btn"

        Return sReturn
    End Function

    ''' <summary>
    ''' Before an existing page file is overwritten, copies it to a sibling named
    ''' &lt;name&gt;.&lt;stamp&gt;. When no file exists, nothing is copied because there is nothing
    ''' to preserve.
    ''' </summary>
    Private Sub ButtonPage_CreateBackup(ByVal sFullPath As String)
        If File.Exists(sFullPath) Then
            Dim sDtimeStr As String = ""
            ' The stamp joins year, month, day, hour, minute and second with no padding or
            ' separators. For example, hour 9, minute 5 and second 7 contribute "957".
            sDtimeStr = sDtimeStr & Now.Date.Year.ToString.Trim
            sDtimeStr = sDtimeStr & Now.Date.Month.ToString.Trim
            sDtimeStr = sDtimeStr & Now.Date.Day.ToString.Trim
            sDtimeStr = sDtimeStr & Now.TimeOfDay.Hours.ToString.Trim
            sDtimeStr = sDtimeStr & Now.TimeOfDay.Minutes.ToString.Trim
            sDtimeStr = sDtimeStr & Now.TimeOfDay.Seconds.ToString.Trim

            Dim sBtnPageFolder As String = String.Empty
            Try
                sBtnPageFolder = Path.GetDirectoryName(sFullPath) & "\"
            Catch ex As Exception
                sBtnPageFolder = String.Empty
            End Try
            If Not String.IsNullOrEmpty(sBtnPageFolder) Then
                Dim sFileNameOnly As String = String.Empty
                Try
                    sFileNameOnly = Path.GetFileNameWithoutExtension(sFullPath)
                Catch ex As Exception
                    sFileNameOnly = Nothing
                End Try
                If Not String.IsNullOrEmpty(sFileNameOnly) Then

                    ' The backup drops the .btn extension, so beside Show.btn it appears as
                    ' "Show.<stamp>". The "Show.*" pattern in RecoverCorruptButtonPage therefore
                    ' matches both files.
                    Dim sCopyFileName As String = sBtnPageFolder & sFileNameOnly & "." & sDtimeStr
                    Dim iSuffix As Integer = 1
                    ' If that name is already taken, for example by two saves within one second,
                    ' ".1", ".2" and so on are appended until a free name is found.
                    While File.Exists(sCopyFileName)
                        sCopyFileName = sBtnPageFolder & sFileNameOnly & "." & sDtimeStr & "." & iSuffix.ToString
                        iSuffix += 1
                    End While

                    Try
                        ' Overwrite is off; a stamp already in use gets a numbered suffix. Any
                        ' failure is only logged and the save that follows still runs.
                        File.Copy(sFullPath, sCopyFileName, False)
                    Catch ex As Exception
                        If ex IsNot Nothing Then
                            If ex.Message IsNot Nothing Then
                                LOG.AddMSG("Could not create copy of current button page. " & ex.Message, True)
                            End If
                        End If
                    End Try

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Prompts for a name and saves to a new file without overwriting. If a file of that name
    ''' exists, the save stops with a message and the page name and title stay unchanged.
    ''' </summary>
    Private Sub ButtonPage_SaveAsNewName()
        Dim sNewName As String = String.Empty
        If ButtonPage_RequestNewName(sNewName) Then
            ' ButtonPage_RequestNewName returns True only with a non-empty cleaned name, so this
            ' fallback covers a name made only of spaces.
            If String.IsNullOrEmpty(sNewName.Trim) Then
                sNewName = "New Page"
            End If
            If Not String.IsNullOrEmpty(sNewName) Then
                Dim sNewPath As String = ButtonPage_BuildFullPath(sNewName).Trim
                If Not String.IsNullOrEmpty(sNewPath) Then
                    If File.Exists(sNewPath) Then
                        'New Name already exists for a button page. Also prevents Load of null button page
                        Dim dia As New diaMsgBox("A Button Page exists with that name.Please choose a different name", "Button Page Exists (Save As)", True, True, False, True, False, 1.0, diaMsgBox.FontSize.Font_16)
                        dia.ShowDialog(Me)
                        dia.Close()
                        dia.Dispose()
                        Exit Sub
                    End If
                    ' The name is set before ButtonPage_SaveXML so the serialized page carries the
                    ' new name. The title is updated after the write.
                    glob_ButtonPage.ButtonPageName = sNewName
                    ButtonPage_SaveXML(sNewPath)
                    Me.Text = glob_ButtonPage.ButtonPageName
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True with the cleaned name in sName. It returns False with sName set to "" when the
    ''' box is cancelled or cleaning leaves nothing. The suggested default is "Page_" followed by
    ''' year, month, day, hour and minute, all unpadded.
    ''' </summary>
    Private Function ButtonPage_RequestNewName(ByRef sName As String) As Boolean
        Dim bReturn As Boolean = False
        Dim sReturn As String = String.Empty
        Dim sDefaultName As String = "Page_" & Now.Year.ToString & Now.Month.ToString & Now.Day.ToString & Now.Hour.ToString & Now.Minute.ToString
        sReturn = InputBox("Enter Button Page Name", "Save Button Page", sDefaultName)
        ' InputBox returns an empty string on Cancel, so cancelling and clearing the box are
        ' handled the same way.
        If String.IsNullOrEmpty(sReturn) Then
            bReturn = False
            sName = ""
        Else
            sReturn = CleanString4Paths(sReturn)
            If Not String.IsNullOrEmpty(sReturn) Then
                bReturn = True
                sName = sReturn
            Else
                bReturn = False
                sName = ""
            End If
        End If
        Return bReturn
    End Function

    ''' <summary>
    ''' Copies the ten tab captions into the page, stamps version 1, and writes the whole
    ''' glob_ButtonPage as XML to sFullPath.
    ''' </summary>
    Private Sub ButtonPage_SaveXML(ByVal sFullPath As String)
        glob_ButtonPage.TabNames = New String() {rbtnTab1.Text, rbtnTab2.Text, rbtnTab3.Text, rbtnTab4.Text, rbtnTab5.Text, rbtnTab6.Text, rbtnTab7.Text, rbtnTab8.Text, rbtnTab9.Text, rbtnTab10.Text}
        glob_ButtonPage.ButtonPageVersion = 1
        SerializeXmlData(sFullPath, glob_ButtonPage) 'Save To New File Name
        ' Settings are written only when the path changes, compared trimmed and
        ' case-insensitively. Repeated saves to the same file therefore skip
        ' SaveGlobProgramSettings.
        If Not (glob_ProgramSettings.LastUsedBtnPage.Trim.ToLower = sFullPath.Trim.ToLower) Then
            glob_ProgramSettings.LastUsedBtnPage = sFullPath
            SaveGlobProgramSettings()
        End If

    End Sub


    'MUST RUN ONLY FROM UI THREAD / All UI manipulation must run from UI Thread.
    Public Sub SaveButtonPage(Optional ByVal SaveAs As Boolean = False, Optional ByVal bCalledByAutoSave As Boolean = False)
        If glob_AdminFeaturesLocked = False Then 'Saving a Button Page while Floating UI is triggering. Therefore while Floating UI is negaked from screen. Button Page selection is also negaked.
            If Not Me.Text.Contains(">") Then 'Pop Up Button page is displayed. Playlist is loaded into tab. Do not allow save of Popup Page. Currently looped bgv should remain to be last used Page
                If Not glob_ButtonPage Is Nothing Then 'Should never be null.
                    If Not glob_ButtonPage.MediaButtons Is Nothing Then 'Should never be null.
                        ' A page with no buttons is never written.
                        If glob_ButtonPage.MediaButtons.Length > 0 Then
                            ' Only SaveAs selects the prompting path. The autosave branch and the
                            ' final Else both call ButtonPage_SaveCurrentName, which falls back to
                            ' Save As when the page has no name.
                            If SaveAs Then
                                ButtonPage_SaveAsNewName() 'save as Page With New Name
                            ElseIf bCalledByAutoSave Then
                                ButtonPage_SaveCurrentName() 'save current name. If No ButtonPage Name Exists..Activate Save As to Set Name
                            Else
                                If SaveAs = False And bCalledByAutoSave = False Then
                                    ButtonPage_SaveCurrentName()
                                End If
                            End If
                        End If
                    End If
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Shows the search dialog modally and reads FindButtonIndex after it closes. A negative index
    ''' means no match, and nothing is highlighted.
    ''' </summary>
    Private Sub SearchToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchToolStripMenuItem.Click
        Dim frmSearch As New diaSearchMediaButtons
        frmSearch.ShowDialog(Me)
        Dim iResultIndex As Integer = frmSearch.FindButtonIndex
        If iResultIndex >= 0 Then
            SearchPanelsForButtonByIndex(iResultIndex)
        End If
    End Sub

    ''' <summary>
    ''' Scans Panel1 to Panel10 for ucMediaBtn controls whose Tag equals iIndex. Each match is
    ''' highlighted, its tab's radio button is selected, and its thumbnail is refreshed.
    ''' </summary>
    Private Sub SearchPanelsForButtonByIndex(ByVal iIndex As Integer)
        If iIndex >= 0 Then
            For i = 1 To 10 'TABS
                Dim sPanelName As String = "Panel" & i.ToString
                Dim CurPnl As Panel = Nothing
                Try
                    ' Controls.Item returns Nothing for a missing name, and a non-Panel control
                    ' throws on the cast, which is caught. Either way, that tab is skipped.
                    CurPnl = DirectCast(Me.Controls.Item(sPanelName), Panel)
                Catch ex As Exception
                    CurPnl = Nothing
                End Try
                If CurPnl IsNot Nothing Then
                    If CurPnl.Controls IsNot Nothing Then
                        Dim bIndexFoundInPage As Boolean = False
                        Dim ctl As Control = Nothing
                        For Each ctl In CurPnl.Controls
                            If ctl IsNot Nothing Then
                                Dim xmBTN As ucMediaBtn = Nothing
                                Try
                                    ' Children that are not media buttons throw
                                    ' InvalidCastException here and are skipped.
                                    xmBTN = DirectCast(ctl, ucMediaBtn)
                                Catch ex As Exception
                                    xmBTN = Nothing
                                End Try
                                If xmBTN IsNot Nothing Then 'Control isnt Nothing and is a MediaButton
                                    Dim tmpIndex As Integer = -1
                                    Try
                                        ' Tag is converted to Integer implicitly. A missing or
                                        ' non-numeric Tag becomes -1 and cannot match the
                                        ' non-negative iIndex.
                                        tmpIndex = xmBTN.Tag
                                    Catch ex As Exception
                                        tmpIndex = -1
                                    End Try
                                    If tmpIndex = iIndex Then
                                        bIndexFoundInPage = True
                                        xmBTN.Gbox.Highlighted_SearchResult = True
                                    End If
                                    If bIndexFoundInPage Then
                                        Dim tmpRadioBtn As RadioButton = Nothing
                                        Try
                                            ' Controls.Find with True also searches nested
                                            ' containers. An empty result throws on (0), which is
                                            ' caught, and the tab is then not switched.
                                            tmpRadioBtn = DirectCast(Me.Controls.Find("rbtnTab" & i, True)(0), RadioButton)
                                        Catch ex As Exception
                                            tmpRadioBtn = Nothing
                                        End Try
                                        If tmpRadioBtn IsNot Nothing Then
                                            If tmpRadioBtn.Checked = False Then
                                                tmpRadioBtn.Checked = True
                                            End If
                                        End If
                                        xmBTN.picbox_ThumbNail_Refresh()
                                        ' The flag is reset after each hit, so tab selection and
                                        ' refresh run once per matching button while the loop
                                        ' keeps checking the rest.
                                        bIndexFoundInPage = False 'Highlight A Page Once Only
                                    End If
                                End If
                            End If
                        Next

                    End If

                End If
            Next
        End If
    End Sub

    Private Sub OpenButtonPageToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenButtonPageToolStripMenuItem.Click
        ' The Boolean result is discarded; a failed open shows up only in the log.
        Call OpenButtonPage()
    End Sub

    ''' <summary>
    ''' Loads a page from AutoOpenPath or, when that is empty, from the selection dialog. Returns
    ''' True only when the page was read, validated, fitted to the UI and recorded as the last used
    ''' page.
    ''' </summary>
    Private Function OpenButtonPage(Optional ByVal AutoOpenPath As String = "") As Boolean
        Dim sSelectedPath As String = ""
        Dim bButtonPageLoaded As Boolean = False

        If AutoOpenPath = "" Then
            ' If the dialog is cancelled, sSelectedPath stays "". File.Exists then fails, and the
            ' "does not exist" message is logged.
            OpenExistingButtonPageDialog(sSelectedPath)
        Else
            sSelectedPath = AutoOpenPath
        End If

        If File.Exists(sSelectedPath) Then
            LOG.AddMSG("Opening ButtonPage " & sSelectedPath)

            ' On success glob_ButtonPage has already been replaced, so the checks below validate
            ' the new global.
            Dim bReadXMLSuccess As Boolean = DeserializeButtonPageXML(sSelectedPath)
            If bReadXMLSuccess Then

                If glob_ButtonPage Is Nothing Then
                    bButtonPageLoaded = False
                    ' Exit Function returns the function's implicit value, which is False because
                    ' nothing has been assigned to the function name.
                    Exit Function
                End If
                If glob_ButtonPage.MediaButtons Is Nothing Then
                    bButtonPageLoaded = False
                    Exit Function
                End If
                If Not glob_ButtonPage.MediaButtons.Length > 0 Then
                    bButtonPageLoaded = False
                    Exit Function
                End If
                LOG.AddMSG("ButtonPage Length = " & glob_ButtonPage.MediaButtons.Length.ToString)
                '------------------------------'ButtonPage Validated ----------------------------------------


                If glob_ButtonPage.ButtonPageName.Trim = String.Empty Then
                    ' A page saved without a name takes its name from the file; for example,
                    ' "Show.btn" gives "Show".
                    glob_ButtonPage.ButtonPageName = ExtractButtonPageNameFromFileName(sSelectedPath)
                End If

                ' The buttons are resized and published before the title is set. The path is then
                ' recorded and settings are saved unconditionally, unlike ButtonPage_SaveXML,
                ' which skips an unchanged path.
                ApplyButtonPageToMediaButtons()
                SetFrmUITextToButtonPage(sSelectedPath)
                glob_ProgramSettings.LastUsedBtnPage = sSelectedPath
                SaveGlobProgramSettings()

                bButtonPageLoaded = True
            Else
                LOG.AddMSG("ButtonPage Failed to load", True)
                bButtonPageLoaded = False
            End If
        Else
            LOG.AddMSG("Selected Button Page does not exist", True)
        End If


        Return bButtonPageLoaded

    End Function

    ''' <summary>
    ''' Counts buttons that hold media, meaning any type other than None. Nothing entries are not
    ''' counted, and a missing or empty page gives 0.
    ''' </summary>
    Private Function CountUsedButtonsInsideButtonPage() As Integer
        Dim iReturn As Integer = 0

        If glob_ButtonPage Is Nothing Then 'Should never be null.
            Return iReturn
        End If
        If glob_ButtonPage.MediaButtons Is Nothing Then 'Should never be null.
            Return iReturn
        End If
        If glob_ButtonPage.MediaButtons.Length <= 0 Then 'Should never be less.
            Return iReturn
        End If

        Dim tmpBtn As New clsMediaButton
        Dim iResult As Integer = 0

        ' The instance created for tmpBtn above is only a placeholder; For Each rebinds it to each
        ' array element.
        For Each tmpBtn In glob_ButtonPage.MediaButtons
            If Not tmpBtn Is Nothing Then
                If tmpBtn.SRC_Type <> clsMediaButton.SRCTypes.None Then
                    iResult += 1
                End If
            End If
        Next

        LOG.AddMSG("Button Page contains " & iResult.ToString & " Used buttons")
        iReturn = iResult
        Return iReturn

    End Function

    ''' <summary>
    ''' Returns the file name without folder or extension. Any exception from the path call yields
    ''' an empty string.
    ''' </summary>
    Private Function ExtractButtonPageNameFromFileName(ByVal SPath As String) As String
        Dim sReturn As String = String.Empty
        Try
            sReturn = Path.GetFileNameWithoutExtension(SPath)
        Catch ex As Exception
            sReturn = String.Empty
        End Try
        Return sReturn
    End Function

    ''' <summary>
    ''' Sets sReturnPath only when the dialog returns OK with a path that exists. Otherwise the
    ''' caller's value is left unchanged.
    ''' </summary>
    Private Sub OpenExistingButtonPageDialog(ByRef sReturnPath As String)
        Using dia As New diaExistTmpAudio
            dia.CurrentType = diaExistTmpAudio.FileType_.ButtonPage
            dia.sLastUsedButtonPage = glob_ProgramSettings.LastUsedBtnPage

            If dia.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Dim sResult As String = dia.txtSelectedTemplatePath.Text
                If File.Exists(sResult) Then
                    sReturnPath = sResult
                End If
            End If
            dia.Close()
            dia.Dispose()
        End Using
    End Sub

    ''' <summary>
    ''' Fits the loaded page to the form's capacity and shows it. Nothing happens when the page or
    ''' its array is missing.
    ''' </summary>
    Private Sub ApplyButtonPageToMediaButtons()

        If glob_ButtonPage IsNot Nothing Then
            If glob_ButtonPage.MediaButtons IsNot Nothing Then

                Dim iUsed As Integer = CountUsedButtonsInsideButtonPage()

                LOG.AddMSG("ApplyButtonPageToMediaButtons: Loaded Page Length is " & glob_ButtonPage.MediaButtons.Length & " MaxButtonIndex Allowed is " & iMaxButtonIndex.ToString & " There are " & iUsed.ToString & " Used Buttons.")


                ' Compares the page's upper bound with iMaxButtonIndex. A larger page first drops
                ' empty buttons and is then resized only if it now fits; a smaller one is only
                ' padded. A page of equal size is shown as loaded.
                If (glob_ButtonPage.MediaButtons.Length) - 1 > iMaxButtonIndex Then
                    RemoveUnusedMediaButtonsFromButtonPage()
                    ' Without this check, ReDim Preserve in AddMediaButtonsToButtonPage would cut
                    ' an array that is still too long down to 100 entries and drop used buttons.
                    If (glob_ButtonPage.MediaButtons.Length) - 1 <= iMaxButtonIndex Then
                        AddMediaButtonsToButtonPage()
                    End If

                ElseIf (glob_ButtonPage.MediaButtons.Length) - 1 < iMaxButtonIndex Then
                    'ButtonPage has less buttons than Allowed Max Button Layout
                    AddMediaButtonsToButtonPage()
                Else
                    'ButtonPage and Max buttons as Expected.Nothing to do.
                End If

                ' Runs after resizing and before publishing, so the published buttons already
                ' carry the looping flag.
                ForceLoopOnImagesInButtonPage()
                PublishMediaButtonsToUI()

            End If
        End If


    End Sub

    ''' <summary>
    ''' Sets the window title to the page name. When the page has no name, it takes the file name
    ''' and also stores it as the page name. Errors from an unusable path are swallowed and leave
    ''' the title unchanged.
    ''' </summary>
    Private Sub SetFrmUITextToButtonPage(ByVal selBTN As String)
        If glob_ButtonPage.ButtonPageName.Trim = "" Then
            Try
                If Path.GetFileNameWithoutExtension(selBTN).Trim <> "" Then
                    Me.Text = Path.GetFileNameWithoutExtension(selBTN)
                    glob_ButtonPage.ButtonPageName = Path.GetFileNameWithoutExtension(selBTN)
                End If
            Catch ex As Exception

            End Try
        Else
            Me.Text = glob_ButtonPage.ButtonPageName
        End If
    End Sub

    ''' <summary>
    ''' Resizes the array to upper bound iMaxButtonIndex, which is iMaxButtonIndex+1 entries. Every
    ''' Nothing slot is filled with a new empty button numbered by its index, and existing buttons
    ''' keep their numbers. For example, 80 entries with iMaxButtonIndex 99 become 100.
    ''' </summary>
    Private Sub AddMediaButtonsToButtonPage()
        If glob_ButtonPage IsNot Nothing Then
            If glob_ButtonPage.MediaButtons IsNot Nothing Then
                If glob_ButtonPage.MediaButtons.Length > 0 Then

                    ' ReDim Preserve also truncates when the array is longer, which is why the
                    ' caller uses this only when the upper bound is within iMaxButtonIndex.
                    ReDim Preserve glob_ButtonPage.MediaButtons(iMaxButtonIndex)

                    Dim tmpIndex As Integer = 0
                    For tmpIndex = 0 To glob_ButtonPage.MediaButtons.Length - 1
                        If glob_ButtonPage.MediaButtons(tmpIndex) Is Nothing Then
                            glob_ButtonPage.MediaButtons(tmpIndex) = New clsMediaButton
                            glob_ButtonPage.MediaButtons(tmpIndex).ButtonItemNumber = tmpIndex
                        End If
                    Next


                    LOG.AddMSG("AddMediaButtonsToButtonPage: Page Length is now " & glob_ButtonPage.MediaButtons.Length & " MaxButtons Allowed is " & iMaxButtonIndex.ToString)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shrinks an oversize page by dropping Nothing entries and empty (None) buttons, keeping
    ''' survivors in their original order and renumbering them from 0.
    ''' </summary>
    Private Sub RemoveUnusedMediaButtonsFromButtonPage()
        If glob_ButtonPage IsNot Nothing Then
            If glob_ButtonPage.MediaButtons IsNot Nothing Then
                If glob_ButtonPage.MediaButtons.Length > 0 Then


                    Dim iUsedBTNS As Integer = CountUsedButtonsInsideButtonPage()
                    ' If the used buttons alone exceed the iMaxButtonIndex+1 slots, the user is
                    ' told and the page is left untouched. It then stays oversize and is not
                    ' padded.
                    If iUsedBTNS > iMaxButtonIndex + 1 Then
                        MsgBox("Button Page being opened contains more used media buttons than can fit within this UI size.", MsgBoxStyle.OkOnly)
                        Exit Sub
                    End If

                    ' Example: 120 buttons with iMaxButtonIndex 99 give iCount 21. Because the
                    ' test below uses "<=", up to 22 empty buttons are dropped, leaving 98 if
                    ' enough are empty. The caller then pads back to 100.
                    Dim iCount As Integer = (glob_ButtonPage.MediaButtons.Length) - iMaxButtonIndex
                    If iCount > 0 Then

                        Dim tmpAL As New List(Of clsMediaButton)
                        Dim iTotalEmptyRemoved As Integer = 0
                        Dim tmpBtn As clsMediaButton

                        'Loop through buttons inside page. Leave totally empty buttons out of the result page until the removal limit is reached
                        For Each tmpBtn In glob_ButtonPage.MediaButtons
                            ' Nothing entries are always dropped and do not count toward the
                            ' removal limit.
                            If Not tmpBtn Is Nothing Then
                                If tmpBtn.SRC_Type = clsMediaButton.SRCTypes.None Then
                                    If iTotalEmptyRemoved <= iCount Then
                                        'Leave this totally empty button out of the result button page
                                        iTotalEmptyRemoved += 1
                                    Else
                                        'Removal limit reached. Keep remaining empty buttons in result page
                                        tmpAL.Add(tmpBtn)
                                    End If
                                Else
                                    tmpAL.Add(tmpBtn)
                                End If
                            End If
                        Next

                        ' If every entry was dropped, the original array is kept.
                        If tmpAL.Count > 0 Then
                            Dim tmpIndex As Integer = 0
                            Dim tmpPageButtons() As clsMediaButton = New clsMediaButton() {}
                            For Each tmpBtn In tmpAL
                                ' The array grows by one slot per kept button. ButtonItemNumber is
                                ' rewritten to the new position, so numbers match array indices.
                                ReDim Preserve tmpPageButtons(tmpPageButtons.Length)
                                tmpBtn.ButtonItemNumber = tmpIndex
                                tmpPageButtons(tmpPageButtons.Length - 1) = tmpBtn
                                tmpIndex += 1
                            Next
                            If tmpPageButtons IsNot Nothing Then
                                If tmpPageButtons.Length > 0 Then
                                    glob_ButtonPage.MediaButtons = tmpPageButtons
                                End If
                            End If
                        End If

                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows a working splash while each non-null button is passed to glob_ButtonAvailable with
    ''' False. Afterwards it applies the tab captions and refreshes the visible tab.
    ''' </summary>
    Private Sub PublishMediaButtonsToUI()
        If glob_ButtonPage IsNot Nothing Then
            If glob_ButtonPage.MediaButtons IsNot Nothing Then
                If glob_ButtonPage.MediaButtons.Length > 0 Then
                    show_working_splash()
                    Dim tmpMedia As New clsMediaButton
                    For Each tmpMedia In glob_ButtonPage.MediaButtons
                        If tmpMedia IsNot Nothing Then
                            Call glob_ButtonAvailable(tmpMedia, False)
                        End If
                    Next
                    hide_working_splash()
                    SetTabTextFromButtonPage()
                    RefreshCurrentTabOnly()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Turns on LoopMedia for every Image button whatever the file stored; other types keep their
    ''' saved setting.
    ''' </summary>
    Private Sub ForceLoopOnImagesInButtonPage()
        If glob_ButtonPage IsNot Nothing Then
            If glob_ButtonPage.MediaButtons IsNot Nothing Then
                If glob_ButtonPage.MediaButtons.Length > 0 Then
                    Dim tmpBTN As clsMediaButton
                    For Each tmpBTN In glob_ButtonPage.MediaButtons
                        If Not tmpBTN Is Nothing Then
                            If tmpBTN.SRC_Type = clsMediaButton.SRCTypes.Image Then
                                tmpBTN.LoopMedia = True
                            End If
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies each stored tab name to rbtnTab1, rbtnTab2 and so on, in order. Returns True whenever
    ''' TabNames exists, even if some tabs failed.
    ''' </summary>
    Private Function SetTabTextFromButtonPage() As Boolean
        Dim bReturn As Boolean = False
        Dim tmpIndex As Integer = 0
        If Not glob_ButtonPage Is Nothing Then
            If Not glob_ButtonPage.TabNames Is Nothing Then
                For tmpIndex = 0 To glob_ButtonPage.TabNames.Length - 1
                    Dim bErrorOccured As Boolean = False
                    Dim sErrorMsg As String = String.Empty

                    Try
                        ' A name with no matching rbtnTab control makes Find return an empty
                        ' array, so (0) throws; a Nothing name throws on ToString. Either error is
                        ' logged, and the next tab is still tried.
                        Dim tmpRB As RadioButton = DirectCast(MyBase.Controls.Find("rbtnTab" & (tmpIndex + 1), True)(0), RadioButton)
                        If tmpRB IsNot Nothing Then
                            tmpRB.Text = glob_ButtonPage.TabNames(tmpIndex).ToString()
                            ' Update repaints the radio button at once rather than waiting for the
                            ' message loop.
                            tmpRB.Update()
                        End If
                    Catch ex As Exception
                        bErrorOccured = True
                        If ex IsNot Nothing Then
                            If ex.Message IsNot Nothing Then
                                sErrorMsg = ex.Message
                            End If
                        End If
                    End Try
                    If bErrorOccured Then
                        LOG.AddMSG(sErrorMsg, True)
                    End If
                Next
                bReturn = True
            Else
                bReturn = False
            End If
        Else
            bReturn = False
        End If
        Return bReturn
    End Function

#Region "   XML ButtonPage Backup Functions"

    ''' <summary>
    ''' Using Button name identificator. FullPath should be treated without an extension due to versioning. Retrieve all button version paths
    ''' Wrapped with Top 5 Recent Most Recent ButtonPages
    ''' </summary>
    ''' <param name="sFullPath">C:\Root\MediaDir\ButtonPages and Name</param>
    ''' <remarks></remarks>
    Private Sub RecoverCorruptButtonPage(ByVal sFullPath As String)
        If File.Exists(sFullPath) Then
            Dim sNameNoExt As String = String.Empty
            Try
                sNameNoExt = Path.GetFileNameWithoutExtension(sFullPath)
            Catch ex As Exception
                sNameNoExt = String.Empty
            End Try
            If Not String.IsNullOrEmpty(sNameNoExt) Then
                Dim sDirectoryPath As String = String.Empty
                Try
                    sDirectoryPath = Path.GetDirectoryName(sFullPath)
                Catch ex As Exception
                    sDirectoryPath = String.Empty
                End Try
                If Not String.IsNullOrEmpty(sDirectoryPath) Then
                    Dim DirInfo As System.IO.DirectoryInfo = Nothing
                    Try
                        DirInfo = New IO.DirectoryInfo(sDirectoryPath)
                    Catch ex As Exception
                        DirInfo = Nothing
                    End Try
                    If DirInfo IsNot Nothing Then
                        'Search within button page directory for all buttons with name similar to sFullPath
                        Dim sFilesRelatedByName() As String = Nothing
                        Try
                            ' Matches "<name>.*" in the page folder, which covers the .btn file
                            ' and its "<name>.<stamp>" backups. Results are ordered by newest
                            ' LastWriteTime first, and at most five full paths are kept.
                            sFilesRelatedByName = (From strPath In DirInfo.GetFiles(sNameNoExt & ".*") Order By strPath.LastWriteTime Descending Select strPath.FullName).Take(5).ToArray
                        Catch ex As Exception
                            sFilesRelatedByName = Nothing
                        End Try
                        If sFilesRelatedByName IsNot Nothing Then
                            If sFilesRelatedByName.Length > 1 Then 'if more than one path


                                Dim tmpIndex As Integer = 0
                                For tmpIndex = 0 To sFilesRelatedByName.Length - 1

                                Next

                            End If
                        End If

                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Reads the file into a new clsButtonPage. glob_ButtonPage is replaced only when the read
    ''' succeeds and the page has at least one button. On any failure the current page stays in
    ''' memory and False is returned.
    ''' </summary>
    Private Function DeserializeButtonPageXML(ByVal sPath As String) As Boolean
        If Not File.Exists(sPath) Then
            Return False
        Else
            Dim bError As Boolean = False
            Dim tmpBtnPage As New clsButtonPage

            If Not DeSerializeXmlData(sPath, tmpBtnPage) Then 'Deserialization Failure. ie Xml is corrupted or has no data
                Return False
            Else
                bError = False
                If bError = False Then
                    If Not tmpBtnPage Is Nothing Then
                        If tmpBtnPage.MediaButtons.Length <= 0 Then  'No media Buttons in Button Page. Corrupted File
                            bError = True
                        Else

                            glob_ButtonPage = tmpBtnPage
                        End If
                    Else
                        bError = True
                    End If
                End If
                If bError = False Then
                    Return True
                Else
                    Return False
                End If
            End If
        End If

    End Function

#End Region

    ''' <summary>
    ''' After confirmation, hard-cuts background and foreground clips and hides the bug on every
    ''' display that has a player control. It then opens the 3D surfaces setup modally.
    ''' </summary>
    Private Sub PlayerWindowToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlayerWindowToolStripMenuItem.Click
        Dim dr As System.Windows.Forms.DialogResult
        Using dia As New diaMsgBox("Running Clips will be stopped before entering player setup. CONTINUE?", "Stop Clips?", True, True, False, True, False, 1.0, diaMsgBox.FontSize.Font_16)
            dr = dia.ShowDialog(Me)
            dia.Close()
            dia.Dispose()
        End Using

        ' Both OK and Yes count as consent; any other result leaves playback running.
        If dr = DialogResult.OK Or dr = DialogResult.Yes Then
            Dim tmpInt As Integer = 0
            If Not Displays Is Nothing Then
                For tmpInt = 0 To Displays.Length - 1
                    ' Guards against ucPlayCntrl being shorter than Displays.
                    If ucPlayCntrl.Length > tmpInt Then
                        If Not ucPlayCntrl(tmpInt) Is Nothing Then
                            ucPlayCntrl(tmpInt).Locked = False
                            ucPlayCntrl(tmpInt).BG_StopTo = uc_PlayCntrl.StopClipMethod.Cut
                            ucPlayCntrl(tmpInt).StopBGV(False)

                            ucPlayCntrl(tmpInt).FG_StopTo = uc_PlayCntrl.StopClipMethod.Cut
                            ucPlayCntrl(tmpInt).StopFGV(False)
                            ucPlayCntrl(tmpInt).Hide_FGBug(False)
                        End If
                    End If
                Next
            End If

            If Not Me Is Nothing Then
                If Not Me.IsDisposed Then
                    ' Clips are stopped before this check, so with admin features locked playback
                    ' still stops but the setup form is not shown.
                    If glob_AdminFeaturesLocked = False Then
                        MyBase.AddOwnedForm(frm3DSurfaces)
                        frm3DSurfaces.ShowDialog(Me)
                        ' The owner link is removed before the form is disposed.
                        MyBase.RemoveOwnedForm(frm3DSurfaces)
                        frm3DSurfaces.Dispose()
                        ' When bRestartNeeded is set after the dialog closes, the main form is
                        ' closed.
                        If bRestartNeeded Then
                            Me.Close()
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the SDI output settings modally only while admin features are unlocked. Afterwards the
    ''' main form is closed when bRestartNeeded is set.
    ''' </summary>
    Private Sub SDIPlayoutConfigurationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SDIPlayoutConfigurationToolStripMenuItem.Click
        If glob_AdminFeaturesLocked = False Then
            Using diaSdi As New diaSDIOutputSettings
                diaSdi.ShowDialog(Me)
                diaSdi.Close()
                If bRestartNeeded Then
                    Me.Close()
                End If
            End Using
        End If
    End Sub


End Class
