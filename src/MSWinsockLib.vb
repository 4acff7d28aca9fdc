''' <summary>
''' The constant sets of the Winsock control (VB6Winsock).
''' </summary>
Public Class MSWinsockLib

    <VB6Object("MSWinsockLib.ProtocolConstants")>
    Public Enum ProtocolConstants
        sckTCPProtocol = 0
        sckUDPProtocol = 1
    End Enum

End Class
