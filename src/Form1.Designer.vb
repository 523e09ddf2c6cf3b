<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnUartFlush = New System.Windows.Forms.Button()
        Me.cbxUartPort = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BtnUartState = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cboxPM25 = New System.Windows.Forms.CheckBox()
        Me.cboxCO2 = New System.Windows.Forms.CheckBox()
        Me.cboxPM10 = New System.Windows.Forms.CheckBox()
        Me.cboxTP = New System.Windows.Forms.CheckBox()
        Me.cboxRH = New System.Windows.Forms.CheckBox()
        Me.cboxNO2 = New System.Windows.Forms.CheckBox()
        Me.cboxHCHO = New System.Windows.Forms.CheckBox()
        Me.cboxO3 = New System.Windows.Forms.CheckBox()
        Me.cboxTVOC = New System.Windows.Forms.CheckBox()
        Me.dgvDataDis = New System.Windows.Forms.DataGridView()
        Me.dataTimer = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PM25 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PM10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CO2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TEMP = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RH = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TVOC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HCHO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.O3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NO2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnFind = New System.Windows.Forms.Button()
        Me.dtpStartDate = New System.Windows.Forms.DateTimePicker()
        Me.dtpEndDate = New System.Windows.Forms.DateTimePicker()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.pgbGetDataSta = New System.Windows.Forms.ProgressBar()
        Me.lblGetting = New System.Windows.Forms.Label()
        Me.btnGetdata = New System.Windows.Forms.Button()
        Me.timGetdata = New System.Windows.Forms.Timer(Me.components)
        Me.tbxlog = New System.Windows.Forms.TextBox()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.btnSyncSysTime = New System.Windows.Forms.Button()
        Me.TimOutTimer = New System.Windows.Forms.Timer(Me.components)
        Me.btnSaveFile = New System.Windows.Forms.Button()
        Me.tbxFilePath1 = New System.Windows.Forms.TextBox()
        Me.btnOpenBrowse = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.GroupBox1.SuspendLayout()
        CType(Me.dgvDataDis, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'SerialPort1
        '
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnUartFlush)
        Me.GroupBox1.Controls.Add(Me.cbxUartPort)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.BtnUartState)
        Me.GroupBox1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Black
        Me.GroupBox1.Location = New System.Drawing.Point(28, 14)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(351, 130)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " PORT "
        '
        'btnUartFlush
        '
        Me.btnUartFlush.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.btnUartFlush.Location = New System.Drawing.Point(224, 38)
        Me.btnUartFlush.Margin = New System.Windows.Forms.Padding(4)
        Me.btnUartFlush.Name = "btnUartFlush"
        Me.btnUartFlush.Size = New System.Drawing.Size(81, 34)
        Me.btnUartFlush.TabIndex = 7
        Me.btnUartFlush.Text = "Refresh"
        Me.btnUartFlush.UseVisualStyleBackColor = True
        '
        'cbxUartPort
        '
        Me.cbxUartPort.FormattingEnabled = True
        Me.cbxUartPort.Location = New System.Drawing.Point(94, 40)
        Me.cbxUartPort.Margin = New System.Windows.Forms.Padding(4)
        Me.cbxUartPort.Name = "cbxUartPort"
        Me.cbxUartPort.Size = New System.Drawing.Size(121, 26)
        Me.cbxUartPort.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("微软雅黑", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(24, 87)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(63, 24)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Status"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("微软雅黑", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(24, 52)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 24)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "COM"
        '
        'BtnUartState
        '
        Me.BtnUartState.ForeColor = System.Drawing.Color.Black
        Me.BtnUartState.Location = New System.Drawing.Point(94, 80)
        Me.BtnUartState.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnUartState.Name = "BtnUartState"
        Me.BtnUartState.Size = New System.Drawing.Size(210, 34)
        Me.BtnUartState.TabIndex = 0
        Me.BtnUartState.Text = "No link"
        Me.BtnUartState.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label4.Location = New System.Drawing.Point(246, 258)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(33, 28)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "to"
        '
        'cboxPM25
        '
        Me.cboxPM25.AutoSize = True
        Me.cboxPM25.Enabled = False
        Me.cboxPM25.Location = New System.Drawing.Point(54, 176)
        Me.cboxPM25.Name = "cboxPM25"
        Me.cboxPM25.Size = New System.Drawing.Size(142, 22)
        Me.cboxPM25.TabIndex = 12
        Me.cboxPM25.Text = "PM2.5(ug/m3)"
        Me.cboxPM25.UseVisualStyleBackColor = True
        '
        'cboxCO2
        '
        Me.cboxCO2.AutoSize = True
        Me.cboxCO2.Enabled = False
        Me.cboxCO2.Location = New System.Drawing.Point(398, 176)
        Me.cboxCO2.Name = "cboxCO2"
        Me.cboxCO2.Size = New System.Drawing.Size(106, 22)
        Me.cboxCO2.TabIndex = 13
        Me.cboxCO2.Text = "CO2(ppm)"
        Me.cboxCO2.UseVisualStyleBackColor = True
        '
        'cboxPM10
        '
        Me.cboxPM10.AutoSize = True
        Me.cboxPM10.Enabled = False
        Me.cboxPM10.Location = New System.Drawing.Point(230, 176)
        Me.cboxPM10.Name = "cboxPM10"
        Me.cboxPM10.Size = New System.Drawing.Size(133, 22)
        Me.cboxPM10.TabIndex = 13
        Me.cboxPM10.Text = "PM10(ug/m3)"
        Me.cboxPM10.UseVisualStyleBackColor = True
        '
        'cboxTP
        '
        Me.cboxTP.AutoSize = True
        Me.cboxTP.Enabled = False
        Me.cboxTP.Location = New System.Drawing.Point(552, 176)
        Me.cboxTP.Name = "cboxTP"
        Me.cboxTP.Size = New System.Drawing.Size(79, 22)
        Me.cboxTP.TabIndex = 14
        Me.cboxTP.Text = "T(℃)"
        Me.cboxTP.UseVisualStyleBackColor = True
        '
        'cboxRH
        '
        Me.cboxRH.AutoSize = True
        Me.cboxRH.Enabled = False
        Me.cboxRH.Location = New System.Drawing.Point(724, 176)
        Me.cboxRH.Name = "cboxRH"
        Me.cboxRH.Size = New System.Drawing.Size(79, 22)
        Me.cboxRH.TabIndex = 15
        Me.cboxRH.Text = "RH(%)"
        Me.cboxRH.UseVisualStyleBackColor = True
        '
        'cboxNO2
        '
        Me.cboxNO2.AutoSize = True
        Me.cboxNO2.Enabled = False
        Me.cboxNO2.Location = New System.Drawing.Point(552, 214)
        Me.cboxNO2.Name = "cboxNO2"
        Me.cboxNO2.Size = New System.Drawing.Size(124, 22)
        Me.cboxNO2.TabIndex = 19
        Me.cboxNO2.Text = "NO2(ug/m3)"
        Me.cboxNO2.UseVisualStyleBackColor = True
        '
        'cboxHCHO
        '
        Me.cboxHCHO.AutoSize = True
        Me.cboxHCHO.Enabled = False
        Me.cboxHCHO.Location = New System.Drawing.Point(230, 214)
        Me.cboxHCHO.Name = "cboxHCHO"
        Me.cboxHCHO.Size = New System.Drawing.Size(133, 22)
        Me.cboxHCHO.TabIndex = 17
        Me.cboxHCHO.Text = "HCHO(ug/m3)"
        Me.cboxHCHO.UseVisualStyleBackColor = True
        '
        'cboxO3
        '
        Me.cboxO3.AutoSize = True
        Me.cboxO3.Enabled = False
        Me.cboxO3.Location = New System.Drawing.Point(398, 214)
        Me.cboxO3.Name = "cboxO3"
        Me.cboxO3.Size = New System.Drawing.Size(115, 22)
        Me.cboxO3.TabIndex = 18
        Me.cboxO3.Text = "O3(ug/m3)"
        Me.cboxO3.UseVisualStyleBackColor = True
        '
        'cboxTVOC
        '
        Me.cboxTVOC.AutoSize = True
        Me.cboxTVOC.Enabled = False
        Me.cboxTVOC.Location = New System.Drawing.Point(54, 214)
        Me.cboxTVOC.Name = "cboxTVOC"
        Me.cboxTVOC.Size = New System.Drawing.Size(133, 22)
        Me.cboxTVOC.TabIndex = 16
        Me.cboxTVOC.Text = "TVOC(ug/m3)"
        Me.cboxTVOC.UseVisualStyleBackColor = True
        '
        'dgvDataDis
        '
        Me.dgvDataDis.AllowUserToAddRows = False
        Me.dgvDataDis.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvDataDis.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvDataDis.ColumnHeadersHeight = 30
        Me.dgvDataDis.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dataTimer, Me.PM25, Me.PM10, Me.CO2, Me.TEMP, Me.RH, Me.TVOC, Me.HCHO, Me.O3, Me.NO2})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvDataDis.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgvDataDis.Location = New System.Drawing.Point(28, 298)
        Me.dgvDataDis.Name = "dgvDataDis"
        Me.dgvDataDis.RowHeadersVisible = False
        Me.dgvDataDis.RowTemplate.Height = 30
        Me.dgvDataDis.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgvDataDis.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvDataDis.Size = New System.Drawing.Size(1204, 392)
        Me.dgvDataDis.TabIndex = 2
        '
        'dataTimer
        '
        Me.dataTimer.HeaderText = ""
        Me.dataTimer.Name = "dataTimer"
        Me.dataTimer.ReadOnly = True
        Me.dataTimer.Width = 180
        '
        'PM25
        '
        Me.PM25.HeaderText = ""
        Me.PM25.Name = "PM25"
        Me.PM25.ReadOnly = True
        Me.PM25.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PM25.Width = 70
        '
        'PM10
        '
        Me.PM10.HeaderText = ""
        Me.PM10.Name = "PM10"
        Me.PM10.ReadOnly = True
        Me.PM10.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PM10.Width = 70
        '
        'CO2
        '
        Me.CO2.HeaderText = ""
        Me.CO2.Name = "CO2"
        Me.CO2.ReadOnly = True
        Me.CO2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CO2.Width = 70
        '
        'TEMP
        '
        Me.TEMP.HeaderText = ""
        Me.TEMP.Name = "TEMP"
        Me.TEMP.ReadOnly = True
        Me.TEMP.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.TEMP.Width = 70
        '
        'RH
        '
        Me.RH.HeaderText = ""
        Me.RH.Name = "RH"
        Me.RH.ReadOnly = True
        Me.RH.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.RH.Width = 70
        '
        'TVOC
        '
        Me.TVOC.HeaderText = ""
        Me.TVOC.Name = "TVOC"
        Me.TVOC.ReadOnly = True
        Me.TVOC.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.TVOC.Width = 70
        '
        'HCHO
        '
        Me.HCHO.HeaderText = ""
        Me.HCHO.Name = "HCHO"
        Me.HCHO.ReadOnly = True
        Me.HCHO.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.HCHO.Width = 70
        '
        'O3
        '
        Me.O3.HeaderText = ""
        Me.O3.Name = "O3"
        Me.O3.ReadOnly = True
        Me.O3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.O3.Width = 70
        '
        'NO2
        '
        Me.NO2.HeaderText = ""
        Me.NO2.Name = "NO2"
        Me.NO2.ReadOnly = True
        Me.NO2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.NO2.Width = 70
        '
        'btnFind
        '
        Me.btnFind.Enabled = False
        Me.btnFind.Location = New System.Drawing.Point(476, 254)
        Me.btnFind.Name = "btnFind"
        Me.btnFind.Size = New System.Drawing.Size(170, 38)
        Me.btnFind.TabIndex = 20
        Me.btnFind.Text = "Find Data"
        Me.btnFind.UseVisualStyleBackColor = True
        '
        'dtpStartDate
        '
        Me.dtpStartDate.CustomFormat = "yyyy/MM/dd HH:mm"
        Me.dtpStartDate.Enabled = False
        Me.dtpStartDate.Font = New System.Drawing.Font("微软雅黑", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.dtpStartDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpStartDate.Location = New System.Drawing.Point(48, 255)
        Me.dtpStartDate.MaxDate = New Date(2040, 12, 31, 0, 0, 0, 0)
        Me.dtpStartDate.MinDate = New Date(2000, 1, 1, 0, 0, 0, 0)
        Me.dtpStartDate.Name = "dtpStartDate"
        Me.dtpStartDate.ShowUpDown = True
        Me.dtpStartDate.Size = New System.Drawing.Size(188, 31)
        Me.dtpStartDate.TabIndex = 21
        Me.dtpStartDate.Value = New Date(2021, 6, 7, 0, 0, 0, 0)
        '
        'dtpEndDate
        '
        Me.dtpEndDate.CustomFormat = "yyyy/MM/dd HH:mm"
        Me.dtpEndDate.Enabled = False
        Me.dtpEndDate.Font = New System.Drawing.Font("微软雅黑", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.dtpEndDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpEndDate.Location = New System.Drawing.Point(284, 255)
        Me.dtpEndDate.MaxDate = New Date(2040, 12, 31, 0, 0, 0, 0)
        Me.dtpEndDate.MinDate = New Date(2000, 1, 1, 0, 0, 0, 0)
        Me.dtpEndDate.Name = "dtpEndDate"
        Me.dtpEndDate.ShowUpDown = True
        Me.dtpEndDate.Size = New System.Drawing.Size(186, 31)
        Me.dtpEndDate.TabIndex = 22
        Me.dtpEndDate.Value = New Date(2021, 6, 7, 0, 0, 0, 0)
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.pgbGetDataSta)
        Me.GroupBox2.Controls.Add(Me.lblGetting)
        Me.GroupBox2.Controls.Add(Me.btnGetdata)
        Me.GroupBox2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.Black
        Me.GroupBox2.Location = New System.Drawing.Point(412, 14)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Size = New System.Drawing.Size(820, 130)
        Me.GroupBox2.TabIndex = 8
        Me.GroupBox2.TabStop = False
        '
        'pgbGetDataSta
        '
        Me.pgbGetDataSta.Location = New System.Drawing.Point(38, 38)
        Me.pgbGetDataSta.MarqueeAnimationSpeed = 10
        Me.pgbGetDataSta.Maximum = 720
        Me.pgbGetDataSta.Name = "pgbGetDataSta"
        Me.pgbGetDataSta.Size = New System.Drawing.Size(494, 32)
        Me.pgbGetDataSta.TabIndex = 5
        '
        'lblGetting
        '
        Me.lblGetting.AutoSize = True
        Me.lblGetting.Font = New System.Drawing.Font("微软雅黑", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblGetting.ForeColor = System.Drawing.Color.Black
        Me.lblGetting.Location = New System.Drawing.Point(556, 42)
        Me.lblGetting.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblGetting.Name = "lblGetting"
        Me.lblGetting.Size = New System.Drawing.Size(30, 24)
        Me.lblGetting.TabIndex = 2
        Me.lblGetting.Text = "....."
        '
        'btnGetdata
        '
        Me.btnGetdata.Enabled = False
        Me.btnGetdata.ForeColor = System.Drawing.Color.Black
        Me.btnGetdata.Location = New System.Drawing.Point(38, 80)
        Me.btnGetdata.Margin = New System.Windows.Forms.Padding(4)
        Me.btnGetdata.Name = "btnGetdata"
        Me.btnGetdata.Size = New System.Drawing.Size(210, 34)
        Me.btnGetdata.TabIndex = 0
        Me.btnGetdata.Text = "Get Device Data"
        Me.btnGetdata.UseVisualStyleBackColor = True
        '
        'timGetdata
        '
        Me.timGetdata.Interval = 500
        '
        'tbxlog
        '
        Me.tbxlog.Location = New System.Drawing.Point(1266, 153)
        Me.tbxlog.Margin = New System.Windows.Forms.Padding(4)
        Me.tbxlog.Multiline = True
        Me.tbxlog.Name = "tbxlog"
        Me.tbxlog.ReadOnly = True
        Me.tbxlog.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbxlog.Size = New System.Drawing.Size(996, 535)
        Me.tbxlog.TabIndex = 23
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(1266, 100)
        Me.btnClear.Margin = New System.Windows.Forms.Padding(4)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(202, 34)
        Me.btnClear.TabIndex = 24
        Me.btnClear.Text = "clear log"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'btnSyncSysTime
        '
        Me.btnSyncSysTime.Enabled = False
        Me.btnSyncSysTime.Location = New System.Drawing.Point(676, 254)
        Me.btnSyncSysTime.Name = "btnSyncSysTime"
        Me.btnSyncSysTime.Size = New System.Drawing.Size(177, 38)
        Me.btnSyncSysTime.TabIndex = 25
        Me.btnSyncSysTime.Text = "Sync System Time"
        Me.btnSyncSysTime.UseVisualStyleBackColor = True
        '
        'TimOutTimer
        '
        Me.TimOutTimer.Interval = 1000
        '
        'btnSaveFile
        '
        Me.btnSaveFile.Enabled = False
        Me.btnSaveFile.ForeColor = System.Drawing.Color.Black
        Me.btnSaveFile.Location = New System.Drawing.Point(874, 254)
        Me.btnSaveFile.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSaveFile.Name = "btnSaveFile"
        Me.btnSaveFile.Size = New System.Drawing.Size(80, 38)
        Me.btnSaveFile.TabIndex = 26
        Me.btnSaveFile.Text = "Save"
        Me.btnSaveFile.UseVisualStyleBackColor = True
        '
        'tbxFilePath1
        '
        Me.tbxFilePath1.Location = New System.Drawing.Point(1066, 258)
        Me.tbxFilePath1.Name = "tbxFilePath1"
        Me.tbxFilePath1.ReadOnly = True
        Me.tbxFilePath1.Size = New System.Drawing.Size(164, 28)
        Me.tbxFilePath1.TabIndex = 27
        '
        'btnOpenBrowse
        '
        Me.btnOpenBrowse.ForeColor = System.Drawing.Color.Black
        Me.btnOpenBrowse.Location = New System.Drawing.Point(972, 252)
        Me.btnOpenBrowse.Margin = New System.Windows.Forms.Padding(4)
        Me.btnOpenBrowse.Name = "btnOpenBrowse"
        Me.btnOpenBrowse.Size = New System.Drawing.Size(80, 38)
        Me.btnOpenBrowse.TabIndex = 28
        Me.btnOpenBrowse.Text = "Browse"
        Me.btnOpenBrowse.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(1924, 712)
        Me.Controls.Add(Me.btnOpenBrowse)
        Me.Controls.Add(Me.tbxFilePath1)
        Me.Controls.Add(Me.btnSaveFile)
        Me.Controls.Add(Me.btnSyncSysTime)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.tbxlog)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.dtpEndDate)
        Me.Controls.Add(Me.dtpStartDate)
        Me.Controls.Add(Me.btnFind)
        Me.Controls.Add(Me.dgvDataDis)
        Me.Controls.Add(Me.cboxNO2)
        Me.Controls.Add(Me.cboxHCHO)
        Me.Controls.Add(Me.cboxO3)
        Me.Controls.Add(Me.cboxTVOC)
        Me.Controls.Add(Me.cboxRH)
        Me.Controls.Add(Me.cboxTP)
        Me.Controls.Add(Me.cboxPM10)
        Me.Controls.Add(Me.cboxCO2)
        Me.Controls.Add(Me.cboxPM25)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "AIR QUALITY DETECTOR PC TOOL V1.0"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.dgvDataDis, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnUartFlush As System.Windows.Forms.Button
    Friend WithEvents cbxUartPort As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BtnUartState As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cboxPM25 As System.Windows.Forms.CheckBox
    Friend WithEvents cboxCO2 As System.Windows.Forms.CheckBox
    Friend WithEvents cboxPM10 As System.Windows.Forms.CheckBox
    Friend WithEvents cboxTP As System.Windows.Forms.CheckBox
    Friend WithEvents cboxRH As System.Windows.Forms.CheckBox
    Friend WithEvents cboxNO2 As System.Windows.Forms.CheckBox
    Friend WithEvents cboxHCHO As System.Windows.Forms.CheckBox
    Friend WithEvents cboxO3 As System.Windows.Forms.CheckBox
    Friend WithEvents cboxTVOC As System.Windows.Forms.CheckBox
    Friend WithEvents dgvDataDis As System.Windows.Forms.DataGridView
    Friend WithEvents btnFind As System.Windows.Forms.Button
    Friend WithEvents dtpStartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpEndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents pgbGetDataSta As System.Windows.Forms.ProgressBar
    Friend WithEvents lblGetting As System.Windows.Forms.Label
    Friend WithEvents btnGetdata As System.Windows.Forms.Button
    Friend WithEvents timGetdata As System.Windows.Forms.Timer
    Friend WithEvents tbxlog As System.Windows.Forms.TextBox
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents dataTimer As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PM25 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PM10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CO2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TEMP As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RH As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TVOC As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HCHO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents O3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NO2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnSyncSysTime As System.Windows.Forms.Button
    Friend WithEvents TimOutTimer As System.Windows.Forms.Timer
    Friend WithEvents btnSaveFile As System.Windows.Forms.Button
    Friend WithEvents tbxFilePath1 As System.Windows.Forms.TextBox
    Friend WithEvents btnOpenBrowse As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
End Class
