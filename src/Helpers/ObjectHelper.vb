Imports System.Reflection

Namespace Helpers
Public Class ObjectHelper

  Public Shared Function GetAppGUID() As Guid
    Return GetAppGUID(Reflection.Assembly.GetEntryAssembly)
  End Function

  ''' <summary>
  ''' Throws if the assembly has no GuidAttribute.
  ''' </summary>
  Public Shared Function GetAppGUID(asm As Reflection.Assembly) As Guid
    Return New Guid(CStr(asm.GetCustomAttributes(GetType(Runtime.InteropServices.GuidAttribute), True)(0).Value))
  End Function

	''' <summary>
	''' Creates and object instance of type object
	''' </summary>
	''' <param name="type">Type that you want to create object from.</param>
	''' <param name="aEx">Error message</param>
  Public Shared Function CreateObjectInstance(type As Type, ByRef aEx As AppException) As Object
		If type Is Nothing Then Return Nothing

		Try
			' Create a new instance of the object type asked
			Return type.GetConstructor(New Type() {}).Invoke(New Object() {})
		Catch ex As Exception
			aEx = New AppException("ObjectHelper:CreateObjectInstance object type [" & type.Name & "] ctor error.", ex)
			Return Nothing
		End Try

		Return Nothing
	End Function

	' Invoke method
	Public Shared Function InvokeMethod(target As Object, methodName As String, params As Object()) As Object
		Return target.GetType().InvokeMember(methodName, Reflection.BindingFlags.InvokeMethod, Nothing, target, params)
	End Function

	' Invoke Property
	Public Shared Sub InvokeSetProperty(target As Object, propertyName As String, value As Object)
		target.GetType().InvokeMember(propertyName, Reflection.BindingFlags.SetProperty, Nothing, target, {value})
	End Sub

#Region "ReflectionFindType"

	''' <summary>
	''' Tries to find the type
	''' </summary>
	''' <param name="possibleNamespaces">Possible namespaces to search in.</param>
	''' <param name="shortName">Class name</param>
	Public Shared Function FindType(asm As System.Reflection.Assembly, possibleNamespaces As String(), shortName As String) As Type
		Dim lookUpName As String

		Dim foundType As Type = Nothing
		' Lets see if name is short name
		If possibleNamespaces IsNot Nothing Then
			For Each possibleNamespace As String In possibleNamespaces
				lookUpName = possibleNamespace & "." & shortName
				foundType = asm.GetType(lookUpName)
				If foundType IsNot Nothing Then
					Exit For
				End If
			Next possibleNamespace
		Else
			foundType = asm.GetType(shortName)
		End If
		Return foundType
	End Function

#End Region

End Class
End Namespace
