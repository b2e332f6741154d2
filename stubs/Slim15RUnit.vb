' Stand-in SLIM-15R unit on the stand-in serial line (SerialPort.vb), compiled on Linux only.
' It answers frames addressed to 99h with a good CRC-16: function 10h writes the position
' command (E000h), home (E010h) or velocity (E020h); function 03h at C094h reads the position.
Public Class Slim15RUnit

    Public Const Address As Byte = &H99

    ''' <summary>Frames the unit lets pass unanswered while busy, as a test sets it.</summary>
    Public Shared BusyFrames As Integer

    Private _Position As Integer
    Private _Velocity As Integer

    ''' <summary>The reply to a frame, CRC included, or Nothing where the unit stays silent.</summary>
    Public Function Answer(frame As Byte()) As Byte()
        If frame.Length < 8 OrElse frame(0) <> Address Then Return Nothing
        If BusyFrames > 0 Then
            BusyFrames -= 1
            Return Nothing
        End If
        Dim crc As Integer = Crc16(frame, frame.Length - 2)
        If frame(frame.Length - 2) <> (crc And &HFF) OrElse frame(frame.Length - 1) <> (crc >> 8) Then Return Nothing

        Dim register As Integer = frame(2) * 256 + frame(3)
        Dim reply As New List(Of Byte)
        If frame(1) = &H10 AndAlso frame.Length = 13 Then
            Dim value As Integer = 0
            For i As Integer = 7 To 10
                value = (value << 8) Or frame(i)
            Next
            Select Case register
                Case &HE000 : _Position = value
                Case &HE010 : _Position = 0
                Case &HE020 : _Velocity = value
                Case Else : Return Nothing
            End Select
            reply.AddRange(frame.Take(6))
        ElseIf frame(1) = &H3 AndAlso frame.Length = 8 AndAlso register = &HC094 Then
            reply.AddRange({Address, CByte(&H3), CByte(4)})
            For shift As Integer = 24 To 0 Step -8
                reply.Add(CByte((_Position >> shift) And &HFF))
            Next
        Else
            Return Nothing
        End If

        crc = Crc16(reply.ToArray(), reply.Count)
        reply.Add(CByte(crc And &HFF))
        reply.Add(CByte(crc >> 8))
        Return reply.ToArray()
    End Function

    ''' <summary>CRC-16 with polynomial A001h, start FFFFh, over the first count bytes.</summary>
    Private Shared Function Crc16(bytes As Byte(), count As Integer) As Integer
        Dim crc As Integer = &HFFFF
        For i As Integer = 0 To count - 1
            crc = crc Xor bytes(i)
            For bit As Integer = 0 To 7
                If (crc And 1) = 1 Then crc = (crc >> 1) Xor &HA001 Else crc >>= 1
            Next
        Next
        Return crc
    End Function

End Class
