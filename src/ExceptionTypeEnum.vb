''' <summary>
''' Severity and category codes stored in a Byte: Info is 0, and every other value is a distinct
''' power of two from 1 to 64.
''' </summary>
Public Enum ExceptionTypeEnum As Byte
  Info = 0
  Warning = 1
  Critical = 2

  SQLError = 4
  SQLErrorOwn = 8

  FatalAndStop = 16

  Security = 32

  [Error] = 64
End Enum
