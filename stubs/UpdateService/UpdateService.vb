' Stand-in for the update service and for the point-of-sale server's update calls, neither of
' which can be had here. Serves a data folder on 127.0.0.1, computing each answer from what the
' folder holds:
'   <data>\<idprodapp>\<version>\<package>.zip  manifestget (the manifest), packageget (the zip)
'   <data>\updates\<version>\<file>              updatescheck (JXUpdatesFindResponse), updatesdownload
' Usage: UpdateService.exe <data folder> [port]
Imports System.Net
Imports App.Helpers
Imports App.Network.Contracts
Imports App.Workers.JX

Public Class UpdateServiceStandIn

  Private ReadOnly _listener As New HttpListener
  Private ReadOnly _dataFolder As String

  Public Shared Sub Main(args As String())
    Dim service As New UpdateServiceStandIn(args(0), If(args.Length > 1, CInt(args(1)), App.Constants.DefNetworkPort))
    service.Start()
    Threading.Thread.Sleep(Threading.Timeout.Infinite)
  End Sub

  Public Sub New(dataFolder As String, port As Integer)
    _dataFolder = dataFolder
    _listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
  End Sub

  Public Sub Start()
    _listener.Start()
    _listener.BeginGetContext(AddressOf OnContext, Nothing)
  End Sub

  Public Sub [Stop]()
    _listener.Close()
  End Sub

  Private Sub OnContext(ar As IAsyncResult)
    Dim ctx As HttpListenerContext
    Try
      ctx = _listener.EndGetContext(ar)
      _listener.BeginGetContext(AddressOf OnContext, Nothing)
    Catch ex As Exception
      Exit Sub
    End Try

    Dim body As Byte() = Answer(ctx.Request.Url.Segments(ctx.Request.Url.Segments.Length - 1), ctx.Request.QueryString)
    If body Is Nothing Then
      ctx.Response.StatusCode = 404
    Else
      ctx.Response.ContentLength64 = body.Length
      ctx.Response.OutputStream.Write(body, 0, body.Length)
    End If
    ctx.Response.Close()
  End Sub

  Private Function Answer(name As String, query As Specialized.NameValueCollection) As Byte()
    Select Case name
      Case "manifestget", "packageget"
        Dim idProdApp As Guid
        If Not Guid.TryParse(query("idprodapp"), idProdApp) Then Return Nothing
        Dim newer As List(Of KeyValuePair(Of Version, String)) = PackagesNewerThan(IO.Path.Combine(_dataFolder, idProdApp.ToString()), New Version())
        If newer.Count = 0 Then Return Nothing
        Dim newest = newer(newer.Count - 1)
        If name = "packageget" Then Return IO.File.ReadAllBytes(newest.Value)

        Dim manifest As New JXPackageManifest(idProdApp, newest.Key, 1) With {.Size = CInt(New IO.FileInfo(newest.Value).Length)}
        manifest.Files.Add(New JXPackageManifest.JXPackageFileInfo With {
          .Name = IO.Path.GetFileName(newest.Value), .FileVersion = newest.Key.ToString(), .Size = manifest.Size})
        Return JSONHelper.NetSerializeToBuffer(manifest)

      Case "updatescheck"
        Dim newer As List(Of KeyValuePair(Of Version, String)) = PackagesNewerThan(IO.Path.Combine(_dataFolder, "updates"), New Version(query("version")))
        Dim found As New JXGUpdates.JXUpdatesFindResponse With {.updcnt = newer.Count}
        If newer.Count > 0 Then
          Dim newest = newer(newer.Count - 1)
          found.file = IO.Path.GetFileName(newest.Value)
          found.version = newest.Key.ToString()
          found.size = CInt(New IO.FileInfo(newest.Value).Length)
        End If
        Return JSONHelper.NetSerializeToBuffer(found)

      Case "updatesdownload"
        Dim file As String = query("updatepck")
        If String.IsNullOrEmpty(file) OrElse IO.Path.GetFileName(file) <> file Then Return Nothing
        For Each pck In PackagesNewerThan(IO.Path.Combine(_dataFolder, "updates"), New Version())
          If IO.Path.GetFileName(pck.Value) = file Then Return IO.File.ReadAllBytes(pck.Value)
        Next
    End Select
    Return Nothing
  End Function

  ''' <summary>The first file of each version folder newer than version, oldest first.</summary>
  Private Shared Function PackagesNewerThan(folder As String, version As Version) As List(Of KeyValuePair(Of Version, String))
    Dim ret As New List(Of KeyValuePair(Of Version, String))
    If Not IO.Directory.Exists(folder) Then Return ret
    Dim ver As Version = Nothing
    For Each verDir As String In IO.Directory.GetDirectories(folder)
      Dim files = IO.Directory.GetFiles(verDir)
      If Version.TryParse(IO.Path.GetFileName(verDir), ver) AndAlso ver > version AndAlso files.Length > 0 Then
        ret.Add(New KeyValuePair(Of Version, String)(ver, files(0)))
      End If
    Next
    ret.Sort(Function(a, b) a.Key.CompareTo(b.Key))
    Return ret
  End Function

End Class
