''' <summary>
''' Splash form that builds a multi-line status text and shows it in a label. The text holds the
''' running version, the hardware and software support expiry dates, any temporary-license warning,
''' and a new-version notice. It reads all of this from the shared glob_ProgramSettings. A newer
''' release is only reported when the configured release version has the same major and minor parts
''' as the running version and a higher build, or an equal build and a higher revision. RefreshMe
''' can be called from any thread; a call off the UI thread is passed to the form's thread through
''' SetLabelText_ThreadSafe. The Shown handler picks the background image from the configured model.
''' </summary>
Public NotInheritable Class splsh_Launchpad

    Public Sub RefreshMe()
        Dim sTmp As String = ""
        sTmp &= "Launchpad by ObraVia Version: " & Application.ProductVersion & vbNewLine
        sTmp &= "Hardware Support Expires: " & glob_ProgramSettings.HardwareWarrantyDate.ToUpper & vbNewLine
        sTmp &= "Software Support Expires: " & glob_ProgramSettings.SoftwareWarrantyDate.ToUpper & vbNewLine
        ' Any non-empty temporary license value adds two warning lines, and that value is shown as
        ' the expiry.
        If glob_ProgramSettings.SoftwareTempLicense <> "" Then
            'a temporary license is installed
            sTmp &= "<<<<<<<< TEMPORARY LICENSE WARNING >>>>>>>>" & vbNewLine
            sTmp &= "LICENSE WILL EXPIRE " & glob_ProgramSettings.SoftwareTempLicense & vbNewLine
        End If

        ' Enters only when the release version is non-blank and differs from ProductVersion after
        ' trimming and upper-casing. Being different does not prove it is newer, so the parts are
        ' compared below.
        If glob_ProgramSettings IsNot Nothing _
                AndAlso glob_ProgramSettings.CurrentReleaseVersion IsNot Nothing AndAlso glob_ProgramSettings.CurrentReleaseVersion.Trim <> "" _
                AndAlso glob_ProgramSettings.CurrentReleaseVersion.Trim.ToUpper <> Application.ProductVersion.Trim.ToUpper Then
            'there is a newer release available than the one we are running for the same Major and Minor version.
            'Lets see if its valid.
            Dim bNewer_Avail As Boolean = False
            ' A release version with no dot cannot be compared, so bNewer_Avail stays False and no
            ' notice is added.
            If glob_ProgramSettings.CurrentReleaseVersion.Contains(".") = True Then
                Dim aCurRelVerSplit() As String = Nothing
                Try
                    aCurRelVerSplit = glob_ProgramSettings.CurrentReleaseVersion.Split(".")
                Catch ex As Exception
                    aCurRelVerSplit = Nothing
                End Try
                Dim aProdAppVerSplit() As String = Nothing
                Try
                    aProdAppVerSplit = Application.ProductVersion.ToString.Trim.Split(".")
                Catch ex As Exception
                    aProdAppVerSplit = Nothing
                End Try
                If aCurRelVerSplit IsNot Nothing And aProdAppVerSplit IsNot Nothing AndAlso _
                        aCurRelVerSplit.Length = 4 AndAlso aProdAppVerSplit.Length = 4 AndAlso _
                        aCurRelVerSplit(0) IsNot Nothing AndAlso Not String.IsNullOrEmpty(aCurRelVerSplit(0)) AndAlso _
                        aCurRelVerSplit(1) IsNot Nothing AndAlso Not String.IsNullOrEmpty(aCurRelVerSplit(1)) AndAlso _
                        aCurRelVerSplit(2) IsNot Nothing AndAlso Not String.IsNullOrEmpty(aCurRelVerSplit(2)) AndAlso _
                        aCurRelVerSplit(3) IsNot Nothing AndAlso Not String.IsNullOrEmpty(aCurRelVerSplit(3)) AndAlso _
                        aProdAppVerSplit(0) IsNot Nothing AndAlso Not String.IsNullOrEmpty(aProdAppVerSplit(0)) AndAlso _
                        aProdAppVerSplit(1) IsNot Nothing AndAlso Not String.IsNullOrEmpty(aProdAppVerSplit(1)) AndAlso _
                        aProdAppVerSplit(2) IsNot Nothing AndAlso Not String.IsNullOrEmpty(aProdAppVerSplit(2)) AndAlso _
                        aProdAppVerSplit(3) IsNot Nothing AndAlso Not String.IsNullOrEmpty(aProdAppVerSplit(3)) AndAlso _
                        aProdAppVerSplit(0).Trim = aCurRelVerSplit(0).Trim And aProdAppVerSplit(1).Trim = aCurRelVerSplit(1).Trim Then
                    'Major + Minor version numbers are the same, compare the build numbers
                    Dim nAppBNum As Integer = -1
                    ' A part that doesn't parse becomes -1, which fails the >= 0 test below, so a
                    ' non-numeric build is never counted as newer.
                    If Not Integer.TryParse(aProdAppVerSplit(2), nAppBNum) Then nAppBNum = -1
                    Dim nReleaseBNum As Integer = -1
                    If Not Integer.TryParse(aCurRelVerSplit(2), nReleaseBNum) Then nReleaseBNum = -1
                    If nAppBNum >= 0 And nReleaseBNum >= 0 AndAlso nReleaseBNum > nAppBNum Then
                        'Release Build Number is newer than App Build Number
                        bNewer_Avail = True
                    End If
                    'Compare Revisions if build numbers are the same
                    If Not bNewer_Avail AndAlso nAppBNum = nReleaseBNum Then
                        Dim nAppRNum As Integer = -1
                        If Not Integer.TryParse(aProdAppVerSplit(3), nAppRNum) Then nAppRNum = -1
                        Dim nReleaseRNum As Integer = -1
                        If Not Integer.TryParse(aCurRelVerSplit(3), nReleaseRNum) Then nReleaseRNum = -1
                        If nAppRNum >= 0 And nReleaseRNum >= 0 AndAlso nReleaseRNum > nAppRNum Then
                            'Release revision number is newer than the App revision number
                            bNewer_Avail = True
                        End If
                    End If
                End If
            End If
            If bNewer_Avail Then
                sTmp &= vbNewLine & "A New Version is Available - Please Contact ObraVia" & vbNewLine
            End If
        End If

        ' Off the UI thread the text is posted to the form's thread. On the UI thread it is set
        ' directly, and Update repaints the label at once, so the text shows even if the UI thread
        ' stays busy.
        If slbl_Splsh_Txt.InvokeRequired = True Then
            SetLabelText_ThreadSafe(slbl_Splsh_Txt, sTmp)
        Else
            slbl_Splsh_Txt.Text = sTmp
            slbl_Splsh_Txt.Update()
        End If
        sTmp = Nothing
    End Sub

    ''' <summary>
    ''' Has the same signature as SetLabelText_ThreadSafe so that method can be wrapped and
    ''' marshalled.
    ''' </summary>
    Delegate Sub SetLabelText_Delegate(ByVal [Label] As Label, ByVal [text] As String)
    ''' <summary>
    ''' Re-enters itself on the form's thread, where InvokeRequired is false and the Else branch
    ''' assigns the text. BeginInvoke returns without waiting, so the text may appear after
    ''' RefreshMe returns. If posting throws, the exception is swallowed and that update is lost.
    ''' </summary>
    Private Sub SetLabelText_ThreadSafe(ByVal [Label] As Label, ByVal [text] As String)
        If [Label].InvokeRequired = True Then
            Dim d As New SetLabelText_Delegate(AddressOf SetLabelText_ThreadSafe)
            Try
                Me.BeginInvoke(d, New Object() {[Label], [text]})
            Catch ex As Exception
                'catch no errors
            End Try
        Else
            [Label].Text = [text]
        End If
    End Sub

    ''' <summary>
    ''' InitializeComponent creates slbl_Splsh_Txt, so it must run before RefreshMe is used.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub splsh_Launchpad_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' The MINI model gets the MINI image; every other model value falls through to the PRO
        ' image.
        If glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.MINI Then
            Me.BackgroundImage = My.Resources.SplashScreen_MINI
        Else
            Me.BackgroundImage = My.Resources.SplashScreen_PRO
        End If
    End Sub
End Class
