Imports System.IO
Imports MiniExcelLibs

''' <summary>
''' One test a job, through Form1 as the program builds it.
''' </summary>
Public Class JobTests
    ''' <summary>
    ''' june7 and june8 go through Record with the fields after the stamp in the order T, RH, CO2,
    ''' PM2.5, HCHO, PM10, TVOC, so june7 carries PM2.5 35, CO2 800 and PM10 60, the values the Find
    ''' and Save tests read back.
    ''' </summary>
    Private ReadOnly june7 As Byte() = Record({21, 6, 7, 1, 0, 0}, 25.5, 40.25, 800, 35, 12, 60, 300)
    Private ReadOnly june8 As Byte() = Record({21, 6, 8, 2, 0, 0}, 19, 55, 1200, 8, 30, 20, 150)

    <Fact>
    Sub StartShowsTheMainWindowWithItsIconAndThePortList()
        ' Shown builds and shows a Form1 without a Rig, so no pty pair exists and no port is open
        ' here.
        Using form As Form1 = Shown()
            Assert.Equal("AIR QUALITY DETECTOR PC TOOL V1.0", form.Text)
            Assert.NotNull(form.Icon)
            ' The list must match SerialPort.GetPortNames item for item, in the same order.
            Assert.Equal(IO.Ports.SerialPort.GetPortNames(), form.cbxUartPort.Items.Cast(Of String))
            Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(f) TypeOf f Is FlashScn)
        End Using
    End Sub

    <Fact>
    Sub LinkOpensThePortAndAgainClosesIt()
        ' The Rig constructor already chose its pty end and clicked the button once, so the port
        ' starts open and one more click closes it.
        Using rig As New Rig
            Assert.Equal("link", rig.Form.BtnUartState.Text)
            Assert.True(rig.Form.btnGetdata.Enabled And rig.Form.btnSyncSysTime.Enabled)
            rig.Form.BtnUartState.PerformClick()
            Assert.Equal("No link", rig.Form.BtnUartState.Text)
            Assert.False(rig.Form.SerialPort1.IsOpen Or rig.Form.btnGetdata.Enabled)
        End Using
    End Sub

    <Fact>
    Sub DownloadStoresEachRecordUntilTheEndMarker()
        Using rig As New Rig
            ' Download answers the A0 request with june7, the next request with june8, and every
            ' later one with the A2 end frame whose payload is 5, until btnGetdata is enabled
            ' again.
            rig.Download(june7, june8)
            Assert.Equal("get data finish.", rig.Form.lblGetting.Text)
            ' This is the A0 request frame that uart_comm.get_send_data_buff builds, as RuleTests
            ' also checks.
            Assert.Contains("T: AA 55 A0 01 00 5F", rig.Form.tbxlog.Text)
            Assert.Contains("R: " & rig.Form.HexBytesToString(june8), rig.Form.tbxlog.Text)
            Assert.Contains("R: AA 55 A2 01 05 58", rig.Form.tbxlog.Text)
            Assert.Equal(720, rig.Form.pgbGetDataSta.Value)
            Assert.True(rig.Form.btnFind.Enabled)
        End Using
    End Sub

    <Fact>
    Sub SyncClockSendsThePcTimeAndShowsTheAck()
        Using rig As New Rig
            Dim sent() As Byte = Nothing
            ' The click comes first, and Run then reads the clock frame on the device end and
            ' answers with the 11 ack.
            rig.Form.btnSyncSysTime.PerformClick()
            Dim shown = rig.Run(Function(rx)
                                    sent = rx
                                    Return Frame(&H11, 0)
                                End Function, Function() rig.Form.btnSyncSysTime.Enabled)
            Assert.Equal({"sync system time succeed !!!"}, shown)
            ' Only the first 7 bytes are compared: header, command 10, length 7, then year minus
            ' 2000, month and day.
            Assert.Equal(New Byte() {&HAA, &H55, &H10, 7, Now.Year - 2000, Now.Month, Now.Day}, sent.Take(7))
            ' With 4 header bytes and 7 payload bytes, the frame is 12 long and its checksum at
            ' index 11 covers bytes 0 to 10.
            Assert.Equal(Check.MB_CheckSumF(sent, 11), sent(11))
        End Using
    End Sub

    <Fact>
    Sub FindShowsTheCheckedTypesOfThePeriod()
        Using rig As New Rig
            rig.Download(june7, june8)
            rig.Form.cboxPM25.Checked = True
            rig.Form.cboxTP.Checked = True
            rig.Form.dtpStartDate.Value = New Date(2021, 6, 7)
            rig.Form.dtpEndDate.Value = New Date(2021, 6, 8)
            rig.Form.btnFind.PerformClick()
            Assert.Equal({"Date", "PM2.5", "T", ""}, rig.Form.dgvDataDis.Columns.Cast(Of DataGridViewColumn).Take(4).Select(Function(c) c.HeaderText))
            ' Cells hold strings: the stamp as yyyy/MM/dd HH:mm:ss, then june7's PM2.5 35 and T
            ' 25.5.
            Assert.Equal({"2021/06/07 01:00:00", "35", "25.5"}, rig.Form.dgvDataDis.Rows(0).Cells.Cast(Of DataGridViewCell).Take(3).Select(Function(c) c.Value))
            ' Though june8 falls on the end date, only the june7 row is expected.
            Assert.Equal(1, rig.Form.dgvDataDis.Rows.Count)
        End Using
    End Sub

    <Fact>
    Sub BrowseShowsTheFolderPicked()
        Using form As Form1 = Shown()
            ' The path is set before the click so the dialog, answered with OK by Answered, hands
            ' back this folder.
            form.FolderBrowserDialog1.SelectedPath = Path.GetTempPath()
            Answered(Sub() form.btnOpenBrowse.PerformClick())
            ' Trailing slashes are trimmed on both sides, so the path compares equal with or
            ' without its separator.
            Assert.Equal(Path.GetTempPath().TrimEnd("/"c), form.tbxFilePath1.Text.TrimEnd("/"c))
        End Using
    End Sub

    <Fact>
    Sub SaveWritesTheGridToAWorkbookInTheFolder()
        ' A fresh random folder leaves the workbook as the only .xlsx there, which Single below
        ' needs.
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Using rig As New Rig
            rig.Download(june7, june8)
            rig.Form.cboxCO2.Checked = True
            rig.Form.dtpStartDate.Value = New Date(2021, 6, 1)
            rig.Form.dtpEndDate.Value = New Date(2021, 6, 30)
            rig.Form.btnFind.PerformClick()
            ' PM10 is checked only after Find ran; the first two saved columns are still Date and
            ' CO2.
            rig.Form.cboxPM10.Checked = True
            rig.Form.FolderBrowserDialog1.SelectedPath = folder
            Answered(Sub() rig.Form.btnOpenBrowse.PerformClick())
            Assert.Equal({"save succeed"}, Answered(Sub() rig.Form.btnSaveFile.PerformClick()))
        End Using
        Dim rows = MiniExcel.Query(Directory.GetFiles(folder, "*.xlsx").Single()).Cast(Of IDictionary(Of String, Object)).ToList()
        Assert.Equal(3, rows.Count)
        Assert.Equal({"Date", "CO2"}, rows(0).Values.Take(2))
        Assert.Equal({"2021/06/07 01:00:00", "800"}, rows(1).Values.Take(2))
        Assert.Equal({"2021/06/08 02:00:00", "1200"}, rows(2).Values.Take(2))
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Sub ClearLogEmptiesTheLog()
        Using rig As New Rig
            ' With no records every request gets the end marker, and the exchange still fills the
            ' log for the clear to empty.
            rig.Download()
            rig.Form.btnClear.PerformClick()
            Assert.Equal("", rig.Form.tbxlog.Text)
        End Using
    End Sub

    <Fact>
    Sub CloseClosesTheOpenPort()
        Using rig As New Rig
            ' Closing the window directly, before Dispose closes it again, must leave SerialPort1
            ' closed.
            rig.Form.Close()
            Assert.False(rig.Form.SerialPort1.IsOpen)
        End Using
    End Sub
End Class
