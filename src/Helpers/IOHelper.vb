Namespace Helpers
''' <summary>Pomocník pro práci s text. soubory</summary>
Public Class IOHelper
	''' <summary>Načte a vrací obsah textového souboru. Znak kódování očekává 0xFEFF a načte soubor buď o systémovém kódování (tento znak není tedy obsažen v textu) nebo může očekávat dvoubytový znak FEFF
	''' jako systémová počest kódu. Nedovoluje potlačit vlastní systémové kódování v souboru.
	''' Vrací text souboru bez znaku kódování
	''' </summary>
	''' <param name="file">Soubor</param>
	''' <param name="text">Vrací text souboru</param>
	Public Shared Function LoadStringFile(ByVal file As String, ByRef text As String) As AppException
		' A null path becomes "" so that it fails the existence check and produces the same "not
		' exists" error.
		If file Is Nothing Then
			file = ""
		End If
		If Not IO.File.Exists(file) Then Return New AppException("IOHelper:LoadStringFile File [" & file & "] not exists.")

		' On success this returns Nothing. On failure text is left unchanged.
		Try
			text = My.Computer.FileSystem.ReadAllText(file)
		Catch ex As Exception
			Return New AppException("IOHelper:LoadStringFile File [" & file & "] cannot be read.", ex)
		End Try

		Return Nothing
	End Function

	''' <summary>Vytvoří adresář pokud neexistuje</summary>
	Public Shared Sub CreateDirIfNotExists(ByVal dir As String)
		' The access rule is applied only when the directory is created; an existing directory
		' keeps its current permissions.
		If Not IO.Directory.Exists(dir) Then
			Dim ds As New System.Security.AccessControl.DirectorySecurity
			ds.AddAccessRule(New System.Security.AccessControl.FileSystemAccessRule("Everyone", System.Security.AccessControl.FileSystemRights.ReadAndExecute, System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit, System.Security.AccessControl.PropagationFlags.None, System.Security.AccessControl.AccessControlType.Allow))
			IO.Directory.CreateDirectory(dir, ds)
		End If
	End Sub

  ''' <summary>Spustí proces</summary>
  ''' <param name="filename">Název cesta k souboru ke spuštění</param>
  Public Shared Sub ExecuteExeArgWithResult(ByVal fileName As String, ByVal arg As String, ByRef aEx As AppException)
    ' With UseShellExecute False, fileName must be an executable. The call does not wait for the
    ' process to exit. Errors go to aEx instead of being thrown.
    Try
      Process.Start(New ProcessStartInfo(fileName) With {
              .UseShellExecute = False,
              .CreateNoWindow = False,
             .Arguments = arg
      })
    Catch ex As Exception
      aEx = New AppException("Run process failed", ex)
    End Try
  End Sub


#Region "Helpers File"

  ''' <summary>Vrací cestu</summary>
	''' <param name="folder">Adresář</param>
	''' <param name="file">Soubor</param>
	Public Shared Function GetPath(folder As String, file As String) As String
		' Returns Nothing when either part is missing; the callers treat that as "no file".
		If folder Is Nothing OrElse folder = "" OrElse file Is Nothing OrElse file = "" Then Return Nothing

		Return IO.Path.Combine(folder, file)
	End Function

	''' <summary>Vrací text ze souboru nebo NULL</summary>
	''' <param name="folder">Adresář souboru</param>
	''' <param name="file">Soubor bez cesty</param>
	Public Shared Function GetFileTextContent(folder As String, ByVal file As String) As String
		Return GetFileTextContent(GetPath(folder, file))
	End Function

	''' <summary>Vrací text ze souboru nebo NULL</summary>
	''' <param name="path">Cesta k souboru</param>
	Public Shared Function GetFileTextContent(path As String) As String
		' Returns Nothing alike for an empty path, a missing file and a read error, so callers
		' cannot tell these cases apart.
		If path Is Nothing OrElse path = "" Then Return Nothing

		Dim text As String
		Try
			If Not IO.File.Exists(path) Then Return Nothing
			text = My.Computer.FileSystem.ReadAllText(path)
		Catch ex As Exception
			Return Nothing
		End Try

		Return text
	End Function

  ''' <summary>
  ''' The format has no separators that are invalid in file names, and it sorts in time order. The
  ''' result is always 15 characters.
  ''' </summary>
  Public Shared Function GetFileTimestampString(dt As Date) As String
    Return dt.ToString("yyyyMMdd-HHmmss")
  End Function

#End Region ' Helpers File

End Class
End Namespace
