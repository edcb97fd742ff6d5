' Keeps numbered text variables in the current user's registry, one subkey per variable under a
' fixed Software path, each holding its type, value, maximum length, justification and
' description. classVBL carries one variable's settings. SaveVBL fits the value to its length
' limit and writes it. GetVBL reads it back, or builds a placeholder when the subkey is absent,
' and fits it the same way. Justify is the shared rule that cuts values that are too long and
' space-pads shorter TextMSG values.
Imports Microsoft.Win32

Public Class clsConnectorVBLs

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Holds one variable. SaveVBL and GetVBL act on the object passed in or on a new object, not
    ''' on the instance they are called from.
    ''' </summary>
    Public Class classVBL
        ''' <summary>
        ''' Starts as NotSet, so Justify will not pad the value until the type is TextMSG. GetVBL
        ''' always sets TextMSG.
        ''' </summary>
        Private myType As VblType = VblType.NotSet
        ''' <summary>
        ''' A limit of zero or less means no limit: Justify then returns the value unchanged.
        ''' </summary>
        Private myMaxChr As Integer
        Private myJustify As Justification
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
        ''' Changes the passed object as a side effect. It trims or pads VBLValue and fills in a
        ''' blank description before writing. Each subkey on the path is created if missing and
        ''' closed innermost first.
        ''' </summary>
        Public Sub SaveVBL(ByVal VBLNumber As Integer, ByVal clsVBL As clsConnectorVBLs.classVBL)
            clsVBL.VBLValue = Justify(clsVBL)
            Dim regSoftware As RegistryKey = Registry.CurrentUser.OpenSubKey("Software", True)
            Dim regCompany As RegistryKey = regSoftware.CreateSubKey("ObraVia")
            Dim regConnector As RegistryKey = regCompany.CreateSubKey("Connector")
            Dim regVariable As RegistryKey = regConnector.CreateSubKey("Variable" & VBLNumber.ToString())
            ' Length and justification are written as decimal text so that GetVBL can convert them
            ' back with CInt. The type is written by enum name but GetVBL does not read it back.
            regVariable.SetValue("VBLType", clsVBL.myType.ToString())
            regVariable.SetValue("VBLValue", If(clsVBL.myValue, ""))
            regVariable.SetValue("MaxChars", clsVBL.myMaxChr.ToString())
            regVariable.SetValue("Justify", CInt(clsVBL.myJustify).ToString())
            ' In Visual Basic, comparing with "" is also true for Nothing, so a null or empty
            ' description becomes, for example, "Variable7" for number 7.
            If clsVBL.myDesc = "" Then
                clsVBL.myDesc = "Variable" & VBLNumber
            End If
            regVariable.SetValue("VBLDesc", clsVBL.myDesc.ToString())
            regVariable.Close()
            regConnector.Close()
            regCompany.Close()
            regSoftware.Close()
        End Sub

        ''' <summary>
        ''' Returns a new object and never Nothing. With no subkey, the value is "Not Set" and
        ''' MaxChar stays 0, so Justify leaves it as is. Otherwise the stored value is fitted again
        ''' using the stored length and justification.
        ''' </summary>
        Public Function GetVBL(ByVal VBLNumber As Integer) As clsConnectorVBLs.classVBL
            Dim regKey As RegistryKey
            Dim newVBL As New clsConnectorVBLs.classVBL()
            regKey = Registry.CurrentUser.OpenSubKey("Software\\ObraVia\\Connector\\Variable" & VBLNumber, True)
            newVBL.myType = VblType.TextMSG
            If regKey Is Nothing Then
                newVBL.myValue = "Not Set"
                ' Numbers 1 to 12 are labelled as connector variables and higher numbers as
                ' miscellaneous ones.
                If VBLNumber <= 12 Then
                    newVBL.myDesc = "Unused Connector VBL " & VBLNumber
                Else
                    newVBL.myDesc = "Unused Misc VBL " & VBLNumber
                End If
            Else
                newVBL.myValue = CStr(regKey.GetValue("VBLValue"))
                newVBL.myDesc = CStr(regKey.GetValue("VBLDesc"))
                newVBL.myMaxChr = CInt(regKey.GetValue("MaxChars"))
                newVBL.myJustify = CType(CInt(regKey.GetValue("Justify")), Justification)
                regKey.Close()
            End If
            newVBL.VBLValue = Justify(newVBL)
            Return newVBL
        End Function

        ''' <summary>
        ''' Example with MaxChar 5: "Hello World" becomes "Hello" for any type. For a TextMSG value
        ''' "Hi", Left or NotSet gives "Hi   " and Right gives "   Hi". Center has no case, so "Hi"
        ''' stays unpadded. The value comes back unchanged when there is no limit or it is Nothing.
        ''' </summary>
        Private Function Justify(ByVal clsVBL As clsConnectorVBLs.classVBL) As String
            Dim strValue As String = clsVBL.myValue
            If clsVBL.myMaxChr > 0 AndAlso strValue IsNot Nothing Then
                If strValue.Length > clsVBL.myMaxChr Then
                    strValue = strValue.Remove(clsVBL.myMaxChr, strValue.Length - clsVBL.MaxChar)
                Else
                    Select Case clsVBL.VBLType
                        Case VblType.TextMSG
                            Select Case clsVBL.myJustify
                                Case Justification.NotSet, Justification.Left
                                    strValue = strValue.PadRight(clsVBL.MaxChar, " "c)
                                Case Justification.Right
                                    strValue = strValue.PadLeft(clsVBL.MaxChar, " "c)
                            End Select
                    End Select
                End If
                Return strValue
            Else
                Return strValue
            End If
        End Function
    End Class

    ''' <summary>
    ''' Values are stored in the registry as their integer codes, so the numbers must stay fixed.
    ''' </summary>
    Public Enum Justification As Integer
        NotSet = 0
        Right = 1
        Left = 2
        Center = 3
    End Enum

    Public Enum VblType As Integer
        NotSet = 0
        TextMSG = 1
    End Enum

End Class
