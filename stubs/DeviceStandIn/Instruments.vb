' STAND-IN (device simulation): the register model of the PM1000 polarimeter, the EPS1000
' polarization synthesizer and the LU1000 laser, as far as the program reads and waits for them.
' Values come from the registers and the light file, never from fixed results.

''' <summary>Registers and the USB frame parser that all three instruments share.</summary>
Public MustInherit Class Instrument
    Public ReadOnly Description As String
    Public ReadOnly Regs(4095) As UShort

    Protected Sub New(ByVal Description As String)
        Me.Description = Description
    End Sub

    Public Overridable Function Read(ByVal Address As Integer) As UShort
        Return Regs(Address)
    End Function

    ''' <summary>Stores a write; a command write may put the data it starts into Output.</summary>
    Public Overridable Sub Write(ByVal Address As Integer, ByVal Value As UShort, ByVal Output As List(Of Byte), ByVal OverUsb As Boolean)
        Regs(Address) = Value
    End Sub

    Protected Overridable Sub BurstFrame(ByVal Index As Integer, ByVal Value As UShort, ByVal Output As List(Of Byte))
    End Sub

    ''' <summary>
    ''' USB frames: "W aaa dddd CR" (no reply), "R aaa 0000 CR" (reply "HHHH" CR), "Y 00k dddd CR"
    ''' (burst set-up, the burst follows k = 3) and binary "M", N, N big-endian addresses (reply N
    ''' little-endian words). Complete frames are taken from Pending; the replies are returned.
    ''' </summary>
    Public Function UsbFrames(ByVal Pending As List(Of Byte)) As Byte()
        Dim Output As New List(Of Byte)
        Do
            If Pending.Count = 0 Then Exit Do
            Dim Kind As Char = ChrW(Pending(0))
            If Kind = "M"c Then
                If Pending.Count < 2 OrElse Pending.Count < 2 + 2 * Pending(1) Then Exit Do
                Dim n As Integer = Pending(1)
                For i As Integer = 0 To n - 1
                    Dim Value As UShort = Read(Pending(2 + 2 * i) * 256 + Pending(3 + 2 * i))
                    Output.Add(CByte(Value And &HFF))
                    Output.Add(CByte(Value >> 8))
                Next
                Pending.RemoveRange(0, 2 + 2 * n)
            ElseIf Kind = "W"c Or Kind = "R"c Or Kind = "Y"c Then
                If Pending.Count < 9 Then Exit Do
                Dim Text As String = System.Text.Encoding.ASCII.GetString(Pending.GetRange(1, 7).ToArray())
                Pending.RemoveRange(0, 9)
                Dim Address As Integer = Convert.ToInt32(Text.Substring(0, 3), 16)
                Dim Value As UShort = Convert.ToUInt16(Text.Substring(3, 4), 16)
                If Kind = "W"c Then
                    Write(Address, Value, Output, True)
                ElseIf Kind = "R"c Then
                    Output.AddRange(System.Text.Encoding.ASCII.GetBytes(Read(Address).ToString("X4") & vbCr))
                Else
                    BurstFrame(Address, Value, Output)
                End If
            Else
                Pending.RemoveAt(0)
            End If
        Loop
        Return Output.ToArray()
    End Function
End Class

''' <summary>EPS1000: static DAC voltages (regs 50-65, 8192 = 0 V) and the voltage table.</summary>
Public Class Eps
    Inherits Instrument

    Public ReadOnly Table As New Dictionary(Of Integer, Integer())
    Public TableRunning As Action

    Public Sub New()
        MyBase.New("EPS1000 STANDIN")
        Regs(84) = &H1100
        For Channel As Integer = 0 To 15
            Regs(50 + Channel) = 8192
        Next
    End Sub

    ''' <summary>Voltage of a DAC channel: the static one, or that of a table row.</summary>
    Public Function Voltage(ByVal Channel As Integer, ByVal Row As Integer) As Integer
        If Row >= 0 Then
            If Table.ContainsKey(Row) Then Return Table(Row)(Channel)
            Return 0
        End If
        Return CInt(Regs(50 + Channel)) - 8192
    End Function

    Public Overrides Sub Write(ByVal Address As Integer, ByVal Value As UShort, ByVal Output As List(Of Byte), ByVal OverUsb As Boolean)
        MyBase.Write(Address, Value, Output, OverUsb)
        If Address = 221 Then
            ' Commit: every column in the mask takes its staged value (+2000h) into the current row.
            Dim Staged As Integer = If(Regs(84) >= &H1100, 252, 250)
            Dim Row As Integer = Regs(219)
            If Not Table.ContainsKey(Row) Then Table(Row) = New Integer(15) {}
            For Column As Integer = 0 To 15
                If (Value >> Column And 1) = 1 Then Table(Row)(Column) = CInt(Regs(Staged + Column)) - &H2000
            Next
        ElseIf Address = 226 And Value = 3 Then
            If TableRunning IsNot Nothing Then TableRunning()
        End If
    End Sub
End Class

''' <summary>LU1000: a tunable laser on a frequency grid; register 176 selects the channel.</summary>
Public Class Lu
    Inherits Instrument

    Public IsOpen As Boolean

    Public Sub New()
        MyBase.New("LU1000 STANDIN")
        Regs(2) = 1
        Regs(64) = &H1000
        Regs(65) = 77
        Dim Name As String = "LU1000 STANDIN".PadRight(32)
        For i As Integer = 0 To 15
            Regs(68 + i) = CUShort(AscW(Name(2 * i)) * 256 + AscW(Name(2 * i + 1)))
        Next
        Regs(176) = 1
        Regs(180) = 500
        Regs(210) = 191
        Regs(212) = 196
    End Sub

    ''' <summary>Frequency of the current channel in THz: the minimum plus (channel - 1) grid steps.</summary>
    Public Function FrequencyTHz() As Double
        Dim Minimum As Double = Regs(210) + Regs(211) / 10000.0
        Return Minimum + (Math.Max(1, CInt(Regs(176))) - 1) * Regs(180) / 10000.0
    End Function

    Public Overrides Function Read(ByVal Address As Integer) As UShort
        Dim f As Double = FrequencyTHz()
        If Address = 192 Then Return CUShort(Math.Floor(f))
        If Address = 193 Then Return CUShort(Math.Round((f - Math.Floor(f)) * 10000))
        Return MyBase.Read(Address)
    End Function
End Class
