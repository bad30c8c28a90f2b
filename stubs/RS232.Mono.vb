''' <summary>
''' Stand-in for SerialPort.DataReceived, which Mono never raises: a background thread calls RS232's
''' own receive handler whenever the open port holds bytes. Left out of a Windows build.
''' </summary>
Partial Public Class RS232
    Public Sub New()
        Dim Poller As New System.Threading.Thread(
            Sub()
                Do
                    Try
                        If MySerialPort.IsOpen AndAlso MySerialPort.BytesToRead > 0 Then
                            MySerialPortDataReceived(MySerialPort, Nothing)
                        End If
                    Catch ex As Exception
                    End Try
                    System.Threading.Thread.Sleep(5)
                Loop
            End Sub)
        Poller.IsBackground = True
        Poller.Start()
    End Sub
End Class
