''' <summary>
''' Selects TCP (0) or UDP (1) as the transport type.
''' </summary>
Public Enum enumTipoTcpUdp As Integer
    TCP = 0
    UDP = 1
End Enum
