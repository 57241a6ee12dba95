''' <summary>
''' Installer phases numbered in order from 1, so Ph4Finished equals 4.
''' </summary>
Public Enum PhaseEnum
  Ph1CheckInstallerUpdate = 1
  Ph2GetFolder

  Ph3SelectAppToInstall

  Ph4Finished
End Enum
