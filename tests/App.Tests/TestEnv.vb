Imports System.IO.Compression

''' <summary>Runs the program in the test domain and makes the packages and folders the tests use.</summary>
Friend Module TestEnv

  Friend Const StandInPort As Integer = 6101

  ''' <summary>
  ''' Points the update service setting at the stand-in and the desktop at a new folder, then runs the
  ''' program once with a switch that shows only its error box, so that it is this domain's entry assembly.
  ''' </summary>
  Sub New()
    App.My.MySettings.Default("UpdateService") = "http://127.0.0.1:" & StandInPort & "/update/api/v1/"
    Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", NewTempDir())
    RunApp(AddressOf IsBox, "/appupdatefrompck")
  End Sub

  Friend ReadOnly Property OutputDir As String = Path.GetDirectoryName(GetType(TestEnv).Assembly.Location)

  ''' <summary>The test helper exe that writes the arguments it was started with to args.txt beside it.</summary>
  Friend ReadOnly Property ArgsEchoExe As Byte() = File.ReadAllBytes(Path.Combine(OutputDir, "ArgsEcho.exe"))

  ''' <summary>
  ''' Runs the program's own Main with args in this domain, as its process would. Every 100 ms drive is
  ''' handed the form on top until it returns True; then the open forms are closed. Returns False when
  ''' that, or with no drive the program's own end, did not come within 60 s.
  ''' </summary>
  Friend Function RunApp(drive As Func(Of Form, Boolean), ParamArray args As String()) As Boolean
    Dim done As Boolean
    Dim timedOut As Boolean
    Dim started = Date.Now
    Dim tmr As New Timer With {.Interval = 100}
    AddHandler tmr.Tick,
      Sub()
        Dim forms = Application.OpenForms.Cast(Of Form).ToList()
        If forms.Count = 0 Then Return
        tmr.Stop()
        If drive IsNot Nothing AndAlso Not done Then done = drive(forms.Last())
        timedOut = Not done AndAlso (Date.Now - started).TotalSeconds > 60
        If done OrElse timedOut Then
          forms.Reverse()
          forms.ForEach(Sub(f) f.Close())
        End If
        tmr.Start()
      End Sub
    tmr.Start()
    Try
      AppDomain.CurrentDomain.ExecuteAssemblyByName(GetType(App.Entry).Assembly.FullName, args)
    Finally
      tmr.Dispose()
      Application.OpenForms.Cast(Of Form).ToList().ForEach(Sub(f) f.Dispose())
    End Try
    Return Not timedOut AndAlso (done OrElse drive Is Nothing)
  End Function

  ''' <summary>True for a box that is none of the program's forms, such as a message box.</summary>
  Friend Function IsBox(f As Form) As Boolean
    Return f.GetType().Assembly IsNot GetType(App.Entry).Assembly
  End Function

  Friend Function NewTempDir() As String
    Dim dir = Path.Combine(Path.GetTempPath(), "App.Tests", Guid.NewGuid().ToString("N"))
    Directory.CreateDirectory(dir)
    Return dir
  End Function

  Friend Function Zip(ParamArray entries As Object()) As Byte()
    Using ms As New MemoryStream
      Using za As New ZipArchive(ms, ZipArchiveMode.Create, True)
        For ix = 0 To entries.Length - 1 Step 2
          Using s = za.CreateEntry(CStr(entries(ix))).Open()
            Dim data = CType(entries(ix + 1), Byte())
            s.Write(data, 0, data.Length)
          End Using
        Next
      End Using
      Return ms.ToArray()
    End Using
  End Function

  ''' <summary>Waits up to 20 s for a file that a started process writes; Nothing when it never came.</summary>
  Friend Function WaitForText(path As String) As String
    For ix = 1 To 200
      If File.Exists(path) Then
        Threading.Thread.Sleep(100)
        Return File.ReadAllText(path)
      End If
      Threading.Thread.Sleep(100)
    Next
    Return Nothing
  End Function

End Module
