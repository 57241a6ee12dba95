Imports App.Helpers

Namespace Workers.JX
Public Enum JXInterOpKeyEnum As Integer
  ''' <summary>
  ''' The only key, with the implicit value 0.
  ''' </summary>
  UpdInstCurr
End Enum
End Namespace
