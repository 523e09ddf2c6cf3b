Imports System.IO
Imports System.IO.Ports
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The main window as the program shows it, linked through a socat pseudo-terminal pair to a device
''' end that the test plays.
''' </summary>
Public Class Rig
    Implements IDisposable

    Public ReadOnly Form As Form1 = Shown()
    Public ReadOnly Device As SerialPort
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly socat As Process

    Public Sub New()
        Directory.CreateDirectory(folder)
        socat = Process.Start("socat", $"pty,raw,echo=0,link={folder}/port pty,raw,echo=0,link={folder}/device")
        Do Until File.Exists(folder & "/device") AndAlso File.Exists(folder & "/port")
            Thread.Sleep(20)
        Loop
        Device = New SerialPort(folder & "/device", 115200)
        Device.Open()
        Form.cbxUartPort.Text = folder & "/port"
        Form.BtnUartState.PerformClick()
    End Sub

    ''' <summary>
    ''' Runs the window's timers until done() holds or 5 s pass. The device answers each frame with
    ''' answer(frame), and what it sends is handed to Sp_DataReceived, as the application's timer
    ''' does. Returns the texts of the message boxes shown meanwhile.
    ''' </summary>
    Public Function Run(answer As Func(Of Byte(), Byte()), done As Func(Of Boolean)) As List(Of String)
        Dim until As Date = Now.AddSeconds(5)
        Return Answered(
            Sub()
                Do Until done() OrElse Now > until
                    Application.DoEvents()
                    If Device.BytesToRead > 0 Then
                        Thread.Sleep(20)
                        Dim rx(Device.BytesToRead - 1) As Byte
                        Device.Read(rx, 0, rx.Length)
                        Dim tx() As Byte = answer(rx)
                        If tx IsNot Nothing Then Device.Write(tx, 0, tx.Length)
                    End If
                    If Form.SerialPort1.IsOpen AndAlso Form.SerialPort1.BytesToRead > 0 Then Form.Sp_DataReceived(Form.SerialPort1, Nothing)
                    Thread.Sleep(5)
                Loop
            End Sub)
    End Function

    ''' <summary>
    ''' Clicks Get Device Data and plays a device that holds these record frames, until the
    ''' download ends.
    ''' </summary>
    Public Sub Download(ParamArray records()() As Byte)
        Dim sent As Integer = 0
        Form.btnGetdata.PerformClick()
        Run(Function(rx)
                If rx(2) = &HA0 Then sent = 0
                sent += 1
                Return If(sent <= records.Length, records(sent - 1), Frame(&HA2, 5))
            End Function, Function() Form.btnGetdata.Enabled)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Close()
        Device.Close()
        socat.Kill()
        Directory.Delete(folder, True)
    End Sub
End Class

Public Module Ui
    Public ReadOnly Check As New crc16_check

    ''' <summary>
    ''' A new main window, shown: Form1_Load runs with its splash.
    ''' </summary>
    Public Function Shown() As Form1
        Dim form As New Form1
        form.Show()
        Return form
    End Function

    ''' <summary>
    ''' Runs act; each modal window it opens is answered with OK. Returns the message boxes' texts.
    ''' </summary>
    Public Function Answered(act As Action) As List(Of String)
        Dim texts As New List(Of String)
        Dim closer As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler closer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(o) o.Modal).ToArray()
                    Dim text = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                    If text IsNot Nothing Then texts.Add(text.GetValue(f))
                    If f.AcceptButton IsNot Nothing Then f.AcceptButton.PerformClick() Else f.DialogResult = DialogResult.OK
                Next
            End Sub
        closer.Start()
        act()
        closer.Dispose()
        Return texts
    End Function

    Public Function Frame(cmd As Byte, ParamArray payload() As Byte) As Byte()
        Dim bytes As New List(Of Byte) From {&HAA, &H55, cmd, payload.Length}
        bytes.AddRange(payload)
        bytes.Add(Check.MB_CheckSumF(bytes.ToArray(), bytes.Count))
        Return bytes.ToArray()
    End Function

    ''' <summary>
    ''' An A2 record as the device sends it: stamp yy MM dd hh mm ss, a spare byte, T and RH as
    ''' Singles, then CO2, PM2.5, HCHO, PM10 and TVOC as 16-bit values, all little-endian.
    ''' </summary>
    Public Function Record(stamp() As Byte, t As Single, rh As Single, co2 As UShort, pm25 As UShort, hcho As UShort, pm10 As UShort, tvoc As UShort) As Byte()
        Dim payload As New List(Of Byte)(stamp) From {0}
        payload.AddRange(BitConverter.GetBytes(t))
        payload.AddRange(BitConverter.GetBytes(rh))
        For Each word As UShort In {co2, pm25, hcho, pm10, tvoc}
            payload.AddRange(BitConverter.GetBytes(word))
        Next
        Return Frame(&HA2, payload.ToArray())
    End Function
End Module
