''' <summary>
''' Declares Shcore.dll's SetProcessDpiAwareness for calling from managed code.
''' </summary>
Public Class NativeMethods

  Public Declare Unicode Function SetProcessDpiAwareness Lib "Shcore.dll" (ByVal value As Integer) As Integer

End Class
