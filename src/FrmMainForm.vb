Imports System.Net

''' <summary>
''' A four-step install wizard, driven by a state machine, whose steps are panels inside pnlDesk,
''' each tagged with its phase number. ActGoToPhase stores the phase and swaps the visible panel;
''' each panel's VisibleChanged handler then does that phase's work on the UI thread. Phase 1 may
''' download a newer copy of this installer, start it with the shared InterOpParams and close. Phase
''' 2 picks the folder, phase 3 downloads and unpacks the chosen apps, and phase 4 only offers
''' closing. JXInstallConfig is the state shared by the phases and is saved back to its JSON file as
''' choices are confirmed.
''' </summary>
Public Class FrmMainForm


#Region "Var-Set"

    ''' <summary>
    ''' Set from the assembly version in FormLoad; its Major and Minor values go into every service
    ''' query, and the whole value is compared with the manifest version in Ph1Start.
    ''' </summary>
    Private Property VersionInstaller As Version

    ''' <summary>
    ''' BaseAddress lets the relative manifest URL in Ph1Start resolve against the update service;
    ''' every other request builds the full address itself.
    ''' </summary>
    Private Property WC As WebClient

    ''' <summary>
    ''' Starts at enum value 0, so the first ActGoToPhase hides whichever panel (if any) is tagged
    ''' "0".
    ''' </summary>
    Private Property PhaseCurrent As PhaseEnum = CType(0, PhaseEnum)

    ''' <summary>
    ''' Can be filled by SetStartupArgs from the "jx" argument before Load runs; FormLoad creates an
    ''' empty set only when it is still Nothing, so the values passed in are kept.
    ''' </summary>
    Private Property InterOpParams As Workers.JX.JXInterOpParams

    ''' <summary>
    ''' FormShown reads these pairs as they stand to find "noupdate", and SetStartupArgs reads them
    ''' to find "jx".
    ''' </summary>
    Friend Property StartupArgs As List(Of KeyValuePair(Of String, String))

    Friend Property DirToInstall As String

    ''' <summary>
    ''' Read in FormLoad and written back on Ph2 Next and at the start of Ph3Install, so the folder
    ''' and app choices are offered again on the next run.
    ''' </summary>
    Friend Property JXInstallConfig As Workers.JX.JXInstallConfig

#End Region

#Region "Form-Load"

    Private Sub FormLoad(sender As Object, e As EventArgs) Handles Me.Load
        ' The data folders are created before the config file beneath them is read or written.
        Helpers.IOHelper.CreateDirIfNotExists(Paths.DirProgDataRootApp)
        Helpers.IOHelper.CreateDirIfNotExists(Paths.DirUpdates)
        Helpers.IOHelper.CreateDirIfNotExists(Paths.DirProgDataRootAppInstall)

        Workers.CommonWorker.WSIdFindAndCopy()
        Workers.CommonWorker.ConfigFindAndCopy()

        JXInstallConfig = DirectCast(Helpers.JSONHelper.NetDeserializeFromFile(Paths.FileProgDataInstallConfig, GetType(Workers.JX.JXInstallConfig), 0), Workers.JX.JXInstallConfig)
        ' A Nothing result means there is no usable saved config; the default is written at once
        ' so that later saves and runs find a file.
        If JXInstallConfig Is Nothing Then
            JXInstallConfig = Workers.JX.JXInstallConfig.CreateDefault()

            Helpers.JSONHelper.NetSerializeToFile(JXInstallConfig, Paths.FileProgDataInstallConfig)
        End If

        VersionInstaller = My.Application.Info.Version
        Ph2FolderEdit.Text = JXInstallConfig.InstallPath

        WC = New WebClient With {
            .BaseAddress = Props.UpdateService
        }
        ' Every request made by this client carries this fixed GUID text as its User-Agent.
        WC.Headers.Set("User-Agent", New Guid("00000000-0000-0000-0000-000000000001").ToString())

        ActMainFormTextVersionSet()

        ' This is skipped when SetStartupArgs already decoded parameters from a previous instance.
        If InterOpParams Is Nothing Then
            InterOpParams = New Workers.JX.JXInterOpParams()
        End If
    End Sub

    ''' <summary>
    ''' Stores the parsed command line and, when "jx" is present, replaces InterOpParams with the
    ''' set decoded from its base64 value.
    ''' </summary>
    Friend Sub SetStartupArgs(args As List(Of KeyValuePair(Of String, String)))
        StartupArgs = args
        Dim jx As String = Nothing
        If Helpers.CommandLineArgsHelper.GetArgListValue(StartupArgs, "jx", jx, True) Then
            InterOpParams = Workers.CommonWorker.JXInterOpParamsFromBase64(jx)
        End If
    End Sub

    ''' <summary>
    ''' The starting phase is chosen only after the window is shown, so the blocking update check
    ''' runs with the form visible.
    ''' </summary>
    Private Sub FormShown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim phaseStart As PhaseEnum = PhaseEnum.Ph1CheckInstallerUpdate
        Dim argValue As String = Nothing
        ' UpdInstCurr is added by Ph1Start before it launches a downloaded copy. That copy
        ' therefore starts at phase 2 instead of checking for updates again; for example, a launch
        ' with "/jx=..." carrying that key goes straight to folder selection.
        If Helpers.CommandLineArgsHelper.GetArgListValue(StartupArgs, "noupdate", argValue, True) OrElse
                InterOpParams.Exists(Workers.JX.JXInterOpKeyEnum.UpdInstCurr) Then
            phaseStart = PhaseEnum.Ph2GetFolder
        End If

        ActGoToPhase(phaseStart)
    End Sub

#End Region

#Region "Act-General"

    Private Sub ActMainFormTextVersionSet()
        MainVersionLabel.Text = "Verze: " & VersionInstaller.ToString()
        MainVersionLabel.Refresh()
    End Sub

    ''' <summary>
    ''' The Select Case does nothing for any phase; the real effect is storing the phase and
    ''' swapping panels, which fires the new panel's VisibleChanged work.
    ''' </summary>
    Private Sub ActGoToPhase(phaseNew As PhaseEnum)
        Dim phaseOld As PhaseEnum = PhaseCurrent

        Select Case phaseNew
            Case PhaseEnum.Ph1CheckInstallerUpdate


            Case Else

        End Select

        ' PhaseCurrent is assigned before the swap because the new panel's handler may call
        ' ActGoToPhase again, as Ph1Start does. The nested call then reads the correct old phase.
        PhaseCurrent = phaseNew
        ActChangeActivePh(CInt(phaseOld), CInt(PhaseCurrent))
    End Sub

    ''' <summary>
    ''' Ph1FinishPhase and Ph3FinishPhase use this with (False, False) while work runs and with
    ''' (True, True) after a failure.
    ''' </summary>
    Private Sub ActSetButtons(btnOKState As Boolean, btnCancelState As Boolean)
        btnNext.Enabled = btnOKState
        btnQuit.Enabled = btnCancelState
    End Sub

#End Region

#Region "Act-Phase"

    ''' <summary>
    ''' Finds the panels whose Tag text equals the phase's integer value. Phases without a panel are
    ''' skipped. The new panel is shown before the old one is hidden, so its VisibleChanged work
    ''' runs while the old panel is still visible.
    ''' </summary>
    Private Sub ActChangeActivePh(fromPh As Integer, toPh As Integer)
        Dim pnlOldActive As Panel = Nothing
        Dim pnlNewActive As Panel = Nothing

        For Each item As Object In pnlDesk.Controls
            Dim ctl As Control = DirectCast(item, Control)

            If TypeOf ctl Is Panel Then
                ' Both tests run for every panel, so when fromPh equals toPh the same panel is
                ' shown and then hidden again.
                If ctl.Tag = fromPh.ToString Then
                    pnlOldActive = DirectCast(ctl, Panel)
                End If

                If ctl.Tag = toPh.ToString Then
                    pnlNewActive = DirectCast(ctl, Panel)
                End If
            End If
        Next

        If pnlNewActive IsNot Nothing Then
            pnlNewActive.Visible = True
        End If

        If pnlOldActive IsNot Nothing Then
            pnlOldActive.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' What Next does depends on the current phase; in phase 1, or any other phase not listed, it
    ''' does nothing.
    ''' </summary>
    Private Sub ActBtnNextClick(sender As Object, e As EventArgs) Handles btnNext.Click
        Select Case PhaseCurrent
            Case PhaseEnum.Ph2GetFolder
                ' Next is disabled first, so the save and the folder creation cannot be started
                ' twice.
                ActSetButtons(False, True)

                JXInstallConfig.InstallPath = Ph2FolderEdit.Text
                Helpers.JSONHelper.NetSerializeToFile(JXInstallConfig, Paths.FileProgDataInstallConfig)

                Helpers.IOHelper.CreateDirIfNotExists(JXInstallConfig.InstallPath)

                ' The typed path is saved and created before phase 3, because Ph3Install writes
                ' into it.
                ActGoToPhase(PhaseEnum.Ph3SelectAppToInstall)

            Case PhaseEnum.Ph3SelectAppToInstall
                Ph3Install()

            Case PhaseEnum.Ph4Finished
                Close()

            Case Else

        End Select
    End Sub

    Private Sub ActBtnCloseClick(sender As Object, e As EventArgs) Handles btnQuit.Click
        Close()
    End Sub

#End Region

#Region "Phase-1"

    ''' <summary>
    ''' Refresh paints the form first, because Ph1Start blocks the UI thread with synchronous
    ''' downloads.
    ''' </summary>
    Private Sub Ph1PanelVisibleChanged(sender As Object, e As EventArgs) Handles Ph1Panel.VisibleChanged
        If Ph1Panel.Visible Then
            Me.Refresh()
            Ph1Start()
        End If
    End Sub

    ''' <summary>
    ''' Fetches this installer's manifest. When its version is not newer, it marks UpdInstCurr and
    ''' moves to phase 2. Otherwise it downloads the package, unpacks it in memory, writes it to a
    ''' new folder and starts the first .exe found with the encoded InterOpParams, then closes this
    ''' form. Every failure stops in phase 1 with both buttons enabled.
    ''' </summary>
    Private Sub Ph1Start()
        Dim url As String = Nothing
        Dim err As AppException = Nothing
        Dim manifestInstBytes As Byte()
        Dim manifestInst As Workers.JX.JXPackageManifest
        Dim packageInstBytes As Byte()
        Dim zipFiles As List(Of Helpers.CompressHelper.ZipFile)
        Dim installerFolder As String
        Dim installerExeFile As Helpers.CompressHelper.ZipFile = Nothing

        Ph1FinishPhase("Hledá se aktualizace instalační služby...", False, False)
        ' The marquee is set after Ph1FinishPhase because that call switches the bar to a full
        ' continuous one.
        Ph1Progress.Style = ProgressBarStyle.Marquee

        'Stáhnu manifest instalační služby
        Try
            ' This is a relative URL, resolved against WC.BaseAddress.
            url = "manifestget?idprod=" & Props.ProdId.ToString() & "&idprodapp=00000000-0000-0000-0000-000000000001&vmaj=" & VersionInstaller.Major.ToString() & "&vmin=" & VersionInstaller.Minor.ToString()
            manifestInstBytes = WC.DownloadData(url)

            manifestInst = DirectCast(Helpers.JSONHelper.NetDeserialize(manifestInstBytes, GetType(Workers.JX.JXPackageManifest), 0, -1), Workers.JX.JXPackageManifest)

        Catch ex As Exception
            Ph1FinishPhase("Nepodařilo se stáhnout informace o instalační službě", True, True)
            Exit Sub
        End Try

        'Už je nainstalovaná aktuální verze
        If New Version(manifestInst.Version) <= VersionInstaller Then
            'Instalační služba naistalovaná aktuální
            InterOpParams.ItemAdd(Workers.JX.JXInterOpKeyEnum.UpdInstCurr)
            Ph1FinishPhase("Instalační služba je aktuální", False, False)
            ActGoToPhase(PhaseEnum.Ph2GetFolder)

        Else
            Ph1SetCaption("Aktualizace " & manifestInst.Version & " se stahuje...")

            'Stáhnu balíček nové verze instalační služby
            Try
                ' An absolute URL, so BaseAddress plays no part in this request.
                url = Props.UpdateService & "packageget?idprod=" & Props.ProdId.ToString() & "&idprodapp=00000000-0000-0000-0000-000000000001&vmaj=" & VersionInstaller.Major.ToString() & "&vmin=" & VersionInstaller.Minor.ToString()

                packageInstBytes = WC.DownloadData(url)

                Ph1SetCaption("Aktualizace " & manifestInst.Version & " se kontroluje...")

                'Rozbalím do paměti
                zipFiles = Helpers.CompressHelper.UnzipFilesGet(New IO.MemoryStream(packageInstBytes), err)
                If err IsNot Nothing Then
                    Ph1FinishPhase("Nepodařilo se rozbalit balíček s aktualizací", True, True)
                    Exit Sub
                End If

                'Zjistím cílovou složku pro instalaci
                installerFolder = IO.Path.Combine(Paths.DirProgDataRootAppInstall, Guid.NewGuid().ToString("B"))

                'Vytvořím cílovou složku pro instalaci
                Helpers.IOHelper.CreateDirIfNotExists(installerFolder)

                'Skopíruju do cílové složky všechny soubory z aktualizace
                Ph1FinishPhase("Kopírují se soubory aktualizace...", False, False)
                For Each zf In zipFiles
                    ' Nothing means the entry name resolves outside installerFolder, for example
                    ' "..\x.exe"; the whole update is then abandoned.
                    Dim targetPath As String = ZipEntryTargetPath(installerFolder, zf.Name)
                    If targetPath Is Nothing Then
                        Ph1FinishPhase("Nepodařilo se zpracovat aktualizaci instalační služby", True, True)
                        Exit Sub
                    End If

                    ' Only the first .exe in archive order is launched later; any other .exe
                    ' entries are written but not started.
                    If installerExeFile Is Nothing AndAlso
                            zf.Name.EndsWith(".exe", StringComparison.OrdinalIgnoreCase) Then
                        installerExeFile = zf
                    End If

                    ' Overwrite is off only in the sense of appending: False replaces any existing
                    ' file's contents.
                    My.Computer.FileSystem.WriteAllBytes(targetPath, zf.Data, False)
                Next

                If installerExeFile Is Nothing Then
                    Ph1FinishPhase("Nepodařilo se najít spustitelný soubor instalační služby", True, True)
                    Exit Sub
                End If
            Catch ex1 As Exception
                Ph1FinishPhase("Nepodařilo se zpracovat aktualizaci instalační služby", True, True)
                Exit Sub
            End Try


            'Spustím instalační službu a tato aplikace se ukončí
            InterOpParams.ItemAdd(Workers.JX.JXInterOpKeyEnum.UpdInstCurr)
            ' The key is added before encoding, so the launched copy sees it in FormShown and
            ' skips phase 1.
            Dim jxInterOpArg As String = "/jx=" & Workers.CommonWorker.JXInterOpParamsToBase64(InterOpParams)

            Ph1FinishPhase("Spouští se instalační služba...", False, False)

            ' The new copy runs from installerFolder; this form closes only when the start
            ' succeeded, so exactly one instance carries on.
            Helpers.ProcessHelper.ExecuteExeArg(IO.Path.Combine(installerFolder, installerExeFile.Name), jxInterOpArg, err)
            If err IsNot Nothing Then
                Ph1FinishPhase("Nepodařilo se spustit aktualizovanou instalační službu", True, True)

            Else
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Used both for progress steps and for failures; in every case it leaves the bar full and
    ''' continuous.
    ''' </summary>
    Private Sub Ph1FinishPhase(caption As String, btnOKState As Boolean, btnCancelState As Boolean)
        Ph1Progress.Style = ProgressBarStyle.Continuous
        Ph1Progress.Value = Ph1Progress.Maximum

        ActSetButtons(btnOKState, btnCancelState)
        Ph1SetCaption(caption)
    End Sub

    ''' <summary>
    ''' Refresh repaints the label at once, because the UI thread stays busy until the phase ends.
    ''' </summary>
    Private Sub Ph1SetCaption(caption As String)
        Ph1CaptionLbl.Text = caption
        Ph1CaptionLbl.Refresh()
    End Sub


#End Region

#Region "Phase-2"

    ''' <summary>
    ''' The saved path is reloaded each time the panel is shown, replacing any unsaved text in the
    ''' box.
    ''' </summary>
    Private Sub Ph2PanelVisibleChanged(sender As Object, e As EventArgs) Handles Ph2Panel.VisibleChanged
        If Ph2Panel.Visible Then
            Ph2FolderEdit.Text = JXInstallConfig.InstallPath

            ActSetButtons(True, True)
            Me.ActiveControl = btnNext
        End If
    End Sub

    Private Sub Ph2FindButton_Click(sender As Object, e As EventArgs) Handles Ph2FindButton.Click
        Dim folderDialog As New FolderBrowserDialog()

        ' The dialog opens at Props.InstallDir, not at the path currently typed.
        folderDialog.SelectedPath = Props.InstallDir
        folderDialog.ShowNewFolderButton = True
        If folderDialog.ShowDialog() = DialogResult.OK Then
            ' GetFullPath normalises the chosen folder before it is shown and later saved.
            Ph2FolderEdit.Text = IO.Path.GetFullPath(folderDialog.SelectedPath)
        End If

        folderDialog.Dispose()
    End Sub

#End Region

#Region "Phase-3"

    ''' <summary>
    ''' The boxes are restored from the saved config. ActSetButtons runs after them, so Next is
    ''' enabled on entry whatever they hold; the at-least-one rule applies only on a later change.
    ''' </summary>
    Private Sub Ph3PanelVisibleChanged(sender As Object, e As EventArgs) Handles Ph3Panel.VisibleChanged
        If Ph3Panel.Visible Then
            Ph3AppCisnikCheck.Checked = JXInstallConfig.IsCisnik
            Ph3AppManagerCheck.Checked = JXInstallConfig.IsManager
            Ph3DesktopLinkCheck.Checked = JXInstallConfig.IsDesktopLink

            ActSetButtons(True, True)
            Me.ActiveControl = btnNext

            btnNext.Text = "Instalovat"
        End If
    End Sub

    ''' <summary>
    ''' Next stays enabled only while at least one app is chosen; the desktop-link box has no effect
    ''' on it.
    ''' </summary>
    Private Sub Ph3AppCheckBoxesChecked(sender As Object, e As EventArgs) Handles Ph3AppCisnikCheck.CheckedChanged, Ph3AppManagerCheck.CheckedChanged
        btnNext.Enabled = Ph3AppManagerCheck.Checked OrElse
                          Ph3AppCisnikCheck.Checked
    End Sub

    ''' <summary>
    ''' Saves the choices and copies this exe into the install folder. It fetches the manifest of
    ''' every chosen app before downloading any package, so a manifest failure stops the install
    ''' before any file is written. Each app is then downloaded, unpacked, its running exes stopped
    ''' and its files written. Failures leave the form in phase 3 with Next enabled, so pressing it
    ''' runs the whole install again.
    ''' </summary>
    Private Sub Ph3Install()
        Dim url As String
        Dim packageBytes As Byte()
        Dim managerManifest As Workers.JX.JXPackageManifest = Nothing
        Dim cisnikManifest As Workers.JX.JXPackageManifest = Nothing
        Dim zipFiles As List(Of Helpers.CompressHelper.ZipFile)
        Dim err As AppException = Nothing

        Ph3FinishPhase("Připravuje se instalační služba...", False, False)
        Ph3Progress.Style = ProgressBarStyle.Marquee
        Me.Refresh()

        'Spuštění instalace
        JXInstallConfig.IsCisnik = Ph3AppCisnikCheck.Checked
        JXInstallConfig.IsManager = Ph3AppManagerCheck.Checked
        JXInstallConfig.IsDesktopLink = Ph3DesktopLinkCheck.Checked
        Helpers.JSONHelper.NetSerializeToFile(JXInstallConfig, Paths.FileProgDataInstallConfig)
        ' This runs before any download, so the installer is in the install folder even if a later
        ' step fails.
        Ph3CopyInstallerToDestFolder()

        'Zjištění informací pro aktualizace
        Ph3SetCaption("Hledají se instalační balíčky...")

        'Manager
        If Ph3AppManagerCheck.Checked Then
            Try
                url = Props.UpdateService & "manifestget?idprod=" & Props.ProdId.ToString() & "&idprodapp=00000000-0000-0000-0000-000000000006&vmaj=" & VersionInstaller.Major.ToString() & "&vmin=" & VersionInstaller.Minor.ToString()

                packageBytes = WC.DownloadData(url)
                managerManifest = DirectCast(Helpers.JSONHelper.NetDeserialize(packageBytes, GetType(Workers.JX.JXPackageManifest), 0, -1), Workers.JX.JXPackageManifest)
            Catch ex As Exception
                Ph3FinishPhase("Nepodařilo se stáhnout informace aplikaci Manager", True, True)
                Exit Sub
            End Try
        End If

        'Číšník
        If Ph3AppCisnikCheck.Checked Then
            Try
                url = Props.UpdateService & "manifestget?idprod=" & Props.ProdId.ToString() & "&idprodapp=00000000-0000-0000-0000-000000000007&vmaj=" & VersionInstaller.Major.ToString() & "&vmin=" & VersionInstaller.Minor.ToString()

                packageBytes = WC.DownloadData(url)
                cisnikManifest = DirectCast(Helpers.JSONHelper.NetDeserialize(packageBytes, GetType(Workers.JX.JXPackageManifest), 0, -1), Workers.JX.JXPackageManifest)
            Catch ex As Exception
                Ph3FinishPhase("Nepodařilo se stáhnout informace aplikaci Číšník", True, True)
                Exit Sub
            End Try
        End If

        'Manager
        If managerManifest IsNot Nothing Then
            ' CInt rounds half to even: 1536000 bytes gives exactly 1500 kB, while 2560 bytes
            ' (2.5) is shown as 2 kB.
            Ph3SetCaption("Stahuje se balíček aplikace Manager (" & CInt(managerManifest.Size / 1024) & "kB) ...")

            Try
                url = Props.UpdateService & "packageget?idprod=" & Props.ProdId.ToString() & "&idprodapp=00000000-0000-0000-0000-000000000006&vmaj=" & VersionInstaller.Major.ToString() & "&vmin=" & VersionInstaller.Minor.ToString()

                packageBytes = WC.DownloadData(url)
            Catch ex1 As Exception
                Ph3FinishPhase("Nepodařilo se stáhnout balíček aplikace Manager", True, True)
                Exit Sub
            End Try

            Ph3SetCaption("Ověřuje se balíček aplikace Manager")
            zipFiles = Helpers.CompressHelper.UnzipFilesGet(New IO.MemoryStream(packageBytes), err)
            If err IsNot Nothing Then
                Ph3FinishPhase("Nepodařilo se rozbalit balíček aplikace Manager", True, True)
                Exit Sub
            End If

            Ph3SetCaption("Zastavují se spuštěné procesy")
            ' Running copies are stopped first, because their exe files could not be overwritten
            ' while loaded.
            Ph3ExitProcesses(zipFiles)

            Ph3SetCaption("Ukládají se soubory aplikace Manager")

            For Each zf In zipFiles
                ' Both apps are written into the same InstallPath, so a Číšník file with the same
                ' name as a Manager file replaces it.
                Dim targetPath As String = ZipEntryTargetPath(JXInstallConfig.InstallPath, zf.Name)
                If targetPath Is Nothing Then
                    Ph3FinishPhase("Nepodařilo se uložit soubory aplikace Manager", True, True)
                    Exit Sub
                End If
                Try
                    My.Computer.FileSystem.WriteAllBytes(targetPath, zf.Data, False)
                Catch ex As Exception
                    Ph3FinishPhase("Nepodařilo se uložit soubory aplikace Manager", True, True)
                    Exit Sub
                End Try
            Next
        End If

        'Číšník
        If cisnikManifest IsNot Nothing Then
            Ph3SetCaption("Stahuje se aplikace Číšník (" & CInt(cisnikManifest.Size / 1024) & "kB) ...")

            Try
                url = Props.UpdateService & "packageget?idprod=" & Props.ProdId.ToString() & "&idprodapp=00000000-0000-0000-0000-000000000007&vmaj=" & VersionInstaller.Major.ToString() & "&vmin=" & VersionInstaller.Minor.ToString()

                packageBytes = WC.DownloadData(url)
            Catch ex1 As Exception
                Ph3FinishPhase("Nepodařilo se stáhnout balíček aplikace Číšník", True, True)
                Exit Sub
            End Try

            Ph3SetCaption("Ověřuje se balíček aplikace Číšník")
            zipFiles = Helpers.CompressHelper.UnzipFilesGet(New IO.MemoryStream(packageBytes), err)
            If err IsNot Nothing Then
                Ph3FinishPhase("Nepodařilo se rozbalit balíček aplikace Číšník", True, True)
                Exit Sub
            End If

            Ph3SetCaption("Zastavují se spuštěné procesy")
            Ph3ExitProcesses(zipFiles)

            Ph3SetCaption("Ukládají se soubory aplikace Číšník")

            For Each zf In zipFiles
                Dim targetPath As String = ZipEntryTargetPath(JXInstallConfig.InstallPath, zf.Name)
                If targetPath Is Nothing Then
                    Ph3FinishPhase("Nepodařilo se uložit soubory aplikace Číšník", True, True)
                    Exit Sub
                End If
                Try
                    My.Computer.FileSystem.WriteAllBytes(targetPath, zf.Data, False)
                Catch ex As Exception
                    Ph3FinishPhase("Nepodařilo se uložit soubory aplikace Číšník", True, True)
                    Exit Sub
                End Try
            Next
        End If

        'Link na ploše
        If JXInstallConfig.IsDesktopLink Then
            Ph3DesktopLinks()
        End If

        Ph3FinishPhase("Hotovo", False, False)
        ActGoToPhase(PhaseEnum.Ph4Finished)
    End Sub

    ''' <summary>
    ''' The paths are compared as exact strings, so a difference only in case or in a trailing
    ''' separator still makes a copy; True overwrites an earlier copy.
    ''' </summary>
    Private Sub Ph3CopyInstallerToDestFolder()
        'Installer musí být nakopírován během spuštění installeru, kvůli odinstalaci apliakcí

        If String.Equals(Paths.DirStartup, JXInstallConfig.InstallPath) Then Exit Sub

        IO.File.Copy(Paths.FileExecutingExePath, IO.Path.Combine(JXInstallConfig.InstallPath, Paths.FileExecutingExeFileName), True)
    End Sub

    ''' <summary>
    ''' Creates .lnk files on the user's desktop through the WSH COM shortcut object. Each shortcut
    ''' points at a fixed exe name inside InstallPath and uses that folder as its working directory.
    ''' </summary>
    Private Sub Ph3DesktopLinks()
        Dim WShell As New IWshRuntimeLibrary.WshShell
        Dim str As String
        Dim desktopFolderKey As Object = "Desktop"

        If JXInstallConfig.IsCisnik Then
            str = CStr(WShell.SpecialFolders.Item(desktopFolderKey)) & "\Pokladna Číšník.lnk"
            Dim ps As IWshRuntimeLibrary.IWshShortcut = DirectCast(WShell.CreateShortcut(str), IWshRuntimeLibrary.IWshShortcut)
            ps.WorkingDirectory = JXInstallConfig.InstallPath
            ps.TargetPath = IO.Path.Combine(JXInstallConfig.InstallPath, "Pokladna.Cisnik.exe")
            ps.Save()
        End If

        If JXInstallConfig.IsManager Then
            str = CStr(WShell.SpecialFolders.Item(desktopFolderKey)) & "\Pokladna Manager.lnk"
            Dim ps As IWshRuntimeLibrary.IWshShortcut = DirectCast(WShell.CreateShortcut(str), IWshRuntimeLibrary.IWshShortcut)
            ps.WorkingDirectory = JXInstallConfig.InstallPath
            ps.TargetPath = IO.Path.Combine(JXInstallConfig.InstallPath, "Pokladna.Manager.exe")
            ps.Save()
        End If

    End Sub

    ''' <summary>
    ''' Stops only the processes whose main module path equals the path where a package .exe will be
    ''' installed; same-named processes running from elsewhere are left alone.
    ''' </summary>
    Private Sub Ph3ExitProcesses(zipFiles As List(Of Helpers.CompressHelper.ZipFile))
        Dim exeZipFiles As New List(Of Helpers.CompressHelper.ZipFile)
        For Each zf In zipFiles
            If zf.Name.EndsWith(".exe", StringComparison.OrdinalIgnoreCase) Then
                exeZipFiles.Add(zf)
            End If
        Next

        If exeZipFiles.Count > 0 Then
            Dim exeProcesses As Process()
            Dim processExePath As String
            Dim installedExePath As String
            Dim cWaitForExit As Integer

            For Each zf In exeZipFiles
                Dim fileName As String = IO.Path.GetFileNameWithoutExtension(zf.Name)
                ' FullName, the path inside the archive, is used so that an exe in a subfolder is
                ' matched against its installed location.
                installedExePath = IO.Path.GetFullPath(IO.Path.Combine(JXInstallConfig.InstallPath, zf.FullName))
                exeProcesses = Process.GetProcessesByName(fileName)

                If exeProcesses.Length > 0 Then
                    For Each exeProcess In exeProcesses
                        'proces jiné relace nebo jiné bitové verze nelze prozkoumat, přeskočí se
                        Try
                            processExePath = exeProcess.MainModule.FileName
                        Catch ex As Exception
                            Continue For
                        End Try
                        'je to proces, kterému je třeba uzavřít
                        If String.Equals(installedExePath, processExePath, StringComparison.OrdinalIgnoreCase) Then
                            exeProcess.Kill()
                            cWaitForExit = 1
                            ' The counter runs from 1 to 9, so the wait for a killed process lasts
                            ' at most about 9 × 500 ms = 4.5 s; a failure while waiting also ends
                            ' the wait.
                            While cWaitForExit < 10
                                Try
                                    exeProcess.WaitForExit(500)
                                    If exeProcess.HasExited Then Exit While
                                Catch ex As Exception
                                    Exit While
                                End Try
                                cWaitForExit += 1
                            End While
                        End If

                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Resolves entryName under baseFolder and returns Nothing if the result leaves it. With base
    ''' "C:\App", "bin\a.dll" gives "C:\App\bin\a.dll", while "..\x.dll" gives "C:\x.dll" and so
    ''' Nothing. An empty base means the current directory.
    ''' </summary>
    Private Shared Function ZipEntryTargetPath(baseFolder As String, entryName As String) As String
        Dim basePath As String = IO.Path.GetFullPath(If(String.IsNullOrEmpty(baseFolder), ".", baseFolder))
        Dim targetPath As String = IO.Path.GetFullPath(IO.Path.Combine(basePath, entryName))
        ' Exactly one separator is added after trimming, so "C:\App" does not accept "C:\AppX\..."
        ' as inside, whether or not the base ends with a separator.
        Dim prefix As String = basePath.TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        If Not targetPath.StartsWith(prefix, StringComparison.OrdinalIgnoreCase) Then Return Nothing
        Return targetPath
    End Function

    ''' <summary>
    ''' The phase 3 copy of Ph1FinishPhase: full bar, button states and caption.
    ''' </summary>
    Private Sub Ph3FinishPhase(caption As String, btnOKState As Boolean, btnCancelState As Boolean)
        Ph3Progress.Style = ProgressBarStyle.Continuous
        Ph3Progress.Value = Ph3Progress.Maximum

        ActSetButtons(btnOKState, btnCancelState)
        Ph3SetCaption(caption)
    End Sub

    Private Sub Ph3SetCaption(caption As String)
        Ph3StateLabel.Text = caption
        Ph3StateLabel.Refresh()
    End Sub


#End Region

#Region "Phase-4"

    ''' <summary>
    ''' In phase 4, Next is relabelled "Zavřít" and closes the form through ActBtnNextClick; Quit is
    ''' disabled, so Next is the only way on.
    ''' </summary>
    Private Sub Ph4PanelVisibleChanged(sender As Object, e As EventArgs) Handles Ph4Panel.VisibleChanged
        If Ph4Panel.Visible = True Then
            btnNext.Enabled = True
            Me.ActiveControl = btnNext
            btnNext.Text = "Zavřít"
            btnQuit.Enabled = False
        End If
    End Sub
#End Region

End Class
