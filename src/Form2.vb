Imports System.Threading
Imports System.Timers

Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Tel9A As System.Windows.Forms.CheckBox
    Friend WithEvents Tel8A As System.Windows.Forms.CheckBox
    Friend WithEvents Tel7A As System.Windows.Forms.CheckBox
    Friend WithEvents Tel6A As System.Windows.Forms.CheckBox
    Friend WithEvents Tel5A As System.Windows.Forms.CheckBox
    Friend WithEvents Tel4A As System.Windows.Forms.CheckBox
    Friend WithEvents Tel3A As System.Windows.Forms.CheckBox
    Friend WithEvents Tel2A As System.Windows.Forms.CheckBox
    Friend WithEvents Tel1A As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressLabel As System.Windows.Forms.Label
    Friend WithEvents TZ1Box As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TPBox As System.Windows.Forms.TextBox
    Friend WithEvents NCycBox As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents CoutBox1 As System.Windows.Forms.TextBox
    Friend WithEvents ZCButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents NewCodeLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSendButton As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ИзпратиСамоВременатаToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ИзпратиСамоТелефонитеToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ИзпратиВсичкоToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripCloseConnection As System.Windows.Forms.ToolStripButton

    Private WithEvents MyCom As RS232
    Private WithEvents Timer1 As System.Timers.Timer
    ''' <summary>
    ''' Shared, so every Form2 instance uses this one handle. AutoReset releases one waiter per Set.
    ''' </summary>
    Private Shared ewh As New EventWaitHandle(False, EventResetMode.AutoReset)

    Public Property CallName() As String
        Get
            Return MyCallName
        End Get
        Set(ByVal value As String)
            MyCallName = value
        End Set
    End Property

    ''' <summary>
    ''' The value is untyped and converted with CUShort, so anything non-numeric or outside 0..65535
    ''' throws. ConType 0 means no controller link.
    ''' </summary>
    Public Property ConnectionType()
        Get
            Return ConType
        End Get
        Set(value)
            ConType = CUShort(value)
        End Set
    End Property

    Private Sub Form2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)

        SAVED = True
        ' MyCom is taken from Tag only when a link exists. Each connection type sets its own wait
        ' values and status polling interval.
        If ConType > 0 Then
            MyCom = Me.Tag
            MyCom.Direction = True
            Try
                Select Case ConType
                    Case 1
                        NewCodeLabel.Text = "Работите локално"
                        NewCodeLabel.ForeColor = Color.Blue
                        MyCom.NULongWaitValue = 200
                        MyCom.LongTime = False
                        MyCom.Talk = True
                        Timer1.AutoReset = True
                        Timer1.Interval = 500
                        ' {0:X6} writes LEDMode as six uppercase hex digits, so 3840 goes out as
                        ' "$01TS000F00".
                        MyCom.SendMessage(String.Format("$01TS{0:X6}" & vbCrLf, LEDMode))
                    Case 2
                        NewCodeLabel.Text = "Работите локално"
                        NewCodeLabel.ForeColor = Color.Blue
                        MyCom.NULongWaitValue = 200
                        MyCom.LongTime = False
                        MyCom.Talk = True
                        Timer1.AutoReset = True
                        Timer1.Interval = 5000
                        MyCom.SendMessage("TS" & vbCrLf)
                    Case 3 'GSM TP
                        NewCodeLabel.Text = "Блокирате асансьора!"
                        NewCodeLabel.ForeColor = Color.Red
                        MyCom.NULongWaitValue = 100
                        MyCom.LongTime = True
                        MyCom.Talk = True
                        Timer1.AutoReset = True
                        Timer1.Interval = 9000
                        MyCom.SendMessage("TS" & vbCrLf)
                    Case 4 'GSM TCP
                        MyCom.SendMessage("AT+CIPSEND" & vbCrLf)
                        ' Chr(&H1A) is Ctrl+Z, which ends the payload after the modem's AT+CIPSEND
                        ' prompt. The payload waits in MyTCPMsg and is sent when Display gets
                        ' value 2.
                        MyTCPMsg = "TS" & vbCrLf & Chr(&H1A)
                End Select
            Catch ex As Exception
                ' A two-argument message box has only an OK button, so the error handler runs once
                ' the box is dismissed.
                If MessageBox.Show(ex.ToString, "Грешка в порта") = DialogResult.OK Then
                    Me.Invoke(New EventHandler(AddressOf OnLoadPortError))
                End If
            End Try
            Timer1.Start()
        Else
            ToolStripReadButton.Enabled = False
            ToolStripReadButton.BackColor = Color.Gray
            ToolStripSendButton.Enabled = False
            ToolStripSendButton.BackColor = Color.Gray
            ZCButton1.Enabled = False
            ZCButton1.BackColor = Color.Gray
            ToolStripCloseConnection.Enabled = False
            ToolStripCloseConnection.Visible = False
            NewCodeLabel.Text = "Работите локално"
            NewCodeLabel.ForeColor = Color.Blue
        End If
    End Sub

    Private Sub Form2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)

        ' With a link, the check is whether changes were sent; offline, whether they were saved.
        ' Cancel keeps the form open.
        If ConType > 0 Then
            If Not SEND Then
                If MessageBox.Show("Промените не са изпратени! Изберете CANCEL и изпратете. ОК за изход", "Внимание!", MessageBoxButtons.OKCancel) = DialogResult.Cancel Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        Else
            If Not SAVED Then
                If MessageBox.Show("Промените не са записани! Изберете CANCEL и запишете. ОК за изход", "Внимание!", MessageBoxButtons.OKCancel) = DialogResult.Cancel Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        End If

        If MyCom IsNot Nothing Then
            If MyCom.MySerialPort.IsOpen Then
                MyCom.Direction = False
                Try
                    ' Errors while disconnecting are swallowed so the form still closes.
                    Select Case ConType
                        Case 0, 1, 2
                            Timer1.Stop()
                        Case 3
                            Timer1.Stop()
                            MyCom.LongTime = True
                            MyCom.RestartTimer()
                            ' "+++" must be surrounded by silence to switch the modem to command
                            ' mode. The one-second pause that follows gives that guard time before
                            ' ATH hangs up.
                            MyCom.SendMessage("+++")
                        Case 4
                            MyCom.SendMessage("AT+CIPSEND" & vbCrLf)
                            MyTCPMsg = "SS,ST" & vbCrLf & Chr(&H1A)
                    End Select
                    Thread.Sleep(1000)
                    Select Case ConType
                        Case 0, 1, 2
                        Case 3
                            MyCom.SendMessage(vbCrLf & "ATH" & vbCrLf)
                        Case 4
                            MyCom.SendMessage("AT+CIPSEND" & vbCrLf)
                            MyTCPMsg = "SS,ST" & vbCrLf & Chr(&H1A)
                    End Select
                Catch ex As Exception
                End Try
            End If
            ' The link stays in Talk mode for another second before MyCom is released.
            Thread.Sleep(1000)
            MyCom.LongTime = False
            MyCom.Talk = False
            MyCom = Nothing
        End If

        Me.Events.Dispose()
        Me.DialogResult = System.Windows.Forms.DialogResult.Abort
    End Sub

    ''' <summary>
    ''' value selects the event: 10 is a text reply, 2 a TCP send prompt, 0 no response, 11 a file
    ''' ready to send. Anything else only sets TState to Rcv. Form updates go through Invoke.
    ''' </summary>
    Private Sub Display(ByVal value As Short, ByVal Msg As String) Handles MyCom.NewDataReceived2
        Dim lix, lixx, liy As UShort
        InMsg = Msg
        If value = 10 Then
            lix = InStr(1, InMsg, "RS", CompareMethod.Binary)
            If lix = 1 Then
                Try
                    InMsg = InMsg & ","
                    lix = lix + 3
                    lixx = InStr(lix, InMsg, ":", CompareMethod.Binary)
                    ' Starting at the fourth character skips "RS" and one separator. If no ':'
                    ' follows, the length goes negative and throws, which lands in
                    ' OnVersionParseError.
                    MyVersion = Mid(InMsg, lix, lixx - lix)
                    DeployMsg(InMsg)
                Catch ex As Exception
                    Me.Invoke(New EventHandler(AddressOf OnVersionParseError))
                End Try
                ' This runs even after a parse error. The file request RTF is then sent with
                ' FileDirection 1 to mark an incoming file.
                Me.Invoke(New EventHandler(AddressOf OnVersionReceived))
                Thread.Sleep(10)
                Try
                    MyCom.SendMessage("RTF" & vbCrLf)
                    MyCom.FileDirection = 1
                    TState = State.Busy
                Catch ex As Exception
                    MyCom.FileDirection = 0
                    Me.Invoke(New EventHandler(AddressOf OnFileRequestError))
                End Try
            Else
                lix = InStr(1, InMsg, "TS", CompareMethod.Binary)
                If lix = 1 Then
                    Try
                        ' RSSI is the text after "R=" up to the next "U". The voltage is
                        ' everything after "U=" to the end of the line.
                        lix = InStr(1, InMsg, "R=", CompareMethod.Binary)
                        If lix > 0 Then
                            lix = lix + 2
                            lixx = InStr(lix, InMsg, "U", CompareMethod.Binary)
                            MyRSSI = Mid(InMsg, lix, lixx - lix)
                        End If
                        lix = InStr(1, InMsg, "U=", CompareMethod.Binary)
                        If lix > 0 Then
                            lix = lix + 2
                            MyU = Mid(InMsg, lix)
                        End If
                        Me.Invoke(New EventHandler(AddressOf OnStatusReceived))
                        TState = State.Rcv
                    Catch ex As Exception
                        Me.Invoke(New EventHandler(AddressOf OnStatusParseError))
                    End Try
                ElseIf lix > 0 AndAlso ConType = 1 Then
                    lix = lix + 3
                    lixx = InStr(lix, InMsg, ":", CompareMethod.Binary)
                    If lixx > 0 AndAlso lixx - lix > 1 Then
                        NewCode = Mid(InMsg, lix, lixx - lix)
                        Me.Invoke(New EventHandler(AddressOf OnNewCodeReceived))
                        LEDMode = 3840
                    End If
                    TState = State.Rcv
                Else
                    Try
                        Me.Invoke(New EventHandler(AddressOf OnUnknownMessage))
                    Catch ex As Exception
                    End Try
                End If
            End If
        ElseIf value = 2 Then
            MyCom.TCPFlag = True
            Try
                ' TCPFlag stays raised only while the stored payload is written after the prompt.
                ' The 50 ms pause comes before the write.
                Thread.Sleep(50)
                MyCom.SendMessage(MyTCPMsg)
                TState = State.Busy
            Catch ex As Exception
                Me.Invoke(New EventHandler(AddressOf OnTcpSendError))
            End Try
            MyCom.TCPFlag = False
        ElseIf value = 0 Then
            Me.Invoke(New EventHandler(AddressOf OnNoResponse))
        ElseIf value = 11 Then
            TState = State.Busy
            myI = MyCom.FileSize
            ProgressBarMax = myI
            ProgressBarCur = 0
            Dim k, n As UShort
            Me.Invoke(New EventHandler(AddressOf OnFileSendStarted))
            k = 0 : n = 0
            ' k, n and l are UShort, so positions past 65535 overflow.
            Dim l As UShort = 1024
            ' Data goes out in blocks of 1024 bytes with one second between blocks. For example,
            ' 2500 bytes go as 1024, 1024 and 452 in about three seconds. The progress bar moves
            ' after each block.
            While myI - k > 0
                If myI - k >= 1024 Then
                    l = 1024
                Else
                    l = myI - k
                End If
                If l > 0 Then
                    n = n + l
                    Try
                        Select Case ConType
                            Case 2, 3
                                MyCom.SendBinary(MyBuffer, k, l)
                            Case 4
                                MyCom.SendMessage("AT+CIPSEND" & vbCrLf)
                        End Select
                        k = k + l
                        ProgressBarCur = k
                        Me.Invoke(New EventHandler(AddressOf OnFileSendProgress))
                        Thread.Sleep(1000)
                    Catch ex As Exception
                        If MessageBox.Show("Грешка в порта") = DialogResult.OK Then
                            If Panel1.Visible Then Me.Invoke(New EventHandler(AddressOf OnFileSendHidePanel))
                            Me.Invoke(New EventHandler(AddressOf OnFileSendError))
                        End If
                    End Try
                End If
            End While
            ' FileDirection returns to 0 after the loop ends.
            MyCom.FileDirection = 0
            TState = State.Rcv
        Else
            TState = State.Rcv
        End If
    End Sub

End Class
