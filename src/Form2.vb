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
    Private Shared ewh As New EventWaitHandle(False, EventResetMode.AutoReset)

    ''' <summary>
    ''' Backs MyCallName. Nothing else in this form reads or writes it.
    ''' </summary>
    Public Property CallName() As String
        Get
            Return MyCallName
        End Get
        Set(ByVal value As String)
            MyCallName = value
        End Set
    End Property

    ''' <summary>
    ''' Untyped, so it is an Object property. The setter's CUShort throws on a value outside 0-65535
    ''' or one that is not numeric. Must be set before Load, which reads ConType once to pick the
    ''' link.
    ''' </summary>
    Public Property ConnectionType()
        Get
            Return ConType
        End Get
        Set(value)
            ConType = CUShort(value)
        End Set
    End Property

    ''' <summary>
    ''' Starts unsaved-free. Any ConType other than 0 needs the RS232 instance to be in Tag already.
    ''' </summary>
    Private Sub Form2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        SAVED = True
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
                        ' Each connected branch fixes the poll period: 500 ms for type 1, 5 s for
                        ' type 2, 9 s for type 3.
                        Timer1.AutoReset = True
                        Timer1.Interval = 500
                        ' The first poll goes out immediately. Type 1 wraps LEDMode as six hex
                        ' digits, so 0 gives "$01TS000000".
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
                        ' GSM TCP only asks for a send prompt here. Display (value 2) writes the
                        ' staged "TS" payload when the prompt arrives, and the timer interval
                        ' stays at the constructor's 9000 ms.
                        MyCom.SendMessage("AT+CIPSEND" & vbCrLf)
                        MyTCPMsg = "TS" & vbCrLf & Chr(&H1A)
                End Select
            Catch ex As Exception
                If MessageBox.Show(ex.ToString, "Грешка в порта") = DialogResult.OK Then
                    Me.Invoke(New EventHandler(AddressOf OnLoadPortError))
                End If
            End Try
            ' Starts even after a port error, so polling continues whether or not the first send
            ' succeeded.
            Timer1.Start()
        Else
            ' Offline mode (ConType 0) greys out every control that needs the controller.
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

    Private Sub Form2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Connected sessions check SEND, which only the controller's acknowledgement restores.
        ' Offline sessions check SAVED, which a save or an open restores.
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
                ' Each connection type is wound down in two steps with a 1 s pause between them.
                ' Type 3 sends "+++" and then "ATH". Type 4 stages "SS,ST" behind AT+CIPSEND
                ' twice. Errors here are swallowed so the form still closes.
                MyCom.Direction = False
                Try
                    Select Case ConType
                        Case 0, 1, 2
                            Timer1.Stop()
                        Case 3
                            Timer1.Stop()
                            MyCom.LongTime = True
                            MyCom.RestartTimer()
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
            ' This pause runs even when the port is already closed, before the link flags are
            ' cleared and the reference is dropped.
            Thread.Sleep(1000)
            MyCom.LongTime = False
            MyCom.Talk = False
            MyCom = Nothing
        End If

        Me.Events.Dispose()
        ' The form always ends with Abort, whatever was done in it.
        Me.DialogResult = System.Windows.Forms.DialogResult.Abort
    End Sub

    ''' <summary>
    ''' value selects the event: 10 is a text reply, 2 a TCP send prompt, 0 no response, 11 a file
    ''' ready to send, 1 an acknowledged command. Anything else only sets TState to Rcv. Form
    ''' updates go through Invoke.
    ''' </summary>
    Private Sub Display(ByVal value As Short, ByVal Msg As String) Handles MyCom.NewDataReceived2
        ' InStr returns 1-based positions, and Mid takes them directly.
        Dim StartPos, EndPos As UShort
        InMsg = Msg
        If value = 10 Then
            ' Only a reply that starts with "RS" is read as settings. For "RS,12:5,…" the ':' is
            ' at 6, so MyVersion = Mid(4, 2) = "12".
            StartPos = InStr(1, InMsg, "RS", CompareMethod.Binary)
            If StartPos = 1 Then
                Try
                    InMsg = InMsg & ","
                    StartPos = StartPos + 3
                    EndPos = InStr(StartPos, InMsg, ":", CompareMethod.Binary)
                    MyVersion = Mid(InMsg, StartPos, EndPos - StartPos)
                    DeployMsg(InMsg)
                Catch ex As Exception
                    Me.Invoke(New EventHandler(AddressOf OnVersionParseError))
                End Try
                ' This runs even after a parse error, so the version line is shown either way.
                Me.Invoke(New EventHandler(AddressOf OnVersionReceived))
                Thread.Sleep(10)
                Try
                    ' Once the settings are in, the phone file is requested. FileDirection 1 marks
                    ' a download, and TState stays Busy until MyCom_NewFileReceived so the poll
                    ' timer keeps quiet.
                    MyCom.SendMessage("RTF" & vbCrLf)
                    MyCom.FileDirection = 1
                    TState = State.Busy
                Catch ex As Exception
                    MyCom.FileDirection = 0
                    Me.Invoke(New EventHandler(AddressOf OnFileRequestError))
                End Try
            Else
                StartPos = InStr(1, InMsg, "TS", CompareMethod.Binary)
                If StartPos = 1 Then
                    Try
                        ' A status reply such as "TS,R=17U=12.3": "R=" is at 4, so the RSSI runs
                        ' from 6 up to the 'U' at 8, which gives "17". "U=" then yields "12.3",
                        ' everything to the end.
                        StartPos = InStr(1, InMsg, "R=", CompareMethod.Binary)
                        If StartPos > 0 Then
                            StartPos = StartPos + 2
                            EndPos = InStr(StartPos, InMsg, "U", CompareMethod.Binary)
                            MyRSSI = Mid(InMsg, StartPos, EndPos - StartPos)
                        End If
                        StartPos = InStr(1, InMsg, "U=", CompareMethod.Binary)
                        If StartPos > 0 Then
                            StartPos = StartPos + 2
                            MyU = Mid(InMsg, StartPos)
                        End If
                        Me.Invoke(New EventHandler(AddressOf OnStatusReceived))
                        TState = State.Rcv
                    Catch ex As Exception
                        Me.Invoke(New EventHandler(AddressOf OnStatusParseError))
                    End Try
                ElseIf StartPos > 0 AndAlso ConType = 1 Then
                    StartPos = StartPos + 3
                    EndPos = InStr(StartPos, InMsg, ":", CompareMethod.Binary)
                    If EndPos > 0 AndAlso EndPos - StartPos > 1 Then
                        NewCode = Mid(InMsg, StartPos, EndPos - StartPos)
                        Me.Invoke(New EventHandler(AddressOf OnNewCodeReceived))
                        ' From here on, every type 1 poll carries this LEDMode value in its hex
                        ' field.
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
            ' A TCP send prompt. The staged MyTCPMsg payload is written once; see the note below.
            MyCom.TCPFlag = True
            Try
                ' TCPFlag stays raised only while the stored payload is written after the prompt.
                ' The 50 ms pause comes before the write. The payload goes out once; a later
                ' prompt finds none.
                Thread.Sleep(50)
                MyCom.SendMessage(MyTCPMsg)
                MyTCPMsg = ""
                TState = State.Busy
            Catch ex As Exception
                Me.Invoke(New EventHandler(AddressOf OnTcpSendError))
            End Try
            MyCom.TCPFlag = False
        ElseIf value = 0 Then
            Me.Invoke(New EventHandler(AddressOf OnNoResponse))
        ElseIf value = 11 Then
            ' The controller has accepted an upload of MyCom.FileSize bytes from MyBuffer. TState
            ' stays Busy for the whole loop so polling does not interleave.
            TState = State.Busy
            UploadSize = MyCom.FileSize
            ProgressBarMax = UploadSize
            ProgressBarCur = 0
            Dim Offset As UShort
            Me.Invoke(New EventHandler(AddressOf OnFileSendStarted))
            Offset = 0
            ' Offset and BlockLength are UShort, so positions past 65535 overflow.
            Dim BlockLength As UShort = 1024
            ' Sends in 1024-byte blocks with a 1 s pause after each. For 8162 bytes that is seven
            ' full blocks and a last one of 994.
            While UploadSize - Offset > 0
                If UploadSize - Offset >= 1024 Then
                    BlockLength = 1024
                Else
                    BlockLength = UploadSize - Offset
                End If
                If BlockLength > 0 Then
                    Try
                        Select Case ConType
                            Case 2, 3
                                MyCom.SendBinary(MyBuffer, Offset, BlockLength)
                            Case 4
                                ' Each block is its own AT+CIPSEND payload, ended by Ctrl+Z. The
                                ' prompts are read once the loop ends.
                                MyCom.SendBinary(System.Text.Encoding.ASCII.GetBytes("AT+CIPSEND" & vbCrLf), 0, 12)
                                MyCom.SendBinary(MyBuffer, Offset, BlockLength)
                                MyCom.SendBinary({&H1A}, 0, 1)
                        End Select
                        Offset = Offset + BlockLength
                        ProgressBarCur = Offset
                        Me.Invoke(New EventHandler(AddressOf OnFileSendProgress))
                        Thread.Sleep(1000)
                    Catch ex As Exception
                        If MessageBox.Show("Грешка в порта") = DialogResult.OK Then
                            ' On a write error the progress panel is hidden and the upload stops.
                            ' The offset reached so far is kept only for the progress display.
                            If Panel1.Visible Then Me.Invoke(New EventHandler(AddressOf OnFileSendHidePanel))
                            Me.Invoke(New EventHandler(AddressOf OnFileSendError))
                        End If
                        Exit While
                    End Try
                End If
            End While
            ' Clearing FileDirection and returning to Rcv lets polling resume, whether the upload
            ' finished or stopped.
            MyCom.FileDirection = 0
            TState = State.Rcv
        ElseIf value = 1 Then
            TState = State.Rcv
            Me.Invoke(New EventHandler(AddressOf OnCommandDone))
        Else
            TState = State.Rcv
        End If
    End Sub

    Enum State
        Busy
        Rcv
    End Enum

    ''' <summary>
    ''' The last raw reply, kept so the error handlers called through Invoke can show it.
    ''' </summary>
    Dim InMsg As String = ""
    ''' <summary>
    ''' The link type 0-4 from ConnectionType, fixed for the life of the form.
    ''' </summary>
    Dim ConType As UShort
    ''' <summary>
    ''' Busy blocks Timer1's polls while a command, download or upload is outstanding. Rcv allows
    ''' them.
    ''' </summary>
    Dim TState As State = State.Rcv
    ''' <summary>
    ''' SAVED tracks the file and SEND tracks the controller. Edited clears both.
    ''' </summary>
    Dim SAVED As Boolean = True
    Dim SEND As Boolean = True
    Dim MyCallName As String = ""
    ''' <summary>
    ''' The six-hex-digit value carried in type 1 polls. It is replaced once a new code arrives.
    ''' </summary>
    Dim LEDMode As Integer
    ''' <summary>
    ''' The payload that waits for the GSM TCP send prompt, ending in Ctrl+Z (0x1A).
    ''' </summary>
    Dim MyTCPMsg As String = ""
    Dim MyVersion As String = ""
    Dim MyRSSI As String = ""
    Dim MyU As String = ""
    Dim NewCode As String = ""
    Dim UploadSize As Integer
    ''' <summary>
    ''' The phone file as raw bytes, either as downloaded or as padded to ListSize for upload.
    ''' </summary>
    Dim MyBuffer() As Byte
    Dim ProgressBarMax As Integer
    Dim ProgressBarCur As Integer
    ''' <summary>
    ''' The phone list: apartment -> counter, then phone n at 2n-1 and its flags (E=1, D=2, A=4) at
    ''' 2n. myList holds the apartments in list order.
    ''' </summary>
    Dim Book As New Dictionary(Of String, String())
    ''' <summary>
    ''' Set while the program itself fills the fields, so that only the user's edits count.
    ''' </summary>
    Dim Loading As Boolean
    ''' <summary>
    ''' Sending marks a user-started write, so the next acknowledgement sets SEND. SendPhonesNext
    ''' chains the phone upload after the settings write.
    ''' </summary>
    Dim Sending As Boolean
    Dim SendPhonesNext As Boolean
    ''' <summary>
    ''' The fixed byte size of the phone image sent to the controller. A shorter text is zero-padded
    ''' and a longer one is cut off.
    ''' </summary>
    Const ListSize As Integer = 8162

    Public Sub New()
        InitializeComponent()
        ' Form2_Load sets the poll interval for types 1-3; GSM TCP keeps this one.
        Timer1 = New System.Timers.Timer(9000)
    End Sub

    ''' <summary>
    ''' Fills the settings fields from "RS,version:NCyc,BATT,AC,TB,TZ1,OT1,TE,TP" (a trailing comma
    ''' is allowed). Throws, changing nothing, without ':' or with fewer than eight fields.
    ''' </summary>
    Sub DeployMsg(ByVal Msg As String)
        ' The version and fields are split before the thread check, so a malformed message throws
        ' on the caller's thread. Display reports that through its own Catch.
        Dim Version As String = Mid(Msg, 4, InStr(Msg, ":") - 4)
        Dim f() As String = Mid(Msg, InStr(Msg, ":") + 1).Split(","c)
        If f.Length < 8 Then Throw New FormatException(Msg)
        If InvokeRequired Then
            Me.Invoke(New Action(Of String)(AddressOf DeployMsg), Msg)
            Exit Sub
        End If
        MyVersion = Version
        ' Loading makes the change handlers ignore these assignments, so a load does not mark the
        ' data as edited.
        Loading = True
        NCycBox.Text = f(0)
        BATTCheckBox.Checked = f(1) = "1"
        ACCheckBox.Checked = f(2) = "1"
        TBBox.Text = f(3)
        TZ1Box.Text = f(4)
        OT1CheckBox.Checked = f(5) = "1"
        TEBox.Text = f(6)
        TPBox.Text = f(7)
        Loading = False
    End Sub

    Private Function SettingsText() As String
        ' Produces the same eight-field order that DeployMsg reads, so the two round-trip.
        Return String.Join(",", NCycBox.Text, If(BATTCheckBox.Checked, "1", "0"), If(ACCheckBox.Checked, "1", "0"),
                           TBBox.Text, TZ1Box.Text, If(OT1CheckBox.Checked, "1", "0"), TEBox.Text, TPBox.Text)
    End Function

    Private Function PhoneText() As String
        Dim Lines As New System.Text.StringBuilder
        ' Writes the apartments in list order, one line each: the key followed by its 19 stored
        ' values.
        For Each App As String In myList.Items
            Lines.Append(App & "," & String.Join(",", Book(App)) & vbCrLf)
        Next
        Return Lines.ToString
    End Function

    ''' <summary>
    ''' Splits phone list lines "apartment,counter,tel1,flags1,...,tel9,flags9"; throws on a line
    ''' with another number of fields.
    ''' </summary>
    Private Function ParsePhones(ByVal Lines As String) As List(Of String())
        ParsePhones = New List(Of String())
        ' CRs are removed and empty lines are skipped, so CRLF or LF endings and blank lines are
        ' both accepted. An empty text gives an empty list.
        For Each Line As String In Lines.Replace(vbCr, "").Split(New Char() {vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim f() As String = Line.Split(","c)
            ' Twenty fields means the apartment, the counter, and nine phone/flag pairs.
            If f.Length <> 20 Then Throw New FormatException(Line)
            ParsePhones.Add(f)
        Next
    End Function

    Private Sub LoadPhones(ByVal Phones As List(Of String()))
        Book.Clear()
        myList.Items.Clear()
        For Each f As String() In Phones
            ' A repeated apartment overwrites the earlier values in Book but is added to the list
            ' a second time.
            Book(f(0)) = f.Skip(1).ToArray
            myList.Items.Add(f(0))
        Next
        ' Clears the editor fields to a blank apartment and refreshes the phone count.
        ShowApp("", NewApp)
        CountPhones()
    End Sub

    Private Function NewApp() As String()
        ' "0" plus nine ",,0" splits into 19 values: counter "0", then nine pairs of empty phone
        ' and flags "0".
        Return ("0" & String.Concat(Enumerable.Repeat(",,0", 9))).Split(","c)
    End Function

    Private Function Flag(ByVal n As Integer, ByVal Kind As String) As CheckBox
        ' Finds the checkbox by name among Panel3's controls, for example Tel3 with "D" gives
        ' "Tel3D".
        Return Panel3.Controls("Tel" & n & Kind)
    End Function

    Private Sub ShowApp(ByVal App As String, ByVal f() As String)
        Loading = True
        AppBox.Text = App
        CoutBox1.Text = f(0)
        For n As Integer = 1 To 9
            Panel3.Controls("Tel" & n & "Box").Text = f(2 * n - 1)
            ' The flags value is a bit mask, so "5" checks E and A and leaves D clear.
            Flag(n, "E").Checked = (Val(f(2 * n)) And 1) <> 0
            Flag(n, "D").Checked = (Val(f(2 * n)) And 2) <> 0
            Flag(n, "A").Checked = (Val(f(2 * n)) And 4) <> 0
        Next
        Loading = False
    End Sub

    Private Sub CountPhones()
        ' Counts the non-empty phone slots (odd indexes 1-17) across every apartment.
        TUsedBox.Text = Book.Values.Sum(Function(f) Enumerable.Range(1, 9).Count(Function(n) f(2 * n - 1) <> ""))
    End Sub

    Private Sub Edited()
        SAVED = False
        SEND = False
        CountPhones()
    End Sub

    Private Sub Settings_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles NCycBox.TextChanged, TBBox.TextChanged,
            TZ1Box.TextChanged, TEBox.TextChanged, TPBox.TextChanged, BATTCheckBox.CheckedChanged, ACCheckBox.CheckedChanged,
            OT1CheckBox.CheckedChanged
        If Not Loading Then Edited()
    End Sub

    Private Sub Tel_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CoutBox1.TextChanged, Tel1Box.TextChanged,
            Tel2Box.TextChanged, Tel3Box.TextChanged, Tel4Box.TextChanged, Tel5Box.TextChanged, Tel6Box.TextChanged,
            Tel7Box.TextChanged, Tel8Box.TextChanged, Tel9Box.TextChanged
        If Loading OrElse myList.SelectedItem Is Nothing Then Exit Sub
        ' The counter box writes index 0. A phone box writes 2n-1 from its Tag, so Tag 3 writes
        ' index 5.
        Book(myList.SelectedItem)(If(sender Is CoutBox1, 0, 2 * Val(sender.Tag) - 1)) = sender.Text
        Edited()
    End Sub

    ''' <summary>
    ''' A flag's Tag is its phone n (10 + n for D); the phone's flags are read from its three boxes.
    ''' </summary>
    Private Sub Flag_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Tel1E.CheckedChanged,
            Tel2E.CheckedChanged, Tel3E.CheckedChanged, Tel4E.CheckedChanged, Tel5E.CheckedChanged, Tel6E.CheckedChanged,
            Tel7E.CheckedChanged, Tel8E.CheckedChanged, Tel9E.CheckedChanged, Tel1D.CheckedChanged, Tel2D.CheckedChanged,
            Tel3D.CheckedChanged, Tel4D.CheckedChanged, Tel5D.CheckedChanged, Tel6D.CheckedChanged, Tel7D.CheckedChanged,
            Tel8D.CheckedChanged, Tel9D.CheckedChanged, Tel1A.CheckedChanged, Tel2A.CheckedChanged, Tel3A.CheckedChanged,
            Tel4A.CheckedChanged, Tel5A.CheckedChanged, Tel6A.CheckedChanged, Tel7A.CheckedChanged, Tel8A.CheckedChanged,
            Tel9A.CheckedChanged
        If Loading OrElse myList.SelectedItem Is Nothing Then Exit Sub
        ' Mod 10 maps both n and 10+n to the phone number.
        Dim n As Integer = Val(sender.Tag) Mod 10
        ' A True Boolean is -1 in VB, so the negations give E + 2D + 4A. E and A checked store
        ' "5".
        Book(myList.SelectedItem)(2 * n) = -Flag(n, "E").Checked - 2 * Flag(n, "D").Checked - 4 * Flag(n, "A").Checked
        Edited()
    End Sub

    Private Sub myList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles myList.SelectedIndexChanged
        ' Selecting an apartment loads its values into the fields under Loading, so the load is
        ' not counted as an edit.
        If myList.SelectedItem IsNot Nothing Then ShowApp(myList.SelectedItem, Book(myList.SelectedItem))
    End Sub

    ''' <summary>
    ''' Enter selects the apartment typed in AppBox, adding it to the list when it is new.
    ''' </summary>
    Private Sub AppBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles AppBox.KeyDown
        Dim App As String = AppBox.Text.Trim
        If e.KeyCode <> Keys.Enter OrElse App = "" Then Exit Sub
        ' Suppressing the key stops Enter from reaching the text box as input.
        e.SuppressKeyPress = True
        If Not Book.ContainsKey(App) Then
            Book(App) = NewApp()
            myList.Items.Add(App)
            Edited()
        End If
        ' Selecting the apartment raises SelectedIndexChanged, which shows its values.
        myList.SelectedItem = App
    End Sub

    Private Sub EButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EButton.Click
        For n As Integer = 1 To 9
            ' Only enables the nine phone boxes; it does not disable them again.
            Panel3.Controls("Tel" & n & "Box").Enabled = True
        Next
    End Sub

    Private Sub NewToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NewToolStripButton.Click
        ' An empty settings message with eight empty fields, which passes DeployMsg's check and
        ' blanks every field and the version.
        DeployMsg("RS,:,,,,,,,")
        LoadPhones(New List(Of String()))
    End Sub

    Private Sub SaveToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveToolStripButton.Click
        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then SaveSet(SaveFileDialog1.FileName)
    End Sub

    ''' <summary>
    ''' Writes a .set file: the settings message as the controller sends it, then the phone list.
    ''' </summary>
    Friend Sub SaveSet(ByVal FileName As String)
        ' The first line matches the controller's RS reply, so OpenSet can feed it to DeployMsg.
        IO.File.WriteAllText(FileName, "RS," & MyVersion & ":" & SettingsText() & vbCrLf & PhoneText())
        SAVED = True
    End Sub

    Private Sub OpenToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OpenToolStripButton.Click
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then OpenSet(OpenFileDialog1.FileName)
    End Sub

    ''' <summary>
    ''' Reads a .set file; a malformed one is reported and changes nothing.
    ''' </summary>
    Friend Sub OpenSet(ByVal FileName As String)
        Try
            ' Splits at the first LF only, giving the settings line and the rest as the phone
            ' text.
            Dim Lines() As String = IO.File.ReadAllText(FileName).Split(New Char() {vbLf}, 2)
            ' The phones are parsed before anything is applied, and DeployMsg validates before it
            ' sets fields. A failure in either leaves the form unchanged.
            Dim Phones As List(Of String()) = ParsePhones(If(Lines.Length > 1, Lines(1), ""))
            DeployMsg(Lines(0).TrimEnd(vbCr))
            LoadPhones(Phones)
            SAVED = True
            DialogBox.Text = IO.Path.GetFileName(FileName)
        Catch ex As Exception
            DialogBox.Text = "Грешен файл: " & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Sends a controller command; for GSM TCP it waits in MyTCPMsg for the AT+CIPSEND prompt.
    ''' </summary>
    Private Sub SendCommand(ByVal Command As String)
        ' Marking Busy before sending keeps the timer from polling until Display sees the reply.
        TState = State.Busy
        If ConType = 4 Then
            MyTCPMsg = Command & vbCrLf & Chr(&H1A)
            MyCom.SendMessage("AT+CIPSEND" & vbCrLf)
        Else
            MyCom.SendMessage(Command & vbCrLf)
        End If
    End Sub

    Private Sub Timer1_Elapsed(ByVal sender As Object, ByVal e As ElapsedEventArgs) Handles Timer1.Elapsed
        ' Timer1 is a System.Timers.Timer, so this runs on a pool thread. It is skipped while a
        ' command is outstanding.
        If TState = State.Busy Then Exit Sub
        Try
            ' Errors are swallowed, so a failed poll simply waits for the next tick.
            SendCommand(If(ConType = 1, String.Format("$01TS{0:X6}", LEDMode), "TS"))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ToolStripReadButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripReadButton.Click
        SendCommand("RS")
    End Sub

    Private Sub MyCom_NewFileReceived(ByVal File() As Byte) Handles MyCom.NewFileReceived
        ' Keeps the raw image and parses it as ASCII after trimming the zero padding. A bad line
        ' throws here, before the list is replaced.
        MyBuffer = File
        TState = State.Rcv
        Dim Phones As List(Of String()) = ParsePhones(System.Text.Encoding.ASCII.GetString(File).TrimEnd(ChrW(0)))
        Me.Invoke(New Action(Of List(Of String()))(AddressOf LoadPhones), Phones)
        Me.Invoke(New EventHandler(AddressOf OnVersionReceived))
    End Sub

    Private Sub MyCom_ProgressBarUpdate(ByVal Max As UInt16, ByVal cur As UInt16) Handles MyCom.ProgressBarUpdate
        ' Progress reported by MyCom during a download goes to the same display as an upload.
        ProgressBarMax = Max
        ProgressBarCur = cur
        Me.Invoke(New EventHandler(AddressOf OnFileSendProgress))
    End Sub

    Private Sub ИзпратиСамоВременатаToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ИзпратиСамоВременатаToolStripMenuItem.Click
        Sending = True
        ' Sends the eight settings fields as one WS command. The acknowledgement reaches
        ' OnCommandDone.
        SendCommand("WS," & SettingsText())
    End Sub

    ''' <summary>
    ''' The controller answers WTF with "SIZE=", which FileDirection 2 turns into Display's upload
    ''' of MyBuffer.
    ''' </summary>
    Private Sub ИзпратиСамоТелефонитеToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ИзпратиСамоТелефонитеToolStripMenuItem.Click
        Sending = True
        Dim Image() As Byte = System.Text.Encoding.ASCII.GetBytes(PhoneText())
        ' Copies the phone text into a fresh zero-filled buffer of exactly ListSize bytes.
        MyBuffer = New Byte(ListSize - 1) {}
        Array.Copy(Image, MyBuffer, Math.Min(Image.Length, ListSize))
        SendCommand("WTF")
        ' Set after the command is sent, so the controller's size reply is taken as the start of
        ' this upload.
        MyCom.FileDirection = 2
    End Sub

    Private Sub ИзпратиВсичкоToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ИзпратиВсичкоToolStripMenuItem.Click
        ' Starts with the settings. OnCommandDone sends the phones after the first
        ' acknowledgement.
        SendPhonesNext = True
        ИзпратиСамоВременатаToolStripMenuItem_Click(sender, e)
    End Sub

    Private Sub ZCButton1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ZCButton1.Click
        SendCommand("ZC")
    End Sub

    Private Sub ToolStripCloseConnection_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripCloseConnection.Click
        Me.Close()
    End Sub

    Private Sub OnCommandDone(ByVal sender As Object, ByVal e As EventArgs)
        ' For "send all", the first acknowledgement (the settings) starts the phone upload.
        ' Sending is still True, so the acknowledgement after that one sets SEND.
        If SendPhonesNext Then
            SendPhonesNext = False
            ИзпратиСамоТелефонитеToolStripMenuItem_Click(sender, e)
        ElseIf Sending Then
            Sending = False
            SEND = True
            DialogBox.Text = "Промените са изпратени"
        Else
            DialogBox.Text = "OK"
        End If
    End Sub

    Private Sub OnLoadPortError(ByVal sender As Object, ByVal e As EventArgs)
        DialogBox.Text = "Грешка в порта"
    End Sub

    Private Sub OnVersionParseError(ByVal sender As Object, ByVal e As EventArgs)
        DialogBox.Text = "Грешни настройки: " & InMsg
    End Sub

    Private Sub OnVersionReceived(ByVal sender As Object, ByVal e As EventArgs)
        DialogBox.Text = "Версия: " & MyVersion
    End Sub

    Private Sub OnFileRequestError(ByVal sender As Object, ByVal e As EventArgs)
        DialogBox.Text = "Грешка при искане на телефоните"
    End Sub

    Private Sub OnStatusReceived(ByVal sender As Object, ByVal e As EventArgs)
        RSSIBar.Value = CInt(MyRSSI)
        ULabel.Text = "U=" & MyU
    End Sub

    Private Sub OnStatusParseError(ByVal sender As Object, ByVal e As EventArgs)
        DialogBox.Text = "Грешен статус: " & InMsg
    End Sub

    Private Sub OnNewCodeReceived(ByVal sender As Object, ByVal e As EventArgs)
        NewCodeLabel.Text = "Нов код: " & NewCode
    End Sub

    Private Sub OnUnknownMessage(ByVal sender As Object, ByVal e As EventArgs)
        DialogBox.Text = "Непознато съобщение: " & InMsg
    End Sub

    Private Sub OnTcpSendError(ByVal sender As Object, ByVal e As EventArgs)
        DialogBox.Text = "Грешка при изпращане по TCP"
    End Sub

    Private Sub OnNoResponse(ByVal sender As Object, ByVal e As EventArgs)
        ' No reply cancels any pending send chain, so a later acknowledgement is not counted as
        ' the sent changes.
        Sending = False
        SendPhonesNext = False
        DialogBox.Text = "Няма отговор / грешка"
    End Sub

    Private Sub OnFileSendStarted(ByVal sender As Object, ByVal e As EventArgs)
        ProgressLabel.Text = "Изпращане на телефоните"
        ' Shows the panel at 0 of UploadSize right away.
        OnFileSendProgress(sender, e)
    End Sub

    ''' <summary>
    ''' Shows a transfer's progress, upload or download; the panel hides when it ends or is reset.
    ''' </summary>
    Private Sub OnFileSendProgress(ByVal sender As Object, ByVal e As EventArgs)
        ' A maximum of at least 1 keeps the bar valid for a zero-size transfer, and Value is
        ' capped at the maximum.
        ProgressBar1.Maximum = Math.Max(ProgressBarMax, 1)
        ProgressBar1.Value = Math.Min(ProgressBarCur, ProgressBar1.Maximum)
        ' Visible only while the transfer is under way. At 2048 of 8162 it shows, and at 8162 of
        ' 8162 it hides.
        Panel1.Visible = ProgressBarCur < ProgressBarMax
    End Sub

    Private Sub OnFileSendHidePanel(ByVal sender As Object, ByVal e As EventArgs)
        Panel1.Visible = False
    End Sub

    Private Sub OnFileSendError(ByVal sender As Object, ByVal e As EventArgs)
        DialogBox.Text = "Грешка при изпращане на телефоните"
    End Sub

End Class
