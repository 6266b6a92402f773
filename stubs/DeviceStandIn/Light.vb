' STAND-IN (device simulation): the light that enters the simulated instruments.
Imports System.Globalization
Imports System.IO

''' <summary>
''' The input light: one sample a line, "S1 S2 S3 DOP P_uW" (normalised Stokes, DOP 0..1, power in
''' µW), and optional lines "dut_pdl_db X", "dut_dgd_ps Y", "dut_loss_db Z" for the device under
''' test. Without a file: one sample S = (0, 0, 1), DOP 1, 1000 µW, and no DUT.
''' </summary>
Public Class Light
    Public Class Sample
        Public S1, S2, S3, DOP, Power As Double
    End Class

    Public ReadOnly Samples As New List(Of Sample)
    Public DutPdl_dB As Double
    Public DutDgd_ps As Double
    Public DutLoss_dB As Double

    Public Shared Function Load(ByVal FileName As String) As Light
        Dim Result As New Light()
        If FileName IsNot Nothing Then
            For Each Line As String In File.ReadAllLines(FileName)
                Dim Fields() As String = Line.Split(New Char() {" "c, vbTab, ";"c, ","c}, StringSplitOptions.RemoveEmptyEntries)
                If Fields.Length = 0 OrElse Fields(0).StartsWith("#") Then Continue For
                Select Case Fields(0).ToLowerInvariant()
                    Case "dut_pdl_db" : Result.DutPdl_dB = Number(Fields(1))
                    Case "dut_dgd_ps" : Result.DutDgd_ps = Number(Fields(1))
                    Case "dut_loss_db" : Result.DutLoss_dB = Number(Fields(1))
                    Case Else
                        Result.Samples.Add(New Sample With {.S1 = Number(Fields(0)), .S2 = Number(Fields(1)), .S3 = Number(Fields(2)),
                                                            .DOP = Number(Fields(3)), .Power = Number(Fields(4))})
                End Select
            Next
        End If
        If Result.Samples.Count = 0 Then Result.Samples.Add(New Sample With {.S3 = 1, .DOP = 1, .Power = 1000})
        Return Result
    End Function

    Private Shared Function Number(ByVal Text As String) As Double
        Return Double.Parse(Text, CultureInfo.InvariantCulture)
    End Function
End Class
