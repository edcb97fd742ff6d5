''' <summary>
''' Edits an external command (executable path, arguments and window style), saves it as an XML
''' ".prc" file under the "ExternalCmds" folder of MediaDir, and can register a new StartProcess
''' media button that points at that file. LoadExisting fills the controls from a saved file and
''' makes later saves overwrite that file instead of asking for a name. OK builds a clsStartProcess
''' from the controls and saves it, and the dialog closes with OK unless the save threw. Test
''' launches the typed command at once, without saving it.
''' </summary>
Public Class diaStartProcess
    ''' <summary>
    ''' -255 means no button slot was given, and PublishNewButton then does nothing.
    ''' </summary>
    Public _uiMediaBtnIndex As Integer = -255
    ''' <summary>
    ''' Set by LoadExisting. When it is not empty, saves go to this path and no name is asked for.
    ''' </summary>
    Private sExistingFileLoaded As String = ""
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim extCmd As New clsStartProcess
        BuildClass(extCmd)
        ' Reset before each save so that a failure on an earlier attempt cannot keep the dialog
        ' open.
        bSaveFailed = False
        SaveCMDtoXML(extCmd)
        If bSaveFailed Then Exit Sub
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' The radio buttons are tested in order, and if none is checked the style falls back to
    ''' Hidden.
    ''' </summary>
    Private Sub BuildClass(ByRef ext As clsStartProcess)
        With ext
            .Arguments = txtArg.Text
            .FilePath = txtExePath.Text
        End With
        If rbtnNormal_0.Checked Then
            ext.WindowStyle = ProcessWindowStyle.Normal
        ElseIf rbtnHidden_1.Checked Then
            ext.WindowStyle = ProcessWindowStyle.Hidden
        ElseIf rbtnMinimized_2.Checked Then
            ext.WindowStyle = ProcessWindowStyle.Minimized
        ElseIf rbtnMaximized_3.Checked Then
            ext.WindowStyle = ProcessWindowStyle.Maximized
        Else
            ext.WindowStyle = ProcessWindowStyle.Hidden
        End If
    End Sub

    ''' <summary>
    ''' Set only in the Catch of SaveCMDtoXML and read by btnOK_Click right after the save.
    ''' </summary>
    Private bSaveFailed As Boolean = False
    Private Sub SaveCMDtoXML(ByRef extCMD As clsStartProcess)
        Dim sFileName As String = sExistingFileLoaded.Trim
        If sFileName.Trim = "" Then
            ' A cancelled or blank name skips the save entirely, yet bSaveFailed stays False, so
            ' the OK handler still closes the dialog with OK.
            sFileName = InputBox("Command name", "Save as..")
        End If
        If sFileName.Trim <> "" Then
            ' This appends a backslash to the shared MediaDir value itself, not to a local copy.
            If Not MediaDir.EndsWith("\") Then MediaDir &= "\"
            If Not IO.Directory.Exists(MediaDir & "ExternalCmds\") Then
                IO.Directory.CreateDirectory(MediaDir & "ExternalCmds\")
            End If

            Dim sSaveAs As String
            If sExistingFileLoaded = "" Then
                ' The typed name becomes the file name, so "Lights" is saved as MediaDir &
                ' "ExternalCmds\Lights.prc".
                sSaveAs = MediaDir & "ExternalCmds\" & sFileName & ".prc"
            Else
                sSaveAs = sExistingFileLoaded
            End If
            ' A failure here shows its message: no success box appears, no button is published
            ' and the dialog stays open.
            Try
                SerializeXmlData(sSaveAs, extCMD)

                If Me Is Nothing Or Me.IsDisposed Then
                    Exit Sub
                End If
                Dim diaEnd As New diaMsgBox("External Command Saved", "Save Success", True, True, False, True, False, 1.0)
                diaEnd.ShowDialog(Me)
                If diaEnd IsNot Nothing Then diaEnd.Dispose()
                ' The button is published only after the success box has closed, and then the form
                ' closes.
                PublishNewButton(sSaveAs)
                Me.Close()

            Catch ex As Exception
                bSaveFailed = True : MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Save failed")
            End Try
        End If
    End Sub

    Private Sub PublishNewButton(ByVal sPath As String)
        If _uiMediaBtnIndex = -255 Then Exit Sub
        Dim extBtn As New clsMediaButton
        extBtn.ButtonItemNumber = _uiMediaBtnIndex
        With extBtn
            .SRC_Type = clsMediaButton.SRCTypes.StartProcess
            .SRC_Path = sPath
            .ThumbnailPath = "PRC"
            .VideoDestination = "PRC"
            ' Loop and transition settings are copied from the global clip behaviour defaults.
            .LoopMedia = glob_ProgramSettings.Clip_Behaviour.LoopMedia
            .TransitionName = glob_ProgramSettings.Clip_Behaviour.TransitionName
            .TransitionCurve = glob_ProgramSettings.Clip_Behaviour.TransitionCurve
            .TransitionDuration = glob_ProgramSettings.Clip_Behaviour.TransitionDuration
            .ClipStopMethod = glob_ProgramSettings.Clip_Behaviour.ClipStopMethod
        End With
        ' A new GUID is assigned only when the button has none.
        If extBtn.ButtonGUID.Trim = "" Then extBtn.ButtonGUID = System.Guid.NewGuid.ToString()

        glob_ButtonAvailable(extBtn, True)
        extBtn = Nothing
    End Sub

    Public Sub LoadExisting(ByVal sPath As String)
        sPath = sPath.Trim
        ' A blank path or a missing file returns without changing any state.
        If sPath = "" Then Exit Sub
        If Not System.IO.File.Exists(sPath) Then Exit Sub
        ' This is recorded before reading, so even if deserializing fails, later saves still
        ' target this path.
        sExistingFileLoaded = sPath
        Dim tmpext As New clsStartProcess
        Dim reader As System.IO.StreamReader = Nothing
        Dim serializer As System.Xml.Serialization.XmlSerializer = Nothing
        Try
            serializer = New System.Xml.Serialization.XmlSerializer(tmpext.GetType)
            reader = New System.IO.StreamReader(sPath)
            tmpext = CType(serializer.Deserialize(reader), clsStartProcess)
            reader.Close()
            reader.Dispose()
        Catch ex As Exception
            If reader IsNot Nothing Then reader.Dispose()
            LOG.AddMSG("Error Deserializing External Process Info: " & ex.Message, True)
            Exit Sub
        End Try
        If Not tmpext Is Nothing Then
            txtExePath.Text = tmpext.FilePath
            txtArg.Text = tmpext.Arguments
            ' A style outside these four cases leaves the radio buttons as they were.
            Select Case tmpext.WindowStyle
                Case ProcessWindowStyle.Normal
                    rbtnNormal_0.Checked = True
                Case ProcessWindowStyle.Hidden
                    rbtnHidden_1.Checked = True
                Case ProcessWindowStyle.Maximized
                    rbtnMaximized_3.Checked = True
                Case ProcessWindowStyle.Minimized
                    rbtnMinimized_2.Checked = True
            End Select
        End If
        reader = Nothing
        serializer = Nothing
        tmpext = Nothing
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    Private Sub btnOpenExe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenExe.Click

        ' Multiselect is on, but only FileName is used, which is the first selected file.
        Dim openExe As DialogResult = _OpenFileDialog.ShowDialog(Me)
        If openExe = Windows.Forms.DialogResult.OK Or openExe = Windows.Forms.DialogResult.Yes Then
            Dim sPath As String = _OpenFileDialog.FileName
            txtExePath.Text = sPath
        End If
    End Sub

    Private Sub diaStartProcess_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        _OpenFileDialog.Filter = "Executable Files|*.exe;*.bat"
        _OpenFileDialog.ShowHelp = True
        _OpenFileDialog.Multiselect = True
        _OpenFileDialog.AutoUpgradeEnabled = False
        _OpenFileDialog.InitialDirectory = "C:\"
        _OpenFileDialog.RestoreDirectory = True
    End Sub

    Private Sub btnTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTest.Click
        ' The test always runs maximized through the shell and ignores the chosen window style. A
        ' failure is only logged.
        Dim prc As New Process
        With prc.StartInfo
            .FileName = txtExePath.Text
            .Arguments = txtArg.Text
            .UseShellExecute = True
            .WindowStyle = ProcessWindowStyle.Maximized
        End With
        Try
            prc.Start()
        Catch ex As Exception
            LOG.AddMSG("Error Starting External Process: " & ex.Message, True)
        End Try
    End Sub
End Class
