''' <summary>
''' Defines VBL entries, numbered text items that each have a value, a description, a maximum width
''' and a justification, and stores each one under its own numbered subkey of the current user's
''' software key. The nested classVBL holds the data in properties. SaveVBL fits the value to its
''' width with Justify and writes only the values that changed, while GetVBL reads an entry back,
''' supplies defaults for a missing key and fits the value again. Both methods work on the classVBL
''' passed in or returned, not on the instance they are called on. Justification is stored as its
''' number and the type as its name, so both enums are part of the saved format.
''' </summary>
Public Class clsWebVBLs

#Region "Private, Shared Constants"

#End Region

#Region "Public Enumerations"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Indicates the type of VBL
    ''' </summary>
    ''' <remarks>
    ''' Currently only text is supported
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Enum VblType
        ''' <summary>
        ''' SaveVBL stores this as its name, and Justify pads only TextMSG values.
        ''' </summary>
        NotSet
        TextMSG
    End Enum

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Indicates the justification of the VBL
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Enum Justification
        ''' <summary>
        ''' SaveVBL stores these as numbers (NotSet 0, Right 1, Left 2, Center 3) and GetVBL casts
        ''' them back, so reordering the members would change the meaning of saved entries.
        ''' </summary>
        NotSet
        Right
        Left
        Center
    End Enum 'Justification

#End Region

#Region "Public Class"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Virtual Board listing class
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Class classVBL

#Region "Private Member Variables"

        ''' <summary>
        ''' SaveVBL, GetVBL and Justify read and write these fields directly on other classVBL
        ''' instances, which Visual Basic allows within the class.
        ''' </summary>
        Private myType As VblType = VblType.NotSet
        Private myMaxChr As Integer
        Private myJustify As Justification
        Private myValue As String
        Private myDesc As String

#End Region

#Region "Public Properties"

        Public Property VBLType() As VblType
            Get
                Return myType
            End Get
            Set(ByVal Value As VblType)
                myType = Value
            End Set
        End Property 'VBLType

        ''' <summary>
        ''' Justify fits the value to this width; a width of 0 or less leaves the value as it is.
        ''' </summary>
        Public Property MaxChar() As Integer
            Get
                Return myMaxChr
            End Get
            Set(ByVal Value As Integer)
                myMaxChr = Value
            End Set
        End Property 'MaxChar

        Public Property TextJustification() As Justification
            Get
                Return myJustify
            End Get
            Set(ByVal Value As Justification)
                myJustify = Value
            End Set
        End Property 'TextJustification

        Public Property VBLValue() As String
            Get
                Return myValue
            End Get
            Set(ByVal Value As String)
                myValue = Value
            End Set
        End Property 'VBLValue

        Public Property VBLDesc() As String
            Get
                Return myDesc
            End Get
            Set(ByVal Value As String)
                myDesc = Value
            End Set
        End Property 'VBLDesc

#End Region

#Region "Public Methods"

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Saves the current class to the registry
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Sub SaveVBL(ByVal VBLNumber As Integer, ByVal clsVBL As classVBL)
            Dim mySubKey As Microsoft.Win32.RegistryKey = Nothing
            Dim myParentKey As Microsoft.Win32.RegistryKey = Nothing
            Dim myPrgKey As Microsoft.Win32.RegistryKey = Nothing
            Dim myVBLKey As Microsoft.Win32.RegistryKey = Nothing
            Dim VBLType As String
            Dim VBLValue As String
            Dim VBLMaxChar As String
            Dim VBLDescript As String

            clsVBL.VBLValue = Justify(clsVBL)

            Try
                ' The path is built as Software, then ObraVia, then Launchpad, then VariableN.
                ' CreateSubKey opens an existing key or creates it.
                mySubKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software", True)
                myParentKey = mySubKey.CreateSubKey("ObraVia")
                myPrgKey = myParentKey.CreateSubKey("Launchpad")
                myVBLKey = myPrgKey.CreateSubKey("Variable" & VBLNumber.ToString)

            Catch
                If Not mySubKey Is Nothing Then
                    mySubKey.Dispose()
                    mySubKey = Nothing
                End If

                If Not myParentKey Is Nothing Then
                    myParentKey.Dispose()
                    myParentKey = Nothing
                End If

                If Not myPrgKey Is Nothing Then
                    myPrgKey.Dispose()
                    myPrgKey = Nothing
                End If

                If Not myVBLKey Is Nothing Then
                    myVBLKey.Dispose()
                    myVBLKey = Nothing
                End If

                Exit Sub
            End Try

            If Not myVBLKey Is Nothing Then
                Try
                    ' In Visual Basic a Nothing string equals "", so a missing description also
                    ' gets the default, such as "Variable7", and the default is stored on clsVBL
                    ' as well.
                    If clsVBL.myDesc = "" Then
                        clsVBL.myDesc = "Variable" & VBLNumber
                    End If

                    VBLType = clsVBL.myType.ToString
                    ' A Nothing value is stored as an empty string.
                    VBLValue = If(clsVBL.myValue, "")
                    VBLMaxChar = clsVBL.myMaxChr.ToString
                    VBLDescript = clsVBL.myDesc.ToString()

                    ' Each value is written only when it differs from the stored text, so saving
                    ' an unchanged entry leaves that registry value alone.
                    If CStr(myVBLKey.GetValue("VBLType")) <> VBLType Then
                        myVBLKey.SetValue("VBLType", VBLType)
                    End If

                    If CStr(myVBLKey.GetValue("VBLValue")) <> VBLValue Then
                        myVBLKey.SetValue("VBLValue", VBLValue)
                    End If

                    If CStr(myVBLKey.GetValue("MaxChars")) <> VBLMaxChar Then
                        myVBLKey.SetValue("MaxChars", VBLMaxChar)
                    End If

                    If CStr(myVBLKey.GetValue("VBLDesc")) <> VBLDescript Then
                        myVBLKey.SetValue("VBLDesc", VBLDescript)
                    End If

                    ' The justification is stored as the enum's number in text form, so Center is
                    ' saved as "3".
                    If CStr(myVBLKey.GetValue("Justify")) <> CInt(clsVBL.myJustify).ToString Then
                        myVBLKey.SetValue("Justify", CInt(clsVBL.myJustify).ToString)
                    End If

                Catch ex As Exception
                End Try
            End If

            ' The keys are disposed child first, in reverse order of opening.
            If Not myVBLKey Is Nothing Then
                myVBLKey.Dispose()
                myVBLKey = Nothing
            End If

            If Not myPrgKey Is Nothing Then
                myPrgKey.Dispose()
                myPrgKey = Nothing
            End If

            If Not myParentKey Is Nothing Then
                myParentKey.Dispose()
                myParentKey = Nothing
            End If

            If Not mySubKey Is Nothing Then
                mySubKey.Dispose()
                mySubKey = Nothing
            End If
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Loads a Virtual Board Listing from the registry
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Function GetVBL(ByVal VBLNumber As Integer) As classVBL
            Dim clsTemp As classVBL = New classVBL
            Dim rk As Microsoft.Win32.RegistryKey = Nothing
            Dim Err As Boolean = False

            Try
                rk = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\ObraVia\\Launchpad\\Variable" & VBLNumber, False)
            Catch
                Err = True
            End Try

            If Err Then rk = Nothing

            clsTemp.myType = VblType.TextMSG

            If rk Is Nothing Then
                clsTemp.myValue = "Not Set"
                clsTemp.myDesc = "Unused VBL " & VBLNumber
            Else
                clsTemp.myValue = rk.GetValue("VBLValue")
                clsTemp.myDesc = rk.GetValue("VBLDesc")

                ' A missing or non-numeric MaxChars becomes 0, which turns fitting off.
                If (Integer.TryParse(rk.GetValue("MaxChars"), clsTemp.myMaxChr) = False) Then
                    clsTemp.myMaxChr = 0
                End If

                ' A missing Justify value reads as Nothing and becomes NotSet (0), while "1"
                ' becomes Right.
                clsTemp.myJustify = CType(rk.GetValue("Justify"), Justification)

                rk.Dispose()
                rk = Nothing
            End If

            ' The value is fitted on load as well, so callers get it already padded or cut to
            ' MaxChar.
            clsTemp.VBLValue = Justify(clsTemp)

            Return clsTemp

        End Function

#End Region

#Region "Private Methods"

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Ensures correct justification
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Private Function Justify(ByVal clsVBL As classVBL) As String
            Dim sRet As String
            Dim MyString As String
            MyString = clsVBL.myValue

            If clsVBL.myMaxChr > 0 Then
                If MyString.Length > clsVBL.myMaxChr Then
                    MyString = MyString.Remove(clsVBL.myMaxChr, MyString.Length - clsVBL.MaxChar)
                ElseIf MyString.Length < clsVBL.myMaxChr Then
                    Select Case clsVBL.VBLType
                        Case VblType.TextMSG
                            Select Case clsVBL.myJustify
                                ' NotSet is padded like Left, with spaces added on the right.
                                Case Justification.NotSet, Justification.Left
                                    MyString = MyString.PadRight(clsVBL.MaxChar)
                                Case Justification.Right
                                    MyString = MyString.PadLeft(clsVBL.MaxChar)
                                Case Justification.Center
                                    ' Centering puts half the gap, rounded down, on the left and
                                    ' the rest on the right. For "AB" at width 7 the gap is 5, so
                                    ' PadLeft(4) gives two spaces on the left and PadRight(7) adds
                                    ' three on the right.
                                    MyString = MyString.PadLeft(MyString.Length + (clsVBL.MaxChar - MyString.Length) \ 2).PadRight(clsVBL.MaxChar)
                            End Select
                    End Select
                End If
                sRet = MyString
            Else
                sRet = MyString
            End If
            Return sRet
        End Function 'Justify

#End Region

    End Class 'classVBL

#End Region

End Class
