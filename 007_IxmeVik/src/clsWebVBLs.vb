' Stores numbered text variables in the current user's registry and fits each value to a fixed
' width. SaveVBL justifies the variable it is given, creates the ObraVia\Launchpad\VariableN key
' path and writes five values as strings. GetVBL opens that key read-only, fills in placeholders
' when the key is absent, and justifies again on the way out, so a saved and reloaded value comes
' back at the same width. Both rely on the private Justify, which truncates or pads to MaxChar.
' clsXPathDataSRC and its nested clsXPathVBL are serializable settings holders whose setters
' mostly just store, a few dropping empty input or clamping.
Imports PC_VolumeControl
Imports Microsoft.Win32
Public Class clsWebVBLs
    ''' <summary>
    ''' SaveVBL writes the member name rather than the number, so renaming a member changes the
    ''' stored text. GetVBL never reads that value back and sets TextMSG on every variable it
    ''' returns, and TextMSG is the only type that Justify pads.
    ''' </summary>
    Public Enum VblType
        NotSet = 0
        TextMSG = 1
    End Enum

    ''' <summary>
    ''' Center pads both sides in Justify, the odd space going to the right.
    ''' </summary>
    Public Enum Justification
        ''' <summary>
        ''' SaveVBL stores these as integers and GetVBL converts the stored number straight back, so
        ''' renumbering a member would change how existing registry entries are read. Justify pads
        ''' NotSet the same way as Left.
        ''' </summary>
        NotSet = 0
        Right = 1
        Left = 2
        Center = 3
    End Enum

    ''' <summary>
    ''' One numbered text variable, kept under Software\ObraVia\Launchpad\VariableN in the current
    ''' user's registry.
    ''' </summary>
    Public Class classVBL
        ''' <summary>
        ''' A new instance stays NotSet, so Justify only truncates its value until the type is set
        ''' to TextMSG.
        ''' </summary>
        Private myType As VblType = VblType.NotSet
        ''' <summary>
        ''' Zero or less turns Justify off, and the value is kept as it is, however long.
        ''' </summary>
        Private myMaxChr As Integer
        Private myJustify As Justification
        ''' <summary>
        ''' After SaveVBL or GetVBL has run, this holds the justified text, so it can carry padding
        ''' spaces.
        ''' </summary>
        Private myValue As String
        Private myDesc As String

        Public Property VBLType() As VblType
            Get
                Return myType
            End Get
            Set(ByVal value As VblType)
                myType = value
            End Set
        End Property

        Public Property MaxChar() As Integer
            Get
                Return myMaxChr
            End Get
            Set(ByVal value As Integer)
                myMaxChr = value
            End Set
        End Property

        Public Property TextJustification() As Justification
            Get
                Return myJustify
            End Get
            Set(ByVal value As Justification)
                myJustify = value
            End Set
        End Property

        Public Property VBLValue() As String
            Get
                Return myValue
            End Get
            Set(ByVal value As String)
                myValue = value
            End Set
        End Property

        Public Property VBLDesc() As String
            Get
                Return myDesc
            End Get
            Set(ByVal value As String)
                myDesc = value
            End Set
        End Property

        ''' <summary>
        ''' Works on clsVBL, not on the instance it is called on, and changes that argument: its
        ''' value becomes the justified text and an empty description becomes the default name. A
        ''' failure while opening or creating the keys, or while writing the values, ends the call
        ''' quietly and nothing is reported to the caller.
        ''' </summary>
        Public Sub SaveVBL(ByVal VBLNumber As Integer, ByVal clsVBL As clsWebVBLs.classVBL)
            Dim SoftReg As RegistryKey = Nothing
            Dim ObraViaReg As RegistryKey = Nothing
            Dim LaunchPadReg As RegistryKey = Nothing
            Dim VBLReg As RegistryKey = Nothing

            ' Justifying before writing means the registry holds the fitted text. For example,
            ' "Goal" with MaxChar 6 and Right justification is stored as "  Goal".
            clsVBL.VBLValue = Justify(clsVBL)
            ' CreateSubKey opens a key that exists and creates one that is missing, so every level
            ' of the path exists after these calls.
            Try
                'open the software registry
                SoftReg = Registry.CurrentUser.OpenSubKey("Software", True)
                'add a registry key
                ObraViaReg = SoftReg.CreateSubKey("ObraVia")
                'add a registry key
                LaunchPadReg = ObraViaReg.CreateSubKey("Launchpad")
                VBLReg = LaunchPadReg.CreateSubKey("Variable" & VBLNumber.ToString)
            Catch ex As Exception
                ' Keys opened before the failure are released here because the Return below skips
                ' the cleanup at the end of the method.
                If Not SoftReg Is Nothing Then SoftReg.Dispose()
                SoftReg = Nothing
                If Not ObraViaReg Is Nothing Then ObraViaReg.Dispose()
                ObraViaReg = Nothing

                If Not LaunchPadReg Is Nothing Then LaunchPadReg.Dispose()
                LaunchPadReg = Nothing
                If Not VBLReg Is Nothing Then VBLReg.Dispose()
                VBLReg = Nothing
                Return
            End Try
            If Not VBLReg Is Nothing Then
                Try
                    ' The type is stored as its enum name, such as "TextMSG". A Nothing value
                    ' is stored as an empty string.
                    VBLReg.SetValue("VBLType", clsVBL.myType.ToString)
                    VBLReg.SetValue("VBLValue", If(clsVBL.myValue, ""))
                    ' MaxChars and Justify are written as decimal strings, for example "10" and
                    ' "3" for Center, and GetVBL converts them back to numbers.
                    VBLReg.SetValue("MaxChars", clsVBL.myMaxChr.ToString)
                    VBLReg.SetValue("Justify", CInt(clsVBL.myJustify).ToString)
                    ' In Visual Basic a Nothing string also compares equal to "", so an unset
                    ' description gets the default too, for example "Variable4" for number 4.
                    If clsVBL.myDesc = "" Then
                        clsVBL.myDesc = "Variable" & VBLNumber
                    End If
                    VBLReg.SetValue("VBLDesc", clsVBL.myDesc.ToString)

                Catch ex As Exception
                End Try
            End If
            ' Keys are released child first, from the variable key up to Software.
            If Not VBLReg Is Nothing Then
                VBLReg.Dispose()
                VBLReg = Nothing
            End If
            If Not LaunchPadReg Is Nothing Then
                LaunchPadReg.Dispose()
                LaunchPadReg = Nothing
            End If
            If Not ObraViaReg Is Nothing Then
                ObraViaReg.Dispose()
                ObraViaReg = Nothing
            End If
            If Not SoftReg Is Nothing Then
                SoftReg.Dispose()
                SoftReg = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Returns Nothing only when opening the key throws. A key that does not exist yields a
        ''' placeholder variable instead.
        ''' </summary>
        Public Function GetVBL(ByVal VBLNumber As Integer) As clsWebVBLs.classVBL
            Dim clsVBL As New clsWebVBLs.classVBL
            Dim ClkReg As Microsoft.Win32.RegistryKey = Nothing
            Dim NoResultsFlag As Boolean = False

            Try
                'open the variable registry
                ClkReg = Registry.CurrentUser.OpenSubKey("Software\\ObraVia\\Launchpad\\Variable" & VBLNumber, False)
            Catch ex As Exception
                NoResultsFlag = True
            End Try
            'If we encountered an error opening the key
            If NoResultsFlag = True Then
                Return Nothing
            End If
            ' Every returned variable is TextMSG, whatever SaveVBL stored, so loaded values are
            ' always eligible for padding.
            clsVBL.myType = VblType.TextMSG
            ' An absent key leaves MaxChar at 0, so "Not Set" comes back unpadded.
            If ClkReg Is Nothing Then
                clsVBL.myValue = "Not Set"
                ' Numbers up to 12 are labelled as web variables and higher numbers as misc. For
                ' example, 5 gives "Unused Web VBL 5" and 13 gives "Unused Misc VBL 13".
                If VBLNumber <= 12 Then
                    clsVBL.myDesc = "Unused Web VBL " & VBLNumber
                Else
                    clsVBL.myDesc = "Unused Misc VBL " & VBLNumber
                End If
            Else
                clsVBL.myValue = ClkReg.GetValue("VBLValue")
                clsVBL.myDesc = ClkReg.GetValue("VBLDesc")
                ' The stored strings are converted implicitly, for example "8" to 8 and "3" to
                ' Justification.Center. A stored value that is not a number makes the conversion
                ' throw out of GetVBL.
                clsVBL.myMaxChr = ClkReg.GetValue("MaxChars")
                clsVBL.myJustify = ClkReg.GetValue("Justify")
                ClkReg.Dispose()
                ClkReg = Nothing
            End If
            ' Justifying on load also refits the stored text when MaxChars or Justify in the
            ' registry differ from what it was saved with.
            clsVBL.VBLValue = Justify(clsVBL)
            Return clsVBL
        End Function

        ''' <summary>
        ''' Returns the fitted text without changing clsVBL, so callers must assign the result
        ''' themselves. Truncation applies to every type, but padding happens only for TextMSG, so a
        ''' NotSet value shorter than MaxChar comes back unchanged.
        ''' </summary>
        Private Function Justify(ByVal clsVBL As clsWebVBLs.classVBL) As String
            Dim sJustified As String = clsVBL.myValue
            If clsVBL.myMaxChr > 0 Then
                'if too many chars truncate it
                If clsVBL.myValue.Length > clsVBL.myMaxChr Then
                    ' Keeps the first MaxChar characters. For example, "Halftime show" with
                    ' MaxChar 8 becomes "Halftime".
                    sJustified = clsVBL.myValue.Remove(clsVBL.myMaxChr, (clsVBL.myValue.Length - clsVBL.MaxChar))
                Else
                    'justify it
                    Select Case clsVBL.VBLType
                        Case VblType.TextMSG
                            Select Case clsVBL.myJustify
                                Case Justification.NotSet, Justification.Left
                                    sJustified = sJustified.PadRight(clsVBL.MaxChar, " "c)
                                Case Justification.Right
                                    sJustified = sJustified.PadLeft(clsVBL.MaxChar, " "c)
                                Case Justification.Center
                                    ' The left side gets half the spare width rounded down, and
                                    ' PadRight fills the rest. For example, "AB" in a width of 7
                                    ' gets (7 - 2) \ 2 = 2 spaces on the left, giving "  AB   ".
                                    sJustified = sJustified.PadLeft(sJustified.Length + (clsVBL.MaxChar - sJustified.Length) \ 2).PadRight(clsVBL.MaxChar)
                            End Select
                    End Select
                End If
                Return sJustified
            Else ' no max chars so no justification
                Return sJustified
            End If
        End Function
    End Class

End Class


''' <summary>
''' Settings for one data source: whether it is JSON, each team's roster XPath and name attribute,
''' the selected player for each team, one clsXPathVBL per mapped variable, and defaults for a
''' results table. Both name attributes start as "name", and the other strings start as "" rather
''' than Nothing.
''' </summary>
<Serializable()> Public Class clsXPathDataSRC
    Private myDSJSON As Boolean = False
    Private myDSDesc As String = ""

    Private mySelectedHomePLayer As String = ""
    Private myHomeRosterXPath As String = ""
    Private myHomeRosterNameAttribute As String = "name"
    Private mySelectedGuestPLayer As String = ""
    Private myGuestRosterXPath As String = ""
    Private myGuestRosterNameAttribute As String = "name"

    ''' <summary>
    ''' Has no initializer, so it stays Nothing until a caller assigns an array.
    ''' </summary>
    Public XPathVBL() As clsXPathVBL
    Private myRowsInResultsTable As Integer = 10
    Private myResultsTableTime As Integer = 5

    Public Property DataSRC_TypeJSON() As Boolean
        Get
            Return myDSJSON
        End Get
        Set(ByVal value As Boolean)
            myDSJSON = value
        End Set
    End Property

    Public Property DataSRCDescription() As String
        Get
            Return myDSDesc.ToString
        End Get
        Set(ByVal value As String)
            ' Empty or Nothing input is ignored and the previous description is kept, so this
            ' setter cannot clear it.
            If value <> "" Then
                myDSDesc = value
            End If
        End Set
    End Property

    Public Property SelectedPlayer_HOME() As String
        Get
            Return mySelectedHomePLayer
        End Get
        Set(ByVal value As String)
            mySelectedHomePLayer = value
        End Set
    End Property

    Public Property HomeRoster_XPath() As String
        Get
            Return myHomeRosterXPath
        End Get
        Set(ByVal value As String)
            myHomeRosterXPath = value
        End Set
    End Property

    Public Property HomeRoster_NameAttribute() As String
        Get
            Return myHomeRosterNameAttribute
        End Get
        Set(ByVal value As String)
            myHomeRosterNameAttribute = value
        End Set
    End Property

    Public Property SelectedPlayer_GUEST() As String
        Get
            Return mySelectedGuestPLayer
        End Get
        Set(ByVal value As String)
            mySelectedGuestPLayer = value
        End Set
    End Property

    Public Property GuestRoster_XPath() As String
        Get
            Return myGuestRosterXPath
        End Get
        Set(ByVal value As String)
            myGuestRosterXPath = value
        End Set
    End Property
    Public Property GuestRoster_NameAttribute() As String
        Get
            Return myGuestRosterNameAttribute
        End Get
        Set(ByVal value As String)
            myGuestRosterNameAttribute = value
        End Set
    End Property
    Public Property DefaultNumberOfRowsInResultsTable() As Integer
        Get
            Return myRowsInResultsTable
        End Get
        Set(ByVal value As Integer)
            myRowsInResultsTable = value
        End Set
    End Property

    Public Property DefaultHoldTimeRowsInResultsTable() As Integer
        Get
            Return myResultsTableTime
        End Get
        Set(ByVal value As Integer)
            ' Values above 30 are stored as 30, so 45 becomes 30. Smaller values, including zero
            ' and negatives, are stored unchanged.
            If value > 30 Then
                value = 30
            End If
            myResultsTableTime = value
        End Set
    End Property

    ''' <summary>
    ''' Describes how one variable is drawn from the source: the XPath and attribute to read, a
    ''' default value, text to use for an empty result, and formatting flags. The class only stores
    ''' these settings and applies none of them itself.
    ''' </summary>
    <Serializable()> Public Class clsXPathVBL
        Private myColumnResult As Boolean = False
        Private myIsPLayerStat As Boolean = False
        Private myCamelCase As Boolean = False
        Private mySFormat As String = ""
        Private myXPathSRC As String = ""
        Private myXPathAtt As String = ""
        Private myVBLDesc As String = ""
        Private myDefaultVal As String = ""
        Private myTrimZeros As Boolean = False
        Private sReplaceNullWith As String = ""
        Private myLastName As Boolean = False
        Private myFirstName As Boolean = False

        Public Property VBL_isColumnResult() As Boolean
            Get
                Return myColumnResult
            End Get
            Set(ByVal value As Boolean)
                myColumnResult = value
            End Set
        End Property
        Public Property VBL_isPlayerStat() As Boolean
            Get
                Return myIsPLayerStat
            End Get
            Set(ByVal value As Boolean)
                myIsPLayerStat = value
            End Set
        End Property
        Public Property VBL_ConvertToCamelCase() As Boolean
            Get
                Return myCamelCase
            End Get
            Set(ByVal value As Boolean)
                myCamelCase = value
            End Set
        End Property
        Public Property VBL_FormatStringAs() As String
            Get
                Return mySFormat
            End Get
            Set(ByVal value As String)
                mySFormat = value
            End Set
        End Property
        Public Property VBLXPathSRC() As String
            Get
                Return myXPathSRC.ToString
            End Get
            Set(ByVal value As String)
                ' VBLXPathSRC, VBLXPathAttribute and VBLDesc share this rule: empty input is
                ' ignored, so once one of them is set it cannot be cleared back to "".
                If value <> "" Then
                    myXPathSRC = value
                End If
            End Set
        End Property
        Public Property VBLXPathAttribute() As String
            Get
                Return myXPathAtt.ToString
            End Get
            Set(ByVal value As String)
                If value <> "" Then
                    myXPathAtt = value
                End If
            End Set
        End Property
        Public Property VBLDesc() As String
            Get
                Return myVBLDesc.ToString
            End Get
            Set(ByVal value As String)
                If value <> "" Then
                    myVBLDesc = value
                End If
            End Set
        End Property
        Public Property VBLDefaultValue() As String
            Get
                Return myDefaultVal
            End Get
            Set(ByVal value As String)
                ' Unlike the three properties above, this setter stores empty input, so the
                ' default can be cleared.
                myDefaultVal = value
            End Set
        End Property
        Public Property TrimLeadingZeros() As Boolean
            Get
                Return myTrimZeros
            End Get
            Set(ByVal value As Boolean)
                myTrimZeros = value
            End Set
        End Property


        Public Property ReplaceNullStringWith() As String
            Get
                Return sReplaceNullWith
            End Get
            Set(ByVal value As String)
                ' Starts as "" and stores any input, including an empty string.
                sReplaceNullWith = value
            End Set
        End Property

        Public Property Isolate_LastNAME() As Boolean
            Get
                Return myLastName
            End Get
            Set(ByVal value As Boolean)
                myLastName = value
            End Set
        End Property
        Public Property Isolate_FirstNAME() As Boolean
            Get
                Return myFirstName
            End Get
            Set(ByVal value As Boolean)
                myFirstName = value
            End Set
        End Property

    End Class
End Class
