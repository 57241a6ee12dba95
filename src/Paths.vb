''' <summary>
''' Lazily resolves and caches the application's file and folder paths in shared fields, computing
''' each one only on its first read. Paths beside the program (the startup folder, the config file
''' and the workstation id file) all derive from the entry assembly's location. Paths under
''' ProgramData form a chain: CommonApplicationData plus the company name, then a folder named after
''' Props.ProdId, then the Install and Updates subfolders. Each ProgramData getter creates its own
''' folder when it first resolves, so reading a deeper path also creates every parent above it.
''' </summary>
Public Class Paths

    Private Shared _dirStartup As String

    Private Shared _dirUpdates As String

    Private Shared _fileWSID As String

    Private Shared _fileConfig As String

    Private Shared _fileProgDataInstallConfig As String

    Private Shared _fileExecutingExePath As String
    Private Shared _fileExecutingExeFileName As String
    Private Shared _dirProgDataRoot As String
    Private Shared _dirProgDataRootApp As String
    Private Shared _dirProgDataRootAppInstall As String
    Public Shared ReadOnly Property FileExecutingExePath As String
        Get
            If _fileExecutingExePath Is Nothing Then
                ' The entry assembly is the started executable; GetFullPath normalises its
                ' location to an absolute path, and every path beside the program is built from
                ' it.
                _fileExecutingExePath = IO.Path.GetFullPath(Reflection.Assembly.GetEntryAssembly.Location)
            End If
            Return _fileExecutingExePath
        End Get
    End Property
    Public Shared ReadOnly Property FileExecutingExeFileName As String
        Get
            If _fileExecutingExeFileName Is Nothing Then
                _fileExecutingExeFileName = IO.Path.GetFileName(FileExecutingExePath)
            End If
            Return _fileExecutingExeFileName
        End Get
    End Property
    Public Shared ReadOnly Property DirStartup As String
        Get
            If _dirStartup Is Nothing Then
                _dirStartup = IO.Path.GetDirectoryName(FileExecutingExePath)
            End If
            Return _dirStartup
        End Get
    End Property
    Public Shared ReadOnly Property DirUpdates As String
        Get
            If _dirUpdates Is Nothing Then
                ' Only the parent chain is created here, not Updates itself, so callers must
                ' create this folder before writing into it.
                _dirUpdates = IO.Path.Combine(DirProgDataRootApp, "Updates")
            End If
            Return _dirUpdates
        End Get
    End Property

    Public Shared ReadOnly Property FileWSID As String
        Get
            If _fileWSID Is Nothing Then
                _fileWSID = IO.Path.Combine(DirStartup, "Pokladna.Id.bin")
            End If
            Return _fileWSID
        End Get
    End Property
    Public Shared ReadOnly Property FileConfig As String
        Get
            If _fileConfig Is Nothing Then
                _fileConfig = IO.Path.Combine(DirStartup, "Pokladna.cfg")
            End If
            Return _fileConfig
        End Get
    End Property

    Public Shared ReadOnly Property DirProgDataRoot As String
        Get
            If _dirProgDataRoot Is Nothing Then
                ' For example, a company name of X yields CommonApplicationData\X, which is
                ' created at once if it is absent.
                _dirProgDataRoot = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), My.Application.Info.CompanyName)
                Helpers.IOHelper.CreateDirIfNotExists(_dirProgDataRoot)
            End If
            Return _dirProgDataRoot
        End Get
    End Property
    Public Shared ReadOnly Property DirProgDataRootApp As String
        Get
            If _dirProgDataRootApp Is Nothing Then
                ' The "B" format wraps the GUID in braces, so the folder name looks like
                ' {xxxxxxxx-xxxx-xxxx-xxxx-xxxxxxxxxxxx}.
                _dirProgDataRootApp = IO.Path.Combine(DirProgDataRoot, Props.ProdId.ToString("B"))
                Helpers.IOHelper.CreateDirIfNotExists(_dirProgDataRootApp)
            End If
            Return _dirProgDataRootApp
        End Get
    End Property

    Public Shared ReadOnly Property DirProgDataRootAppInstall As String
        Get
            If _dirProgDataRootAppInstall Is Nothing Then
                _dirProgDataRootAppInstall = IO.Path.Combine(DirProgDataRootApp, "Install")
                Helpers.IOHelper.CreateDirIfNotExists(_dirProgDataRootAppInstall)
            End If
            Return _dirProgDataRootAppInstall
        End Get
    End Property

    Public Shared ReadOnly Property FileProgDataInstallConfig As String
        Get
            If _fileProgDataInstallConfig Is Nothing Then
                ' Reading this creates the folders up to Install but not the file itself.
                _fileProgDataInstallConfig = IO.Path.Combine(DirProgDataRootAppInstall, "install.json")
            End If
            Return _fileProgDataInstallConfig
        End Get
    End Property

End Class
