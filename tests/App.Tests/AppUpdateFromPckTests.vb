Imports System.Text

Public Class AppUpdateFromPckTests

  Private Const ManifestOuter As String = "{""Version"":""1.0.0.5"",""Files"":[{""Name"":""inner.zip"",""Manifest"":""inner.manifest"",""FileVersion"":""1.0.0.5""}]}"
  Private Const ManifestInner As String = "{""Version"":""1.0.0.5"",""Files"":[]}"

  ''' <summary>Makes P, a package holding inner.zip with the given entries, and P.manifest in a new folder.</summary>
  Private Shared Function MakePackage(ParamArray innerEntries As Object()) As String
    Dim pck = Path.Combine(TestEnv.NewTempDir(), "P")
    ' TestEnv.Zip takes name, bytes pairs, so P is a zip whose inner.zip entry is itself a zip of
    ' innerEntries, two levels deep.
    File.WriteAllBytes(pck, TestEnv.Zip("inner.zip", TestEnv.Zip(innerEntries), "inner.manifest", Encoding.UTF8.GetBytes(ManifestInner)))
    File.WriteAllText(pck & ".manifest", ManifestOuter)
    Return pck
  End Function

  Private Shared Function Args(pck As String, exePath As String) As String()
    ' The product and app ids are new well-formed GUIDs on each call; their values play no part in
    ' what the tests check.
    Return {"/appupdatefrompck", "/fpathpck=" & pck, "/fpathexe=" & exePath, "/fprodid=" & Guid.NewGuid().ToString(), "/fprodappid=" & Guid.NewGuid().ToString()}
  End Function

  <Fact>
  Public Sub PackageFilesLandBesideTheExeWhichRestartsAfterUpdate()
    ' Pokladna.Manager.exe is the args echo helper, so a started copy of it in D writes
    ' D\args.txt.
    Dim pck = MakePackage("Pokladna.Manager.exe", TestEnv.ArgsEchoExe, "readme.txt", Encoding.UTF8.GetBytes("hello"))
    Dim dir = Path.Combine(Path.GetDirectoryName(pck), "D")
    Directory.CreateDirectory(dir)

    ' X.exe is never created; the package files are expected in its folder D. With no drive,
    ' RunApp only waits for the program to end within 60 s.
    Assert.True(TestEnv.RunApp(Nothing, Args(pck, Path.Combine(dir, "X.exe"))))

    Assert.Equal("hello", File.ReadAllText(Path.Combine(dir, "readme.txt")))
    ' A finished update leaves neither the package nor its manifest behind.
    Assert.False(File.Exists(pck))
    Assert.False(File.Exists(pck & ".manifest"))
    ' The echo exe is a separate process, so its file is waited for rather than read at once.
    Assert.Equal("/afterupdate=1", TestEnv.WaitForText(Path.Combine(dir, "args.txt")))
  End Sub

  <Theory>
  <InlineData("outside", "Při aktualizaci nastalo 1 chyb")>
  <InlineData("corrupt", "Aktualizační balíček je poškozený (E1)")>
  <InlineData("missing", "Cesta k aktualizačnímu balíčku je neplatná" & vbCrLf & "Aktualizace se nezdařila")>
  <InlineData("blocked", "Při aktualizaci nastalo 2 chyb")>
  Public Sub FaultyPackageIsReportedAndNothingIsStarted(kind As String, expected As String)
    ' "../evil.txt" climbs from D into the package's own folder, which the check at the end looks
    ' in; in the outside case it is the single error counted.
    Dim pck = MakePackage("Pokladna.Manager.exe", TestEnv.ArgsEchoExe, "../evil.txt", Encoding.UTF8.GetBytes("x"))
    Dim dir = Path.Combine(Path.GetDirectoryName(pck), "D")
    Directory.CreateDirectory(dir)
    If kind = "corrupt" Then File.WriteAllBytes(pck, Encoding.UTF8.GetBytes("not a zip"))
    If kind = "missing" Then File.Delete(pck)
    ' A folder named like the exe keeps the exe from being written, so this error and the evil.txt
    ' entry's error make 2.
    If kind = "blocked" Then Directory.CreateDirectory(Path.Combine(dir, "Pokladna.Manager.exe"))
    Dim info As String = Nothing

    Assert.True(TestEnv.RunApp(
      Function(f)
        ' The last label text seen is kept so a failed assert shows it.
        info = DirectCast(f, App.UpdateForm).lblInfo.Text
        Return info = expected
      End Function, Args(pck, Path.Combine(dir, "X.exe"))), info)

    Assert.False(File.Exists(Path.Combine(Path.GetDirectoryName(pck), "evil.txt")))
    ' Only the missing case has deleted the package; a faulty package that exists is left in
    ' place.
    Assert.Equal(kind <> "missing", File.Exists(pck))
    Assert.False(File.Exists(Path.Combine(dir, "args.txt")))
  End Sub

  <Fact>
  Public Sub MalformedProductIdIsReportedInABox()
    ' Only a malformed /fprodid is given, and the test passes once a form outside the program's
    ' assembly, such as a message box, comes up.
    Assert.True(TestEnv.RunApp(Function(f) TestEnv.IsBox(f), "/appupdatefrompck", "/fprodid=x"))
  End Sub

  <Fact>
  Public Sub StartingAMissingExeReportsTheErrorInsteadOfThrowing()
    Dim aEx As App.AppException = Nothing
    ' aEx starts as Nothing and must come back set, so the error is handed back through this
    ' argument; a throw would fail the test.
    App.Helpers.IOHelper.ExecuteExeArgWithResult(Path.Combine(TestEnv.NewTempDir(), "none.exe"), "", aEx)
    Assert.NotNull(aEx)
  End Sub

End Class
