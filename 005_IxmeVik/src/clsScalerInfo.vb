''' <summary>
''' All fields are public. The preset and screen default to the string "1", not a number.
''' </summary>
Public Class clsScalerInfo
    'ip address of the scaler
    Public ip As String = ""
    'preset id we want to catch
    Public pset As String = "1"
    'screen
    Public screen As String = "1"
    'scaler username
    Public usr As String = ""
    'scaler password
    Public pswd As String = ""

    Public manu As String = ""
    Public model As String = ""
End Class
