Imports System.Net
Imports System.Runtime.Serialization
Imports App.Helpers

Namespace Network.Contracts
<DataContract>
Public Class DataContractBase
  Implements IDataContractBase

  ''' <summary>
  ''' None of these status fields is a DataMember, so they are never part of the JSON.
  ''' </summary>
  Private _State As ResponseStateEnum = ResponseStateEnum.OK
  Private _AppException As AppException
  Private _StatusCode As Net.HttpStatusCode
  Private _ReasonPhrase As String
  Private _Data As IO.MemoryStream

  Public ReadOnly Property State As ResponseStateEnum Implements IDataContractBase.State
    Get
      Return _State
    End Get
  End Property

  Public ReadOnly Property AppException As AppException Implements IDataContractBase.AppException
    Get
      Return _AppException
    End Get
  End Property

  Public ReadOnly Property StatusCode As Net.HttpStatusCode Implements IDataContractBase.StatusCode
    Get
      Return _StatusCode
    End Get
  End Property

  Public ReadOnly Property ReasonPhrase As String Implements IDataContractBase.ReasonPhrase
    Get
      Return _ReasonPhrase
    End Get
  End Property

  Public ReadOnly Property Data As IO.MemoryStream Implements IDataContractBase.Data
    Get
      Return _Data
    End Get
  End Property

  ''' <summary>Zde ID přijatého požadavku, aby bylo možno přidělit vrácená data ke konkrétnímu požadavku</summary>
  Public Property MsgRequestId As Integer Implements IDataContractBase.MsgRequestId
  ''' <summary>Zde identifikátor přijatého požadavku</summary>
  Public Property MsgRequestIdent As Integer Implements IDataContractBase.MsgRequestIdent
  Public Property Tag As Object

	Public Sub New()
		_State = ResponseStateEnum.OK
	End Sub

	Public Sub New(state As ResponseStateEnum, aEx As AppException)
		_State = state
		_AppException = aEx
	End Sub

	''' <summary>
	''' Copies only the status, not Data or the request IDs. A Nothing argument leaves the defaults
	''' in place.
	''' </summary>
	Protected Sub New(errorFromResponse As DataContractBase)
		If errorFromResponse Is Nothing Then Return

		With errorFromResponse
			Me.SetStatuses(.State, .AppException, .StatusCode, .ReasonPhrase)
		End With
	End Sub

	''' <summary>
	''' Leaves Data untouched and returns Me so calls can be chained.
	''' </summary>
	Public Function SetStatuses(state As ResponseStateEnum, aEx As AppException, statusCode As HttpStatusCode, reasonPhrase As String) As DataContractBase
		_State = state
		_AppException = aEx
		_StatusCode = statusCode
		_ReasonPhrase = reasonPhrase

		Return Me
	End Function


	''' <summary>
	''' Leaves AppException untouched, unlike SetStatuses.
	''' </summary>
	Public Function SetMSResult(state As ResponseStateEnum, ms As IO.MemoryStream, statusCode As HttpStatusCode, reasonPhrase As String) As DataContractBase
		_State = state
		_Data = ms
		_StatusCode = statusCode
		_ReasonPhrase = reasonPhrase

		Return Me
	End Function

	''' <summary>Kopíruje všechny DataMember data do nové instance</summary>
	''' <returns>Vrací novou instanci stejného typu</returns>
	Public Function CopyDataMembersToNewJX() As DataContractBase
        ' Writable properties and fields marked DataMember are copied. The values are shared with
        ' the new instance, not cloned.
        Dim jxt As Type = Me.GetType
        Dim aEx As AppException = Nothing
        ' The type needs a public parameterless constructor.
        Dim jxRet As DataContractBase = ObjectHelper.CreateObjectInstance(jxt, aEx)
        For Each pix As Reflection.PropertyInfo In jxt.GetProperties
            If pix.GetCustomAttributes(GetType(DataMemberAttribute), False).Length < 1 Then Continue For
            If Not pix.CanWrite Then Continue For

            pix.SetValue(jxRet, pix.GetValue(Me))
        Next
        For Each fix As Reflection.FieldInfo In jxt.GetFields
            If fix.GetCustomAttributes(GetType(DataMemberAttribute), False).Length < 1 Then Continue For
            fix.SetValue(jxRet, fix.GetValue(Me))
        Next

        Return jxRet
    End Function

	''' <summary>Porovnává Data (hodnoty DataMember) této JX s jinou. Nerozšiřuje vlastní Properties.</summary>
	''' <param name="jx">Data</param>
	''' <param name="piDiff">Vrací PropertyInfo rozdílu, jinak nic</param>
	''' <returns>True = obě data jsou stejná (Equals)</returns>
	Public Function IsTheSame(jx As DataContractBase, ByRef piDiff As Reflection.PropertyInfo) As Boolean
        Return DataContractBase.IsTheSame(Me, jx, piDiff)
    End Function

	''' <summary>Porovnává Data (hodnoty DataMember) této JX s jinou. Nerozšiřuje vlastní Properties.</summary>
	''' <param name="jx1">Data 1</param>
	''' <param name="jx2">Data 2</param>
	''' <param name="piDiff">Vrací PropertyInfo rozdílu, jinak nic</param>
	''' <returns>True = obě data jsou stejná (Equals)</returns>
	Public Shared Function IsTheSame(jx1 As DataContractBase, jx2 As DataContractBase, ByRef piDiff As Reflection.PropertyInfo) As Boolean
        If jx1 Is Nothing AndAlso jx2 Is Nothing Then Return True
        If jx1 IsNot Nothing AndAlso jx2 Is Nothing OrElse jx1 Is Nothing AndAlso jx2 IsNot Nothing Then Return False

        Dim xt As Type = jx1.GetType
        If Not xt Is jx2.GetType Then Return False

        For Each pix As Reflection.PropertyInfo In xt.GetProperties
            If pix.GetCustomAttributes(GetType(DataMemberAttribute), False).Length < 1 Then Continue For
            If Not pix.CanWrite Then Continue For

            Dim valueX As Object = pix.GetValue(jx1)
            Dim valueY As Object = pix.GetValue(jx2)

            ' Values whose type does not override Equals are compared by reference.
            If Not Object.Equals(valueX, valueY) Then
                piDiff = pix
                Return False
            End If
        Next
        ' DataMember fields are compared too; a difference there leaves piDiff unchanged.
        For Each fix As Reflection.FieldInfo In xt.GetFields
            If fix.GetCustomAttributes(GetType(DataMemberAttribute), False).Length < 1 Then Continue For
            If Not Object.Equals(fix.GetValue(jx1), fix.GetValue(jx2)) Then Return False
        Next

        Return True
    End Function

End Class
End Namespace
