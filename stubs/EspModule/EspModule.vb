''' <summary>
''' Stand-in for an ESP8266 module's ROM loader, on the other end of a serial line (a pty pair).
''' Usage: EspModule.exe PORT FLASHFILE. It unframes requests (C0 ends a frame; DB DC and DB DD
''' stand for C0 and DB), checks and answers them as the loader does: 1, command, length, a 4-byte
''' value, status and error bytes (0 0 for success), framed and escaped. Flash writes land in
''' FLASHFILE. Bytes outside frames are text lines ending in CR: each is logged and its bytes echoed
''' back with CR LF.
''' One line is printed for each request handled.
''' </summary>
Module EspModule
    Private Port As IO.Ports.SerialPort
    Private FlashFile As String
    Private Registers As New Dictionary(Of UInteger, UInteger)
    Private Ram() As Byte
    ' Where the blocks of the current FLASH_BEGIN or MEM_BEGIN go, and the sequence number expected next.
    Private FlashOffset, FlashBlock, RamBlock As UInteger
    Private FlashSeq, RamSeq As Integer

    Sub Main(ByVal args() As String)
        FlashFile = args(1)
        Port = New IO.Ports.SerialPort(args(0), 115200)
        Port.Open()
        Console.WriteLine("module on " & args(0) & ", flash in " & FlashFile)
        Dim buf(4095) As Byte, frame As New List(Of Byte), line As New List(Of Byte)
        Dim inFrame, escape As Boolean
        Do
            Dim n As Integer = Port.BaseStream.Read(buf, 0, buf.Length)
            For i As Integer = 0 To n - 1
                Dim b As Byte = buf(i)
                If Not inFrame Then
                    If b = &HC0 Then
                        inFrame = True : frame.Clear() : line.Clear()
                    ElseIf b = 13 Then
                        Console.WriteLine("text line: " & Text.Encoding.ASCII.GetString(line.ToArray()))
                        line.AddRange({13, 10})
                        Port.Write(line.ToArray(), 0, line.Count)
                        line.Clear()
                    ElseIf b <> 10 Then
                        line.Add(b)
                    End If
                ElseIf b = &HC0 Then
                    ' C0 C0: the end of one frame and the start of the next are taken as an opening.
                    If frame.Count > 0 Then Handle(frame.ToArray()) : inFrame = False
                    escape = False
                ElseIf escape Then
                    escape = False
                    If b = &HDC Then frame.Add(&HC0) Else If b = &HDD Then frame.Add(&HDB)
                ElseIf b = &HDB Then
                    escape = True
                Else
                    frame.Add(b)
                End If
            Next
        Loop
    End Sub

    Private Function Word(ByVal d() As Byte, ByVal i As Integer) As UInteger
        Return BitConverter.ToUInt32(d, i)
    End Function

    ''' <summary>Checks one request and answers it; Nothing from a command's check means success.</summary>
    Private Sub Handle(ByVal f() As Byte)
        If f.Length < 8 OrElse f(0) <> 0 Then Console.WriteLine("not a request: " & f.Length & " bytes") : Return
        Dim cmd As Byte = f(1)
        Dim d(f.Length - 9) As Byte
        Array.Copy(f, 8, d, 0, d.Length)
        Dim value As UInteger = 0, fault As String = Nothing, what As String
        If f(2) + 256 * f(3) <> d.Length Then
            what = "command " & cmd : fault = "length field " & (f(2) + 256 * f(3)) & " but " & d.Length & " bytes"
        Else
            Select Case cmd
                Case 8
                    what = "SYNC"
                    If d.Length <> 36 OrElse d(0) <> 7 OrElse d(1) <> 7 OrElse d(2) <> &H12 OrElse d(3) <> &H20 Then fault = "bad sync pattern"
                Case &HA
                    what = "READ_REG"
                    fault = Need(d, 4)
                    If fault Is Nothing Then
                        Registers.TryGetValue(Word(d, 0), value)
                        what &= " " & Hex(Word(d, 0)) & " = " & Hex(value)
                    End If
                Case 9
                    what = "WRITE_REG"
                    fault = Need(d, 16)
                    If fault Is Nothing Then
                        Dim old As UInteger = 0
                        Registers.TryGetValue(Word(d, 0), old)
                        Registers(Word(d, 0)) = (old And Not Word(d, 8)) Or (Word(d, 4) And Word(d, 8))
                        what &= " " & Hex(Word(d, 0)) & " := " & Hex(Registers(Word(d, 0)))
                    End If
                Case 2, 5
                    what = If(cmd = 2, "FLASH_BEGIN", "MEM_BEGIN")
                    fault = Need(d, 16)
                    If fault Is Nothing Then
                        what &= " size " & Word(d, 0) & ", " & Word(d, 4) & " blocks of " & Word(d, 8) & " at " & Hex(Word(d, 12))
                        If cmd = 2 Then
                            FlashOffset = Word(d, 12) : FlashBlock = Word(d, 8) : FlashSeq = 0
                            ' Erasing sets the region's bytes to FF.
                            Dim blank(CInt(Word(d, 0)) - 1) As Byte
                            For i As Integer = 0 To blank.Length - 1 : blank(i) = &HFF : Next
                            WriteFlash(FlashOffset, blank)
                        Else
                            ReDim Ram(CInt(Word(d, 0)) - 1) : RamBlock = Word(d, 8) : RamSeq = 0
                        End If
                    End If
                Case 3, 7
                    what = If(cmd = 3, "FLASH_DATA", "MEM_DATA")
                    fault = If(d.Length > 16, Nothing, "no data after the 16-byte header")
                    If fault Is Nothing Then
                        Dim data(d.Length - 17) As Byte
                        Array.Copy(d, 16, data, 0, data.Length)
                        Dim sum As Byte = &HEF
                        For Each x As Byte In data : sum = sum Xor x : Next
                        Dim seq As Integer = CInt(Word(d, 4))
                        what &= " block " & seq & ", " & data.Length & " bytes"
                        Dim block As UInteger = If(cmd = 3, FlashBlock, RamBlock)
                        If Word(d, 0) <> data.Length OrElse data.Length > block Then
                            fault = "size field " & Word(d, 0)
                        ElseIf sum <> f(4) Then
                            fault = "checksum " & Hex(f(4)) & ", data gives " & Hex(sum)
                        ElseIf seq <> If(cmd = 3, FlashSeq, RamSeq) Then
                            fault = "sequence number out of order"
                        ElseIf cmd = 3 Then
                            WriteFlash(FlashOffset + CUInt(seq) * block, data) : FlashSeq += 1
                        ElseIf Ram Is Nothing OrElse seq * block + data.Length > Ram.Length Then
                            fault = "past the end of MEM_BEGIN's region"
                        Else
                            Array.Copy(data, 0, Ram, seq * block, data.Length) : RamSeq += 1
                        End If
                    End If
                Case 6
                    what = "MEM_END"
                    fault = Need(d, 8)
                    If fault Is Nothing Then what &= " flag " & Word(d, 0) & ", entry " & Hex(Word(d, 4))
                Case &HF
                    what = "CHANGE_BAUDRATE"
                    fault = Need(d, 8)
                    If fault Is Nothing Then what &= " to " & Word(d, 0) & " from " & Word(d, 4)
                Case &HB
                    what = "SPI_SET_PARAMS"
                    fault = Need(d, 24)
                    If fault Is Nothing Then what &= " size " & Word(d, 4)
                Case Else
                    what = "command " & cmd : fault = "unknown command"
            End Select
        End If
        Console.WriteLine(what & ": " & If(fault, "ok"))
        Dim answer As New List(Of Byte)({1, cmd, 2, 0})
        answer.AddRange(BitConverter.GetBytes(value))
        answer.AddRange(If(fault Is Nothing, New Byte() {0, 0}, New Byte() {1, 5}))
        Dim framed As New List(Of Byte)({&HC0})
        For Each x As Byte In answer
            If x = &HC0 Then framed.AddRange({&HDB, &HDC}) Else If x = &HDB Then framed.AddRange({&HDB, &HDD}) Else framed.Add(x)
        Next
        framed.Add(&HC0)
        Port.Write(framed.ToArray(), 0, framed.Count)
        ' The new rate takes effect once its acknowledgement has gone out.
        If cmd = &HF AndAlso fault Is Nothing Then Threading.Thread.Sleep(20) : Port.BaudRate = CInt(Word(d, 0))
    End Sub

    Private Function Need(ByVal d() As Byte, ByVal count As Integer) As String
        If d.Length = count Then Return Nothing
        Return "payload of " & d.Length & " bytes, " & count & " expected"
    End Function

    Private Sub WriteFlash(ByVal offset As UInteger, ByVal data() As Byte)
        Using fs As New IO.FileStream(FlashFile, IO.FileMode.OpenOrCreate)
            fs.Position = offset
            fs.Write(data, 0, data.Length)
        End Using
    End Sub
End Module
