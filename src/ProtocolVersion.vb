' Names protocol versions, numbered from one so that zero means UNKNOWN.
Imports System.IO.Ports
Imports InTheHand.Net.Sockets

Public Enum ProtocolVersion
    ''' <summary>
    ''' Zero is the enum's default, so unset values read as UNKNOWN.
    ''' </summary>
    UNKNOWN
    V0 = 1
    V1 = 2
    V2 = 3
    V3 = 4
End Enum
