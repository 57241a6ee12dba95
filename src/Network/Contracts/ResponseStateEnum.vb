Namespace Network.Contracts

Public Enum ResponseStateEnum As Byte
  OK = 1
  ''' <summary>
  ''' Ex and NetworkError follow OK implicitly as 2 and 3.
  ''' </summary>
  Ex
  NetworkError

  ServerLogicError = 16
End Enum


End Namespace
