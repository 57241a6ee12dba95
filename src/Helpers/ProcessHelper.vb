' Starts external programs and finds running processes by their executable path.
' ExecuteExeArgWithResult runs a program with no window and returns the text of its standard
' output. ExecuteExeArg starts a program through the shell and reports a failure through aEx
' instead of throwing. ProcessesRunningGet narrows by process name, then keeps only processes
' whose main module path matches.
Imports System.Collections.Generic

Namespace Helpers
Public Class ProcessHelper
  ''' <summary>
  ''' The same shared empty list is returned by every lookup that finds no process with the name.
  ''' </summary>
  Private Shared ProcessesEmpty As New List(Of Process)(0)

  ''' <summary>Spustí proces</summary>
  ''' <param name="filename">Název cesta k souboru ke spuštění</param>
  Public Shared Function ExecuteExeArgWithResult(ByVal fileName As String, ByVal arg As String) As String
    Dim sb As New Text.StringBuilder(2048)
    Dim pr As Process = Process.Start(New ProcessStartInfo(fileName) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .CreateNoWindow = True, .Arguments = arg
    })

    Dim s As String
    Dim empty As Boolean
    While Not pr.StandardOutput.EndOfStream
      s = pr.StandardOutput.ReadLine()
      ' A blank line following text is dropped and a second blank in a row is kept, so two blank
      ' lines in a row come out as one.
      If s = "" AndAlso Not empty Then
        empty = True
      Else
        sb.AppendLine(s)
        empty = False
      End If
    End While
    ' Output is read to its end before Close, and the exit code is not checked.
    pr.Close()


    Return sb.ToString
  End Function

  Public Shared Sub ExecuteExeArg(ByVal fileName As String, ByVal arg As String, ByRef aEx As AppException)
    Try
      Process.Start(New ProcessStartInfo(fileName) With {
              .UseShellExecute = True, .CreateNoWindow = False, .WindowStyle = ProcessWindowStyle.Normal, .Arguments = arg
      })
    Catch ex As Exception
			aEx = New AppException("Run process failed", ex)
		End Try
  End Sub

  ''' <summary>Vrací všechny procesy spuštěné z dané EXE cesty</summary>
  ''' <param name="exeFilePath">Cesta k  EXE</param>
  Public Shared Function ProcessesRunningGet(exeFilePath As String) As List(Of Process)
    ' The name lookup uses the file name without extension, and the full path comparison below
    ' ignores case.
    Dim processes As Process() = Process.GetProcessesByName(IO.Path.GetFileNameWithoutExtension(exeFilePath))
    If processes.Length = 0 Then
      Return ProcessesEmpty
    End If

    Dim lst As New List(Of Process)(processes.Length)
    Dim fn As String
    For Each pr In processes
     ' MainModule throws for processes this process cannot inspect; those are skipped.
     Try
       fn = pr.MainModule.FileName
     Catch ex As Exception
       Continue For
     End Try
      If String.Equals(exeFilePath, fn, StringComparison.OrdinalIgnoreCase) Then
        lst.Add(pr)
			End If
		Next

		Return lst
	End Function

End Class
End Namespace
