' STAND-IN (device simulation) for the PM1000, EPS1000 and LU1000 instruments, which are not on
' this machine. Usage: DeviceStandIn.exe [light-file]. Listens on 127.0.0.1: 5025 (the PM's LAN
' port) and 5026 or PM1000_USB_PORT (the USB link of stubs/D2XX_Unit_NET.vb).
Module Program
    Sub Main(ByVal Args() As String)
        Dim UsbPort As Integer = 5026
        Dim EnvPort As String = Environment.GetEnvironmentVariable("PM1000_USB_PORT")
        If Not String.IsNullOrEmpty(EnvPort) Then UsbPort = CInt(EnvPort)
        Dim Devices As New StandIn(Light.Load(If(Args.Length > 0, Args(0), Nothing)))
        Devices.Start(5025, UsbPort)
        Console.WriteLine("Device stand-in: PM1000 on 127.0.0.1:5025 (LAN), PM1000/EPS1000/LU1000 on 127.0.0.1:" & UsbPort & " (USB)")
        System.Threading.Thread.Sleep(System.Threading.Timeout.Infinite)
    End Sub
End Module
