Imports App
Namespace Global.IWshRuntimeLibrary
''' <summary>
''' This COM interface is matched by its GUID rather than by a referenced type library, and FullName
''' is its default member.
''' </summary>
<System.Runtime.InteropServices.ComImport(),
 System.Runtime.InteropServices.TypeIdentifier(),
 System.Runtime.InteropServices.Guid("F935DC23-1CF0-11D0-ADB9-00C04FD58A0B"),
 System.Reflection.DefaultMember("FullName")>
Public Interface IWshShortcut

  <System.Runtime.InteropServices.DispId(0)>
  ReadOnly Property FullName() As String


  <System.Runtime.InteropServices.DispId(1005)>
  Property TargetPath() As String

  <System.Runtime.InteropServices.DispId(1007)>
  Property WorkingDirectory() As String

  ''' <summary>
  ''' Writes the properties that have been set out to the shortcut file.
  ''' </summary>
  <System.Runtime.InteropServices.DispId(2001)>
  Sub Save()
End Interface
End Namespace
