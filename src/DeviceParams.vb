''' <summary>
''' One instrument (PM, EPS or LU): how it is reached over USB (FTDI description and handle) or
''' LAN (socket). PM_Comm sets and reads these fields, also late-bound.
''' </summary>
Public Class DeviceParams
    Public IsConnectedByUSB As Boolean
    Public IsConnectedByLAN As Boolean
    Public DevDescr As String = ""
    Public DevHandle As Integer
    Public DevSocket As System.Net.Sockets.Socket
End Class
