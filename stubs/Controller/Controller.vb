''' <summary>
''' Stand-in for the elevator's controller and its GSM modem, on the far end of a socat pty pair.
''' It holds the settings and the 8162-byte phone list image, loaded from a .set file, and answers
''' the commands of shared/FORMATS.md from that state. Usage: Controller port [file.set]; on stdin
''' "code N" gives a new code for the next type-1 poll, "rssi N" and "u V" set the status.
''' </summary>
Module Controller
    Const ImageSize As Integer = 8162
    Dim Port As New IO.Ports.SerialPort
    Dim Version As String = "1.0"
    Dim Fields() As String = {"0", "0", "0", "0", "0", "0", "0", "0"}
    Dim Image(ImageSize - 1) As Byte
    Dim Rssi As String = "20"
    Dim Volts As String = "12.5"
    Dim NewCode As String = ""
    ''' <summary>
    ''' Set while a command that came in an AT+CIPSEND payload is handled: an upload then comes in
    ''' AT+CIPSEND payloads too, each ended by Ctrl+Z.
    ''' </summary>
    Dim Tcp As Boolean

    Sub Main(ByVal args() As String)
        If args.Length > 1 Then
            Dim Lines() As String = IO.File.ReadAllText(args(1)).Split(New Char() {vbLf}, 2)
            Dim Head As String = Lines(0).TrimEnd(vbCr)
            Version = Head.Substring(3, Head.IndexOf(":") - 3)
            Fields = Head.Substring(Head.IndexOf(":") + 1).Split(","c)
            If Lines.Length > 1 Then SetImage(Lines(1))
        End If
        Port.PortName = args(0)
        Port.BaudRate = 9600
        Port.ReadTimeout = 1000
        Port.Open()
        Dim Keys As New Threading.Thread(AddressOf ReadKeys)
        Keys.IsBackground = True
        Keys.Start()
        Console.WriteLine("controller on " & args(0) & ", version " & Version)
        Do
            Handle(ReadCommand())
        Loop
    End Sub

    Sub ReadKeys()
        Do
            Dim Line As String = Console.ReadLine()
            If Line Is Nothing Then Exit Sub
            Dim Word() As String = Line.Trim.Split(" "c)
            If Word.Length < 2 Then Continue Do
            Select Case Word(0)
                Case "code" : NewCode = Word(1)
                Case "rssi" : Rssi = Word(1)
                Case "u" : Volts = Word(1)
            End Select
        Loop
    End Sub

    ''' <summary>
    ''' A line up to LF (CR dropped); "+++" followed by a second's silence counts as a line too.
    ''' </summary>
    Function ReadCommand() As String
        Dim Line As String = ""
        Do
            Dim b As Integer
            Try
                b = Port.ReadByte()
            Catch ex As TimeoutException
                If Line = "+++" Then Return Line
                Continue Do
            End Try
            If b = 10 Then Return Line
            If b <> 13 Then Line &= ChrW(b)
        Loop
    End Function

    Sub Reply(ByVal Text As String)
        Console.WriteLine("> " & Text)
        Port.Write(Text & vbCrLf)
    End Sub

    ''' <summary>
    ''' Reads up to Count bytes; gives up after a few seconds with no byte.
    ''' </summary>
    Function ReadBytes(ByVal Count As Integer, ByVal Until As Integer) As List(Of Byte)
        Dim Got As New List(Of Byte)
        Dim Silence As Integer = 0
        Do While Got.Count < Count AndAlso Silence < 4
            Try
                Dim b As Integer = Port.ReadByte()
                If b = Until Then Exit Do
                Got.Add(b)
                Silence = 0
            Catch ex As TimeoutException
                Silence += 1
            End Try
        Loop
        Return Got
    End Function

    Sub Handle(ByVal Cmd As String)
        If Cmd = "" Then Exit Sub
        Console.WriteLine("< " & Cmd)
        If Cmd = "+++" OrElse Cmd = "ATH" Then
            Reply("OK")
        ElseIf Cmd.StartsWith("ATD") Then
            Reply(If(Cmd.Length > 3, "CONNECT 9600", "NO CARRIER"))
        ElseIf Cmd.StartsWith("AT+CIPSTART=") Then
            Reply("CONNECT OK")
        ElseIf Cmd = "AT+CIPSEND" Then
            Console.WriteLine("> (prompt)")
            Port.Write("> ")
            Dim Payload As String = Text.Encoding.ASCII.GetString(ReadBytes(Integer.MaxValue, &H1A).ToArray)
            Tcp = True
            Handle(Payload.Trim(ChrW(13), ChrW(10)))
            Tcp = False
        ElseIf Cmd = "TS" Then
            Reply("TS R=" & Rssi & " U=" & Volts)
        ElseIf Cmd.StartsWith("$01TS") Then
            If NewCode <> "" Then
                Reply("$01TS," & NewCode & ":")
                NewCode = ""
            Else
                Reply("TS R=" & Rssi & " U=" & Volts)
            End If
        ElseIf Cmd = "RS" Then
            Reply("RS," & Version & ":" & String.Join(",", Fields))
        ElseIf Cmd = "RTF" Then
            Reply("SIZE=" & ImageSize & " CRC=" & Image.Sum(Function(b) CLng(b)))
            Threading.Thread.Sleep(300)
            Port.Write(Image, 0, ImageSize)
        ElseIf Cmd.StartsWith("WS,") AndAlso Cmd.Split(","c).Length = 9 Then
            Fields = Cmd.Substring(3).Split(","c)
            Reply("OK")
        ElseIf Cmd = "WTF" Then
            Reply("SIZE=" & ImageSize)
            Dim Got As List(Of Byte) = If(Tcp, New List(Of Byte), ReadBytes(ImageSize, -1))
            Do While Tcp AndAlso Got.Count < ImageSize AndAlso ReadCommand() = "AT+CIPSEND"
                Port.Write("> ")
                Got.AddRange(ReadBytes(Integer.MaxValue, &H1A))
            Loop
            If Got.Count = ImageSize Then
                Image = Got.ToArray
                Console.WriteLine(PhoneText())
                Reply("OK")
            Else
                Console.WriteLine("upload abandoned after " & Got.Count & " bytes")
            End If
        ElseIf Cmd = "ZC" Then
            Dim Lines() As String = PhoneText.Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
            For i As Integer = 0 To Lines.Length - 1
                Dim f() As String = Lines(i).Split(","c)
                f(1) = "0"
                Lines(i) = String.Join(",", f)
            Next
            SetImage(String.Join(vbCrLf, Lines) & vbCrLf)
            Reply("OK")
        Else
            Reply("ERROR")
        End If
    End Sub

    Function PhoneText() As String
        Return Text.Encoding.ASCII.GetString(Image).TrimEnd(ChrW(0))
    End Function

    Sub SetImage(ByVal Phones As String)
        Dim Bytes() As Byte = Text.Encoding.ASCII.GetBytes(Phones.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf))
        Image = New Byte(ImageSize - 1) {}
        Array.Copy(Bytes, Image, Math.Min(Bytes.Length, ImageSize))
    End Sub
End Module
