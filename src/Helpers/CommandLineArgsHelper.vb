' Turns raw command-line arguments of the form /NAME or /NAME=value into upper-cased key/value
' pairs, which callers then look up and, by default, consume one at a time. NormalizeArgsToList
' builds a new list or extends the one given. GetArgListValue reads from that list and upper-cases
' its key too, so a lookup matches whatever case was typed.
Namespace Helpers
Public Class CommandLineArgsHelper

#Region "Combine/normalize command line args"

  Friend Shared Function NormalizeArgsToList(ByVal args As String(), ByVal toList As List(Of KeyValuePair(Of String, String))) As List(Of KeyValuePair(Of String, String))
    If toList Is Nothing Then toList = New List(Of KeyValuePair(Of String, String))
    If args Is Nothing OrElse args.Length = 0 Then
      Return toList
    End If

    Dim eq As Integer
    Dim sValue As String
    For Each arg As String In args
      If arg IsNot Nothing Then
        arg = arg.Trim

        ' Only arguments that start with "/" and are longer than one character are kept, so "x=1"
        ' and a lone "/" are dropped.
        If arg <> "" AndAlso arg(0) = "/" AndAlso arg.Length > 1 Then
            arg = arg.Substring(1)
            eq = arg.IndexOf("=")
            If eq = -1 Then
                toList.Add(New KeyValuePair(Of String, String)(arg.ToUpper, Nothing))
            Else
                ' The value is everything after the first "=", trimmed, so "/Out= a=b" gives key
                ' OUT and value "a=b", and an empty value becomes Nothing; the key itself is not
                ' trimmed.
                sValue = arg.Substring(eq + 1, arg.Length - eq - 1)
                sValue = sValue.Trim
                If sValue = "" Then sValue = Nothing
                toList.Add(New KeyValuePair(Of String, String)(arg.Substring(0, eq).ToUpper, sValue))
            End If

        End If
      End If
    Next

    Return toList
  End Function

  Shared Function GetArgListValue(ByVal argsList As List(Of KeyValuePair(Of String, String)), key As String, ByRef value As String, Optional removeIfFound As Boolean = True) As Boolean
    If argsList Is Nothing OrElse argsList.Count = 0 Then Return False
    If key Is Nothing OrElse key = "" Then Return False
    key = key.ToUpper

    For ix = 0 To argsList.Count - 1
      With argsList.Item(ix)
        ' The first match wins. Because a found entry is removed by default, a second call for the
        ' same key finds the next duplicate or returns False.
        If .Key = key Then
          value = .Value
          If removeIfFound Then argsList.RemoveAt(ix)
          Return True
        End If
      End With
    Next

    Return False
  End Function

#End Region ' Normalize args

End Class
End Namespace
