''' <summary>
''' Sorts DEVMODE records in descending order by width, then height, then bits per pixel, then
''' refresh rate, and looks at each key only when all earlier ones tie; for example, 1920x1080 sorts
''' before 1920x1024.
''' </summary>
Public Class DevModeSorter
	Implements IComparer(Of WinAPI.DEVMODE)

#Region "IComparer(Of DEVMODE) Members"

	Public Function Compare(ByVal x As WinAPI.DEVMODE, ByVal y As WinAPI.DEVMODE) As Integer Implements IComparer(Of WinAPI.DEVMODE).Compare
		If x.dmPelsWidth <> y.dmPelsWidth Then
			Return If(x.dmPelsWidth > y.dmPelsWidth, -1, 1)
		ElseIf x.dmPelsHeight <> y.dmPelsHeight Then
			Return If(x.dmPelsHeight > y.dmPelsHeight, -1, 1)
		ElseIf x.dmBitsPerPel <> y.dmBitsPerPel Then
			Return If(x.dmBitsPerPel > y.dmBitsPerPel, -1, 1)
		ElseIf x.dmDisplayFrequency <> y.dmDisplayFrequency Then
			Return If(x.dmDisplayFrequency > y.dmDisplayFrequency, -1, 1)
		Else
			Return 0
		End If
	End Function

#End Region
End Class
