Imports System.ComponentModel
Imports System.IO
Imports System.IO.Ports
Imports Xunit

Public Class HelperTests
    Private ReadOnly standin As String = Environment.GetEnvironmentVariable("SERIAL_STANDIN")

    <Fact>
    Public Sub HexTextAndBytes()
        Dim bytes As Byte() = {&HA, &HFF}
        ' ByteToString puts a space before each byte. ByteArrayToHexString only puts spaces
        ' between bytes, and returns "" for Nothing.
        Assert.Equal(" 0A FF", DataProcessing.ByteToString(bytes))
        Assert.Equal(" 0A FF", DataProcessing.ByteToString2(bytes))
        Assert.Equal(" 0A FF", SharedFunction.ByteToHexString(bytes))
        Assert.Equal("0A FF", DataProcessing.ByteArrayToHexString(bytes))
        Assert.Equal("", DataProcessing.ByteArrayToHexString(Nothing))
        Assert.Equal("0A", DataProcessing.ByteToHex1(&HA))
        ' Parsing ignores case and a leading space. The odd-length "ABC" below throws instead.
        Assert.Equal(bytes, DataProcessing.HexStringToByteArray(" 0a ff"))
        Assert.Equal(bytes, DataProcessing.GetStringToDataByte("0AFF"))
        ' Separators are dropped and a lone last digit is padded: "A-B:C" becomes AB and 0C.
        Assert.Equal(" AB 0C", SharedFunction.StringToHexString("A-B:C"))
        Assert.Equal(New Byte() {&HAB, &HC}, SharedFunction.HexStringToByte("AB,C"))
        ' An empty string gives Nothing, not an empty array.
        Assert.Null(SharedFunction.HexStringToByte(""))
        Assert.Throws(Of ArgumentOutOfRangeException)(Function() DataProcessing.HexStringToByteArray("ABC"))
    End Sub

    <Fact>
    Public Sub NumbersAddressesAndTextToBytes()
        ' 502 = 1 × 256 + 246, so the port number comes back high byte first as 01 F6.
        Assert.Equal(New Byte() {&H1, &HF6}, DataProcessing.GetPortToBytes("502"))
        Assert.Equal(New Byte() {&H12, &H34}, DataProcessing.IntToByteLB(&H1234))
        Assert.Equal(New Byte() {&H12, &H34}, SharedFunction.IntToByteLB(&H1234))
        ' IntToByteLB puts the high byte first, while IntToByteHB puts the low byte first.
        Assert.Equal(New Byte() {&H34, &H12}, DataProcessing.IntToByteHB(&H1234))
        Assert.Equal(New Byte() {&H34, &H12}, SharedFunction.IntToByteHB(&H1234))
        Assert.Equal(New Byte() {1, 2, 3, 4}, DataProcessing.IntToByteLxxB(&H1020304))
        Assert.Equal(New Byte() {4, 3, 2, 1}, DataProcessing.IntToByteHxxB(&H1020304))
        ' Each dotted part becomes one byte, in order.
        Assert.Equal(New Byte() {10, 0, 0, 255}, DataProcessing.GetAddressToBytes("10.0.0.255"))
        Assert.Equal(New Byte() {&H4F, &H4B}, DataProcessing.GetBytesFromStr("OK"))
        Assert.Equal("OK", DataProcessing.GetStrFromBytes({&H4F, &H4B}))
        ' Text that is not a number fails while being converted, not while being parsed as an
        ' address.
        Assert.Throws(Of InvalidCastException)(Function() DataProcessing.GetPortToBytes("port"))
    End Sub

    <Fact>
    Public Sub Checksums()
        ' The CRC-16 of the nine ASCII digits "123456789" is expected to be 4B37.
        Assert.Equal(&H4B37, DataProcessing.GetCRC16(Text.Encoding.ASCII.GetBytes("123456789")))
        Dim packet As Byte() = {&H10, &H20, &HF0}
        ' 0x10 + 0x20 + 0xF0 = 0x120. Its low byte 0x20 is what GetCheckSum returns, and 0xDF is
        ' that byte with every bit flipped.
        Assert.Equal(CByte(&HDF), DataProcessing.SumAndMod(packet))
        Assert.Equal(CByte(&HDF), New SharedFunction().GetSumCheckMod(packet))
        Assert.Equal(CByte(&H20), SharedFunction.GetCheckSum(packet))
        Assert.Equal(CByte(&H20), SharedFunction.GetCheckSumMod2(packet))
        Assert.Equal(CByte(&H30), SharedFunction.GetCheckSumMod(packet))
        ' Block counts round up: 4 bytes in blocks of 2 gives 2, and 5 bytes gives 3.
        Assert.Equal({2, 3}, {DataProcessing.GetBlocks(New Byte(3) {}, 2), DataProcessing.GetBlocks(New Byte(4) {}, 2)})
    End Sub

    <Fact>
    Public Sub Md5OfFilesAndText()
        Dim file = Path.GetTempFileName()
        IO.File.WriteAllText(file, "abc")
        ' A file's hash comes back in lowercase hex and a string's hash in uppercase. The empty
        ' file below shows the empty input is hashed too.
        Assert.Equal("900150983cd24fb0d6963f7d28e17f72", DataProcessing.GetMd5String(file))
        Assert.Equal("900150983CD24FB0D6963F7D28E17F72", DataProcessing.GetStringMd5("abc"))
        ' Each hash lets go of the file, so it can be written again.
        IO.File.WriteAllText(file, "abc")
        Assert.Equal("90-01-50-98-3C-D2-4F-B0-D6-96-3F-7D-28-E1-7F-72", BitConverter.ToString(DataProcessing.GetMd5(file)))
        IO.File.WriteAllText(file, "")
        Assert.Equal("d41d8cd98f00b204e9800998ecf8427e", DataProcessing.GetMd5String(file))
    End Sub

    ''' <summary>
    ''' None carries a Description attribute and Odd does not, so Odd tests the fallback to the
    ''' member's name.
    ''' </summary>
    Private Enum Parity
        <Description("无校验")> None
        Odd
    End Enum

    <Fact>
    Public Sub TimeAndMachineFacts()
        Assert.Matches("^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d:\d{3} x$", RuningLog.AddTimeStamps("x"))
        ' 3600 seconds is one hour after the epoch. An offset of 8 hours gives 09:00.
        Assert.Equal(New Date(1970, 1, 1, 9, 0, 0), DataProcessing.FromUnixTime(3600, 8))
        Assert.All(DataProcessing.GetLocalIp(), Sub(ip) Assert.Equal(Net.Sockets.AddressFamily.InterNetwork, ip.AddressFamily))
        Assert.Equal({"无校验", "Odd"}, {DataProcessing.GetEnumDescription(Parity.None), DataProcessing.GetEnumDescription(Parity.Odd)})
    End Sub

    <Fact>
    Public Sub WaitsKeepTheUiRunning()
        ' Each wait must last at least 100 ms and must let the 10 ms timer tick during it. That
        ' shows the message loop kept running.
        For Each wait As Action In {Sub() DataProcessing.WaitReply(False, 100), Sub() DataProcessing.PauseWait(100), Sub() DataProcessing.Delay(100)}
            Dim ticks = 0
            Using timer As New Timer With {.Interval = 10}
                AddHandler timer.Tick, Sub() ticks += 1
                timer.Start()
                Dim clock = Stopwatch.StartNew()
                wait()
                Assert.InRange(clock.ElapsedMilliseconds, 100, 1000)
            End Using
            Assert.NotEqual(0, ticks)
        Next
    End Sub

    <Fact>
    Public Sub SerialPortCalls()
        Using port As New SerialPort()
            ' Setting the rate fails while the port is closed, and opening a path that does not
            ' exist fails.
            Assert.False(SharedFunction.SetSerialBaudRate(port, 4800))
            Assert.False(SharedFunction.OpenSerial(port, Path.Combine(standin, "missing"), 9600))
            Assert.True(SharedFunction.OpenSerial(port, Path.Combine(standin, "port"), 9600))
            ' A second open on a port that is already open returns False and leaves it open on the
            ' first path.
            Assert.False(SharedFunction.OpenSerial(port, "other", 1200))
            Assert.True(SharedFunction.SetSerialBaudRate(port, 4800))
            Assert.Equal(4800, port.BaudRate)
            SharedFunction.CloseSerial(port, False, False)
            Assert.False(port.IsOpen)
        End Using
    End Sub

    <Fact>
    Public Sub WritesToControlsFromAnyThread()
        Using host As New Form()
            Dim box As New RichTextBox()
            Dim label As New Label()
            host.Controls.AddRange({box, label})
            host.Show()
            Dim font As New Font(FontFamily.GenericSansSerif, 10)
            ' The calls run on a pool thread, so each one has to reach the controls through the UI
            ' thread.
            Dim work = Threading.Tasks.Task.Run(
                Sub()
                    RuningLog.OutputLogsToTheControl(box, New RuningLogConfig("hex", Color.Red, font, New Byte() {&HA, &HFF}), 1)
                    ' The entry at level 0 must not appear; the pattern below allows only the hex
                    ' and text lines.
                    RuningLog.OutputLogsToTheControl(box, New RuningLogConfig("hidden"), 0)
                    RuningLog.OutputLogsToTheControl2(box, New RuningLogConfig("text", Color.Blue, font, New Byte() {&H4F, &H4B}), 1)
                    SharedFunction.SetFromUI(label, "done", Color.Red, Color.Yellow)
                End Sub)
            ' This loop drains the queue so the calls sent to the UI thread can run. Without it
            ' the task would wait on them and never finish.
            While Not work.IsCompleted
                Application.DoEvents()
            End While
            ' OutputLogsToTheControl writes the bytes as hex, while OutputLogsToTheControl2 writes
            ' them as text, so 4F 4B shows as "OK".
            Assert.Matches("^\S+ \S+ hex 0A FF\r?\n\S+ \S+ textOK\r?\n$", box.Text)
            box.Select(box.Text.IndexOf("text"), 1)
            Assert.Equal(Color.Blue.ToArgb(), box.SelectionColor.ToArgb())
            Assert.Equal({"done", Color.Red.Name, Color.Yellow.Name}, {label.Text, label.ForeColor.Name, label.BackColor.Name})
        End Using
    End Sub

    <Fact>
    Public Sub LogFileWriterWritesOnlyWhileSwitchedOn()
        Dim first = Path.GetTempFileName(), second = Path.GetTempFileName()
        ' Writes only land while the writer is switched on, so "before" is dropped. SwitchFile
        ' sends later writes to the second file.
        Dim node As New StreamWriternode(first)
        node.WriteData("before")
        node.SetIsWriter(True)
        node.WriteData("during")
        node.SetIsWriter(False)
        node.SwitchFile(second)
        node.SetIsWriter(True)
        node.WriteData("after")
        node.SetIsWriter(False)
        Assert.Equal({"during", "after"}, {File.ReadAllText(first).Trim(), File.ReadAllText(second).Trim()})
    End Sub
End Class
