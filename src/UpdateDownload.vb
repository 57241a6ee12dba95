Imports App.Network.Contracts

''' <summary>
''' Drives a client update: Load fills the config list, the button picks a server, Process queries
''' updatescheck, DownloadUpdate fetches the package asynchronously, and the completion handler
''' hands the bytes to ApplyDownloadedUpdate, which saves, checks and installs them.
''' </summary>
Public Class UpdateDownload

    ''' <summary>
    ''' WithEvents lets the Handles clauses below bind to each new client; one client is created per
    ''' download and disposed when it completes.
    ''' </summary>
    Private WithEvents wc As Net.WebClient

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Requires m_Header and m_Data to be set, which the download completion handler does before
    ''' calling this.
    ''' </summary>
    Private Sub ApplyDownloadedUpdate()
        Dim ret As AppException
        Dim updatePckFile As String = Nothing

        lblInfo.Text = "Ověření aktualizace"
        lblInfo.Refresh()
        Try
            Helpers.IOHelper.CreateDirIfNotExists(Paths.DirUpdates)
            ' The random GUID keeps repeated downloads of the same file apart, e.g.
            ' "Client.exe.<guid>.pckupd".
            updatePckFile = m_Header.file & "." & Guid.NewGuid.ToString & ".pckupd"
            ' False overwrites rather than appends.
            My.Computer.FileSystem.WriteAllBytes(IO.Path.Combine(Paths.DirUpdates, updatePckFile), m_Data, False)
        Catch ex As Exception
            ret = New AppException(ex)
        End Try

        If ret IsNot Nothing Then
            lblInfo.Text = "Nepodařilo se uložit aktualizaci" & vbNewLine & ret.GetAllMessages
            Return
        End If

        Dim zip As IO.Compression.ZipArchive
        Try
            ' Opening the in-memory bytes as an archive checks that they form a readable zip; the
            ' archive is discarded straight away and only the exception matters.
            zip = New IO.Compression.ZipArchive(New IO.MemoryStream(m_Data))
            zip.Dispose()
        Catch ex As Exception
            ret = New AppException(ex)
        End Try
        lblInfo.Text = "Ověření aktualizace"
        lblInfo.Refresh()

        If ret IsNot Nothing Then
            lblInfo.Text = "Nepodařilo se ověřit aktualizaci" & vbNewLine & ret.GetAllMessages
            Return
        End If


        lblInfo.Text = "Spouští se aktualizace"
        lblInfo.Refresh()

        Dim pckPath As String = IO.Path.Combine(Paths.DirUpdates, updatePckFile)
        ' The manifest holds the header's version and a single file entry, and it is written
        ' beside the package with a ".manifest" suffix so UpdateForm can read both through
        ' ArgParams.
        Dim manifest As New Workers.JX.JXPackageManifest(Guid.Empty, New Version(m_Header.version), 1)
        manifest.Files.Add(New Workers.JX.JXPackageManifest.JXPackageFileInfo With {.Name = m_Header.file, .FileVersion = m_Header.version, .Size = m_Header.size})
        Helpers.JSONHelper.NetSerializeToFile(manifest, pckPath & ".manifest")

        Dim uf As New UpdateForm With {.File = updatePckFile, .Params = New ArgParams With {
            .PckDataPath = pckPath, .PckManifestPath = pckPath & ".manifest", .ExePath = IO.Path.Combine(Paths.DirStartup, m_Header.file)}}
        ' Only a Yes result counts as success, and only then are shortcuts created.
        If uf.ShowDialog = DialogResult.Yes Then
            CreateShortcut()
            lblInfo.Text = "Aktualizace se zdařila"
            MsgBox("Hotovo", MsgBoxStyle.Information, "Pokladna")
        Else
            lblInfo.Text = "Instalace selhala"
            MsgBox("Instalace selhala", MsgBoxStyle.Exclamation, "Pokladna")
        End If

        ' From now on the button closes the form instead of starting another run.
        btnRun.Text = "Zavřít"
        m_BtnClose = True

    End Sub

    Private Sub CreateShortcut()

        Dim objShell As New IWshRuntimeLibrary.WshShell
        ' SpecialFolders.Item takes an Object key, so the folder name is held in an Object
        ' variable.
        Dim desktop As Object = "Desktop"
        Dim objShortcut As IWshRuntimeLibrary.IWshShortcut
        Dim LinkFile As String

        ' Each checked box adds one desktop shortcut that starts in the startup folder; a shortcut
        ' with the same name is replaced on Save.
        If chckCisnik.Checked Then
            LinkFile = objShell.SpecialFolders.Item(desktop) & "\Pokladna Číšník.lnk"
            objShortcut = objShell.CreateShortcut(LinkFile)
            objShortcut.WorkingDirectory = Paths.DirStartup
            objShortcut.TargetPath = IO.Path.Combine(Paths.DirStartup, "Pokladna.Cisnik.exe")
            objShortcut.Save()
        End If

        If chckManager.Checked Then
            LinkFile = objShell.SpecialFolders.Item(desktop) & "\Pokladna Manager.lnk"
            objShortcut = objShell.CreateShortcut(LinkFile)
            objShortcut.WorkingDirectory = Paths.DirStartup
            objShortcut.TargetPath = IO.Path.Combine(Paths.DirStartup, "Pokladna.Manager.exe")
            objShortcut.Save()
        End If

    End Sub

    ''' <summary>
    ''' url must end with a slash because the endpoint name is appended directly; m_Phase 9 marks
    ''' downloading and 10 marks a failed download.
    ''' </summary>
    Friend Sub DownloadUpdate(url As String, header As JXGUpdates.JXUpdatesFindResponse)
        wc = New Net.WebClient
        pb.Value = 0
        m_Phase = 9
        wc.DownloadDataAsync(New Uri($"{url}updatesdownload?updatepck={header.file}"))
    End Sub

    Private Sub wc_DownloadProgressChanged(sender As Object, e As System.Net.DownloadProgressChangedEventArgs) Handles wc.DownloadProgressChanged
        pb.Value = e.ProgressPercentage
    End Sub

    ''' <summary>
    ''' The WebClient was started from the UI thread, so this runs there and can update controls
    ''' directly.
    ''' </summary>
    Private Sub wc_DownloadDataCompleted(sender As Object, e As System.Net.DownloadDataCompletedEventArgs) Handles wc.DownloadDataCompleted
        wc.Dispose()
        If e.Error IsNot Nothing Then
            lblInfo.Text = "Aktualizaci se nepodařilo stáhnout" & vbNewLine & (New AppException(e.Error)).GetAllMessages
            m_Phase = 10
            Return
        End If
        ' Results are read only after the error check, since Result is unavailable when the
        ' download failed.
        m_Data = e.Result
        ApplyDownloadedUpdate()
    End Sub

    Private m_Header As JXGUpdates.JXUpdatesFindResponse
    Private m_Url As String
    Private m_Phase As Integer
    Private m_Data() As Byte
    Private m_Configs As ClientConfigs
    Private m_Cfg As ClientConfigs.ClientConfigItem
    Private m_BaseURL As String
    Private m_BtnClose As Boolean

    Private Sub UpdateDownload_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' A missing, unreadable or empty configuration list leaves nothing to choose from, so the
        ' form warns and closes.
        m_Configs = CType(Helpers.JSONHelper.NetDeserializeFromFile(Paths.FileConfig, GetType(ClientConfigs), MQ.NetCustomJSONSerializerFlags.None), ClientConfigs)
        If m_Configs Is Nothing OrElse m_Configs.Items Is Nothing OrElse m_Configs.Items.Count = 0 Then
            MsgBox("Umístění neobsahuje nastavenou konfiguraci", MsgBoxStyle.Exclamation)
            Me.Close()
            Return
        End If

        cboConfigs.DataSource = m_Configs.Items
        cboConfigs.ValueMember = "Name"
    End Sub

    ''' <summary>
    ''' The first click starts the update; once ApplyDownloadedUpdate has set m_BtnClose, a click
    ''' closes the form.
    ''' </summary>
    Private Sub btnRun_Click(sender As Object, e As EventArgs) Handles btnRun.Click
        If m_BtnClose Then
            Me.Close()
            Return
        End If

        m_Cfg = CType(cboConfigs.SelectedItem, ClientConfigs.ClientConfigItem)

        ' Marking the chosen Id as selected makes GetSelectedConfigItem return that entry; Process
        ' then builds its API address from m_BaseURL.
        m_Configs.SelectedConfig = m_Cfg.Id
        Dim cfg = m_Configs.GetSelectedConfigItem
        cfg.GetURL(Network.NetworkProtocolTypeEnum.HTTP, m_BaseURL, Nothing)

        Process(Nothing)

    End Sub

    Private Async Sub Process(state As Object)
        lblInfo.Text = "Vyhledávání aktualizací..."
        lblInfo.Refresh()
        m_Url = m_BaseURL & "api/server/"
        m_Header = Await DownloadHeader(m_Url)
        If m_Header.State <> ResponseStateEnum.OK Then
            lblInfo.Text = "Selhalo vyhledání aktualizací" & vbNewLine & vbNewLine & m_Header.AppException.GetAllMessages
            Return
        End If

        lblInfo.Text = "Stahování aktualizace..."
        lblInfo.Refresh()
        DownloadUpdate(m_Url, m_Header)
    End Sub

    ''' <summary>
    ''' Any exception, from the request, the read or the parsing, is caught and returned as a
    ''' response with state Ex and BadRequest, so callers only test State. The HTTP status code is
    ''' not checked: any body that parses is marked OK.
    ''' </summary>
    Friend Async Function DownloadHeader(url As String) As Task(Of JXGUpdates.JXUpdatesFindResponse)
        Dim msg As Net.Http.HttpResponseMessage
        Using client As New Net.Http.HttpClient
            Dim ret As JXGUpdates.JXUpdatesFindResponse
            Try
                msg = Await client.GetAsync($"{url}updatescheck?version=1.0.0.0")
                ret = CType(Helpers.JSONHelper.NetDeserialize(Await msg.Content.ReadAsByteArrayAsync, GetType(JXGUpdates.JXUpdatesFindResponse), MQ.NetCustomJSONSerializerFlags.None, -1), JXGUpdates.JXUpdatesFindResponse)
                ret.SetStatuses(ResponseStateEnum.OK, Nothing, Net.HttpStatusCode.OK, Nothing)
            Catch ex As Exception
                ret = New JXGUpdates.JXUpdatesFindResponse
                ret.SetStatuses(ResponseStateEnum.Ex, New AppException(ex), Net.HttpStatusCode.BadRequest, Nothing)
            End Try
            Return ret
        End Using
    End Function

End Class
