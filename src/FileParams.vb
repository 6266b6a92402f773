''' <summary>
''' One block of recorded samples (from instrument memory or from a file) with its header values.
''' Data1 is power or DOP, Data2..Data4 are S1..S3; DataMaxIndex is the last valid index.
''' </summary>
Public Class FileParams
    Public Data1(1023) As UShort
    Public Data2(1023) As UShort
    Public Data3(1023) As UShort
    Public Data4(1023) As UShort
    Public DataMaxIndex As Integer
    Public MemoryExponent As Integer = 10

    Public IsBinary As Boolean
    Public Headerlength As Integer
    Public TimeStamp As DateTime
    Public TimeStampString As String
    Public Data1PowerDOP As Integer
    Public PowerLeftShift As Integer
    Public ATE As Integer
    Public SamplingPeriod As Integer
    Public NormalizationMode As Integer
    Public StokesPowerReference As String
    Public SOPTriggerConfiguration As Integer
    Public SOPTriggerThreshold As Integer
    Public SOPTriggerPowerThreshold As Integer
    Public TriggerGatingConfiguration As Integer
    Public POWTriggerReference As Integer
    Public POWTriggerThreshold As Integer
    Public PreTriggerSamples As String
    Public TriggerSourceString As String
End Class
