''' <summary>
''' Keeps numbered text variables in the current user's registry under
''' Software\ObraVia\Launchpad\Variable&lt;n&gt;, each with a type, value, maximum length,
''' justification and description. classVBL carries those fields. SaveVBL writes an instance to its
''' key, and GetVBL reads one back into a new instance. Both pass the value through Justify, so a
''' positive MaxChar fits it to exactly that width by cutting or padding. A key that cannot be
''' opened makes GetVBL return Nothing and SaveVBL return without writing, while a missing key reads
''' back as a placeholder.
''' </summary>
Public Class clsWebVBLs
    Public Enum VblType
        NotSet = 0
        TextMSG = 1
    End Enum
    ''' <summary>
    ''' Stored in the registry as its integer value. Justify treats NotSet the same as Left.
    ''' </summary>
    Public Enum Justification
        NotSet = 0
        Right = 1
        Left = 2
        Center = 3
    End Enum
    Public Class classVBL
        Private myType As VblType = VblType.NotSet
        Private myMaxChr As Integer
        Private myJustify As Justification
        Private myValue As String
        Private myDesc As String

        Public Property VBLType() As VblType
            Get
                Return myType
            End Get
            Set(ByVal Value As VblType)
                myType = Value
            End Set
        End Property

        Public Property MaxChar() As Integer
            Get
                Return myMaxChr
            End Get
            Set(ByVal Value As Integer)
                myMaxChr = Value
            End Set
        End Property

        Public Property TextJustification() As Justification
            Get
                Return myJustify
            End Get
            Set(ByVal Value As Justification)
                myJustify = Value
            End Set
        End Property

        Public Property VBLValue() As String
            Get
                Return myValue
            End Get
            Set(ByVal Value As String)
                myValue = Value
            End Set
        End Property

        Public Property VBLDesc() As String
            Get
                Return myDesc
            End Get
            Set(ByVal Value As String)
                myDesc = Value
            End Set
        End Property

        ''' <summary>
        ''' Works on the clsVBL argument, not on Me, and overwrites its VBLValue in place with the
        ''' justified text before storing it.
        ''' </summary>
        Public Sub SaveVBL(ByVal VBLNumber As Integer, ByVal clsVBL As classVBL)
            clsVBL.VBLValue = Justify(clsVBL)
            Dim ParentKey As Microsoft.Win32.RegistryKey = Nothing
            Dim KeyObraVia As Microsoft.Win32.RegistryKey = Nothing
            Dim KeyLaunchPad As Microsoft.Win32.RegistryKey = Nothing
            Dim KeyVBL As Microsoft.Win32.RegistryKey = Nothing

            Try
                ' Each level is opened or created in turn. If any step throws, the keys opened so
                ' far are disposed and nothing is written.
                ParentKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software", True)
                KeyObraVia = ParentKey.CreateSubKey(  _
                    "ObraVia")
                KeyLaunchPad = KeyObraVia.CreateSubKey("Launchpad")
                KeyVBL = KeyLaunchPad.CreateSubKey("Variable" & VBLNumber.ToString)
            Catch
                If Not (ParentKey Is Nothing) Then
                    ParentKey.Dispose()
                    ParentKey = Nothing
                End If
                If Not (KeyObraVia Is Nothing) Then
                    KeyObraVia.Dispose()
                    KeyObraVia = Nothing
                End If
                If Not (KeyLaunchPad Is Nothing) Then
                    KeyLaunchPad.Dispose()
                    KeyLaunchPad = Nothing
                End If
                If Not (KeyVBL Is Nothing) Then
                    KeyVBL.Dispose()
                    KeyVBL = Nothing
                End If
                Exit Sub
            End Try
            If Not (KeyVBL Is Nothing) Then
                ' Write errors are swallowed, so some values may be stored while others are not.
                Try
                    KeyVBL.SetValue("VBLType", clsVBL.myType.ToString)
                    KeyVBL.SetValue("VBLValue", If(clsVBL.myValue, ""))
                    KeyVBL.SetValue("MaxChars", clsVBL.myMaxChr.ToString)
                    KeyVBL.SetValue("Justify", CInt(clsVBL.myJustify).ToString)
                    ' VB string comparison treats Nothing as "", so a missing description also
                    ' gets the default "Variable<n>". That default is kept in the object as well.
                    If clsVBL.myDesc = "" Then
                        clsVBL.myDesc = "Variable" & VBLNumber
                    End If
                    KeyVBL.SetValue("VBLDesc", clsVBL.myDesc.ToString)

                Catch
                End Try
            End If
            ' Keys are disposed from the innermost outwards.
            If Not (KeyVBL Is Nothing) Then
                KeyVBL.Dispose()
                KeyVBL = Nothing
            End If
            If Not (KeyLaunchPad Is Nothing) Then
                KeyLaunchPad.Dispose()
                KeyLaunchPad = Nothing
            End If
            If Not (KeyObraVia Is Nothing) Then
                KeyObraVia.Dispose()
                KeyObraVia = Nothing
            End If
            If Not (ParentKey Is Nothing) Then
                ParentKey.Dispose()
                ParentKey = Nothing
            End If
        End Sub


        ''' <summary>
        ''' Returns a new instance. The key is opened read-only, and a failure to open it returns
        ''' Nothing.
        ''' </summary>
        Public Function GetVBL(ByVal VBLNumber As Integer) As classVBL
            Dim RetVBL As New classVBL
            Dim KeyVBL As Microsoft.Win32.RegistryKey = Nothing
            Dim bErr As Boolean = False
            Try
                KeyVBL = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\ObraVia\\Launchpad\\Variable" & VBLNumber, False)
            Catch
                bErr = True
            End Try
            If bErr Then
                Return Nothing
            End If
            ' The type is always TextMSG on read; the stored VBLType value is not read back.
            RetVBL.myType = VblType.TextMSG
            If KeyVBL Is Nothing Then
                RetVBL.myValue = "Not Set"
                ' A missing key yields the value "Not Set" with MaxChar 0, so Justify leaves it
                ' unchanged. Numbers up to 12 are labelled Web and higher ones Misc.
                If VBLNumber <= 12 Then
                    RetVBL.myDesc = "Unused Web VBL " & VBLNumber
                Else
                    RetVBL.myDesc = "Unused Misc VBL " & VBLNumber
                End If
            Else

                RetVBL.myValue = CStr(KeyVBL.GetValue("VBLValue"))
                RetVBL.myDesc = CStr(KeyVBL.GetValue("VBLDesc"))
                ' A missing MaxChars or Justify value converts to 0, which turns justification off
                ' and means NotSet.
                RetVBL.myMaxChr = CInt(KeyVBL.GetValue("MaxChars"))
                RetVBL.myJustify = CType(CInt(KeyVBL.GetValue("Justify")), Justification)
                KeyVBL.Dispose()
                KeyVBL = Nothing

            End If
            RetVBL.VBLValue = Justify(RetVBL)
            Return RetVBL

        End Function
        ''' <summary>
        ''' With MaxChar 6, "ABCDEFGH" is cut to "ABCDEF". "ABC" becomes "ABC   " for Left or NotSet
        ''' and "   ABC" for Right. A MaxChar of 0 or less returns the value unchanged, and only
        ''' TextMSG values get padded.
        ''' </summary>
        Private Function Justify(ByVal clsVBL As classVBL) As String

            Dim RetVal As String = clsVBL.myValue
            If clsVBL.myMaxChr > 0 Then
                If RetVal.Length > clsVBL.myMaxChr Then
                    RetVal = RetVal.Remove(clsVBL.myMaxChr, RetVal.Length - clsVBL.MaxChar)
                Else
                    Select Case clsVBL.VBLType
                        Case VblType.TextMSG
                            Select Case clsVBL.myJustify
                                Case Justification.NotSet, Justification.Left
                                    RetVal = RetVal.PadRight(clsVBL.MaxChar, " "c)
                                Case Justification.Right
                                    RetVal = RetVal.PadLeft(clsVBL.MaxChar, " "c)
                                Case Justification.Center
                                    ' Centering pads the left by half the gap, rounded down, then
                                    ' fills the right. "ABC" in 6 gives PadLeft(4) = " ABC" and
                                    ' then " ABC  ", so an odd extra space goes to the right.
                                    RetVal = RetVal.PadLeft(RetVal.Length + (clsVBL.MaxChar - RetVal.Length) \ 2).PadRight(clsVBL.MaxChar)
                            End Select

                    End Select

                End If

                Return RetVal
            Else
                Return RetVal
            End If
        End Function
    End Class
End Class
