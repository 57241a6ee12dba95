Namespace Network
''' <summary>
''' HTTP is 0 and WS is 1, because no values are assigned.
''' </summary>
Public Enum NetworkProtocolTypeEnum
  HTTP
  WS
End Enum
End Namespace
