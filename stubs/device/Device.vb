' Stand-in for the air-quality detector, a device that cannot be had here. It serves the program's
' serial protocol on the device end of a pseudo-terminal pair, with the hourly records of a CSV file
' (stamp as yyyy-MM-dd HH:mm:ss, PM2.5, PM10, CO2, T, RH, TVOC, HCHO), each field sent as it
' stands. It prints each frame it receives and sends, in hex.
' Usage: mono Device.exe <device end of the pty> <records.csv>
Imports System.Globalization
Imports System.IO

Module Device
    Private ReadOnly check As New crc16_check

    Sub Main(args() As String)
        Dim records As New List(Of Byte())
        For Each line As String In File.ReadAllLines(args(1))
            If line <> "" AndAlso Char.IsDigit(line(0)) Then records.Add(RecordFrame(line.Split(","c)))
        Next
        Console.WriteLine("{0} records from {1}, on {2}", records.Count, args(1), args(0))

        Using port As New FileStream(args(0), FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
            Dim buff(255) As Byte
            Dim nextRecord As Integer = 0
            Do
                Dim n As Integer = port.Read(buff, 0, buff.Length)
                Dim rx() As Byte = buff.Take(n).ToArray()
                Console.WriteLine("R: " & ToHex(rx))
                If n < 5 OrElse rx(0) <> &HAA OrElse rx(1) <> &H55 OrElse rx(n - 1) <> check.MB_CheckSumF(rx, n - 1) Then Continue Do

                Dim reply() As Byte = Nothing
                If rx(2) = &HA0 Then nextRecord = 0
                If rx(2) = &HA0 OrElse (rx(2) = &HA3 AndAlso n = 6) Then
                    ' After the last record every request gets the end marker.
                    reply = If(nextRecord < records.Count, records(nextRecord), Frame(&HA2, {5}))
                    nextRecord += 1
                ElseIf rx(2) = &H10 AndAlso n = 12 Then
                    Console.WriteLine("clock set to {0}-{1:00}-{2:00} {3:00}:{4:00}:{5:00}, weekday {6}", 2000 + rx(4), rx(5), rx(6), rx(7), rx(8), rx(9), rx(10))
                    reply = Frame(&H11, {0})
                End If
                If reply IsNot Nothing Then
                    port.Write(reply, 0, reply.Length)
                    port.Flush()
                    Console.WriteLine("T: " & ToHex(reply))
                End If
            Loop
        End Using
    End Sub

    ''' <summary>
    ''' The 25-byte A2 record: yy MM dd hh mm ss, a spare byte, T and RH as Singles, then CO2, PM2.5,
    ''' HCHO, PM10 and TVOC as 16-bit values, all little-endian.
    ''' </summary>
    Function RecordFrame(fields() As String) As Byte()
        Dim stamp() As String = fields(0).Split("-"c, " "c, ":"c)
        Dim payload As New List(Of Byte) From {stamp(0) - 2000, stamp(1), stamp(2), stamp(3), stamp(4), stamp(5), 0}
        payload.AddRange(BitConverter.GetBytes(Single.Parse(fields(4), CultureInfo.InvariantCulture)))
        payload.AddRange(BitConverter.GetBytes(Single.Parse(fields(5), CultureInfo.InvariantCulture)))
        For Each i As Integer In {3, 1, 7, 2, 6}
            payload.AddRange(BitConverter.GetBytes(UShort.Parse(fields(i))))
        Next
        Return Frame(&HA2, payload.ToArray())
    End Function

    Function Frame(cmd As Byte, payload() As Byte) As Byte()
        Dim bytes As New List(Of Byte) From {&HAA, &H55, cmd, payload.Length}
        bytes.AddRange(payload)
        bytes.Add(check.MB_CheckSumF(bytes.ToArray(), bytes.Count))
        Return bytes.ToArray()
    End Function

    Function ToHex(bytes() As Byte) As String
        Return String.Join(" ", bytes.Select(Function(b) b.ToString("X2")))
    End Function
End Module
