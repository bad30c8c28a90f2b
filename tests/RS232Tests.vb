''' <summary>
''' RS232's rules, against a test's own peer on a pty. Events are recorded as "value|message"
''' ("2:" first for NewDataReceived2, "file" for NewFileReceived).
''' </summary>
Public Class RS232Tests
    Implements IDisposable
    Private ReadOnly Link As New Peer
    Private ReadOnly Com As New RS232
    ''' <summary>
    ''' Handlers run on the receiving thread, so events are queued here and taken with a timeout on
    ''' the test thread.
    ''' </summary>
    Private ReadOnly Got As New Concurrent.BlockingCollection(Of String)

    Public Sub New()
        ' A long timeout keeps NO ANSWER from firing in tests that do not wait for it.
        Com.NUTau = 60000
        Com.PortOpen(Link.PortName, 9600)
        AddHandler Com.NewDataReceived1, Sub(v, m) Got.Add(v & "|" & m)
        AddHandler Com.NewDataReceived2, Sub(v, m) Got.Add("2:" & v & "|" & m)
        ' Only the first FileSize bytes of the delivered buffer are recorded.
        AddHandler Com.NewFileReceived, Sub(f) Got.Add("file " & String.Join(",", f.Take(Com.FileSize)))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Com.PortClose()
        Link.Dispose()
    End Sub

    Private Function [Next](Optional ByVal Wait As Integer = 3000) As String
        [Next] = Nothing
        ' On timeout TryTake leaves the variable as Nothing.
        Got.TryTake([Next], Wait)
    End Function

    Private Function Answer(ByVal Line As String) As String
        Link.Send(Line & vbCrLf)
        Return [Next]()
    End Function

    <Fact>
    Public Sub RepliesAreClassedExactThenPrefixThenSubstringInOrder()
        Com.Talk = True
        Assert.Equal("1|", Answer("OK"))
        ' The message reported is not always the current line. It stays "OK " until the next line
        ' classed 10 and is emptied after SendMessage, as the final OK shows.
        Assert.Equal("10|OK ", Answer("OK "))
        Assert.Equal("1|OK ", Answer("SHUT OK"))
        Assert.Equal("5|OK ", Answer("CONNECT OK"))
        Assert.Equal("5|OK ", Answer("CONNECT 9600"))
        Assert.Equal("0|OK ", Answer("BUSY"))
        Assert.Equal("0|OK ", Answer("NO CARRIER"))
        Assert.Equal("10|SAY NO MORE", Answer("SAY NO MORE"))
        Assert.Equal("0|SAY NO MORE", Answer("+CME ERROR: 3"))
        ' "RING +CLIP" gives 3, not the 4 of a +CLIP line, so RING is checked first.
        Assert.Equal("3|SAY NO MORE", Answer("RING +CLIP"))
        Assert.Equal("4|SAY NO MORE", Answer("+CLIP: 0888"))
        Assert.Equal("0|SAY NO MORE", Answer("CLOSED"))
        Com.SendMessage("AT" & vbCrLf)
        Assert.Equal("1|", Answer("OK"))
    End Sub

    <Fact>
    Public Sub UnrecognisedLinesReachTheListenerOnlyInTalkMode()
        ' Without Talk, an unknown line raises nothing within three seconds. With Direction set,
        ' events go to NewDataReceived2, and a "> " prompt there gives 2.
        Assert.Null(Answer("HELLO"))
        Com.Talk = True
        Assert.Equal("10|HELLO", Answer("HELLO"))
        Com.Direction = True
        Assert.Equal("2:10|HELLO", Answer("HELLO"))
        Link.Send("> ")
        Assert.Equal("2:2|HELLO", [Next]())
    End Sub

    <Fact>
    Public Sub NoReplyWithinTauIsNoAnswer()
        Com.NUTau = 300
        Com.SendMessage("TS" & vbCrLf)
        Assert.Equal("-1|NO ANSWER", [Next]())
        Com.Direction = True
        Com.SendMessage("TS" & vbCrLf)
        Assert.Equal("2:-1|NO ANSWER", [Next]())
    End Sub

    <Fact>
    Public Sub SendMessageWritesOnlyWithoutAFileTransfer()
        ' While FileDirection is 2, SendMessage writes nothing. The peer sees no line within one
        ' second.
        Com.FileDirection = 2
        Com.SendMessage("RS" & vbCrLf)
        Assert.Null(Link.Receive(False, 1))
        Com.FileDirection = 0
        Com.SendMessage("TS" & vbCrLf)
        Assert.Equal("TS", Link.Receive(False))
    End Sub

    <Fact>
    Public Sub DownloadChecksTheSizeAndTheSum()
        Com.NUTau = 300
        Com.FileDirection = 1
        ' The bytes are 1 + 2 + 3 + 4 + 5 = 15. They arrive in two chunks 200 ms apart and must
        ' still yield a single file event.
        Link.Send("SIZE=5 CRC=15" & vbCrLf)
        Threading.Thread.Sleep(200)
        Link.SendBytes({1, 2, 3})
        Threading.Thread.Sleep(200)
        Link.SendBytes({4, 5})
        Assert.Equal("file 1,2,3,4,5", [Next]())
        Assert.Null([Next](1000))

        Com.FileDirection = 1
        ' A header without CRC is checked against the preset FileCRC, and 3 + 4 = 7 passes.
        Com.FileCRC = 7
        Link.Send("SIZE=2" & vbCrLf)
        Threading.Thread.Sleep(200)
        Link.SendBytes({3, 4})
        Assert.Equal("file 3,4", [Next]())

        Com.FileDirection = 1
        Link.Send("SIZE=3 CRC=7" & vbCrLf)
        Threading.Thread.Sleep(200)
        ' 3 + 4 + 1 = 8, which is not 7, so the download fails on the second listener and
        ' FileDirection drops back to 0.
        Link.SendBytes({3, 4, 1})
        Assert.Equal("2:-1|File Error", [Next]())
        Assert.Equal(0, Com.FileDirection)

        Com.FileDirection = 1
        ' SIZE=70000 is classed 0 while FileDirection is 1, and SIZE=8162 is classed 11 while it
        ' is 2. Neither starts a download.
        Assert.Equal("0|SIZE=3 CRC=7", Answer("SIZE=70000 CRC=1"))
        Com.FileDirection = 2
        Assert.Equal("11|SIZE=3 CRC=7", Answer("SIZE=8162"))
    End Sub

    <Fact>
    Public Sub TimeoutAbandonsAPartialDownload()
        Com.NUTau = 100
        Com.NULongWaitValue = 3
        Com.FileDirection = 1
        Link.Send("SIZE=5 CRC=15" & vbCrLf)
        Threading.Thread.Sleep(200)
        Link.SendBytes({1, 2})
        ' Two of five bytes followed by silence give NO ANSWER. Afterwards, an OK line is classed
        ' as an ordinary reply again.
        Assert.Equal("-1|NO ANSWER", [Next]())
        Assert.Equal("1|SIZE=5 CRC=15", Answer("OK"))
    End Sub
End Class
