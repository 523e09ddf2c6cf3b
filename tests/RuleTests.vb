''' <summary>
''' The rules, checks and error paths the jobs rest on.
''' </summary>
Public Class RuleTests
    ''' <summary>
    ''' april30 has a 25-byte payload, so with 4 header bytes and 1 checksum byte it is 30 long;
    ''' index 29 is its checksum.
    ''' </summary>
    Private ReadOnly april30 As Byte() = Record({21, 4, 30, 10, 0, 0}, 21, 50, 900, 15, 10, 25, 100)

    <Fact>
    Sub ChecksumsAndFramesFollowTheProtocol()
        ' tx has 17 bytes, room for every frame built here; txLen receives how many each builder
        ' filled.
        Dim tx(16) As Byte, txLen As Byte
        Dim comm As New uart_comm
        Assert.Equal(CByte(&HFC), Check.MB_CheckSumF({1, 2}, 2))
        Assert.Equal(CUShort(&HA84), Check.MB_CRC16({1, 3, 0, 0, 0, 1}, 6))
        Assert.Equal(CUShort(&HFFFF), Check.MB_CRC16({}, 0))
        ' Only the first 257 bytes of the zeroed buffer are used, so a length above 255 must be
        ' taken and give 0.
        Assert.Equal(CUShort(0), Check.MB_CRC16(New Byte(299) {}, 257))
        comm.get_send_data_buff(&HA0, tx, txLen)
        ' The A0 request has a one-byte payload of 0, so txLen is 6: two header bytes, command,
        ' length, payload, checksum.
        Assert.Equal({&HAA, &H55, &HA0, 1, 0, &H5F}, tx.Take(txLen).Select(Function(b) CInt(b)))
        comm.get_send_check_error_buff(&HA2, tx, txLen)
        ' Both error frames use command A3 with a one-byte payload: 1 for a checksum error, 2 for
        ' a parameter error; the A2 passed in does not appear in them.
        Assert.Equal({&HAA, &H55, &HA3, 1, &H5C}, tx.Take(txLen).Select(Function(b) CInt(b)))
        comm.get_send_para_error_buff(&HA2, tx, txLen)
        Assert.Equal({&HAA, &H55, &HA3, 2, &H5B}, tx.Take(txLen).Select(Function(b) CInt(b)))
    End Sub

    <Fact>
    Sub HexBytesToStringFormatsAllOrTheFirstBytes()
        Using form As Form1 = Shown()
            ' Each byte becomes two upper-case hex digits and a space, trailing one included; a
            ' count limits the bytes, and 0 gives "".
            Assert.Equal("0A FF ", form.HexBytesToString({&HA, &HFF}))
            Assert.Equal("0A ", form.HexBytesToString({&HA, &HFF}, 1))
            Assert.Equal("", form.HexBytesToString({&HA}, 0))
        End Using
    End Sub

    <Fact>
    Sub RevDataHandlerStoresARecordAndRefusesBadOnes()
        Using form As Form1 = Shown()
            Dim corrupt() As Byte = april30.ToArray()
            ' Flipping the low bit of the checksum byte makes the frame fail its check, and
            ' rev_data_handler returns 11.
            corrupt(29) = corrupt(29) Xor 1
            Assert.Equal(11US, form.rev_data_handler(corrupt, 30))
            ' The first good copy returns 1; the same frame a second time returns 0.
            Assert.Equal(1US, form.rev_data_handler(april30, 30))
            Assert.Equal(0US, form.rev_data_handler(april30, 30))
            ' Month 13 and hour 24 are out of range, and both return 12.
            Assert.Equal(12US, form.rev_data_handler(Record({21, 13, 1, 0, 0, 0}, 21, 50, 900, 15, 10, 25, 100), 30))
            Assert.Equal(12US, form.rev_data_handler(Record({21, 4, 30, 24, 0, 0}, 21, 50, 900, 15, 10, 25, 100), 30))
            ' An A2 frame with payload 4 returns 0, while payload 5, the end marker, returns 2.
            Assert.Equal(0US, form.rev_data_handler(Frame(&HA2, 4), 6))
            Assert.Equal(2US, form.rev_data_handler(Frame(&HA2, 5), 6))
        End Using
    End Sub

    <Fact>
    Sub FindRefusesNoTypeLongPeriodsAndImpossibleStamps()
        Using rig As New Rig
            rig.Download(Record({21, 2, 30, 0, 0, 0}, 20, 50, 900, 9, 10, 25, 100), april30, Record({21, 4, 31, 0, 0, 0}, 20, 50, 900, 9, 10, 25, 100), Record({21, 5, 1, 0, 0, 0}, 20, 50, 300, 9, 10, 25, 100))
            ' No type is checked yet, so Find shows only "unselected type!".
            Assert.Equal({"unselected type!"}, Answered(Sub() rig.Form.btnFind.PerformClick()))
            rig.Form.cboxCO2.Checked = True
            rig.Form.dtpStartDate.Value = New Date(2021, 4, 1)
            ' 1 April to 2 May spans 31 days and is refused; ending on 1 May gives 30 days and is
            ' accepted.
            rig.Form.dtpEndDate.Value = New Date(2021, 5, 2)
            Assert.Equal({"error!! day > 30"}, Answered(Sub() rig.Form.btnFind.PerformClick()))
            rig.Form.dtpEndDate.Value = New Date(2021, 5, 1)
            rig.Form.btnFind.PerformClick()
            ' Only the two possible stamps are listed; the 30 February and 31 April records give
            ' no rows.
            Assert.Equal({"2021/04/30 10:00:00", "2021/05/01 00:00:00"}, rig.Form.dgvDataDis.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value))
            Assert.Equal({"900", "0"}, rig.Form.dgvDataDis.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(1).Value))
        End Using
    End Sub

    <Theory>
    <InlineData(0, "no link device.")>
    <InlineData(1, "device broken link.")>
    Sub DownloadGivesUpAfterThreeUnansweredRequests(answered As Integer, label As String)
        Using rig As New Rig
            Dim requests As Integer = 0
            rig.Form.btnGetdata.PerformClick()
            rig.Run(Function(rx)
                        requests += 1
                        Return If(requests <= answered, april30, Nothing)
                    End Function, Function() rig.Form.btnGetdata.Enabled)
            Assert.Equal(label, rig.Form.lblGetting.Text)
            Assert.Equal(answered + 3, requests)
        End Using
    End Sub

    <Theory>
    <InlineData(True, "CHECK ERROR", "AA 55 A3 01 5C ")>
    <InlineData(False, "PARA ERROR", "AA 55 A3 02 5B ")>
    Sub ABadRecordIsLoggedAndAnsweredWithTheErrorFrame(corrupt As Boolean, mark As String, errorFrame As String)
        Using rig As New Rig
            ' The bad record is april30 with its checksum flipped, or a record whose minute is 60.
            Dim bad() As Byte = If(corrupt, april30.ToArray(), Record({21, 4, 30, 10, 60, 0}, 21, 50, 900, 15, 10, 25, 100))
            If corrupt Then bad(29) = bad(29) Xor 1
            Dim received As New List(Of String)
            rig.Form.btnGetdata.PerformClick()
            rig.Run(Function(rx)
                        received.Add(rig.Form.HexBytesToString(rx))
                        ' Run stops once the device has seen two frames: the A0 request and the
                        ' form's answer to the bad record.
                        Return If(received.Count = 1, bad, Nothing)
                    End Function, Function() received.Count = 2)
            ' The log shows the bad frame's hex directly followed by its mark.
            Assert.Contains(rig.Form.HexBytesToString(bad) & mark, rig.Form.tbxlog.Text)
            Assert.Equal(errorFrame, received(1))
        End Using
    End Sub

    <Fact>
    Sub SyncClockFailsWithoutAnAckWithinOneSecond()
        Using rig As New Rig
            rig.Form.btnSyncSysTime.PerformClick()
            Dim sent As Date = Now
            ' The device never answers, and the failure box must come between 0.9 and 2 seconds
            ' after the click.
            Dim shown = rig.Run(Function(rx) Nothing, Function() rig.Form.btnSyncSysTime.Enabled)
            Assert.Equal({"sync system time failure !!!"}, shown)
            Assert.InRange((Now - sent).TotalSeconds, 0.9, 2)
        End Using
    End Sub

    <Fact>
    Sub APortThatCannotOpenShowsComError()
        Using form As Form1 = Shown()
            form.cbxUartPort.Text = "/dev/ttyNONE"
            ' A path with no device behind it fails to open, so only "COM ERROR" is shown and the
            ' button stays "No link".
            Assert.Equal({"COM ERROR"}, Answered(Sub() form.BtnUartState.PerformClick()))
            Assert.Equal("No link", form.BtnUartState.Text)
        End Using
    End Sub

    <Fact>
    Sub SaveAsksForAFolderFirst()
        Using rig As New Rig
            rig.Download(april30)
            ' Records are stored but no folder was picked, so Save shows only the path prompt.
            Assert.Equal({"please select a file path!"}, Answered(Sub() rig.Form.btnSaveFile.PerformClick()))
        End Using
    End Sub
End Class
