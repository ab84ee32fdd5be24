Imports System.IO
Imports System.IO.Ports
Imports System.Text

Public Class Form1
    ''' <summary>
    ''' Keyed by the button Tag strings: "1" for the left raw-log pane and "2" for the right
    ''' filtered pane. An entry is created the first time saving is switched on for that pane and is
    ''' reused after that.
    ''' </summary>
    Public filedic As Dictionary(Of String, StreamWriternode)
    ''' <summary>
    ''' While True, DataReceived returns at once. It is reset to False on every open and is passed
    ''' with isListen to SharedFunction.CloseSerial.
    ''' </summary>
    Public isread As Boolean = False
    ''' <summary>
    ''' Set to True while DataReceived is draining the port, and back to False after decoding or on
    ''' an exception.
    ''' </summary>
    Public isListen As Boolean = False
    Private _recvBuffer(4096 - 1) As Byte
    ''' <summary>
    ''' Collects the bytes from every read within one DataReceived pass. It is cleared before
    ''' decoding, so each pass decodes only what it drained itself.
    ''' </summary>
    Public recvBufferli As List(Of Byte)

    Public recvBufferliindex As Integer = 0

    ''' <summary>
    ''' Filter prefix and suffix, copied from the toolbar text boxes only when filtering is switched
    ''' on. An empty value means that end of the line is not checked.
    ''' </summary>
    Public t_Head As String
    Public t_rump As String

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Text = Application.ProductName & " " & Application.ProductVersion


        filedic = New Dictionary(Of String, StreamWriternode)
        recvBufferli = New List(Of Byte)
        ' Settings are reloaded before being applied, so size, splitter position, port, baud rate
        ' and filter text come back as Form1_FormClosed saved them.
        My.Settings.Reload()
        Me.Width = My.Settings.thewidth
        Me.Height = My.Settings.theheight
        SplitContainer1.SplitterDistance = My.Settings.SplitterDistance
        ToolStripComboBox1.Text = My.Settings.PortName
        ToolStripComboBox2.Text = My.Settings.BaudRate

        txt_Head.Text = My.Settings.theHead
        txt_rump.Text = My.Settings.theRump
        If Type.GetType("Mono.Runtime") IsNot Nothing Then
            ' Mono never raises SerialPort.DataReceived, so a timer hands the received bytes on.
            Dim receiveTimer As New Timer(components) With {.Interval = 50, .Enabled = True}
            AddHandler receiveTimer.Tick, Sub()
                                              ' Passing Nothing as the event args works because
                                              ' the handler reads only its sender.
                                              If SerialPort1.IsOpen AndAlso SerialPort1.BytesToRead > 0 Then SerialPort1_DataReceived(SerialPort1, Nothing)
                                          End Sub
            ' Mono lays out an empty ToolStripTextBox 0 pixels wide.
            txt_Head.TextBox.MinimumSize = New Size(100, 0)
            txt_rump.TextBox.MinimumSize = New Size(100, 0)
        End If
    End Sub

    Private Sub RText_OutputText_TextChanged(sender As Object, e As EventArgs) Handles RichTextBox1.TextChanged, RichTextBox2.TextChanged
        Dim mctrl As RichTextBox = sender
        '防止日志刷屏，累加消息到10万，清理前1000行，限制已防止频繁清理
        If mctrl.Lines.Length > 100000 Then
            Dim Buffer As [String]() = mctrl.Lines
            ' The upper bound Length-1000-1 gives an array of Length-1000 slots. For example,
            ' 100,001 lines keep 99,001, copied from index 1000 onward, so the oldest 1000 lines
            ' are dropped.
            Dim newBuffer As [String]() = New [String](Buffer.Length - 1000 - 1) {}
            Array.Copy(Buffer, 1000, newBuffer, 0, newBuffer.Length)
            mctrl.Lines = newBuffer
            ' Moving the caret to the end after Lines is reassigned lets the ScrollToCaret below
            ' show the newest line.
            mctrl.SelectionStart = mctrl.TextLength
        End If
        mctrl.ScrollToCaret()
    End Sub
    Private Sub ToolStripButton6_Click(sender As Object, e As EventArgs) Handles ToolStripButton6.Click, ToolStripButton5.Click
        Dim mctrl As ToolStripButton = sender
        ' Tag "1" clears the left pane and "2" clears the right pane; any other tag does nothing.
        Dim c = mctrl.Tag.ToString
        If c = "1" Then
            RichTextBox1.Clear()
        ElseIf c = "2" Then
            RichTextBox2.Clear()
        End If
    End Sub

    Private Sub ToolStripComboBox1_DropDown(sender As Object, e As EventArgs) Handles ToolStripComboBox1.DropDown
        ToolStripComboBox1.Items.Clear()
        ' The list is rebuilt from the system each time it drops down, so ports attached after
        ' startup appear.
        ToolStripComboBox1.Items.AddRange(SerialPort.GetPortNames())
    End Sub

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        ' The caption is the open/closed state. The caption set when opening means the port is
        ' open, so this branch closes it and re-enables port and baud selection.
        If ToolStripButton1.Text = "关闭连接" Then
            ToolStripButton1.Text = "打开连接"
            ToolStripButton1.BackColor = Color.Transparent
            ToolStripComboBox1.Enabled = True
            ToolStripComboBox2.Enabled = True
            SharedFunction.CloseSerial(SerialPort1, isread, isListen)
        Else
            ' The UI is switched to the open state first. Each failure path below calls this
            ' handler again with Nothing, which takes the close branch and restores the controls.
            ToolStripComboBox1.Enabled = False
            ToolStripComboBox2.Enabled = False
            ToolStripButton1.Text = "关闭连接"
            ToolStripButton1.BackColor = Color.OrangeRed
            Dim baudr As Integer = 0
            isread = False
            isListen = False
            If String.IsNullOrEmpty(ToolStripComboBox1.Text) Then
                MsgBox("请选择端口号！")
                ToolStripButton1_Click(Nothing, Nothing)
                Return
            End If
            ' TryParse rejects text that is not a whole number, such as "9600a". The port is then
            ' not opened.
            If String.IsNullOrEmpty(ToolStripComboBox2.Text) OrElse Int32.TryParse(ToolStripComboBox2.Text, baudr) = False Then
                MsgBox("请选择波特率！")
                ToolStripButton1_Click(Nothing, Nothing)
                Return
            End If
            Dim rst = SharedFunction.OpenSerial(SerialPort1, ToolStripComboBox1.Text, baudr)
            If rst Then

            Else
                MsgBox("串口打开失败！")
                ToolStripButton1_Click(Nothing, Nothing)
            End If
        End If
    End Sub

    Private Sub SerialPort1_DataReceived(sender As Object, e As SerialDataReceivedEventArgs) Handles SerialPort1.DataReceived
        ' When isread is set, incoming bytes stay in the port's buffer instead of being consumed.
        If isread Then
            Return
        End If
        isListen = True
        Static BytesToRead As Integer = 0
        Dim sp As SerialPort = sender


        Try
            ' Reads whatever is available, sleeps 5 ms so the rest of a burst can arrive, and
            ' repeats while bytes are still pending. This way a message split across several
            ' events is gathered in one pass.
            Do


                BytesToRead = sp.BytesToRead
                If BytesToRead > 0 Then
                    Dim buf(BytesToRead - 1) As Byte
                    sp.Read(buf, 0, BytesToRead)

                    recvBufferli.AddRange(buf)
                    Threading.Thread.Sleep(5)
                Else
                    Return
                End If
            Loop While sp.BytesToRead > 0
            If recvBufferli.Count > 0 Then
                Dim newc = recvBufferli.ToArray
                recvBufferli.Clear()

                ' Decoded as ASCII, so any byte above 127 turns into '?'.
                Dim restr As String = System.Text.Encoding.ASCII.GetString(newc)
                Dim RuningLognode As RuningLogConfig
                ' Splits on CR only, and the per-piece Trim removes the LF of CRLF endings. For
                ' example, "A\r\nB\r\n" trims to "A\r\nB", splits into "A" and "\nB", and the
                ' second piece trims to "B".
                Dim lines = restr.Trim.Split(ControlChars.Cr)
                For Each Str As String In lines
                    Str = Str.Trim
                    If String.IsNullOrEmpty(Str) Then
                        Continue For
                    End If
                    '发送到显示区域
                    RuningLognode = New RuningLogConfig(String.Format("RX:{0}{1}", Str, vbCrLf), Color.Black)
                    ' Each line is shown in the left pane with an "RX:" prefix and a CRLF, and
                    ' written to the raw-log file if saving is on. The same node is then handed to
                    ' FilterRecvData.
                    RuningLog.OutputLogsToTheControl(RichTextBox1, RuningLognode, 1)
                    If filedic.ContainsKey("1") AndAlso filedic("1").IsWriter Then
                        filedic("1").WriteData(RuningLognode.logstr)
                    End If

                    FilterRecvData(Str, RuningLognode)
                Next
            End If

            isListen = False
        Catch ex As Exception
            isListen = False
            RuningLog.OutputLogsToTheControl(RichTextBox1, New RuningLogConfig(String.Format("串口接收数据失败,原因:{0}", ex.Message), Color.Red), 1)
        End Try
    End Sub
    ''' <summary>
    ''' 过滤数据
    ''' </summary>
    ''' <param name="readstr">接收的字符串</param>
    ''' <param name="RuningLognode">接收数据的颜色对象和原始内容</param>
    Private Sub FilterRecvData(readstr As String, RuningLognode As RuningLogConfig)
        ' A line passes only if it matches each non-empty end. For example, with head "$" and tail
        ' "*", "$A*" passes and "$A" fails.
        If Not String.IsNullOrEmpty(t_Head) AndAlso readstr.StartsWith(t_Head) = False Then
            Return
        End If
        If Not String.IsNullOrEmpty(t_rump) AndAlso readstr.EndsWith(t_rump) = False Then
            Return
        End If
        ' With both ends empty nothing passes, so the right pane stays empty until a filter is
        ' set.
        If String.IsNullOrEmpty(t_rump) AndAlso String.IsNullOrEmpty(t_Head) Then
            Return
        End If
        ' The node already carries the "RX:" prefix and CRLF, so the right pane and filter file
        ' get the same text as the left pane.
        RuningLog.OutputLogsToTheControl(RichTextBox2, RuningLognode, 1)
        If filedic.ContainsKey("2") AndAlso filedic("2").IsWriter Then
            filedic("2").WriteData(RuningLognode.logstr)
        End If
    End Sub

    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        If ToolStripButton3.Text.Equals("设置过滤") Then
            ToolStripButton3.Text = "取消过滤"
            ' The box values are captured only at this press. Later edits take effect only after
            ' filtering is turned off and on again.
            t_Head = txt_Head.Text
            t_rump = txt_rump.Text
        Else
            ToolStripButton3.Text = "设置过滤"
            t_Head = ""
            t_rump = ""
        End If
    End Sub

    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click, ToolStripButton9.Click
        Dim mctrl As ToolStripButton = sender
        Dim c As String = CStr(mctrl.Tag)
        Dim issave As Boolean = False
        If c.Equals("1") Then
            ' The caption flips, and issave follows the new state.
            If mctrl.Text.Equals("保存左边到文件") Then
                mctrl.Text = "取消保存左边到文件"
                issave = True
            Else
                mctrl.Text = "保存左边到文件"
                issave = False
            End If
        ElseIf c.Equals("2") Then
            If mctrl.Text.Equals("保存右边到文件") Then
                mctrl.Text = "取消保存右边到文件"
                issave = True
            Else
                mctrl.Text = "保存右边到文件"
                issave = False
            End If
        Else
            Return
        End If
        SaveTextFileWithTime(c, issave)
    End Sub
    ''' <summary>
    ''' 处理文件写入
    ''' </summary>
    ''' <param name="mtag">控件标识</param>
    ''' <param name="iswriter">是否写入开关</param>
    Private Sub SaveTextFileWithTime(mtag As String, iswriter As Boolean)
        If iswriter Then
            Dim nametemp = "其他"
            If mtag.Equals("1") Then
                nametemp = "原文日志"
            ElseIf mtag.Equals("2") Then
                nametemp = "过滤日志"
            End If

            ' The name is a timestamp to the second. Switching saving off and on starts a new file
            ' rather than reusing the old one.
            Dim fileName As String = System.DateTime.Now.ToString("yyyy-MM-dd_HH-mm-ss") & ".txt"
            ' The path is built with backslash separators as a subfolder of the startup folder,
            ' one subfolder per pane.
            Dim filePath As String = Application.StartupPath & String.Format("\{0}\", nametemp) & fileName
            If Not Directory.Exists(Application.StartupPath & String.Format("\{0}\", nametemp)) Then
                Directory.CreateDirectory(Application.StartupPath & String.Format("\{0}\", nametemp))
            End If

            ' An existing node is pointed at the new path through SwitchFile; otherwise a new node
            ' is created. In both cases its write flag is then set.
            If filedic.ContainsKey(mtag) Then
                filedic(mtag).SwitchFile(filePath)
                filedic(mtag).SetIsWriter(iswriter)
            Else
                filedic.Add(mtag, New StreamWriternode(filePath))
                filedic(mtag).SetIsWriter(iswriter)
            End If
        Else
            ' Turning saving off only clears the flag. The node stays in filedic and is reused the
            ' next time saving is switched on.
            If filedic.ContainsKey(mtag) Then
                filedic(mtag).SetIsWriter(iswriter)
            End If
        End If

    End Sub

    Private Sub Form1_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Values stored here are the ones Form1_Load reads back on the next start.
        My.Settings.thewidth = Me.Width
        My.Settings.theheight = Me.Height
        My.Settings.theHead = txt_Head.Text
        My.Settings.theRump = txt_rump.Text

        My.Settings.SplitterDistance = SplitContainer1.SplitterDistance
        My.Settings.PortName = ToolStripComboBox1.Text
        My.Settings.BaudRate = ToolStripComboBox2.Text
        My.Settings.Save()
        '检查输出文件
        For Each mnode In filedic
            ' Clearing the flag on every node stops any further write from passing the IsWriter
            ' checks in the receive path.
            mnode.Value.SetIsWriter(False)
        Next
    End Sub
End Class
