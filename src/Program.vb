''' <summary>
''' The start. No arguments: Form2 in local mode. With "type port baud [number | host tcpport]" the
''' link is opened (and dialled for GSM types) before Form2 gets it.
''' </summary>
Module Program
    Sub Main(ByVal args() As String)
        Application.EnableVisualStyles()
        Dim MyForm As Form2 = Start(args)
        If MyForm Is Nothing Then Exit Sub
        MyForm.ShowDialog()
        If MyForm.Tag IsNot Nothing Then CType(MyForm.Tag, RS232).PortClose()
    End Sub

    Function Start(ByVal args() As String) As Form2
        Dim MyForm As New Form2
        If args.Length < 3 Then Return MyForm
        Dim Com As New RS232
        Try
            Com.PortOpen(args(1), CUInt(args(2)))
            Select Case CUShort(args(0))
                Case 3
                    MyForm.CallName = If(args.Length > 3, args(3), "")
                    Dial(Com, "ATD" & MyForm.CallName)
                Case 4
                    MyForm.CallName = args(3)
                    Dial(Com, String.Format("AT+CIPSTART=""TCP"",""{0}"",{1}", args(3), args(4)))
                    Com.Talk = True
            End Select
        Catch ex As Exception
            Com.PortClose()
            MessageBox.Show(ex.Message, "Няма връзка")
            Return Nothing
        End Try
        MyForm.Tag = Com
        MyForm.ConnectionType = args(0)
        Return MyForm
    End Function

    ''' <summary>
    ''' Sends the dial command and waits for CONNECT (value 5) on the MCU listener; any other
    ''' answer, or none, throws.
    ''' </summary>
    Private Sub Dial(ByVal Com As RS232, ByVal Command As String)
        Dim Answer As Short = 1
        Dim Done As New Threading.ManualResetEvent(False)
        Dim Listener As RS232.NewDataReceived1EventHandler =
            Sub(value As Short, Msg As String)
                If value <> 1 Then Answer = value : Done.Set()
            End Sub
        AddHandler Com.NewDataReceived1, Listener
        Com.Direction = False
        Com.LongTime = True
        Com.NULongWaitValue = 60
        Com.SendMessage(Command & vbCrLf)
        Done.WaitOne()
        RemoveHandler Com.NewDataReceived1, Listener
        If Answer <> 5 Then Throw New Exception("Неуспешно набиране: " & Command)
    End Sub
End Module
