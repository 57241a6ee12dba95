Imports System.IO

Public Class Props
    Friend Shared Property ProdId As Guid = New Guid("48ab046d-9352-4512-8d52-bd3466ce16a2")

    ''' <summary>
    ''' Built from the root of the executable's drive, so an executable on D: gives
    ''' D:\Pokladna\Klient whatever folder it actually runs from.
    ''' </summary>
    Friend Shared Property InstallDir As String = IO.Path.Combine(IO.Path.GetPathRoot(Paths.FileExecutingExePath), "Pokladna\Klient")

    ''' <summary>
    ''' Read once, when the type initialises, so later changes to the setting are not seen.
    ''' </summary>
    Private Shared _UpdateService As String = My.Settings.UpdateService
    Public Shared ReadOnly Property UpdateService As String
        Get
            Return _UpdateService
        End Get
    End Property

End Class
