' Shared helpers that convert JXInterOpParams to and from Base64 through JSONHelper's buffer
' serializer. They also provision a workstation id file and a config file in the program data
' folders by copying the first existing file from fixed local paths.
Imports App.Helpers

Namespace Workers
Public Class CommonWorker

    Friend Shared Function JXInterOpParamsToBase64(params As JX.JXInterOpParams) As String
        ' Nothing becomes an empty string, which JXInterOpParamsFromBase64 turns into an empty
        ' instance, so a round trip of Nothing yields an empty bag, not Nothing.
        If (params Is Nothing) Then Return String.Empty
        Dim data = JSONHelper.NetSerializeToBuffer(params)
        Return Convert.ToBase64String(data)
    End Function

  Friend Shared Function JXInterOpParamsFromBase64(base64 As String) As JX.JXInterOpParams
    If (String.IsNullOrEmpty(base64)) Then Return New JX.JXInterOpParams

    Dim data = Convert.FromBase64String(base64)
    Return DirectCast(JSONHelper.NetDeserialize(data, GetType(JX.JXInterOpParams), 0, -1), JX.JXInterOpParams)
  End Function


  Friend Shared Sub WSIdFindAndCopy()
    Dim fName As String = IO.Path.Combine(Paths.DirProgDataRoot, "id.bin")
    ' An existing id file is never replaced.
    If (IO.File.Exists(fName)) Then Exit Sub

    ' WS ID presetted in virtual box
    Dim p As String = "C:\Pokladna\Klient\Pokladna.Id.bin"
    If (IO.File.Exists(p)) Then
      IO.File.Copy(p, fName)
      Exit Sub
    End If
    p = "C:\ProgramData\E-POS Stratum\1.bin"
    If (IO.File.Exists(p)) Then
      IO.File.Copy(p, fName)
      Exit Sub
    End If
    ' If neither source path exists, a new random 16-byte GUID is written as the id.
    Dim id = Guid.NewGuid.ToByteArray
    My.Computer.FileSystem.WriteAllBytes(fName, id, False)
  End Sub

  ''' <summary>
  ''' Unlike the id, there is no fallback here: if neither source exists, no config file is created.
  ''' </summary>
  Friend Shared Sub ConfigFindAndCopy()
    Dim fName As String = IO.Path.Combine(Paths.DirProgDataRootApp, "Pokladna.cfg")
    If (IO.File.Exists(fName)) Then Exit Sub

    Dim p As String = "C:\Pokladna\Klient\Pokladna.cfg"
    If (IO.File.Exists(p)) Then
      IO.File.Copy(p, fName)
      Exit Sub
    End If

    p = "C:\Pokladna\Pokladna.cfg"
    If (IO.File.Exists(p)) Then
      IO.File.Copy(p, fName)
      Exit Sub
    End If
  End Sub

End Class
End Namespace
