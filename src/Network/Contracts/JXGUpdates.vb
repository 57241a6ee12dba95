' Holds the data contract for an update lookup response, whose four DataMember fields are
' serialized along with the base.
Imports System.Runtime.Serialization

Namespace Network.Contracts
Public Class JXGUpdates

		<DataContract> Public Class JXUpdatesFindResponse 
				Inherits DataContractBase

				<DataMember> Public updcnt As Integer
				<DataMember> Public file As String
				<DataMember> Public version As String
				<DataMember> Public size As Integer

		End Class

End Class
End Namespace
