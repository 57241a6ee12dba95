' Applies an update package to the folder of an executable as soon as the form is shown. It checks
' that the package data and manifest files exist, decodes them, waits until no process runs from
' Params.ExePath, then writes the first package's files into that executable's folder, rejecting
' any name that would resolve outside it. If every file was written, it deletes the package files,
' starts the first written .exe with "/afterupdate=1" (up to ten attempts), and closes with
' DialogResult.Yes. On write errors or a failed launch the form stays open showing the outcome.
Imports App.Workers.JX.JXPackagesDecompiled
Imports App.Workers.Updates
Imports App.Helpers

Public Class UpdateForm

  Friend File, FromProc As String
  ''' <summary>
  ''' Read only by the Shown handler, so it must be assigned before the form is displayed.
  ''' </summary>
  Friend Property Params As ArgParams

  ''' <summary>
  ''' The handler is an Async Sub so the Task.Delay waits return control to the message loop and the
  ''' form stays responsive. Each label change is followed by Refresh so the text is painted before
  ''' the next blocking step.
  ''' </summary>
  Private Async Sub UpdateForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown

    Dim exePathAfterUpdate = ""

    Me.lblInfo.Text = "Hledá se soubor aktualizace"
    Me.Refresh()

    If (Not IO.File.Exists(Params.PckDataPath) OrElse Not IO.File.Exists(Params.PckManifestPath)) Then
      Me.lblInfo.Text = "Cesta k aktualizačnímu balíčku je neplatná" & vbCrLf & "Aktualizace se nezdařila"
      Exit Sub
    End If

    Dim manifest = My.Computer.FileSystem.ReadAllText(Params.PckManifestPath)
    Dim data = My.Computer.FileSystem.ReadAllBytes(Params.PckDataPath)
    Dim vNoUpdateServerRequired As New Version(1, 0, 0, 0)

    Me.lblInfo.Text = "Ověřují se balíčky s aktualizací"
    Me.Refresh()
    Dim packs = Workers.Updates.DecompilePackage(manifest, data, vNoUpdateServerRequired, Nothing)
    If (packs Is Nothing OrElse packs.Packages Is Nothing OrElse packs.Packages.Count < 1) Then
      Me.lblInfo.Text = "Aktualizační balíček je poškozený (E1)"
      Exit Sub
    End If

    ' Only the first decoded package is applied; any further packages are ignored.
    Dim pack = packs.Packages(0)
    If (pack.Files Is Nothing OrElse pack.Files.Count < 1) Then
      Me.lblInfo.Text = "Aktualizační balíček je poškozený (E2)"
      Exit Sub
    End If

    Me.lblInfo.Text = "Kontrolují se běžící procesy"
    Me.lblInfo.Refresh()

    Dim procs As List(Of Process)
    ' Polls once per second until ProcessesRunningGet returns an empty list, so files are not
    ' overwritten while the target executable is running.
    Do
      procs = ProcessHelper.ProcessesRunningGet(Params.ExePath)
      If (procs.Count = 0) Then Exit Do
      Me.lblInfo.Text = "Čeká se na zastavení " & procs.Count & " procesů"
      Me.lblInfo.Refresh()
      Await System.Threading.Tasks.Task.Delay(1000)
      ' Closing the form while waiting cancels the update.
      If (Not Me.Visible) Then Exit Sub
    Loop

    Me.lblInfo.Text = "Rozbalují se soubory"
    Me.lblInfo.Refresh()

    Dim fName As String
    Dim folderExe = IO.Path.GetDirectoryName(Params.ExePath)
    Dim cntErr As Integer

    For Each fileItem In pack.Files
      fName = IO.Path.Combine(folderExe, fileItem.Name)
      ' A name such as "..\x.dll" resolves outside folderExe and is counted as an error instead of
      ' being written.
      If (Not IsPathInsideFolder(folderExe, fName)) Then
        cntErr += 1
        Continue For
      End If

      ' A file that cannot be written, such as one locked by another process, is counted as an
      ' error.
      Try
        My.Computer.FileSystem.WriteAllBytes(fName, fileItem.Data, False)
      Catch exWrite As Exception
        cntErr += 1
        Continue For
      End Try
      ' The first written file ending in ".exe", compared case-insensitively, becomes the program
      ' launched after the update.
      If (String.IsNullOrEmpty(exePathAfterUpdate) AndAlso fName.EndsWith(".exe", StringComparison.OrdinalIgnoreCase)) Then
        exePathAfterUpdate = fName
      End If
    Next fileItem

    Dim runApp = False
    If (cntErr = 0) Then
      Me.lblInfo.Text = "Aktualizace byla úspěšně dokončena" & vbCrLf & vbCrLf & "Verze aplikace je nyní " & packs.Version
      runApp = True
    Else
      Me.lblInfo.Text = "Při aktualizaci nastalo " & cntErr & " chyb"
    End If
    Me.lblInfo.Refresh()
    ' On any error runApp is False, so the jump skips deletion and launch and leaves the form open
    ' with the error count; the package files stay in place.
    If (cntErr <> 0) Then
      GoTo doStartApp
    End If
    ' With no .exe in the package, the form still closes with DialogResult.Yes, but the package
    ' files are kept and nothing is launched.
    If (String.IsNullOrEmpty(exePathAfterUpdate) OrElse Not IO.File.Exists(exePathAfterUpdate)) Then
      GoTo doStartApp
    End If

    Dim orgLblInfo = Me.lblInfo.Text

    ' Failing to delete the package files does not stop the launch.
    Try
      IO.File.Delete(Params.PckDataPath)
      IO.File.Delete(Params.PckManifestPath)
    Catch exDel As Exception

    End Try


    Me.lblInfo.Text = orgLblInfo & vbCrLf & vbCrLf & "Probíhá spouštění aplikace po aktualizaci..."
    Me.lblInfo.Refresh()
    Dim cntTry As Integer
doTryRun:
    ' Each attempt, including the first, waits 400 ms; cntTry counts failed attempts, so at most
    ' ten launches are tried.
    Await System.Threading.Tasks.Task.Delay(400)
    Dim ex As AppException = Nothing
    ProcessHelper.ExecuteExeArg(exePathAfterUpdate, "/afterupdate=1", ex)
    If (ex IsNot Nothing) Then
      cntTry += 1
    Else
      Me.lblInfo.Text = orgLblInfo & vbCrLf & vbCrLf
      Me.lblInfo.Refresh()
    End If

    If (ex IsNot Nothing AndAlso cntTry < 10) Then
      GoTo doTryRun
    End If

    ' This is equivalent to cntTry = 10 AndAlso ex IsNot Nothing, meaning all ten attempts failed;
    ' the form then stays open showing the last exception message.
    If (Not (cntTry <> 10 OrElse ex Is Nothing)) Then
      Me.lblInfo.Text = "Nepodařilo se spustit aplikaci" & vbCrLf & ex.Message
      Me.lblInfo.Refresh()
      Exit Sub
    End If
doStartApp:
    If (runApp) Then
      Me.DialogResult = DialogResult.Yes
      Me.Close()
    End If

  End Sub

  ''' <summary>
  ''' Both paths are resolved with GetFullPath, so ".." segments are collapsed before comparing. The
  ''' trailing separator keeps "C:\App" from matching "C:\AppOther\x", and the length check rejects
  ''' the folder itself. For example, folder "C:\App" with path "C:\App\..\x.dll" resolves to
  ''' "C:\x.dll", which does not start with "C:\App\", so the result is False.
  ''' </summary>
  Private Shared Function IsPathInsideFolder(folder As String, path As String) As Boolean
    Dim root = IO.Path.GetFullPath(If(String.IsNullOrEmpty(folder), ".", folder))
    If (Not root.EndsWith(IO.Path.DirectorySeparatorChar.ToString())) Then
      root &= IO.Path.DirectorySeparatorChar
    End If
    Dim full = IO.Path.GetFullPath(path)
    Return full.StartsWith(root, StringComparison.OrdinalIgnoreCase) AndAlso full.Length > root.Length
  End Function

End Class
