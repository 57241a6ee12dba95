Imports System
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Json
Imports System.Text

Namespace Helpers
''' <summary>Třída pro práci s JSON (.NetSerializer)</summary>
Public Class JSONHelper
  ''' <summary>
  ''' One date format is shared by every serialize and deserialize call, so dates round-trip only
  ''' between these helpers.
  ''' </summary>
  Private Shared dctJsonSerializerSettings As New DataContractJsonSerializerSettings With {
          .DateTimeFormat = New DateTimeFormat("yyyy-MM-dd HH:mm:ss.fff")
      }

	''' <summary>
	''' offset is a byte position within the UTF-8 encoding of the text, not a character index.
	''' </summary>
	Public Shared Function NetDeserialize(textUTF8 As String, toType As Type, Optional offset As Integer = 0) As Object
		If textUTF8 Is Nothing OrElse textUTF8 = "" Then
			Return Nothing
		End If
		If toType Is Nothing Then Return Nothing
		Return NetDeserialize(New IO.MemoryStream(Encoding.UTF8.GetBytes(textUTF8)), toType, offset)
	End Function

	''' <summary>Deserializuje kstring na instanci typu</summary>
	''' <param name="textUTF8Bytes">Text UTF8 v poli Bytes</param>
	''' <param name="toType">Cílový typ instance</param>
	Public Shared Function NetDeserialize(textUTF8Bytes As Byte(), toType As Type, Optional offset As Integer = 0, Optional count As Integer = -1) As Object
		' The stream already starts at offset, so 0 is passed on.
		Return NetDeserialize(New IO.MemoryStream(textUTF8Bytes, offset, IIf(count < 0, textUTF8Bytes.Length - offset, count)), toType, 0)
	End Function

	''' <summary>Deserializuje sourceStream na instanci typu a má vrátit instanci objektu</summary>
	''' <param name="sourceStream">Proud dat, který má být deserializován</param>
	''' <param name="toType">Cílový typ instance</param>
  Public Shared Function NetDeserialize(ByVal sourceStream As IO.Stream, toType As Type, Optional offset As Integer = 0) As Object
        Dim dataObj As Object = Nothing
        Dim exc As Exception = Nothing

        Dim serializer As New Json.DataContractJsonSerializer(toType, dctJsonSerializerSettings)
        If offset > 0 Then sourceStream.Position = offset
        Try
            dataObj = serializer.ReadObject(sourceStream)
        Catch ex As Exception
			exc = ex
        End Try
        'Žádný objekt nebyl deserializován
        If exc IsNot Nothing Then
			Dim buffer(sourceStream.Length - 1) As Byte
			' The error dump reads from position 0 regardless of offset.
			sourceStream.Position = 0
			sourceStream.Read(buffer, 0, buffer.Length)

            dataObj = New AppException(Encoding.UTF8.GetString(buffer))
        End If
        sourceStream.Close()

        Return dataObj
    End Function

	Public Shared Function NetDeserializeFromFile(folder As String, file As String, type As Type, Optional offset As Integer = 0) As Object
		Return NetDeserializeFromFile(IOHelper.GetPath(folder, file), type, offset)
	End Function

	''' <summary>
	''' Returns Nothing for a missing or empty file. Invalid JSON returns an AppException instance,
	''' not Nothing.
	''' </summary>
	Public Shared Function NetDeserializeFromFile(path As String, type As Type, Optional offset As Integer = 0) As Object
		Dim json As String = IOHelper.GetFileTextContent(path)
		If json Is Nothing OrElse json = "" Then Return Nothing

		Try
			Return JSONHelper.NetDeserialize(json, type, offset)
		Catch ex As Exception
			Return Nothing
		End Try
	End Function

	''' <summary>Serializuje JSON a vrací jeho kód String</summary>
	Public Shared Function NetSerialize(obj As Object) As String
		' obj must not be Nothing, because its runtime type selects the contract.
		Dim serializer As New Json.DataContractJsonSerializer(obj.GetType(), dctJsonSerializerSettings)
		Dim ms As New MemoryStream
		serializer.WriteObject(ms, obj)
		ms.Position = 0

		Dim sr As New IO.StreamReader(ms)
		Dim response As String = sr.ReadToEnd

		sr.Close()

		Return response
	End Function


	Public Shared Function NetSerializeToBuffer(obj As Object) As Byte()
		Dim ms As New MemoryStream(1024)

		Dim serializer As New Json.DataContractJsonSerializer(obj.GetType(), dctJsonSerializerSettings)
		serializer.WriteObject(ms, obj)

		Dim buffer As Byte() = ms.ToArray
		ms.Close()

		Return buffer
	End Function

	''' <summary>Serializuje JSON a vrací buffer od offset do konce proudu, na pozici offset může být i kód komprimace</summary>
	''' <param name="offset">Začátek serializovaných dat</param>
	''' <returns>Vrací proud (BufferStream) dat s offset na nulové pozici proudu</returns>
	Public Shared Function NetSerializeToMS(obj As Object, offset As Integer) As MemoryStream
		Dim ms As New MemoryStream(4096)
		ms.Position = offset

		Dim serializer As New Json.DataContractJsonSerializer(obj.GetType, dctJsonSerializerSettings)
		serializer.WriteObject(ms, obj)

		ms.Flush()

		Return ms
	End Function

	''' <summary>Serializuje obj do souboru. Vrací True = úspěch.</summary>
	Public Shared Function NetSerializeToFile(obj As Object, folder As String, file As String) As Boolean
		Return NetSerializeToFile(obj, IOHelper.GetPath(folder, file))
	End Function

	''' <summary>Serializuje obj do souboru. Vrací True = úspěch.</summary>
	Public Shared Function NetSerializeToFile(obj As Object, path As String) As Boolean
		If path Is Nothing OrElse path = "" Then Return False

		Try
			Dim text As String = NetSerialize(obj)
			My.Computer.FileSystem.WriteAllText(path, text, False)
			Return True
		Catch ex As Exception
            Return False
        End Try
	End Function

End Class
End Namespace
