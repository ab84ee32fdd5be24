Imports System.IO
Imports System.IO.Ports
Imports System.Text.RegularExpressions
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives Form1 through its own controls, against the serial device stand-in that tests/run.sh
''' starts (stubs/serial-device.sh) in the folder named by SERIAL_STANDIN.
''' </summary>
Public Class FormTests
    Implements IDisposable

    ''' <summary>
    ''' Folder path from the SERIAL_STANDIN environment variable. Tests join "port" to it for the
    ''' program's side of the link and "device" for the side that sends data in.
    ''' </summary>
    Private ReadOnly standin As String = Environment.GetEnvironmentVariable("SERIAL_STANDIN")
    ''' <summary>
    ''' Set only by Start. It stays Nothing in tests that never call Start, and Dispose checks for
    ''' that.
    ''' </summary>
    Private form As Form1

    ''' <summary>
    ''' The form is shown and its message queue pumped for 100 ms, so its load handlers have run
    ''' before a test reads any control.
    ''' </summary>
    Private Sub Start()
        form = New Form1()
        form.Show()
        Pump(100)
    End Sub

    ''' <summary>
    ''' xUnit calls this after each test. Clicking the open/close button while the port is open
    ''' closes the port through the form's own handler before the form itself is closed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Tests that never call Start, or that close the form themselves, leave nothing to tear
        ' down.
        If form Is Nothing OrElse form.IsDisposed Then Return
        If form.SerialPort1.IsOpen Then form.ToolStripButton1.PerformClick()
        form.Close()
    End Sub

    ''' <summary>
    ''' Tests run on the UI thread, so serial, timer and control events only run when DoEvents
    ''' drains the queue. The loop does that in roughly 5 ms steps until the given time has passed.
    ''' </summary>
    Friend Shared Sub Pump(ms As Integer)
        Dim clock = Stopwatch.StartNew()
        While clock.ElapsedMilliseconds < ms
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        End While
    End Sub

    ''' <summary>
    ''' These are the same controls a user fills in, so the click handler reads the port name and
    ''' baud rate from the two combo boxes.
    ''' </summary>
    Private Sub OpenPort()
        form.ToolStripComboBox1.Text = Path.Combine(standin, "port")
        form.ToolStripComboBox2.Text = "115200"
        form.ToolStripButton1.PerformClick()
        Assert.True(form.SerialPort1.IsOpen)
    End Sub

    ''' <summary>Writes the text from the device end, then lets the program take it in.</summary>
    Private Sub Send(data As String)
        ' Writing to the device end makes bytes arrive at the port the form has open. The code
        ' page 28591 encoding turns the text into the bytes that are sent.
        Using device As New FileStream(Path.Combine(standin, "device"), FileMode.Open, FileAccess.Write)
            Dim bytes = Text.Encoding.GetEncoding(28591).GetBytes(data)
            device.Write(bytes, 0, bytes.Length)
        End Using
        ' The 400 ms pump gives the receive handler time to read the bytes and append them to the
        ' panes.
        Pump(400)
    End Sub

    ''' <summary>The pane's entries without their time stamps, each checked to carry one.</summary>
    Private Shared Function Entries(pane As RichTextBox) As String()
        ' Blank lines are dropped first. Each remaining line must start with a date, a time and
        ' milliseconds after a third colon, then a space. A line like "2024-01-02 03:04:05:006
        ' RX:A1" yields "RX:A1".
        Return pane.Lines.Where(Function(l) l <> "").Select(
            Function(l)
                Dim m = Regex.Match(l, "^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d:\d{3} (.*)$")
                Assert.True(m.Success, l)
                Return m.Groups(1).Value
            End Function).ToArray()
    End Function

    <Fact>
    Public Sub StartRestoresTitleAndSavedSettings()
        ' Settings are saved before Start, so the form's load is what copies them into its size,
        ' splitter and text boxes.
        With Global.SerialPortLogFilterin.My.MySettings.Default
            .thewidth = 900 : .theheight = 700 : .SplitterDistance = 300
            .PortName = "COM7" : .BaudRate = "115200" : .theHead = "AB" : .theRump = "YZ"
            .Save()
        End With
        Start()
        Assert.Equal(Application.ProductName & " " & Application.ProductVersion, form.Text)
        Assert.Equal({900, 700, 300}, {form.Width, form.Height, form.SplitContainer1.SplitterDistance})
        Assert.Equal({"COM7", "115200", "AB", "YZ"},
                     {form.ToolStripComboBox1.Text, form.ToolStripComboBox2.Text, form.txt_Head.Text, form.txt_rump.Text})
    End Sub

    <Fact>
    Public Sub CloseSavesSettingsAndClosesLogFile()
        ' Clicking ToolStripButton4 once switches saving on, which gives filedic an entry "1". Its
        ' writer is kept so the test can check it after Close.
        Start()
        form.Width = 1000 : form.Height = 800 : form.SplitContainer1.SplitterDistance = 400
        form.ToolStripComboBox1.Text = "COM9" : form.ToolStripComboBox2.Text = "4800"
        form.txt_Head.Text = "H1" : form.txt_rump.Text = "R1"
        form.ToolStripButton4.PerformClick()
        Dim writer = form.filedic("1")
        form.Close()
        ' A StreamWriter's BaseStream becomes Nothing once it is closed, so this shows that
        ' closing the form closed the log file.
        Assert.Null(writer.sw.BaseStream)
        With Global.SerialPortLogFilterin.My.MySettings.Default
            ' Reload reads back what was written to storage rather than the values held in memory.
            .Reload()
            Assert.Equal({1000, 800, 400}, {.thewidth, .theheight, .SplitterDistance})
            Assert.Equal({"COM9", "4800", "H1", "R1"}, {.PortName, .BaudRate, .theHead, .theRump})
        End With
    End Sub

    <Fact>
    Public Sub PortListIsRebuiltOnEveryDropDown()
        Start()
        ' Adding a "stale" entry shows that opening the drop-down replaces the list instead of
        ' adding to it.
        form.ToolStripComboBox1.Items.Add("stale")
        form.ToolStripComboBox1.DroppedDown = True
        Pump(50)
        form.ToolStripComboBox1.DroppedDown = False
        ' Both the contents and the order must equal SerialPort.GetPortNames.
        Assert.Equal(SerialPort.GetPortNames(), form.ToolStripComboBox1.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub OpenButtonOpensLocksAndCloses()
        Start()
        OpenPort()
        Assert.Equal(115200, form.SerialPort1.BaudRate)
        Assert.Equal("关闭连接", form.ToolStripButton1.Text)
        Assert.False(form.ToolStripComboBox1.Enabled OrElse form.ToolStripComboBox2.Enabled)
        form.ToolStripButton1.PerformClick()
        Assert.False(form.SerialPort1.IsOpen)
        Assert.True(form.ToolStripComboBox1.Enabled AndAlso form.ToolStripComboBox2.Enabled)
        ' The item after "512000" in the baud list must be "921600". Reopening the port then shows
        ' the new rate is applied on the next open.
        form.ToolStripComboBox2.SelectedIndex = form.ToolStripComboBox2.Items.IndexOf("512000") + 1
        Assert.Equal("921600", form.ToolStripComboBox2.Text)
        form.ToolStripButton1.PerformClick()
        Assert.Equal(921600, form.SerialPort1.BaudRate)
    End Sub

    <Fact>
    Public Sub ReceivedLinesShowInTheLeftPane()
        Start()
        OpenPort()
        Send("A1" & vbCrLf & "B2" & vbCrLf)
        Assert.Equal({"RX:A1", "RX:B2"}, Entries(form.RichTextBox1))
    End Sub

    <Fact>
    Public Sub ReceiveSplitsOnCrTrimsSkipsEmptyAndStopsWhileClosing()
        Start()
        OpenPort()
        ' The input holds a leading and a trailing space, an empty line, a bare carriage return
        ' and one non-ASCII character.
        Send("  one " & vbCrLf & vbCrLf & " two" & vbCr & "thr" & ChrW(&HE9) & "e" & vbCrLf)
        ' Spaces are trimmed, the empty line is skipped, and the bare CR also ends a line. The
        ' non-ASCII character arrives as "?".
        Assert.Equal({"RX:one", "RX:two", "RX:thr?e"}, Entries(form.RichTextBox1))
        ' Setting isread stops the receive path from reading, so "four" plus CR LF stays queued: 4
        ' + 2 = 6 bytes.
        form.isread = True
        Send("four" & vbCrLf)
        Assert.Equal(3, Entries(form.RichTextBox1).Length)
        Assert.Equal(6, form.SerialPort1.BytesToRead)
    End Sub

    <Fact>
    Public Sub FilterCopiesMatchingLinesUntilCancelled()
        Start()
        OpenPort()
        form.txt_Head.Text = "AB" : form.txt_rump.Text = ""
        form.ToolStripButton3.PerformClick()
        ' With head "AB" and an empty rump, only lines starting with "AB" are copied; "xAB" is
        ' not.
        Send("AB1" & vbCrLf & "xAB" & vbCrLf & "AB2" & vbCrLf)
        Assert.Equal({"RX:AB1", "RX:AB2"}, Entries(form.RichTextBox2))
        ' The rump box's width must stay between 100 and 1000 while filtering is on.
        Assert.InRange(form.txt_rump.Width, 100, 1000)
        form.ToolStripButton3.PerformClick()
        ' A second click cancels filtering and the button shows its original caption again, so
        ' "AB3" is not copied.
        Assert.Equal("设置过滤", form.ToolStripButton3.Text)
        Send("AB3" & vbCrLf)
        Assert.Equal(2, Entries(form.RichTextBox2).Length)
    End Sub

    <Fact>
    Public Sub FilterRulesForRumpBothAndNeither()
        Start()
        OpenPort()
        ' Each case is head, rump and the expected right-pane text. Rump "Z" alone keeps both
        ' lines ending in Z. Head "AB" with rump "Z" keeps only AB1Z. With both empty, nothing is
        ' copied.
        For Each c In {({"", "Z", "RX:AB1Z RX:x3Z"}), ({"AB", "Z", "RX:AB1Z"}), ({"", "", ""})}
            form.RichTextBox2.Clear()
            form.txt_Head.Text = c(0) : form.txt_rump.Text = c(1)
            form.ToolStripButton3.PerformClick()
            Send("AB1Z" & vbCrLf & "AB2" & vbCrLf & "x3Z" & vbCrLf)
            form.ToolStripButton3.PerformClick()
            Assert.Equal(c(2), String.Join(" ", Entries(form.RichTextBox2)))
        Next
    End Sub

    Private Shared Function LogFiles(folder As String) As String()
        Dim dir = Path.Combine(Application.StartupPath, folder)
        ' Names are sorted so the later file comes last. A folder that does not exist yields an
        ' empty array.
        Return If(Directory.Exists(dir), Directory.GetFiles(dir).OrderBy(Function(f) f).ToArray(), {})
    End Function

    <Fact>
    Public Sub SaveWritesEachPaneToANewFileUntilSwitchedOff()
        ' Both log folders are deleted first, so each Single and Length below counts only files
        ' from this test.
        For Each folder In {"原文日志", "过滤日志"}
            If Directory.Exists(Path.Combine(Application.StartupPath, folder)) Then Directory.Delete(Path.Combine(Application.StartupPath, folder), True)
        Next
        Start()
        OpenPort()
        form.txt_Head.Text = "AB" : form.txt_rump.Text = ""
        form.ToolStripButton3.PerformClick()
        ' ToolStripButton4 saves the left pane and ToolStripButton9 saves the right pane. A second
        ' click on each switches saving off.
        form.ToolStripButton4.PerformClick()
        form.ToolStripButton9.PerformClick()
        Send("AB1" & vbCrLf & "xx" & vbCrLf)
        form.ToolStripButton4.PerformClick()
        form.ToolStripButton9.PerformClick()
        Assert.Equal("保存左边到文件", form.ToolStripButton4.Text)
        Send("AB2" & vbCrLf)
        Dim left = LogFiles("原文日志").Single()
        ' The left file holds every received line, while the right file holds only the filtered
        ' AB1.
        Assert.Matches("RX:AB1\s+\S+ \S+ RX:xx\s+$", File.ReadAllText(left))
        Assert.Matches("^\S+ \S+ RX:AB1\s+$", File.ReadAllText(LogFiles("过滤日志").Single()))
        ' The test waits just over a second, so the third click starts saving at a later second
        ' than the first. It then expects a second file, and the old file must not receive AB3.
        Threading.Thread.Sleep(1100)
        form.ToolStripButton4.PerformClick()
        Send("AB3" & vbCrLf)
        Assert.Equal(2, LogFiles("原文日志").Length)
        Assert.DoesNotContain("AB3", File.ReadAllText(left))
        form.Close()
        ' The new file's contents are read only after Close, which closes the writer.
        Assert.Matches("^\S+ \S+ RX:AB3\s+$", File.ReadAllText(LogFiles("原文日志").Last()))
    End Sub

    <Fact>
    Public Sub ClearButtonsEmptyTheirPane()
        Start()
        form.RichTextBox1.Text = "left"
        form.RichTextBox2.Text = "right"
        form.ToolStripButton6.PerformClick()
        Assert.Equal({"", "right"}, {form.RichTextBox1.Text, form.RichTextBox2.Text})
        form.ToolStripButton5.PerformClick()
        Assert.Equal("", form.RichTextBox2.Text)
    End Sub

    <Fact>
    Public Sub PaneOverAHundredThousandLinesDropsTheFirstThousand()
        Start()
        ' Assigning 100001 lines drops the first thousand, leaving 99001 lines that start at
        ' "1001".
        form.RichTextBox1.Lines = Enumerable.Range(1, 100001).Select(Function(i) i.ToString()).ToArray()
        Assert.Equal(99001, form.RichTextBox1.Lines.Length)
        Assert.Equal("1001", form.RichTextBox1.Lines(0))
    End Sub
End Class
