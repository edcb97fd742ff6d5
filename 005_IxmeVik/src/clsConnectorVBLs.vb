' Stores numbered text variables under a per-user registry key and reads them back, fitting each
' value to a fixed width on the way in and out. SaveVBL writes one variable to its own
' Connector\VariableN subkey, and GetVBL rebuilds a classVBL from that subkey or from defaults
' when it does not exist. Both pass the value through Justify, so the stored text and the returned
' text are already cut or padded to MaxChar. Registry errors are swallowed in both directions.
Imports Microsoft.Win32

Public Class clsConnectorVBLs

    Enum VblType
        NotSet
        TextMSG
    End Enum

    Enum Justification
        NotSet
        Right
        Left
        Center
    End Enum

    ''' <summary>
    ''' Holds one variable's value, width limit, alignment and description. SaveVBL and Justify work
    ''' on the classVBL passed in, not on the instance they are called on.
    ''' </summary>
    Class classVBL
        Private myType As VblType = VblType.NotSet
        ''' <summary>
        ''' A value of zero or less turns off both truncation and padding in Justify.
        ''' </summary>
        Private myMaxChr As Integer
        Private myJustify As Justification
        Private myValue As String
        Private myDesc As String

        Property VBLType As VblType
            Get
                Return myType
            End Get
            Set(value As VblType)
                myType = value
            End Set
        End Property

        Property MaxChar As Integer
            Get
                Return myMaxChr
            End Get
            Set(value As Integer)
                myMaxChr = value
            End Set
        End Property

        Property TextJustification As Justification
            Get
                Return myJustify
            End Get
            Set(value As Justification)
                myJustify = value
            End Set
        End Property

        Property VBLValue As String
            Get
                Return myValue
            End Get
            Set(value As String)
                myValue = value
            End Set
        End Property

        Property VBLDesc As String
            Get
                Return myDesc
            End Get
            Set(value As String)
                myDesc = value
            End Set
        End Property

        Public Sub SaveVBL(ByVal VBLNumber As Integer, ByVal clsVBL As classVBL)
            ' The passed object's VBLValue is replaced by the justified text, so the caller's copy
            ' matches what gets stored.
            clsVBL.VBLValue = Justify(clsVBL)

            Dim key As Microsoft.Win32.RegistryKey = Nothing
            Dim key2 As Microsoft.Win32.RegistryKey = Nothing
            Dim key3 As Microsoft.Win32.RegistryKey = Nothing
            Dim key4 As Microsoft.Win32.RegistryKey = Nothing

            Try
                ' CreateSubKey opens a subkey that already exists, so repeated saves reuse the
                ' same Connector\VariableN key.
                key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software", True)
                key2 = key.CreateSubKey("ObraVia")
                key3 = key2.CreateSubKey("Connector")
                key4 = key3.CreateSubKey("Variable" & VBLNumber.ToString)

                ' Type is stored as the enum name (for example "TextMSG"), MaxChars as a string
                ' and Justify as its integer value. GetVBL reads the last two back.
                key4.SetValue("VBLType", clsVBL.myType.ToString)
                key4.SetValue("VBLValue", If(clsVBL.myValue, ""))
                key4.SetValue("MaxChars", clsVBL.myMaxChr.ToString)
                key4.SetValue("Justify", CInt(clsVBL.myJustify))
                ' Comparing with "" is also true for Nothing in VB. A missing description becomes,
                ' for example, "Variable3" for VBLNumber 3, and it is also written back into the
                ' object.
                If clsVBL.myDesc = "" Then
                    clsVBL.myDesc = "Variable" & VBLNumber
                End If
                key4.SetValue("VBLDesc", clsVBL.myDesc.ToString)
            Catch ex As Exception

            End Try

            ' The keys are closed after the Try, so they are released even when a write throws
            ' partway and the exception is swallowed.
            If key IsNot Nothing Then key.Close()
            If key2 IsNot Nothing Then key2.Close()
            If key3 IsNot Nothing Then key3.Close()
            If key4 IsNot Nothing Then key4.Close()
        End Sub

        ''' <summary>
        ''' Reads one variable from HKCU\Software\ObraVia\Connector\VariableN. A missing key gives
        ''' a TextMSG entry with the value "Not Set" and a default description.
        ''' </summary>
        Public Function GetVBL(ByVal VBLNumber As Integer) As classVBL
            Dim clsVBL As New classVBL
            Dim bError As Boolean
            Dim key As Microsoft.Win32.RegistryKey = Nothing

            Try
                ' If this open throws, bError stays set and the object keeps its defaults: NotSet
                ' type, an empty value and no description.
                key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\ObraVia\\Connector\\Variable" & VBLNumber, True)
            Catch ex As Exception
                bError = True
            End Try

            If Not bError Then
                ' The stored VBLType is not read. Any successful open, even one that finds no key,
                ' yields TextMSG.
                clsVBL.myType = VblType.TextMSG
                If key Is Nothing Then
                    clsVBL.myValue = "Not Set"
                    ' For example, variable 5 with no key gets "Unused Connector VBL 5", and
                    ' variable 20 gets "Unused Misc VBL 20".
                    If VBLNumber <= 12 Then
                        clsVBL.myDesc = "Unused Connector VBL " & VBLNumber
                    Else
                        clsVBL.myDesc = "Unused Misc VBL " & VBLNumber
                    End If
                Else
                    Try
                        clsVBL.myValue = key.GetValue("VBLValue")
                        clsVBL.myDesc = key.GetValue("VBLDesc")
                        ' When MaxChars is missing or not numeric, TryParse fails and the width
                        ' falls back to 0, which means no justification. A missing Justify value
                        ' converts to NotSet.
                        If Not Integer.TryParse(key.GetValue("MaxChars"), clsVBL.myMaxChr) Then
                            clsVBL.myMaxChr = 0
                        End If
                        clsVBL.myJustify = key.GetValue("Justify")
                    Catch ex As Exception
                        bError = True
                    End Try
                End If
            End If

            If key IsNot Nothing Then key.Close()

            clsVBL.VBLValue = Justify(clsVBL)

            Return clsVBL
        End Function

        ''' <summary>
        ''' Returns the value cut or padded to myMaxChr. Null values and non-positive widths pass
        ''' through unchanged, and so do Center alignment and any type other than TextMSG.
        ''' </summary>
        Private Function Justify(ByVal clsVBL As classVBL) As String
            Dim newValue As String = clsVBL.myValue

            If clsVBL.myMaxChr > 0 AndAlso newValue IsNot Nothing Then
                If newValue.Length > clsVBL.myMaxChr Then
                    ' Removes everything from index myMaxChr onward. For example, "Hello World"
                    ' with a width of 5 becomes "Hello".
                    newValue = newValue.Remove(clsVBL.myMaxChr, newValue.Length - clsVBL.MaxChar)
                Else
                    Select Case clsVBL.VBLType
                        Case VblType.TextMSG
                            Select Case clsVBL.myJustify
                                ' NotSet counts as left alignment: "Hi" with a width of 5 becomes
                                ' "Hi" followed by three spaces.
                                Case Justification.NotSet, Justification.Left
                                    Try
                                        newValue = newValue.PadRight(clsVBL.MaxChar, " ")
                                    Catch ex As Exception
                                        newValue = clsVBL.myValue
                                    End Try
                                Case Justification.Right
                                    Try
                                        ' Right alignment pads on the left: "Hi" with a width of 5
                                        ' becomes three spaces followed by "Hi".
                                        newValue = newValue.PadLeft(clsVBL.MaxChar, " ")
                                    Catch ex As Exception
                                        newValue = clsVBL.myValue
                                    End Try
                            End Select
                    End Select
                End If

                Return newValue
            Else
                Return newValue
            End If
        End Function

    End Class

End Class
