' Loads one embedded manifest resource into a shared byte array once, on first use of the class,
' then returns UTF-8 strings stored in it as length-prefixed entries addressed by byte offset.
Imports System.IO
Imports System.Reflection
Imports System.Text

Namespace App.Holders
	Friend NotInheritable Class EmbeddedResources

		Friend Shared ReadOnly _embeddedData As Byte()

		Shared Sub New()
			If _embeddedData Is Nothing Then
				' The resource name is kept Base64-encoded and is turned back into a UTF-8 name
				' before the lookup.
				Dim resourceName As String = "TmV0TWV0ZXJSZXZWNU5ldE1ldGVyUmV2VjU="
				Dim nameBytes As Byte() = Convert.FromBase64String(resourceName)
				resourceName = Encoding.UTF8.GetString(nameBytes, 0, nameBytes.Length)
				Dim resourceStream As Stream = Assembly.GetExecutingAssembly().GetManifestResourceStream(resourceName)
				_embeddedData = ReadAllBytes(resourceStream)
			End If
		End Sub

		Friend Shared Function ReadEncodedString(ByVal index As Integer) As String
			Dim length As Integer = 0
			' The top bits of the first byte set the prefix size: 0 means one byte (0 to 127), 10
			' means two bytes holding 14 bits, and 11 means four bytes holding 30 bits; for
			' example, 0x81 0x05 gives 261.
			If (_embeddedData(index) And 128) = 0 Then
				length = _embeddedData(index)
				index += 1
			ElseIf (_embeddedData(index) And 64) = 0 Then
				length = (CInt(_embeddedData(index)) And Not 128) << 8
				length = length Or CInt(_embeddedData(index + 1))
				index += 2
			Else
				length = (CInt(_embeddedData(index)) And Not 192) << 24
				length = length Or (CInt(_embeddedData(index + 1)) << 16)
				length = length Or (CInt(_embeddedData(index + 2)) << 8)
				length = length Or CInt(_embeddedData(index + 3))
				index += 4
			End If
			If length < 1 Then
				Return String.Empty
			End If
			Dim text As String = Encoding.UTF8.GetString(_embeddedData, index, length)
			Return String.Intern(text)
		End Function

		Private Shared Function ReadAllBytes(ByVal input As Stream) As Byte()
			Using buffer As New MemoryStream()
				input.CopyTo(buffer)
				Return buffer.ToArray()
			End Using
		End Function

	End Class
End Namespace
