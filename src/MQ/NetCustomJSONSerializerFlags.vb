Namespace MQ
''' <summary>
''' Holds only None, the zero value an unset field of this type takes.
''' </summary>
Public Enum NetCustomJSONSerializerFlags As Integer
  None = 0
End Enum
End Namespace
