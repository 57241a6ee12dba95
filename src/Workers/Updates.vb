Imports System.IO
Imports System.IO.Compression
Imports App.Helpers
Imports App.Workers.JX
Imports App.Workers.JX.JXPackagesDecompiled

Namespace Workers
Public Class Updates

  ''' <summary>
  ''' Parses manifest JSON. Any deserialization exception is swallowed and Nothing is returned,
  ''' which callers treat as no update or as corruption.
  ''' </summary>
  Public Shared Function CreateJXManifest(content As String) As JXPackageManifest
    Dim ret As JXPackageManifest = Nothing
    Try
      ret = JSONHelper.NetDeserialize(content, GetType(JXPackageManifest), 0)
    Catch ex As Exception

    End Try
    Return ret
  End Function


  ''' <summary>
  ''' Reads every entry of an in-memory zip into name and byte pairs, and entry names keep their
  ''' folder path. An unreadable archive throws to the caller.
  ''' </summary>
  Public Shared Function GetFilesFromPackage(data As Byte()) As List(Of JXPackageItem)
    Dim ms As New MemoryStream(data)
    Dim zip As New ZipArchive(ms)
    Dim ret As New List(Of JXPackageItem)(zip.Entries.Count)
    For Each ze As ZipArchiveEntry In zip.Entries
      Dim name As String = ze.FullName
      Dim buffer As Byte()
      Using br As New BinaryReader(ze.Open)
        buffer = br.ReadBytes(ze.Length)
      End Using
      Dim jxp As New JXPackageItem With {.Name = name, .Data = buffer}
      ret.Add(jxp)
    Next
    zip.Dispose()
    Return ret
  End Function


  ''' <summary>
  ''' Turns the outer manifest and zip into packages newer than the installed version, ordered
  ''' oldest first. The returned state reports whether the update is unavailable, up to date,
  ''' corrupted or needed.
  ''' </summary>
  Public Shared Function DecompilePackage(pckManifest As String, pckData As Byte(), prodAppVersion As Version, forceFromPckVersion As Version) As JXPackagesDecompiled
    Dim mf As JXPackageManifest = CreateJXManifest(pckManifest)
    If mf Is Nothing Then
      Return New JXPackagesDecompiled(JXPackagesDecompiledStateEnum.UpdateNotAvailable)
    End If

    Dim minimumVersionToUpdate As Version
    If forceFromPckVersion IsNot Nothing Then
      minimumVersionToUpdate = forceFromPckVersion
    Else
      minimumVersionToUpdate = New Version(prodAppVersion.Major, prodAppVersion.Minor, prodAppVersion.Build, prodAppVersion.Revision + 1)
    End If

    ' Sorted by version ascending, so packages come out oldest first. Two files with the same
    ' version make Add throw.
    Dim allPackages As New SortedDictionary(Of Version, JXPackageManifest.JXPackageFileInfo)
    Dim verPck As Version
    For Each mPck As JXPackageManifest.JXPackageFileInfo In mf.Files
      verPck = New Version(mPck.FileVersion)
      If verPck >= minimumVersionToUpdate Then allPackages.Add(verPck, mPck)
    Next

    If allPackages.Count = 0 Then
      Return New JXPackagesDecompiled(JXPackagesDecompiledStateEnum.UpToDate)
    End If

    Dim allFiles As List(Of JXPackageItem)
    Try
      allFiles = GetFilesFromPackage(pckData)
    Catch ex As Exception
      Return New JXPackagesDecompiled(JXPackagesDecompiledStateEnum.PackageCorrupted)
    End Try

    Dim jpd As New JXPackagesDecompiled(JXPackagesDecompiledStateEnum.NeedUpdate) With {
      .Version = mf.Version, .Packages = New List(Of JXPackagesDecompiled.JXPackageDecompiled)(allPackages.Count)}

    Dim pckDecompiled As JXPackagesDecompiled.JXPackageDecompiled
    Dim content As Byte()

    For Each kvp As KeyValuePair(Of Version, JXPackageManifest.JXPackageFileInfo) In allPackages
      pckDecompiled = New JXPackagesDecompiled.JXPackageDecompiled
      ' A lone package without its own manifest, in a one-entry archive, uses the outer manifest
      ' and files directly.
      If kvp.Value.Manifest Is Nothing AndAlso allPackages.Count = 1 AndAlso allFiles.Count = 1 Then
        pckDecompiled.Manifest = mf
        pckDecompiled.Files = allFiles
      Else
        ' Each package names a manifest entry and a nested zip entry in the outer archive. If any
        ' piece is missing, empty or unparsable, the whole result is marked corrupted.
        content = FindContentInPackage(allFiles, kvp.Value.Manifest)
        If content Is Nothing OrElse content.Length = 0 Then
          Return New JXPackagesDecompiled(JXPackagesDecompiledStateEnum.PackageCorrupted)
        End If
        pckDecompiled.Manifest = CreateJXManifest(System.Text.Encoding.UTF8.GetString(content))
        If pckDecompiled.Manifest Is Nothing Then
          Return New JXPackagesDecompiled(JXPackagesDecompiledStateEnum.PackageCorrupted)
        End If

        content = FindContentInPackage(allFiles, kvp.Value.Name)
        If content Is Nothing OrElse content.Length = 0 Then
          Return New JXPackagesDecompiled(JXPackagesDecompiledStateEnum.PackageCorrupted)
        End If

        Try
          pckDecompiled.Files = GetFilesFromPackage(content)
        Catch ex As Exception
          Return New JXPackagesDecompiled(JXPackagesDecompiledStateEnum.PackageCorrupted)
        End Try

      End If
      jpd.Packages.Add(pckDecompiled)
    Next

    Return jpd
  End Function

  ''' <summary>
  ''' Returns the first item whose name matches ignoring case, or Nothing if none matches.
  ''' </summary>
  Private Shared Function FindContentInPackage(packages As List(Of JXPackageItem), name As String) As Byte()
    Dim ret As Byte() = Nothing
    For Each itm As JXPackageItem In packages
      If String.Equals(itm.Name, name, StringComparison.OrdinalIgnoreCase) Then
        ret = itm.Data
        Exit For
      End If
    Next
    Return ret
  End Function

End Class
End Namespace
