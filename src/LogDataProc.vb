' Provides logging, byte and text conversion, checksum, hashing, timing and serial-port helpers
' for a WinForms program. A log line starts as a RuningLogConfig that timestamps the text and
' carries its color, font and optional raw bytes. OutputLogsToTheControl then moves to the
' control's UI thread, drops lines below the shared RuningLog.level, appends the bytes as hex and
' colors only the new text. StreamWriternode writes to a file only after SetIsWriter(True);
' SetIsWriter(False) closes the writer and SwitchFile opens a new one. The wait helpers pump
' messages with DoEvents, so they are meant to run on the UI thread.
Imports System.Drawing
Imports System.Runtime.CompilerServices

''' <summary>
''' Appends lines to a UTF-8 file. The file is opened at construction, but IsWriter starts False, so
''' nothing is written until SetIsWriter(True) is called.
''' </summary>
Public Class StreamWriternode
    Public IsWriter As Boolean
    Public sw As IO.StreamWriter

    Public Sub New(ByVal filepath As String)
        ' Append mode True keeps the existing content and creates the file if it is missing.
        sw = New IO.StreamWriter(filepath, True, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Passing False also closes the writer, so SwitchFile is what opens a file again.
    ''' </summary>
    Public Sub SetIsWriter(ByVal value As Boolean)
        IsWriter = value
        If IsWriter = False Then
            If sw IsNot Nothing Then
                sw.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Each line is flushed at once, so it reaches the file even if the program stops, at the cost
    ''' of one disk write per call.
    ''' </summary>
    Public Sub WriteData(ByVal data As String)
        If IsWriter Then
            sw.WriteLine(data)
            sw.Flush()
        End If
    End Sub


    ''' <summary>
    ''' The old writer is closed before the new path is opened in append mode. IsWriter is left as
    ''' it was, so writing on or off carries over to the new file.
    ''' </summary>
    Public Sub SwitchFile(ByVal filepath As String)
        If sw IsNot Nothing Then
            sw.Close()
        End If
        sw = New IO.StreamWriter(filepath, True, System.Text.Encoding.UTF8)
    End Sub

End Class

Public Class RuningLog
    ''' <summary>
    ''' Shared threshold for every caller. A line whose Controltype is below it is dropped, so level
    ''' 1 drops type 0 and shows types 1 and up.
    ''' </summary>
    Public Shared level As Integer = 1

    '将日志输出到控件里
    Public Shared Function OutputLogsToTheControl(ByVal c As Control, ByVal config As RuningLogConfig, ByVal Controltype As Integer) As Boolean
        ' Off the UI thread, the method calls itself again through Invoke on the control's thread
        ' and blocks until it finishes. Any exception, such as a failed cast when the control is
        ' not a RichTextBox, is swallowed.
        Try
            '日志显示控件
            If c.InvokeRequired Then
                Dim d As New Deleg_OutputLogsToTheControl(AddressOf OutputLogsToTheControl)
                c.Invoke(d, New Object() {c, config, Controltype})
            Else
                If Controltype < level Then Exit Function
                Dim runstate As RichTextBox = CType(c, RichTextBox)
                ' The current length marks where the new line starts, so the color and font apply
                ' only to the appended text.
                Dim txt = runstate.TextLength
                '将数据添加到日志内容里
                If Not IsNothing(config.strdata) AndAlso config.strdata.Length > 0 Then
                    ' Bytes are added as space-separated hex, so {&H01, &HAB} adds " 01 AB".
                    ' logstr itself is changed, so passing the same config again repeats the
                    ' bytes.
                    config.logstr &= DataProcessing.ByteToString2(config.strdata)
                End If
                Dim str = config.logstr + vbCrLf
                runstate.SelectionStart = txt
                runstate.AppendText(str)
                ' The selection covers the new text including its CRLF. DeselectAll then clears
                ' the highlight but keeps the formatting.
                runstate.Select(txt, str.Length)
                runstate.SelectionColor = config.logstrColor
                runstate.SelectionFont = config.logstrFont
                runstate.DeselectAll()
            End If
        Catch ex As Exception

        End Try

    End Function

    '将日志输出到控件里
    Public Shared Function OutputLogsToTheControl2(ByVal c As Control, ByVal config As RuningLogConfig, ByVal Controltype As Integer) As Boolean
        ' Works the same as OutputLogsToTheControl, except that the raw bytes are added as ASCII
        ' text instead of hex.
        Try
            '日志显示控件
            If c.InvokeRequired Then
                Dim d As New Deleg_OutputLogsToTheControl(AddressOf OutputLogsToTheControl2)
                c.Invoke(d, New Object() {c, config, Controltype})
            Else
                If Controltype < level Then Exit Function
                Dim runstate As RichTextBox = CType(c, RichTextBox)
                Dim txt = runstate.TextLength
                '将数据添加到日志内容里
                If Not IsNothing(config.strdata) AndAlso config.strdata.Length > 0 Then
                    ' ASCII decoding turns each byte above 127 into "?".
                    config.logstr += System.Text.Encoding.ASCII.GetString(config.strdata)
                End If
                Dim str = config.logstr + vbCrLf
                runstate.SelectionStart = txt
                runstate.AppendText(str)
                runstate.Select(txt, str.Length)
                runstate.SelectionColor = config.logstrColor
                runstate.SelectionFont = config.logstrFont
                runstate.DeselectAll()
            End If
        Catch ex As Exception

        End Try


    End Function


    '=====================时间戳
    Public Delegate Function Deleg_OutputLogsToTheControl(ByVal c As Control, ByVal config As RuningLogConfig, ByVal Controltype As Integer) As Boolean

    ''' <summary>
    ''' Uses local time, with the milliseconds set off by a colon rather than a dot.
    ''' </summary>
    Public Shared Function AddTimeStamps(ByVal str As String) As String
        Return Now.ToString("yyyy-MM-dd HH:mm:ss:fff") + " " + str
    End Function
End Class


Public Class RuningLogConfig
    Public logstr As String
    Public logstrColor As Drawing.Color
    Public logstrFont As Drawing.Font
    Public logstrFontBackColor As Drawing.Color
    Public strdata As Byte()

    ''' <summary>
    ''' Arguments are positional: 0 text, 1 Color, 2 Font, 3 byte array. With one argument the color
    ''' stays Color.Empty and the font stays Nothing. With two, a 12-point default font is used.
    ''' With none, fixed placeholder text is used and no timestamp is added. Each argument is cast
    ''' from Object at run time, so a wrong type throws here.
    ''' </summary>
    Public Sub New(ByVal ParamArray args() As Object)
        If args.Length > 0 Then
            logstr = RuningLog.AddTimeStamps(args(0).ToString)  '时间戳
            If args.Length > 1 Then
                logstrColor = args(1)
                If args.Length > 2 Then
                    logstrFont = args(2)
                Else
                    logstrFont = New Font("宋体", 12)
                End If
                If args.Length > 3 Then
                    strdata = args(3)
                Else
                    strdata = Nothing
                End If
            Else
                logstrColor = Color.Black
            End If
        Else
            logstr = "输空文本"
            logstrColor = Color.Black
            logstrFont = New Font("宋体", 12)
        End If
    End Sub
End Class

Public Class DataProcessing
    ''' <summary>
    ''' The port number goes out as two bytes, high byte first, so "502" becomes {&amp;H01,
    ''' &amp;HF6}. CInt throws if the text is not a number.
    ''' </summary>
    Public Shared Function GetPortToBytes(ByVal port As String)
        Dim num As Integer = CInt(port)
        Return IntToByteLB(num)
    End Function

    Public Shared Function GetBytesFromStr(ByVal str As String) As Byte()
        Return System.Text.Encoding.ASCII.GetBytes(str)
    End Function

    Public Shared Function GetStrFromBytes(ByVal bytes As Byte()) As String
        Return System.Text.Encoding.ASCII.GetString(bytes)
    End Function


    ''' <summary>
    ''' Reflected CRC-16 with polynomial &amp;HA001 and start value &amp;HFFFF, the Modbus CRC. No
    ''' final XOR is applied, and an empty array returns &amp;HFFFF. The caller decides the byte
    ''' order when sending the 16-bit result.
    ''' </summary>
    Public Shared Function GetCRC16(ByVal data As Byte()) As Integer
        Dim Accumula = &HFFFFI
        Dim CNT As Integer
        Dim Tmp As Integer
        For CNT = 0 To data.Length - 1
            Accumula = Accumula Xor data(CNT)
            For Tmp = 0 To 7
                If Accumula And &H1 Then
                    Accumula = (Accumula >> 1) Xor &HA001
                Else
                    Accumula = Accumula >> 1
                End If
            Next
        Next
        Return Accumula
    End Function

    '将一个uint16数转换为byte形式
    Public Shared Function IntToByteLB(ByVal i As Int32) As Byte()
        Dim rByte(1) As Byte, tByte() As Byte
        tByte = BitConverter.GetBytes(i)
        rByte(0) = tByte(1)
        rByte(1) = tByte(0)
        Return rByte
    End Function

    '将一个int32数转换为byte形式
    Public Shared Function IntToByteLxxB(ByVal i As Integer) As Byte()
        Dim rByte(3) As Byte, tByte() As Byte
        tByte = BitConverter.GetBytes(i)
        rByte(0) = tByte(3)
        rByte(1) = tByte(2)
        rByte(2) = tByte(1)
        rByte(3) = tByte(0)
        Return rByte
    End Function
    '将一个int32数转换为byte形式
    Public Shared Function IntToByteHxxB(ByVal i As Integer) As Byte()
        Dim rByte(3) As Byte, tByte() As Byte
        tByte = BitConverter.GetBytes(i)
        rByte(0) = tByte(0)
        rByte(1) = tByte(1)
        rByte(2) = tByte(2)
        rByte(3) = tByte(3)
        Return rByte
    End Function

    '将一个uint16数转换为byte形式
    Public Shared Function IntToByteHB(ByVal i As Integer) As Byte()
        Dim rByte(1) As Byte, tByte() As Byte
        tByte = BitConverter.GetBytes(i)
        rByte(0) = tByte(0)
        rByte(1) = tByte(1)
        Return rByte
    End Function

    ''' <summary>
    ''' The whole file is read into memory before hashing, so memory use grows with file size. The
    ''' result is the 16-byte MD5 digest.
    ''' </summary>
    Public Shared Function GetMd5(ByVal filepath As String) As Byte()
        Dim fs As IO.FileStream
        fs = New IO.FileStream(filepath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
        Dim databuff(fs.Length - 1) As Byte
        fs.Read(databuff, 0, databuff.Length)
        fs.Close()
        Return System.Security.Cryptography.MD5.Create.ComputeHash(databuff)
    End Function


    '获取文件的md5码
    Public Shared Function GetMd5String(ByVal filepath As String) As String
        Dim fs As IO.FileStream
        fs = New IO.FileStream(filepath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
        Dim databuff(fs.Length - 1) As Byte
        fs.Read(databuff, 0, databuff.Length)
        fs.Close()
        Dim md5buff() As Byte = System.Security.Cryptography.MD5.Create.ComputeHash(databuff)
        Dim sb As New System.Text.StringBuilder
        '将获取到的MD5码转换成十六进制的数值，该格式一般用来存储于数据库中
        For I As Integer = 0 To md5buff.Length - 1
            sb.Append(md5buff(I).ToString("x2"))
        Next
        Console.WriteLine(String.Format("MD5:{0}", sb))
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Keeps only the IPv4 entries from the DNS lookup of the local host name, so the list can be
    ''' empty.
    ''' </summary>
    Public Shared Function GetLocalIp() As List(Of System.Net.IPAddress)
        Dim localiplist As New List(Of System.Net.IPAddress)
        Dim ips = Net.Dns.GetHostEntry(Net.Dns.GetHostName).AddressList
        For Each ip As Net.IPAddress In ips
            If ip.AddressFamily = Net.Sockets.AddressFamily.InterNetwork Then
                localiplist.Add(ip)
            End If
        Next
        Return localiplist
    End Function

    ''' <summary>
    ''' Each byte gets a leading space and two uppercase hex digits, so {10, 255} gives " 0A FF".
    ''' </summary>
    Public Shared Function ByteToString(ByVal databuff As Byte())
        Dim ss = String.Empty
        For e As Integer = 0 To databuff.Length - 1
            ss += String.Format(" {0}", Conversion.Hex(databuff(e)).PadLeft(2, "0"))
        Next

        Return ss
    End Function
    ''' <summary>
    ''' Gives the same output as ByteToString. X2 already yields two digits, so PadLeft changes
    ''' nothing.
    ''' </summary>
    Public Shared Function ByteToString2(ByVal databuff As Byte())
        Dim ss = String.Empty
        For e As Integer = 0 To databuff.Length - 1
            ss += String.Format(" {0}", ByteToHex1(databuff(e)).PadLeft(2, "0"))
        Next

        Return ss
    End Function

    '数组的大小一定要2的倍数
    Shared Function HexStringToByteArray(ByVal hex As String) As Byte()
        Dim resultBytes As New List(Of Byte)()
        ' 去除空格（防止带有空格输入）
        hex = hex.Replace(" ", "").Trim().ToUpper()

        For I As Integer = 0 To hex.Length - 1 Step 2
            Dim hexSubString As String = hex.Substring(I, 2)
            resultBytes.Add(Convert.ToByte(hexSubString, 16))
        Next

        Return resultBytes.ToArray()
    End Function

    ''' <summary>
    ''' Returns "" for Nothing or an empty array. Otherwise it gives uppercase pairs with single
    ''' spaces and no trailing space: {1, 171} gives "01 AB".
    ''' </summary>
    Shared Function ByteArrayToHexString(ByVal bytes As Byte()) As String
        If bytes Is Nothing OrElse bytes.Length = 0 Then Return ""

        Dim result As String = ""
        For Each b As Byte In bytes
            result &= b.ToString("X2") & " "
        Next
        Return result.Trim()
    End Function

    Public Shared Function ByteToHex1(ByVal b As Byte) As String
        Return b.ToString("X2")
    End Function

    ''' <summary>
    ''' Clears isReply, then pumps messages every 3 ms until a handler sets it True or more than
    ''' TimeOut milliseconds have elapsed.
    ''' </summary>
    Public Shared Sub WaitReply(ByRef isReply As Boolean, ByVal TimeOut As Integer)
        ' WasTime starts at 0, so the loop runs at least once. DoEvents lets handlers on this
        ' thread run; to end the wait early, one of them must set the variable passed ByRef.
        Dim StartTime = My.Computer.Clock.TickCount, WasTime As Integer
        isReply = False
        While isReply = False AndAlso WasTime <= TimeOut
            System.Threading.Thread.Sleep(3)
            WasTime = My.Computer.Clock.TickCount - StartTime
            Application.DoEvents()
        End While
    End Sub

    ''' <summary>
    ''' Busy loop with no sleep. It keeps pumping messages until more than HowLong milliseconds have
    ''' passed, and keeps a CPU core busy meanwhile.
    ''' </summary>
    Public Shared Sub PauseWait(ByVal HowLong As Long)
        Dim Before As Long = My.Computer.Clock.TickCount
        Do
            My.Application.DoEvents()
        Loop Until Before + HowLong < My.Computer.Clock.TickCount
    End Sub

    Public Shared Function GetAddressToBytes(ByVal addr As String)
        Dim IP As String() = addr.Split(New Char() {"."c}, StringSplitOptions.RemoveEmptyEntries)
        Dim buff(3) As Byte
        buff(0) = CByte(IP(0))
        buff(1) = CByte(IP(1))
        buff(2) = CByte(IP(2))
        buff(3) = CByte(IP(3))
        Return buff
    End Function

    ''' <summary>
    ''' Hashes the UTF-8 bytes and returns uppercase hex, unlike the lowercase output of
    ''' GetMd5String.
    ''' </summary>
    Public Shared Function GetStringMd5(ByVal str As String) As String
        Dim md5s As New System.Security.Cryptography.MD5CryptoServiceProvider()
        Dim md5b() As Byte = md5s.ComputeHash(System.Text.Encoding.UTF8.GetBytes(str))
        Dim sb As New System.Text.StringBuilder
        For I As Integer = 0 To md5b.Length - 1
            sb.Append(md5b(I).ToString("X2"))
        Next
        Return sb.ToString
    End Function
    '获取数据包的个数
    Public Shared Function GetBlocks(ByVal databuff As Byte(), ByVal size As Integer) As Integer
        Dim pacage As Integer = databuff.Length \ size
        If databuff.Length Mod size > 0 Then
            pacage += 1
        End If
        Return pacage
    End Function
    ''' <summary>
    ''' Does no cleanup, so the input must be plain hex pairs: "1A2B" gives {&amp;H1A, &amp;H2B}.
    ''' Each pair is converted through VB's &amp;H literal form.
    ''' </summary>
    Public Shared Function GetStringToDataByte(ByVal str As String) As Byte()
        Dim bytelist As New List(Of Byte)
        For I As Integer = 0 To str.Length - 1 Step 2
            Dim s = String.Format("&H{0}", str.Substring(I, 2))
            bytelist.Add(CByte(s))
        Next
        Return bytelist.ToArray
    End Function

    ''' <summary>
    ''' timeZone is an hour offset added to the epoch-based result, so intTime 3600 with timeZone 8
    ''' gives 09:00 on the epoch day. The returned Date has Kind Unspecified.
    ''' </summary>
    Public Shared Function FromUnixTime(ByVal intTime As Long, ByVal timeZone As Long) As Date
        ' Seconds are added first, then the hour offset. A negative intTime gives a time before
        ' 1970.
        Dim uTime As Date = Date.Parse("1970-1-1 0:0:0")
        uTime = uTime.AddSeconds(intTime)
        uTime = uTime.AddHours(timeZone)
        Return uTime
    End Function

    ''' <summary>
    ''' The sum is kept to 8 bits at each step, and the result is &amp;HFF minus that sum. {01, 02}
    ''' sums to 3 and returns &amp;HFC, so sum plus check equals &amp;HFF.
    ''' </summary>
    Public Shared Function SumAndMod(ByVal dataPacket As Byte()) As Byte
        Dim sum As Integer
        For i As Integer = 0 To dataPacket.Length - 1
            sum += dataPacket(i)
            sum = sum And &HFF
        Next
        Dim rByte As Byte = &HFF - sum
        Return rByte
    End Function

    '延时一定时间
    Public Shared Sub Delay(ByVal time As Integer)
        ' The end tick is fixed up front, and the loop pumps messages until the clock passes it.
        Dim startTick As Integer = My.Computer.Clock.TickCount + time
        Do
            System.Windows.Forms.Application.DoEvents()
        Loop Until My.Computer.Clock.TickCount > startTick
    End Sub

    ''' <summary>
    ''' Returns the enum field's Description attribute when there is one, and the member name
    ''' otherwise.
    ''' </summary>
    Public Shared Function GetEnumDescription(ByVal enumValue As [Enum]) As String
        Dim fi = enumValue.GetType().GetField(enumValue.ToString())
        Dim attributes = CType(fi.GetCustomAttributes(GetType(System.ComponentModel.DescriptionAttribute), False), System.ComponentModel.DescriptionAttribute())
        If attributes.Length > 0 Then
            Return attributes(0).Description
        Else
            Return enumValue.ToString()
        End If
    End Function
End Class

Public Class SharedFunction

    ''' <summary>
    ''' An already open port returns False with its settings unchanged. Open failures, such as a
    ''' busy or missing port, also return False.
    ''' </summary>
    Public Shared Function OpenSerial(ByVal m_Serial As IO.Ports.SerialPort, ByVal portName As String, ByVal baudRate As Integer) As Boolean
        ' Returns False for a null port, without throwing.
        If IsNothing(m_Serial) Then Return False
        If m_Serial.IsOpen Then
            Return False
        End If
        m_Serial.PortName = portName
        m_Serial.BaudRate = baudRate
        Try
            m_Serial.Open()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Changes the speed only on an open port. A closed port is left alone and returns False.
    ''' </summary>
    Public Shared Function SetSerialBaudRate(ByVal m_Serial As IO.Ports.SerialPort, ByVal baudRate As Integer) As Boolean
        If IsNothing(m_Serial) Then Return False
        If m_Serial.IsOpen = False Then
            Return False
        End If
        m_Serial.BaudRate = baudRate
        Return True
    End Function

    ''' <summary>
    ''' isread is set to True as a stop signal, then the method waits until isListen becomes False.
    ''' Both are ByRef, so the caller must pass the same flags its reading loop checks. DoEvents
    ''' lets that loop finish if it runs on this thread, and a last 10 ms pause comes before Close.
    ''' </summary>
    Public Shared Sub CloseSerial(ByVal m_Serial As IO.Ports.SerialPort, ByRef isread As Boolean, ByRef isListen As Boolean)
        If IsNothing(m_Serial) OrElse m_Serial.IsOpen = False Then
            Exit Sub
        End If
        isread = True
        While isListen
            Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        Threading.Thread.Sleep(10)
        m_Serial.Close()
    End Sub
    ''' <summary>
    ''' Gives the same output as DataProcessing.ByteToString, but typed as String.
    ''' </summary>
    Public Shared Function ByteToHexString(ByVal databuff As Byte()) As String
        Dim ss = String.Empty
        For e As Integer = 0 To databuff.Length - 1
            ss += String.Format(" {0}", Conversion.Hex(databuff(e)).PadLeft(2, "0"))
        Next

        Return ss
    End Function

    '将一个字符串转换为十六进制形式
    Public Shared Function StringToHexString(ByVal hexstr As String) As String
        If String.IsNullOrEmpty(hexstr) Then
            Return Nothing
        End If
        '1.先去除字符串所有空格
        hexstr = hexstr.Trim().Replace(" ", "").Replace("-", "").Replace(",", "").Replace(":", "").Replace(";", "").Replace(".", "")

        '2.判断字符数，如果为奇数，尾补0
        If hexstr.Length Mod 2 <> 0 Then
            hexstr = hexstr.Insert(hexstr.Length - 1, "0")
        End If
        '3.每两个字符转换转换为一个byte数据类型
        Dim temp As Byte() = Enumerable.Range(0, hexstr.Length).Where(Function(x) x Mod 2 = 0).[Select](Function(x) Convert.ToByte(hexstr.Substring(x, 2), 16)).ToArray()
        '4.填充空格，再返回字符串
        Return ByteToHexString(temp)
    End Function

    '将一个字符串转换为十六进制形式
    Public Shared Function HexStringToByte(ByVal hexstr As String) As Byte()
        If String.IsNullOrEmpty(hexstr) Then
            Return Nothing
        End If
        '1.先去除字符串所有空格
        hexstr = hexstr.Trim().Replace(" ", "").Replace("-", "").Replace(",", "").Replace(":", "").Replace(";", "").Replace(".", "")
        '2.判断字符数，如果为奇数，尾补0
        If hexstr.Length Mod 2 <> 0 Then
            hexstr = hexstr.Insert(hexstr.Length - 1, "0")
        End If
        '3.每两个字符转换转换为一个byte数据类型
        Return Enumerable.Range(0, hexstr.Length).Where(Function(x) x Mod 2 = 0).[Select](Function(x) Convert.ToByte(hexstr.Substring(x, 2), 16)).ToArray()
    End Function

    '将一个uint16数转换为byte形式
    Public Shared Function IntToByteHB(ByVal i As Integer) As Byte()
        Dim rByte(1) As Byte, tByte() As Byte
        tByte = BitConverter.GetBytes(i)
        rByte(0) = tByte(0)
        rByte(1) = tByte(1)
        Return rByte
    End Function

    '将一个uint16数转换为byte形式(高字节在前)
    Public Shared Function IntToByteLB(ByVal i As Integer) As Byte()
        Dim rByte(1) As Byte, tByte() As Byte
        tByte = BitConverter.GetBytes(i)
        rByte(0) = tByte(1)
        rByte(1) = tByte(0)
        Return rByte
    End Function

    '获取校验和
    '相加求和 （标准modbus协议）
    Public Shared Function GetCheckSum(ByVal data As Byte()) As Byte
        Dim rc As Integer = 0
        Dim index As Integer
        For index = 0 To data.Length - 1
            rc += data(index)
        Next
        Return rc And &HFF
    End Function

    '校验方式，单字节相加累加，累加和前部分
    Public Shared Function GetCheckSumMod(ByVal data As Byte()) As Byte
        Dim rc, index As Integer
        For index = 0 To data.Length - 2
            rc += data(index)
        Next

        rc = rc And &HFF
        Return rc
    End Function


    '校验方式，单字节相加累加，累加和前部分
    Public Shared Function GetCheckSumMod2(ByVal data As Byte()) As Byte
        Dim rc, index As Integer
        For index = 0 To data.Length - 1
            rc += data(index)
        Next

        rc = rc And &HFF
        Return rc
    End Function

    '校验方式，单字节相加累加，累加
    Public Function GetSumCheckMod(ByVal dataPacket As Byte()) As Byte
        Dim sum As Integer
        For i As Integer = 0 To dataPacket.Length - 1
            sum += dataPacket(i)
            sum = sum And &HFF
        Next
        Dim rByte As Byte = &HFF - sum
        Return rByte
    End Function


    ''' <summary>
    ''' Has the same signature as SetFromUI so it can call itself again through Control.Invoke.
    ''' </summary>
    Public Delegate Sub delSetFromUI(ByVal control As Control, ByVal mText As String, ByVal textcolor As Color, ByVal backcolor As Color)
    ''' <summary>
    ''' 将数据更新到UI
    ''' </summary>
    ''' <param name="mText">文本数据</param>
    ''' <param name="textcolor">文本颜色</param>
    ''' <param name="backcolor">背景颜色</param>
    Public Shared Sub SetFromUI(ByVal control As Control, ByVal mText As String, ByVal textcolor As Color, ByVal backcolor As Color)
        If IsNothing(control) Then Return
        If control.InvokeRequired Then
            Dim d As New delSetFromUI(AddressOf SetFromUI)
            control.Invoke(d, New Object() {control, mText, textcolor, backcolor})
        Else
            control.Text = mText
            control.ForeColor = textcolor
            control.BackColor = backcolor
        End If
    End Sub

End Class
