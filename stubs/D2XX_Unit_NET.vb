' STAND-IN for FTDI's D2XX driver module (the real one is a Windows DLL that is not on this machine).
' It keeps the names and calling forms the program uses and moves the bytes over TCP to the device
' stand-in (stubs/DeviceStandIn) on 127.0.0.1, port 5026 or the environment variable PM1000_USB_PORT.
' Link frames: request = command byte, Int32 length, payload; reply = Int32 length, payload.
' Commands: "L" list (reply: descriptions, one per line), "O" open by description (reply: 1 byte,
' 0 = opened), "W" write (reply: the bytes the device answers, possibly none). Each handle has its own
' connection and receive queue; a write's reply is queued before FT_Write_String returns.
Imports System.Net.Sockets

Public Module D2XX_Unit_NET
    Public Const FT_OK As Integer = 0
    Private Const FT_INVALID_HANDLE As Integer = 1
    Private Const FT_DEVICE_NOT_FOUND As Integer = 2
    Private Const FT_IO_ERROR As Integer = 4

    Public FT_Status As Integer
    Public FT_RxQ_Bytes As Integer
    Public FT_Description As String

    Private Class Link
        Public Client As TcpClient
        Public Queue As New List(Of Byte)
    End Class

    Private ReadOnly Links As New Dictionary(Of Integer, Link)
    Private NextHandle As Integer = 1

    Private Function Connect() As TcpClient
        Dim Port As Integer = 5026
        Dim EnvPort As String = Environment.GetEnvironmentVariable("PM1000_USB_PORT")
        If Not String.IsNullOrEmpty(EnvPort) Then Port = CInt(EnvPort)
        Dim Client As New TcpClient()
        Client.NoDelay = True
        Client.Connect("127.0.0.1", Port)
        Return Client
    End Function

    Private Function Transfer(ByVal Client As TcpClient, ByVal Command As Char, ByVal Payload() As Byte) As Byte()
        Dim Stream As NetworkStream = Client.GetStream()
        Dim Frame(4 + Payload.Length) As Byte
        Frame(0) = AscW(Command)
        BitConverter.GetBytes(Payload.Length).CopyTo(Frame, 1)
        Payload.CopyTo(Frame, 5)
        Stream.Write(Frame, 0, Frame.Length)
        Dim Reply() As Byte = ReadExactly(Stream, 4)
        Return ReadExactly(Stream, BitConverter.ToInt32(Reply, 0))
    End Function

    Private Function ReadExactly(ByVal Stream As NetworkStream, ByVal Count As Integer) As Byte()
        Dim Buffer(Count - 1) As Byte
        Dim Done As Integer = 0
        While Done < Count
            Dim n As Integer = Stream.Read(Buffer, Done, Count - Done)
            If n = 0 Then Throw New System.IO.IOException("device stand-in closed the link")
            Done += n
        End While
        Return Buffer
    End Function

    Private Function Descriptions() As String()
        Using Client As TcpClient = Connect()
            Dim List As String = System.Text.Encoding.ASCII.GetString(Transfer(Client, "L"c, New Byte() {}))
            Return List.Split(New Char() {vbLf}, StringSplitOptions.RemoveEmptyEntries)
        End Using
    End Function

    Public Function FT_GetNumberOfDevices(ByRef NumDevs As Integer, ByVal Buffer As String, ByVal Flags As Integer) As Integer
        Try
            NumDevs = Descriptions().Length
            Return FT_OK
        Catch ex As Exception
            NumDevs = 0
            Return FT_IO_ERROR
        End Try
    End Function

    ''' <summary>Writes the description of device Index, NUL-terminated, into Buffer.</summary>
    Public Function FT_GetDeviceString(ByVal Index As Integer, ByRef Buffer As String, ByVal Flags As Integer) As Integer
        Try
            Dim List() As String = Descriptions()
            If Index < 0 OrElse Index >= List.Length Then Return FT_DEVICE_NOT_FOUND
            Buffer = List(Index) & vbNullChar
            Return FT_OK
        Catch ex As Exception
            Return FT_IO_ERROR
        End Try
    End Function

    Public Function FT_OpenByDescription(ByVal Description As String, ByVal Flags As Integer, ByRef Handle As Integer) As Integer
        Try
            Dim Client As TcpClient = Connect()
            If Transfer(Client, "O"c, System.Text.Encoding.ASCII.GetBytes(Description))(0) <> 0 Then
                Client.Close()
                Return FT_DEVICE_NOT_FOUND
            End If
            Handle = NextHandle
            NextHandle += 1
            Links(Handle) = New Link With {.Client = Client}
            Return FT_OK
        Catch ex As Exception
            Return FT_DEVICE_NOT_FOUND
        End Try
    End Function

    Public Function FT_Close(ByVal Handle As Integer) As Integer
        If Not Links.ContainsKey(Handle) Then Return FT_INVALID_HANDLE
        Links(Handle).Client.Close()
        Links.Remove(Handle)
        Return FT_OK
    End Function

    ''' <summary>
    ''' Only the receive bit (1) has an effect, dropping queued reply bytes. The transmit purge (bit
    ''' 2) of the D2XX driver does nothing here, because each write is sent and answered at once.
    ''' </summary>
    Public Function FT_Purge(ByVal Handle As Integer, ByVal Mask As Integer) As Integer
        If Not Links.ContainsKey(Handle) Then Return FT_INVALID_HANDLE
        If (Mask And 1) <> 0 Then Links(Handle).Queue.Clear()
        Return FT_OK
    End Function

    Public Function FT_GetQueueStatus(ByVal Handle As Integer, ByRef RxBytes As Integer) As Integer
        If Not Links.ContainsKey(Handle) Then Return FT_INVALID_HANDLE
        RxBytes = Links(Handle).Queue.Count
        Return FT_OK
    End Function

    ''' <summary>Sends the first Count characters of Data, one byte each (the code page of Chr).</summary>
    Public Function FT_Write_String(ByVal Handle As Integer, ByVal Data As String, ByVal Count As Integer, ByRef Written As Integer) As Integer
        If Not Links.ContainsKey(Handle) Then Return FT_INVALID_HANDLE
        Dim Bytes(Count - 1) As Byte
        For i As Integer = 0 To Count - 1
            Bytes(i) = CByte(Asc(Data.Chars(i)) And &HFF)
        Next
        Try
            Links(Handle).Queue.AddRange(Transfer(Links(Handle).Client, "W"c, Bytes))
        Catch ex As Exception
            Return FT_IO_ERROR
        End Try
        Written = Count
        Return FT_OK
    End Function

    ''' <summary>
    ''' Each read below takes at most Count bytes from the queue that earlier writes filled, and
    ''' returns at once with FT_OK even when fewer or none are queued. The D2XX driver instead waits
    ''' for Count bytes until its read timeout.
    ''' </summary>
    Private Function Take(ByVal Handle As Integer, ByVal Count As Integer) As Byte()
        Dim Queue As List(Of Byte) = Links(Handle).Queue
        Count = Math.Min(Count, Queue.Count)
        Dim Bytes() As Byte = Queue.GetRange(0, Count).ToArray()
        Queue.RemoveRange(0, Count)
        Return Bytes
    End Function

    Public Function FT_Read_String(ByVal Handle As Integer, ByRef Buffer As String, ByVal Count As Integer, ByRef Read As Integer) As Integer
        If Not Links.ContainsKey(Handle) Then Return FT_INVALID_HANDLE
        Dim Bytes() As Byte = Take(Handle, Count)
        Dim Text As New System.Text.StringBuilder()
        For Each b As Byte In Bytes
            Text.Append(Chr(b))
        Next
        Read = Bytes.Length
        Buffer = Text.ToString() & Buffer.Substring(Math.Min(Read, Buffer.Length))
        Return FT_OK
    End Function

    Public Function FT_Read_Bytes(ByVal Handle As Integer, ByVal Buffer() As Byte, ByVal Count As Integer, ByRef Read As Integer) As Integer
        If Not Links.ContainsKey(Handle) Then Return FT_INVALID_HANDLE
        Dim Bytes() As Byte = Take(Handle, Math.Min(Count, Buffer.Length))
        Bytes.CopyTo(Buffer, 0)
        Read = Bytes.Length
        Return FT_OK
    End Function

    ''' <summary>Count is in bytes; words are filled little-endian, as the driver copies them.</summary>
    Public Function FT_Read_Words(ByVal Handle As Integer, ByVal Buffer() As UShort, ByVal Count As Integer, ByRef Read As Integer) As Integer
        If Not Links.ContainsKey(Handle) Then Return FT_INVALID_HANDLE
        Dim Bytes() As Byte = Take(Handle, Math.Min(Count, 2 * Buffer.Length))
        System.Buffer.BlockCopy(Bytes, 0, Buffer, 0, Bytes.Length And Not 1)
        Read = Bytes.Length
        Return FT_OK
    End Function

    ''' <summary>
    ''' This checks the handle only and sends no reset. The setters below reuse it, so baud rate,
    ''' data format, flow control, RTS, DTR and latency are accepted but never applied, unlike in
    ''' the D2XX driver.
    ''' </summary>
    Public Function FT_ResetDevice(ByVal Handle As Integer) As Integer
        Return If(Links.ContainsKey(Handle), FT_OK, FT_INVALID_HANDLE)
    End Function

    Public Function FT_SetBaudRate(ByVal Handle As Integer, ByVal BaudRate As Integer) As Integer
        Return FT_ResetDevice(Handle)
    End Function

    Public Function FT_SetDataCharacteristics(ByVal Handle As Integer, ByVal WordLength As Byte, ByVal StopBits As Byte, ByVal Parity As Byte) As Integer
        Return FT_ResetDevice(Handle)
    End Function

    Public Function FT_SetFlowControl(ByVal Handle As Integer, ByVal FlowControl As Integer, ByVal XOn As Byte, ByVal XOff As Byte) As Integer
        Return FT_ResetDevice(Handle)
    End Function

    Public Function FT_SetRts(ByVal Handle As Integer) As Integer
        Return FT_ResetDevice(Handle)
    End Function

    Public Function FT_SetDtr(ByVal Handle As Integer) As Integer
        Return FT_ResetDevice(Handle)
    End Function

    Public Function FT_SetLatencyTimer(ByVal Handle As Integer, ByVal Timer As Byte) As Integer
        Return FT_ResetDevice(Handle)
    End Function

    Public Sub Sleep(ByVal Milliseconds As Integer)
        System.Threading.Thread.Sleep(Milliseconds)
    End Sub
End Module
