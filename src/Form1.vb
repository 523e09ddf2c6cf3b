' Runs a serial-port desktop tool that pulls up to 720 timestamped environmental records from a
' device, shows the ones in a chosen date range in a grid, and exports the grid to an Excel
' workbook. The link button opens the port at 115200 8N1. The fetch button then starts timGetdata,
' whose ticks send request frames, while Sp_Receiving, fed by the port's DataReceived event,
' parses replies through rev_data_handler into the shared envData and envDataTimer tables. The
' handler advances envGetNum and envGettingStatus, and the next tick reads them to decide whether
' to ask again, give up after three unanswered ticks, or finish. A separate time-sync command uses
' TimOutTimer as its reply deadline, and GetDataStatus decides whether received bytes are parsed
' at all.
Imports System.IO.Ports
Public Class Form1
    Public Const GDI_Y_ug_m3 As Integer = 0
    Public Const GDI_Y_ppm As Integer = 1
    Public Const GDI_Y_T As Integer = 2
    Public Const GDI_Y_RH As Integer = 3
    Private c16Check As crc16_check = New crc16_check
    Private devDataCls As dev_data = New dev_data
    Private uartComm As uart_comm = New uart_comm

    ''' <summary>
    ''' True while SerialPort1 is open through the link button; the link toggle and the closing
    ''' handler both read it to decide whether to close the port.
    ''' </summary>
    Private UartState As Boolean = False
    ''' <summary>
    ''' Set while a fetch or a time sync is waiting for replies. Sp_Receiving drains the port but
    ''' drops everything it reads while this is False, so bytes arriving outside those windows are
    ''' never parsed.
    ''' </summary>
    Private GetDataStatus As Boolean = False

    ''' <summary>
    ''' One row per record slot, indexed by envGetNum. Columns 0 to 8 hold PM2.5, PM10, CO2,
    ''' temperature, humidity, TVOC, HCHO, O3 and NO2, the order create_cells_data reads them in. A
    ''' value that fails its range check in rev_data_handler leaves the slot's previous value, which
    ''' is zero after a reset.
    ''' </summary>
    Private envData(730, 10) As Single
    ''' <summary>
    ''' Timestamp of each slot as year minus 2000, month, day, hour, minute and second. The reset
    ''' value 20,1,1,0,0,0 passes judge_timer_valid as 2020-01-01 00:00:00, so btnFind_Click treats
    ''' unfilled slots as having a valid time.
    ''' </summary>
    Private envDataTimer(730, 6) As Byte
    ''' <summary>
    ''' Six timestamp bytes of the last accepted record; a frame carrying the same six bytes is
    ''' treated as a repeat and not stored again.
    ''' </summary>
    Private rx_envDataNow(6) As Byte
    ''' <summary>
    ''' Number of records accepted in the current fetch. It is also the slot the next record goes
    ''' into and the progress bar value.
    ''' </summary>
    Private envGetNum As UInt16 = 0
    ''' <summary>
    ''' Fetch phase read by timGetdata_Tick: 0 before any record, 1 once the first has arrived, 2
    ''' after 720 records or an end frame.
    ''' </summary>
    Private envGettingStatus As UInt16 = 0
    ''' <summary>
    ''' Requests sent since the last accepted record; reaching 3 ends the fetch, and
    ''' rev_data_handler clears it on every stored record.
    ''' </summary>
    Private s_retry_cnt As UInt16 = 0

    Private SaveFilePathString As String
    Private sampleRecordFrame As Byte() = {&HAA, &H55, &HA2, 25, 21, &H42, 8, 5, 5, 5, 2, &H0, &H0, &H0, 26, &H0, &H0, &H0, 51, &H0, 16, &H0, 32, &H0, 48, &H0, 64, &H0, 80, &HD4}

    ''' <summary>
    ''' Error-reply frame built by uartComm when a received frame fails its checksum or field
    ''' checks; error_break_len is how many of its bytes are written to the port.
    ''' </summary>
    Private error_break_buff(10) As Byte
    Private error_break_len As UInt16
    ''' <summary>
    ''' Closes the port on exit if the link button opened it, so the COM port is released; closing
    ''' itself is never cancelled.
    ''' </summary>
    Private Sub Form1_Closing(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.FormClosing

        e.Cancel = False

        If UartState = True Then
            UartState = False
            SerialPort1.Close()
        End If

    End Sub
    ''' <summary>
    ''' Shows the splash form for 1.5 s, with Refresh and DoEvents letting it paint before the
    ''' blocking sleep. It then lists the available COM ports and puts both record tables into the
    ''' same reset state btnGetdata_Click uses.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim flash As New FlashScn

        flash.Show()
        flash.Refresh()
        Application.DoEvents()
        System.Threading.Thread.Sleep(1500)
        flash.Close()


        Dim comArray() As String = SerialPort.GetPortNames
        Dim comStr As String
        For Each comStr In comArray
            cbxUartPort.Items.Add(comStr)
        Next


        For i As UInt16 = 0 To 730
            envDataTimer(i, 0) = 20
            envDataTimer(i, 1) = 1
            envDataTimer(i, 2) = 1
            envDataTimer(i, 3) = 0
            envDataTimer(i, 4) = 0
            envDataTimer(i, 5) = 0
        Next

        For i As UInt16 = 0 To 730
            envData(i, 0) = 0.0
            envData(i, 1) = 0.0
            envData(i, 2) = 0.0
            envData(i, 3) = 0.0
            envData(i, 4) = 0.0
            envData(i, 5) = 0.0
            envData(i, 6) = 0.0
            envData(i, 7) = 0.0
            envData(i, 8) = 0.0
        Next

        TimOutTimer.Enabled = False
    End Sub

    ''' <summary>
    ''' PortName can only be changed while the port is closed, so this must run before Open; the
    ''' rest fixes the frame format at 8 data bits, one stop bit and no parity.
    ''' </summary>
    Private Sub serial_port1_init(baud As Integer)
        SerialPort1.BaudRate = baud
        SerialPort1.PortName = cbxUartPort.Text
        SerialPort1.DataBits = 8
        SerialPort1.StopBits = StopBits.One
        SerialPort1.Parity = Parity.None
    End Sub

    ''' <summary>
    ''' Formats every byte as two uppercase hex digits followed by a space, so {&amp;HAA, &amp;H5}
    ''' gives "AA 05 ".
    ''' </summary>
    Public Function HexBytesToString(ByRef bytes() As Byte) As String
        Dim str As String = ""
        For i As Integer = 0 To bytes.Length - 1
            str &= bytes(i).ToString("X02") & " "
        Next
        Return str
    End Function

    ''' <summary>
    ''' Toggles the link. A successful open at 115200 enables fetching and time sync, while a failed
    ''' open or a close disables every query, export and filter control and stops both timers. Any
    ''' exception, such as an empty or busy port name, only shows COM ERROR.
    ''' </summary>
    Private Sub BtnUartState_Click(sender As System.Object, e As System.EventArgs) Handles BtnUartState.Click
        Try
            If UartState = False Then
                Call serial_port1_init(115200)
                SerialPort1.Open()
                If SerialPort1.IsOpen = True Then
                    UartState = True
                    BtnUartState.ForeColor = Color.MediumTurquoise
                    BtnUartState.Text = "link"

                    btnGetdata.Enabled = True
                    btnSyncSysTime.Enabled = True
                Else
                    UartState = False
                    BtnUartState.ForeColor = Color.Black
                    BtnUartState.Text = "No link"

                    btnGetdata.Enabled = False
                    btnFind.Enabled = False
                    btnSaveFile.Enabled = False
                    cboxPM25.Enabled = False
                    cboxPM10.Enabled = False
                    cboxCO2.Enabled = False
                    cboxTP.Enabled = False
                    cboxRH.Enabled = False
                    cboxTVOC.Enabled = False
                    cboxHCHO.Enabled = False
                    cboxO3.Enabled = False
                    cboxNO2.Enabled = False
                    dtpStartDate.Enabled = False
                    dtpEndDate.Enabled = False

                    GetDataStatus = False
                    timGetdata.Enabled = False
                    TimOutTimer.Enabled = False
                    btnSyncSysTime.Enabled = False
                    lblGetting.Text = "..."
                End If
            Else
                SerialPort1.Close()
                UartState = False
                BtnUartState.ForeColor = Color.Black
                BtnUartState.Text = "No link"
                btnGetdata.Enabled = False
                btnFind.Enabled = False
                btnSaveFile.Enabled = False
                cboxPM25.Enabled = False
                cboxPM10.Enabled = False
                cboxCO2.Enabled = False
                cboxTP.Enabled = False
                cboxRH.Enabled = False
                cboxTVOC.Enabled = False
                cboxHCHO.Enabled = False
                cboxO3.Enabled = False
                cboxNO2.Enabled = False
                dtpStartDate.Enabled = False
                dtpEndDate.Enabled = False
                timGetdata.Enabled = False
                TimOutTimer.Enabled = False
                btnSyncSysTime.Enabled = False
                lblGetting.Text = "..."
            End If
        Catch ex As Exception
            MessageBox.Show("COM ERROR")

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the port list so devices plugged in after start-up can be chosen.
    ''' </summary>
    Private Sub btnUartFlush_Click(sender As System.Object, e As System.EventArgs) Handles btnUartFlush.Click
        cbxUartPort.Items.Clear()
        Dim comArray() As String = SerialPort.GetPortNames
        Dim comStr As String
        For Each comStr In comArray
            cbxUartPort.Items.Add(comStr)
        Next
    End Sub


    ''' <summary>
    ''' Formats only the first len bytes, because the send and receive buffers are larger than the
    ''' frame they hold.
    ''' </summary>
    Public Function HexBytesToString(bytes() As Byte, len As UInt16) As String
        Dim str As String = ""
        For i As Integer = 0 To len - 1
            str &= bytes(i).ToString("X02") & " "
        Next
        Return str
    End Function
    ''' <summary>
    ''' Runs on the port's worker thread. Invoke moves parsing onto the UI thread, where the
    ''' controls and the shared tables are used, and blocks this thread until Sp_Receiving returns.
    ''' </summary>
    Public Sub Sp_DataReceived(ByVal sender As Object, ByVal e As IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort1.DataReceived
        Me.Invoke(New EventHandler(AddressOf Sp_Receiving))
    End Sub

    ''' <summary>
    ''' Reads whatever is buffered as one frame and acts on rev_data_handler's code: 1 or 2 for a
    ''' stored record or an end of data, 11 for a checksum mismatch, 12 for a field out of range,
    ''' 100 for a time-sync acknowledgement, and 0 for anything else, including a repeated record.
    ''' </summary>
    Private Sub Sp_Receiving(ByVal sender As Object, ByVal e As EventArgs)

        Try
            If SerialPort1.BytesToRead > 0 Then
                ' Waits 20 ms so the rest of a frame can arrive before reading, since one reply
                ' may raise DataReceived more than once; bytes arriving after the read are dropped
                ' by DiscardInBuffer.
                System.Threading.Thread.Sleep(20)
                Dim rbuffTmp(1024) As Byte
                Dim rlenTmp As UInt16 = 0
                Dim revErrorStatus As UInt16 = 0

                rlenTmp = SerialPort1.BytesToRead
                SerialPort1.Read(rbuffTmp, 0, SerialPort1.BytesToRead)
                SerialPort1.DiscardInBuffer()


                ' The buffer is drained before this check, so bytes that arrive while nothing is
                ' pending do not linger and get mixed into the next reply.
                If GetDataStatus = False Then
                    Exit Sub
                End If
                revErrorStatus = rev_data_handler(rbuffTmp, rlenTmp)

                If revErrorStatus = 1 Or revErrorStatus = 2 Then
                    ' Cuts the next tick to 10 ms so the following record is requested almost at
                    ' once after a success.
                    timGetdata.Interval = 10
                    tbxlog.AppendText(Format(DateTime.Now, "[HH:mm:ss.fff]") & "R: " & HexBytesToString(rbuffTmp, rlenTmp) & vbCrLf + vbCrLf)
                ElseIf revErrorStatus = 11 Then
                    tbxlog.AppendText(Format(DateTime.Now, "[HH:mm:ss.fff]") & "R: " & HexBytesToString(rbuffTmp, rlenTmp) & "CHECK ERROR" & vbCrLf + vbCrLf)
                    ' rbuff(2), the received command byte, is used to build the error reply, and
                    ' the 600 ms interval then delays the next request tick.
                    uartComm.get_send_check_error_buff(rbuffTmp(2), error_break_buff, error_break_len)
                    SerialPort1.Write(error_break_buff, 0, error_break_len)
                    tbxlog.AppendText(Format(DateTime.Now, "[HH:mm:ss.fff]") & "T: " & HexBytesToString(error_break_buff, error_break_len) & vbCrLf + vbCrLf)
                    timGetdata.Interval = 600
                ElseIf revErrorStatus = 12 Then
                    tbxlog.AppendText(Format(DateTime.Now, "[HH:mm:ss.fff]") & "R: " & HexBytesToString(rbuffTmp, rlenTmp) & "PARA ERROR" & vbCrLf + vbCrLf)
                    uartComm.get_send_para_error_buff(rbuffTmp(2), error_break_buff, error_break_len)
                    SerialPort1.Write(error_break_buff, 0, error_break_len)
                    tbxlog.AppendText(Format(DateTime.Now, "[HH:mm:ss.fff]") & "T: " & HexBytesToString(error_break_buff, error_break_len) & vbCrLf + vbCrLf)
                    timGetdata.Interval = 600
                ElseIf revErrorStatus = 100 Then

                    tbxlog.AppendText(Format(DateTime.Now, "[HH:mm:ss.fff]") & "R: " & HexBytesToString(rbuffTmp, rlenTmp) & vbCrLf + vbCrLf)
                Else
                    ' Code 0 ends up here, so a repeated record or an unrecognised frame is logged
                    ' with ERROR but gets no reply.
                    tbxlog.AppendText(Format(DateTime.Now, "[HH:mm:ss.fff]") & "R: " & HexBytesToString(rbuffTmp, rlenTmp) & "ERROR" & vbCrLf + vbCrLf)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Builds one grid row for slot num: the formatted time, then one cell per checked type in the
    ''' fixed order PM2.5, PM10, CO2, T, RH, TVOC, HCHO, O3, NO2. This matches the order in which
    ''' btnFind_Click writes headers, so each value lands under its own header. Temperature and
    ''' humidity show one decimal; the rest use default Single formatting.
    ''' </summary>
    Private Sub create_cells_data(num As UInt16, datev As DateTime)
        Dim newrow As New DataGridViewRow
        Dim newcell As DataGridViewTextBoxCell

        newcell = New DataGridViewTextBoxCell()
        ' btnFind_Click compares against this exact string to find timestamps already in the grid,
        ' so both formats must stay identical.
        newcell.Value = datev.ToString("yyyy/MM/dd HH:mm:ss")
        newrow.Cells.Add(newcell)

        If cboxPM25.Checked = True Then
            newcell = New DataGridViewTextBoxCell()
            newcell.Value = envData(num, 0).ToString
            newrow.Cells.Add(newcell)
        End If

        If cboxPM10.Checked = True Then
            newcell = New DataGridViewTextBoxCell()
            newcell.Value = envData(num, 1).ToString
            newrow.Cells.Add(newcell)
        End If

        If cboxCO2.Checked = True Then
            newcell = New DataGridViewTextBoxCell()
            newcell.Value = envData(num, 2).ToString
            newrow.Cells.Add(newcell)
        End If

        If cboxTP.Checked = True Then
            newcell = New DataGridViewTextBoxCell()
            newcell.Value = envData(num, 3).ToString("F1")
            newrow.Cells.Add(newcell)
        End If

        If cboxRH.Checked = True Then
            newcell = New DataGridViewTextBoxCell()
            newcell.Value = envData(num, 4).ToString("F1")
            newrow.Cells.Add(newcell)
        End If

        If cboxTVOC.Checked = True Then
            newcell = New DataGridViewTextBoxCell()
            newcell.Value = envData(num, 5).ToString
            newrow.Cells.Add(newcell)
        End If

        If cboxHCHO.Checked = True Then
            newcell = New DataGridViewTextBoxCell()
            newcell.Value = envData(num, 6).ToString
            newrow.Cells.Add(newcell)
        End If

        If cboxO3.Checked = True Then
            newcell = New DataGridViewTextBoxCell()
            newcell.Value = envData(num, 7).ToString
            newrow.Cells.Add(newcell)
        End If

        If cboxNO2.Checked = True Then
            newcell = New DataGridViewTextBoxCell()
            newcell.Value = envData(num, 8).ToString
            newrow.Cells.Add(newcell)
        End If

        dgvDataDis.Rows.Add(newrow)
    End Sub
    ''' <summary>
    ''' Refills the grid with the stored slots whose timestamps fall between the two pickers. At
    ''' least one type must be checked, and the end may be at most 30 whole days after the start;
    ''' span.Days truncates, so a gap of 30 days and 23 hours still passes.
    ''' </summary>
    Private Sub btnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind.Click
        If (cboxPM25.Checked = False And cboxPM10.Checked = False And cboxCO2.Checked = False And cboxTP.Checked = False And cboxRH.Checked = False And cboxTVOC.Checked = False And cboxHCHO.Checked = False And cboxO3.Checked = False And cboxNO2.Checked = False) Then
            MessageBox.Show("unselected type!")
            Exit Sub
        End If

        Dim span As TimeSpan
        span = dtpEndDate.Value - dtpStartDate.Value
        If span.Days > 30 Or span.Days < 0 Then
            MessageBox.Show("error!! day > 30")
            Exit Sub
        End If

        dgvDataDis.Rows.Clear()
        ' All ten headers are blanked first because ExportExcel counts the non-blank headers to
        ' decide how many columns to write.
        For i As Integer = 0 To 9
            dgvDataDis.Columns(i).HeaderCell.Value = ""
        Next
        ' Headers are assigned from column 1 upward in the same order create_cells_data appends
        ' cells; with PM10 and RH checked, PM10 goes in column 1 and RH in column 2.
        Dim comIndex As Byte = 1
        dgvDataDis.Columns(0).HeaderCell.Value = "Date"
        If cboxPM25.Checked = True Then
            dgvDataDis.Columns(comIndex).HeaderCell.Value = "PM2.5"
            comIndex = comIndex + 1
        End If
        If cboxPM10.Checked = True Then
            dgvDataDis.Columns(comIndex).HeaderCell.Value = "PM10"
            comIndex = comIndex + 1
        End If
        If cboxCO2.Checked = True Then
            dgvDataDis.Columns(comIndex).HeaderCell.Value = "CO2"
            comIndex = comIndex + 1
        End If
        If cboxTP.Checked = True Then
            dgvDataDis.Columns(comIndex).HeaderCell.Value = "T"
            comIndex = comIndex + 1
        End If
        If cboxRH.Checked = True Then
            dgvDataDis.Columns(comIndex).HeaderCell.Value = "RH"
            comIndex = comIndex + 1
        End If
        If cboxTVOC.Checked = True Then
            dgvDataDis.Columns(comIndex).HeaderCell.Value = "TVOC"
            comIndex = comIndex + 1
        End If
        If cboxHCHO.Checked = True Then
            dgvDataDis.Columns(comIndex).HeaderCell.Value = "HCHO"
            comIndex = comIndex + 1
        End If
        If cboxO3.Checked = True Then
            dgvDataDis.Columns(comIndex).HeaderCell.Value = "O3"
            comIndex = comIndex + 1
        End If
        If cboxNO2.Checked = True Then
            dgvDataDis.Columns(comIndex).HeaderCell.Value = "NO2"
            comIndex = comIndex + 1
        End If

        Dim timertmp(6) As Byte
        Dim dstart As DateTime = dtpStartDate.Value
        Dim dend As DateTime = dtpEndDate.Value
        ' Scans slots 0 to 720 inclusive, which covers the 720 slots a full fetch fills plus one
        ' more.
        For i As UInt16 = 0 To 720
            timertmp(0) = envDataTimer(i, 0)
            timertmp(1) = envDataTimer(i, 1)
            timertmp(2) = envDataTimer(i, 2)
            timertmp(3) = envDataTimer(i, 3)
            timertmp(4) = envDataTimer(i, 4)
            timertmp(5) = envDataTimer(i, 5)
            ' judge_timer_valid returns 1 for an impossible date, which the DateTime constructor
            ' below would reject by throwing, so such slots are skipped.
            If judge_timer_valid(timertmp) = 1 Then
                Continue For
            End If

            Dim dtr As New DateTime(envDataTimer(i, 0) + 2000, envDataTimer(i, 1), envDataTimer(i, 2), envDataTimer(i, 3), envDataTimer(i, 4), envDataTimer(i, 5))
            Dim jdata As UInt16 = 0
            Dim findflag As Byte = 0
            ' Linear search of the rows added so far. The first slot with a given time wins, and
            ' later slots with the same time are dropped. All slots still at the reset value share
            ' 2020-01-01 00:00:00, so at most one such row appears when the range includes that
            ' time.
            If dgvDataDis.Rows.Count > 0 Then
                For jdata = 0 To dgvDataDis.Rows.Count - 1
                    If (dgvDataDis.Rows(jdata).Cells(0).Value.ToString = dtr.ToString("yyyy/MM/dd HH:mm:ss")) Then
                        findflag = 1
                        Exit For
                    End If
                Next
            End If
            If (findflag = 1) Then
                Continue For
            End If
            ' Both ends are inclusive and compared against the pickers' full date-and-time values.
            If (dtr >= dstart And dtr <= dend) Then
                create_cells_data(i, dtr)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Starts a fetch. GetDataStatus lets replies be parsed, the phase, count and retry counters
    ''' return to zero, and every slot is reset, so nothing from an earlier fetch survives. The
    ''' duplicate reference becomes an all-zero timestamp, which no record that passes the month and
    ''' day checks can have. The first tick fires after 500 ms.
    ''' </summary>
    Private Sub btnGetdata_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetdata.Click
        btnGetdata.Enabled = False
        GetDataStatus = True
        timGetdata.Interval = 500
        timGetdata.Enabled = True
        envGettingStatus = 0
        envGetNum = 0
        s_retry_cnt = 0
        lblGetting.Text = "start link device..."
        rx_envDataNow(0) = 0
        rx_envDataNow(1) = 0
        rx_envDataNow(2) = 0
        rx_envDataNow(3) = 0
        rx_envDataNow(4) = 0
        rx_envDataNow(5) = 0

        For i As UInt16 = 0 To 730
            envDataTimer(i, 0) = 20
            envDataTimer(i, 1) = 1
            envDataTimer(i, 2) = 1
            envDataTimer(i, 3) = 0
            envDataTimer(i, 4) = 0
            envDataTimer(i, 5) = 0
        Next

        For i As UInt16 = 0 To 730
            envData(i, 0) = 0.0
            envData(i, 1) = 0.0
            envData(i, 2) = 0.0
            envData(i, 3) = 0.0
            envData(i, 4) = 0.0
            envData(i, 5) = 0.0
            envData(i, 6) = 0.0
            envData(i, 7) = 0.0
            envData(i, 8) = 0.0
        Next
        pgbGetDataSta.Value = 0
        btnSyncSysTime.Enabled = False
    End Sub

    ''' <summary>
    ''' Drives the fetch from envGettingStatus. Phase 0 sends command 160 up to three times, 500 ms
    ''' apart, then reports that no device answered. Phase 1 sends command 163 each tick; because
    ''' every stored record clears s_retry_cnt, three ticks in a row without a record end the fetch.
    ''' Phase 2 only shows completion. Each send sets the interval back to 500 ms, and a successful
    ''' reply then lowers it to 10 ms.
    ''' </summary>
    Private Sub timGetdata_Tick(sender As System.Object, e As System.EventArgs) Handles timGetdata.Tick
        Dim tBuff(16) As Byte
        Dim txLen As UInt16
        If envGettingStatus = 0 Then

            If s_retry_cnt < 3 Then
                uartComm.get_send_data_buff(160, tBuff, txLen)
                SerialPort1.Write(tBuff, 0, txLen)

                tbxlog.AppendText(Format(DateTime.Now, "[HH:mm:ss.fff]") & "T: " & HexBytesToString(tBuff, txLen) & vbCrLf + vbCrLf)
                s_retry_cnt = s_retry_cnt + 1
                timGetdata.Interval = 500
            Else
                s_retry_cnt = 0
                timGetdata.Enabled = False
                lblGetting.Text = "no link device."
                GetDataStatus = False
                btnGetdata.Enabled = True
                btnSyncSysTime.Enabled = True
            End If
        ElseIf envGettingStatus = 1 Then

            ' The query and export controls are enabled while envGetNum is still 1, so a search
            ' can run on a partial set while later records keep arriving.
            If envGetNum = 1 Then
                btnFind.Enabled = True

                btnSaveFile.Enabled = True
                cboxPM25.Enabled = True
                cboxPM10.Enabled = True
                cboxCO2.Enabled = True
                cboxTP.Enabled = True
                cboxRH.Enabled = True
                cboxTVOC.Enabled = True
                cboxHCHO.Enabled = True
                cboxO3.Enabled = True
                cboxNO2.Enabled = True
                dtpStartDate.Enabled = True
                dtpEndDate.Enabled = True
                lblGetting.Text = "data getting..."
            End If
            If s_retry_cnt < 3 Then
                pgbGetDataSta.Value = envGetNum
                uartComm.get_send_data_buff(163, tBuff, txLen)
                SerialPort1.Write(tBuff, 0, txLen)
                tbxlog.AppendText(Format(DateTime.Now, "[HH:mm:ss.fff]") & "T: " & HexBytesToString(tBuff, txLen) & vbCrLf + vbCrLf)
                s_retry_cnt = s_retry_cnt + 1
                timGetdata.Interval = 500
            Else
                s_retry_cnt = 0
                timGetdata.Enabled = False
                lblGetting.Text = "device broken link."
                GetDataStatus = False
                btnGetdata.Enabled = True
                btnSyncSysTime.Enabled = True
            End If
        ElseIf envGettingStatus = 2 Then
            ' Phase 2 sends nothing; it fills the progress bar to 720 even when an end frame
            ' stopped the fetch early.
            pgbGetDataSta.Value = 720
            s_retry_cnt = 0
            timGetdata.Enabled = False
            lblGetting.Text = "get data finish."
            GetDataStatus = False
            btnGetdata.Enabled = True
            btnSyncSysTime.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Parses one received buffer. A frame starts with AA 55, then a command byte, a payload length
    ''' at index 3, the payload from index 4, and one check byte at index length + 4. That byte is
    ''' compared with c16Check.MB_CheckSumF over the first length + 4 bytes. For a record (command
    ''' A2, length 25) the check byte sits at index 29 and covers bytes 0 to 28.
    ''' </summary>
    Function rev_data_handler(rbuff() As Byte, rlen As UInt16) As UInt16
        Dim length As UInt16
        Dim receivecrc As Byte
        Dim calccrc As Byte

        length = rbuff(3)
        If (rbuff(0) = &HAA And rbuff(1) = &H55) Then
            receivecrc = rbuff(length + 4)
            calccrc = c16Check.MB_CheckSumF(rbuff, length + 4)
            If (receivecrc <> calccrc) Then
                Return 11
            End If

            If (rbuff(2) = &HA2 And length = 25) Then
                ' A record whose timestamp matches the last accepted one is a repeat and is
                ' returned as 0 without touching any slot or counter.
                If (rx_envDataNow(0) = rbuff(4) And rx_envDataNow(1) = rbuff(5) And rx_envDataNow(2) = rbuff(6) And rx_envDataNow(3) = rbuff(7) And rx_envDataNow(4) = rbuff(8) And rx_envDataNow(5) = rbuff(9)) Then
                    Return 0
                End If

                ' Each timestamp field is checked in turn and written into slot envGetNum as soon
                ' as it passes. The first failure returns 12 without advancing envGetNum, so
                ' fields already written are overwritten when a later record fills the same slot.
                If (rbuff(4) >= 0 And rbuff(4) < 100) Then
                    envDataTimer(envGetNum, 0) = rbuff(4)
                Else
                    envDataTimer(envGetNum, 0) = 0
                    Return 12
                End If
                If (rbuff(5) >= 1 And rbuff(5) <= 12) Then
                    envDataTimer(envGetNum, 1) = rbuff(5)
                Else
                    envDataTimer(envGetNum, 1) = 1
                    Return 12
                End If
                If (rbuff(6) >= 1 And rbuff(6) <= 31) Then
                    envDataTimer(envGetNum, 2) = rbuff(6)
                Else
                    envDataTimer(envGetNum, 2) = 1
                    Return 12
                End If
                If (rbuff(7) >= 0 And rbuff(7) < 24) Then
                    envDataTimer(envGetNum, 3) = rbuff(7)
                Else
                    envDataTimer(envGetNum, 3) = 1
                    Return 12
                End If
                If (rbuff(8) >= 0 And rbuff(8) < 60) Then
                    envDataTimer(envGetNum, 4) = rbuff(8)
                Else
                    envDataTimer(envGetNum, 4) = 1
                    Return 12
                End If
                If (rbuff(9) >= 0 And rbuff(9) < 60) Then
                    envDataTimer(envGetNum, 5) = rbuff(9)
                Else
                    envDataTimer(envGetNum, 5) = 1
                    Return 12
                End If

                ' A timestamp becomes the duplicate reference only after all six of its fields
                ' have passed.
                For i As Integer = 0 To 5
                    rx_envDataNow(i) = rbuff(4 + i)
                Next


                ' After the six time bytes, byte 10 is not read. Bytes 11-14 hold the temperature
                ' and 15-18 the humidity as Singles in BitConverter's machine byte order, followed
                ' by five 16-bit values, low byte first. A value outside its range is skipped and
                ' the slot keeps what it had.
                Dim uint32tmp As UInt32 = 0
                Dim singtmp As Single = 0.0
                Dim memoryArr(4) As Byte
                memoryArr(0) = rbuff(11)
                memoryArr(1) = rbuff(12)
                memoryArr(2) = rbuff(13)
                memoryArr(3) = rbuff(14)
                singtmp = BitConverter.ToSingle(memoryArr, 0)
                If (singtmp >= 0 And singtmp <= 150) Then
                    envData(envGetNum, 3) = singtmp
                End If

                memoryArr(0) = rbuff(15)
                memoryArr(1) = rbuff(16)
                memoryArr(2) = rbuff(17)
                memoryArr(3) = rbuff(18)
                singtmp = BitConverter.ToSingle(memoryArr, 0)
                If (singtmp >= 0 And singtmp <= 99) Then
                    envData(envGetNum, 4) = singtmp
                End If

                ' Bytes 19 and 20 are low then high, so hex 90 01 gives 144 + 1 × 256 = 400, the
                ' smallest CO2 value stored; 5000 is the largest.
                uint32tmp = rbuff(19) + rbuff(20) * 256
                If (uint32tmp >= 400 And uint32tmp <= 5000) Then
                    envData(envGetNum, 2) = uint32tmp
                End If

                ' Bytes 21-22 go to column 0 (PM2.5), 23-24 to column 6 (HCHO), 25-26 to column 1
                ' (PM10) and 27-28 to column 5 (TVOC), so the table order differs from the frame
                ' order.
                uint32tmp = rbuff(21) + rbuff(22) * 256
                If (uint32tmp >= 0 And uint32tmp <= 9999) Then
                    envData(envGetNum, 0) = uint32tmp
                End If

                uint32tmp = rbuff(23) + rbuff(24) * 256
                If (uint32tmp >= 0 And uint32tmp <= 9999) Then
                    envData(envGetNum, 6) = uint32tmp
                End If

                uint32tmp = rbuff(25) + rbuff(26) * 256
                If (uint32tmp >= 0 And uint32tmp <= 999) Then
                    envData(envGetNum, 1) = uint32tmp
                End If

                uint32tmp = rbuff(27) + rbuff(28) * 256
                If (uint32tmp >= 0 And uint32tmp <= 9999) Then
                    envData(envGetNum, 5) = uint32tmp
                End If

                ' A stored record moves on to the next slot and resets the retry budget. The first
                ' record moves the fetch to phase 1, and the 720th ends it with code 2, so a full
                ' fetch fills slots 0 to 719.
                envGetNum = envGetNum + 1
                s_retry_cnt = 0

                If (envGetNum = 1) Then
                    envGettingStatus = 1
                ElseIf (envGetNum = 720) Then
                    envGettingStatus = 2
                    Return 2
                End If

                Return 1
            ElseIf (rbuff(2) = &HA2 And length = 1) Then
                If (rbuff(4) = 5) Then

                    envGettingStatus = 2
                    Return 2
                End If
            ElseIf (rbuff(2) = &H11 And length = 1) Then
                If (rbuff(4) = 0) Then
                    set_sync_time_break_status(1)
                    Return 100
                End If
            End If

        End If
        ' Reached for a bad header, an unknown command or length, or an unexpected one-byte
        ' payload.
        Return 0
    End Function

    ''' <summary>
    ''' Returns 1 when the six bytes cannot form a date and time, and 0 otherwise. The rules are:
    ''' year byte up to 99, month 1-12, day 1-31 with a cap of 30 for April, June, September and
    ''' November and 29 for February, hour under 24, and minute and second under 60. For
    ''' 20,4,31,0,0,0 it returns 1.
    ''' </summary>
    Private Function judge_timer_valid(timerbuff() As Byte) As Byte
        If (timerbuff(0) > 99) Then
            Return 1
        End If
        If (timerbuff(1) = 0 Or timerbuff(1) > 12) Then
            Return 1
        End If
        If (timerbuff(2) = 0 Or timerbuff(2) > 31) Then
            Return 1
        End If
        If (timerbuff(1) = 4 Or timerbuff(1) = 6 Or timerbuff(1) = 9 Or timerbuff(1) = 11) Then
            If (timerbuff(2) > 30) Then
                Return 1
            End If
        ElseIf (timerbuff(1) = 2) Then
            If (timerbuff(2) > 29) Then
                Return 1
            End If
        End If
        If (timerbuff(3) >= 24) Then
            Return 1
        End If
        If (timerbuff(4) >= 60) Then
            Return 1
        End If
        If (timerbuff(5) >= 60) Then
            Return 1
        End If

        Return 0
    End Function
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        tbxlog.Text = ""
    End Sub

    ''' <summary>
    ''' Sends the time-sync frame and arms a 1 s deadline, setting GetDataStatus so Sp_Receiving
    ''' parses the reply. The fetch and sync buttons stay disabled until set_sync_time_break_status
    ''' runs, either from the acknowledgement or from the deadline.
    ''' </summary>
    Private Sub btnSyncSysTime_Click(sender As System.Object, e As System.EventArgs) Handles btnSyncSysTime.Click
        Dim tBuff(32) As Byte
        Dim txLen As UInt16

        btnSyncSysTime.Enabled = False
        btnGetdata.Enabled = False

        uartComm.set_send_sync_system_time_buff(16, tBuff, txLen)
        SerialPort1.Write(tBuff, 0, txLen)
        tbxlog.AppendText(Format(DateTime.Now, "[HH:mm:ss.fff]") & "T: " & HexBytesToString(tBuff, txLen) & vbCrLf + vbCrLf)

        TimOutTimer.Enabled = True
        TimOutTimer.Interval = 1000
        GetDataStatus = True
    End Sub

    ''' <summary>
    ''' Fires only if no acknowledgement stopped the timer within 1000 ms, and reports failure.
    ''' </summary>
    Private Sub TimOutTimer_Tick(sender As System.Object, e As System.EventArgs) Handles TimOutTimer.Tick
        Call set_sync_time_break_status(0)
    End Sub


    ''' <summary>
    ''' Ends a sync attempt: 0 means the deadline passed, any other value means success. The timer
    ''' is stopped before the modal message box, so it cannot tick again while the box is open.
    ''' Clearing GetDataStatus makes Sp_Receiving drop a late acknowledgement.
    ''' </summary>
    Private Sub set_sync_time_break_status(status_t As UInt16)
        btnSyncSysTime.Enabled = True
        btnGetdata.Enabled = True
        GetDataStatus = False
        TimOutTimer.Enabled = False
        If (status_t = 0) Then
            MessageBox.Show("sync system time failure !!!")
        Else
            MessageBox.Show("sync system time succeed !!!")
        End If

    End Sub

    ''' <summary>
    ''' Writes the grid to a new workbook through late-bound Excel automation. It fills header row 1
    ''' at font size 16, writes each grid row from row 2, saves to path, then closes the workbook
    ''' and quits Excel. Excel must be installed, no exception is caught here, and it returns True
    ''' whenever it finishes.
    ''' </summary>
    Public Function ExportExcel(ByVal path As String, ByVal dgv As DataGridView) As Boolean

        Dim xlApp As Microsoft.Office.Interop.Excel.Application
        Dim xlBook As Microsoft.Office.Interop.Excel.Workbook
        Dim xlSheet As Microsoft.Office.Interop.Excel.Worksheet
        xlApp = CreateObject("Excel.Application")
        xlBook = xlApp.Workbooks.Add
        xlSheet = xlBook.Worksheets(1)
        For i As Integer = 0 To dgv.ColumnCount - 1
            xlSheet.Cells(1, i + 1) = dgv.Columns(i).HeaderText
            xlSheet.Cells(1, i + 1).Font.Size = 16
            xlSheet.Cells(1, i + 1).Font.FontStyle = "加粗"
            xlSheet.Cells(1, i + 1).HorizontalAlignment = 3
        Next
        ' Widens column A so the date strings fit.
        xlSheet.Columns("A:A").ColumnWidth = 24
        ' comColumnNum counts the types the last Find put in the grid, by their headers. The
        ' inclusive bound adds the date column: two types give j = 0..2. Excel cells are 1-based and
        ' row 1 holds the headers, hence i + 2 and j + 1.
        Dim comColumnNum As Integer = dgv.Columns.Cast(Of DataGridViewColumn)().Count(Function(c) c.HeaderText <> "") - 1
        For i As Integer = 0 To dgv.Rows.Count - 1
            For j As Integer = 0 To comColumnNum
                xlSheet.Cells(i + 2, j + 1) = dgv(j, i).Value.ToString()
                xlSheet.Cells(i + 2, j + 1).Font.Size = 16
            Next
        Next
        xlBook.SaveAs(path)
        xlSheet = Nothing
        xlBook.Close()
        xlBook = Nothing
        xlApp.Quit()
        xlApp = Nothing
        MessageBox.Show("save succeed")
        Return True
    End Function
    ''' <summary>
    ''' Names the file from the current time as yyyy-MM-dd-HH_mm_ss.xlsx inside the chosen folder.
    ''' VB string comparison treats Nothing as equal to "", so the prompt also appears before any
    ''' folder has been browsed.
    ''' </summary>
    Private Sub btnSaveFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveFile.Click

        If (SaveFilePathString <> "") Then
            ExportExcel(SaveFilePathString + "\" + Format(DateTime.Now, "yyyy-MM-dd-HH_mm_ss") & ".xlsx", dgvDataDis)

        Else
            MessageBox.Show("please select a file path!")
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' SelectedPath is read whichever button closed the dialog, so after Cancel the path is
    ''' whatever the dialog already held.
    ''' </summary>
    Private Sub btnOpenBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenBrowse.Click

        FolderBrowserDialog1.ShowDialog()
        SaveFilePathString = FolderBrowserDialog1.SelectedPath
        tbxFilePath1.Text = SaveFilePathString
    End Sub

End Class
