' Enumerates the machine's display adapters through the Win32 calls wrapped in WinAPI and keeps
' one Display object for each device that passes a filter. It lets a form edit each display's
' resolution, colour depth, refresh rate, attachment and primary flag through controls the form
' hands it. Callers assign their own panel, combo boxes, trackbar and checkboxes to the public
' properties; each setter unhooks the old control, hooks the new one and fills it from the display
' at SelectedIndex. Changing SelectedIndex recomputes the sizes, depths and frequencies that
' display's modes allow and refreshes every bound control. Events raised by Display objects come
' back through the Disp_ handlers, which reposition, refill and re-raise them. Edits stay in
' memory until UpdateSettings stages each display in the registry, waits, commits the changes and
' enumerates the devices again.
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' This component is used to manage and access the display settings of a computer.
''' </summary>
''' <remarks></remarks>
<System.Drawing.ToolboxBitmap(GetType(Display_Settings), "DualDisplay")> _
Public Class Display_Settings
    Inherits System.ComponentModel.Component
#Region "Constructor stuff"
    ''' <summary>
    ''' Initiate the control with a particular container.
    ''' </summary>
    ''' <param name="container">The container to add the control to.</param>
    ''' <remarks></remarks>
    <DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        ' Runs the parameterless constructor first, so the displays are enumerated before the
        ' component joins the container; a Nothing container leaves it standalone.
        MyClass.New()
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If
    End Sub
    ''' <summary>
    ''' Initiate the control.
    ''' </summary>
    ''' <remarks></remarks>
    <DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Enumeration happens at construction, so Displays and the option lists are filled before
        ' any control is bound. The SelectedIndex refresh this triggers therefore only rebuilds
        ' the lists and raises events.
        InitializeDisplays()
    End Sub
    ''' <summary>
    ''' Dispose of this control.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The Finally block makes sure the base component is disposed even if disposing the
            ' container throws.
            If (disposing AndAlso (components IsNot Nothing)) Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    <DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub
    Private components As System.ComponentModel.IContainer
#End Region
#Region "PanelDisplay"
    Private ctrl_Panel As Control
    Private ctrl_DisplaySelect As ComboBox
    Private ctrl_Size As TrackBar
    Private ctrl_bpp As ComboBox
    Private ctrl_Frequency As ComboBox
    Private ctrl_SizeString As Control
    ''' <summary>
    ''' Holds one panel representation per display, in the same order as m_Displays, so index c in
    ''' both lists refers to the same monitor; SetPanelDisplayPositions relies on that pairing.
    ''' </summary>
    Private ctrl_Displays As New List(Of ctrlDisp)
    Private ctrl_Primary As CheckBox
    Private ctrl_Attached As CheckBox
    ''' <summary>
    ''' The panel control on which to display the representations of the monitors.
    ''' </summary>
    Public Property PanelDisplay() As Control
        Get
            Return ctrl_Panel
        End Get
        Set(ByVal value As Control)
            ' Detaching the old panel unhooks its resize handler, removes the representations and
            ' forgets them, so a replaced panel no longer drives the layout.
            If (ctrl_Panel IsNot Nothing) Then
                RemoveHandler ctrl_Panel.SizeChanged, AddressOf ctrl_panel_SizeChanged
                ctrl_Panel.Controls.Clear()
                For c As Integer = 0 To m_Displays.Length - 1
                    RemoveHandler ctrl_Displays(c).Click, AddressOf ctrl_DisplaySelect_SelectedIndexChanged
                Next
                ctrl_Displays.Clear()
            End If
            ctrl_Panel = value
            If (ctrl_Panel IsNot Nothing) Then
                AddHandler ctrl_Panel.SizeChanged, AddressOf ctrl_panel_SizeChanged
                For c As Integer = 0 To m_Displays.Length - 1
                    ' One representation is built for each display, given its index and attached
                    ' state; clicking it selects that display through ctrl_Panel_Clicked.
                    Dim Disp As New ctrlDisp(c, m_Displays(c).Attached)
                    ctrl_Displays.Add(Disp)
                    ctrl_Panel.Controls.Add(Disp)
                    Disp.Visible = True
                    AddHandler Disp.Click, AddressOf ctrl_Panel_Clicked
                Next
                ' Lays out the new representations at once rather than waiting for the panel to be
                ' resized.
                SetPanelDisplayPositions()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The conbo box use to select the inderlieing display to modify.
    ''' </summary>
    Public Property DisplaySelection() As ComboBox
        Get
            Return ctrl_DisplaySelect
        End Get
        Set(ByVal value As ComboBox)
            If (ctrl_DisplaySelect IsNot Nothing) Then
                ctrl_DisplaySelect.Items.Clear()
                RemoveHandler ctrl_DisplaySelect.SelectedIndexChanged, AddressOf ctrl_DisplaySelect_SelectedIndexChanged
            End If
            ctrl_DisplaySelect = value
            If (ctrl_DisplaySelect IsNot Nothing) Then
                AddHandler ctrl_DisplaySelect.SelectedIndexChanged, AddressOf ctrl_DisplaySelect_SelectedIndexChanged
                ' DropDownList stops free text, so the combo's SelectedIndex always maps to an
                ' index of m_Displays.
                ctrl_DisplaySelect.DropDownStyle = ComboBoxStyle.DropDownList
                ctrl_DisplaySelect.Items.Clear()
                For c As Integer = 0 To m_Displays.Length - 1
                    ' Items are numbered from 1 while indexes start at 0, so display 0 reads "1:
                    ' <monitor> on <adapter>".
                    ctrl_DisplaySelect.Items.Add(String.Format("{2}: {0} on {1}", m_Displays(c).MonitorName, m_Displays(c).AdapterName, c + 1))
                Next
                ' Setting the index raises SelectedIndexChanged, whose handler writes
                ' SelectedIndex back and so refreshes every other bound control.
                ctrl_DisplaySelect.SelectedIndex = SelectedIndex
            End If
        End Set
    End Property
    ''' <summary>
    ''' The Tracbar control to be used for displaying and modifying the size of the Display.
    ''' </summary>
    Public Property SizeDisplay() As TrackBar
        Get
            Return ctrl_Size
        End Get
        Set(ByVal value As TrackBar)
            If (ctrl_Size IsNot Nothing) Then
                RemoveHandler ctrl_Size.ValueChanged, AddressOf ctrl_Size_ValueChanged
            End If
            ctrl_Size = value
            If (ctrl_Size IsNot Nothing) Then
                AddHandler ctrl_Size.ValueChanged, AddressOf ctrl_Size_ValueChanged
                ' The trackbar runs from 0 to the last index of Sizes, so each tick is one
                ' distinct resolution of the selected display; with three sizes the range is 0 to
                ' 2.
                ctrl_Size.Maximum = Sizes.Length - 1
                ' The display's current size has to be one of Sizes, because IndexOf gives -1 when
                ' it is absent. Setting Value also raises ValueChanged, which writes the same size
                ' back to the display.
                ctrl_Size.Value = Array.IndexOf(Of Drawing.Size)(Sizes, m_Displays(SelectedIndex).Size)
            Else
                ' Clearing the trackbar also drops the size label, keeping the rule that a label
                ' exists only alongside a trackbar.
                If (ctrl_SizeString IsNot Nothing) Then
                    ctrl_SizeString = Nothing
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' A secondary control to show the size of a trackbar control as a string.
    ''' </summary>
    Public Property SizeStringDisplay() As Control
        Get
            Return ctrl_SizeString
        End Get
        Set(ByVal value As Control)
            ' Order of assignment matters: SizeDisplay must be set before a label, because the
            ' label text is read from the trackbar's position.
            If (value IsNot Nothing AndAlso ctrl_Size Is Nothing) Then
                Throw New Exception("You can not use the SizeStringDisplay without a Size Trackbar Selected.")
            End If
            ctrl_SizeString = value
            If (ctrl_SizeString IsNot Nothing) Then
                ' Text follows the trackbar's current tick; for example, tick 1 over sizes
                ' [1280x1024, 1920x1080] shows "1920 by 1080 pixles".
                Dim Size As Drawing.Size = Me.Sizes(ctrl_Size.Value)
                ctrl_SizeString.Text = String.Format("{0} by {1} pixles", Size.Width, Size.Height)
            End If
        End Set
    End Property
    ''' <summary>
    ''' The combo box control to be used for displaying and modifying the color mode of the Display.
    ''' </summary>
    Public Property BPPDisplay() As ComboBox
        Get
            Return ctrl_bpp
        End Get
        Set(ByVal value As ComboBox)
            If (ctrl_bpp IsNot Nothing) Then
                ctrl_bpp.Items.Clear()
                RemoveHandler ctrl_bpp.SelectedIndexChanged, AddressOf ctrl_bpp_SelectedIndexChanged
            End If
            ctrl_bpp = value
            If (ctrl_bpp IsNot Nothing) Then
                AddHandler ctrl_bpp.SelectedIndexChanged, AddressOf ctrl_bpp_SelectedIndexChanged
                ctrl_bpp.DropDownStyle = ComboBoxStyle.DropDownList
                ctrl_bpp.Items.Clear()
                ' Items are added in the order of m_BPPS, so combo index i is m_BPPS(i), which
                ' ctrl_bpp_SelectedIndexChanged reads back.
                For Each bpp As Integer In m_BPPS
                    ctrl_bpp.Items.Add(String.Format("{0} bit", bpp))
                Next
                ' If the display's current depth is not in the list, IndexOf returns -1 and the
                ' box shows no selection.
                ctrl_bpp.SelectedIndex = m_BPPS.IndexOf(m_Displays(SelectedIndex).BitsPerPixel)
            End If
        End Set
    End Property
    ''' <summary>
    ''' The combo box control to be used for displaying and modifying the Frequency of the Display.
    ''' </summary>
    Public Property FrequencyDisplay() As ComboBox
        Get
            Return ctrl_Frequency
        End Get
        Set(ByVal value As ComboBox)
            If (ctrl_Frequency IsNot Nothing) Then
                ctrl_Frequency.Items.Clear()
                RemoveHandler ctrl_Frequency.SelectedIndexChanged, AddressOf ctrl_Frequency_SelectedIndexChanged
            End If
            ctrl_Frequency = value
            If (ctrl_Frequency IsNot Nothing) Then
                AddHandler ctrl_Frequency.SelectedIndexChanged, AddressOf ctrl_Frequency_SelectedIndexChanged
                ctrl_Frequency.DropDownStyle = ComboBoxStyle.DropDownList
                ctrl_Frequency.Items.Clear()
                ' Same pairing for frequencies: combo item i is m_Frequencies(i), and a rate
                ' missing from the list leaves the box unselected.
                For Each Freq As Integer In m_Frequencies
                    ctrl_Frequency.Items.Add(String.Format("{0} Htz", Freq))
                Next
                ctrl_Frequency.SelectedIndex = m_Frequencies.IndexOf(m_Displays(SelectedIndex).Frequency)
            End If
        End Set
    End Property
    ''' <summary>
    ''' The checkbox used to indicate whether a display is primary
    ''' </summary>
    Public Property PrimaryDisplay() As CheckBox
        Get
            Return ctrl_Primary
        End Get
        Set(ByVal value As CheckBox)
            If (ctrl_Primary IsNot Nothing) Then
                RemoveHandler ctrl_Primary.CheckedChanged, AddressOf ctrl_Primary_CheckedChanged
            End If
            ctrl_Primary = value
            If (ctrl_Primary IsNot Nothing) Then
                AddHandler ctrl_Primary.CheckedChanged, AddressOf ctrl_Primary_CheckedChanged
                ' Filled straight away from the selected display, so the box shows its primary
                ' state as soon as it is bound.
                SetCheckBoxes()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The checkbox used to indicate whether a dispay is attached.
    ''' </summary>
    Public Property AttachedDisplay() As CheckBox
        Get
            Return ctrl_Attached
        End Get
        Set(ByVal value As CheckBox)
            If (ctrl_Attached IsNot Nothing) Then
                RemoveHandler ctrl_Attached.CheckedChanged, AddressOf ctrl_Attach_CheckedChanged
            End If
            ctrl_Attached = value
            If (ctrl_Attached IsNot Nothing) Then
                AddHandler ctrl_Attached.CheckedChanged, AddressOf ctrl_Attach_CheckedChanged
                SetCheckBoxes()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The primary box can only be ticked, since it is disabled once its display is primary, and it
    ''' is also disabled for a detached display. The attached box is disabled for the primary
    ''' display, so the primary cannot be detached from here.
    ''' </summary>
    Private Sub SetCheckBoxes()
        Dim DispI As Display = m_Displays(SelectedIndex)
        If ctrl_Primary IsNot Nothing Then
            ctrl_Primary.Checked = DispI.Primary
            ctrl_Primary.Enabled = Not DispI.Primary
            If Not DispI.Attached Then
                ctrl_Primary.Enabled = False
            End If
        End If
        If ctrl_Attached IsNot Nothing Then
            ctrl_Attached.Checked = DispI.Attached
            ctrl_Attached.Enabled = Not DispI.Primary
        End If
        DispI = Nothing
    End Sub
#End Region
    ''' <summary>
    ''' handles message to debug the control through the use of graphical or text interfaces
    ''' </summary>
    Public Event DebugMSG(ByVal Message As String)
    ''' <summary>
    ''' The displays mananged by this control.
    ''' </summary>
    Private m_Displays() As Display
    ''' <summary>
    ''' Replaces the whole display array and resets the selection to 0, which runs the SelectedIndex
    ''' setter and so rebuilds the option lists and bound controls for the first display.
    ''' </summary>
    Private WriteOnly Property m_DisplaySet() As Display()
        Set(ByVal value As Display())
            m_Displays = value
            SelectedIndex = 0
        End Set
    End Property
    ''' <summary>
    ''' Returns the Registry ID of the Primary Monitor
    ''' </summary>
    Public ReadOnly Property PrimaryDisplayRegistryID() As Integer
        Get
            Dim Result As Integer
            Dim DDK As New WinAPI.DISPLAY_DEVICE
            ' cb must hold the structure's marshalled size before each EnumDisplayDevices call,
            ' which is why the loop builds a fresh structure for every next index.
            DDK.cb = Runtime.InteropServices.Marshal.SizeOf(DDK)
            Dim I As Integer = 0
            ' Walks device indexes from 0 until EnumDisplayDevices returns False, past the last
            ' device.
            While WinAPI.EnumDisplayDevices(Nothing, I, DDK, 0)
                ' True when the primary bit is already among StateFlags, since Or-ing a bit that
                ' is already set changes nothing; other bits don't affect the test.
                If DDK.StateFlags = (DDK.StateFlags Or WinAPI.Display_Device_Stateflags.DISPLAY_DEVICE_PRIMARY_DEVICE) Then
                    Result = I
                    Exit While
                Else
                    I += 1
                    DDK = New WinAPI.DISPLAY_DEVICE
                    DDK.cb = Runtime.InteropServices.Marshal.SizeOf(DDK)
                End If
            End While
            ' The index counts every device the API reports, including those InitializeDisplays
            ' skips, so it can differ from PrimaryDisplayID; with no primary device found it stays
            ' 0.
            Return Result
        End Get
    End Property
    ''' <summary>
    ''' All the displays managed by this control.
    ''' </summary>
    Public ReadOnly Property Displays() As Display()
        Get
            ' Returns the array itself, so callers edit the same Display objects whose events this
            ' component handles.
            Return m_Displays
        End Get
    End Property
    ''' <summary>
    ''' The index of the primary Display in the Displays array.
    ''' </summary>
    Public ReadOnly Property PrimaryDisplayID() As Integer
        Get
            Dim Result As Integer
            ' Returns the first display flagged primary, or 0 when none is.
            For c As Integer = 0 To m_Displays.Length - 1
                If m_Displays(c).Primary Then
                    Result = c
                    Exit For
                End If
            Next
            Return Result
        End Get
    End Property
    ''' <summary>
    ''' Index into m_Displays of the display the bound controls edit; starts at 0.
    ''' </summary>
    Private m_SelectedIndex As Integer = 0
    ''' <summary>
    ''' The index in the Displays array of the display curently being manupilated.
    ''' </summary>
    Public Property SelectedIndex() As Integer
        Get
            Return m_SelectedIndex
        End Get
        Set(ByVal value As Integer)
            ' Stored first because UpdateModes, SetCheckBoxes and the control refresh below all
            ' read SelectedIndex.
            m_SelectedIndex = value
            UpdateModes()
            ' The depth and frequency boxes are filled again from the lists of the display now selected.
            If (ctrl_bpp IsNot Nothing) Then BPPDisplay = ctrl_bpp
            If (ctrl_Frequency IsNot Nothing) Then FrequencyDisplay = ctrl_Frequency
            If ctrl_Panel IsNot Nothing Then
                ' Only the representation at the new index is marked selected.
                For c As Integer = 0 To ctrl_Displays.Count - 1
                    If value = c Then
                        ctrl_Displays(c).Selected = True
                    Else
                        ctrl_Displays(c).Selected = False
                    End If
                Next
            End If
            If (ctrl_DisplaySelect IsNot Nothing) Then
                ctrl_DisplaySelect.SelectedIndex = m_SelectedIndex
            End If
            If (ctrl_Size IsNot Nothing) Then
                ' The range is reset before Value because the newly selected display may offer a
                ' different number of sizes.
                ctrl_Size.Maximum = Sizes.Length - 1
                ctrl_Size.Value = Array.IndexOf(Of Drawing.Size)(Sizes, m_Displays(SelectedIndex).Size)
                If (ctrl_SizeString IsNot Nothing) Then
                    Dim Size As Drawing.Size = Me.Sizes(ctrl_Size.Value)
                    ctrl_SizeString.Text = String.Format("{0} by {1} pixles", Size.Width, Size.Height)
                End If
                Console.WriteLine(ctrl_Size.Value)
            End If
            'Set Ubiquitous Stuff
            SetCheckBoxes()
            SetPanelDisplayPositions()
            ' Raised last, once every bound control and the panel show the new display.
            RaiseEvent SelectedIndexChanged(Me, New EventArgs)
        End Set
    End Property
    Event SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Scale for the panel: with 16, a 1920 by 1080 display is drawn 120 by 68 pixels, since 67.5
    ''' rounds to the even 68.
    ''' </summary>
    Private m_DisplayDivider As Integer = 16
    ''' <summary>
    ''' The number by which to divide the graphic representation of the displays on the screen.
    ''' </summary>
    Public Property DisplayDivider() As Integer
        Get
            Return m_DisplayDivider
        End Get
        Set(ByVal value As Integer)
            m_DisplayDivider = value
            ' Redraws the panel at once with the new scale.
            SetPanelDisplayPositions()
        End Set
    End Property
    ''' <summary>
    ''' Occurs when a display's size is changed.
    ''' </summary>
    Public Event Display_SizeChanged(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Occurs when a display's Bit per pixel setting is changed.
    ''' </summary>
    Public Event Display_BitPerPixelChanged(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Occurs when a display's Frequency settings are changed.
    ''' </summary>
    Public Event Display_FrequencyChanged(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Occurs when a display's LocationChanged is changed.
    ''' </summary>
    Public Event Display_LocationChanged(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Occurs when a display's AttachedChanged is changed.
    ''' </summary>
    Public Event Display_AttachedChanged(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Occurs when a display's PrimaryChanged is changed. 
    ''' </summary>
    Public Event Display_PrimaryChanged(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Occurs when a display's StateFlagsChanged is changed.
    ''' </summary>
    Public Event Display_StateFlagsChanged(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Initializes the displays, and adds the events necesary to maintain the state of the component.
    ''' </summary>
    Public Sub InitializeDisplays()
        Dim Displays As New List(Of Display)
        Dim DDK As New WinAPI.DISPLAY_DEVICE
        DDK.cb = Runtime.InteropServices.Marshal.SizeOf(DDK)
        Dim I As Integer = 0
        While WinAPI.EnumDisplayDevices(Nothing, I, DDK, 0)
            ' Skips devices whose flags are exactly the mirroring-driver value and devices whose
            ' name contains "DISPLAYV" in any letter case.
            If (DDK.StateFlags <> WinAPI.Display_Device_Stateflags.DISPLAY_DEVICE_MIRRORING_DRIVER) And Not DDK.DeviceName.ToUpper.Contains("DISPLAYV") Then
                Dim Monitor As New WinAPI.DISPLAY_DEVICE
                Monitor.cb = Runtime.InteropServices.Marshal.SizeOf(Monitor)
                ' Passing the adapter name asks for the devices attached to that adapter. The
                ' index Nothing is 0, so only the first monitor is read, and the return value is
                ' ignored.
                WinAPI.EnumDisplayDevices(DDK.DeviceName, Nothing, Monitor, Nothing)
                Dim Display_1 As New Display(DDK, Monitor)
                Displays.Add(Display_1)
                ' Each display's change events go to the Disp_ handlers below, which keep the
                ' panel, boxes and checkboxes in step and re-raise them as this component's
                ' events.
                AddHandler Display_1.AttachedChanged, AddressOf Disp_AttachedChanged
                AddHandler Display_1.BitPerPixelChanged, AddressOf Disp_BitPerPixelChanged
                AddHandler Display_1.FrequencyChanged, AddressOf Disp_FrequencyChanged
                AddHandler Display_1.LocationChanged, AddressOf Disp_LocationChanged
                AddHandler Display_1.PrimaryChanged, AddressOf Disp_PrimaryChanged
                AddHandler Display_1.SizeChanged, AddressOf Disp_SizeChanged
                AddHandler Display_1.StateFlagsChanged, AddressOf Disp_StateFlagsChanged
            End If
            I += 1
        End While
        ' Assigning through m_DisplaySet also selects display 0; if no device passed the filter,
        ' UpdateModes indexes an empty array and this throws.
        m_DisplaySet = Displays.ToArray()
    End Sub
    ''' <summary>
    ''' Positions the displays to touch each other.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PositionDisplays()

        'position displays around the primary one.
        Dim OldSize As Integer = 0
        'position left
        Dim PrimaryLocation As Integer = PrimaryDisplayID
        ' Displays before the primary are laid leftward from x 0, each right edge meeting the
        ' previous left edge; widths [1280, 1920, 1024] with the primary at index 1 put display 0
        ' at x -1280.
        For c As Integer = PrimaryLocation - 1 To 0 Step -1
            OldSize -= m_Displays(c).Size.Width
            m_Displays(c).Location = New Drawing.Point(OldSize, m_Displays(c).Location.Y)
        Next
        OldSize = 0
        ' The primary starts at x 0 and later displays follow to its right, so in that example
        ' display 2 lands at x 1920. Y values are kept, and detached displays still take up width.
        For c As Integer = PrimaryLocation To m_Displays.Length - 1
            m_Displays(c).Location = New Drawing.Point(OldSize, m_Displays(c).Location.Y)
            OldSize += m_Displays(c).Size.Width
        Next

    End Sub
    Private Sub Disp_SizeChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Layout comes first because a new width moves the neighbours; the depth list is then
        ' rebuilt because it depends on the new size.
        PositionDisplays()
        UpdateModes()
        If ctrl_bpp IsNot Nothing Then
            ctrl_bpp.SuspendLayout()
            ctrl_bpp.Items.Clear()
            For Each bpp As Integer In m_BPPS
                ctrl_bpp.Items.Add(String.Format("{0} bit", bpp))
            Next
            ctrl_bpp.SelectedIndex = m_BPPS.IndexOf(m_Displays(SelectedIndex).BitsPerPixel)
            ' When the old depth isn't offered at the new size the first one is chosen, and that
            ' selection raises the combo's event, which writes the depth to the display.
            If ctrl_bpp.SelectedIndex = -1 AndAlso ctrl_bpp.Items.Count > 0 Then ctrl_bpp.SelectedIndex = 0
            ctrl_bpp.ResumeLayout()
        End If
        SetPanelDisplayPositions()
        RaiseEvent Display_SizeChanged(sender, e)
    End Sub
    Private Sub Disp_BitPerPixelChanged(ByVal sender As Object, ByVal e As EventArgs)
        If ctrl_bpp IsNot Nothing Then
            ctrl_bpp.SelectedIndex = m_BPPS.IndexOf(m_Displays(SelectedIndex).BitsPerPixel)
        End If
        ' Frequencies depend on both size and depth, so they are recomputed after a depth change,
        ' and the box falls back to its first entry when the old rate isn't offered.
        UpdateModes()
        If ctrl_Frequency IsNot Nothing Then
            ctrl_Frequency.SuspendLayout()
            ctrl_Frequency.Items.Clear()
            For Each Freq As Integer In m_Frequencies
                ctrl_Frequency.Items.Add(String.Format("{0} Htz", Freq))
            Next
            ctrl_Frequency.SelectedIndex = m_Frequencies.IndexOf(m_Displays(SelectedIndex).Frequency)
            If ctrl_Frequency.SelectedIndex = -1 AndAlso ctrl_Frequency.Items.Count > 0 Then ctrl_Frequency.SelectedIndex = 0
            ctrl_Frequency.ResumeLayout()
        End If
        RaiseEvent Display_BitPerPixelChanged(sender, e)
    End Sub
    Private Sub Disp_FrequencyChanged(ByVal sender As Object, ByVal e As EventArgs)
        If ctrl_Frequency IsNot Nothing Then
            ' Only selects the matching item again; the lists stay as they are because a frequency
            ' change doesn't alter which modes apply.
            ctrl_Frequency.SelectedIndex = m_Frequencies.IndexOf(m_Displays(SelectedIndex).Frequency)
        End If
        RaiseEvent Display_FrequencyChanged(sender, e)
    End Sub
    Private Sub Disp_LocationChanged(ByVal sender As Object, ByVal e As EventArgs)
        SetPanelDisplayPositions()
        RaiseEvent Display_LocationChanged(sender, e)
    End Sub
    Private Sub Disp_AttachedChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Attaching or detaching can change the layout, so positions are recomputed and the
        ' checkbox states refreshed.
        PositionDisplays()
        SetCheckBoxes()
        RaiseEvent Display_AttachedChanged(sender, e)
    End Sub
    Private Sub Disp_PrimaryChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Finds which display became primary and clears the primary field on all the others, so
        ' only the sender keeps it before the displays are laid out around it.
        Dim Index As Integer = Array.IndexOf(Of Display)(m_Displays, DirectCast(sender, Display))
        For c As Integer = 0 To m_Displays.Length - 1
            If (c <> Index) Then
                m_Displays(c).m_Primary = False
            End If
        Next
        'position displays around this one.
        PositionDisplays()
        SetCheckBoxes()
        RaiseEvent Display_PrimaryChanged(sender, e)
    End Sub
    Private Sub Disp_StateFlagsChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent Display_StateFlagsChanged(sender, e)
    End Sub
    Public Sub ctrl_Panel_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        ' The clicked representation carries its display number, and assigning SelectedIndex runs
        ' the full refresh.
        SelectedIndex = DirectCast(sender, ctrlDisp).ScreenNumber
    End Sub
    Public Sub ctrl_DisplaySelect_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        SelectedIndex = DirectCast(sender, ComboBox).SelectedIndex
    End Sub
    Public Sub ctrl_Size_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' The trackbar's tick is an index into Sizes, and the label is refreshed from the same
        ' tick.
        m_Displays(SelectedIndex).Size = Me.Sizes(ctrl_Size.Value)
        If (ctrl_SizeString IsNot Nothing) Then
            Dim Size As Drawing.Size = Me.Sizes(ctrl_Size.Value)
            ctrl_SizeString.Text = String.Format("{0} by {1} pixles", Size.Width, Size.Height)
        End If
    End Sub
    Public Sub ctrl_bpp_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        m_Displays(SelectedIndex).BitsPerPixel = m_BPPS(ctrl_bpp.SelectedIndex)
    End Sub
    Public Sub ctrl_Frequency_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        m_Displays(SelectedIndex).Frequency = m_Frequencies(ctrl_Frequency.SelectedIndex)
    End Sub
    Public Sub ctrl_Primary_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Unchecking is ignored; a display stops being primary only when another one is made
        ' primary.
        If ctrl_Primary.Checked Then Displays(SelectedIndex).SetPrimary()
    End Sub
    Public Sub ctrl_Attach_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' The panel is redrawn so the representation shows the new attached state at once.
        m_Displays(SelectedIndex).Attached = ctrl_Attached.Checked
        SetPanelDisplayPositions()
    End Sub
    Public Sub ctrl_panel_SizeChanged(ByVal sender As Object, ByVal e As EventArgs)
        SetPanelDisplayPositions()
    End Sub
    Private m_Sizes As New List(Of Drawing.Size)
    ''' <summary>
    ''' The sizes available to the selected display.
    ''' </summary>
    Public ReadOnly Property Sizes() As Drawing.Size()
        Get
            ' ToArray hands out a copy, so callers can't change the lists that UpdateModes keeps.
            Return m_Sizes.ToArray()
        End Get
    End Property
    Private m_BPPS As New List(Of Integer)
    ''' <summary>
    ''' The Bits per pixel available to the selected display.
    ''' </summary>
    Public ReadOnly Property BPPS() As Integer()
        Get
            Return m_BPPS.ToArray()
        End Get
    End Property
    Private m_Frequencies As New List(Of Integer)
    ''' <summary>
    ''' The Frequencies Available to the selected display.
    ''' </summary>
    Public ReadOnly Property Frequencies() As Integer()
        Get
            Return m_Frequencies.ToArray()
        End Get
    End Property
    ''' <summary>
    ''' Raised at the end of every UpdateModes, which runs after each selection change and each size
    ''' or depth change.
    ''' </summary>
    Event DisplayCapacitiesChanged(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Rebuilds the three lists from the selected display's modes, each narrower than the last:
    ''' every distinct size, then the depths offered at the current size, then the frequencies
    ''' offered at the current size and depth. Duplicates are dropped and the order of Modes is
    ''' kept.
    ''' </summary>
    Private Sub UpdateModes()
        'SubRoutine Updates the viable Properties List for the selected screen.
        Dim Disp As Display = m_Displays(SelectedIndex)
        'Set Sizes
        m_Sizes.Clear()
        For Each Mode As Mode In Disp.Modes
            If Not m_Sizes.Contains(Mode.Size) Then
                m_Sizes.Add(Mode.Size)
            End If
        Next
        'Set BPP
        m_BPPS.Clear()
        For Each Mode As Mode In Disp.Modes
            If Mode.Size.Equals(Disp.Size) Then
                If Not m_BPPS.Contains(Mode.BitsPerPixel) Then
                    m_BPPS.Add(Mode.BitsPerPixel)
                End If
            End If
        Next
        'Set Frequency
        m_Frequencies.Clear()
        ' For example, modes (1920x1080,32,60), (1920x1080,32,75), (1920x1080,16,60) and
        ' (1280x1024,32,60), with the display at 1920x1080 and 32 bits, give sizes [1920x1080,
        ' 1280x1024], depths [32, 16] and frequencies [60, 75].
        For Each Mode As Mode In Disp.Modes
            If Mode.Size.Equals(Disp.Size) AndAlso Mode.BitsPerPixel.Equals(Disp.BitsPerPixel) Then
                If Not m_Frequencies.Contains(Mode.Frequency) Then
                    m_Frequencies.Add(Mode.Frequency)
                End If
            End If
        Next
        RaiseEvent DisplayCapacitiesChanged(Me, New EventArgs)
    End Sub
    ''' <summary>
    ''' Sets the Positions of the Display Representations on the screen.
    ''' </summary>
    Public Sub SetPanelDisplayPositions()
        If ctrl_Panel IsNot Nothing Then
            Dim bScreen As New Rectangle(New Drawing.Point(0, 0), ctrl_Panel.Size)
            ' Horizontal placement is measured from display 0, not the primary: the offset puts
            ' display 0's right edge at the panel's centre.
            Dim Offset As New Drawing.Size(-m_Displays(0).Location.X, 0)
            Offset.Width += (((bScreen.Width * m_DisplayDivider) / 2) - m_Displays(0).Size.Width)
            Dim RMax As Integer = 0
            For Each Display As Display In m_Displays
                If Display.Size.Height > RMax Then RMax = Display.Size.Height
            Next
            ' Vertically the tallest display is centred in the panel.
            Offset.Height += (((bScreen.Height * m_DisplayDivider) / 2) - (RMax / 2))

            For c As Integer = 0 To m_Displays.Length - 1
                Dim ctrlDisp As ctrlDisp = ctrl_Displays(c)
                ' Needs as many representations as displays; an error placing one of them is
                ' dropped and the loop moves on to the next.
                Try
                    ctrlDisp.Attached = m_Displays(c).Attached
                    ' Example: a 200 by 150 panel, divider 16, display 0 at x 0 and 1920 wide,
                    ' tallest 1080. Offset.Width is 1600 - 1920 = -320 and Offset.Height is 1200 -
                    ' 540 = 660, so display 0 is drawn at (-20, 41), its right edge at 100, the
                    ' panel's middle.
                    ctrlDisp.Location = New Drawing.Point((m_Displays(c).Location.X + Offset.Width) / m_DisplayDivider, (m_Displays(c).Location.Y + Offset.Height) / m_DisplayDivider)
                    ctrlDisp.Size = New Drawing.Size(m_Displays(c).Size.Width / m_DisplayDivider, m_Displays(c).Size.Height / m_DisplayDivider)
                Catch ex As Exception

                End Try
            Next


        End If
    End Sub
    ''' <summary>
    ''' Updates the settings for all the displays based on the settings/status of each display
    ''' </summary>
    Public Function UpdateSettings() As WinAPI.DisplaySetting_Results
        ' Applies the in-memory settings of every managed display.
        Return UpdateSettings(m_Displays)
    End Function
    Public Function UpdateSettings(ByVal Displays() As Display) As WinAPI.DisplaySetting_Results

        Dim PrimaryDDK As New WinAPI.DISPLAY_DEVICE
        PrimaryDDK.cb = Runtime.InteropServices.Marshal.SizeOf(PrimaryDDK)
        ' Looks up the device Windows currently treats as primary. If it differs from the display
        ' flagged primary in m_Displays, the switch is staged and committed before any other
        ' change.
        WinAPI.EnumDisplayDevices(Nothing, PrimaryDisplayRegistryID, PrimaryDDK, 0)
        If PrimaryDDK.DeviceName <> m_Displays(PrimaryDisplayID).DeviceName Then
            SetPrimaryDisplay(PrimaryDDK.DeviceName, m_Displays(PrimaryDisplayID).DeviceName)
        End If
        ' Starts as success and takes the code of any staging or commit call that fails, so the
        ' last failure is the one returned.
        Dim Result As WinAPI.DisplaySetting_Results = WinAPI.DisplaySetting_Results.DISP_CHANGE_SUCCESSFUL
        Dim Waittime As Date

        For Each Disp As Display In Displays
            If Not Disp.Attached Then
                Dim DEV As New WinAPI.DEVMODE
                ' New Char(31) gives 32 null characters for each name field, and dmSize tells the
                ' API how large the structure is.
                DEV.dmDeviceName = New [String](New Char(31) {})
                DEV.dmFormName = New [String](New Char(31) {})
                DEV.dmSize = CType(Runtime.InteropServices.Marshal.SizeOf(DEV), Short)
                ' A detached display is staged with zero width, height and position; CDS_NORESET
                ' writes this to the registry without applying it yet.
                DEV.dmFields = WinAPI.DEVMODE_Flags.DM_PELSWIDTH Or WinAPI.DEVMODE_Flags.DM_PELSHEIGHT Or WinAPI.DEVMODE_Flags.DM_POSITION
                DEV.dmPelsWidth = 0
                DEV.dmPelsHeight = 0
                DEV.dmPosition.x = 0
                DEV.dmPosition.y = 0
                Dim DetachResult As WinAPI.DisplaySetting_Results = WinAPI.ChangeDisplaySettingsEx(Disp.DeviceName, DEV, 0, WinAPI.DeviceFlags.CDS_UPDATEREGISTRY Or WinAPI.DeviceFlags.CDS_NORESET, 0)
                RaiseEvent DebugMSG(" -UpdateSettings \ NotAttached \ Device= " & Disp.DeviceName & " " & DetachResult.ToString())
                If DetachResult <> WinAPI.DisplaySetting_Results.DISP_CHANGE_SUCCESSFUL Then Result = DetachResult
            Else
                Dim DEV As New WinAPI.DEVMODE
                DEV.dmDeviceName = New [String](New Char(31) {})
                DEV.dmFormName = New [String](New Char(31) {})
                DEV.dmSize = CType(Runtime.InteropServices.Marshal.SizeOf(DEV), Short)
                ' The attached branch stages depth, size, position and frequency together, and
                ' CDS_SET_PRIMARY is added only for the display flagged primary.
                DEV.dmFields = WinAPI.DEVMODE_Flags.DM_BITSPERPEL Or WinAPI.DEVMODE_Flags.DM_PELSWIDTH Or WinAPI.DEVMODE_Flags.DM_PELSHEIGHT Or WinAPI.DEVMODE_Flags.DM_DISPLAYFLAGS Or WinAPI.DEVMODE_Flags.DM_DISPLAYFREQUENCY Or WinAPI.DEVMODE_Flags.DM_POSITION
                DEV.dmPelsWidth = Disp.Size.Width
                DEV.dmPelsHeight = Disp.Size.Height
                DEV.dmPosition.x = Disp.Location.X
                DEV.dmPosition.y = Disp.Location.Y
                DEV.dmBitsPerPel = Disp.BitsPerPixel
                DEV.dmDisplayFrequency = Disp.Frequency
                Dim AttachFlags As WinAPI.DeviceFlags = WinAPI.DeviceFlags.CDS_UPDATEREGISTRY Or WinAPI.DeviceFlags.CDS_NORESET
                If Disp.Primary Then AttachFlags = AttachFlags Or WinAPI.DeviceFlags.CDS_SET_PRIMARY
                Dim AttachResult As WinAPI.DisplaySetting_Results = WinAPI.ChangeDisplaySettingsEx(Disp.DeviceName, DEV, 0, AttachFlags, 0)
                RaiseEvent DebugMSG(" -UpdateSettings \ Attached \ Device= " & Disp.DeviceName & " " & AttachResult.ToString())
                If AttachResult <> WinAPI.DisplaySetting_Results.DISP_CHANGE_SUCCESSFUL Then Result = AttachResult
            End If
        Next

        ' Waits 10 seconds before committing, pumping the message loop every 250 ms so the form
        ' keeps repainting.
        Waittime = Now()
        While (Now() <= Waittime.AddSeconds(10))
            Application.DoEvents()
            System.Threading.Thread.Sleep(250)
        End While

        ' Commits from last to first with a structure that selects no fields and has no
        ' CDS_NORESET, so each device applies what was staged for it.
        For c As Integer = Displays.Length - 1 To 0 Step -1
            Dim DisplaySettingsp As New WinAPI.DEVMODE()
            DisplaySettingsp.dmDeviceName = New [String](New Char(31) {})
            DisplaySettingsp.dmFormName = New [String](New Char(31) {})
            DisplaySettingsp.dmSize = CType(Runtime.InteropServices.Marshal.SizeOf(DisplaySettingsp), Short)
            Dim Resultsp As WinAPI.DisplaySetting_Results = WinAPI.ChangeDisplaySettingsEx(Displays(c).DeviceName, DisplaySettingsp, 0, WinAPI.DeviceFlags.CDS_UPDATEREGISTRY, 0)
            WinAPI.OutputDebugString(Resultsp.ToString() & vbCrLf)
            RaiseEvent DebugMSG(" -UpdateSettings \ Other \ Device= " & Displays(c).DeviceName & " " & Resultsp.ToString())
            If Resultsp <> WinAPI.DisplaySetting_Results.DISP_CHANGE_SUCCESSFUL Then Result = Resultsp
        Next
        ' Reads the devices again so Displays matches the system's new state; this replaces the
        ' array and resets SelectedIndex to 0.
        InitializeDisplays()
        Return Result
    End Function
    ''' <summary>
    ''' Sets a New primary display.
    ''' </summary>
    ''' <param name="OldPrimary">The Old Primary display</param>
    ''' <param name="NewPrimary">The New primary display</param>
    ''' <remarks></remarks>
    Public Sub SetPrimaryDisplay(ByVal OldPrimary As String, ByVal NewPrimary As String)
        'Get Displaysettings of New primary
        Dim Result As WinAPI.DisplaySetting_Results = WinAPI.DisplaySetting_Results.DISP_CHANGE_SUCCESSFUL
        ' The new primary's registry settings are read only for their width.
        Dim DmPrimary As WinAPI.DEVMODE = NewDevMode()
        WinAPI.EnumDisplaySettings(NewPrimary, WinAPI.Enum_DisplaySettings_Mode.ENUM_REGISTRY_SETTINGS, DmPrimary)
        'Move former primary to the right.
        Dim DmP As WinAPI.DEVMODE = NewDevMode()
        DmP.dmFields = WinAPI.DEVMODE_Flags.DM_POSITION
        ' The old primary is staged just to the right of the new one; a new primary 1920 wide puts
        ' it at (1920, 0).
        DmP.dmPosition.x = DmPrimary.dmPelsWidth
        DmP.dmPosition.y = 0
        Result = WinAPI.ChangeDisplaySettingsEx(OldPrimary, DmP, 0, WinAPI.DeviceFlags.CDS_NORESET Or WinAPI.DeviceFlags.CDS_UPDATEREGISTRY, 0)
        Console.WriteLine(Result.ToString())
        RaiseEvent DebugMSG(" -SetPrimaryDisplayDM1(" & DmPrimary.dmPelsWidth.ToString & " ,0) " & Result.ToString())

        'move new display to 0,0......
        Dim NpP As WinAPI.DEVMODE = NewDevMode()
        WinAPI.EnumDisplaySettings(NewPrimary, WinAPI.Enum_DisplaySettings_Mode.ENUM_REGISTRY_SETTINGS, NpP)
        Dim DmNp As WinAPI.DEVMODE = NewDevMode()
        DmNp.dmFields = WinAPI.DEVMODE_Flags.DM_POSITION
        DmNp.dmPosition.x = 0
        DmNp.dmPosition.y = 0
        ' The new primary is staged at the origin with CDS_SET_PRIMARY; both moves carry
        ' CDS_NORESET, so neither is applied on its own.
        Result = WinAPI.ChangeDisplaySettingsEx(NewPrimary, DmNp, 0, WinAPI.DeviceFlags.CDS_NORESET Or WinAPI.DeviceFlags.CDS_SET_PRIMARY Or WinAPI.DeviceFlags.CDS_UPDATEREGISTRY, 0)
        Console.WriteLine(Result.ToString())
        RaiseEvent DebugMSG(" -SetPrimaryDisplayDm2(0,0) " & Result.ToString())

        'Lets try setting them back all at once

        Dim DmP_Update As WinAPI.DEVMODE = NewDevMode
        ' Each device is then committed with an empty structure and no CDS_NORESET; Result only
        ' feeds the debug output and is not returned.
        Result = WinAPI.ChangeDisplaySettingsEx(OldPrimary, DmP_Update, 0, WinAPI.DeviceFlags.CDS_UPDATEREGISTRY, 0)
        Console.WriteLine(Result.ToString())
        RaiseEvent DebugMSG(" -SetPrimaryDisplayDm5 " & Result.ToString())

        Dim DmNp_Update As WinAPI.DEVMODE = NewDevMode()
        Result = WinAPI.ChangeDisplaySettingsEx(NewPrimary, DmNp_Update, 0, WinAPI.DeviceFlags.CDS_SET_PRIMARY Or WinAPI.DeviceFlags.CDS_UPDATEREGISTRY, 0)
        Console.WriteLine(Result.ToString())
        RaiseEvent DebugMSG(" -SetPrimaryDisplayDm6 " & Result.ToString())
        Console.WriteLine(Result.ToString())
    End Sub
    ''' <summary>
    ''' Creates a New DEVMODE structure initialized to correct values for system use.
    ''' </summary>
    ''' <returns>a New DEVMODE structure initialized to correct values for system use.</returns>
    ''' <remarks></remarks>
    Public Function NewDevMode() As WinAPI.DEVMODE
        ' Builds the blank structure the commit calls pass: 32-character name fields, dmSize set
        ' and no fields selected.
        Dim Output As New WinAPI.DEVMODE()
        Output.dmDeviceName = New [String](New Char(31) {})
        Output.dmFormName = New [String](New Char(31) {})
        Output.dmSize = CType(Runtime.InteropServices.Marshal.SizeOf(Output), Short)
        Return Output
    End Function
End Class
