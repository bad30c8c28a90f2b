<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A pty pair from socat: the program opens PortName, the test talks through the other end.
''' </summary>
Public Class Peer
    Implements IDisposable
    Private ReadOnly Socat As Process
    Private ReadOnly Port As New IO.Ports.SerialPort
    Public ReadOnly PortName As String

    Public Sub New()
        Dim Name As String = IO.Path.Combine(IO.Path.GetTempPath(), "elevator-" & Guid.NewGuid.ToString("N"))
        PortName = Name & "-a"
        Socat = Process.Start("socat", String.Format("pty,raw,echo=0,link={0}-a pty,raw,echo=0,link={0}-b", Name))
        Ui.Pump(Function() IO.File.Exists(Name & "-a") AndAlso IO.File.Exists(Name & "-b"))
        Port.PortName = Name & "-b"
        Port.Open()
    End Sub

    Public Sub Send(ByVal Text As String)
        Port.Write(Text)
    End Sub

    Public Sub SendBytes(ByVal Bytes() As Byte)
        Port.Write(Bytes, 0, Bytes.Length)
    End Sub

    ''' <summary>
    ''' The next line the program writes (up to LF, CR and Ctrl+Z dropped), pumping the UI meanwhile
    ''' unless called off the UI thread; Nothing after the timeout.
    ''' </summary>
    Public Function Receive(Optional ByVal Pumped As Boolean = True, Optional ByVal Seconds As Integer = 10) As String
        Dim Line As New Text.StringBuilder
        Dim Ends As Date = Date.Now.AddSeconds(Seconds)
        Do While Date.Now < Ends
            If Port.BytesToRead > 0 Then
                Dim b As Integer = Port.ReadByte()
                If b = 10 Then Return Line.ToString
                If b <> 13 AndAlso b <> 26 Then Line.Append(ChrW(b))
            ElseIf Pumped Then
                Application.DoEvents()
            Else
                Threading.Thread.Sleep(5)
            End If
        Loop
        Return If(Line.Length > 0, Line.ToString, Nothing)
    End Function

    ''' <summary>
    ''' Skips the status polls up to the next other line.
    ''' </summary>
    Public Function Command() As String
        Command = Receive()
        Do While Command IsNot Nothing AndAlso (Command = "TS" OrElse Command.StartsWith("$01TS") OrElse Command = "AT+CIPSEND")
            If Command = "AT+CIPSEND" Then Send("> ")
            Command = Receive()
        Loop
    End Function

    Public Function ReceiveBytes(ByVal Count As Integer) As Byte()
        Dim Got As New List(Of Byte)
        Ui.Pump(Function()
                    Do While Port.BytesToRead > 0 AndAlso Got.Count < Count
                        Got.Add(Port.ReadByte())
                    Loop
                    Return Got.Count = Count
                End Function, 30)
        Return Got.ToArray
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Port.Close()
        Socat.Kill()
    End Sub
End Class

Public Module Ui
    ''' <summary>
    ''' Message boxes answered so far by Answer.
    ''' </summary>
    Public Boxes As New List(Of String)

    ''' <summary>
    ''' Pumps the UI until Done holds or the time is up; returns Done's last value.
    ''' </summary>
    Public Function Pump(ByVal Done As Func(Of Boolean), Optional ByVal Seconds As Integer = 10) As Boolean
        Dim Ends As Date = Date.Now.AddSeconds(Seconds)
        Do Until Done()
            If Date.Now > Ends Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
        Return True
    End Function

    Private Reply As DialogResult
    Private Watch As Timer

    ''' <summary>
    ''' From now on, every message box the program shows is recorded in Boxes and closed with Result.
    ''' </summary>
    Public Sub Answer(ByVal Result As DialogResult)
        Boxes.Clear()
        Reply = Result
        If Watch IsNot Nothing Then Exit Sub
        Watch = New Timer With {.Interval = 50}
        AddHandler Watch.Tick, Sub()
                                   For Each Box As Form In Application.OpenForms.Cast(Of Form).ToList
                                       If Box.GetType.Name.Contains("MessageBox") AndAlso Box.Visible Then
                                           Boxes.Add(Box.Text)
                                           Box.DialogResult = Reply
                                       End If
                                   Next
                               End Sub
        Watch.Start()
    End Sub

    ''' <summary>
    ''' Form2 as the start makes it, shown; Boxes answered with OK.
    ''' </summary>
    Public Function Started(ParamArray ByVal args() As String) As Form2
        Answer(DialogResult.OK)
        Dim MyForm As Form2 = Program.Start(args)
        MyForm.Show()
        Application.DoEvents()
        Return MyForm
    End Function

    Public Function Sample() As String
        Dim Name As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(Name, "RS,2.1:3,1,0,5,12,1,2,24" & vbCrLf &
                             "12,4,0888123456,3,0877111222,1,,0,,0,,0,,0,,0,,0,,0" & vbCrLf &
                             "15,0,0899555666,7,,0,,0,,0,,0,,0,,0,,0,,0" & vbCrLf)
        Return Name
    End Function

    Public Sub Enter(ByVal Box As TextBox)
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(Box, {New KeyEventArgs(Keys.Enter)})
    End Sub
End Module
