' A dialog that lets the user pick a linked button on the current button page and adds the
' selected media button to it. Initialize must be called before the dialog is shown. It scans
' glob_ButtonPage.MediaButtons for Linked entries, stores each one's array index and path in a
' lookup table, sorts the table by path ignoring case, and adds one grid row per entry in that
' sorted order. Selecting a cell enables OK. OK maps the current row back to its table entry,
' passes both button indexes to frmUI.AddItemToLinkButton and closes with OK. Cancel closes with
' Cancel.
Imports System.Windows.Forms

Public Class diaLinkedItems
    ''' <summary>
    ''' Pairs a button's index in MediaButtons with its source path, which is shown as the row text.
    ''' </summary>
    Private Class LinkLookup
        Private myLinkBtnNum As Integer
        Private myLnkName As String
        ''' <summary>
        ''' This is used as part of a table to enumerate linked button names
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()

        End Sub
        Public Property LinkBtnNumber() As Integer
            Get
                Return myLinkBtnNum
            End Get
            Set(value As Integer)
                myLinkBtnNum = value
            End Set
        End Property
        Public Property LinkName() As String
            Get
                Return myLnkName
            End Get
            Set(value As String)
                myLnkName = value
            End Set
        End Property
    End Class
    Private SRC_Media_Type As clsMediaButton.SRCTypes
    Private SRC_Media_Target As Integer
    Private SRC_Media_Path As String
    Private SRC_MEDIA_GUID As String = ""
    ''' <summary>
    ''' The value -255 stays until Initialize runs, and AddToLinkButton refuses to act while this is
    ''' negative.
    ''' </summary>
    Private SRC_ButtonTagNumber As Integer = -255

    ''' <summary>
    ''' Stays Nothing when no Linked button exists. After sorting, entry N backs grid row N.
    ''' </summary>
    Private LnkLookUpTBl() As LinkLookup


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        'figure out which button is selected
        'return the target name
        AddToLinkButton()
    End Sub
    Private Sub AddToLinkButton()
        ' Does nothing unless Initialize received a button with a non-blank GUID and a
        ' non-negative index.
        If SRC_MEDIA_GUID.Trim <> "" AndAlso SRC_ButtonTagNumber >= 0 Then
            If dgvFileList.CurrentCell IsNot Nothing Then
                Dim RowIndex As Integer = dgvFileList.CurrentCell.RowIndex
                ' The Length check keeps a row that has no table entry from indexing past the
                ' array.
                If RowIndex >= 0 AndAlso LnkLookUpTBl IsNot Nothing AndAlso LnkLookUpTBl.Length > 0 AndAlso LnkLookUpTBl.Length > RowIndex Then
                    Dim LinkButtonTagNumber As Integer = -1
                    ' This works because rows were added in sorted table order. For example, if
                    ' the table sorts to "alpha" (button 5) and "Beta" (button 2), row 1 yields
                    ' button 2.
                    LinkButtonTagNumber = LnkLookUpTBl(RowIndex).LinkBtnNumber
                    If LinkButtonTagNumber >= 0 Then
                        Call frmUI.AddItemToLinkButton(SRC_ButtonTagNumber, LinkButtonTagNumber)
                        Me.DialogResult = System.Windows.Forms.DialogResult.OK
                        Me.Close()
                        Dispose()
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub Initialize(clsMB As clsMediaButton, SelectedButtonIndex As Integer)
        SRC_MEDIA_GUID = clsMB.ButtonGUID
        SRC_ButtonTagNumber = SelectedButtonIndex
        ' Without a GUID or with a negative index, the table and grid stay empty, so OK can never
        ' act.
        If SRC_MEDIA_GUID.Trim <> "" AndAlso SRC_ButtonTagNumber >= 0 Then
            'populate the datagrid view with a list of linked button targets
            If glob_ButtonPage IsNot Nothing AndAlso glob_ButtonPage.MediaButtons IsNot Nothing AndAlso glob_ButtonPage.MediaButtons.Length > 0 Then
                For I As Integer = 0 To glob_ButtonPage.MediaButtons.Length - 1 Step 1
                    If glob_ButtonPage.MediaButtons(I) IsNot Nothing AndAlso glob_ButtonPage.MediaButtons(I).SRC_Type = clsMediaButton.SRCTypes.Linked Then
                        If LnkLookUpTBl Is Nothing Then
                            ' The first match creates a one-element array (upper bound 0).
                            ReDim LnkLookUpTBl(0)
                            LnkLookUpTBl(0) = New LinkLookup
                            LnkLookUpTBl(0).LinkBtnNumber = I
                            LnkLookUpTBl(0).LinkName = glob_ButtonPage.MediaButtons(I).SRC_Path
                        Else
                            ' Because VB bounds are upper indexes, ReDim to the current Length
                            ' adds exactly one slot, which the following lines fill.
                            ReDim Preserve LnkLookUpTBl(LnkLookUpTBl.Length)
                            LnkLookUpTBl(LnkLookUpTBl.Length - 1) = New LinkLookup
                            LnkLookUpTBl(LnkLookUpTBl.Length - 1).LinkBtnNumber = I
                            LnkLookUpTBl(LnkLookUpTBl.Length - 1).LinkName = glob_ButtonPage.MediaButtons(I).SRC_Path
                        End If
                    End If
                Next
                If LnkLookUpTBl IsNot Nothing Then
                    'We have our List now time to fill the datagrid
                    dgvFileList.Columns.Add("ColName", "LinkName")
                    dgvFileList.Columns("ColName").SortMode = DataGridViewColumnSortMode.NotSortable
                    ' Sorting has to happen before rows are added, or row numbers would not match
                    ' table positions.
                    Array.Sort(LnkLookUpTBl, Function(x, y) String.Compare(x.LinkName, y.LinkName, StringComparison.OrdinalIgnoreCase))
                    For I As Integer = 0 To LnkLookUpTBl.Length - 1 Step 1
                        dgvFileList.Rows.Add(LnkLookUpTBl(I).LinkName)
                    Next
                End If
            End If
        End If

    End Sub

    Private Sub dgvFileList_SelectionChanged(sender As Object, e As EventArgs) Handles dgvFileList.SelectionChanged
        'When a new cell is selected then activate the 'OK' button
        If dgvFileList.CurrentCell IsNot Nothing Then OK_Button.Enabled = True
    End Sub

    Private Sub diaLinkedItems_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Runs the shared style setup first, then applies the shared column and cell styles and
        ' colours.
        glob_SetupDatagridStyle()
        dgvFileList.BackgroundColor = _ObraVia_Black
        dgvFileList.ColumnHeadersDefaultCellStyle = glob_DataGridViewColumnStyle
        dgvFileList.DefaultCellStyle = glob_DataGridViewCellStyle
        dgvFileList.GridColor = _ObraVia_DarkGrey
    End Sub



End Class
