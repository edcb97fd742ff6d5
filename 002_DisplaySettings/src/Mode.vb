''' <summary>
''' Holds one display mode: the DEVMODE constructor copies width and height into Size, plus bit
''' depth and frequency, converting each unsigned field with CInt; the parameterless constructor
''' leaves every value at zero.
''' </summary>
<System.Serializable()>
Public Class Mode
	Private m_Size As Size
	Public ReadOnly Property Size As Size
		Get
			Return m_Size
		End Get
	End Property

	Private m_bpp As Integer
	Public ReadOnly Property BitsPerPixel As Integer
		Get
			Return m_bpp
		End Get
	End Property

	Private m_Frequency As Integer
	Public ReadOnly Property Frequency As Integer
		Get
			Return m_Frequency
		End Get
	End Property

	Public Sub New()
	End Sub

	Public Sub New(ByVal Settings As WinAPI.DEVMODE)
		m_Size = New Size(CInt(Settings.dmPelsWidth), CInt(Settings.dmPelsHeight))
		m_bpp = CInt(Settings.dmBitsPerPel)
		m_Frequency = CInt(Settings.dmDisplayFrequency)
	End Sub
End Class
