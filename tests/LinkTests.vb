''' <summary>
''' Form2 with a link, as the start joins them, against a test's own peer on a pty.
''' </summary>
Public Class LinkTests
    Implements IDisposable
    ''' <summary>
    ''' Each test instance gets its own socat pty pair, and Dispose kills it, so no bytes left over
    ''' from one test reach the next.
    ''' </summary>
    Private ReadOnly Link As New Peer
    Private MyForm As Form2

    Public Sub Dispose() Implements IDisposable.Dispose
        ' OK is answered first so that a close warning raised by unsaved edits is accepted and the
        ' form really closes before the peer goes away.
        Answer(DialogResult.OK)
        If MyForm IsNot Nothing Then MyForm.Close()
        Link.Dispose()
    End Sub

    ''' <summary>
    ''' Starts the program with a link of the given type, answering the modem's dial first.
    ''' </summary>
    Private Sub Connect(ByVal Dial As String, ByVal Reply As String, ParamArray ByVal args() As String)
        Dim Modem As Task = Task.CompletedTask
        ' Start blocks the UI thread in Dial until the modem answers, so the reply must come from
        ' another thread. That thread cannot pump, so it calls Receive(False). It answers only if
        ' the first line equals Dial exactly.
        If Dial IsNot Nothing Then Modem = Task.Run(Sub() If Link.Receive(False) = Dial Then Link.Send(Reply & vbCrLf))
        ' The arguments are built as type, this peer's port, baud and the rest. For example, "4",
        ' "localhost", "5000" becomes {"4", port, "9600", "localhost", "5000"}.
        MyForm = Started({args(0), Link.PortName, "9600"}.Concat(args.Skip(1)).ToArray)
        ' Waiting here rethrows any fault in the modem task and ensures the dial line was consumed
        ' before the test reads further.
        Modem.Wait()
    End Sub

    Private Function Image() As Byte()
        ' This is the 8162-byte image the form should produce from Sample: the file's text after
        ' its first LF, with CRLFs kept, in ASCII and zero-padded to the end.
        Image = New Byte(8161) {}
        Text.Encoding.ASCII.GetBytes(IO.File.ReadAllText(Sample).Split(New Char() {vbLf}, 2)(1)).CopyTo(Image, 0)
    End Function

    ''' <summary>
    ''' Clicks Read and answers RS, then RTF with the sample image and the given checksum.
    ''' </summary>
    Private Sub Read(ByVal Crc As Long)
        MyForm.ToolStripReadButton.PerformClick()
        Assert.Equal("RS", Link.Command())
        Link.Send("RS,2.1:3,1,0,5,12,1,2,24" & vbCrLf)
        ' The RTF request is expected only after the RS reply has been shown.
        Assert.True(Pump(Function() MyForm.DialogBox.Text = "Версия: 2.1"))
        Assert.Equal("RTF", Link.Command())
        Link.Send("SIZE=8162 CRC=" & Crc & vbCrLf)
        ' The bytes go out only once the progress panel shows. The result is not asserted because
        ' the image is sent either way.
        Pump(Function() MyForm.Panel1.Visible)
        Link.SendBytes(Image)
    End Sub

    Private Sub ReadsTheSample()
        ' The checksum is the plain sum of the image bytes, the same formula the controller stub
        ' uses, so this read should succeed.
        Read(Image.Sum(Function(b) CLng(b)))
        Assert.True(Pump(Function() MyForm.myList.Items.Count = 2 AndAlso Not MyForm.Panel1.Visible))
        Assert.True(Pump(Function() MyForm.DialogBox.Text = "Версия: 2.1"))
        ' In "3,1,0,5,12,1,2,24", NCycBox takes the first field (3) and TPBox takes the eighth
        ' (24).
        Assert.Equal({"3", "24"}, {MyForm.NCycBox.Text, MyForm.TPBox.Text})
        ' The progress bar's maximum comes from the SIZE=8162 header.
        Assert.Equal(8162, MyForm.ProgressBar1.Maximum)
    End Sub

    <Fact>
    Public Sub CableLinkShowsStatusAndTheTimerPollsIt()
        Connect(Nothing, Nothing, "2")
        ' Receive is used here rather than Command, because Command would skip the TS polls this
        ' test wants. A second TS shows that the timer repeats the poll.
        Assert.Equal("TS", Link.Receive())
        Link.Send("TS R=17 U=12.3" & vbCrLf)
        Assert.True(Pump(Function() MyForm.ULabel.Text = "U=12.3"))
        Assert.Equal(17, MyForm.RSSIBar.Value)
        Assert.Equal("TS", Link.Receive())
        Link.Send("TS R=5 U=11.8" & vbCrLf)
        Assert.True(Pump(Function() MyForm.ULabel.Text = "U=11.8"))
        Assert.Equal(5, MyForm.RSSIBar.Value)
    End Sub

    <Fact>
    Public Sub LocalMcuShowsANewCodeAndThenPollsWithLedMode()
        Connect(Nothing, Nothing, "1")
        ' A type-1 link polls with a fixed suffix. Once a new code has been shown, the next poll
        ' carries a different suffix.
        Assert.Equal("$01TS000000", Link.Receive())
        Link.Send("$01TS,4321:" & vbCrLf)
        Assert.True(Pump(Function() MyForm.NewCodeLabel.Text.Contains("4321")))
        Assert.Equal("$01TS000F00", Link.Receive())
    End Sub

    <Fact>
    Public Sub GsmCallDialsAndHangsUpOnClose()
        ' RS232Tests class "CONNECT 9600" as 5, the value Dial waits for.
        Connect("ATD0888123456", "CONNECT 9600", "3", "0888123456")
        Assert.Equal("TS", Link.Receive())
        MyForm.ToolStripCloseConnection.PerformClick()
        ' Closing must send +++ and then ATH, in that order, and then hide the form without any
        ' message box.
        Assert.Equal({"+++", "ATH"}, {Link.Receive(), Link.Receive()})
        Assert.False(MyForm.Visible)
        Assert.Empty(Boxes)
    End Sub

    <Fact>
    Public Sub FailedDialIsReported()
        ' Without a number the dial command is just "ATD". The stub replies NO CARRIER, which is
        ' classed 0, so Dial throws and Start returns Nothing after one box.
        Dim Modem As Task = Task.Run(Sub() If Link.Receive(False) = "ATD" Then Link.Send("NO CARRIER" & vbCrLf))
        Answer(DialogResult.OK)
        Assert.Null(Program.Start({"3", Link.PortName, "9600"}))
        Assert.Single(Boxes)
        ' A port name that does not exist makes PortOpen throw, which gives the second box.
        Assert.Null(Program.Start({"2", Link.PortName & "-none", "9600"}))
        Assert.Equal(2, Boxes.Count)
    End Sub

    <Fact>
    Public Sub GsmTcpSendsCommandsAfterThePrompt()
        Connect("AT+CIPSTART=""TCP"",""localhost"",5000", "CONNECT OK", "4", "localhost", "5000")
        ' On a type-4 link every command is preceded by AT+CIPSEND and written only after the "> "
        ' prompt.
        Assert.Equal("AT+CIPSEND", Link.Receive())
        Link.Send("> ")
        Assert.Equal("TS", Link.Receive())
        Link.Send("TS R=9 U=12.0" & vbCrLf)
        Assert.True(Pump(Function() MyForm.RSSIBar.Value = 9))
        MyForm.ZCButton1.PerformClick()
        Assert.Equal("ZC", Link.Command())
        Link.Send("OK" & vbCrLf)
        Assert.True(Pump(Function() MyForm.DialogBox.Text = "OK"))
        ReadsTheSample()
        MyForm.ИзпратиСамоТелефонитеToolStripMenuItem.PerformClick()
        Assert.Equal("WTF", Link.Command())
        Link.Send("SIZE=8162" & vbCrLf)
        ' Command returned at the WTF line's LF, so the Ctrl+Z that ends that payload is still
        ' unread and leads the expected bytes.
        Dim Framed As New List(Of Byte) From {26}
        ' With k = 0, 1024, up to 7168, there are 8 blocks. The last one holds 8162 − 7168 = 994
        ' bytes, and each block is framed as AT+CIPSEND, data, Ctrl+Z.
        For k As Integer = 0 To 8161 Step 1024
            Framed.AddRange(Text.Encoding.ASCII.GetBytes("AT+CIPSEND" & vbCrLf).Concat(Image.Skip(k).Take(1024)))
            Framed.Add(26)
        Next
        Assert.Equal(Framed, Link.ReceiveBytes(Framed.Count))
        ' One "> " prompt is sent per block, so 8 in all, followed by the final OK.
        Link.Send(String.Concat(Enumerable.Repeat("> ", 8)) & "OK" & vbCrLf)
        Assert.True(Pump(Function() MyForm.DialogBox.Text = "Промените са изпратени"))
        ' The upload must not restart after success.
        Assert.NotEqual("WTF", Link.Receive(Seconds:=1))
    End Sub

    <Fact>
    Public Sub ErrorRepliesAreShown()
        Connect(Nothing, Nothing, "2")
        Link.Send("ERROR" & vbCrLf)
        Assert.True(Pump(Function() MyForm.DialogBox.Text.StartsWith("Няма отговор")))
        Link.Send("HELLO" & vbCrLf)
        Assert.True(Pump(Function() MyForm.DialogBox.Text = "Непознато съобщение: HELLO"))
        Link.Send("TS R=x U=1" & vbCrLf)
        Assert.True(Pump(Function() MyForm.DialogBox.Text.StartsWith("Грешен статус")))
    End Sub

    <Fact>
    Public Sub ReadShowsTheControllersSettingsAndPhoneList()
        Connect(Nothing, Nothing, "1")
        ReadsTheSample()
        MyForm.Close()
        Assert.Empty(Boxes)
    End Sub

    <Fact>
    Public Sub ReadWithABadChecksumKeepsThePhoneList()
        Connect(Nothing, Nothing, "2")
        MyForm.myList.Items.Add("99")
        ' A checksum of 1 cannot match the sample image's sum, so the download is rejected.
        Read(1)
        Assert.True(Pump(Function() Not MyForm.Panel1.Visible))
        ' After the rejected download, the list still holds only the item added before the read.
        Assert.Equal({"99"}, MyForm.myList.Items.Cast(Of String))
    End Sub

    <Fact>
    Public Sub SendTimesOnlyClearsTheWarning()
        Connect(Nothing, Nothing, "2")
        ' The form is filled as if an RS reply had arrived, so changing TPBox counts as an unsent
        ' edit.
        MyForm.DeployMsg("RS,2.1:3,1,0,5,12,1,2,24")
        MyForm.TPBox.Text = "48"
        Answer(DialogResult.Cancel)
        MyForm.Close()
        Assert.Single(Boxes)
        Assert.True(MyForm.Visible)
        MyForm.ИзпратиСамоВременатаToolStripMenuItem.PerformClick()
        ' Only the eight settings are sent, with TP now 48. After the OK reply, the close warning
        ' no longer appears.
        Assert.Equal("WS,3,1,0,5,12,1,2,48", Link.Command())
        Link.Send("OK" & vbCrLf)
        Assert.True(Pump(Function() MyForm.DialogBox.Text = "Промените са изпратени"))
        Answer(DialogResult.OK)
        MyForm.Close()
        Assert.Empty(Boxes)
    End Sub

    <Fact>
    Public Sub SendPhonesOnlyUploadsTheImage()
        Connect(Nothing, Nothing, "2")
        MyForm.OpenSet(Sample)
        MyForm.ИзпратиСамоТелефонитеToolStripMenuItem.PerformClick()
        Assert.Equal("WTF", Link.Command())
        Link.Send("SIZE=8162" & vbCrLf)
        Assert.Equal(Image, Link.ReceiveBytes(8162))
        Link.Send("OK" & vbCrLf)
        Assert.True(Pump(Function() MyForm.DialogBox.Text = "Промените са изпратени" AndAlso Not MyForm.Panel1.Visible))
        ' A size beyond the image makes a block's write fail: one error, and the upload stops.
        MyForm.ИзпратиСамоТелефонитеToolStripMenuItem.PerformClick()
        Assert.Equal("WTF", Link.Command())
        Link.Send("SIZE=9000" & vbCrLf)
        Assert.True(Pump(Function() MyForm.DialogBox.Text = "Грешка при изпращане на телефоните", 20))
        ' The test idles a second so that any further error box has time to appear before it
        ' checks there was only one.
        Pump(Function() False, 1)
        Assert.Single(Boxes)
    End Sub

    <Fact>
    Public Sub SendAllSendsTimesThenPhones()
        Connect(Nothing, Nothing, "2")
        MyForm.OpenSet(Sample)
        MyForm.ИзпратиВсичкоToolStripMenuItem.PerformClick()
        ' Times are sent first, and WTF is requested only after their OK.
        Assert.Equal("WS,3,1,0,5,12,1,2,24", Link.Command())
        Link.Send("OK" & vbCrLf)
        Assert.Equal("WTF", Link.Command())
        Link.Send("SIZE=8162" & vbCrLf)
        Assert.Equal(Image, Link.ReceiveBytes(8162))
        Link.Send("OK" & vbCrLf)
        Assert.True(Pump(Function() MyForm.DialogBox.Text = "Промените са изпратени"))
    End Sub

    <Fact>
    Public Sub ZeroCountersSendsZC()
        Connect(Nothing, Nothing, "2")
        MyForm.ZCButton1.PerformClick()
        Assert.Equal("ZC", Link.Command())
        Link.Send("OK" & vbCrLf)
        Assert.True(Pump(Function() MyForm.DialogBox.Text = "OK"))
    End Sub
End Class
