''' <summary>
''' Shared defaults: two folder-name strings, plus the network port and path suffix GetUrl uses.
''' </summary>
Class Constants
    Friend Shared s_DIR_ProgramDataFolder As String = "E-POS Stratum"
    Friend Shared s_DIR_ProgramDataSubFolder As String = "PokladnaClient"

    Shared ReadOnly Property DefNetworkPort As Integer = 6100
    Shared ReadOnly Property DefNetworkAddressSuffix As String = "pokladna/"

End Class
