''' <summary>
''' Edits a command that starts an external program, made up of the executable path, arguments and
''' window style, and saves it as XML under the media folder. On OK, BuildClass copies the controls
''' into a clsStartProcess and SaveCMDtoXML writes it. After a successful write, SaveCMDtoXML calls
''' PublishNewButton, which creates a media button for that file if a slot index was set.
''' LoadExisting fills the controls from a saved file and remembers its path, so a later save
''' overwrites that file instead of asking for a name. The bSaveFailed flag tells the OK handler
''' whether the save went wrong.
''' </summary>
Public Class diaStartProcess

    ''' <summary>
    ''' -255 means no button slot, and PublishNewButton returns at once while this holds; a caller
    ''' must set a real index before the dialog saves for a button to be created.
    ''' </summary>
    Public _uiMediaBtnIndex As Integer = -255

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim cmd As New clsStartProcess

        'Extract the items
        BuildClass(cmd)

        ' Save the contents to XML
        bSaveFailed = False
        SaveCMDtoXML(cmd)
        If bSaveFailed Then Exit Sub

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub BuildClass(ByRef ext As clsStartProcess)
        With ext
            .Arguments = txtArg.Text
            .FilePath = txtExePath.Text

            ' Window style
            If rbtnNormal_0.Checked = True Then
                ext.WindowStyle = ProcessWindowStyle.Normal
            ElseIf rbtnHidden_1.Checked = True Then
                ext.WindowStyle = ProcessWindowStyle.Hidden
            ElseIf rbtnMinimized_2.Checked = True Then
                ext.WindowStyle = ProcessWindowStyle.Minimized
            ElseIf rbtnMaximized_3.Checked = True Then
                ext.WindowStyle = ProcessWindowStyle.Maximized
            Else
                ' If no radio button is checked, the style falls back to Hidden.
                ext.WindowStyle = ProcessWindowStyle.Hidden
            End If
        End With

    End Sub

    ''' <summary>
    ''' Empty means a new command, for which the user is asked for a name; otherwise this is the
    ''' path LoadExisting was given.
    ''' </summary>
    Private sExistingFileLoaded As String = ""
    Private bSaveFailed As Boolean = False
    Private Sub SaveCMDtoXML(ByRef extCMD As clsStartProcess)
        Dim bError As Boolean
        Dim sName As String = sExistingFileLoaded.Trim

        ' Get the file name
        If sName.Trim = "" Then sName = InputBox("Command name", "Save as..")
        sName = sName.Trim

        If sName.Trim <> "" Then
            ' MediaDir is a shared variable and is changed in place, so every later concatenation
            ' with it gets the separator.
            If MediaDir.EndsWith("\") = False Then MediaDir &= "\"

            ' Create the folder on demand
            If IO.Directory.Exists(MediaDir & "ExternalCmds\") = False Then
                ' A failure sets both flags, so the file is not written and the OK handler keeps
                ' the dialog open.
                Try : IO.Directory.CreateDirectory(MediaDir & "ExternalCmds\")
                Catch ex As Exception : bError = True : bSaveFailed = True : MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Save failed") : End Try
            End If

            If bError = False Then
                Dim sFullFilePath As String

                ' If it's an existing file then overwrite it. 
                If sExistingFileLoaded = "" Then
                    ' For example, MediaDir "D:\Media\" and name "Intro" give
                    ' "D:\Media\ExternalCmds\Intro.prc".
                    sFullFilePath = MediaDir & "ExternalCmds\" & sName & ".prc"
                Else
                    sFullFilePath = sExistingFileLoaded
                End If

                ' ••••••••••••••••••
                ' Save to file. 
                Try
                    SerializeXmlData(sFullFilePath, extCMD)
                    If Me Is Nothing Or Me.IsDisposed Then Exit Sub
                    Dim md As New diaMsgBox("External Command Saved", _
                                            "Save Success", _
                                            True, True, False, True, False, _
                                            1.0, diaMsgBox.FontSize.Font_16)
                    md.ShowDialog(Me)
                    If md IsNot Nothing Then md.Dispose()

                    ' Reached only after serialization succeeds; an exception here or in the
                    ' message box is also caught below and marks the save as failed.
                    PublishNewButton(sFullFilePath)

                    ' The dialog closes here, before btnOK_Click sets DialogResult to OK.
                    Me.Close()
                Catch ex As Exception : bError = True : bSaveFailed = True : MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Save failed") : End Try

            End If


        End If


    End Sub


    ' ••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••
    ' Publish a new button
    ' ••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••
    Private Sub PublishNewButton(ByVal sPath As String)
        If _uiMediaBtnIndex = -255 Then Exit Sub

        Dim mBtn As New clsMediaButton

        mBtn.ButtonItemNumber = _uiMediaBtnIndex
        mBtn.SRC_Type = clsMediaButton.SRCTypes.StartProcess
        mBtn.SRC_Path = sPath

        ' Special
        mBtn.ThumbnailPath = "PRC"
        mBtn.VideoDestination = "PRC"

        ' Some common properties 
        mBtn.LoopMedia = glob_ProgramSettings.Clip_Behaviour.LoopMedia
        mBtn.TransitionName = glob_ProgramSettings.Clip_Behaviour.TransitionName
        mBtn.TransitionCurve = glob_ProgramSettings.Clip_Behaviour.TransitionCurve
        mBtn.TransitionDuration = glob_ProgramSettings.Clip_Behaviour.TransitionDuration
        mBtn.ClipStopMethod = glob_ProgramSettings.Clip_Behaviour.ClipStopMethod

        ' Add GUID
        If mBtn.ButtonGUID.Trim = "" Then mBtn.ButtonGUID = Guid.NewGuid.ToString

        ' Hands the finished button to glob_ButtonAvailable, then redraws only the current tab so
        ' the button shows.
        glob_ButtonAvailable(mBtn, True)
        frmUI.RefreshCurrentTabOnly()

        mBtn = Nothing

    End Sub

    Sub LoadExisting(ByVal sPath As String)
        sPath = sPath.Trim
        If sPath = "" Then Exit Sub
        If IO.File.Exists(sPath) = False Then Exit Sub

        ' Recorded before deserializing, so a later save overwrites this path even when reading
        ' the file fails.
        sExistingFileLoaded = sPath

        Dim cmd As New clsStartProcess
        If DeSerializeXmlData(sPath, cmd) = False Then Exit Sub
        If cmd Is Nothing Then Exit Sub

        ' Fill in the dialogue
        With cmd
            txtExePath.Text = .FilePath
            txtArg.Text = .Arguments

            ' Any other style leaves the radio buttons as they were.
            Select Case .WindowStyle
                Case ProcessWindowStyle.Hidden : rbtnHidden_1.Checked = True
                Case ProcessWindowStyle.Maximized : rbtnMaximized_3.Checked = True
                Case ProcessWindowStyle.Minimized : rbtnMinimized_2.Checked = True
                Case ProcessWindowStyle.Normal : rbtnNormal_0.Checked = True
            End Select


        End With


    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnOpenExe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenExe.Click
        Dim iResult As DialogResult = _OpenFileDialog.ShowDialog(Me)
        If iResult = DialogResult.OK Or iResult = DialogResult.Yes Then
            Dim sName As String = _OpenFileDialog.FileName
            txtExePath.Text = sName
        End If
    End Sub

    Private Sub diaStartProcess_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        _OpenFileDialog.Filter = "Executable Files|*.exe;*.bat"
        _OpenFileDialog.ShowHelp = True
        ' Multiselect is on, but btnOpenExe_Click reads only FileName, which is the first selected
        ' file.
        _OpenFileDialog.Multiselect = True
        _OpenFileDialog.AutoUpgradeEnabled = False
        _OpenFileDialog.InitialDirectory = "C:\"
        _OpenFileDialog.RestoreDirectory = True
    End Sub

    Private Sub btnTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTest.Click
        ' Runs the typed path and arguments at once without saving, always in Normal style
        ' whatever radio button is checked.
        glob_StartExternalProcess(txtExePath.Text.Trim, txtArg.Text.Trim, ProcessWindowStyle.Normal)
    End Sub
End Class
