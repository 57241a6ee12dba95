' Picks one of three startup modes from the command line and returns the process exit code. The
' arguments are normalized once into a key/value list that every later lookup reads. Setup for all
' windows runs first, then the package update path, the download dialog or the main form, in that
' order of precedence.
Imports System.Text
Imports App.Helpers

Public Class Entry

    <STAThread>
    Public Shared Function Main(ByVal args As String()) As Integer
        Dim aEx As AppException = Nothing
        Dim lst As List(Of KeyValuePair(Of String, String)) = CommandLineArgsHelper.NormalizeArgsToList(args, Nothing)

        ' The raw args are echoed one per line, skipping null or empty entries, so the box shows
        ' exactly what the process received.
        If CommandLineArgsHelper.GetArgListValue(lst, "startwait", Nothing, True) Then
            Dim sbCLine = New StringBuilder(1024)
            For Each param In args
                If Not String.IsNullOrEmpty(param) Then
                    sbCLine.AppendLine(param)
                End If
            Next
            MsgBox("Starwait" & vbCrLf & vbCrLf & sbCLine.ToString())
        End If

        ' Any failure here is swallowed, so startup continues with default scaling.
        Try
            NativeMethods.SetProcessDpiAwareness(1)
        Catch ex As Exception
        End Try

        Application.EnableVisualStyles()
        ' This must run before any form is created, so it comes before every ShowDialog below.
        Application.SetCompatibleTextRenderingDefault(False)
        Application.DoEvents()

        If CommandLineArgsHelper.GetArgListValue(lst, "appupdatefrompck", Nothing, True) Then
            AppUpdateFromPck(lst, aEx)
            ' A parse error is shown and ends the program with -1.
            If aEx IsNot Nothing Then
                MsgBox(aEx.GetAllMessages, MsgBoxStyle.Exclamation)
                Return -1
            End If
            Return 0
        ElseIf CommandLineArgsHelper.GetArgListValue(lst, "updatedownload", Nothing, True) Then
            Dim ud = New UpdateDownload
            ud.ShowDialog()
            Return 0
        Else
            Dim mf = New FrmMainForm
            mf.SetStartupArgs(lst)

            ' Abort becomes exit code -1, and any other result gives 0.
            If mf.ShowDialog() = DialogResult.Abort Then
                Return -1
            Else
                Return 0
            End If
        End If
    End Function

    ''' <summary>
    ''' On any parse failure this sets aEx and returns without opening a window, which leaves the
    ''' caller to report the error.
    ''' </summary>
    Private Shared Sub AppUpdateFromPck(ByVal lst As List(Of KeyValuePair(Of String, String)), ByRef aEx As AppException)
        Dim params As ArgParams = New ArgParams()
        Dim strTmp As String = ""
        Try
            CommandLineArgsHelper.GetArgListValue(lst, "fver", params.Ver, True)
            CommandLineArgsHelper.GetArgListValue(lst, "fpid", params.PId, True)
            CommandLineArgsHelper.GetArgListValue(lst, "fprodappid", strTmp, True)
            CommandLineArgsHelper.GetArgListValue(lst, "fpathpck", params.PckDataPath, True)
            CommandLineArgsHelper.GetArgListValue(lst, "fpathexe", params.ExePath, True)

            CommandLineArgsHelper.GetArgListValue(lst, "fprodid", strTmp, True)
            ' A missing or malformed GUID throws here, so the update window is never shown and the
            ' error goes to aEx.
            params.ProdId = Guid.Parse(strTmp)
            CommandLineArgsHelper.GetArgListValue(lst, "fprodappid", strTmp, True)
            params.ProdAppId = Guid.Parse(strTmp)

            ' The manifest sits beside the package, so app.pck gives app.pck.manifest.
            params.PckManifestPath = params.PckDataPath & ".manifest"
        Catch ex As Exception
            aEx = New AppException("Unable to parse params", ex)
            Exit Sub
        End Try

        Dim frmUpdate = New UpdateForm With {
            .Params = params
        }
        frmUpdate.ShowDialog()
    End Sub

End Class
