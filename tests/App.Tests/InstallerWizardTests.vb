Imports UpdateService
Imports App.Workers

''' <summary>The installer wizard (FrmMainForm) against the update service stand-in.</summary>
Public Class InstallerWizardTests
  Implements IDisposable

  Private Const InstallerAppId As String = "00000000-0000-0000-0000-000000000001"
  Private ReadOnly _data As String = TestEnv.NewTempDir()
  ''' <summary>
  ''' xUnit makes a new instance per test, so each test gets a new data folder and a listener on the
  ''' fixed StandInPort, started in New and stopped in Dispose.
  ''' </summary>
  Private ReadOnly _service As New UpdateServiceStandIn(_data, TestEnv.StandInPort)

  Public Sub New()
    _service.Start()
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    _service.Stop()
  End Sub

  Private Sub AddPackage(prodAppId As String, version As String, ParamArray entries As Object())
    Dim dir = Path.Combine(_data, prodAppId, version)
    Directory.CreateDirectory(dir)
    File.WriteAllBytes(Path.Combine(dir, "package.zip"), TestEnv.Zip(entries))
  End Sub

  Private Shared Function Wizard(f As Form) As App.FrmMainForm
    ' TryCast gives Nothing when the top form is not the wizard.
    Return TryCast(f, App.FrmMainForm)
  End Function

  <Fact>
  Public Sub Step1WithTheInstallerUpToDateGoesOnToStep2()
    AddPackage(InstallerAppId, "1.0.0.0", "Installer.exe", TestEnv.ArgsEchoExe)
    Dim caption As String = Nothing

    Assert.True(TestEnv.RunApp(
      Function(f)
        ' The caption is recorded on each poll, so the assert checks it as it stood when step 2
        ' appeared.
        caption = Wizard(f).Ph1CaptionLbl.Text
        Return Wizard(f).Ph2Panel.Visible
      End Function))
    Assert.Equal("Instalační služba je aktuální", caption)
  End Sub

  <Fact>
  Public Sub Step1WithTheServiceUnreachableShowsItsError()
    _service.Stop()

    Assert.True(TestEnv.RunApp(Function(f) Wizard(f).Ph1CaptionLbl.Text = "Nepodařilo se stáhnout informace o instalační službě"))
  End Sub

  <Fact>
  Public Sub Step1WithANewerInstallerUnpacksItAndStartsItWithJx()
    AddPackage(InstallerAppId, "9.0.0.0", "Installer.exe", TestEnv.ArgsEchoExe)
    ' Folders already there are noted so the one the newer installer is unpacked into is the
    ' single new one.
    Dim before = Directory.GetDirectories(App.Paths.DirProgDataRootAppInstall)

    ' With no drive the program must end by itself within 60 s after starting the new installer.
    Assert.True(TestEnv.RunApp(Nothing))

    Dim folder = Directory.GetDirectories(App.Paths.DirProgDataRootAppInstall).Except(before).Single()
    Dim args = TestEnv.WaitForText(Path.Combine(folder, "args.txt"))
    Assert.StartsWith("/jx=", args)
    ' Dropping the four characters of "/jx=" leaves base64 that must decode to params holding
    ' UpdInstCurr.
    Assert.True(CommonWorker.JXInterOpParamsFromBase64(args.Substring(4)).Exists(JX.JXInterOpKeyEnum.UpdInstCurr))
  End Sub

  <Fact>
  Public Sub JxHoldingUpdInstCurrStartsAtStep2()
    Dim params As New JX.JXInterOpParams
    params.ItemAdd(JX.JXInterOpKeyEnum.UpdInstCurr)

    ' A /jx carrying UpdInstCurr makes the wizard open at step 2.
    Assert.True(TestEnv.RunApp(Function(f) Wizard(f).Ph2Panel.Visible, "/jx=" & CommonWorker.JXInterOpParamsToBase64(params)))
  End Sub

  Private Sub AddBothApps()
    ' Ids ending in 6 and 7 are the Manager and Číšník folders, as the Theory data below pairs
    ' them; each dll gets its own byte.
    AddPackage("00000000-0000-0000-0000-000000000006", "1.2.0.0", "Pokladna.Manager.exe", TestEnv.ArgsEchoExe, "Manager.dll", New Byte() {1})
    AddPackage("00000000-0000-0000-0000-000000000007", "1.2.0.0", "Pokladna.Cisnik.exe", TestEnv.ArgsEchoExe, "Cisnik.dll", New Byte() {2})
  End Sub

  ''' <summary>Takes the wizard from step 2 through step 3 with both apps and links into folder, until done holds.</summary>
  Private Shared Function Install(folder As String, done As Func(Of App.FrmMainForm, Boolean)) As Boolean
    ' One drive handles every poll: at step 2 it fills the folder and presses Next; at step 3,
    ' once Next reads Instalovat, it ticks both apps and the desktop link and presses Next; done
    ' decides when the run stops.
    Return TestEnv.RunApp(
      Function(f)
        Dim w = Wizard(f)
        If w.Ph2Panel.Visible Then
          w.Ph2FolderEdit.Text = folder
          w.btnNext.PerformClick()
        ElseIf w.Ph3Panel.Visible AndAlso w.btnNext.Text = "Instalovat" Then
          w.Ph3AppManagerCheck.Checked = True
          w.Ph3AppCisnikCheck.Checked = True
          w.Ph3DesktopLinkCheck.Checked = True
          w.btnNext.PerformClick()
        End If
        Return done(w)
      End Function, "/noupdate")
  End Function

  <Fact>
  Public Sub Step3InstallsBothAppsIntoTheChosenFolderWithDesktopLinks()
    AddBothApps()
    Dim folder = Path.Combine(TestEnv.NewTempDir(), "Pokladna")

    Assert.True(Install(folder, Function(w) w.Ph4Panel.Visible))

    Dim desktop = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
    ' App.exe is expected in the install folder besides both apps' files.
    For Each name In {"Pokladna.Manager.exe", "Manager.dll", "Pokladna.Cisnik.exe", "Cisnik.dll", "App.exe"}
      Assert.True(File.Exists(Path.Combine(folder, name)), name)
    Next
    ' The link files are the stub's plain text, so their content holds each target path.
    Assert.Contains(Path.Combine(folder, "Pokladna.Manager.exe"), File.ReadAllText(Path.Combine(desktop, "Pokladna Manager.lnk")))
    Assert.Contains(Path.Combine(folder, "Pokladna.Cisnik.exe"), File.ReadAllText(Path.Combine(desktop, "Pokladna Číšník.lnk")))
  End Sub

  <Theory>
  <InlineData("corrupt", "00000000-0000-0000-0000-000000000006", "Nepodařilo se rozbalit balíček aplikace Manager")>
  <InlineData("corrupt", "00000000-0000-0000-0000-000000000007", "Nepodařilo se rozbalit balíček aplikace Číšník")>
  <InlineData("blocked", "Manager.dll", "Nepodařilo se uložit soubory aplikace Manager")>
  <InlineData("blocked", "Cisnik.dll", "Nepodařilo se uložit soubory aplikace Číšník")>
  Public Sub Step3WithAFaultyPackageOrFileShowsItsErrorAndStops(kind As String, faulty As String, expected As String)
    AddBothApps()
    Dim folder = Path.Combine(TestEnv.NewTempDir(), "Pokladna")
    If kind = "corrupt" Then File.WriteAllText(Path.Combine(_data, faulty, "1.2.0.0", "package.zip"), "not a zip")
    If kind = "blocked" Then Directory.CreateDirectory(Path.Combine(folder, faulty))
    Dim caption As String = Nothing

    Assert.True(Install(folder,
      Function(w)
        ' The caption is kept so a failed assert shows the last text seen.
        caption = w.Ph3StateLabel.Text
        Return caption = expected
      End Function), caption)
  End Sub

End Class
