' Reads and writes device registers over either a TCP socket or a USB serial link driven by FT_
' driver calls, and holds the connect and disconnect routines that open each link and switch Form1
' controls to match. Each public dispatcher checks the device's IsConnectedByLAN flag first, then
' IsConnectedByUSB, and hands the call to the matching transport method, so LAN wins if both flags
' are set. Block and burst reads on both links set up registers such as &H269, &H26A and &H26B,
' then write a command word to &H268 and collect the data stream that follows. Most USB methods
' share one busy-wait Stopwatch and the same failure ladder of pauses, reconnects and a final
' disconnect, while the LAN methods poll DevSocket.Available with 1 ms sleeps. Connection state
' lives only in the DeviceParams flags, which the connect and disconnect routines set and the
' dispatchers read.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Public Class PM_Comm
    ''' <summary>
    ''' One Stopwatch is restarted by the busy-waits in WriteRegisterUSB, ReadRegisterUSB and
    ''' ReadRegisterFrUSB, so those waits must not run at the same time on different threads. Its
    ''' ticks are Stopwatch ticks, so a wait of 5000 ticks lasts 5000 / Stopwatch.Frequency seconds,
    ''' not a fixed number of microseconds.
    ''' </summary>
    Dim sw As New Stopwatch()
    Const microSeconds As Integer = 5

    ''' <summary>
    ''' Returns the transport method's status, or -3 after a message box when the device is marked
    ''' connected on neither link.
    ''' </summary>
    Public Function WriteRegister(ByRef LocalDev As DeviceParams, ByVal RegAddr As UShort, ByVal RegData As UShort) As Integer
        WriteRegister = -3
        If LocalDev.IsConnectedByLAN Then
            WriteRegister = WriteRegisterLAN(LocalDev, RegAddr, RegData)
        ElseIf LocalDev.IsConnectedByUSB Then
            WriteRegister = WriteRegisterUSB(LocalDev, RegAddr, RegData)
        Else
            MsgBox("Device not connected: " & LocalDev.DevDescr)
        End If
    End Function

    ''' <summary>
    ''' The parameters are untyped, so the overload of ReadRegisterLAN or ReadRegisterUSB is chosen
    ''' at run time from the argument types: a single UShort address reads one register, while
    ''' address and data arrays go to the multi-register forms. RegData is passed on by reference,
    ''' so the transport method's result reaches the caller.
    ''' </summary>
    Public Function ReadRegister(ByRef LocalDev, ByVal RegAddr, ByRef RegData) As Integer
        ReadRegister = -3
        If LocalDev.IsConnectedByLAN Then
            ReadRegister = ReadRegisterLAN(LocalDev, RegAddr, RegData)
        ElseIf LocalDev.IsConnectedByUSB Then
            ReadRegister = ReadRegisterUSB(LocalDev, RegAddr, RegData)
        Else
            MsgBox("Device not connected: " & LocalDev.DevDescr)
        End If
    End Function

    ''' <summary>
    ''' Reads one numbered block into BurstArr through the LAN or USB block reader; returns -3 if
    ''' neither link is marked connected.
    ''' </summary>
    Public Function ReadRegisterFr(ByRef LocalDev As DeviceParams, ByVal BlockNr As UShort, ByRef BurstArr() As Byte) As Integer
        ReadRegisterFr = -3
        If LocalDev.IsConnectedByLAN Then
            ReadRegisterFr = ReadRegisterFrLAN(LocalDev, BlockNr, BurstArr)
        ElseIf LocalDev.IsConnectedByUSB Then
            ReadRegisterFr = ReadRegisterFrUSB(LocalDev, BlockNr, BurstArr)
        Else
            MsgBox("Device not connected: " & LocalDev.DevDescr)
        End If
    End Function

    ''' <summary>
    ''' Passes all arguments to the burst reader for the active link; RegData there selects the
    ''' transfer kind, not a value to write.
    ''' </summary>
    Public Function ReadRegisterBurst(ByRef LocalDev As DeviceParams, ByVal RegAddr As UShort, ByVal RegStart As UShort, ByVal RegStop As UShort, ByVal RegData As UShort, ByRef BurstArr() As UShort) As Integer
        ReadRegisterBurst = -3
        If LocalDev.IsConnectedByLAN Then
            ReadRegisterBurst = ReadRegisterBurstLAN(LocalDev, RegAddr, RegStart, RegStop, RegData, BurstArr)
        ElseIf LocalDev.IsConnectedByUSB Then
            ReadRegisterBurst = ReadRegisterBurstUSB(LocalDev, RegAddr, RegStart, RegStop, RegData, BurstArr)
        Else
            MsgBox("Device not connected: " & LocalDev.DevDescr)
        End If
    End Function

    ''' <summary>
    ''' Sends one 9-character text command: "W", three hex digits of address, four hex digits of
    ''' data and a carriage return. For example RegAddr &amp;H269 and RegData &amp;H6A88 give
    ''' "W2696A88" followed by vbCr. The command is repeated until FT_Write_String returns 0 or the
    ''' failure ladder ends with a disconnect.
    ''' </summary>
    Function WriteRegisterUSB(ByRef Dev, ByVal RegAddr, ByVal RegData) As Integer
        Dim sString As String
        Dim iBytes As Integer
        Dim ARegAddr(3) As Char
        Dim ARegData(4) As Char

        Dim i As Integer
        WriteRegisterUSB = -2

        ' Only the first three characters are sent, so an address above &HFFF is cut: &H1234
        ' formats as "1234" and the command carries "123". Data always fits in four digits because
        ' UShort tops out at FFFF.
        sString = String.Format("{0:X3}", CLng(RegAddr))
        ARegAddr = sString.ToCharArray
        sString = String.Format("{0:X4}", CLng(RegData))
        ARegData = sString.ToCharArray

        'Write W + Add1,2,3 + Data1,2,3,4 + Return
        sString = "W" & ARegAddr(0) & ARegAddr(1) & ARegAddr(2) & _
            ARegData(0) & ARegData(1) & ARegData(2) & ARegData(3) & vbCr
        i = 0
        ' Failure ladder, shared in shape by the other USB methods: after 10 failures each retry
        ' first sleeps 100 ms, after 50 each retry also disconnects and reconnects, the 81st
        ' failure adds a message box, and the 82nd disconnects and leaves the loop with the last
        ' nonzero status as the result.
        Do
            sw.Restart()
            ' A pause of 5000 Stopwatch ticks comes before every attempt, including the first, so
            ' writes sent back to back are spaced out.
            Do : Loop Until sw.ElapsedTicks >= 5000
            sw.Stop()

            WriteRegisterUSB = FT_Write_String(Dev.DevHandle, sString, 9, iBytes)

            If WriteRegisterUSB <> 0 Then
                i = i + 1
                If i > 10 Then Call Sleep(100) ' Pause 100ms
                If i > 81 Then
                    USB_Disconnect(Dev)
                    Call Sleep(200)
                    Exit Do
                End If
                If i > 80 Then
                    MsgBox("Connection to USB device '" & Dev.DevDescr & "' is lost." & vbCr &
                           "Please ensure that the device is connected and powered." & vbCr &
                           "Press OK to resume.")
                End If
                If i > 50 Then
                    USB_Disconnect(Dev)
                    Call Sleep(100)
                    USB_Connect(Dev)
                    Call Sleep(200)
                End If
                System.Windows.Forms.Application.DoEvents()
            End If
        Loop While WriteRegisterUSB <> 0

    End Function 'WriteRegisterUSB

    ''' <summary>
    ''' Sends "R", three hex address digits, "0000" and a carriage return, then waits for at least
    ''' five reply bytes and parses the first four characters as hex. Returns 0 on success; -1 when
    ''' too few bytes arrive or the reply is not hex, which also sets RegData to 0 for that attempt.
    ''' </summary>
    Public Function ReadRegisterUSB(ByRef Dev As DeviceParams, ByVal RegAddr As UShort, ByRef RegData As UShort) As Integer
        Dim Registeradd As String
        Dim iBytes As Integer
        Dim iBytesRead As Integer
        Dim ARegAddr(3) As Char
        Dim RetStr As String
        Dim i As Integer

        ReadRegisterUSB = -2

        'Convert request string
        Registeradd = String.Format("{0:X3}", RegAddr)
        ARegAddr = Registeradd.ToCharArray
        'Write R + Add1,2,3 + 0000 + Return
        Registeradd = "R" & ARegAddr(0) & ARegAddr(1) & ARegAddr(2) & "0000" & vbCr

        i = 0
        Do
            'Flush the receive queue
            sw.Restart()
            ' For 5000 Stopwatch ticks any bytes that turn up in the receive queue are purged, so
            ' a late reply to an earlier command cannot be taken as the answer to this one.
            While sw.ElapsedTicks < 5000
                ReadRegisterUSB = FT_GetQueueStatus(Dev.DevHandle, FT_RxQ_Bytes)
                If FT_RxQ_Bytes <> 0 Then
                    ReadRegisterUSB = FT_Purge(Dev.DevHandle, 3)
                End If
            End While
            sw.Stop()

            'Write string to port
            ReadRegisterUSB = FT_Write_String(Dev.DevHandle, Registeradd, 9, iBytes)

            ' FT_RxQ_Bytes is shared with the other USB readers and holds the queue count from the
            ' latest FT_GetQueueStatus call.
            If ReadRegisterUSB = 0 Then
                Dim WaitCounter As Integer = 0
                ' Up to 100001 polls, each after a 200-tick busy-wait, for at least five queued
                ' bytes.
                Do
                    sw.Restart()
                    Do : Loop Until sw.ElapsedTicks >= 200
                    sw.Stop()
                    ReadRegisterUSB = FT_GetQueueStatus(Dev.DevHandle, FT_RxQ_Bytes)
                    ' A failed status call counts as an empty queue, so the loop keeps waiting
                    ' instead of acting on a stale count.
                    If ReadRegisterUSB <> FT_OK Then FT_RxQ_Bytes = 0
                    WaitCounter = WaitCounter + 1
                Loop Until (FT_RxQ_Bytes >= 5) Or (WaitCounter > 100000)
                'Only proceed when Queue has 5 Bytes
                If (FT_RxQ_Bytes < 5) Then
                    ReadRegisterUSB = -1
                End If
            End If

            If (ReadRegisterUSB = FT_OK) And (FT_RxQ_Bytes >= 5) Then
                'Read ANSI characters from the string buffer
                RetStr = Space(FT_RxQ_Bytes + 1)
                ' The string is padded to one more than the queued byte count before
                ' FT_Read_String fills it.
                ReadRegisterUSB = FT_Read_String(Dev.DevHandle, RetStr, FT_RxQ_Bytes, iBytesRead)
                If (RetStr.Length >= 6) Then
                    ' The first four characters hold the register value in hex; a reply starting
                    ' "1A2F" gives 1*4096 + 10*256 + 2*16 + 15 = 6703.
                    RetStr = Left(RetStr, 4)
                    Try
                        ' Convert.ToInt32 throws on characters that are not hex digits, which the
                        ' Catch turns into status -1 and RegData 0.
                        RegData = Convert.ToInt32(RetStr, 16)
                    Catch ex As Exception
                        ReadRegisterUSB = -1
                        RegData = 0 ' Default value had to be written
                    End Try
                Else
                    ReadRegisterUSB = -1
                    RegData = 0 ' Default value had to be written
                End If
            End If

            ' A failed attempt goes through the same ladder as WriteRegisterUSB, so a lost device
            ' leads to up to 82 attempts, reconnects from the 51st failure on, and a final
            ' disconnect.
            If ReadRegisterUSB <> 0 Then
                i = i + 1
                If i > 10 Then Call Sleep(100) ' Pause 100ms
                If i > 81 Then
                    USB_Disconnect(Dev)
                    Call Sleep(200)
                    Exit Do
                End If
                If i > 80 Then
                    MsgBox("Connection to USB device '" & Dev.DevDescr & "' is lost." & vbCr &
                           "Please ensure that the device is connected and powered." & vbCr &
                           "Press OK to resume.")
                End If
                If i > 50 Then
                    USB_Disconnect(Dev)
                    Call Sleep(100)
                    USB_Connect(Dev)
                    Call Sleep(200)
                End If
                System.Windows.Forms.Application.DoEvents()
            End If
        Loop While ReadRegisterUSB <> 0
    End Function

    ''' <summary>
    ''' Multi-register read: one "M" command carries every address and the reply holds two bytes per
    ''' register. RegData must already be large enough, since FT_Read_Words writes into it and this
    ''' method never resizes it. Returns -2 without sending anything when the device is not marked
    ''' as connected by USB.
    ''' </summary>
    Public Function ReadRegisterUSB(ByRef Dev As DeviceParams, ByVal RegAddr() As UShort, ByRef RegData() As UShort) As Integer
        Dim BytesRead As Integer
        Dim NumRegs As Integer
        Dim Registeradd(255) As UShort

        Dim cRegisteradd(3) As Char
        Dim Registerstring As String
        Dim iBytes As Integer
        Dim iBytesRead As Integer
        Dim i As Integer
        Dim j As Integer
        Dim RetryCounter As Integer

        ReadRegisterUSB = -2

        'Convert request string
        NumRegs = RegAddr.Length
        ' The request is "M", a character whose code is the register count, then each address as a
        ' high and a low byte. For addresses &H290 and &H291 that is "M", Chr(2), Chr(2),
        ' Chr(&H90), Chr(2), Chr(&H91), and four reply bytes are expected.
        Registerstring = "M" & Chr(NumRegs)
        For i = 1 To NumRegs
            Registerstring = Registerstring & Chr(RegAddr(i - 1) >> 8)
            Registerstring = Registerstring & Chr(RegAddr(i - 1) Mod 2 ^ 8)
        Next i
        BytesRead = 2 * NumRegs
        RetryCounter = 0

        If Dev.IsConnectedByUSB Then
            Do
                Dim LocalStopWatch As New Stopwatch()
                ' The busy-wait before sending and between polls grows with the reply size, 1000
                ' ticks per expected byte: two registers give 4 bytes and 4000 ticks.
                Dim LocalwaitTime As Integer = BytesRead
                LocalStopWatch.Start()
                Do : Loop Until LocalStopWatch.ElapsedTicks >= 1000 * LocalwaitTime
                LocalStopWatch.Stop()

                'Write string to port
                ReadRegisterUSB = FT_Write_String(Dev.DevHandle, Registerstring, Registerstring.Length, iBytes)

                'Wait max. 100 loops for data ready
                If ReadRegisterUSB = 0 Then
                    j = 0
                    ' Up to 101 polls for the full reply; a queue that never reaches 2 * NumRegs
                    ' bytes gives status -1 and another trip round the retry loop.
                    Do
                        LocalStopWatch.Restart()
                        Do : Loop Until LocalStopWatch.ElapsedTicks >= 1000 * LocalwaitTime
                        LocalStopWatch.Stop()

                        ReadRegisterUSB = FT_GetQueueStatus(Dev.DevHandle, FT_RxQ_Bytes)
                        If ReadRegisterUSB <> FT_OK Then FT_RxQ_Bytes = 0
                        j = j + 1
                    Loop Until (FT_RxQ_Bytes >= BytesRead) Or (j > 100)
                    'Only proceed when Queue has expected values
                    If (FT_RxQ_Bytes < BytesRead) Then
                        ReadRegisterUSB = -1
                    End If
                End If

                ' The whole queue is read, so any extra bytes beyond 2 * NumRegs also land in
                ' RegData.
                If (ReadRegisterUSB = FT_OK) And (FT_RxQ_Bytes >= 2 * NumRegs) Then
                    ReadRegisterUSB = FT_Read_Words(Dev.DevHandle, RegData, FT_RxQ_Bytes, iBytesRead)
                End If

                If ReadRegisterUSB <> 0 Then
                    RetryCounter = RetryCounter + 1
                    If RetryCounter > 10 Then Call Sleep(100) ' Pause 100ms
                    If RetryCounter > 81 Then
                        USB_Disconnect(Dev)
                        Call Sleep(200)
                        Exit Do
                    End If
                    If RetryCounter > 80 Then
                        MsgBox("Connection to USB device '" & FT_Description & "' is lost." & vbCr &
                        "Please ensure that the device is connected and powered." & vbCr &
                        "Press OK to resume.")
                    End If
                    If RetryCounter > 50 Then
                        USB_Disconnect(Dev)
                        Call Sleep(100)
                        USB_Connect(Dev)
                        Call Sleep(200)
                    End If
                    System.Windows.Forms.Application.DoEvents()
                End If
            Loop While ReadRegisterUSB <> 0
        End If
        ' On the path where the ladder disconnects, the last nonzero status is returned; a device
        ' not connected by USB returns -2.
        Return ReadRegisterUSB
    End Function

    ''' <summary>
    ''' High-speed bulk read of NumAddr addresses starting at StartAddr; each address gives four
    ''' 16-bit words in BurstArr, so BurstArr needs at least 4 * NumAddr elements. Returns -3 after
    ''' a message box when no link is marked connected.
    ''' </summary>
    Function ReadRegisterHS(ByRef LocalDev, ByVal StartAddr, ByVal NumAddr, ByRef BurstArr)
        Dim RetInt As Integer = -3
        If LocalDev.IsConnectedByLAN Then
            RetInt = ReadRegisterHSLAN(LocalDev, StartAddr, NumAddr, BurstArr)
        ElseIf LocalDev.IsConnectedByUSB Then
            RetInt = ReadRegisterHSUSB(LocalDev, StartAddr, NumAddr, BurstArr)
        Else
            MsgBox("Device not connected: " & LocalDev.DevDescr)
        End If
        Return RetInt
    End Function

    ''' <summary>
    ''' Splits the read into chunks of at most 32768 addresses, each fetched by
    ''' ReadRegisterHSLAN_requestpackets into an 8-byte-per-address buffer, then unpacks the bytes
    ''' into words. RetInt is overwritten by each chunk, so the returned status is that of the last
    ''' chunk.
    ''' </summary>
    Private Function ReadRegisterHSLAN(ByRef Dev, ByVal StartAddr, ByVal NumAddr, ByRef BurstArr)
        Dim RetInt As Integer = -2
        Dim AllBytesRead As Integer = 0
        Dim BufferArr(262143) As Byte
        Dim BytesToRead As Integer
        Dim j As Integer

        While (AllBytesRead < NumAddr)
            ' For NumAddr 40000 the first chunk covers 32768 addresses and the second 7232;
            ' BufferArr holds 262144 bytes, which is exactly 32768 * 8.
            BytesToRead = Math.Min(32768, NumAddr - AllBytesRead)

            RetInt = ReadRegisterHSLAN_requestpackets(Dev, CUInt(StartAddr + AllBytesRead), BytesToRead, BufferArr)

            For j = 0 To BytesToRead - 1
                ' Byte pairs are big-endian here: bytes 8j and 8j+1 give word 4j of the chunk,
                ' high byte first, and the chunk's words start at 4 * AllBytesRead in BurstArr.
                BurstArr(4 * AllBytesRead + 4 * j) = BufferArr(8 * j) * 2 ^ 8 + BufferArr(8 * j + 1)
                BurstArr(4 * AllBytesRead + 4 * j + 1) = BufferArr(8 * j + 2) * 2 ^ 8 + BufferArr(8 * j + 3)
                BurstArr(4 * AllBytesRead + 4 * j + 2) = BufferArr(8 * j + 4) * 2 ^ 8 + BufferArr(8 * j + 5)
                BurstArr(4 * AllBytesRead + 4 * j + 3) = BufferArr(8 * j + 6) * 2 ^ 8 + BufferArr(8 * j + 7)
            Next j
            'Increment AllBytesRead
            AllBytesRead = AllBytesRead + BytesToRead

        End While
        Return RetInt
    End Function

    ''' <summary>
    ''' Sends four 5-byte write commands in one packet, then gathers reply bytes into Res until
    ''' PacketsinthisSequence * 8 bytes have arrived or about 2000 ms of waiting is used up. Returns
    ''' 1 when everything arrived and -1 otherwise.
    ''' </summary>
    Private Function ReadRegisterHSLAN_requestpackets(ByRef Dev, ByVal startaddrseq, ByVal PacketsinthisSequence, ByRef Res)
        Dim BufferArr(65535) As Byte
        Dim RetInt As Integer = -1
        Dim ColumnBits As Integer = 4
        Dim MessagesSent As Integer = 0
        Dim BytesRead As Integer = 0

        Dim ScanNumberReg As UShort = 617
        Dim RowIncReg As UShort = 618
        Dim ColumnIncReg As UShort = 619
        Dim ConsecutiveReadsReg As UShort = 616
        ' Registers 616 to 619 are &H268 to &H26B, the same set the USB path uses. For
        ' startaddrseq &H12345 and 32768 packets: &H269 gets &H2345, &H26A gets 1 + 4 * 4096 =
        ' &H4001, and &H26B gets 32768 / 16 = 2048.
        Dim StartRowReg As UShort = startaddrseq And &HFFFF
        Dim StartScanReg As UShort = CUShort(startaddrseq >> 16) + ColumnBits * 2 ^ 12
        Dim NumberColReg As UShort = PacketsinthisSequence / (2 ^ ColumnBits)
        Dim ConsecutiveReadsCount As UShort = &H997E
        Dim sReadHSQuery As Byte()

        ' Each group of five bytes is 87 (the character code of "W", the write command) followed
        ' by the register and value, high byte first. &H268 is written last, after the three
        ' set-up registers.
        sReadHSQuery = New Byte() {87, ScanNumberReg >> 8, ScanNumberReg Mod 2 ^ 8, StartRowReg >> 8, StartRowReg Mod 2 ^ 8,
                                   87, RowIncReg >> 8, RowIncReg Mod 2 ^ 8, StartScanReg >> 8, StartScanReg Mod 2 ^ 8,
                                   87, ColumnIncReg >> 8, ColumnIncReg Mod 2 ^ 8, NumberColReg >> 8, NumberColReg Mod 2 ^ 8,
                                   87, ConsecutiveReadsReg >> 8, ConsecutiveReadsReg Mod 2 ^ 8, ConsecutiveReadsCount >> 8, ConsecutiveReadsCount Mod 2 ^ 8}

        RetInt = Dev.DevSocket.Send(sReadHSQuery)
        RetInt = 1
        Dim starttime As Date = Now
        Dim WaitCounter As Integer = 0
        ' WaitCounter counts 1 ms sleeps over the whole receive and is never reset, so the 2000
        ' limit bounds the total waiting time, not the gap between packets.
        While (MessagesSent < PacketsinthisSequence * 8) And (WaitCounter < 2000)
            While (Dev.DevSocket.Available = 0) And (WaitCounter < 2000)
                WaitCounter = WaitCounter + 1
                Sleep(1)
            End While

            BytesRead = 0
            If (Dev.DevSocket.Available > 0) Then
                BytesRead = Dev.DevSocket.Receive(BufferArr)
                RetInt = 1
            End If

            ' Each Receive can return only part of the data, so the bytes are appended at offset
            ' MessagesSent; a pass that received nothing copies zero bytes.
            Array.Copy(BufferArr, 0, Res, MessagesSent, BytesRead) 'Copy raw data to result array
            MessagesSent = MessagesSent + BytesRead
        End While
        ' Data that did not all arrive within the wait budget is a failed read.
        If MessagesSent < PacketsinthisSequence * 8 Then RetInt = -1

        Dim ende As Date = Now
        Dim ElapsedTime As TimeSpan = TimeSpan.FromTicks(ende.Ticks - starttime.Ticks)

        Return RetInt
    End Function

    ''' <summary>
    ''' Reads up to 8192 addresses in one transfer: the start address and count are written and
    ''' checked by read-back, the command &amp;H997D starts the transfer, and exactly 8 bytes per
    ''' address must then be queued before they are read. Retries follow the USB failure ladder and
    ''' stop once the device is no longer marked as connected by USB.
    ''' </summary>
    Private Function ReadRegisterHSUSB(ByRef Dev, ByVal StartAddr, ByVal NumAddr, ByRef BurstArr)
        Dim RetInt As Integer = -2
        Dim BufferArr(65535) As Byte
        ' Each address gives 8 bytes and the buffer holds 65536, so NumAddr 10000 is cut to 65536
        ' bytes and AllBytesRead becomes 8192, the number of addresses written to &H26B.
        Dim BytesToRead As Integer = Math.Min(65536, NumAddr * 4 * 2)
        Dim AllBytesRead As Integer = BytesToRead / 4 / 2
        Dim BytesWritten As Integer = 0
        Dim TotalBytesRead As Integer
        Dim BytesRead As Integer
        Dim j As UShort
        Dim AddrLow As UShort
        Dim AddrHigh As UShort
        Dim QueueBytes As Integer
        Dim l As Integer
        Dim k As Integer
        Dim iBytesRead As Integer

        Do
            TotalBytesRead = 0
            BytesRead = 0
            RetInt = 0
            Dim starttime As Date = Now
            Dim lasttime As Date = Now
            While (TotalBytesRead < BytesToRead) And (RetInt = FT_OK) And (BytesRead < 1000)
                RetInt = FT_Purge(Dev.DevHandle, 3)

                'Write lower part of start address
                j = 0
                ' The start address is split into two 16-bit halves: &H12345 gives &H2345 for
                ' &H269 and 1 for &H26A.
                AddrLow = StartAddr Mod 2 ^ 16
                ' Each address register is written and read back until the value matches, or
                ' until the read back fails.
                Do
                    RetInt = WriteRegister(Dev, &H269, AddrLow)
                    RetInt = ReadRegister(Dev, &H269, j)
                Loop Until j = AddrLow Or RetInt <> FT_OK

                'Write upper part of start address
                j = 0
                AddrHigh = StartAddr >> 16
                Do
                    RetInt = WriteRegister(Dev, &H26A, AddrHigh)
                    RetInt = ReadRegister(Dev, &H26A, j)
                Loop Until j = AddrHigh Or RetInt <> FT_OK

                'Write number of Registers to read
                j = 0
                Do
                    ' Despite its name AllBytesRead here holds the number of addresses to
                    ' transfer, not a byte count.
                    RetInt = WriteRegister(Dev, &H26B, AllBytesRead)
                    RetInt = ReadRegister(Dev, &H26B, j)
                Loop Until j = AllBytesRead Or RetInt <> FT_OK

                'Start transfer
                RetInt = WriteRegister(Dev, &H268, &H997D)

                'Wait for data ready
                QueueBytes = 0
                l = 0
                ' Up to 20000 queue polls with no pause between them; a failed status call leaves
                ' RetInt nonzero and stops further polling.
                While (QueueBytes < BytesToRead) And (l < 20000)
                    l = l + 1
                    If RetInt = FT_OK Then
                        RetInt = FT_GetQueueStatus(Dev.DevHandle, QueueBytes)
                    End If
                End While
                ' Data is read only when the queue holds exactly the expected count; a short or
                ' overfull queue leaves TotalBytesRead unchanged, so the next attempt purges and
                ' sends the request again.
                If QueueBytes = BytesToRead Then
                    'Data ready: readout
                    RetInt = FT_Read_Bytes(Dev.DevHandle, BufferArr, QueueBytes, iBytesRead)
                    If (RetInt = FT_OK) Then
                        For k = 0 To QueueBytes / 8 - 1
                            ' Unlike the LAN path, byte pairs are little-endian here:
                            ' BufferArr(8k) is the low byte and BufferArr(8k + 1) the high byte of
                            ' word 4k.
                            BurstArr(TotalBytesRead / 8 + 4 * k) = BufferArr(8 * k) + BufferArr(8 * k + 1) * 2 ^ 8
                            BurstArr(TotalBytesRead / 8 + 4 * k + 1) = BufferArr(8 * k + 2) + BufferArr(8 * k + 3) * 2 ^ 8
                            BurstArr(TotalBytesRead / 8 + 4 * k + 2) = BufferArr(8 * k + 4) + BufferArr(8 * k + 5) * 2 ^ 8
                            BurstArr(TotalBytesRead / 8 + 4 * k + 3) = BufferArr(8 * k + 6) + BufferArr(8 * k + 7) * 2 ^ 8
                        Next k
                        TotalBytesRead = TotalBytesRead + QueueBytes
                    End If
                End If
                BytesRead = BytesRead + 1
            End While
            ' After 1000 request attempts without a complete transfer a timestamped entry is
            ' written to the log file and the pass ends.
            If (BytesRead >= 1000) Then
                Form1.AddToLogFile(Form1.LOGFILE_FULLPATHNAME, vbCr & System.DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss") & vbCr)
                Form1.AddToLogFile(Form1.LOGFILE_FULLPATHNAME, "ReadRegisterHS: Max. sequences reached during transfer of " & Form1.System_Filename & vbCr)
            End If
            Dim ende As Date = Now
            ' A failed pass runs the same ladder as the other USB readers; once USB_Disconnect
            ' clears IsConnectedByUSB, the loop condition also ends the retries.
            If RetInt <> 0 Then
                BytesWritten = BytesWritten + 1
                If BytesWritten > 10 Then Call Sleep(100) ' Pause 100ms
                If BytesWritten > 81 Then
                    USB_Disconnect(Dev)
                    Call Sleep(200)
                    Exit Do
                End If
                If BytesWritten > 80 Then
                    MsgBox("Connection to USB device '" & Dev.DevDescr & "' is lost." & vbCr &
                           "Please ensure that the device is connected and powered." & vbCr &
                           "Press OK to resume.")
                End If
                ' Past 50 failures each retry reconnects first; a device that is gone ends the
                ' retries.
                If BytesWritten > 50 Then
                    USB_Disconnect(Dev)
                    Call Sleep(100)
                    USB_Connect(Dev)
                    Call Sleep(200)
                End If
                System.Windows.Forms.Application.DoEvents()
            End If

        Loop While RetInt <> 0 And Dev.IsConnectedByUSB
        Return RetInt
    End Function

    ''' <summary>
    ''' Burst read over LAN: writes RegStart to &amp;H269 and RegStop to &amp;H26B, starts the
    ''' transfer chosen by RegData, and reads 2 bytes per register into BurstArr. Returns 1 on
    ''' success, or -2 when 11 passes of up to 1000 attempts each all fail.
    ''' </summary>
    Function ReadRegisterBurstLAN(ByRef Dev, ByVal RegAddr, ByVal RegStart, ByVal RegStop, ByVal RegData, ByRef BurstArr)
        Dim RetInt As Integer = -2
        ' RegStart 0 and RegStop 1023 give 2048 bytes; a single Receive fills at most the
        ' 4096-byte buffer, so one burst covers at most 2048 registers.
        Dim BytesToRead As Integer = (RegStop - RegStart + 1) * 2
        Dim BufferArr(4095) As Byte
        Dim MessagesSent As Integer = 0
        Dim AllBytesRead As Integer
        Dim BytesRead As Integer
        Dim WaitCounter As Integer

        Do
            AllBytesRead = 0
            BytesRead = 0
            Dim starttime As Date = Now
            Dim lasttime As Date = Now
            While (AllBytesRead < BytesToRead) And (BytesRead < 1000)
                ' Leftover bytes from an earlier request are read and dropped before the next
                ' request, so they cannot be taken as this burst's data.
                If (Dev.DevSocket.Available > 0) Then
                    Dev.DevSocket.Receive(BufferArr)
                End If

                'Set register start and stop address
                WriteRegisterLAN(Dev, &H269, RegStart)
                Sleep(10)
                WriteRegisterLAN(Dev, &H26B, RegStop)
                Sleep(10)
                'Start transfer
                If RegData = &H2E7 Then 'Grid
                    ' Only RegData &H2E7 or &H2E5 sends a start command; any other value sends
                    ' none, so the wait below can only time out.
                    WriteRegisterLAN(Dev, &H268, &H6A8B)
                ElseIf RegData = &H2E5 Then 'Image
                    WriteRegisterLAN(Dev, &H268, &H6A8C)
                End If

                ' Up to 2000 waits of 1 ms for the whole burst to be buffered on the socket.
                WaitCounter = 0
                'Wait max. 2000 loops for data ready
                While (Dev.DevSocket.Available < BytesToRead) And (WaitCounter < 2000)
                    WaitCounter = WaitCounter + 1
                    Sleep(1)
                End While
                ' Words are little-endian: BufferArr(2i) is the low byte and BufferArr(2i + 1) the
                ' high byte of register RegStart + i.
                If Dev.DevSocket.Available >= BytesToRead Then 'Data ready: readout
                    AllBytesRead = Dev.DevSocket.Receive(BufferArr)
                    For i As Integer = 0 To RegStop - RegStart
                        BurstArr(i) = BufferArr(2 * i) + BufferArr(2 * i + 1) * 2 ^ 8
                    Next i
                    RetInt = 1
                End If
                BytesRead = BytesRead + 1
            End While
            If (BytesRead >= 1000) Then
                Form1.AddToLogFile(Form1.LOGFILE_FULLPATHNAME, vbCr & System.DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss") & vbCr)
                Form1.AddToLogFile(Form1.LOGFILE_FULLPATHNAME, "ReadRegisterBurst: Max. sequences reached during transfer of Frame" & vbCr)
            End If
            Dim ende As Date = Now
            ' After a failed pass the counter rises; the 11th failure leaves the loop and returns
            ' the last status.
            If RetInt <> 1 Then
                MessagesSent = MessagesSent + 1
                If MessagesSent > 10 Then Exit Do
                System.Windows.Forms.Application.DoEvents()
            End If
        Loop While RetInt <> 1
        Return RetInt
    End Function

    ''' <summary>
    ''' Burst read over USB: four "Y" commands carry RegAddr, RegStart, RegStop and RegData in
    ''' fields 000 to 003, then 16-bit words are read into BurstArr until RegStop - RegStart + 1
    ''' words have arrived or the queue runs dry. Each later command is sent only if the one before
    ''' it returned 0.
    ''' </summary>
    Function ReadRegisterBurstUSB(ByRef Dev, ByVal RegAddr, ByVal RegStart, ByVal RegStop, ByVal RegData, ByRef BurstArr)
        Dim RetInt As Integer = -2
        Dim sString As String
        Dim iBytes As Integer
        Dim ARegAddr(4) As Char
        Dim b_prefix As Char = "Y"c
        Dim BytesRead As Integer = 0
        Dim RetryCounter As Integer
        Dim iBytesRead As Integer

        Do
            sString = String.Format("{0:X4}", CLng(RegAddr))
            ARegAddr = sString.ToCharArray
            'Write Y + 000 + Data1,2,3,4 + Return
            sString = b_prefix & "000" & ARegAddr(0) & ARegAddr(1) & ARegAddr(2) & ARegAddr(3) & vbCr
            ' RegAddr &H2E7 gives the command "Y00002E7" followed by vbCr, nine characters in all.
            RetInt = FT_Write_String(Dev.DevHandle, sString, 9, iBytes)

            sString = String.Format("{0:X4}", CLng(RegStart))
            ARegAddr = sString.ToCharArray
            'Write Y + 001 + Data1,2,3,4 + Return
            sString = b_prefix & "001" & ARegAddr(0) & ARegAddr(1) & ARegAddr(2) & ARegAddr(3) & vbCr
            If RetInt = 0 Then
                RetInt = FT_Write_String(Dev.DevHandle, sString, 9, iBytes)
            End If

            sString = String.Format("{0:X4}", CLng(RegStop))
            ARegAddr = sString.ToCharArray
            'Write Y + 002 + Data1,2,3,4 + Return
            sString = b_prefix & "002" & ARegAddr(0) & ARegAddr(1) & ARegAddr(2) & ARegAddr(3) & vbCr
            If RetInt = 0 Then
                RetInt = FT_Write_String(Dev.DevHandle, sString, 9, iBytes)
            End If

            sString = String.Format("{0:X4}", CLng(RegData))
            ARegAddr = sString.ToCharArray
            'Write Y + 003 + Data1,2,3,4 + Return
            sString = b_prefix & "003" & ARegAddr(0) & ARegAddr(1) & ARegAddr(2) & ARegAddr(3) & vbCr
            If RetInt = 0 Then
                RetInt = FT_Write_String(Dev.DevHandle, sString, 9, iBytes)
            End If
            RetryCounter = 0
            Dim inBuffer(100) As Byte
            Dim OutBuffer(1024) As UShort
            Dim QueueBytes As Integer = 0
            Dim Burstcounter As Integer = 0
            Dim BytesToRead As Integer = 2
            If RetInt = FT_OK Then
                Dim FT_All_BytesRead As Boolean = False
                While (Burstcounter < RegStop - RegStart + 1) And (FT_All_BytesRead = False)
                    If RetInt = FT_OK Then
                        'Wait max. 100 loops for data ready
                        RetryCounter = 0
                        ' Up to about 101 polls, each after a 1 ms sleep, for at least one word; a
                        ' queue with fewer than 5 bytes then marks the attempt -1.
                        Do
                            Sleep(1)
                            RetInt = FT_GetQueueStatus(Dev.DevHandle, FT_RxQ_Bytes)
                            If RetInt <> FT_OK Then FT_RxQ_Bytes = 0
                            RetryCounter = RetryCounter + 1
                        Loop Until (FT_RxQ_Bytes >= BytesToRead) Or (RetryCounter > 100)
                        'Only proceed when Queue has expected values
                        If (FT_RxQ_Bytes < 5) Then
                            RetInt = -1
                        End If
                    End If
                    QueueBytes = FT_RxQ_Bytes
                    ' Fewer than one word queued means the device has nothing more to send, which
                    ' ends the outer read loop after this pass.
                    If QueueBytes < BytesToRead Then FT_All_BytesRead = True
                    Do
                        ' The queued count is rounded down to whole words: 1001 bytes give
                        ' SizeFactor 500, and 1000 bytes are requested from FT_Read_Words.
                        Dim SizeFactor As Integer = Math.Floor((QueueBytes / BytesToRead))
                        QueueBytes = BytesToRead * SizeFactor
                        ' OutBuffer starts with 1025 elements, so it is only resized for larger
                        ' reads.
                        If SizeFactor > 1024 Then Array.Resize(OutBuffer, SizeFactor)
                        RetInt = FT_Read_Words(Dev.DevHandle, OutBuffer, QueueBytes, iBytesRead)
                        If RetInt = FT_OK Then
                            Array.Copy(OutBuffer, 0, BurstArr, Burstcounter, SizeFactor) 'Copy raw data to result array
                            Burstcounter = Burstcounter + SizeFactor
                            QueueBytes = QueueBytes - (2 * iBytesRead)
                        Else
                            QueueBytes = 0
                        End If
                    Loop While QueueBytes >= BytesToRead
                End While

            End If

            ' Any nonzero status, including a short first reply, repeats all four "Y" commands
            ' through the USB failure ladder.
            If RetInt <> 0 Then
                BytesRead = BytesRead + 1
                If BytesRead > 10 Then Call Sleep(100) ' Pause 100ms
                If BytesRead > 81 Then
                    USB_Disconnect(Dev)
                    Call Sleep(200)
                    Exit Do
                End If
                If BytesRead > 80 Then
                    MsgBox("Connection to USB device '" & FT_Description & "' is lost." & vbCr &
                           "Please ensure that the device is connected and powered." & vbCr &
                           "Press OK to resume.")
                End If
                If BytesRead > 50 Then
                    USB_Disconnect(Dev)
                    Call Sleep(100)
                    USB_Connect(Dev)
                    Call Sleep(200)
                End If
                System.Windows.Forms.Application.DoEvents()
            End If
        Loop While RetInt <> 0
        Return RetInt
    End Function

    ''' <summary>
    ''' Block read over USB: writes BlockNr to &amp;H269 and the command &amp;H6A88 to &amp;H268,
    ''' then copies exactly 4096 raw bytes into BurstArr. BurstArr must already hold at least 4096
    ''' bytes. Returns 0 on success and -1 once 10 requests have been sent.
    ''' </summary>
    Public Function ReadRegisterFrUSB(ByRef Dev, ByVal BlockNr, ByRef BurstArr)
        Dim RetStatus As Integer = -2
        Dim BufferArr(65535) As Byte
        Dim BlockSize As Integer = 2048
        ' 2048 two-byte values give 4096 bytes, well under the 65536 cap.
        Dim BytesToRead As Integer = Math.Min(65536, BlockSize * 1 * 2)
        Dim AllBytesRead As Integer = BytesToRead / 1 / 2
        Dim BytesWritten As Integer = 0
        Dim BytesRead As Integer = 0
        Dim i As Integer
        Dim RetInt As Integer
        Dim InBytes As Integer

        Do
            i = 0
            RetStatus = 0
            Dim starttime As Date = Now
            Dim lasttime As Date = Now
            ' BytesRead counts request attempts over the whole call and is never reset by the
            ' outer loop, so at most 10 requests are sent per call.
            While (i < BytesToRead) And (RetStatus = FT_OK) And (BytesRead < 10)
                BytesRead = BytesRead + 1
                ' The purge clears stale bytes before the request, because the readout below needs
                ' the queue count to match the block size exactly.
                RetStatus = FT_Purge(Dev.DevHandle, 3)

                'Write block number and start transfer
                RetInt = WriteRegister(Dev, &H269, BlockNr)
                RetStatus = RetInt

                RetInt = WriteRegister(Dev, &H268, &H6A88)
                RetStatus = RetInt

                'Wait for Receiving completed
                Dim BlackRefbytes As Integer = 0
                Dim Waitcounter As Integer = 0
                ' Up to 200 waits of 5000 Stopwatch ticks each for 4096 bytes to be queued.
                While (BlackRefbytes < BytesToRead) And (Waitcounter < 200)
                    sw.Restart()
                    Do : Loop Until sw.ElapsedTicks >= 5000
                    sw.Stop()
                    Waitcounter = Waitcounter + 1

                    If RetStatus = FT_OK Then
                        RetStatus = FT_GetQueueStatus(Dev.DevHandle, BlackRefbytes)
                    End If
                End While

                ' Only an exact match of 4096 bytes is read; any other count leads to another
                ' request while attempts remain.
                If BlackRefbytes = BytesToRead Then
                    'Data ready: readout and copy data to result array
                    RetStatus = FT_Read_Bytes(Dev.DevHandle, BufferArr, BlackRefbytes, InBytes)

                    If (RetStatus = FT_OK) Then
                        Array.Copy(BufferArr, 0, BurstArr, i, BlackRefbytes) 'Copy raw data to result array
                        i = i + BlackRefbytes
                    End If
                End If
            End While

            If BytesRead >= 10 Then
                Form1.AddToLogFile(Form1.LOGFILE_FULLPATHNAME, vbCr & System.DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss") & vbCr)
                Form1.AddToLogFile(Form1.LOGFILE_FULLPATHNAME, "ReadRegisterHS: Max. sequences reached during transfer of Frame" & vbCr)
            End If

            Dim ende As Date = Now
            If RetStatus <> 0 Then
                BytesWritten = BytesWritten + 1
                If BytesWritten > 10 Then Call Sleep(100) ' Pause 100ms
                If BytesWritten > 81 Then
                    USB_Disconnect(Dev)
                    Call Sleep(200)
                    Exit Do
                End If
                If BytesWritten > 80 Then
                    MsgBox("Connection to USB device '" & FT_Description & "' is lost." & vbCr &
                           "Please ensure that the device is connected and powered." & vbCr &
                           "Press OK to resume.")
                End If
                If BytesWritten > 50 Then
                    USB_Disconnect(Dev)
                    Call Sleep(100)
                    USB_Connect(Dev)
                    Call Sleep(200)
                    ' Past 50 failures the status is cleared after the reconnect, which ends the
                    ' loop as a success.
                    RetStatus = 0
                End If
                System.Windows.Forms.Application.DoEvents()
            End If
        Loop Until (RetStatus = 0) Or (BytesRead >= 10)
        ' Reaching 10 attempts always returns -1, whatever the last attempt's status was.
        If BytesRead >= 10 Then RetStatus = -1
        Return RetStatus
    End Function

    ''' <summary>
    ''' Marks the device disconnected first, so dispatchers reject further calls, then resets the UI
    ''' controls that belong to the device's description prefix and closes the USB handle. A "PM"
    ''' device also disables its tabs, control group and tools menu.
    ''' </summary>
    Public Sub USB_Disconnect(ByRef Dev As DeviceParams)
        Dim RetInt As Integer = -2
        Dev.IsConnectedByUSB = False
        If Dev.DevDescr.StartsWith("EPS") Then
            Form1.Button_EPS_Refresh.Enabled = True
            Form1.ComboBox_EPS_List.Enabled = True
            Form1.GroupBox_PDL.Enabled = False
            Form1.GroupBox_Mueller.Enabled = False
            Form1.Button_EPS_Connect.Text = "Connect"
        End If
        If Dev.DevDescr.StartsWith("LU") Then
            SweepLU1000.Button_LU_Refresh.Enabled = True
            SweepLU1000.ComboBox_LU_List.Enabled = True
            SweepLU1000.Button_LU_Connect.Text = "Connect"
        End If
        ' The handle is closed only after a 500 ms pause; FT_Close is then tried up to 11 times
        ' until it returns FT_OK.
        Call Sleep(500)
        Dim i As Integer = 0
        Do
            RetInt = FT_Close(Dev.DevHandle)
            i = i + 1
        Loop Until (RetInt = FT_OK) Or (i > 10)
        If Dev.DevDescr.StartsWith("PM") Then
            Form1.Label_Connected.Text = "Disconnected"
            Form1.TabControl1.TabPages.Item(0).Enabled = False
            Form1.TabControl1.TabPages.Item(1).Enabled = False
            Form1.TabControl1.TabPages.Item(2).Enabled = False
            Form1.TabControl1.TabPages.Item(3).Enabled = False
            Form1.TabControl1.TabPages.Item(4).Enabled = False
            Try
                ' The sixth tab is optional; the Try absorbs the exception raised when TabPages
                ' has no item 5.
                Form1.TabControl1.TabPages.Item(5).Enabled = False
            Catch ex As Exception
            End Try
            Form1.GroupBoxControls.Enabled = False
            Form1.ToolsToolStripMenuItem.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The device is marked connected and 1 is returned only when FT_Connect reports FT_OK; else 0
    ''' is returned. USBLogString records which setup step failed.
    ''' </summary>
    Public Function USB_Connect(ByRef Dev As DeviceParams)
        USB_Connect = 0
        ' LogString is rebuilt on each call; FT_Connect copies it into USBLogString before adding
        ' one line per setup step.
        Form1.LogString = "USB_Connect called at " & System.DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss") & vbCr
        Form1.LogString = Form1.LogString & "USB_Description = " & Dev.DevDescr & vbCr
        If FT_Connect(Dev.DevHandle, Dev.DevDescr) <> FT_OK Then Exit Function
        Dev.IsConnectedByUSB = True
        If Dev.DevDescr.StartsWith("PM") Then
            Form1.Label_Connected.Text = "Connected"
            Form1.TabControl1.TabPages.Item(0).Enabled = True
            Form1.TabControl1.TabPages.Item(1).Enabled = True
            Form1.TabControl1.TabPages.Item(2).Enabled = True
            Form1.TabControl1.TabPages.Item(3).Enabled = True
            Form1.TabControl1.TabPages.Item(4).Enabled = True
            Try
                Form1.TabControl1.TabPages.Item(5).Enabled = True
            Catch ex As Exception
            End Try
            Form1.GroupBoxControls.Enabled = True
            Form1.ToolsToolStripMenuItem.Enabled = True
        End If
        USB_Connect = 1
        If Form1.DebugMode Then
            MsgBox(vbCr & Form1.USBLogString & vbCr)
        End If
    End Function

    ''' <summary>
    ''' Each setup step runs only if the previous one returned FT_OK. The first failure is logged,
    ''' all later steps are skipped and its status is returned.
    ''' </summary>
    Public Function FT_Connect(ByRef USB_Handle As Integer, ByRef FT_Description As String)
        Dim RetInt As Integer = -2
        Form1.USBLogString = Form1.LogString
        ' USB_Handle is passed by reference and receives the handle from FT_OpenByDescription;
        ' each later step uses that handle.
        RetInt = FT_OpenByDescription(FT_Description, 2, USB_Handle)
        If RetInt <> FT_OK Then
            Form1.USBLogString = Form1.USBLogString & "FT_OpenByDescription failed with error code " & RetInt & vbCr
        Else
            Form1.USBLogString = Form1.USBLogString & "FT_OpenByDescription OK" & vbCr
            Form1.USBLogString = Form1.USBLogString & "USB_Handle = " & USB_Handle & vbCr
            RetInt = FT_ResetDevice(USB_Handle)
            If RetInt <> FT_OK Then
                Form1.USBLogString = Form1.USBLogString & "FT_ResetDevice failed with error code " & RetInt & vbCr
            Else
                Form1.USBLogString = Form1.USBLogString & "FT_ResetDevice OK" & vbCr
                RetInt = FT_Purge(USB_Handle, 3)
                If RetInt <> FT_OK Then
                    Form1.USBLogString = Form1.USBLogString & "FT_Purge failed with error code " & RetInt & vbCr
                Else
                    Form1.USBLogString = Form1.USBLogString & "FT_Purge OK" & vbCr
                    ' Descriptions starting with "PM" get a baud rate of 12000000, all others
                    ' 230400.
                    If FT_Description.StartsWith("PM") Then
                        RetInt = FT_SetBaudRate(USB_Handle, 12000000)
                    Else
                        RetInt = FT_SetBaudRate(USB_Handle, 230400)
                    End If
                    If RetInt <> FT_OK Then
                        Form1.USBLogString = Form1.USBLogString & "FT_SetBaudRate failed with error code " & RetInt & vbCr
                    Else
                        Form1.USBLogString = Form1.USBLogString & "FT_SetBaudRate OK" & vbCr
                        RetInt = FT_SetDataCharacteristics(USB_Handle, 8, 0, 0)
                        If RetInt <> FT_OK Then
                            Form1.USBLogString = Form1.USBLogString & "FT_SetDataCharacteristics failed with error code " & RetInt & vbCr
                        Else
                            Form1.USBLogString = Form1.USBLogString & "FT_SetDataCharacteristics OK" & vbCr
                            RetInt = FT_SetFlowControl(USB_Handle, &H100, 0, 0)
                            If RetInt <> FT_OK Then
                                Form1.USBLogString = Form1.USBLogString & "FT_SetFlowControl failed with error code " & RetInt & vbCr
                            Else
                                Form1.USBLogString = Form1.USBLogString & "FT_SetFlowControl OK" & vbCr
                                RetInt = FT_SetRts(USB_Handle)
                                If RetInt <> FT_OK Then
                                    Form1.USBLogString = Form1.USBLogString & "FT_SetRts failed with error code " & RetInt & vbCr
                                Else
                                    Form1.USBLogString = Form1.USBLogString & "FT_SetRts OK" & vbCr
                                    RetInt = FT_SetDtr(USB_Handle)
                                    If RetInt <> FT_OK Then
                                        Form1.USBLogString = Form1.USBLogString & "FT_SetDtr failed with error code " & RetInt & vbCr
                                    Else
                                        Form1.USBLogString = Form1.USBLogString & "FT_SetDtr OK" & vbCr
                                        RetInt = FT_SetLatencyTimer(USB_Handle, 2)
                                        If RetInt <> FT_OK Then
                                            Form1.USBLogString = Form1.USBLogString & "FT_SetLatencyTimer failed with error code " & RetInt & vbCr
                                        Else
                                            Form1.USBLogString = Form1.USBLogString & "FT_SetLatencyTimer OK" & vbCr
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Return RetInt
    End Function

    ''' <summary>
    ''' Retries FT_GetQueueStatus until it returns FT_OK. From the 11th failure on, each failure
    ''' also disconnects and reconnects; past 100 failures it shows the error code and returns 0.
    ''' Returns 1 as soon as a status call succeeds.
    ''' </summary>
    Private Function GetQueueStatus(ByRef Dev As DeviceParams, ByRef FT_RxQ_Bytes As Integer)
        Dim Readretry As Integer

        FT_Status = -1
        While FT_Status <> FT_OK
            FT_Status = FT_GetQueueStatus(Dev.DevHandle, FT_RxQ_Bytes)
            If FT_Status <> FT_OK Then Readretry = Readretry + 1
            If Readretry > 10 Then
                USB_Disconnect(Dev)
                Call Sleep(100)
                USB_Connect(Dev)
                Call Sleep(100)
            End If
            If Readretry > 100 Then
                MsgBox("Error at FT_GetQueueStatus." & vbCr & "Errorcode " & FT_Status)
                Return 0
            End If
        End While
        Return 1

    End Function

    ''' <summary>
    ''' Sends REQ and receives one reply into ANS, returning the number of bytes received. A failed
    ''' send still attempts the receive, and a failed receive leaves the result at 0, so callers see
    ''' a lost connection only as a zero or short byte count.
    ''' </summary>
    Public Function ReadRegisterLAN_RAW(ByRef LocalSocket As Socket, ByVal REQ() As Byte, ByRef ANS() As Byte) As Integer
        Try
            LocalSocket.Send(REQ)
        Catch ex As Exception
        End Try

        Try
            ReadRegisterLAN_RAW = LocalSocket.Receive(ANS)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Reads one register with a 3-byte request, 82 (the character code of "R") then the address
    ''' high and low byte: &amp;H285 gives {82, 2, &amp;H85}. Returns the byte count; fewer than 2
    ''' bytes set RegData to 0.
    ''' </summary>
    Public Function ReadRegisterLAN(ByRef Dev As DeviceParams, ByVal RegAddr As UInt16, ByRef RegData As UInt16) As Integer
        Dim sRequest() As Byte
        Dim sRegister(1023) As Byte

        'Format: RegAddr
        'Format: sRegister(0)*2^8 + sRegister(1)

        'Convert request string
        sRequest = New Byte() {82, RegAddr >> 8, RegAddr Mod 2 ^ 8}

        ReadRegisterLAN = ReadRegisterLAN_RAW(Dev.DevSocket, sRequest, sRegister)
        If ReadRegisterLAN >= 2 Then
            RegData = CUShort(sRegister(0) * 2 ^ 8) + sRegister(1)
        Else
            'No connection or wrong answer length: reset Data
            RegData = 0
        End If
    End Function

    ''' <summary>
    ''' Multi-register read with one "M" request; the reply has two big-endian bytes per register.
    ''' Both branches leave the function result at 0, so callers can tell success only from
    ''' RegData's contents and length.
    ''' </summary>
    Public Function ReadRegisterLAN(ByRef Dev As DeviceParams, ByVal RegAddr() As UInt16, ByRef RegData() As UInt16) As Integer
        Dim sRequest() As Byte
        Dim sRegister(1023) As Byte
        Dim ReadBytes As Integer
        Dim NumRegs As Integer = RegAddr.Length
        Dim ix As Integer

        'Format: Register1, Register2, etc.
        'Format of request: 
        'Byte1: M (=Multiread), Byte2: Number of registers
        'Byte3-4: Address1, etc.
        'Format of result:
        'Byte(2n)*2^8 + Byte(2n+1)

        'Convert request string
        ReDim sRequest(2 * NumRegs + 1)
        sRequest(0) = 77
        ' The count must fit in one byte, so at most 255 addresses fit one request; a larger count
        ' makes the Byte assignment throw OverflowException under default overflow checks.
        sRequest(1) = NumRegs
        For i As Integer = 1 To NumRegs
            sRequest(i * 2) = RegAddr(i - 1) >> 8
            sRequest(i * 2 + 1) = RegAddr(i - 1) Mod 2 ^ 8
        Next i

        ReadBytes = 0
        ix = 0
        ' With ix < 1 the request is sent exactly once, even when no bytes come back.
        While (ReadBytes = 0) And (ix < 1)
            ReadBytes = ReadRegisterLAN_RAW(Dev.DevSocket, sRequest, sRegister)
            ix = ix + 1
        End While

        ' No reply closes the LAN link, and RegData becomes a zero-filled array with one more
        ' element than RegAddr.
        If ReadBytes = 0 Then
            'No connection or wrong answer length: reset Data
            LAN_Disconnect(Dev)
            Dim DummyRegArr(RegAddr.Length) As UInt16
            RegData = DummyRegArr
            Return 0
        Else
            ' RegData is sized by the reply, not the request: 6 bytes give 3 words, and an odd
            ' trailing byte is dropped.
            ReDim RegData(ReadBytes \ 2 - 1)
            For j As Integer = 1 To ReadBytes \ 2
                RegData(j - 1) = sRegister((j - 1) * 2) * 2 ^ 8 + sRegister((j - 1) * 2 + 1)
            Next j
        End If

    End Function

    ''' <summary>
    ''' Sends 87 ("W"), then the address and data as high and low bytes: &amp;H268 with &amp;H6A89
    ''' gives {87, 2, &amp;H68, &amp;H6A, &amp;H89}. Returns 1 without waiting for any reply; a
    ''' failing Send throws to the caller.
    ''' </summary>
    Public Function WriteRegisterLAN(ByRef Dev As DeviceParams, ByVal RegAddr As UInt16, ByVal RegData As UInt16) As Integer

        Dim sRequest() As Byte

        sRequest = New Byte() {87, RegAddr >> 8, RegAddr Mod 2 ^ 8,
                               RegData >> 8, RegData Mod 2 ^ 8}

        'Try to send request
        Dev.DevSocket.Send(sRequest)
        Return 1
    End Function

    ''' <summary>
    ''' Block read over LAN: writes BlockNr to &amp;H269 and &amp;H6A89 to &amp;H268, waits for 4096
    ''' bytes and hands them back in BurstArr. Returns 1 on success or -2 after 11 failed passes of
    ''' up to 1000 attempts each.
    ''' </summary>
    Public Function ReadRegisterFrLAN(ByRef Dev As DeviceParams, ByVal BlockNr As UInt16, ByRef BurstArr() As Byte)
        Dim RetInt As Integer = -2
        Dim AllBytesRead As Integer
        Dim BytesRead As Integer
        Dim j As Integer
        Dim MessagesSent As Integer

        ' BurstArr is replaced by a fresh 4096-byte array, so the caller's array size does not
        ' matter.
        ReDim BurstArr(4095)
        Dim BufferArr(4095) As Byte

        'Reset MessagesSent when too many messages had to be re-sent.
        'Maybe wait time is too short.

        MessagesSent = 0
        Do

            AllBytesRead = 0
            BytesRead = 0
            Dim starttime As Date
            Dim lasttime As Date
            starttime = Now
            lasttime = Now

            While (AllBytesRead < 4096) And (BytesRead < 1000)
                If Dev.DevSocket.Available > 0 Then
                    Dev.DevSocket.Receive(BufferArr)
                End If

                'Set RegisterStartAddress
                WriteRegisterLAN(Dev, &H269, BlockNr)
                Sleep(10)

                WriteRegisterLAN(Dev, &H268, &H6A89)
                j = 0
                While (Dev.DevSocket.Available < 4096) And (j < 2000)
                    j = j + 1
                    Sleep(1)
                End While

                If Dev.DevSocket.Available >= 4096 Then 'Data ready: readout
                    AllBytesRead = Dev.DevSocket.Receive(BufferArr)
                    ' Arrays are reference types, so this makes BurstArr the same array object as
                    ' BufferArr rather than copying bytes into the caller's array.
                    BurstArr = BufferArr
                    RetInt = 1 'Return OK
                End If
                BytesRead = BytesRead + 1
            End While

            If (BytesRead >= 1000) Then
                Form1.AddToLogFile(Form1.LOGFILE_FULLPATHNAME, vbCr & System.DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss") & vbCr)
                Form1.AddToLogFile(Form1.LOGFILE_FULLPATHNAME, "ReadRegisterHS: Max. sequences reached during transfer of Frame" & vbCr)
            End If
            Dim ende As Date = Now
            ' As in ReadRegisterBurstLAN, the 11th failed pass ends the loop and -2 is returned.
            If RetInt <> 1 Then
                MessagesSent = MessagesSent + 1
                If MessagesSent > 10 Then Exit Do
                System.Windows.Forms.Application.DoEvents()
            End If
        Loop While RetInt <> 1
        Return RetInt
    End Function


    ''' <summary>
    ''' Opens a new TCP connection to port 5025 and accepts it only if the device name read from
    ''' registers &amp;H290 to &amp;H29F starts with "PM" and the serial number register &amp;H285
    ''' answers. Only then are the socket and IsConnectedByLAN stored in Dev and 1 returned; every
    ''' other path returns 0.
    ''' </summary>
    Public Function LAN_Connect(Dev As DeviceParams, ByVal IP_Address As String) As Integer

        ' Establish the remote endpoint for the socket.
        Dim Local_RM_Connection As Socket
        Dim sRequest() As Byte
        Dim sRegister() As Byte

        LAN_Connect = 0
        If (IP_Address.Split("."c).Length - 1) <> 3 Then
            MsgBox("Please enter a valid IPv4 format, e.g. 192.168.1.10")
            Exit Function
        Else
            ' The previous socket is shut down and closed first; exceptions, such as for a socket
            ' that was never connected, are ignored.
            Local_RM_Connection = Dev.DevSocket

            'Release socket before new connection
            Try
                Local_RM_Connection.Shutdown(SocketShutdown.Both)
            Catch ex As Exception
            End Try

            Try
                Local_RM_Connection.Close()
            Catch ex As Exception
            End Try

            'Setup socket
            Local_RM_Connection = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            ' Send and receive calls time out after 4000 ms, so a silent device makes
            ' ReadRegisterLAN_RAW return 0 instead of blocking.
            Local_RM_Connection.ReceiveTimeout = 4000
            Local_RM_Connection.SendTimeout = 4000
            Local_RM_Connection.NoDelay = True
            Local_RM_Connection.ReceiveBufferSize = 32768
            Dim localEndPoint As New IPEndPoint(IPAddress.Parse(IP_Address), 5025)

            Form1.AddToLogFile(Form1.LOGFILE_FULLPATHNAME, "LAN_connect called at " & System.DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss") & vbCr &
                "IP address = " & IP_Address & vbCr)

            Dim ar As IAsyncResult = Local_RM_Connection.BeginConnect(localEndPoint, Nothing, Nothing)

            ' The connect attempt gets 2000 ms. A connect that finishes with an error still
            ' signals the handle; then the name read gets 0 bytes and shows the read error.
            If (Not ar.AsyncWaitHandle.WaitOne(2000, False)) Then
                'fail with message box: LAN Fail
                Form1.AddToLogFile(Form1.LOGFILE_FULLPATHNAME, "Connection failed." & vbCr)
                MsgBox("TCP Connection to " & IP_Address & " failed.")
            Else


                'Read the device name from registers &H290 to &H29F
                'Format of request: 
                'Byte1: M (=Multiread), Byte2: Number of registers
                ReDim sRequest(33)
                ReDim sRegister(31)
                ' One "M" request for 16 registers; the reply needs 32 bytes, two characters per
                ' register.
                sRequest = New Byte() {77, 16,
                                   &H2, &H90,
                                   &H2, &H91,
                                   &H2, &H92,
                                   &H2, &H93,
                                   &H2, &H94,
                                   &H2, &H95,
                                   &H2, &H96,
                                   &H2, &H97,
                                   &H2, &H98,
                                   &H2, &H99,
                                   &H2, &H9A,
                                   &H2, &H9B,
                                   &H2, &H9C,
                                   &H2, &H9D,
                                   &H2, &H9E,
                                   &H2, &H9F}

                Dim RetInt As Integer
                RetInt = ReadRegisterLAN_RAW(Local_RM_Connection, sRequest, sRegister)
                If RetInt < 32 Then
                    MsgBox("Cannot read from Device: " & RetInt)
                    Exit Function
                Else
                    Dim sLocalString As New ASCIIEncoding
                    Dim RetStr As String
                    ' The 32 bytes are decoded as ASCII and all spaces are removed before the "PM"
                    ' prefix test.
                    RetStr = sLocalString.GetString(sRegister)
                    RetStr = RetStr.Replace(" ", "")
                    If RetStr.StartsWith("PM") Then 'OK
                        ' If the serial number read returns fewer than 2 bytes, the function falls
                        ' through and returns 0 without a message.
                        sRequest = New Byte() {82, &H2, &H85}
                        RetInt = ReadRegisterLAN_RAW(Local_RM_Connection, sRequest, sRegister)
                        If RetInt >= 2 Then
                            Dim LocalSerial As Integer
                            LocalSerial = sRegister(0) * 2 ^ 8 + sRegister(1)
                            Form1.AddToLogFile(Form1.LOGFILE_FULLPATHNAME, "Connected to " & RetStr & ", S/N " & LocalSerial & vbCr)
                            Form1.Label_Connected.Text = "Connected"
                            Form1.TabControl1.TabPages.Item(0).Enabled = True
                            Form1.TabControl1.TabPages.Item(1).Enabled = True
                            Form1.TabControl1.TabPages.Item(2).Enabled = True
                            Form1.TabControl1.TabPages.Item(3).Enabled = True
                            Form1.TabControl1.TabPages.Item(4).Enabled = True
                            Try
                                Form1.TabControl1.TabPages.Item(5).Enabled = True
                            Catch ex As Exception
                            End Try
                            Form1.GroupBoxControls.Enabled = True
                            Form1.ToolsToolStripMenuItem.Enabled = True
                            Form1.ButtonLanConnect.Enabled = False
                            ' The new socket is stored only after both checks pass, so a failed
                            ' attempt leaves Dev.DevSocket on the old, already closed socket.
                            Dev.DevSocket = Local_RM_Connection
                            Dev.IsConnectedByLAN = True
                            Return 1
                        End If

                    Else
                        MsgBox("Device is not a PM1000: " & RetStr)
                        Exit Function
                    End If

                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Clears IsConnectedByLAN before shutting down and closing the socket, ignoring any
    ''' exceptions; always returns 0. DevSocket still refers to the closed socket until LAN_Connect
    ''' replaces it.
    ''' </summary>
    Public Function LAN_Disconnect(ByRef Dev As DeviceParams) As Integer
        Dev.IsConnectedByLAN = False
        Try
            Dev.DevSocket.Shutdown(SocketShutdown.Both)
        Catch ex As Exception
        End Try

        Try
            Dev.DevSocket.Close()
        Catch ex As Exception
        End Try

        Return 0
    End Function


End Class
