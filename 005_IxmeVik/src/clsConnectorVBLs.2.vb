''' <summary>
''' Holds numbered text variables and keeps each one as a subkey of the current user's registry
''' Software branch. A classVBL instance carries one variable's type, length limit, justification,
''' value and description. SaveVBL writes a given instance to the subkey named Variable plus the
''' number. GetVBL reads that subkey back into a new instance and fills in defaults when the subkey
''' is absent. Both pass the value through Justify, which truncates or space-pads it to MaxChar, so
''' a saved and reloaded value keeps the same fixed width.
''' </summary>
Public Class clsConnectorVBLs

#Region "Types & Enums"

    Public Enum VblType
        NotSet = 0
        TextMSG = 1
    End Enum
    Public Enum Justification
        NotSet = 0
        Right = 1
        Left = 2
        Center = 3
    End Enum

#End Region

    Public Class classVBL
        Private myType As VblType = clsConnectorVBLs.VblType.NotSet
        ''' <summary>
        ''' Zero, the default, means no length limit, and Justify then returns the value untouched.
        ''' </summary>
        Private myMaxChr As Integer
        Private myJustify As Justification
        Private myValue As String
        Private myDesc As String

        Public Property VBLType() As VblType
            Get
                Return Me.myType
            End Get
            Set(ByVal value As VblType)
                Me.myType = value
            End Set
        End Property

        Public Property MaxChar() As Integer
            Get
                Return Me.myMaxChr
            End Get
            Set(ByVal value As Integer)
                Me.myMaxChr = value
            End Set
        End Property

        Public Property TextJustification() As Justification
            Get
                Return Me.myJustify
            End Get
            Set(ByVal value As Justification)
                Me.myJustify = value
            End Set
        End Property

        Public Property VBLValue() As String
            Get
                Return Me.myValue
            End Get
            Set(ByVal value As String)
                Me.myValue = value
            End Set
        End Property

        Public Property VBLDesc() As String
            Get
                Return Me.myDesc
            End Get
            Set(ByVal value As String)
                Me.myDesc = value
            End Set
        End Property

        ''' <summary>
        ''' Writes the fields of clsVBL, not of this instance, under
        ''' HKCU\Software\ObraVia\Connector\Variable&lt;N&gt;. It first replaces clsVBL.VBLValue
        ''' with its justified text.
        ''' </summary>
        Public Sub SaveVBL(ByVal VBLNumber As Integer, ByVal clsVBL As classVBL)
            'Save Variable data to Registry
            clsVBL.VBLValue = Justify(clsVBL)

            Dim regMotionRoc As Microsoft.Win32.RegistryKey = Nothing
            Dim regSoftware As Microsoft.Win32.RegistryKey = Nothing
            Dim regConnVBL As Microsoft.Win32.RegistryKey = Nothing
            Dim regVBLNameRoot As Microsoft.Win32.RegistryKey = Nothing

            'Open Reg Key 
            Try
                ' Keys opened before a failure stay assigned, so the Close calls below still
                ' release them even though the Catch swallows the error. CreateSubKey opens an
                ' existing subkey or creates a new one.
                regSoftware = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software", True)
                regMotionRoc = regSoftware.CreateSubKey("ObraVia")
                regConnVBL = regMotionRoc.CreateSubKey("Connector")
                regVBLNameRoot = regConnVBL.CreateSubKey("Variable" & VBLNumber.ToString())
                ' The type is written as its enum name, for example "TextMSG". Justify is written
                ' as its number, for example Left as "2". GetVBL reads MaxChars and Justify back
                ' through CInt.
                regVBLNameRoot.SetValue("VBLType", clsVBL.myType.ToString())
                ' RegistryKey.SetValue throws on a null value, so a missing value is stored as an
                ' empty string.
                regVBLNameRoot.SetValue("VBLValue", If(clsVBL.myValue, ""))
                regVBLNameRoot.SetValue("MaxChars", clsVBL.myMaxChr.ToString())
                regVBLNameRoot.SetValue("Justify", CInt(clsVBL.myJustify).ToString())
                ' In VB a Nothing string also equals "", so a missing description is replaced too,
                ' for example with "Variable3" for number 3. This changes the caller's object and
                ' avoids calling ToString on Nothing on the next line.
                If clsVBL.myDesc = "" Then clsVBL.myDesc = "Variable" & VBLNumber
                regVBLNameRoot.SetValue("VBLDesc", clsVBL.myDesc.ToString())
            Catch ex As Exception
            End Try
            'Release reg keys
            If regVBLNameRoot IsNot Nothing Then regVBLNameRoot.Close()
            If regConnVBL IsNot Nothing Then regConnVBL.Close()
            If regMotionRoc IsNot Nothing Then regMotionRoc.Close()
            If regSoftware IsNot Nothing Then regSoftware.Close()
        End Sub

        Public Function GetVBL(ByVal VBLNumber As Integer) As classVBL
            'retrieve Variable data from Registry
            Dim BadData As Boolean
            Dim clsVBL As New classVBL
            Dim regVBL As Microsoft.Win32.RegistryKey = Nothing

            Try
                ' A missing subkey makes OpenSubKey return Nothing rather than throw, which leads
                ' to the defaults branch below. Only an exception, such as denied access, sets
                ' BadData and returns an instance left entirely at its field defaults.
                regVBL = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\ObraVia\\Connector\\Variable" & VBLNumber, True)
            Catch ex As Exception
                BadData = True
            End Try
            'Check for blank data
            If BadData = False Then
                ' The stored VBLType value is not read back. Every instance loaded after a
                ' successful open is TextMSG, the only type that Justify pads.
                clsVBL.myType = clsConnectorVBLs.VblType.TextMSG
                'DEFAULT SETTINGS TO INITIALIZE FIRST TIME PROGRAM IS INVOKE
                If regVBL Is Nothing Then
                    clsVBL.myValue = "Not Set"
                    ' Numbers up to 12 get a connector label and higher numbers get a misc label,
                    ' for example "Unused Misc VBL 13" for 13. MaxChar stays 0, so the text is not
                    ' padded.
                    If VBLNumber <= 12 Then
                        clsVBL.myDesc = "Unused Connector VBL " & VBLNumber
                    Else
                        clsVBL.myDesc = "Unused Misc VBL " & VBLNumber
                    End If
                Else
                    Try
                        ' A missing value name yields Nothing, which CStr keeps as Nothing and
                        ' CInt turns into 0. A non-numeric string makes CInt throw, which keeps
                        ' the fields already read and leaves the rest at their defaults.
                        clsVBL.myValue = CStr(regVBL.GetValue("VBLValue"))
                        clsVBL.myDesc = CStr(regVBL.GetValue("VBLDesc"))
                        clsVBL.myMaxChr = CInt(regVBL.GetValue("MaxChars"))
                        clsVBL.myJustify = CInt(regVBL.GetValue("Justify"))
                    Catch ex As Exception
                        BadData = True
                        'no need to set null error as default structure was previously set as NotSet
                    End Try
                End If
            End If

            If regVBL IsNot Nothing Then regVBL.Close()

            ' A value that SaveVBL already padded to MaxChar comes back unchanged, since its
            ' length already equals the limit.
            clsVBL.VBLValue = Justify(clsVBL)

            'Return data
            Return clsVBL
        End Function

        ''' <summary>
        ''' Any value longer than MaxChar is truncated. A shorter TextMSG value is space-padded on
        ''' the right for Left or NotSet and on the left for Right. Other cases are returned as they
        ''' are.
        ''' </summary>
        Private Function Justify(ByVal clsVBL As classVBL) As String
            'Justifies the text based on max char and justify
            Dim NewVBLValue As String
            NewVBLValue = clsVBL.myValue

            'If no max char defined then exit function
            If clsVBL.myMaxChr > 0 Then
                'If String value is longer than the max char then trim
                If Len(NewVBLValue) > clsVBL.myMaxChr Then
                    ' Keeps the first MaxChar characters, so "HELLO WORLD" with MaxChar 5 becomes
                    ' "HELLO".
                    NewVBLValue = NewVBLValue.Remove(clsVBL.myMaxChr, NewVBLValue.Length - clsVBL.MaxChar)
                Else
                    'Justify string if less than max char
                    Select Case clsVBL.myType
                        Case VblType.TextMSG
                            Select Case clsVBL.myJustify
                                Case Justification.NotSet, Justification.Left
                                    ' For a Nothing value, Len returns 0, so execution reaches
                                    ' this point and PadRight throws on the null reference; the
                                    ' Catch then returns the raw value. In the normal case, "AB"
                                    ' with MaxChar 5 becomes "AB   ".
                                    Try
                                        NewVBLValue = NewVBLValue.PadRight(clsVBL.MaxChar, " "c)
                                    Catch ex As Exception
                                        NewVBLValue = clsVBL.myValue
                                    End Try
                                Case Justification.Right
                                    ' For example, "AB" with MaxChar 5 becomes "   AB".
                                    Try
                                        NewVBLValue = NewVBLValue.PadLeft(clsVBL.MaxChar, " "c)
                                    Catch ex As Exception
                                        NewVBLValue = clsVBL.myValue
                                    End Try
                            End Select
                    End Select
                End If
                Return NewVBLValue
            End If

            Return NewVBLValue
        End Function
    End Class


End Class
