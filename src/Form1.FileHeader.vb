' Helpers for the form: read_header parses the key=value header at the start of an open stream
' into a FileParams, and leaves the stream at the first byte after the header. It picks text or
' binary from the extension of System_Filename. It counts bytes from zero, so the stream must be
' at its start. GetColor maps a small code to an RGB triple, and the cursor subs switch the form's
' cursor.
Imports MathNet.Numerics
Imports MathNet.Numerics.IntegralTransforms
Imports System.Math
Imports System.Environment
Imports System.Numerics
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Function read_header(ByRef sr As Object) As FileParams
        Dim header = New FileParams
        ' Mid is 1-based, so starting at Length - 3 takes the last four characters; any other
        ' extension returns Nothing without reading.
        If Mid(System_Filename, System_Filename.Length - 3) = ".txt" Then
            header.IsBinary = False
        ElseIf Mid(System_Filename, System_Filename.Length - 3) = ".bin" Then
            header.IsBinary = True
        Else
            Exit Function
        End If
        Dim b As Byte
        Dim headerr As Boolean = True
        Dim header_support() As String
        Dim header_temp As String
        ' A headerlength entry replaces this cap, and the outer loop stops once that many bytes
        ' are consumed.
        Dim headerMaxLength As Integer = 512 ' maximum header length for find cycle
        Dim headerreallength As Integer = 0 'current header position, current letters
        Do While (headerr = True)
            b = 0
            header_temp = ""
            ' The carriage return is appended before the test ends the loop, so it stays at the
            ' end of header_temp; the line is cut short if the byte budget runs out.
            Do While (b <> 13) And (headerreallength < headerMaxLength)
                b = sr.ReadByte()
                headerreallength = headerreallength + 1
                header_temp = header_temp & ChrW(b)
            Loop

            header_temp = header_temp.Replace(vbLf, "")
            ' Keys are matched with or without a leading "# ".
            header_support = Split(header_temp, "=")

            If (header_support(0) = "headerlength") Then
                headerMaxLength = CInt(getNumeric(header_support(1)))
            End If

            If (header_support(0) = "Timestamp") Or (header_support(0) = "# Timestamp") Then
                Dim tempstring = header_support(1)
                ' Drops the first character and the last three, the kept carriage return among
                ' them.
                tempstring = tempstring.Remove(0, 1)
                tempstring = tempstring.Remove(tempstring.Length - 3)
                header.TimeStampString = tempstring
            End If

            If (header_support(0) = "ME") Or (header_support(0) = "# ME") Then
                header.MemoryExponent = CInt(getNumeric(header_support(1)))
            End If

            If (header_support(0) = "Data1Name") Or (header_support(0) = "# Data1Name") Then
                ' 0 when the name begins with 'Power' in quotes, 1 for any other name.
                If (Mid(header_support(1), 1, 7) = "'Power'") Then
                    header.Data1PowerDOP = 0
                Else
                    header.Data1PowerDOP = 1
                End If
            End If

            If (header_support(0) = "SamplePeriod_ns") Or (header_support(0) = "# SamplePeriod_ns") Then
                header.SamplingPeriod = CInt(getNumeric(header_support(1)))
            End If

            If (header_support(0) = "PowerLeftShift") Or (header_support(0) = "# PowerLeftShift") Then
                header.PowerLeftShift = CInt(getNumeric(header_support(1)))
            End If

            If (header_support(0) = "ATE") Or (header_support(0) = "# ATE") Then
                header.ATE = CInt(getNumeric(header_support(1)))
            End If

            If (header_support(0) = "headerlength") Or (header_support(0) = "# headerlength") Then
                headerMaxLength = CInt(getNumeric(header_support(1)))
            End If

            ' Example: headerlength=256 read early makes the loop run until 256 bytes are read,
            ' however many lines that takes.
            If (headerreallength >= headerMaxLength) Then
                headerr = False
            End If
        Loop
        header.Headerlength = headerMaxLength
        Return header
    End Function

    ''' <summary>
    ''' Returns an Integer array of red, green and blue; codes outside 0 to 7 get the gray fallback.
    ''' </summary>
    Public Function GetColor(ColorCodeFB As Integer)
        ' This function returns the color RGB value according to the color code

        Select Case ColorCodeFB
            Case 0
                GetColor = New Integer() {0, 0, 0}  ' Invisible
            Case 1
                GetColor = New Integer() {128, 128, 128} 'Gray
            Case 2
                GetColor = New Integer() {0, 191, 0} ' Green
            Case 3
                GetColor = New Integer() {194, 191, 184}  ' silver? not sure at all
            Case 4
                GetColor = New Integer() {255, 0, 0} ' Red
            Case 5
                GetColor = New Integer() {0, 0, 255} ' Blue
            Case 6
                GetColor = New Integer() {0, 18, 69} ' OxidizerDark purple
            Case 7
                GetColor = New Integer() {255, 255, 255} ' White - as text/marker background
            Case Else
                GetColor = New Integer() {100, 100, 100} ' Default Gray color
        End Select

    End Function

    ''' <summary>
    ''' Shows the busy cursor until Default_Cursor sets it back.
    ''' </summary>
    Public Sub Wait_Cursor()
        Cursor = Cursors.WaitCursor
    End Sub

    Public Sub Default_Cursor()
        Cursor = Cursors.Default
    End Sub

End Class
