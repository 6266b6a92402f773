' STAND-IN (device simulation): the PM1000 polarimeter. What it measures is the light file's
' sample, turned by the EPS plates, then through the DUT (reg 942 bit 0), then the PM's G matrix.

''' <summary>The PM1000 registers, its memory recordings, sphere tiles and histograms.</summary>
Public Class Pm
    Inherits Instrument

    Public Light As Light
    Public Eps As Eps
    Public Lu As Lu
    Private ReadOnly Clock As Stopwatch = Stopwatch.StartNew()

    ''' <summary>One recorded memory block: continuous, one event, or an EPS table.</summary>
    Private Class Block
        Public First As Long            ' light index of the oldest sample
        Public Marker As Integer = -1   ' ring position of the trigger marker, -1 without
        Public MarkerWords() As UShort
        Public TableWords As List(Of UShort())
        Public Normalization, Shift, PowerDop As Integer
    End Class

    Private ReadOnly Blocks As New Dictionary(Of Integer, Block)
    Private Busy As Boolean
    Private EventMode As Boolean
    Private TableArmed As Boolean
    Private EventsTarget, EventsDone As Integer
    Private WalkPos, ArmPos As Long
    Private ArmSeconds As Double
    Private ReadOnly Tiles(24)() As Byte
    Private TileFlags As Integer
    Private ReadOnly BurstSetup(3) As UShort

    Public Sub New(ByVal Light As Light, ByVal Eps As Eps, ByVal Lu As Lu)
        MyBase.New("PM1000 STANDIN")
        Me.Light = Light
        Me.Eps = Eps
        Me.Lu = Lu
        Eps.TableRunning = AddressOf RecordTable
        For i As Integer = 0 To 24
            Tiles(i) = New Byte(4095) {}
        Next
        Dim Name As String = "PM1000 STANDIN".PadRight(32)
        For i As Integer = 0 To 15
            Regs(656 + i) = CUShort(AscW(Name(2 * i)) * 256 + AscW(Name(2 * i + 1)))
        Next
        Dim Preset(,) As Integer = {{645, 4242}, {640, &H1055}, {646, 2000}, {614, 1}, {708, 2}, {704, 4}, {746, 3},
            {748, &H89}, {750, &H89}, {595, 1024}, {585, 16}, {558, 1}, {586, 5}, {604, 1}, {603, 16384}, {598, 402},
            {599, 65535}, {600, 32768}, {601, 32768}, {597, 1000}, {596, 100}, {578, &H100}, {579, 18600}, {580, 19700},
            {581, 19340}, {582, 19000}, {583, 19600}, {513, 10}, {611, &H805}, {610, 100}, {550, 1000}}
        For i As Integer = 0 To Preset.GetLength(0) - 1
            Regs(Preset(i, 0)) = CUShort(Preset(i, 1))
        Next
        For Element As Integer = 0 To 15
            Regs(790 + Element) = If(Element Mod 5 = 0, 49152US, 32768US)
        Next
        For i As Integer = 0 To 3
            Regs(672 + i) = 120
            Regs(676 + i) = 120
            Regs(776 + i) = 480
        Next
    End Sub

    ''' <summary>The light sample that the live registers show: (seconds since start × 10) mod count.</summary>
    Public Function LiveIndex() As Long
        ' The live registers step through the light file ten samples per second of wall-clock
        ' time, counted from construction, far slower than the 10 ns sample period that the
        ' recording code assumes; SampleAt wraps the index, so with 50 samples, 7.3 s gives index
        ' 73, which reads sample 23.
        Return CLng(Math.Floor(Clock.Elapsed.TotalSeconds * 10))
    End Function

    Private Function SampleAt(ByVal Index As Long) As Light.Sample
        Dim n As Integer = Light.Samples.Count
        Return Light.Samples(CInt(((Index Mod n) + n) Mod n))
    End Function

    ''' <summary>Rotates (S1, S2, S3) of a Stokes vector about a unit axis by an angle.</summary>
    Private Shared Sub Rotate(ByVal S() As Double, ByVal ax As Double, ByVal ay As Double, ByVal az As Double, ByVal Angle As Double)
        Dim c As Double = Math.Cos(Angle), sn As Double = Math.Sin(Angle)
        Dim x As Double = S(1), y As Double = S(2), z As Double = S(3)
        Dim Dot As Double = ax * x + ay * y + az * z
        S(1) = x * c + (ay * z - az * y) * sn + ax * Dot * (1 - c)
        S(2) = y * c + (az * x - ax * z) * sn + ay * Dot * (1 - c)
        S(3) = z * c + (ax * y - ay * x) * sn + az * Dot * (1 - c)
    End Sub

    ''' <summary>
    ''' The Stokes vector (S0..S3 in µW) the PM sees for a light sample: EPS plates (static DACs or
    ''' a table row), the DUT when reg 942 bit 0 is set, the G matrix and the S3 flip of reg 557.
    ''' </summary>
    Public Function Observe(ByVal Sample As Light.Sample, Optional ByVal TableRow As Integer = -1) As Double()
        Dim Norm As Double = Math.Sqrt(Sample.S1 ^ 2 + Sample.S2 ^ 2 + Sample.S3 ^ 2)
        If Norm = 0 Then Norm = 1
        Dim Pol As Double = Sample.Power * Sample.DOP / Norm
        Dim S() As Double = {Sample.Power, Sample.S1 * Pol, Sample.S2 * Pol, Sample.S3 * Pol}
        For Plate As Integer = 0 To 7
            Dim Vx As Double = Eps.Voltage(2 * Plate, TableRow), Vy As Double = Eps.Voltage(2 * Plate + 1, TableRow)
            If Vx <> 0 Or Vy <> 0 Then
                Dim Phi As Double = Math.Atan2(Vy, Vx)
                Rotate(S, Math.Cos(Phi), Math.Sin(Phi), 0, Math.PI * Math.Sqrt(Vx * Vx + Vy * Vy) / 4096)
            End If
        Next
        If (Regs(942) And 1) = 1 Then
            ' With the LU not opened over USB, the DUT rotation uses a fixed 193.4 THz.
            Dim f As Double = If(Lu.IsOpen, Lu.FrequencyTHz(), 193.4)
            Rotate(S, 0, 1, 0, 2 * Math.PI * f * Light.DutDgd_ps)
            Dim q As Double = 1, r As Double = 10 ^ (-Light.DutPdl_dB / 10)
            Dim S0 As Double = ((q + r) * S(0) + (q - r) * S(1)) / 2
            Dim S1 As Double = ((q - r) * S(0) + (q + r) * S(1)) / 2
            S = {S0, S1, Math.Sqrt(q * r) * S(2), Math.Sqrt(q * r) * S(3)}
            Dim Loss As Double = 10 ^ (-Light.DutLoss_dB / 10)
            For i As Integer = 0 To 3
                S(i) *= Loss
            Next
        End If
        Dim Result() As Double = {S(0), 0, 0, 0}
        For Row As Integer = 1 To 3
            For Col As Integer = 1 To 3
                Result(Row) += (CInt(Regs(790 + 4 * Col + Row)) - 32768) / 16384.0 * S(Col)
            Next
        Next
        If Regs(557) <> 0 Then Result(3) = -Result(3)
        Return Result
    End Function

    Private Function Live() As Double()
        Return Observe(SampleAt(LiveIndex()))
    End Function

    Private Shared Function Clamp(ByVal Value As Double) As UShort
        Return CUShort(Math.Max(0, Math.Min(65535, Math.Round(Value))))
    End Function

    ''' <summary>Offset binary: 32768 + 32768·x.</summary>
    Private Shared Function OffsetBinary(ByVal x As Double) As UShort
        Return Clamp(32768 + 32768 * x)
    End Function

    Private Shared Function Dop(ByVal S() As Double) As Double
        If S(0) <= 0 Then Return 0
        Return Math.Min(1, Math.Sqrt(S(1) ^ 2 + S(2) ^ 2 + S(3) ^ 2) / S(0))
    End Function

    ''' <summary>The unit SOP (S1, S2, S3)/|S|.</summary>
    Private Shared Function Unit(ByVal S() As Double) As Double()
        Dim n As Double = Math.Sqrt(S(1) ^ 2 + S(2) ^ 2 + S(3) ^ 2)
        If n = 0 Then Return {0, 0, 0}
        Return {S(1) / n, S(2) / n, S(3) / n}
    End Function

    ''' <summary>65536·(|s - s_ref|/2)², s_ref from regs 599-601.</summary>
    Private Function TriggerSignal(ByVal s() As Double, ByVal Reference() As Double) As Double
        Dim d As Double = 0
        For i As Integer = 0 To 2
            d += (s(i) - Reference(i)) ^ 2
        Next
        Return Math.Min(65535, 65536 * d / 4)
    End Function

    Private Function ReferenceSop() As Double()
        Return {(Regs(599) - 32768) / 32768.0, (Regs(600) - 32768) / 32768.0, (Regs(601) - 32768) / 32768.0}
    End Function

    Public Overrides Function Read(ByVal Address As Integer) As UShort
        Select Case Address
            Case 512
                ' Alarms: a write of 0 clears the stored bits; overrange (bit 1) above reg 646 µW and
                ' underrange (bit 2) without light hold while the light does.
                Dim P As Double = Live()(0)
                Return CUShort(Regs(512) Or If(P > Regs(646), 2, 0) Or If(P < 0.001, 4, 0))
            Case 522, 523, 705, 706
                Dim P As Double = Math.Min(65535, Live()(0))
                Return If(Address Mod 2 = 0 Xor Address >= 705, CUShort(Math.Floor(P)), CUShort(Math.Floor((P - Math.Floor(P)) * 65536)))
            Case 530 To 535
                Dim Value As Double = Live()(1 + (Address - 530) \ 2)
                Dim Whole As Double = Math.Floor(Value)
                If Address Mod 2 = 0 Then Return Clamp(Whole + 32768)
                Return CUShort(CInt(Math.Floor((Value - Whole) * 65536)) Xor &H8000)
            Case 536, 543
                Return Clamp(Dop(Live()) * 32768)
            Case 537 To 539, 547 To 549
                Return OffsetBinary(Unit(Live())(If(Address < 540, Address - 537, Address - 547)))
            Case 540 To 542
                Dim S() As Double = Live()
                Return OffsetBinary(Unit(S)(Address - 540) * Dop(S))
            Case 551 To 553
                Return OffsetBinary(Live()(Address - 550) / Math.Max(1, CInt(Regs(550))))
            Case 602
                Return Clamp(TriggerSignal(Unit(Live()), ReferenceSop()))
            Case 612, 613
                Return Clamp((CInt(Regs(676)) + Regs(677) + Regs(678) + Regs(679)) / 4 + Live()(0))
            Case 584, 590
                If Busy And Not EventMode Then RecordContinuous()
                If Address = 590 Then Return CUShort(EventsDone Mod (1 << (26 - MemoryExponent())))
                If Busy And EventMode Then RecordNextEvent()
                Return CUShort(If(Busy, 1, 0) Or If(TableArmed, &H20, 0))
            Case 708
                Return CUShort(Regs(708) Or If(Regs(708) = 1, 4, 0))
            Case 734 To 737
                Dim Words() As UShort = MemoryWords(If(Blocks.ContainsKey(0), 0, -1), 0)
                If Address = 734 Then Return Words(0)
                Return CUShort((CInt(Words(Address - 734)) - 32768) And &HFFFF)
            Case 741, 743
                Return HistogramWord(Histogram(Address), Regs(742))
            Case 874
                DrawLiveSample()
                Return CUShort(TileFlags And &HFFFF)
            Case 875
                Return CUShort(TileFlags >> 16)
        End Select
        Return MyBase.Read(Address)
    End Function

    Public Overrides Sub Write(ByVal Address As Integer, ByVal Value As UShort, ByVal Output As List(Of Byte), ByVal OverUsb As Boolean)
        Select Case Address
            Case 577
                Value = CUShort(Value And 1)
            Case 578
                Value = CUShort((Regs(578) And &HFF00) Or (Value And 3))
            Case 584
                If (Value And 1) = 1 Then
                    If Busy Or TableArmed Then
                        If Busy And Not EventMode Then RecordContinuous()
                        Busy = False
                        TableArmed = False
                    Else
                        StartRecording(Value)
                    End If
                End If
                Return
            Case 616
                MyBase.Write(Address, Value, Output, OverUsb)
                Command(Value, Output)
                Return
            Case 871, 688 To 696
                For Each Tile As Byte() In Tiles
                    Array.Clear(Tile, 0, Tile.Length)
                Next
                TileFlags = 0
        End Select
        MyBase.Write(Address, Value, Output, OverUsb)
    End Sub

    Private Function MemoryExponent() As Integer
        Return Math.Max(10, Math.Min(26, CInt(Regs(585))))
    End Function

    Private Function NewBlock(ByVal First As Long) As Block
        Return New Block With {.First = First, .Normalization = Regs(558), .Shift = Regs(586) And 15, .PowerDop = Regs(587) And 1}
    End Function

    Private Sub StartRecording(ByVal Control As UShort)
        Blocks.Clear()
        EventsDone = 0
        ArmPos = LiveIndex()
        ArmSeconds = Clock.Elapsed.TotalSeconds
        WalkPos = ArmPos
        If (Control And &H20) <> 0 Then
            TableArmed = True
        ElseIf (Control And 4) <> 0 Then
            EventMode = True
            EventsTarget = If((Control And &H18) <> 0, Regs(594) + 1, 1)
            Busy = True
        Else
            EventMode = False
            Busy = True
        End If
    End Sub

    ''' <summary>
    ''' A continuous recording in real time, one sample each 10 ns · 2^ATE: the blocks of 2^E samples
    ''' completed by now, each continuing the light where the one before ended, until the memory is full.
    ''' </summary>
    Private Sub RecordContinuous()
        Dim Size As Integer = 1 << MemoryExponent(), Ring As Integer = 1 << (26 - MemoryExponent())
        ' No samples are stored here: blocks are only counted from elapsed time, and MemoryWords
        ' computes each word from the light when it is read.
        Dim Completed As Double = (Clock.Elapsed.TotalSeconds - ArmSeconds) / (Size * 0.00000001 * 2 ^ Regs(513))
        While EventsDone < Math.Min(Ring, Math.Floor(Completed))
            Blocks(EventsDone) = NewBlock(ArmPos + CLng(EventsDone) * Size)
            EventsDone += 1
        End While
        If EventsDone >= Ring Then Busy = False
    End Sub

    ''' <summary>The EPS runs its table: one sample per table row, then the recording ends.</summary>
    Private Sub RecordTable()
        If Not TableArmed Then Return
        TableArmed = False
        Dim Table As Block = NewBlock(ArmPos)
        Table.TableWords = New List(Of UShort())
        For Row As Integer = 0 To Regs(608) - 1
            ' Every table row observes the same light sample, the one that was live when the
            ' recording was armed, so across the table only the EPS voltages of each row change.
            Table.TableWords.Add(SampleWords(Table, Observe(SampleAt(ArmPos), Row)))
        Next
        Blocks(0) = Table
    End Sub

    ''' <summary>Which enabled trigger of reg 604 fires between two samples (bit 0 SOP, bit 2 power).</summary>
    Private Function Fires(ByVal Before() As Double, ByVal Now() As Double) As Integer
        Dim Source As Integer = 0
        If (Regs(604) And 3) = 1 Then
            Dim Reference() As Double = If((Regs(598) And 1) = 1, Unit(Before), ReferenceSop())
            If Now(0) >= Regs(620) AndAlso TriggerSignal(Unit(Now), Reference) >= Regs(603) Then Source = Source Or 1
        End If
        If (Regs(604) >> 6 And 3) = 1 Then
            Dim Beyond As Boolean
            If (Regs(595) And &H8000) <> 0 Then
                Dim Factor As Double = Math.Max(1, (Regs(595) And &H7FFF) / 1024.0)
                Beyond = Now(0) > Before(0) * Factor Or Now(0) * Factor < Before(0)
            Else
                Beyond = Math.Abs(Now(0) - Regs(597)) > Regs(596)
            End If
            If Beyond Then Source = Source Or 4
        End If
        Return Source
    End Function

    ''' <summary>Walks the light from where the recording stands to the next trigger and records it.</summary>
    Private Sub RecordNextEvent()
        Dim n As Integer = Light.Samples.Count
        Dim Before() As Double = Observe(SampleAt(WalkPos))
        Dim WasFiring As Integer = Fires(Observe(SampleAt(WalkPos - 1)), Before)
        For Stride As Integer = 1 To n
            Dim Now() As Double = Observe(SampleAt(WalkPos + Stride))
            Dim Source As Integer = Fires(Before, Now)
            If Source <> 0 And WasFiring = 0 Then
                Dim Trigger As Long = WalkPos + Stride
                Dim Size As Integer = 1 << MemoryExponent()
                Dim Pre As Integer = Size >> (1 + Math.Min(2, CInt(Regs(713))))
                Dim Recorded As Block = NewBlock(Trigger - Pre)
                ' Microseconds since arming, 10 ns · 2^ATE a sample.
                Dim Stamp As Long = CLng(Math.Round((Trigger - ArmPos) * 0.01 * 2 ^ Regs(513)))
                Recorded.Marker = CInt(Trigger Mod Size)
                Recorded.MarkerWords = {CUShort(&HFF00 Or Source << 5 Or (Stamp >> 48 And 31)), CUShort((Stamp >> 32 And &HFFFF) Xor &H8000),
                                        CUShort((Stamp >> 16 And &HFFFF) Xor &H8000), CUShort((Stamp And &HFFFF) Xor &H8000)}
                Blocks(EventsDone Mod (1 << (26 - MemoryExponent()))) = Recorded
                EventsDone += 1
                WalkPos = Trigger
                If EventsDone >= EventsTarget Then Busy = False
                Return
            End If
            WasFiring = Source
            Before = Now
        Next
        WalkPos += n
    End Sub

    ''' <summary>The four memory words of a sample, as set when its block was recorded.</summary>
    Private Shared Function SampleWords(ByVal Setting As Block, ByVal S() As Double) As UShort()
        Dim Scale As Double = 2 ^ Setting.Shift
        Dim Words(3) As UShort
        Words(0) = CUShort(Math.Min(&HFEFF, Clamp(If(Setting.PowerDop = 0, S(0) * Scale, Dop(S) * 32768))))
        Dim u() As Double = Unit(S)
        For i As Integer = 1 To 3
            Select Case Setting.Normalization
                Case 0 : Words(i) = Clamp(32768 + S(i) * Scale / 2)
                Case 1 : Words(i) = OffsetBinary(u(i - 1) * Dop(S))
                Case Else : Words(i) = OffsetBinary(u(i - 1))
            End Select
        Next
        Return Words
    End Function

    ''' <summary>The sample at a memory address (block b starts at b·2^E).</summary>
    Private Function MemoryWords(ByVal BlockNumber As Integer, ByVal Offset As Integer) As UShort()
        ' Memory under a block number with no recording reads as the current live sample, taking
        ' the normalization, shift and power/DOP settings from the registers as they stand now.
        If Not Blocks.ContainsKey(BlockNumber) Then Return SampleWords(NewBlock(0), Live())
        Dim Recorded As Block = Blocks(BlockNumber)
        If Recorded.TableWords IsNot Nothing Then
            If Offset < Recorded.TableWords.Count Then Return Recorded.TableWords(Offset)
            Return New UShort(3) {}
        End If
        If Offset = Recorded.Marker Then Return Recorded.MarkerWords
        Dim Size As Integer = 1 << MemoryExponent()
        Dim Age As Integer = If(Recorded.Marker < 0, Offset, ((Offset - Recorded.Marker - 1) Mod Size + Size) Mod Size)
        ' Only the settings captured in NewBlock are kept; the sample itself is observed at read
        ' time, so a later change of EPS plates, reg 942 or the G matrix also changes data
        ' recorded earlier, which a recording made by measuring would not.
        Return SampleWords(Recorded, Observe(SampleAt(Recorded.First + Age)))
    End Function

    Private Function Memory(ByVal Address As Long) As UShort()
        Dim E As Integer = MemoryExponent()
        Return MemoryWords(CInt(Address >> E), CInt(Address And ((1L << E) - 1)))
    End Function

    ''' <summary>A transfer command written to reg 616: memory, tile or histogram data follow.</summary>
    Private Sub Command(ByVal Value As UShort, ByVal Output As List(Of Byte))
        Select Case Value
            Case &H997D, &H997E
                Dim Address As Long, Count As Long
                If Value = &H997D Then
                    Address = CLng(Regs(618)) << 16 Or Regs(617)
                    Count = Regs(619)
                Else
                    Address = CLng(Regs(618) And &HFFF) << 16 Or Regs(617)
                    Count = CLng(Regs(619)) << (Regs(618) >> 12)
                End If
                For i As Long = 0 To Count - 1
                    For Each Word As UShort In Memory(Address + i)
                        AddWord(Output, Word, Value = &H997D)
                    Next
                Next
            Case &H6A88, &H6A89
                Dim Tile As Integer = Regs(617) Mod 25
                Output.AddRange(Tiles(Tile))
                TileFlags = TileFlags And Not (1 << Tile)
            Case &H6A8B, &H6A8C
                Dim Counts() As Long = Histogram(If(Value = &H6A8B, 743, 741))
                For Address As Integer = Regs(617) To Regs(619)
                    AddWord(Output, HistogramWord(Counts, CUShort(Address)), True)
                Next
        End Select
    End Sub

    Private Shared Sub AddWord(ByVal Output As List(Of Byte), ByVal Word As UShort, ByVal LittleEndian As Boolean)
        If LittleEndian Then
            Output.Add(CByte(Word And &HFF))
            Output.Add(CByte(Word >> 8))
        Else
            Output.Add(CByte(Word >> 8))
            Output.Add(CByte(Word And &HFF))
        End If
    End Sub

    ''' <summary>USB burst: Y000 address reg, Y001 first, Y002 last address, Y003 data reg starts it.</summary>
    Protected Overrides Sub BurstFrame(ByVal Index As Integer, ByVal Value As UShort, ByVal Output As List(Of Byte))
        BurstSetup(Index And 3) = Value
        If Index = 3 Then
            Dim Counts() As Long = Histogram(Value)
            For Address As Integer = BurstSetup(1) To BurstSetup(2)
                AddWord(Output, HistogramWord(Counts, CUShort(Address)), True)
            Next
        End If
    End Sub

    ''' <summary>
    ''' The 1024 bins of a histogram over the light's samples: 741 power (P·1024/reg 646), 743 SOP
    ''' speed (the angle to the sample before, ·1024·2^reg 746/π).
    ''' </summary>
    Private Function Histogram(ByVal DataRegister As Integer) As Long()
        ' The histogram is rebuilt from every sample of the light file at each call, one count per
        ' sample, rather than accumulated over time, so it does not grow with measuring time.
        Dim Counts(1023) As Long
        Dim n As Integer = Light.Samples.Count
        Dim Before() As Double = Observe(Light.Samples(n - 1))
        For i As Integer = 0 To n - 1
            Dim S() As Double = Observe(Light.Samples(i))
            Dim Bin As Integer
            If DataRegister = 741 Then
                Bin = CInt(Math.Min(1023, Math.Floor(S(0) * 1024 / Math.Max(1, CInt(Regs(646))))))
            Else
                Dim a() As Double = Unit(Before), b() As Double = Unit(S)
                Dim Angle As Double = Math.Acos(Math.Max(-1, Math.Min(1, a(0) * b(0) + a(1) * b(1) + a(2) * b(2))))
                Bin = CInt(Math.Min(1023, Math.Floor(Angle * 1024 * 2 ^ Regs(746) / Math.PI)))
            End If
            Counts(Bin) += 1
            Before = S
        Next
        Return Counts
    End Function

    ''' <summary>A 16-bit word of a 48-bit bin: address bits 15-14 choose bits 47-32, 31-16 or 15-0, bits 0-9 the bin.</summary>
    Private Shared Function HistogramWord(ByVal Counts() As Long, ByVal Address As UShort) As UShort
        Return CUShort(Counts(Address And &H3FF) >> (16 * (Address >> 14 And 3)) And &HFFFF)
    End Function

    ''' <summary>
    ''' Draws the live SOP into the 5×5 grid of 128×128-pixel tiles through the display matrix
    ''' (regs 688-696, 16384 per unit) and radius (reg 871): x = row 688-690 · u, y = row 691-693 · u,
    ''' red when row 694-696 · u ≥ 0, else blue, with u = (S2, S1, S3); the tile is flagged.
    ''' </summary>
    Private Sub DrawLiveSample()
        ' A point is plotted only when reg 874 is read, one live sample for each read.
        Dim s() As Double = Unit(Live())
        Dim u() As Double = {s(1), s(0), s(2)}
        Dim Axis(2) As Double
        For Row As Integer = 0 To 2
            For Col As Integer = 0 To 2
                Dim Word As Integer = Regs(688 + 3 * Row + Col)
                Axis(Row) += If(Word >= 32768, Word - 65536, Word) / 16384.0 * u(Col)
            Next
        Next
        Dim Radius As Integer = If(Regs(871) = 0, 300, Regs(871))
        Dim Plane As Integer = If(Axis(2) >= 0, 0, 1)
        For dy As Integer = -1 To 1
            For dx As Integer = -1 To 1
                Dim gx As Integer = CInt(320 + Axis(0) * Radius) + dx, gy As Integer = CInt(320 + Axis(1) * Radius) + dy
                If gx < 0 Or gy < 0 Or gx >= 640 Or gy >= 640 Then Continue For
                Dim Tile As Integer = 5 * (gy \ 128) + gx \ 128
                Dim x As Integer = gx Mod 128, y As Integer = gy Mod 128
                Tiles(Tile)(32 * y + 2 * (x \ 8) + Plane) = CByte(Tiles(Tile)(32 * y + 2 * (x \ 8) + Plane) Or 1 << (x Mod 8))
                TileFlags = TileFlags Or 1 << Tile
            Next
        Next
    End Sub
End Class
