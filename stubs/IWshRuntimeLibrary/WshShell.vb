' Stand-in for Windows Script Host's COM class WshShell (IWshRuntimeLibrary), which cannot be had
' here. Only the members the program calls: SpecialFolders.Item gives a special folder such as
' "Desktop", CreateShortcut gives a shortcut whose Save writes a plain text link file.
Namespace Global.IWshRuntimeLibrary
Public Class WshShell

  Public ReadOnly Property SpecialFolders As New WshSpecialFolders

  Public Function CreateShortcut(pathLink As String) As Object
    Return New WshShortcut(pathLink)
  End Function

End Class

Public Class WshSpecialFolders

  Public Function Item(ByRef index As Object) As Object
    Return Environment.GetFolderPath(CType([Enum].Parse(GetType(Environment.SpecialFolder), CStr(index), True), Environment.SpecialFolder))
  End Function

End Class

Public Class WshShortcut
  Implements IWshShortcut

  Private ReadOnly _FullName As String

  Public Sub New(fullName As String)
    _FullName = fullName
  End Sub

  Public ReadOnly Property FullName As String Implements IWshShortcut.FullName
    Get
      Return _FullName
    End Get
  End Property

  Public Property TargetPath As String Implements IWshShortcut.TargetPath

  Public Property WorkingDirectory As String Implements IWshShortcut.WorkingDirectory

  ''' <summary>Writes the link file: its target and its working folder, one per line.</summary>
  Public Sub Save() Implements IWshShortcut.Save
    IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(IO.Path.GetFullPath(FullName)))
    IO.File.WriteAllText(FullName, "TargetPath=" & TargetPath & vbCrLf & "WorkingDirectory=" & WorkingDirectory & vbCrLf)
  End Sub

End Class
End Namespace
