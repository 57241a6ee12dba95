Namespace Network.Contracts
''' <summary>
''' The response outcome, status and body can only be read; only the two request id properties can
''' also be set.
''' </summary>
Public Interface IDataContractBase

  ReadOnly Property State As ResponseStateEnum
  ReadOnly Property AppException As AppException
  ReadOnly Property StatusCode As Net.HttpStatusCode
  ReadOnly Property ReasonPhrase As String
  ReadOnly Property Data As IO.MemoryStream
  Property MsgRequestId As Integer
  Property MsgRequestIdent As Integer

End Interface
End Namespace
