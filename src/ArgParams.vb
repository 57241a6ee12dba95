''' <summary>
''' Plain data holder for a version, a process id, three paths and two Guids.
''' </summary>
Public Class ArgParams

    Public Property Ver As Integer
    Public Property PId As Integer
    Public Property ExePath As String
    Public Property PckDataPath As String
    Public Property PckManifestPath As String
    Public Property ProdId As Guid
    Public Property ProdAppId As Guid

End Class
