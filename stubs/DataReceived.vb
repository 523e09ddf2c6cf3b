' Stand-in for SerialPort.DataReceived, which Mono's SerialPort never raises: on Mono only, a
' Windows Forms timer started with the application calls Form1.Sp_DataReceived while the open port
' has bytes waiting.
Namespace My

    Partial Friend Class MyApplication
        Private WithEvents dataReceivedTimer As New Timer With {.Interval = 10}

        Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            dataReceivedTimer.Enabled = Type.GetType("Mono.Runtime") IsNot Nothing
        End Sub

        Private Sub dataReceivedTimer_Tick(sender As Object, e As EventArgs) Handles dataReceivedTimer.Tick
            Dim form As Form1 = MainForm
            If form IsNot Nothing AndAlso form.SerialPort1.IsOpen AndAlso form.SerialPort1.BytesToRead > 0 Then
                form.Sp_DataReceived(form.SerialPort1, Nothing)
            End If
        End Sub
    End Class
End Namespace
