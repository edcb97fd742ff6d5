''' <summary>
''' Splash form that composes a status text (version, hardware and software support expiry, a
''' temporary-license warning and a new-version notice), writes it to a label, and hands the write
''' to the UI thread when called from another thread; on Shown it picks the background image by the
''' mini-mode setting.
''' </summary>
Public NotInheritable Class splsh_Launchpad
    Public Sub RefreshMe()
        Dim strToadd As String
        strToadd = ""
        strToadd += "Launchpad by ObraVia Version: " & Application.ProductVersion & vbNewLine
        strToadd += "Hardware Support Expires: " & glob_ProgramSettings.HardwareWarrantyDate.ToUpper & vbNewLine
        strToadd += "Software Support Expires: " & glob_ProgramSettings.SoftwareWarrantyDate.ToUpper & vbNewLine
        If glob_ProgramSettings.SoftwareTempLicense <> "" Then
            strToadd += "<<<<<<<< TEMPORARY LICENSE WARNING >>>>>>>>" & vbNewLine
            strToadd += "LICENSE WILL EXPIRE " & glob_ProgramSettings.SoftwareTempLicense & vbNewLine
        End If
        If Not glob_ProgramSettings Is Nothing Then
            If Not glob_ProgramSettings.CurrentReleaseVersion Is Nothing Then
                If glob_ProgramSettings.CurrentReleaseVersion.Trim <> "" Then
                    ' The notice appears whenever the strings differ after trimming and case
                    ' folding, for example "2.1.0" against "2.0.5" in either direction, not only
                    ' when the release is newer.
                    If glob_ProgramSettings.CurrentReleaseVersion.Trim.ToUpper <> Application.ProductVersion.Trim.ToUpper Then
                        strToadd += vbNewLine & "A New Version is Available - Please Contact ObraVia" & vbNewLine
                    End If
                End If
            End If
        End If

        ' From another thread the text is posted without Update, so RefreshMe may return before
        ' the label changes.
        If slbl_Splsh_Txt.InvokeRequired Then
            Me.SetLabelText_ThreadSafe(slbl_Splsh_Txt, strToadd)
        Else
            slbl_Splsh_Txt.Text = strToadd
            slbl_Splsh_Txt.Update()
        End If
        strToadd = Nothing
    End Sub
    Public Delegate Sub SetLabelText_Delegate(ByVal Label As Label, ByVal text As String)
    Private Sub SetLabelText_ThreadSafe(ByVal Label As Label, ByVal text As String)
        If Label.InvokeRequired Then
            Dim d As New SetLabelText_Delegate(AddressOf SetLabelText_ThreadSafe)
            ' BeginInvoke re-runs this method on the UI thread, where the else branch sets the
            ' text.
            Me.BeginInvoke(d, New Object() {Label, text})
        Else
            Label.Text = text
        End If
    End Sub
    Sub New()
        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    Private Sub splsh_Launchpad_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        If glob_ProgramSettings.MiniMode Then
            Me.BackgroundImage = My.Resources.SplashScreen_MINI
        Else
            Me.BackgroundImage = My.Resources.SplashScreen_PRO
        End If
    End Sub
End Class
