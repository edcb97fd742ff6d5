' Loads a saved button page from XML into the shared glob_ButtonPage and runs the media-button
' grid's right-click menu: clearing, pasting, moving and relabelling buttons, plus callbacks that
' write loop, bug and transition settings back into glob_ButtonPage.MediaButtons. Button data
' comes from the XML file or the clipboard as clsMediaButton instances, which are passed to
' glob_ButtonAvailable to refresh the matching on-screen button. One integer index ties the array
' slot, ButtonItemNumber, the control named "Button" & index and iSelectedButtonTagNumber
' together. myMouseUp records the selected index and builds the menu, and each RightClickMenu_
' variant first hides every item through RightClickMenu_ClearAll and then shows its own set. Two
' setup dialogs close the whole form afterwards when bRestartNeeded is set.
Imports System.IO
Imports System.Xml.Serialization
Partial Public Class frmUI
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns False when the file is missing, cannot be deserialized, or holds no media buttons,
    ''' and glob_ButtonPage is left untouched in those cases. Otherwise it merges the loaded page
    ''' according to ButtonPageVersion, refreshes the tab captions and every button, and returns
    ''' True. A version other than 0 or 1 skips the merge but still refreshes the tabs and buttons
    ''' from the current page and returns True.
    ''' </summary>
    Private Function DeserializeButtonPageXML(ByVal sPath As String) As Boolean
        If System.IO.File.Exists(sPath) Then
            ' The serializer is built from the runtime type of the current glob_ButtonPage, so
            ' glob_ButtonPage must already hold an instance before this is called; calling GetType
            ' on Nothing throws.
            Dim xBP As XmlSerializer = New XmlSerializer(glob_ButtonPage.GetType)
            ' The reader is opened outside the Try, so an error opening the file goes up to the
            ' caller instead of being logged here.
            Dim XmlFile As System.IO.StreamReader = New System.IO.StreamReader(sPath)
            Dim bError As Boolean = False

            Dim ButtonPage As clsButtonPage
            Try
                ' Deserialize returns Object, and with late binding it is converted to
                ' clsButtonPage here; a malformed file or a type mismatch lands in the Catch.
                ButtonPage = xBP.Deserialize(XmlFile)
            Catch ex As Exception
                ' The reader is released on this path as well as on the success path, so the file
                ' is not left open after a failed parse.
                If ex.Message IsNot Nothing Then LOG.AddMSG("frmUI->DeserialiseButtonPageXML " & ex.Message.ToString, True)
                XmlFile.Close()
                XmlFile.Dispose()
                XmlFile = Nothing
                ButtonPage = Nothing
                Return False
            End Try

            If bError Then
                Return False
            End If

            XmlFile.Close()
            'DO NOT COMMENT OUT !!!!!!!!!
            xBP = Nothing
            XmlFile.Dispose()
            XmlFile = Nothing

            ' Each of these three checks has its own Else near the end that returns False, so a
            ' page without buttons never replaces or alters the current one.
            If ButtonPage IsNot Nothing Then
                If ButtonPage.MediaButtons IsNot Nothing Then
                    If ButtonPage.MediaButtons.Length > 0 Then

                        'the rsult of 'deserializie' is a new instance of clsButtonPage. 
                        'THIS CAN NOT bE USED TO ASSIGN DIRECTLY to "glob_ButtonPage"
                        'If it is the clsButtonPage.vb class structure has changed

                        If ButtonPage.ButtonPageVersion = 0 Then

                            ' Version 0 data is copied into the existing glob_ButtonPage slot by
                            ' slot instead of replacing the object. glob_ButtonPage.TabNames must
                            ' be at least as long as the loaded array, or the copy throws.
                            If ButtonPage.TabNames IsNot Nothing Then
                                For ib As Integer = 0 To ButtonPage.TabNames.Length - 1
                                    glob_ButtonPage.TabNames(ib) = ButtonPage.TabNames(ib)
                                Next
                            End If

                            'OLD XML CONTENTS
                            'create an empty button for each button no information between max number buttons existing and current number of buttons
                            If ButtonPage.MediaButtons.Length < iMaxButtonIndex Then

                                ' For old files, NumRows is the last row index that takes stored
                                ' buttons, and NumHiddenRows becomes the last column index of the
                                ' grid. Both are chosen from the width prefix of frmUISize, and
                                ' any size not listed falls back to the 1280 values.
                                Dim NumRows As Integer = 0
                                Dim NumCols As Integer = 19
                                Dim NumHiddenRows As Integer = 0

                                If glob_ProgramSettings.frmUISize.Contains("1600x") Then
                                    NumRows = 3
                                    NumHiddenRows = 11
                                ElseIf glob_ProgramSettings.frmUISize.Contains("1440x") Then
                                    NumRows = 3
                                    NumHiddenRows = 10

                                ElseIf glob_ProgramSettings.frmUISize.Contains("1280x") Then
                                    NumRows = 4
                                    NumHiddenRows = 9
                                ElseIf glob_ProgramSettings.frmUISize.Contains("1920x") Then
                                    NumRows = 4
                                    NumHiddenRows = 13
                                Else
                                    NumRows = 4
                                    NumHiddenRows = 9
                                End If

                                ' The column loop below runs from 0 to this value inclusive, so 11
                                ' gives 12 columns per row, 10 gives 11, 9 gives 10 and 13 gives
                                ' 14.
                                glob_NumberOfButtonPage_Columns = NumHiddenRows

                                Dim iTab As Integer = 0
                                Dim r As Integer = 0
                                Dim c As Integer = 0
                                Dim TabsButtonCounter As Integer = 0
                                Dim OLDButtonCounter As Integer = 0
                                ' All three loops use inclusive upper bounds, and
                                ' TabsButtonCounter advances once per cell. The target array must
                                ' therefore hold
                                ' (glob_MaxNumberTabs+1)*(glob_NumberOfButtonPage_Rows+1)*(columns+1)
                                ' slots.
                                For iTab = 0 To glob_MaxNumberTabs
                                    For r = 0 To glob_NumberOfButtonPage_Rows
                                        For c = 0 To glob_NumberOfButtonPage_Columns
                                            ' Only rows 0..NumRows consume stored buttons, in file
                                            ' order; later rows get blank buttons without
                                            ' consuming any. Example at 1600 width with 12
                                            ' columns: tab 0 rows 0-3 take stored buttons 0-47
                                            ' into slots 0-47. Rows 4 and up are blank, and the
                                            ' first cell of tab 1 continues with stored button 48.
                                            If r <= NumRows Then
                                                ' When the file runs out of buttons, the remaining
                                                ' visible cells are filled with new blank buttons.
                                                If ButtonPage.MediaButtons.Length > OLDButtonCounter Then
                                                    'rows below num rows existing buttn to use'
                                                    If ButtonPage.MediaButtons(OLDButtonCounter) IsNot Nothing Then
                                                        glob_ButtonPage.MediaButtons(TabsButtonCounter) = ButtonPage.MediaButtons(OLDButtonCounter)
                                                        ' The stored button is renumbered to its new grid
                                                        ' slot, because its old index came from a different
                                                        ' layout.
                                                        glob_ButtonPage.MediaButtons(TabsButtonCounter).ButtonItemNumber = TabsButtonCounter
                                                    End If
                                                    OLDButtonCounter += 1
                                                Else
                                                    'XML contents less then number of buttons required - make new buttons
                                                    Dim Bt As New clsMediaButton
                                                    Bt.ButtonItemNumber = TabsButtonCounter
                                                    glob_ButtonPage.MediaButtons(TabsButtonCounter) = Bt
                                                End If
                                            Else
                                                'make buttons that have been hidden
                                                Dim Bt As New clsMediaButton
                                                Bt.ButtonItemNumber = TabsButtonCounter
                                                glob_ButtonPage.MediaButtons(TabsButtonCounter) = Bt
                                            End If
                                            TabsButtonCounter += 1
                                        Next
                                        'Next column in a row, start at column 0
                                        c = 0
                                    Next
                                    'Next row in a tab start at row 0
                                    r = 0
                                Next

                            End If



                        ElseIf ButtonPage.ButtonPageVersion = 1 Then
                            'NEW XML CONTENTS - XMLSAVVED after Value 'ButtonPageVersion = 1
                            If ButtonPage.MediaButtons.Length < iMaxButtonIndex Then
                                ' Pads the loaded array up to iMaxButtonIndex. ReDim Preserve
                                ' takes an upper bound, so each pass grows the length to MBP+1.
                                ' Example: 200 stored buttons and iMaxButtonIndex 240 add blank
                                ' slots 200-239, for a final length of 240.
                                For MBP As Integer = ButtonPage.MediaButtons.Length To iMaxButtonIndex - 1
                                    ReDim Preserve ButtonPage.MediaButtons(MBP)
                                    ButtonPage.MediaButtons(MBP) = New clsMediaButton
                                    ButtonPage.MediaButtons(MBP).ButtonItemNumber = MBP
                                Next
                            End If

                            ' Version 1 replaces the shared page object outright, unlike version
                            ' 0, which copies into it.
                            glob_ButtonPage = ButtonPage
                        End If

                        'set tab names
                        Dim iTabIndex As Integer = 0
                        If glob_ButtonPage IsNot Nothing Then
                            If glob_ButtonPage.TabNames IsNot Nothing Then
                                ' Tab index i is shown on the radio button named rbtnTab(i+1).
                                ' Find(...)(0) throws when no such control exists, and the empty
                                ' Catch then skips that tab name.
                                For iTabIndex = 0 To glob_ButtonPage.TabNames.Length - 1
                                    Try
                                        Dim rbtn As RadioButton = CType(Me.Controls.Find("rbtnTab" & iTabIndex + 1, True)(0), RadioButton)
                                        rbtn.Text = glob_ButtonPage.TabNames(iTabIndex).ToString
                                        rbtn.Update()
                                    Catch ex As Exception

                                    End Try
                                Next
                            End If
                        End If


                        Dim btn As New clsMediaButton
                        ' Every slot is pushed through glob_ButtonAvailable so the on-screen
                        ' buttons match the merged page.
                        For Each btn In glob_ButtonPage.MediaButtons
                            glob_ButtonAvailable(btn, False)
                        Next

                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Asks for confirmation first. On OK or Yes it cuts both the background and foreground clip
    ''' and hides the bug on every player control, then opens the 3D surfaces setup modally unless
    ''' admin features are locked.
    ''' </summary>
    Private Sub PlayerWindowToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles PlayerWindowToolStripMenuItem.Click
        Dim dResult As DialogResult
        Using dia As New diaMsgBox("Running Clips will be stopped before entering player setup. CONTINUE?", _
                                        "Stop Clips?", True, True, False, True, False, 1)
            dResult = dia.ShowDialog(Me)
            dia.Close()
            dia.Dispose()
        End Using
        Dim idd As Integer = 0
        If dResult = Windows.Forms.DialogResult.OK Or dResult = Windows.Forms.DialogResult.Yes Then
            '//stop alll clips//
            If Displays IsNot Nothing Then
                For idd = 0 To Displays.Length - 1
                    ' The loop runs over Displays, but ucPlayCntrl may be shorter, so indexes past
                    ' its end are skipped.
                    If ucPlayCntrl.Length > idd Then
                        If ucPlayCntrl(idd) IsNot Nothing Then
                            ucPlayCntrl(idd).Locked = False
                            ucPlayCntrl(idd).BG_StopTo = uc_PlayCntrl.StopClipMethod.Cut
                            ucPlayCntrl(idd).StopBGV(False)
                            ucPlayCntrl(idd).FG_StopTo = uc_PlayCntrl.StopClipMethod.Cut
                            ucPlayCntrl(idd).StopFGV(False)
                            ucPlayCntrl(idd).Hide_FGBug(False)
                        End If
                    End If
                Next
            End If


            If Me Is Nothing Or Me.IsDisposed Then Exit Sub

            If Not glob_AdminFeaturesLocked Then
                ' The setup form is owned by this form only while it is shown, and it is disposed
                ' right after it closes.
                Me.AddOwnedForm(frm3DSurfaces)
                frm3DSurfaces.ShowDialog(Me)
                Me.RemoveOwnedForm(frm3DSurfaces)
                frm3DSurfaces.Dispose()
                ' bRestartNeeded is read after the dialog returns; when it is set, this form
                ' closes and nothing else in the handler runs.
                If bRestartNeeded Then
                    Me.Close()
                    Exit Sub
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Opens the SDI playout options modally unless admin features are locked, and closes this form
    ''' afterwards when bRestartNeeded is set.
    ''' </summary>
    Private Sub SDIPlayoutConfigurationToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles SDIPlayoutConfigurationToolStripMenuItem.Click
        If Not glob_AdminFeaturesLocked Then
            Using frmSDI As New frmSDIOptions
                frmSDI.ShowDialog(Me)
                frmSDI.Close()

                If bRestartNeeded Then
                    Me.Close()
                    Exit Sub
                End If
            End Using
        End If
    End Sub


#Region "RightClickMenu"


    ''' <summary>
    ''' Resets one grid position. It clears the visible thumbnail and label, then sends a new blank
    ''' clsMediaButton with the same index to glob_ButtonAvailable, so the slot is replaced rather
    ''' than the old object being changed.
    ''' </summary>
    Private Sub ClearBtn(ByVal BtnNum As Integer)


        ' Find(...)(0) throws if no control named "Button" & BtnNum exists.
        Dim ucMBtn As ucMediaBtn = CType(Me.Controls.Find("Button" & BtnNum, True)(0), ucMediaBtn)
        If ucMBtn.picbox_ThumbNail.BackgroundImage IsNot Nothing Then
            ' The thumbnail image is disposed before it is detached, so its image resources are
            ' released at once.
            ucMBtn.picbox_ThumbNail.BackgroundImage.Dispose()
            ucMBtn.picbox_ThumbNail.BackgroundImage = Nothing
        End If
        ucMBtn.ThumbNailLabel = ""


        Dim ClsMBtn As New clsMediaButton
        ClsMBtn.ButtonItemNumber = BtnNum
        ClsMBtn.SRC_Type = clsMediaButton.SRCTypes.None
        ClsMBtn.SRC_Path = ""
        ClsMBtn.ThumbnailPath = ""
        ClsMBtn.VideoDestination = ""
        ' The button is newly created here, so its link list can only hold what the constructor
        ' puts in it.
        If ClsMBtn.LinkedGUIDList IsNot Nothing Then ClsMBtn.LinkedGUIDList.Clear()

        glob_ButtonAvailable(ClsMBtn, True)


    End Sub


    ''' <summary>
    ''' Pastes a clsMediaButton from the clipboard onto the selected position. The item disables
    ''' itself first, and RightClickMenu_ELSE shows paste only while it is enabled, so one copy can
    ''' be pasted only once from this menu.
    ''' </summary>
    Private Sub PasteToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles tsEditPaste.Click
        tsEditPaste.Enabled = False
        bMouseDown = False
        ' -1 means no button is selected.
        If iSelectedButtonTagNumber = -1 Then Exit Sub
        Dim objData As IDataObject
        objData = Clipboard.GetDataObject()
        Dim objType As Type = GetType(clsMediaButton)
        ' Only clipboard data of the clsMediaButton type is accepted; any other clipboard content
        ' is ignored and the clipboard is left as it is.
        If objData.GetDataPresent(objType) Then
            Dim ButtonInfo As New clsMediaButton
            ButtonInfo = CType(objData.GetData(objType), clsMediaButton)
            ' The pasted data takes the index of the target position, whatever position it was
            ' copied from.
            ButtonInfo.ButtonItemNumber = iSelectedButtonTagNumber


            'Can be multiple buttons with thew same original guid, generate a new guid
            ButtonInfo.ButtonGUID = Guid.NewGuid.ToString
            glob_ButtonAvailable(ButtonInfo, True)
            ' The clipboard is emptied so the same button data cannot be pasted a second time.
            Clipboard.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Relabels the selected button on screen and in glob_ButtonPage. A cancelled InputBox returns
    ''' an empty string, which exits at the blank check below.
    ''' </summary>
    Private Sub tsEditDescription_Click(sender As Object, e As System.EventArgs) Handles tsEditDescription.Click
        bMouseDown = False
        If iSelectedButtonTagNumber = -1 Then Exit Sub
        Dim sButtonDis As String = ""

        sButtonDis = InputBox("Enter New Description", "Change Label", "")
        sButtonDis = CleanString4Paths(sButtonDis)
        If sButtonDis.Trim = "" Then Exit Sub
        Dim ucMBtn As ucMediaBtn = CType(Me.Controls.Find("Button" & iSelectedButtonTagNumber, True)(0), ucMediaBtn)

        ' The on-screen label is changed before the page checks, so it changes even when the page
        ' data is missing.
        If ucMBtn IsNot Nothing Then
            ucMBtn.ThumbNailLabel = sButtonDis
        End If

        If glob_ButtonPage Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons.Length = 0 Then Exit Sub
        If glob_ButtonPage.MediaButtons.Length < iSelectedButtonTagNumber Then Exit Sub
        glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).ButtonDescription = sButtonDis

    End Sub

    ''' <summary>
    ''' Doesn't use the copy/paste funtion - directly overwrites the details based on indexes given. Direct move from one to the other then clear original.
    ''' </summary>
    ''' <param name="iSrcBtnID"></param>
    ''' <param name="iDstBtnID"></param>
    ''' <remarks></remarks>
    Public Sub MoveButton(ByVal iSrcBtnID As Integer, ByVal iDstBtnID As Integer)
        ' The same object is renumbered and shown at the destination. ClearBtn then puts a new
        ' blank object at the source, so the moved object itself is not changed by the clear. The
        ' page is saved only after both steps.
        If glob_ButtonPage Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons.Length = 0 Then Exit Sub
        Dim btn As clsMediaButton = glob_ButtonPage.MediaButtons(iSrcBtnID)
        btn.ButtonItemNumber = iDstBtnID
        glob_ButtonAvailable(btn, True)

        ClearBtn(iSrcBtnID)
        SaveButtonPage(False, True)


    End Sub


    ''' <summary>
    ''' After confirmation, every grid button is cleared on screen and reset with a blank
    ''' clsMediaButton. Then the ten tab captions get their default names and the form caption is
    ''' emptied.
    ''' </summary>
    Private Sub NewButtonPageToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles NewButtonPageToolStripMenuItem.Click
        If Me Is Nothing Or Me.IsDisposed Then Exit Sub
        Dim dr As DialogResult
        Using dia As New diaMsgBox("Are you sure?", _
                                        "Clear Button Page?", True, True, False, True, False, 1)
            dr = dia.ShowDialog(Me)
            dia.Close()
            If dia IsNot Nothing Then dia.Dispose()
        End Using

        If dr = Windows.Forms.DialogResult.Yes Or dr = Windows.Forms.DialogResult.OK Then
            Dim AllButtonCount As Integer
            ' The button count is the total number of controls in Panel1 to Panel10. Each of those
            ' controls must be a ucMediaBtn named Button0 onward with no gaps. Example: ten panels
            ' of 48 controls give indexes Button0 to Button479.
            AllButtonCount += Panel1.Controls.Count
            AllButtonCount += Panel2.Controls.Count
            AllButtonCount += Panel3.Controls.Count
            AllButtonCount += Panel4.Controls.Count
            AllButtonCount += Panel5.Controls.Count
            AllButtonCount += Panel6.Controls.Count
            AllButtonCount += Panel7.Controls.Count
            AllButtonCount += Panel8.Controls.Count
            AllButtonCount += Panel9.Controls.Count
            AllButtonCount += Panel10.Controls.Count


            For b As Integer = 0 To AllButtonCount - 1
                Dim ucMBtn As ucMediaBtn = CType(Me.Controls.Find("Button" & b, True)(0), ucMediaBtn)
                If ucMBtn.picbox_ThumbNail.BackgroundImage IsNot Nothing Then
                    ucMBtn.picbox_ThumbNail.BackgroundImage.Dispose()
                    ucMBtn.picbox_ThumbNail.BackgroundImage = Nothing
                End If
                ucMBtn.ThumbNailLabel = ""
                ucMBtn.MediaType = ucMediaBtn.SRCTypes.None
                Dim ClsMBtn As New clsMediaButton
                ClsMBtn.ButtonItemNumber = b
                glob_ButtonAvailable(ClsMBtn, True)
                ClsMBtn = Nothing
            Next

            rbtnTab1.Text = "Page1"
            rbtnTab2.Text = "Page2"
            rbtnTab3.Text = "Page3"
            rbtnTab4.Text = "Page4"
            rbtnTab5.Text = "Page5"
            rbtnTab6.Text = "Page6"
            rbtnTab7.Text = "Page7"
            rbtnTab8.Text = "Page8"
            rbtnTab9.Text = "Page9"
            rbtnTab10.Text = "Page10"

            Me.Text = ""
        End If
    End Sub


    ''' <summary>
    ''' Callback from ucMBtn when loop has changed
    ''' </summary>
    ''' <param name="Tag"></param>
    ''' <param name="Looping"></param>
    ''' <remarks></remarks>
    Private Sub UpdateClsMediaBtn_Loop(ByVal Tag As String, ByVal Looping As Boolean)
        ' Tag holds the button index as text. Empty or non-numeric tags are ignored, and the new
        ' loop state is stored on that index in glob_ButtonPage.
        If Tag <> "" Then
            If IsNumeric(Tag) Then
                Dim i As Integer = CInt(Tag)
                'holds state for any access
                glob_ButtonPage.MediaButtons(i).LoopMedia = Looping
            End If
        End If
    End Sub


    ''' <summary>
    '''  Callback from ucMBtn when showbug as changed
    ''' </summary>
    ''' <param name="Tag"></param>
    ''' <param name="ShowBug"></param>
    ''' <remarks></remarks>
    Private Sub UpdateClsMediaBtn_ShowBug(ByVal Tag As String, ByVal ShowBug As Boolean)
        ' Same Tag convention as the loop callback. The show-bug flag is stored as
        ' ShowOnBackgroundLayer on that button.
        If Tag <> "" Then
            If IsNumeric(Tag) Then
                Dim i As Integer = CInt(Tag)
                'holds state for any access
                glob_ButtonPage.MediaButtons(i).ShowOnBackgroundLayer = ShowBug
            End If
        End If
    End Sub

    ''' <summary>
    ''' Callbackfrom ucMBtn when new transition on source button is set
    ''' </summary>
    ''' <param name="Tag"></param>
    ''' <param name="sTransitionName"></param>
    ''' <param name="sTransitionCurve"></param>
    ''' <param name="dTransitionDuration"></param>
    ''' <remarks></remarks>
    Private Sub UpdateClsMediaBtn_Transition(ByVal Tag As String, ByVal sTransitionName As String, ByVal sTransitionCurve As String, ByVal dTransitionDuration As Double)
        If Tag <> "" Then
            If IsNumeric(Tag) Then
                Dim i As Integer = CInt(Tag)
                'holds state for any access

                If glob_ButtonPage.MediaButtons IsNot Nothing Then
                    ' Length >= i+1 makes sure i is a valid index before the three transition
                    ' values are written.
                    If glob_ButtonPage.MediaButtons.Length >= i + 1 Then
                        glob_ButtonPage.MediaButtons(i).TransitionName = sTransitionName
                        glob_ButtonPage.MediaButtons(i).TransitionCurve = sTransitionCurve
                        glob_ButtonPage.MediaButtons(i).TransitionDuration = dTransitionDuration
                    End If
                End If

            End If
        End If
    End Sub


    ''' <summary>
    ''' The PictureBox Tag holds the button index. Left click sends the button to the preview unless
    ''' bCntrlPressd is set. Right click builds and shows the context menu for that button's source
    ''' type, unless admin features are locked.
    ''' </summary>
    Private Sub myMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If glob_ButtonPage.MediaButtons Is Nothing Then Exit Sub
        Dim tagNum As Integer = -1
        Dim sBtnTagNum As String = CType(sender, PictureBox).Tag.ToString
        If Not Integer.TryParse(sBtnTagNum, tagNum) Then Return
        If tagNum >= 0 Then
            iSelectedButtonTagNumber = tagNum
            ' iSelectedButtonTagNumber is already stored at this point, so the menu handlers see
            ' the clicked index even when this check exits early.
            If glob_ButtonPage.MediaButtons.Length <= iSelectedButtonTagNumber Then Exit Sub

            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                If Not bCntrlPressd Then
                    'send the button to updprevuew
                    PassButtonClick2Preview(iSelectedButtonTagNumber)
                End If
            ElseIf e.Button = System.Windows.Forms.MouseButtons.Right Then
                If glob_AdminFeaturesLocked Then Exit Sub
                If glob_ButtonPage.MediaButtons Is Nothing Then
                    ReDim glob_ButtonPage.MediaButtons(0)
                Else
                    If glob_ButtonPage.MediaButtons.Length <= iSelectedButtonTagNumber Then
                        ReDim Preserve glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber + 1)
                    End If
                End If


                Dim bItemIsFromRemote As Boolean = False
                ' Items count as remote when either external data control has a connection method
                ' selected. This flag only decides whether the subscription menu item is shown.
                If UcExternalData1._ConMeth.Method <> ucExternalData.ConnectionMethod.ConMethods.NotSelected _
                  Or UcExternalData2._ConMeth.Method <> ucExternalData.ConnectionMethod.ConMethods.NotSelected Then
                    bItemIsFromRemote = True
                End If

                'set the right click menu to the img/vid/audio/link/template version
                Select Case glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type
                    Case clsMediaButton.SRCTypes.Image
                        RightClickMenu_Image(bItemIsFromRemote)
                    Case clsMediaButton.SRCTypes.Audio
                        RightClickMenu_Audio(bItemIsFromRemote)
                    Case clsMediaButton.SRCTypes.Video
                        RightClickMenu_Video(bItemIsFromRemote)
                    Case clsMediaButton.SRCTypes.Template
                        RightClickMenu_Template(bItemIsFromRemote)
                    Case clsMediaButton.SRCTypes.Linked
                        RightClickMenu_Links(bItemIsFromRemote)
                    Case clsMediaButton.SRCTypes.AudioPlaylist, clsMediaButton.SRCTypes.VideoPlaylist, clsMediaButton.SRCTypes.BugPlaylist
                        RightClickMenu_Playlists(bItemIsFromRemote)
                    Case clsMediaButton.SRCTypes.RemoteAudio, clsMediaButton.SRCTypes.RemoteBug, clsMediaButton.SRCTypes.RemoteClip, clsMediaButton.SRCTypes.RemoteAudioPlaylist, clsMediaButton.SRCTypes.RemoteBugPlaylist, clsMediaButton.SRCTypes.RemoteVideoPlaylist
                        RightClickMenu_Remotes(bItemIsFromRemote)
                    Case clsMediaButton.SRCTypes.ExternalTcpCmd
                        RightClickMenu_ExtTCP(bItemIsFromRemote)
                    Case clsMediaButton.SRCTypes.StartProcess
                        RightClickMenu_ExtProcess(bItemIsFromRemote)
                    Case Else
                        RightClickMenu_ELSE()
                End Select


                'show right click menu

                'When the menu is shown within visible space the icon over button is usable but clicking it cancels the menu.
                Dim pntMenuRectStart As New Drawing.Point(-1, -1)
                ' The button's position and size are read again by name. The menu is shown only
                ' when the position is not negative and both width and height are above zero.
                If Integer.TryParse(CType(Me.Controls.Find("Button" & iSelectedButtonTagNumber, True)(0), ucMediaBtn).Location.X.ToString, pntMenuRectStart.X) Then
                    If Integer.TryParse(CType(Me.Controls.Find("Button" & iSelectedButtonTagNumber, True)(0), ucMediaBtn).Location.Y.ToString, pntMenuRectStart.Y) Then
                        Dim sSize As New Size(0, 0)
                        If Integer.TryParse(CType(Me.Controls.Find("Button" & iSelectedButtonTagNumber, True)(0), ucMediaBtn).Size.Height.ToString, sSize.Height) Then
                            If Integer.TryParse(CType(Me.Controls.Find("Button" & iSelectedButtonTagNumber, True)(0), ucMediaBtn).Size.Width.ToString, sSize.Width) Then
                                If pntMenuRectStart.X >= 0 And pntMenuRectStart.Y >= 0 And sSize.Height > 0 And sSize.Width > 0 Then
                                    Dim rect As New Drawing.Rectangle(pntMenuRectStart, sSize)
                                    Dim iMenuSize As Drawing.Size = ContextMenuStrip1.Size
                                    ' The menu is placed at the button's position offset by
                                    ' Panel1's location and raised by its height minus 50.
                                    ' Example: a menu 300 high over a button at Y 400 in a panel
                                    ' at Y 40 gives MenuY 190, so the menu's lower 50 pixels
                                    ' overlap the button row.
                                    Dim MenuX As Integer = Me.Panel1.Location.X + rect.Location.X
                                    Dim MenuY As Integer = Me.Panel1.Location.Y + rect.Location.Y - (iMenuSize.Height - 50)

                                    ' Example: working width 1920, menu width 250 and MenuX 1800
                                    ' overflow, so MenuX becomes 1920-250-10 = 1660, leaving a
                                    ' 10-pixel margin.
                                    If MenuX + iMenuSize.Width > Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width Then
                                        'keep the menu inside the working area
                                        MenuX = Screen.PrimaryScreen.WorkingArea.Width - iMenuSize.Width - 10
                                    End If
                                    ContextMenuStrip1.Show(MenuX, MenuY)


                                End If
                            End If
                        End If
                    End If
                End If

            End If
        End If
    End Sub


    ''' <summary>
    ''' Hides every item in the menu. Each RightClickMenu_ variant calls this first so that items
    ''' shown for one source type do not remain visible for another.
    ''' </summary>
    Private Sub RightClickMenu_ClearAll()
        Dim iditm As Integer = 0
        For iditm = 0 To ContextMenuStrip1.Items.Count - 1
            ContextMenuStrip1.Items(iditm).Visible = False
        Next


    End Sub

    ''' <summary>
    ''' Image buttons show the full edit set, including target surface, properties and description;
    ''' subscription depends on the remote flag.
    ''' </summary>
    Private Sub RightClickMenu_Image(ByVal bRTDEnabled As Boolean)
        RightClickMenu_ClearAll()
        txtEditExisting.Visible = True
        tsEditAdd2Link.Visible = True
        tsEditClear.Visible = True
        tsEditCut.Visible = True
        tsEditCopy.Visible = True
        tsEditPaste.Visible = True
        tsEditTargetSurface.Visible = True
        tsProperties.Visible = True
        tsAddSubscription.Visible = bRTDEnabled
        tsEditDescription.Visible = True
        tsScheduleButton.Visible = True

    End Sub

    ''' <summary>
    ''' Audio buttons have no target surface item, because the audio items are shown without it.
    ''' </summary>
    Private Sub RightClickMenu_Audio(ByVal bRTDEnabled As Boolean)
        RightClickMenu_ClearAll()
        txtEditExisting.Visible = True
        tsEditAdd2Link.Visible = True
        tsEditClear.Visible = True
        tsEditCut.Visible = True
        tsEditCopy.Visible = True
        tsEditPaste.Visible = True
        txtImport.Visible = False
        tsProperties.Visible = True
        tsAddSubscription.Visible = bRTDEnabled
        tsEditDescription.Visible = True
        tsScheduleButton.Visible = True

    End Sub
    Private Sub RightClickMenu_Video(ByVal bRTDEnabled As Boolean)
        RightClickMenu_ClearAll()
        txtEditExisting.Visible = True
        tsEditAdd2Link.Visible = True
        tsEditClear.Visible = True
        tsEditCut.Visible = True
        tsEditCopy.Visible = True
        tsEditPaste.Visible = True
        tsEditTargetSurface.Visible = True
        tsProperties.Visible = True
        tsAddSubscription.Visible = bRTDEnabled
        tsEditDescription.Visible = True
        tsScheduleButton.Visible = True

    End Sub

    ''' <summary>
    ''' Template buttons add the overlay edit item and hide the description item.
    ''' </summary>
    Private Sub RightClickMenu_Template(ByVal bRTDEnabled As Boolean)
        RightClickMenu_ClearAll()
        txtEditExisting.Visible = True
        tsEditAdd2Link.Visible = True
        tsEditClear.Visible = True
        tsEditOverlay.Visible = True
        tsEditCut.Visible = True
        tsEditCopy.Visible = True
        tsEditPaste.Visible = True
        tsEditTargetSurface.Visible = True
        tsProperties.Visible = True
        tsAddSubscription.Visible = bRTDEnabled
        tsScheduleButton.Visible = True
        tsEditDescription.Visible = False


    End Sub
    ''' <summary>
    ''' Linked buttons get the link properties item. They have no add-to-link, target surface or
    ''' properties items, so a link cannot be added to another link from this menu.
    ''' </summary>
    Private Sub RightClickMenu_Links(ByVal bRTDEnabled As Boolean)
        RightClickMenu_ClearAll()
        txtEditExisting.Visible = True
        tsEditClear.Visible = True
        tsEditCut.Visible = True
        tsEditCopy.Visible = True
        tsEditPaste.Visible = True
        tsEditLinkProp.Visible = True
        tsAddSubscription.Visible = bRTDEnabled
        tsEditDescription.Visible = True
        tsScheduleButton.Visible = True

    End Sub
    Private Sub RightClickMenu_Playlists(ByVal bRTDEnabled As Boolean)
        RightClickMenu_ClearAll()
        txtEditExisting.Visible = True
        tsEditAdd2Link.Visible = True
        tsEditClear.Visible = True
        tsEditPlaylist.Visible = True
        tsEditCut.Visible = True
        tsEditCopy.Visible = True
        tsEditPaste.Visible = True
        ' Target surface is shown for video and bug playlists and hidden for audio playlists.
        If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type <> clsMediaButton.SRCTypes.AudioPlaylist Then
            tsEditTargetSurface.Visible = True
        ElseIf glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.AudioPlaylist Then
            tsEditTargetSurface.Visible = False
        End If
        tsProperties.Visible = True
        tsAddSubscription.Visible = bRTDEnabled
        tsScheduleButton.Visible = True
        tsEditDescription.Visible = True
    End Sub

    ''' <summary>
    ''' Remote buttons get the remote edit item and no properties or target surface items.
    ''' </summary>
    Private Sub RightClickMenu_Remotes(ByVal bRTDEnabled As Boolean)
        RightClickMenu_ClearAll()
        txtEditExisting.Visible = True
        tsEditAdd2Link.Visible = True
        tsEditClear.Visible = True
        tsEditCut.Visible = True
        tsEditCopy.Visible = True
        tsEditPaste.Visible = True
        tsAddSubscription.Visible = bRTDEnabled
        tsEditDescription.Visible = True
        tsEditRemoteBtn.Visible = True
        tsScheduleButton.Visible = True
    End Sub

    ''' <summary>
    ''' External TCP command buttons show the command edit item in place of properties.
    ''' </summary>
    Private Sub RightClickMenu_ExtTCP(ByVal bRTDEnabled As Boolean)
        RightClickMenu_ClearAll()
        txtEditExisting.Visible = True
        tsEditAdd2Link.Visible = True
        tsEditClear.Visible = True
        tsEditCut.Visible = True
        tsEditCopy.Visible = True
        tsEditPaste.Visible = True
        tsEditExternalCMD.Visible = True
        tsAddSubscription.Visible = bRTDEnabled
        tsScheduleButton.Visible = True
        tsEditDescription.Visible = True

    End Sub


    ''' <summary>
    ''' Start-process buttons show the process edit item in place of properties.
    ''' </summary>
    Private Sub RightClickMenu_ExtProcess(ByVal bRTDEnabled As Boolean)
        RightClickMenu_ClearAll()
        txtEditExisting.Visible = True
        tsEditAdd2Link.Visible = True
        tsEditClear.Visible = True
        tsEditCut.Visible = True
        tsEditCopy.Visible = True
        tsEditPaste.Visible = True
        tsEditStartProcess.Visible = True
        tsAddSubscription.Visible = bRTDEnabled
        tsScheduleButton.Visible = True
        tsEditDescription.Visible = True

    End Sub

    ''' <summary>
    ''' Menu for an empty button or an unrecognised source type: the create, import and
    ''' from-existing items. Paste appears only while tsEditPaste is enabled.
    ''' </summary>
    Private Sub RightClickMenu_ELSE()
        RightClickMenu_ClearAll()
        If Me.tsEditPaste.Enabled = True Then
            tsEditPaste.Visible = True
        Else
            tsEditPaste.Visible = False
        End If
        txtCreateNew.Visible = True
        tsCreateGfxPlaylist.Visible = True
        tsCreateOverlayGraphic.Visible = True
        tsCreateLink.Visible = True
        tsCreateAudioPlaylist.Visible = True
        tsCreateVidImgPlaylist.Visible = True
        tsCreateRemote.Visible = True
        txtImport.Visible = True
        tsImportAudio.Visible = True
        tsImportImage.Visible = True
        tsImportVideo.Visible = True
        txtFromExisting.Visible = True
        tsExistAudio.Visible = True
        tsExistImage.Visible = True
        tsExistOverlay.Visible = True
        tsExistVideo.Visible = True
        tsProperties.Visible = False
        ' This overrides the earlier line that shows tsCreateRemote, so creating a remote button
        ' is offered only when at least one remote server is configured.
        If glob_RemoteServersCollection IsNot Nothing Then
            If glob_RemoteServersCollection.Servers IsNot Nothing Then
                If glob_RemoteServersCollection.Servers.Length > 0 Then
                    tsCreateRemote.Visible = True
                Else
                    tsCreateRemote.Visible = False
                End If
            Else
                tsCreateRemote.Visible = False
            End If
        Else
            tsCreateRemote.Visible = False
        End If
        tsExistingExtrnalCmd.Visible = True
        tsCreateExternalCommand.Visible = True


    End Sub


#End Region

End Class
