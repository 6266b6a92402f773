' STAND-IN (device simulation): the PM1000's LAN port and the USB link that the D2XX
' replacement (stubs/D2XX_Unit_NET.vb) uses, both on 127.0.0.1.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' Serves the PM's LAN protocol (binary, big-endian: W addr data, R addr, M n addr…) and the USB
''' link (request: command byte, Int32 length, payload; reply: Int32 length, payload; "L" lists
''' the devices, "O" opens one by description, "W" carries the bytes written to it).
''' </summary>
Public Class StandIn
    Public ReadOnly Pm As Pm
    Public ReadOnly Eps As New Eps()
    Public ReadOnly Lu As New Lu()
    Private ReadOnly Gate As New Object()
    Private ReadOnly Listeners As New List(Of TcpListener)

    Public Sub New(ByVal Light As Light)
        Pm = New Pm(Light, Eps, Lu)
    End Sub

    Public ReadOnly Property Devices As Instrument()
        Get
            Return {Pm, Eps, Lu}
        End Get
    End Property

    Public Sub Start(ByVal LanPort As Integer, ByVal UsbPort As Integer)
        Listen(LanPort, AddressOf ServeLan)
        Listen(UsbPort, AddressOf ServeUsb)
    End Sub

    Public Sub [Stop]()
        For Each Listener As TcpListener In Listeners
            Listener.Stop()
        Next
    End Sub

    ''' <summary>Runs an action on the instruments while no other connection does.</summary>
    Public Sub Locked(ByVal Action As Action)
        SyncLock Gate
            Action()
        End SyncLock
    End Sub

    Private Sub Listen(ByVal Port As Integer, ByVal Serve As Action(Of TcpClient))
        Dim Listener As New TcpListener(IPAddress.Loopback, Port)
        Listener.Start()
        Listeners.Add(Listener)
        Dim Acceptor As New Thread(Sub()
                                       Try
                                           Do
                                               Dim Client As TcpClient = Listener.AcceptTcpClient()
                                               Client.NoDelay = True
                                               Dim Worker As New Thread(Sub() Serve(Client)) With {.IsBackground = True}
                                               Worker.Start()
                                           Loop
                                       Catch ex As SocketException
                                       End Try
                                   End Sub) With {.IsBackground = True}
        Acceptor.Start()
    End Sub

    Private Sub ServeLan(ByVal Client As TcpClient)
        Dim Stream As NetworkStream = Client.GetStream()
        Dim Pending As New List(Of Byte)
        Dim Buffer(65535) As Byte
        Try
            Do
                Dim n As Integer = Stream.Read(Buffer, 0, Buffer.Length)
                If n = 0 Then Exit Do
                Pending.AddRange(Buffer.Take(n))
                Dim Output As New List(Of Byte)
                ' LAN and USB connections all lock Gate, so requests to the instruments are
                ' handled one at a time.
                SyncLock Gate
                    LanFrames(Pending, Output)
                End SyncLock
                If Output.Count > 0 Then Stream.Write(Output.ToArray(), 0, Output.Count)
            Loop
        Catch ex As IO.IOException
        Catch ex As Exception
            Console.Error.WriteLine(ex)
        End Try
        Client.Close()
    End Sub

    ''' <summary>LAN frames: "W" addr data (no reply), "R" addr (2 bytes), "M" n addr… (2n bytes).</summary>
    Private Sub LanFrames(ByVal Pending As List(Of Byte), ByVal Output As List(Of Byte))
        Do
            If Pending.Count = 0 Then Exit Do
            Select Case ChrW(Pending(0))
                Case "W"c
                    If Pending.Count < 5 Then Exit Do
                    Pm.Write(Pending(1) * 256 + Pending(2), CUShort(Pending(3) * 256 + Pending(4)), Output, False)
                    Pending.RemoveRange(0, 5)
                Case "R"c
                    If Pending.Count < 3 Then Exit Do
                    AddBigEndian(Output, Pm.Read(Pending(1) * 256 + Pending(2)))
                    Pending.RemoveRange(0, 3)
                Case "M"c
                    If Pending.Count < 2 OrElse Pending.Count < 2 + 2 * Pending(1) Then Exit Do
                    For i As Integer = 0 To Pending(1) - 1
                        AddBigEndian(Output, Pm.Read(Pending(2 + 2 * i) * 256 + Pending(3 + 2 * i)))
                    Next
                    Pending.RemoveRange(0, 2 + 2 * Pending(1))
                Case Else
                    ' A byte that starts no known frame is dropped without a reply, and parsing
                    ' resumes at the next byte.
                    Pending.RemoveAt(0)
            End Select
        Loop
    End Sub

    Private Shared Sub AddBigEndian(ByVal Output As List(Of Byte), ByVal Word As UShort)
        Output.Add(CByte(Word >> 8))
        Output.Add(CByte(Word And &HFF))
    End Sub

    Private Sub ServeUsb(ByVal Client As TcpClient)
        Dim Stream As NetworkStream = Client.GetStream()
        Dim Device As Instrument = Nothing
        Dim Pending As New List(Of Byte)
        Try
            Do
                Dim Head() As Byte = ReadExactly(Stream, 5)
                If Head Is Nothing Then Exit Do
                Dim Payload() As Byte = ReadExactly(Stream, BitConverter.ToInt32(Head, 1))
                Dim Reply() As Byte = New Byte() {}
                SyncLock Gate
                    Select Case ChrW(Head(0))
                        Case "L"c
                            Reply = System.Text.Encoding.ASCII.GetBytes(String.Join(vbLf, Devices.Select(Function(d) d.Description)))
                        Case "O"c
                            Dim Wanted As String = System.Text.Encoding.ASCII.GetString(Payload)
                            Device = Devices.FirstOrDefault(Function(d) d.Description = Wanted)
                            ' Opening the LU marks it open for Pm.Observe; no request here marks
                            ' it closed again.
                            If Device Is Lu Then Lu.IsOpen = True
                            Reply = {CByte(If(Device Is Nothing, 1, 0))}
                        Case "W"c
                            If Device IsNot Nothing Then
                                Pending.AddRange(Payload)
                                Reply = Device.UsbFrames(Pending)
                            End If
                    End Select
                End SyncLock
                Dim Frame(3 + Reply.Length) As Byte
                BitConverter.GetBytes(Reply.Length).CopyTo(Frame, 0)
                Reply.CopyTo(Frame, 4)
                Stream.Write(Frame, 0, Frame.Length)
            Loop
        Catch ex As Exception
        End Try
        Client.Close()
    End Sub

    Private Shared Function ReadExactly(ByVal Stream As NetworkStream, ByVal Count As Integer) As Byte()
        Dim Buffer(Count - 1) As Byte
        Dim Done As Integer = 0
        While Done < Count
            Dim n As Integer = Stream.Read(Buffer, Done, Count - Done)
            If n = 0 Then Return Nothing
            Done += n
        End While
        Return Buffer
    End Function
End Class
