' Fills a caller-supplied byte array with outgoing serial frames and reports the frame size
' through sendlen. Each frame starts with AA 55, then a command byte and a control byte, any
' payload, and a final checksum byte from MB_CheckSumF over all the preceding bytes. The array
' must already hold at least 12 bytes for the time frame and 6 for the others.
Option Explicit On
Public Class uart_comm

    Dim c16Check As New crc16_check


    Public Sub get_send_data_buff(CMD As Byte, ByRef sendbuff As Byte(), ByRef sendlen As Byte)
        Dim crc As Byte

        sendbuff(0) = &HAA
        sendbuff(1) = &H55
        sendbuff(2) = CMD
        sendbuff(3) = &H1
        sendbuff(4) = 0

        crc = c16Check.MB_CheckSumF(sendbuff, 5)
        sendbuff(5) = crc
        sendlen = 6
    End Sub

    Public Sub get_send_check_error_buff(CMD As Byte, ByRef sendbuff As Byte(), ByRef sendlen As Byte)
        Dim crc As Byte

        sendbuff(0) = &HAA
        sendbuff(1) = &H55
        ' Error replies use the command code plus one and carry no payload; the next byte is 1
        ' here and 2 for the parameter error.
        sendbuff(2) = CMD + 1
        sendbuff(3) = &H1

        crc = c16Check.MB_CheckSumF(sendbuff, 4)
        sendbuff(4) = crc
        sendlen = 5
    End Sub

    Public Sub get_send_para_error_buff(CMD As Byte, ByRef sendbuff As Byte(), ByRef sendlen As Byte)
        Dim crc As Byte

        sendbuff(0) = &HAA
        sendbuff(1) = &H55
        sendbuff(2) = CMD + 1
        sendbuff(3) = &H2

        crc = c16Check.MB_CheckSumF(sendbuff, 4)
        sendbuff(4) = crc
        sendlen = 5
    End Sub

    Public Sub set_send_sync_system_time_buff(CMD As Byte, ByRef sendbuff As Byte(), ByRef sendlen As Byte)
        Dim crc As Byte

        Dim mydate As Date = Date.Now

        sendbuff(0) = &HAA
        sendbuff(1) = &H55
        sendbuff(2) = CMD
        sendbuff(3) = &H7
        ' The year is sent as an offset from 2000, so 2024 becomes 24; years up to 2000 are sent
        ' as 0.
        If (mydate.Year > 2000) Then
            sendbuff(4) = mydate.Year - 2000
        Else
            sendbuff(4) = 0
        End If
        sendbuff(5) = mydate.Month
        sendbuff(6) = mydate.Day
        sendbuff(7) = mydate.Hour
        sendbuff(8) = mydate.Minute
        sendbuff(9) = mydate.Second
        ' Uses .NET day-of-week numbering: Sunday is 0 and Saturday is 6.
        sendbuff(10) = mydate.DayOfWeek

        crc = c16Check.MB_CheckSumF(sendbuff, 11)
        sendbuff(11) = crc

        sendlen = 12
    End Sub

    Public Sub check_buff(CMD As Byte, ByRef sendbuff As Byte(), ByRef sendlen As Byte)
        Dim crc As Byte

        ' Builds the same six-byte frame as get_send_data_buff.
        sendbuff(0) = &HAA
        sendbuff(1) = &H55
        sendbuff(2) = CMD
        sendbuff(3) = &H1
        sendbuff(4) = 0

        crc = c16Check.MB_CheckSumF(sendbuff, 5)
        sendbuff(5) = crc
        sendlen = 6
    End Sub


End Class
