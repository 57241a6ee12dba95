Imports App.Network
Imports UpdateService

Public Class UpdateDownloadTests

  <Fact>
  Public Sub RunDownloadsFromTheServerAndAppliesThePackageBesideTheProgram()
    Dim data = TestEnv.NewTempDir()
    Directory.CreateDirectory(Path.Combine(data, "updates", "1.0.0.3"))
    File.WriteAllBytes(Path.Combine(data, "updates", "1.0.0.3", "upd103.zip"), TestEnv.Zip("UpdTest.exe", TestEnv.ArgsEchoExe))
    Dim service As New UpdateServiceStandIn(data, TestEnv.StandInPort)
    service.Start()
    File.WriteAllText(Path.Combine(TestEnv.OutputDir, "Pokladna.cfg"),
      "{""Items"":[{""Enabled"":true,""Id"":""6f1c2a1e-0b7d-4c55-9a3e-2d5f8e1b4c01"",""InternURL"":{""Port"":" & TestEnv.StandInPort & "},""Name"":""Test""}]}")
    Dim info As String = Nothing
    Try
      Assert.True(TestEnv.RunApp(
        Function(f)
          ' Message boxes are closed so the download form can come on top.
          If TestEnv.IsBox(f) Then f.Close()
          Dim ud = TryCast(f, App.UpdateDownload)
          If ud Is Nothing Then Return False
          ' info is Nothing only on the first poll that finds the download form, so Run is pressed
          ' once.
          If info Is Nothing Then ud.btnRun.PerformClick()
          info = ud.lblInfo.Text
          ' The button reads Zavřít once the run has finished.
          Return ud.btnRun.Text = "Zavřít"
        End Function, "/updatedownload"), info)

      Assert.Equal("Aktualizace se zdařila", info)
      ' The unpacked echo exe beside the program records that it was started with /afterupdate=1.
      Assert.Equal("/afterupdate=1", TestEnv.WaitForText(Path.Combine(TestEnv.OutputDir, "args.txt")))
      Dim desktop = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
      Assert.Contains(Path.Combine(TestEnv.OutputDir, "Pokladna.Cisnik.exe"), File.ReadAllText(Path.Combine(desktop, "Pokladna Číšník.lnk")))
      Assert.Contains(Path.Combine(TestEnv.OutputDir, "Pokladna.Manager.exe"), File.ReadAllText(Path.Combine(desktop, "Pokladna Manager.lnk")))
    Finally
      service.Stop()
      ' These files are written into the shared output folder, so they are removed even when an
      ' assert fails.
      For Each name In {"Pokladna.cfg", "UpdTest.exe", "args.txt"}
        File.Delete(Path.Combine(TestEnv.OutputDir, name))
      Next
    End Try
  End Sub

  <Fact>
  Public Sub GetUrlFillsLoopbackAndTheDefaultPortAndSecuredAddsS()
    Assert.Equal("http://127.0.0.1:6100/pokladna/", New App.ClientConfigs.ClientConfigItemURL With {.Port = 0}.GetUrl(NetworkProtocolTypeEnum.HTTP))
    Assert.Equal("wss://pos:7000/pokladna/", New App.ClientConfigs.ClientConfigItemURL With {.Addr = "pos", .Port = 7000, .Secured = True}.GetUrl(NetworkProtocolTypeEnum.WS))
  End Sub

  <Fact>
  Public Sub SelectedConfigKeepsOnlyAnEnabledKnownId()
    Dim enabled As New App.ClientConfigs.ClientConfigItem With {.Id = Guid.NewGuid(), .Enabled = True}
    Dim disabled As New App.ClientConfigs.ClientConfigItem With {.Id = Guid.NewGuid()}
    Dim cfg As New App.ClientConfigs With {.Items = New List(Of App.ClientConfigs.ClientConfigItem) From {enabled, disabled}}

    ' An unknown id and a disabled one both leave SelectedConfig at Guid.Empty.
    cfg.SelectedConfig = Guid.NewGuid()
    Assert.Equal(Guid.Empty, cfg.SelectedConfig)
    cfg.SelectedConfig = disabled.Id
    Assert.Equal(Guid.Empty, cfg.SelectedConfig)
    cfg.SelectedConfig = enabled.Id
    Assert.Same(enabled, cfg.GetSelectedConfigItem())
  End Sub

  <Fact>
  Public Sub IsTheSameAndCopyTakeTheResponsesDataMemberFields()
    Dim a As New Contracts.JXGUpdates.JXUpdatesFindResponse With {.file = "a.zip", .version = "1.0.0.3"}
    Dim b = DirectCast(a.CopyDataMembersToNewJX(), Contracts.JXGUpdates.JXUpdatesFindResponse)

    ' The copy matches until one data member, file, is changed.
    Assert.True(a.IsTheSame(b, Nothing))
    b.file = "b.zip"
    Assert.False(a.IsTheSame(b, Nothing))
  End Sub

End Class
