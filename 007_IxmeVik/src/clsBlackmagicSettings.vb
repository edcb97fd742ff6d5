' Holds a serializable set of capture-card and switcher options. These cover whether a card is
' installed and whether switcher mode is supported and enabled, names and short descriptions for
' four switcher inputs, and settings for two SDI outputs. Each property wraps a private field with
' a default. Only Switcher_SelectedInput and Switcher_SelectedTransition add logic, replacing an
' empty value when read.
Imports System.Runtime.InteropServices

<Serializable()> _
Public Class clsBlackmagicSettings

    ''' <summary>
    ''' The three flags start False and are independent; nothing derives one from another, so
    ''' EnableSwitcherMode can be True while IsSwitcherModeSupported is False.
    ''' </summary>
    Private _CardINstalled As Boolean = False
    Property IsCaptureCardInstalled() As Boolean
        Get
            Return _CardINstalled
        End Get
        Set(ByVal value As Boolean)
            _CardINstalled = value
        End Set
    End Property

    Private _SwitcherSupported As Boolean = False
    Property IsSwitcherModeSupported() As Boolean
        Get
            Return _SwitcherSupported
        End Get
        Set(ByVal value As Boolean)
            _SwitcherSupported = value
        End Set
    End Property

    Private _SwitcherEnabled As Boolean = False
    Property EnableSwitcherMode() As Boolean
        Get
            Return _SwitcherEnabled
        End Get
        Set(ByVal value As Boolean)
            _SwitcherEnabled = value
        End Set
    End Property

    Private _Switcher_SelectedInput As String = ""
    Property Switcher_SelectedInput() As String
        Get
            ' An empty selection falls back to the current Switcher_Input1 and stores it, so the
            ' first read fixes the choice and later changes to Switcher_Input1 do not move it. In
            ' VB, Nothing compares equal to "", so a Nothing value falls back too.
            If _Switcher_SelectedInput = "" Then _Switcher_SelectedInput = _Switcher_Input1
            Return _Switcher_SelectedInput
        End Get
        Set(ByVal value As String)
            _Switcher_SelectedInput = value
        End Set
    End Property
    Private _Switcher_SelectedTransition As String = "Cut"
    Property Switcher_SelectedTransition() As String
        Get
            ' Same fallback as the selected input: an empty or Nothing transition is reset to
            ' "Cut" and stored when read.
            If _Switcher_SelectedTransition = "" Then _Switcher_SelectedTransition = "Cut"
            Return _Switcher_SelectedTransition
        End Get
        Set(ByVal value As String)
            _Switcher_SelectedTransition = value
        End Set
    End Property

    ''' <summary>
    ''' Four input names, numbered 1 to 4, each with a default device name. The setter of
    ''' Switcher_SelectedInput does not check that its value matches one of them.
    ''' </summary>
    Private _Switcher_Input1 As String = "Decklink Quad (1)"
    Property Switcher_Input1() As String
        Get
            Return _Switcher_Input1
        End Get
        Set(ByVal value As String)
            _Switcher_Input1 = value
        End Set
    End Property

    Private _Switcher_Input2 As String = "Decklink Quad (2)"
    Property Switcher_Input2() As String
        Get
            Return _Switcher_Input2
        End Get
        Set(ByVal value As String)
            _Switcher_Input2 = value
        End Set
    End Property

    Private _Switcher_Input3 As String = "Decklink Quad (3)"
    Property Switcher_Input3() As String
        Get
            Return _Switcher_Input3
        End Get
        Set(ByVal value As String)
            _Switcher_Input3 = value
        End Set
    End Property

    Private _Switcher_Input4 As String = "Decklink Quad (4)"
    Property Switcher_Input4() As String
        Get
            Return _Switcher_Input4
        End Get
        Set(ByVal value As String)
            _Switcher_Input4 = value
        End Set
    End Property


    ''' <summary>
    ''' Placeholder text until assigned; these descriptions are stored separately from the input
    ''' names above and never derived from them.
    ''' </summary>
    Private _Switcher_Input1_ShortDesc As String = "[Input 1 - No Source]"
    Property Switcher_Input1_ShortDesc() As String
        Get
            Return _Switcher_Input1_ShortDesc
        End Get
        Set(ByVal value As String)
            _Switcher_Input1_ShortDesc = value
        End Set
    End Property

    Private _Switcher_Input2_ShortDesc As String = "[Input 2 - No Source]"
    Property Switcher_Input2_ShortDesc() As String
        Get
            Return _Switcher_Input2_ShortDesc
        End Get
        Set(ByVal value As String)
            _Switcher_Input2_ShortDesc = value
        End Set
    End Property

    Private _Switcher_Input3_ShortDesc As String = "[Input 3 - No Source]"
    Property Switcher_Input3_ShortDesc() As String
        Get
            Return _Switcher_Input3_ShortDesc
        End Get
        Set(ByVal value As String)
            _Switcher_Input3_ShortDesc = value
        End Set
    End Property

    Private _Switcher_Input4_ShortDesc As String = "[Input 4 - No Source]"
    Property Switcher_Input4_ShortDesc() As String
        Get
            Return _Switcher_Input4_ShortDesc
        End Get
        Set(ByVal value As String)
            _Switcher_Input4_ShortDesc = value
        End Set
    End Property

#Region "Custom Output Device Settings"
    'These 8 Fields are only useful if the Launch Pad is assigned the 
    '3rd SDI Port in Default mode OR the 3rd and 4th SDI Ports in Switcher Mode
    '-- First pair (or first in 1 card device)
    Private _LP3_SDI1_CapID As Integer = -1
    ''' <summary>
    ''' The capability ID starts at -1 until assigned, the description starts empty, and both
    ''' booleans start False.
    ''' </summary>
    Property LaunchPad3_SDI1_CapabiltityID() As Integer
        Get
            Return _LP3_SDI1_CapID
        End Get
        Set(ByVal value As Integer)
            _LP3_SDI1_CapID = value
        End Set
    End Property
    Private _LP3_SDI1_OutputDesc As String = ""
    Property LaunchPad3_SDI1_OutputDescription() As String
        Get
            Return _LP3_SDI1_OutputDesc
        End Get
        Set(ByVal value As String)
            _LP3_SDI1_OutputDesc = value
        End Set
    End Property
    Private _LP3_SDI1_KF As Boolean = False
    Property LaunchPad3_SDI1_KeyAndFill() As Boolean
        Get
            Return _LP3_SDI1_KF
        End Get
        Set(ByVal value As Boolean)
            _LP3_SDI1_KF = value
        End Set
    End Property
    Private _LP3_SDI1_LE As Boolean = False
    Property LaunchPad3_SDI1_LiveEnabled() As Boolean
        Get
            Return _LP3_SDI1_LE
        End Get
        Set(ByVal value As Boolean)
            _LP3_SDI1_LE = value
        End Set
    End Property

    '-- 2nd Pair (or 2nd in 1 card device)
    Private _LP3_SDI2_CapID As Integer = -1
    ''' <summary>
    ''' The second output's four values mirror the first, with the same defaults, and are kept
    ''' independently of it.
    ''' </summary>
    Property LaunchPad3_SDI2_CapabiltityID() As Integer
        Get
            Return _LP3_SDI2_CapID
        End Get
        Set(ByVal value As Integer)
            _LP3_SDI2_CapID = value
        End Set
    End Property
    Private _LP3_SDI2_OutputDesc As String = ""
    Property LaunchPad3_SDI2_OutputDescription() As String
        Get
            Return _LP3_SDI2_OutputDesc
        End Get
        Set(ByVal value As String)
            _LP3_SDI2_OutputDesc = value
        End Set
    End Property
    Private _LP3_SDI2_KF As Boolean = False
    Property LaunchPad3_SDI2_KeyAndFill() As Boolean
        Get
            Return _LP3_SDI2_KF
        End Get
        Set(ByVal value As Boolean)
            _LP3_SDI2_KF = value
        End Set
    End Property
    Private _LP3_SDI2_LE As Boolean = False
    Property LaunchPad3_SDI2_LiveEnabled() As Boolean
        Get
            Return _LP3_SDI2_LE
        End Get
        Set(ByVal value As Boolean)
            _LP3_SDI2_LE = value
        End Set
    End Property
#End Region


End Class
