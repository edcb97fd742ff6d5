' Gives derived contract types XML text round-tripping through XmlSerializer and a shallow copy;
' Serialize uses the runtime type, while Deserialize reads back as the type argument T.
Imports System.IO
Imports System.Xml.Serialization

<Serializable()>
Public MustInherit Class ContractBase(Of T)
	Implements System.ICloneable

	Public Sub New()
	End Sub

	Public Function Serialize() As String
		Dim s As New XmlSerializer(Me.GetType())
		Using w As New StringWriter()
			s.Serialize(w, Me)
			w.Flush()
			Return w.ToString()
		End Using
	End Function

	''' <summary>
	''' Null or empty input throws ArgumentNullException; parse failures are rethrown as
	''' InvalidOperationException wrapping the cause.
	''' </summary>
	Public Shared Function Deserialize(ByVal xml As String) As T
		If String.IsNullOrEmpty(xml) Then
			Throw New ArgumentNullException("xml")
		End If

		Dim s As New XmlSerializer(GetType(T))

		Using r As New StringReader(xml)
			Try
				Return CType(s.Deserialize(r), T)
			Catch ex As Exception
				Throw New InvalidOperationException("Failed to create object from xml string", ex)
			End Try
		End Using
	End Function

	Public Function Clone() As Object Implements System.ICloneable.Clone
		Return Me.MemberwiseClone()
	End Function
End Class
