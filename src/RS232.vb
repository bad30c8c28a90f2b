''' <summary>
''' Drives one serial port that exchanges text lines with a modem-style device and can switch to
''' receiving a binary file. Incoming bytes are turned into lines by MySerialPortDataReceived, and
''' doMsg turns each line into a numeric reply code. The code is raised through NewDataReceived2
''' when Direction is True and through NewDataReceived1 otherwise. A "SIZE=" reply while
''' FileDirection is 1 makes the receive handler copy raw bytes into a buffer until FileSize bytes
''' have arrived, then check their byte sum against FileCRC. A one-shot timer, armed by SendMessage
''' and by unrecognised lines, reports "NO ANSWER" when nothing conclusive arrives in time.
''' </summary>
Public Class RS232
    Public Event NewDataReceived1(ByVal value As Short, ByVal Msg As String)  'MCU!
    Public Event NewDataReceived2(ByVal value As Short, ByVal Msg As String)  'GSM Modemas
    Public Event NewFileReceived(ByVal File() As Byte)  'GSM Modemas ir MCU
    Public Event ProgressBarUpdate(ByVal Max As UInt16, ByVal cur As UInt16)
    Public Event ComNotOpen(ByVal Com As String)
    ''' <summary>
    ''' Invoking this runs doMsg at once on the thread that handles serial data.
    ''' </summary>
    Dim MsgHandler As EventHandler = AddressOf doMsg
    ''' <summary>
    ''' The number of Tau periods the timer waits while LongTime is set.
    ''' </summary>
    Dim LongWaitValue As UInt16 = 100
    Dim MyLongTime As Boolean = False
    Dim MyTalk As Boolean = False
    Dim MyDir As Boolean = False
    Dim TCP_F As Boolean = False
    Dim MyName As String
    Dim MyInMsg As String = ""
    Dim MyOutMsg As String
    Dim RSInMsg As String = ""
    Dim Storage As String = ""
    Public WithEvents MySerialPort As New System.IO.Ports.SerialPort
    Dim WithEvents MyTimer As New Timers.Timer
    ''' <summary>
    ''' The timer period in milliseconds. It is copied into the timer only by PortOpen and
    ''' RestartTimer, so a new NUTau value is used from the next restart on.
    ''' </summary>
    Dim Tau As Int32 = 1000
    ''' <summary>
    ''' Counts timer periods while LongTime is set. RestartTimer and the final timeout reset it to
    ''' zero.
    ''' </summary>
    Dim MyCounter As Short = 0
    Dim F1Streamer As Byte
    Dim retValue As Short
    ''' <summary>
    ''' The number of bytes expected in a file. A valid "SIZE=" reply overwrites it.
    ''' </summary>
    Dim FSize As UInt16 = 8162
    ''' <summary>
    ''' The number of file bytes stored in RSfile so far.
    ''' </summary>
    Dim FCurLen As UInt16
    ''' <summary>
    ''' While True, received bytes are stored as file data instead of being split into lines.
    ''' </summary>
    Dim GetFile As Boolean = False
    ''' <summary>
    ''' ReDim RSfile(FSize) allocates FSize + 1 elements. Only the first FSize are filled and
    ''' summed.
    ''' </summary>
    Dim RSfile() As Byte
    ''' <summary>
    ''' File transfer mode. 0 means plain commands, 1 means a "SIZE=" reply starts a file download,
    ''' 2 means a "SIZE=" reply is reported as code &amp;HB. SendMessage writes only while this is
    ''' 0, or while TCPFlag is set.
    ''' </summary>
    Dim FD As UInt16 = 0
    Dim MyCRC As UInt32 = 0
    Public Property FileDirection() As UInt16  'naudojamas GSM
        Get
            Return FD
        End Get
        Set(ByVal value As UInt16)
            FD = value
        End Set
    End Property
    Public Property FileCRC() As UInt32
        Get
            Return MyCRC
        End Get
        Set(ByVal value As UInt32)
            MyCRC = value
        End Set
    End Property
    Public Property FileSize() As UInt16
        Get
            Return FSize
        End Get
        Set(ByVal value As UInt16)
            FSize = value
        End Set
    End Property
    ''' <summary>
    ''' True sends every report through NewDataReceived2, False through NewDataReceived1.
    ''' </summary>
    Public Property Direction() As Boolean
        Get
            Return MyDir
        End Get
        Set(ByVal value As Boolean)
            MyDir = value
        End Set
    End Property
    ''' <summary>
    ''' When set, SendMessage writes even while a file mode is active.
    ''' </summary>
    Public Property TCPFlag() As Boolean
        Get
            Return TCP_F
        End Get
        Set(ByVal value As Boolean)
            TCP_F = value
        End Set
    End Property
    ''' <summary>
    ''' When set, the timer counts LongWaitValue periods before it reports a timeout.
    ''' </summary>
    Public Property LongTime() As Boolean
        Get
            Return MyLongTime
        End Get
        Set(ByVal value As Boolean)
            MyLongTime = value
        End Set
    End Property
    ''' <summary>
    ''' When set, unrecognised lines are raised with code 10. When clear, they are only kept in
    ''' Storage.
    ''' </summary>
    Public Property Talk() As Boolean
        Get
            Return MyTalk
        End Get
        Set(ByVal value As Boolean)
            MyTalk = value
        End Set
    End Property
    Public WriteOnly Property NUTau() As Integer
        Set(ByVal value As Integer)
            Tau = value
        End Set
    End Property
    Public WriteOnly Property NULongWaitValue() As Integer
        Set(ByVal value As Integer)
            LongWaitValue = value
        End Set
    End Property
    ''' <summary>
    ''' The last complete line. doMsg clears it after storing an unrecognised line.
    ''' </summary>
    Public ReadOnly Property InString() As String
        Get
            Return MyInMsg
        End Get
    End Property
    Public WriteOnly Property OutString() As String
        Set(ByVal value As String)
            MyOutMsg = value
        End Set
    End Property
    Public Property MyPortName() As String
        Get
            Return MyName
        End Get
        Set(ByVal value As String)
            MyName = value
        End Set
    End Property
    ''' <summary>
    ''' Sets 8 data bits, no parity, one stop bit and no handshake. AutoReset False makes each timer
    ''' Start produce a single Elapsed. Exceptions from Open reach the caller.
    ''' </summary>
    Public Sub PortOpen(ByVal Name As String, ByVal BRset As UInt32)  'RS232 "Open"
        MyPortName = Name
        MyTimer.AutoReset = False
        MyTimer.Interval = Tau
        Try
            With MySerialPort
                .PortName = Name
                .BaudRate = BRset
                .Parity = System.IO.Ports.Parity.None
                .DataBits = 8
                .StopBits = System.IO.Ports.StopBits.One
                .Handshake = System.IO.Ports.Handshake.None
                .RtsEnable = False
                .WriteBufferSize = 1500
            End With
            MySerialPort.Open()
        Catch ex As Exception
            'return error to main
            Throw ex
        End Try
    End Sub

    Private Sub MySerialPortDataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles MySerialPort.DataReceived
        Try
            Dim Len As Short
            If GetFile = True Then
                ' Asks for no more than the bytes still missing, so data never goes past FSize.
                ' Read returns how many bytes it actually copied.
                Len = MySerialPort.Read(RSfile, FCurLen, FSize - FCurLen)
                FCurLen += Len
                ' The check is a plain sum of the FSize bytes. For example, bytes 1, 2 and 3 give
                ' 6. Even 65535 bytes of 255 fit in UInt32. Both outcomes clear GetFile, FD and
                ' LongTime and stop the timer, so later bytes go back to line mode.
                If FCurLen >= FSize Then
                    Dim CalcCRC As UInt32 = 0
                    For k As UInt16 = 0 To FSize - 1
                        CalcCRC += RSfile(k)
                    Next
                    If (CalcCRC = MyCRC) Then
                        'download ok
                        GetFile = False
                        FD = 0
                        LongTime = False
                        MyTimer.Stop()
                        RaiseEvent NewFileReceived(RSfile)
                    Else
                        GetFile = False
                        FD = 0
                        LongTime = False
                        MyTimer.Stop()
                        RaiseEvent NewDataReceived2(-1, "File Error")
                    End If
                End If
                ' Raised for every chunk, including the one that completes the file.
                RaiseEvent ProgressBarUpdate(FSize, FCurLen)
                ' Re-arming after each chunk means only a stalled transfer times out.
                If GetFile Then RestartTimer()
            Else
                Dim MyByte As Byte
                ' Drains every byte buffered at this moment. Later bytes raise DataReceived again.
                Do
                    ' Line mode. LF is always dropped, and CR ends the line and is stripped. Other
                    ' bytes 31 or below are skipped until a printable byte starts the line, so a
                    ' bare CR never makes an empty message. The modem's prompt "> " has no CR and
                    ' ends the line by itself.
                    MyByte = MySerialPort.ReadByte()
                    If MyByte <> 10 Then
                        If (RSInMsg.Length > 0) Or (MyByte > 31) Then
                            RSInMsg = RSInMsg & Convert.ToChar(MyByte)
                            If MyByte = 13 Or RSInMsg = "> " Then
                                MyInMsg = RSInMsg.Replace(vbCr, "")
                                ' A reply has arrived, so the pending timeout is cancelled. doMsg
                                ' arms it again if the line is not conclusive.
                                MyTimer.Stop()
                                RSInMsg = ""
                                MsgHandler.Invoke(New Object, EventArgs.Empty)
                            End If
                        End If
                    End If
                Loop Until MySerialPort.BytesToRead = 0
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Checks run in order and the first match wins. "NO " must start the line, while "ERROR",
    ''' "RING", "+CLIP" and "CLOSED" may appear anywhere. Codes: 2 is the prompt, 1 is OK, 5 is
    ''' connect, 3 is ring, 4 is caller ID, 0 is failure, and -1 is unrecognised. For a recognised
    ''' code, Msg is Storage, the last unrecognised line since SendMessage. For example, "+CSQ:
    ''' 20,0" followed by "OK" raises code 1 with "+CSQ: 20,0".
    ''' </summary>
    Sub doMsg()
        Dim k As UInt16 = 0
        retValue = -1
        If StrComp(MyInMsg, "> ") = 0 Then
            retValue = &H2
        ElseIf StrComp(MyInMsg, "OK") = 0 Then
            retValue = &H1
        Else
            If StrComp(MyInMsg, "SHUT OK") = 0 Then
                retValue = &H1
            Else
                If StrComp(MyInMsg, "CONNECT OK") = 0 Then
                    retValue = &H5
                Else
                    If StrComp(MyInMsg, "CONNECT 9600") = 0 Then
                        retValue = &H5
                    Else
                        If StrComp(MyInMsg, "BUSY") = 0 Then
                            retValue = &H0
                        Else
                            If InStr(MyInMsg, "NO ") = 1 Then
                                retValue = &H0
                            Else
                                If InStr(MyInMsg, "ERROR") > 0 Then
                                    retValue = &H0
                                Else
                                    If InStr(MyInMsg, "RING") > 0 Then
                                        retValue = &H3
                                    Else
                                        If InStr(MyInMsg, "+CLIP") > 0 Then
                                            retValue = &H4
                                        Else
                                            If InStr(MyInMsg, "+CME ERROR:") > 0 Then
                                                retValue = &H0
                                            Else
                                                If InStr(MyInMsg, "CLOSED") > 0 Then
                                                    retValue = &H0
                                                Else
                                                    ' InStr is 1-based, so adding 5 skips "SIZE=". Val
                                                    ' reads the leading number, so "SIZE=1024,CRC=5000"
                                                    ' gives 1024.
                                                    k = InStr(MyInMsg, "SIZE=")
                                                    If k > 0 Then
                                                        k = k + 5
                                                        Dim SizeValue As Double = Val(Mid(MyInMsg, k))
                                                        ' The range check runs first because converting an
                                                        ' out-of-range Double to UInt16 throws.
                                                        If SizeValue < 0 OrElse SizeValue > UInt16.MaxValue Then
                                                            retValue = &H0
                                                        Else
                                                            FSize = SizeValue
                                                            If FD = &H1 Then
                                                                k = InStr(MyInMsg, "CRC=")
                                                                ' Keeps the FileCRC set earlier when the reply has
                                                                ' no "CRC=" part.
                                                                Dim CrcValue As Double = MyCRC
                                                                If k > 0 Then CrcValue = Val(Mid(MyInMsg, k + 4))
                                                                If CrcValue < 0 OrElse CrcValue > UInt32.MaxValue Then
                                                                    retValue = &H0
                                                                Else
                                                                    MyCRC = CrcValue
                                                                    FCurLen = 0
                                                                    ReDim RSfile(FSize)
                                                                    GetFile = True
                                                                    LongTime = True
                                                                    ' retValue stays -1 here, so the SIZE line takes the
                                                                    ' unrecognised path below. That path restarts the
                                                                    ' timer with the long wait and reports the line with
                                                                    ' code 10 when Talk is set.
                                                                    MyTimer.Start()
                                                                End If
                                                            Else
                                                                If FD = &H2 Then
                                                                    retValue = &HB
                                                                End If
                                                            End If
                                                            ' In mode 1 this reports 0 of FSize. In other modes
                                                            ' FCurLen still holds its last value.
                                                            RaiseEvent ProgressBarUpdate(FSize, FCurLen)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' An unrecognised line is not final. It is kept in Storage for the next coded reply, and
        ' the wait for that reply restarts.
        If retValue = -1 Then
            Storage = MyInMsg
            MyInMsg = ""
            If MyTalk Then
                retValue = 10
                If MyDir = True Then
                    RaiseEvent NewDataReceived2(retValue, Storage)
                Else
                    RaiseEvent NewDataReceived1(retValue, Storage)
                End If
            End If
            RestartTimer()
        Else
            If MyDir = True Then
                RaiseEvent NewDataReceived2(retValue, Storage)
            Else
                RaiseEvent NewDataReceived1(retValue, Storage)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes raw bytes whatever the file mode. When the port is closed, the report is code &amp;HA
    ''' on channel 2 but -1 on channel 1.
    ''' </summary>
    Sub SendBinary(ByRef Buffer() As Byte, ByVal Offset As UInt16, ByVal len As UInt16)  'siuncia MCU
        If (MySerialPort.IsOpen) Then
            Try
                MySerialPort.Write(Buffer, Offset, len)
            Catch ex As Exception
                Throw ex
            End Try
        Else
            If MyDir = True Then
                RaiseEvent NewDataReceived2(&HA, "Port not open!")
            Else
                RaiseEvent NewDataReceived1(-1, "Port not open!")
            End If
        End If
    End Sub
    ''' <summary>
    ''' The parameter shadows the MyOutMsg field, so the OutString value is never sent. The text is
    ''' written as given, with nothing appended. While FD is nonzero and TCPFlag is clear, the call
    ''' does nothing.
    ''' </summary>
    Sub SendMessage(ByVal MyOutMsg As String)  'siuncia GSM
        If MySerialPort.IsOpen Then
            If FD = &H0 Or TCP_F Then
                Try
                    MySerialPort.Write(MyOutMsg)
                Catch ex As Exception
                    Throw ex
                End Try
                RestartTimer()
                MyOutMsg = ""
                ' Clearing Storage and retValue makes the next coded reply belong to this command
                ' only.
                Storage = ""
                retValue = -1
            End If
        Else
            If MyDir = True Then
                RaiseEvent NewDataReceived2(&HA, "NO ANSWER")
            Else
                RaiseEvent NewDataReceived1(-1, "NO ANSWER")
            End If
        End If

    End Sub
    Sub CloseCom()  'RS232 Close
        MySerialPort.Close()
    End Sub

    ''' <summary>
    ''' Close runs on a new thread, so PortClose returns without waiting for it. Exceptions raised
    ''' inside CloseCom are not caught by this Try.
    ''' </summary>
    Sub PortClose()
        MyTimer.Stop()
        If MySerialPort.IsOpen = True Then
            Try
                Dim Closer As New System.Threading.Thread(AddressOf CloseCom)
                Closer.Start()
            Catch ex As Exception
                Throw ex
            End Try
        End If

    End Sub
    Sub EndTimer()
        MyTimer.Stop()
    End Sub
    ''' <summary>
    ''' Resetting MyCounter makes a long wait count from now.
    ''' </summary>
    Sub RestartTimer()
        MyTimer.Stop()
        MyTimer.Interval = Tau
        MyCounter = 0
        MyTimer.Start()
    End Sub
    ''' <summary>
    ''' In long mode, each period re-arms the timer until MyCounter reaches LongWaitValue. For
    ''' example, Tau 1000 and LongWaitValue 100 report a timeout after about 100 seconds. Clearing
    ''' GetFile returns a stalled download to line mode. The progress reset is raised only on
    ''' channel 2.
    ''' </summary>
    Private Sub MyTimer_Elapsed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyTimer.Elapsed
        If MyLongTime = True Then
            MyCounter += 1
            If MyCounter < LongWaitValue Then
                MyTimer.Start()
                Exit Sub
            End If
        End If
        MyCounter = 0
        LongTime = False
        GetFile = False
        If MyDir = True Then
            RaiseEvent NewDataReceived2(-1, "NO ANSWER")
            RaiseEvent ProgressBarUpdate(0, 0)
        Else
            RaiseEvent NewDataReceived1(-1, "NO ANSWER")
        End If
    End Sub
End Class
