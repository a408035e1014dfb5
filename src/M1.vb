' Runs a serial-port programming session for a module as a timer-driven state machine, and adds
' byte-to-hex helpers for display. Each TimerFunct call bumps T1Tick, drains the port through
' COMPortParse, then acts on T1Mode: mode 1 checks and patches the image in ESPd.Data, the next
' modes pulse the control lines and sync, and later modes send fixed frames, upload blocks and
' finish. COMPortParse unframes incoming bytes into UART and passes each finished frame to
' ESPDataDecode, while outgoing frames are escaped by ReCoderByte. The states wait on ESPd.Init,
' CountInit and CodeReturn, which this module only clears, and time out by counting ticks.
Imports System.Runtime.InteropServices

Module M1
    ''' <summary>
    ''' Holds the text from the last ReadExisting call in binary mode; COMPortParse overwrites it on
    ''' each read that finds bytes waiting.
    ''' </summary>
    Public sp1tx As String
    Private Declare Function SystemParametersInfo Lib "user32" Alias _
   "SystemParametersInfoA" (ByVal uAction As Long, ByVal uParam As Long, _
   ByVal lpvParam As Object, ByVal fuWinIni As Long) As Long
    ''' <summary>
    ''' Declared with SetLastError so a failure code could be read through
    ''' Marshal.GetLastWin32Error; the one call in this module ignores the return value.
    ''' </summary>
    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As UInt32, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    End Function
    Private Const SPI_GETSCREENSAVEACTIVE As Integer = 16
    Private Const SPI_GETSCREENSAVETIMEOUT As Integer = 14
    Private Const SC_SCREENSAVE As Long = 61760
    Private Const MONITOR_ON As Long = -1
    Private Const MONITOR_LOWPOWER As Long = 1
    Private Const MONITOR_OFF As Long = 2
    ''' <summary>
    ''' WM_SYSCOMMAND with SC_MONITORPOWER is the Windows request to change display power; its
    ''' lParam takes MONITOR_ON (-1), MONITOR_LOWPOWER (1) or MONITOR_OFF (2).
    ''' </summary>
    Private Const SC_MONITORPOWER As Integer = &HF170
    Private Const WM_SYSCOMMAND As Integer = &H112
    ''' <summary>
    ''' Sends the power-on request through F1's window handle; SendMessage returns only after that
    ''' window has handled the message.
    ''' </summary>
    Public Sub MonitorON()
        Dim r As Boolean
        MsgBox(r)
        SendMessage(F1.Handle, WM_SYSCOMMAND, SC_MONITORPOWER, MONITOR_ON)
    End Sub
    Private CommESP()() As Byte
    ''' <summary>
    ''' Selects how COMPortParse reads the port: 0 unframes binary replies for the state machine, 1
    ''' reads text lines into F21.Tx1. The idle state picks 1 on each tick while F21 is visible, and
    ''' mode 1 sets it back to 0 when a write starts.
    ''' </summary>
    Friend DataTypeUART As Integer = 0
    Friend NamePC As String = ""
    ''' <summary>
    ''' Refreshed from SP1.BaudRate on every parse while the port is open, stored in its string
    ''' form.
    ''' </summary>
    Private COMBAUD As String

    ''' <summary>
    ''' State number that TimerFunct switches on; setting it to 1 starts a write on the next tick,
    ''' and 0 sends the next tick to idle.
    ''' </summary>
    Friend T1Mode As UInt16
    ''' <summary>
    ''' Counts TimerFunct calls since the current state last cleared it; every timeout in the state
    ''' machine compares it with a tick count, such as 10 for sync, 350 for a reply or 20 for a line
    ''' pulse.
    ''' </summary>
    Friend T1Tick As UInt32
    Friend T1State As UInt16
    ''' <summary>
    ''' Counts unanswered sync attempts in state 11; it is cleared when a run restarts, when sync
    ''' succeeds and when the port is found closed.
    ''' </summary>
    Friend T1Retries As UInt16

    ''' <summary>
    ''' Set while the port is seen open in binary mode and cleared once a closed port is reported,
    ''' so a closed port gives one message and one reset rather than one per tick.
    ''' </summary>
    Private BlockPortOpenMSG As Boolean = False

    ''' <summary>
    ''' Escapes a whole frame for sending: the first and last bytes, which the caller sets to C0,
    ''' are copied as they are, and between them 192 becomes 219 220 and 219 becomes 219 221. Rez
    ''' starts one element longer than b and grows by one per escape, so the returned array always
    ''' ends with one element still 0 after the last byte copied. Example: C0 05 C0 DB C0 (5 bytes)
    ''' gives C0 05 DB DC DB DD C0 followed by that 0, 8 elements. An empty array returns a single
    ''' 0.
    ''' </summary>
    Public Function ReCoderByte(ByVal b() As Byte) As Byte()
        Dim Rez(b.Length) As Byte
        Dim tct As Integer = 0
        Dim i As Integer
        For i = 0 To b.Length - 1
            ' A one-byte array counts as both first and last, so its byte is copied without
            ' escaping.
            If i = 0 Or i = b.Length - 1 Then
                Rez(tct) = b(i)
                tct = tct + 1
            Else
                If b(i) = 192 Then
                    ' Grows the array by one for the second byte of the escape pair; ReDim
                    ' Preserve copies the array each time, once per 192 or 219 found.
                    ReDim Preserve Rez(UBound(Rez) + 1)
                    Rez(tct) = 219
                    tct = tct + 1
                    Rez(tct) = 220
                    tct = tct + 1
                ElseIf b(i) = 219 Then
                    ReDim Preserve Rez(UBound(Rez) + 1)
                    Rez(tct) = 219
                    tct = tct + 1
                    Rez(tct) = 221
                    tct = tct + 1
                Else
                    Rez(tct) = b(i)
                    tct = tct + 1
                End If

            End If
        Next

        Return Rez
    End Function

    ''' <summary>
    ''' Formats a value as upper-case hex with a trailing space, padding values below 16 to two
    ''' digits: 10 gives "0A " and 200 gives "C8 ". Values above 255 give more digits, so 300 gives
    ''' "12C ".
    ''' </summary>
    Public Function HexString(ByVal i As Integer) As String
        Dim hx As String = Hex$(i)
        If i < 16 Then hx = "0" & hx
        hx = hx + " "
        Return hx
    End Function

    ''' <summary>
    ''' Hex-dumps a string one character at a time through HexString, using the code Asc returns for
    ''' each character: "AB" yields "41 42 ", and an empty string yields an empty result.
    ''' </summary>
    Public Function HexStringRead(ByVal s As String) As String
        Dim res As String = ""
        Dim i As Integer
        For i = 1 To Len(s)
            res = res + HexString(Asc(Mid(s, i, 1)))
        Next

        Return res
    End Function

    ''' <summary>
    ''' Uses the HexString format for a byte array: {5, 200} gives "05 C8 ", and an empty array
    ''' gives an empty string.
    ''' </summary>
    Public Function HexStringFromByteMass(ByVal b() As Byte) As String
        Dim res As String = ""
        Dim i As Integer
        For i = 0 To b.Length - 1
            If b(i) < 16 Then
                res = res + "0" + Hex(b(i)) + " "
            Else
                res = res + Hex(b(i)) + " "
            End If
        Next
        Return res
    End Function

    Public Sub FormStart()
        ' Gives ESPd.Data a 20001-element placeholder (upper bound 20000) until mode 1 replaces it
        ' with the file contents.
        ESPd.Data = New Byte(20000) {}
        F21.CBox1.SelectedIndex = 0
        With F1
            .ComBAUD.SelectedIndex = 3
            .ComPort.SelectedIndex = 0
            .ComboType.SelectedIndex = 0
            .ComboFlashSpeed.SelectedIndex = 0
            .ComboFlashSize.SelectedIndex = 4
            .ComboSPIWM.SelectedIndex = 0
            ' The ampersand marks R as the keyboard access key for the check box.
            .ChSingle.Text = "Automatic &ReStart"
        End With
        ' Runs after the defaults, so any value it assigns to these controls wins over them.
        LoadConfFile()
    End Sub
    ''' <summary>
    ''' Drains SP1 once per call. In binary mode it undoes the escaping ReCoderByte applies,
    ''' treating 192 as a frame boundary; in text mode it appends one line to F21.Tx1. When the port
    ''' is found closed after binary use, it stops any run and reports once. The whole body sits in
    ''' a Try whose Catch is empty, so any exception ends the call with UART as it was at that
    ''' moment.
    ''' </summary>
    Public Sub COMPortParse()
        Try
            With F1.SP1
                If .IsOpen Then
                    COMBAUD = .BaudRate
                    If DataTypeUART = 0 Then
                        ' Arms the closed-port report; only a port that was open in binary mode
                        ' can trigger it later.
                        BlockPortOpenMSG = True
                        ' Nothing is read or allocated on a tick with no bytes waiting.
                        If .BytesToRead > 0 Then
                            sp1tx = .ReadExisting()
                            ' The bytes come back through the port's Encoding, so 192 and 219
                            ' survive only if that encoding maps each byte value to a character
                            ' and back; an encoding that replaces bytes above 127 would hide every
                            ' delimiter and escape.
                            Dim bs() As Byte = .Encoding.GetBytes(sp1tx)
                            Dim i As Integer
                            For i = 0 To bs.Length - 1
                                ' A 192 closes the frame collected so far; with Count 0, as for an
                                ' opening delimiter or two delimiters in a row, it is ignored.
                                ' Count and the escape flag are reset before ESPDataDecode runs
                                ' and a new array replaces UART.Bytes afterwards, so the decoder
                                ' is handed the finished array itself. Example: C0 01 DB DC 02 C0
                                ' delivers {01, C0, 02}.
                                If bs(i) = 192 Then
                                    If UART.Count > 0 Then
                                        UART.EscapeReceived = False
                                        UART.Count = 0
                                        ESPDataDecode(UART.Bytes)
                                        UART.Bytes = New Byte(0) {}
                                    End If
                                ElseIf bs(i) = 219 Then
                                    ' Nothing is stored for the escape byte itself; the next byte
                                    ' decides what is added.
                                    UART.EscapeReceived = True
                                Else
                                    ' After an escape, 220 adds 192 and 221 adds 219; any other
                                    ' byte clears the flag and is dropped.
                                    If UART.EscapeReceived = True Then
                                        UART.EscapeReceived = False
                                        If bs(i) = 220 Then
                                            ' UART.Bytes stays exactly Count long once a byte is
                                            ' stored: after a reset it has one element, and ReDim
                                            ' to upper bound Count keeps that length for the first
                                            ' byte and adds one element for each byte after it.
                                            ReDim Preserve UART.Bytes(UART.Count)
                                            UART.Bytes(UART.Count) = 192
                                            UART.Count += 1
                                        ElseIf bs(i) = 221 Then
                                            ReDim Preserve UART.Bytes(UART.Count)
                                            UART.Bytes(UART.Count) = 219
                                            UART.Count += 1
                                        End If
                                    Else
                                        ReDim Preserve UART.Bytes(UART.Count)
                                        UART.Bytes(UART.Count) = bs(i)
                                        UART.Count = UART.Count + 1
                                    End If
                                End If
                            Next
                            ' A partial frame longer than 32000 bytes with no closing 192 is
                            ' discarded; the escape flag is left as it was.
                            If (UART.Count > 32000) Or UART.Bytes.Length > 32000 Then
                                UART.Bytes = New Byte(0) {}
                                UART.Count = 0
                            End If
                        End If
                    ElseIf DataTypeUART = 1 Then
                        Dim tx As String
                        If .BytesToRead > 0 Then
                            ' ReadLine waits for the port's NewLine sequence within its
                            ' ReadTimeout and drops it; only one line is taken per call even if
                            ' more are buffered, and a timeout lands in the empty Catch.
                            tx = .ReadLine()
                            ' Bare CRs left in the line become CRLF so the text box breaks lines
                            ' there; Text comparison makes no difference for a control character.
                            tx = Replace(tx, vbCr, vbCrLf, 1, -1, CompareMethod.Text)
                            F21.Tx1.Text = F21.Tx1.Text & tx
                            ' Moving the caret to the end and scrolling keeps the newest output in
                            ' view.
                            F21.Tx1.SelectionStart = Len(F21.Tx1.Text)
                            F21.Tx1.ScrollToCaret()
                        End If
                    End If
                Else
                    ' Runs once per closure: it returns the state machine to idle, clears the sync
                    ' flags and progress, and clears BlockPortOpenMSG so later ticks stay silent.
                    If BlockPortOpenMSG = True Then
                        T1Mode = 0
                        T1Tick = 0
                        T1Retries = 0
                        ESPd.Init = False
                        ESPd.CountInit = 0
                        BlockPortOpenMSG = False
                        F1.PB.Value = 0
                        T1Mode = 0
                        MsgBox("COM port is closed", MsgBoxStyle.Critical, "Error")
                        Return
                    End If
                End If
            End With
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reports a failed step with the state it failed in, read before T1Mode is cleared: a failure
    ''' while waiting in state 21 shows #21.
    ''' </summary>
    Private Sub MSGErrorOut()
        Dim m As Integer = T1Mode
        T1Mode = 0
        MsgBox("Programing as failed" & vbNewLine & "#" & m, MsgBoxStyle.Critical, "Warning!")
    End Sub

    ''' <summary>
    ''' Advances the programming run by one step per call. T1Tick is bumped and the port drained
    ''' before the Select, so a reply that arrived since the last tick is already decoded when the
    ''' waiting state checks it. Sending states clear CodeReturn, write a frame and move to a
    ''' waiting state; waiting states move on when the expected code appears, or call ESPSetErrors
    ''' once T1Tick passes 350.
    ''' </summary>
    Public Sub TimerFunct()
        T1Tick += 1
        COMPortParse()
        Dim b() As Byte
        Dim Remainder As UInt16
        Dim DataOff As UInt32
        Select Case T1Mode
            ' Idle keeps the display reset and picks the parse mode on every tick; while F21 is
            ' shown the port is forced to 115200 for its text output.
            Case 0 'Mode wite rx port
                With F1
                    .PB.Value = 0
                    .Status.Text = "Status: Ready"
                    T1Tick = 0
                    T1Retries = 0
                    If F21.Visible Then
                        If .SP1.BaudRate <> 115200 Then .SP1.BaudRate = 115200
                        DataTypeUART = 1
                    Else
                        DataTypeUART = 0
                    End If
                End With
            ' Start validates and patches the image before any control line is touched. Each
            ' failure path sets T1Mode to 0 before its message, so the next tick is idle; Init and
            ' CountInit are cleared so the coming sync counts from zero.
            Case 1 'Start
                T1Mode = 2
                T1Tick = 0
                F1.Status.Text = "Status: Initialization"
                T1Retries = 0
                ESPd.Init = False
                ESPd.CountInit = 0
                DataTypeUART = 0
                If Not F1.SP1.IsOpen Then
                    T1Mode = 0
                    MsgBox("COM port is closed", MsgBoxStyle.Critical, "Error")
                    Return
                End If
                If ESPd.OpenFile = "" Then
                    T1Mode = 0
                    MsgBox("File not open", MsgBoxStyle.Critical, "Error")
                    Return
                End If
                Try
                    ' ReadAllBytes replaces the FormStart placeholder with the whole file; the
                    ' header patches below change only this copy in memory, not the file.
                    ESPd.Data = IO.File.ReadAllBytes(ESPd.OpenFile)
                    ' Images under 100 bytes or over 4200000 bytes are rejected; the 100-byte
                    ' floor also means bytes 2 and 3 patched below exist.
                    If ESPd.Data.Length < 100 Or ESPd.Data.Length > 4200000 Then
                        T1Mode = 0
                        MsgBox("Loading file is not correct. Lenght file error.", MsgBoxStyle.Critical, "Warning!")
                        Return
                    End If
                    ' ESPOpenFile must return -1 for the image to be accepted. It only checks the
                    ' header here, so the choices in F1 stay and are patched in below.
                    If ESPOpenFile(ESPd.OpenFile, False) <> -1 Then
                        T1Mode = 0
                        MsgBox("Loading file is not correct. Error data.", MsgBoxStyle.Critical, "Warning!")
                        Return
                    End If
                    'PackHeader
                    T1Mode = 2
                    With F1
                        ' The ComboSPIWM index, 0 to 4, is written as it is into byte 2; any other
                        ' index leaves byte 2 as the file had it.
                        Select Case .ComboSPIWM.SelectedIndex
                            Case 0
                                ESPd.Data(2) = 0
                            Case 1
                                ESPd.Data(2) = 1
                            Case 2
                                ESPd.Data(2) = 2
                            Case 3
                                ESPd.Data(2) = 3
                            Case 4
                                ESPd.Data(2) = 4
                        End Select
                        ' Flash size goes into the high nibble of byte 3 as the code ESPOpenFile
                        ' reads back for that index: 2Mb (index 0) is code 1, 4Mb (index 1) code 0.
                        Select Case .ComboFlashSize.SelectedIndex
                            Case 0
                                ESPd.Data(3) = &H10
                            Case 1
                                ESPd.Data(3) = &H0
                            Case 2
                                ESPd.Data(3) = &H20
                            Case 3
                                ESPd.Data(3) = &H30
                            Case 4
                                ESPd.Data(3) = &H40
                            Case 5
                                ESPd.Data(3) = &H50
                            Case Else
                                ESPd.Data(3) = &H0
                        End Select
                        ' The speed index fills the low nibble of byte 3: 0, 1, 2 or 15 for
                        ' indexes 0 to 3, while index 4 leaves it 0. Example: size index 4 with
                        ' speed index 3 gives &H40 Or 15 = &H4F.
                        Select Case .ComboFlashSpeed.SelectedIndex
                            Case 0
                                ESPd.Data(3) = ESPd.Data(3) Or 0
                            Case 1
                                ESPd.Data(3) = ESPd.Data(3) Or 1
                            Case 2
                                ESPd.Data(3) = ESPd.Data(3) Or 2
                            Case 3
                                ESPd.Data(3) = ESPd.Data(3) Or 15
                            Case 4

                        End Select
                    End With
                Catch ex As Exception
                    ' Any exception while reading, checking or patching returns to idle, since
                    ' T1Mode may already hold 2 at that point.
                    T1Mode = 0
                    MsgBox("Error open file" & vbNewLine & ex.Message, MsgBoxStyle.Critical, "Error")
                End Try
            ' Sets the working rate. Indexes below 6 use the list's text as the rate; higher
            ' indexes start at 115200 and set BAUD3000, which sends state 11 on to the 150 series
            ' that later switches to 3000000. With ChProgSet cleared the line pulses of states 3
            ' to 5 are skipped and sync starts on the next tick.
            Case 2
                'Init

                If F1.ComBAUD.SelectedIndex < 6 Then
                    ' CType throws if the list text is not a number, and this state has no Try, so
                    ' the exception leaves TimerFunct to its caller.
                    F1.SP1.BaudRate = CType(F1.ComBAUD.Text, Integer)
                    BAUD3000 = False
                Else
                    F1.SP1.BaudRate = 115200
                    BAUD3000 = True
                End If

                ' Both lines start released so the pulses in states 3 to 5 begin from a known
                ' level.
                F1.SP1.DtrEnable = False
                F1.SP1.RtsEnable = False
                T1Tick = 0
                T1Mode = 3
                F1.Button7.Text = "Stop"
                ESPd.DataOffset = 0
                T1Retries = 0
                If F1.ChProgSet.Checked = False Then T1Mode = 10


            ' States 3 to 5 each wait until T1Tick passes 10, the 11th tick after entry, then step
            ' the lines: RTS alone on, then DTR alone on, then both off, so sync begins about 33
            ' ticks after state 2.
            Case 3 'Reset
                'Mode1
                If T1Tick > 10 Then
                    T1Mode = 4
                    T1Tick = 0
                    F1.SP1.DtrEnable = False
                    F1.SP1.RtsEnable = True
                    'Mode2
                End If
            Case 4
                If T1Tick > 10 Then
                    T1Mode = 5
                    T1Tick = 0
                    F1.SP1.DtrEnable = True
                    F1.SP1.RtsEnable = False
                End If
            Case 5
                If T1Tick > 10 Then
                    T1Mode = 10
                    T1Tick = 0
                    F1.SP1.DtrEnable = False
                    F1.SP1.RtsEnable = False
                End If
            ' Sends the frame built by ESP_Sinchro_init and waits in state 11; a failed write is
            ' ignored, so state 11 simply times out and sends again.
            Case 10
                T1Mode = 11
                T1Tick = 0
                F1.Status.Text = "Status: Sinchronization"
                b = ESP_Sinchro_init()
                Try
                    F1.SP1.Write(b, 0, b.Length)
                Catch ex As Exception

                End Try

            ' Sync needs more than 15 counted replies; while Init is true but the count is lower,
            ' the frame is sent again on the next tick, since state 10 does not clear Init.
            ' Success goes to the queries at state 20, or to the 150 series when BAUD3000 is set.
            Case 11
                If ESPd.Init = True Then
                    If ESPd.CountInit > 15 Then
                        T1Mode = 20
                        T1Retries = 0
                        If BAUD3000 Then
                            T1Mode = 150
                            F1.Status.Text = "Status: Writing BOOT"
                            Return
                        End If
                    Else
                        T1Mode = 10
                    End If
                Else
                    If T1Tick > 10 Then
                        T1Mode = 10
                        T1Retries += 1
                        ' The sync is resent after each 10-tick silence. On the fourth timeout
                        ' (T1Retries = 4) the run goes back to mode 2, which resets the lines and
                        ' the counter.
                        If T1Retries > 3 Then T1Mode = 2
                    End If
                End If
            ' Plans the upload: Data1Block is BLOCKSIZE_FLASH normally or 16384 at the high rate,
            ' and a partial last block adds one to BlockCount. Example: 40000 bytes in 16384-byte
            ' blocks gives 2 full blocks with 7232 left over, so BlockCount is 3.
            Case 12
                ESPd.DataSize = ESPd.Data.Length
                F1.Status.Text = "Status: Writing FLASH"
                If Not BAUD3000 Then ESPd.Data1Block = BLOCKSIZE_FLASH Else ESPd.Data1Block = 16 * 1024
                ESPd.BlockCount = ESPd.DataSize \ ESPd.Data1Block
                ' Remainder is a UInt16. It is always below Data1Block, at most 16383, so it
                ' fits.
                Remainder = ESPd.DataSize Mod ESPd.Data1Block
                If Remainder > 0 Then ESPd.BlockCount += 1
                T1Mode = 13
                ESPd.Errors = 0
                ' The progress bar counts blocks, so its value is set to BlockNumber as each block
                ' is acknowledged.
                F1.PB.Maximum = CInt(ESPd.BlockCount)
                F1.PB.Minimum = 0
                F1.PB.Value = 0
                ESPd.DataOffset = 0
                ESPd.BlockNumber = 0

            Case 13 'Download siize and BLOCKS 
                ' 26-byte request framed by C0 at both ends, escaped before it is written (a
                ' size or count may hold C0 or DB). Byte 2 is the code case 14 waits for
                ' in the reply. Bytes 9–12 hold the total size, 13–16 the block count and 17–20
                ' the block size, each little-endian.
                Dim bp(25) As Byte
                bp(0) = &HC0
                bp(1) = 0 'Read-Write
                bp(2) = 2 'Code function
                bp(3) = &H10 'Control flash module
                bp(4) = 0
                bp(5) = &H78
                bp(6) = 1 'Checksum
                bp(7) = &H3A
                bp(8) = 0
                bp(9) = CByte((ESPd.DataSize And &HFF) >> &H0)
                bp(10) = CByte((ESPd.DataSize And &HFF00) >> &H8)
                bp(11) = CByte((ESPd.DataSize And &HFF0000) >> &H10)
                bp(12) = CByte((ESPd.DataSize And &HFF000000) >> &H18)
                bp(13) = CByte((ESPd.BlockCount And &HFF) >> &H0)
                bp(14) = CByte((ESPd.BlockCount And &HFF00) >> &H8)
                bp(15) = CByte((ESPd.BlockCount And &HFF0000) >> &H10)
                bp(16) = CByte((ESPd.BlockCount And &HFF000000) >> &H18)
                bp(17) = CByte((ESPd.Data1Block And &HFF) >> &H0)
                bp(18) = CByte((ESPd.Data1Block And &HFF00) >> &H8)
                bp(19) = CByte((ESPd.Data1Block And &HFF0000) >> &H10)
                bp(20) = CByte((ESPd.Data1Block And &HFF000000) >> &H18)
                bp(21) = 0
                bp(22) = 0
                bp(23) = 0
                bp(24) = 0
                bp(25) = &HC0
                bp = ReCoderByte(bp)
                T1Mode = 14
                T1Tick = 0
                ' CodeReturn is cleared before the write so that only a reply to this request can
                ' satisfy state 14.
                ESPd.CodeReturn = 0
                Try
                    F1.SP1.Write(bp, 0, bp.Length)
                Catch ex As Exception
                End Try
            ' Waits for code 2, then sends the block at DataOffset through ESPGetFlash and waits
            ' for its acknowledgement in state 16. On timeout, if ESPSetErrors returns False
            ' nothing is resent and T1Tick is not reset, so ESPSetErrors is called again on each
            ' tick until it returns True.
            Case 14 'Download mass data 1024 BLOCK size
                If ESPd.CodeReturn = &H2 Then
                    ESPd.Errors = 0
                    T1Tick = 0
                    ESPd.CodeReturn = 0
                    ESPd.DataBoolEnd = ESPGetFlash()
                    T1Mode = 16
                ElseIf T1Tick > 350 Then
                    If ESPSetErrors() Then
                        T1Mode = 0
                        ' The message names BlockNumber, the count of blocks acknowledged so far.
                        MsgBox("Programing as failed. Number block: " & ESPd.BlockNumber, MsgBoxStyle.Critical, "Warning!")
                    End If
                End If
            Case 15 'Block not acknowledged
                ' Case 16 timed out without giving up: the same block is sent again and 16 waits
                ' for it. Errors is kept, so ESPSetErrors still ends a write that gets no answer.
                T1Tick = 0
                ESPd.CodeReturn = 0
                ESPd.DataBoolEnd = ESPGetFlash()
                T1Mode = 16
            ' Code 3 acknowledges the block at DataOffset. The offset advances by Data1Block while
            ' offset plus Data1Block is within the image; past the end, Data1Block shrinks to the
            ' bytes after the offset. Example with 40000 bytes and 16384-byte blocks:
            ' acknowledgements move the offset to 16384, then 32768, and the third gives 49152 >
            ' 40000, so Data1Block becomes 7232 and BlockNumber reaches 3, moving to state 17.
            Case 16 'End JOB
                If ESPd.CodeReturn = &H3 Then
                    ESPd.Errors = 0
                    DataOff = ESPd.DataOffset + ESPd.Data1Block
                    If DataOff > ESPd.DataSize Then
                        ESPd.Data1Block = ESPd.DataSize - ESPd.DataOffset
                    Else
                        ESPd.DataOffset += ESPd.Data1Block
                    End If
                    ' Setting CodeReturn to 2 with state 14 makes the next tick send the next
                    ' block as if the size request had just been accepted.
                    T1Mode = 14
                    ESPd.CodeReturn = 2
                    ESPd.BlockNumber += 1
                    ' BlockNumber counts acknowledged blocks. Reaching BlockCount, the count sent
                    ' in case 13, ends the upload.
                    If ESPd.BlockNumber = ESPd.BlockCount Then
                        T1Mode = 17
                    Else

                    End If
                    F1.PB.Value = ESPd.BlockNumber
                ElseIf T1Tick > 350 Then
                    If ESPSetErrors() Then
                        T1Mode = 0
                        MsgBox("Programing as failed", MsgBoxStyle.Critical, "Warning!")
                    Else
                        T1Mode = 15
                    End If
                End If
            ' With ChSingle checked the run goes on to state 40 instead of resetting the module
            ' and ending.
            Case 17
                If F1.ChSingle.Checked Then
                    T1Mode = 40
                Else
                    T1Mode = 18
                End If
                F1.PB.Value = 0
            ' Holds both lines on for more than 20 ticks, then releases them and reports
            ' completion.
            Case 18 'Reset
                T1Tick = 0
                F1.SP1.DtrEnable = True
                F1.SP1.RtsEnable = True
                T1Mode = 19
            Case 19
                If T1Tick > 20 Then
                    T1Mode = 0
                    F1.SP1.DtrEnable = False
                    F1.SP1.RtsEnable = False
                    F1.Button7.Text = "Start"
                    F1.Status.Text = "Status: Writing complete"
                    MsgBox("Programing complete", MsgBoxStyle.OkOnly, "Flash prog")
                End If

            ' Auto-restart loop: sends a sync and waits in state 41. Only Init is cleared here;
            ' CountInit keeps the value it had.
            Case 40
                T1Mode = 41
                T1Tick = 0
                F1.Status.Text = "Status: Waiting module"
                ESPd.Init = False
                Dim b2() As Byte = ESP_Sinchro_init()
                Try
                    F1.SP1.Write(b2, 0, b2.Length)
                Catch ex As Exception

                End Try
            ' More than 3 counted replies leads to a 200-tick pause in state 42 and another sync.
            ' Init with 3 or fewer replies, or no reply within 100 ticks, goes to state 1 and
            ' starts a new write of the same ESPd.OpenFile.
            Case 41
                If ESPd.Init = True Then
                    If ESPd.CountInit > 3 Then
                        T1Mode = 42
                        T1Retries = 0
                        T1Tick = 0
                    Else
                        T1Mode = 1
                    End If
                Else
                    If T1Tick > 100 Then
                        T1Mode = 1
                    End If
                End If
            Case 42
                If T1Tick > 200 Then
                    T1Mode = 40
                    T1Tick = 0
                End If
            ' Sends a fixed 14-byte query and waits for code &HA in state 21; it needs no
            ' ReCoderByte pass because none of bytes 1 to 12 is 192 or 219. States 22, 24 and 26
            ' send the same frame with byte 9 set to &H54, &H58 and &H5C.
            Case 20 'check memory &H60000
                Dim br(13) As Byte
                br(0) = &HC0
                br(1) = 0 'Code 0
                br(2) = 10 '0A
                br(3) = 4
                br(4) = 0
                br(5) = 7
                br(6) = 7
                br(7) = 18
                br(8) = 32
                br(9) = &H50
                br(10) = 0
                br(11) = &HF0
                br(12) = &H3F
                br(13) = &HC0
                F1.Button7.Text = "Stop"
                T1Mode = 21
                T1Tick = 0
                ESPd.CodeReturn = 0
                Try
                    F1.SP1.Write(br, 0, br.Length)
                Catch ex As Exception

                End Try
            Case 21 'check memory &H60000
                If ESPd.CodeReturn = &HA Then
                    ESPd.Errors = 0
                    T1Mode = 22
                    ESPd.DataOffset = 0
                ElseIf T1Tick > 350 Then
                    If ESPSetErrors() Then
                        MSGErrorOut()
                    Else
                        T1Mode = 20
                    End If
                End If
            Case 22
                Dim br(13) As Byte
                br(0) = &HC0
                br(1) = 0 'Code 0
                br(2) = 10 '0A
                br(3) = 4
                br(4) = 0
                br(5) = 7
                br(6) = 7
                br(7) = 18
                br(8) = 32
                br(9) = &H54
                br(10) = 0
                br(11) = &HF0
                br(12) = &H3F
                br(13) = &HC0
                T1Mode = 23
                T1Tick = 0
                ESPd.CodeReturn = 0
                Try
                    F1.SP1.Write(br, 0, br.Length)
                Catch ex As Exception

                End Try
            Case 23 'check memory &H64000
                If ESPd.CodeReturn = &HA Then
                    ESPd.Errors = 0
                    T1Mode = 24
                    ESPd.DataOffset = 0
                ElseIf T1Tick > 350 Then
                    If ESPSetErrors() Then
                        MSGErrorOut()
                    End If
                End If
            Case 24
                Dim br(13) As Byte
                br(0) = &HC0
                br(1) = 0 'Code 0
                br(2) = 10 '0A
                br(3) = 4
                br(4) = 0
                br(5) = 7
                br(6) = 7
                br(7) = 18
                br(8) = 32
                br(9) = &H58
                br(10) = 0
                br(11) = &HF0
                br(12) = &H3F
                br(13) = &HC0
                T1Mode = 25
                T1Tick = 0
                ESPd.CodeReturn = 0
                Try
                    F1.SP1.Write(br, 0, br.Length)
                Catch ex As Exception

                End Try
            Case 25
                If ESPd.CodeReturn = &HA Then
                    ESPd.Errors = 0
                    T1Mode = 26
                    ESPd.DataOffset = 0
                ElseIf T1Tick > 350 Then
                    If ESPSetErrors() Then
                        MSGErrorOut()
                    End If
                End If
            Case 26 'check memory &H68000
                Dim br(13) As Byte
                br(0) = &HC0
                br(1) = 0 'Code 0
                br(2) = 10 '0A
                br(3) = 4
                br(4) = 0
                br(5) = 7
                br(6) = 7
                br(7) = 18
                br(8) = 32
                br(9) = &H5C
                br(10) = 0
                br(11) = &HF0
                br(12) = &H3F
                br(13) = &HC0
                T1Mode = 27
                T1Tick = 0
                ESPd.CodeReturn = 0
                ' Errors is cleared here as well as after each reply, so state 27 starts with no
                ' carried error count.
                ESPd.Errors = 0
                ESPd.DataOffset = 0
                Try
                    F1.SP1.Write(br, 0, br.Length)
                Catch ex As Exception

                End Try
            Case 28
                If ESPd.CodeReturn = &HA Then
                    ' Goes to the 100 series when the ComBAUD index is above 2, otherwise to state
                    ' 27; T1Tick and CodeReturn are cleared either way.
                    If F1.ComBAUD.SelectedIndex > 2 Then
                        T1Mode = 100
                    Else
                        T1Mode = 27
                    End If
                    T1Tick = 0
                    ESPd.CodeReturn = 0
                ElseIf T1Tick > 350 Then
                    If ESPSetErrors() Then
                        MSGErrorOut()
                    End If
                End If

            Case 27
                If ESPd.CodeReturn = &HA Then
                    ESPd.Errors = 0
                    T1Mode = 12
                    ESPd.DataOffset = 0
                    ' The reply to the last query leads to the upload at state 12, or to the 100
                    ' series when the ComBAUD index is above 7.
                    If F1.ComBAUD.SelectedIndex > 7 Then
                        T1Mode = 100
                    Else
                        T1Mode = 12
                    End If
                    T1Tick = 0
                    ESPd.CodeReturn = 0
                ElseIf T1Tick > 350 Then
                    If ESPSetErrors() Then
                        MSGErrorOut()
                    End If
                End If

            ' A line sequence that programs nothing: both lines off, after more than 20 ticks RTS
            ' alone on, after more than 20 more both off, then idle.
            Case 50
                F1.SP1.DtrEnable = False
                F1.SP1.RtsEnable = False
                T1Tick = 0
                T1Mode = 51
            Case 51
                If T1Tick > 20 Then
                    F1.SP1.DtrEnable = False
                    F1.SP1.RtsEnable = True
                    T1Tick = 0
                    T1Mode = 52
                End If
            Case 52
                If T1Tick > 20 Then
                    F1.SP1.DtrEnable = False
                    F1.SP1.RtsEnable = False
                    T1Tick = 0
                    T1Mode = 0
                End If
            ' Starts a chain of fixed frames: each later state sends the next frame only after the
            ' code the previous one expects (5, 7, 7, 5, 7, 6, then 15), with the same 350-tick
            ' timeout.
            Case 100
                T1Mode = 101
                T1Tick = 0
                ESPd.CodeReturn = 0
                Try
                    F1.SP1.Write(StrDSS1, 0, StrDSS1.Length)
                Catch ex As Exception

                End Try
            Case 101
                If ESPd.CodeReturn = 5 Then
                    T1Mode = 102
                    T1Tick = 0
                    ESPd.CodeReturn = 0
                    Try
                        F1.SP1.Write(StrDSS2, 0, StrDSS2.Length)
                    Catch ex As Exception

                    End Try
                ElseIf T1Tick > 350 Then
                    If ESPSetErrors() Then
                        MSGErrorOut()
                    End If
                End If
            Case 102
                If ESPd.CodeReturn = 7 Then
                    T1Mode = 103
                    T1Tick = 0
                    ESPd.CodeReturn = 0
                    Try
                        F1.SP1.Write(StrDSS3, 0, StrDSS3.Length)
                    Catch ex As Exception

                    End Try
                ElseIf T1Tick > 350 Then
                    If ESPSetErrors() Then
                        MSGErrorOut()
                    End If
                End If
            Case 103
                If ESPd.CodeReturn = 7 Then
                    T1Mode = 105
                    T1Tick = 0
                    ESPd.CodeReturn = 0
                    Try
                        F1.SP1.Write(StrDSS4, 0, StrDSS4.Length)
                    Catch ex As Exception

                    End Try
                ElseIf T1Tick > 350 Then
                    If ESPSetErrors() Then
                        MSGErrorOut()
                    End If
                End If
            Case 105
                If ESPd.CodeReturn = 5 Then
                    T1Mode = 106
                    T1Tick = 0
                    ESPd.CodeReturn = 0
                    Try
                        F1.SP1.Write(StrDSS5, 0, StrDSS5.Length)
                    Catch ex As Exception

                    End Try
                ElseIf T1Tick > 350 Then
                    If ESPSetErrors() Then
                        MSGErrorOut()
                    End If
                End If
            Case 106
                If ESPd.CodeReturn = 7 Then
                    T1Mode = 107
                    T1Tick = 0
                    ESPd.CodeReturn = 0
                    Try
                        F1.SP1.Write(StrDSS6, 0, StrDSS6.Length)
                    Catch ex As Exception

                    End Try
                ElseIf T1Tick > 350 Then
                    If ESPSetErrors() Then
                        MSGErrorOut()
                    End If
                End If
            Case 107
                If ESPd.CodeReturn = 6 Then
                    T1Mode = 108
                    T1Tick = 0
                    ESPd.CodeReturn = 0
                    Try
                        ' The frame is chosen by ComBAUD index 3 to 7; other indexes send nothing,
                        ' and state 108 waits out its timeout. StrDSS7.Length is the count written
                        ' for every choice, so each chosen frame must be at least that long.
                        Select Case F1.ComBAUD.SelectedIndex - 3
                            Case 0
                                F1.SP1.Write(StrDSS8, 0, StrDSS7.Length)
                            Case 1
                                F1.SP1.Write(StrDSS9, 0, StrDSS7.Length)
                            Case 2
                                F1.SP1.Write(StrDSS10, 0, StrDSS7.Length)
                            Case 3
                                F1.SP1.Write(StrDSS7, 0, StrDSS7.Length)
                            Case 4
                                F1.SP1.Write(StrDSS11, 0, StrDSS7.Length)
                        End Select
                    Catch ex As Exception

                    End Try
                ElseIf T1Tick > 350 Then
                    If ESPSetErrors() Then
                        MSGErrorOut()
                    End If
                End If
            Case 108
                ' Code 15 ends the wait; nothing is written here, and state 109 waits more than
                ' 100 ticks before switching SP1 to the rate in the ComBAUD text.
                If ESPd.CodeReturn = 15 Then
                    T1Mode = 109
                    T1Tick = 0
                    ESPd.CodeReturn = 0
                    Try
                        Select Case F1.ComBAUD.SelectedIndex - 3
                            Case 0
                            Case 1
                            Case 2
                            Case 3
                        End Select
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                ElseIf T1Tick > 350 Then
                    If ESPSetErrors() Then
                        MSGErrorOut()
                    End If
                End If
            Case 109
                If T1Tick > 100 Then
                    T1Mode = 110
                    ' CType throws on a non-numeric list text, and this state has no Try.
                    F1.SP1.BaudRate = CType(F1.ComBAUD.Text, Integer)
                    ESPd.DataOffset = 0
                End If
            ' Second chain at the new rate: StrDSSP1 to StrDSSP8, each step waiting for code 9 and
            ' the last for code 11 before the upload at state 12. State 113 sends StrDSSP3 again
            ' after state 112 sent it.
            Case 110
                T1Mode = 111
                T1Tick = 0
                ESPd.CodeReturn = 0
                Try
                    F1.SP1.Write(StrDSSP1, 0, StrDSSP1.Length)
                Catch ex As Exception

                End Try
            Case 111
                If ESPd.CodeReturn = 9 Then
                    T1Mode = 112
                    T1Tick = 0
                    ESPd.CodeReturn = 0
                    Try
                        F1.SP1.Write(StrDSSP2, 0, StrDSSP2.Length)
                    Catch ex As Exception

                    End Try
                ElseIf T1Tick > 350 Then
                    If ESPSetErrors() Then
                        MSGErrorOut()
                    End If
                End If
            Case 112
                If ESPd.CodeReturn = 9 Then
                    T1Mode = 113
                    T1Tick = 0
                    ESPd.CodeReturn = 0
                    Try
                        F1.SP1.Write(StrDSSP3, 0, StrDSSP3.Length)
                    Catch ex As Exception

                    End Try
                ElseIf T1Tick > 350 Then
                    If ESPSetErrors() Then
                        MSGErrorOut()
                    End If
                End If
            Case 113
                If ESPd.CodeReturn = 9 Then
                    T1Mode = 114
                    T1Tick = 0
                    ESPd.CodeReturn = 0
                    Try
                        F1.SP1.Write(StrDSSP3, 0, StrDSSP3.Length)
                    Catch ex As Exception

                    End Try
                ElseIf T1Tick > 350 Then
                    If ESPSetErrors() Then
                        MSGErrorOut()
                    End If
                End If
            Case 114
                If ESPd.CodeReturn = 9 Then
                    T1Mode = 115
                    T1Tick = 0
                    ESPd.CodeReturn = 0
                    Try
                        F1.SP1.Write(StrDSSP4, 0, StrDSSP4.Length)
                    Catch ex As Exception

                    End Try
                ElseIf T1Tick > 350 Then
                    If ESPSetErrors() Then
                        MSGErrorOut()
                    End If
                End If
            Case 115
                If ESPd.CodeReturn = 9 Then
                    T1Mode = 116
                    T1Tick = 0
                    ESPd.CodeReturn = 0
                    Try
                        F1.SP1.Write(StrDSSP5, 0, StrDSSP5.Length)
                    Catch ex As Exception

                    End Try
                ElseIf T1Tick > 350 Then
                    If ESPSetErrors() Then
                        MSGErrorOut()
                    End If
                End If
            Case 116
                If ESPd.CodeReturn = 9 Then
                    T1Mode = 117
                    T1Tick = 0
                    ESPd.CodeReturn = 0
                    Try
                        F1.SP1.Write(StrDSSP6, 0, StrDSSP6.Length)
                    Catch ex As Exception

                    End Try
                ElseIf T1Tick > 350 Then
                    If ESPSetErrors() Then
                        MSGErrorOut()
                    End If
                End If
            Case 117
                If ESPd.CodeReturn = 9 Then
                    T1Mode = 118
                    T1Tick = 0
                    ESPd.CodeReturn = 0
                    Try
                        F1.SP1.Write(StrDSSP7, 0, StrDSSP7.Length)
                    Catch ex As Exception

                    End Try
                ElseIf T1Tick > 350 Then
                    If ESPSetErrors() Then
                        MSGErrorOut()
                    End If
                End If
            Case 118
                If ESPd.CodeReturn = 9 Then
                    T1Mode = 119
                    T1Tick = 0
                    ESPd.CodeReturn = 0
                    Try
                        F1.SP1.Write(StrDSSP8, 0, StrDSSP8.Length)
                    Catch ex As Exception

                    End Try
                ElseIf T1Tick > 350 Then
                    If ESPSetErrors() Then
                        MSGErrorOut()
                    End If
                End If
            Case 119
                ' Code 11 ends the chain and starts the upload; the Try writes nothing.
                If ESPd.CodeReturn = 11 Then
                    T1Mode = 12
                    T1Tick = 0
                    ESPd.CodeReturn = 0
                    Try

                    Catch ex As Exception

                    End Try
                ElseIf T1Tick > 350 Then
                    If ESPSetErrors() Then
                        MSGErrorOut()
                    End If
                End If
            ' Sends "ZEQ", the F2.Combo1 text and a CR as ASCII, where any non-ASCII character
            ' becomes a question mark. State 301 shows OK after 100 ticks without checking any
            ' reply.
            Case 300 'Set WiFi name
                Dim t As String
                t = "ZEQ" & F2.Combo1.Text & vbCr
                Dim ib() As Byte = System.Text.Encoding.ASCII.GetBytes(t)
                T1Mode = 301
                T1Tick = 0
                ESPd.CodeReturn = 0
                Try
                    F1.SP1.Write(ib, 0, ib.Length)
                Catch ex As Exception

                End Try
            Case 301
                If T1Tick > 100 Then
                    T1Mode = 0
                    MsgBox("OK", MsgBoxStyle.OkOnly, "Set")
                End If
            ' Used when BAUD3000 is set: sends MessESP0200 to MessESP0211 in order, each after
            ' code 10, then the StrDSS1 to StrDSS7 chain as in the 100 series. In this series the
            ' Catch blocks end the run with a message instead of ignoring a failed write.
            Case 150
                Try
                    T1Mode = 151
                    T1Tick = 0
                    ESPd.CodeReturn = 0
                    F1.SP1.Write(MessESP0200, 0, MessESP0200.Length)
                Catch ex As Exception
                    T1Mode = 0
                    MsgBox("Error connected" & vbNewLine & ex.Message & vbNewLine & "Position #" & CStr(T1Mode), MsgBoxStyle.Critical, "Error")
                End Try
            Case 151
                Try
                    If ESPd.CodeReturn = 10 Then
                        T1Mode = 152
                        T1Tick = 0
                        ESPd.CodeReturn = 0
                        F1.SP1.Write(MessESP0201, 0, MessESP0201.Length)
                    ElseIf T1Tick > 350 Then
                        If ESPSetErrors() Then
                            MSGErrorOut()
                        Else
                        End If
                    End If
                Catch ex As Exception
                    T1Mode = 0
                    MsgBox("Error connected" & vbNewLine & ex.Message & vbNewLine & "Position #" & CStr(T1Mode), MsgBoxStyle.Critical, "Error")
                End Try


            Case 152
                Try
                    If ESPd.CodeReturn = 10 Then
                        T1Mode = 153
                        T1Tick = 0
                        ESPd.CodeReturn = 0
                        F1.SP1.Write(MessESP0202, 0, MessESP0202.Length)
                    ElseIf T1Tick > 350 Then
                        If ESPSetErrors() Then
                            MSGErrorOut()
                        Else
                        End If
                    End If
                Catch ex As Exception
                    T1Mode = 0
                    MsgBox("Error connected" & vbNewLine & ex.Message & vbNewLine & "Position #" & CStr(T1Mode), MsgBoxStyle.Critical, "Error")
                End Try
            Case 153
                Try
                    If ESPd.CodeReturn = 10 Then
                        T1Mode = 154
                        T1Tick = 0
                        ESPd.CodeReturn = 0
                        F1.SP1.Write(MessESP0203, 0, MessESP0203.Length)
                    ElseIf T1Tick > 350 Then
                        If ESPSetErrors() Then
                            MSGErrorOut()
                        Else
                        End If
                    End If
                Catch ex As Exception
                    T1Mode = 0
                    MsgBox("Error connected" & vbNewLine & ex.Message & vbNewLine & "Position #" & CStr(T1Mode), MsgBoxStyle.Critical, "Error")
                End Try
            Case 154
                Try
                    If ESPd.CodeReturn = 10 Then
                        T1Mode = 155
                        T1Tick = 0
                        ESPd.CodeReturn = 0
                        F1.SP1.Write(MessESP0204, 0, MessESP0204.Length)
                    ElseIf T1Tick > 350 Then
                        If ESPSetErrors() Then
                            MSGErrorOut()
                        Else
                        End If
                    End If
                Catch ex As Exception
                    T1Mode = 0
                    MsgBox("Error connected" & vbNewLine & ex.Message & vbNewLine & "Position #" & CStr(T1Mode), MsgBoxStyle.Critical, "Error")
                End Try
            Case 155
                Try
                    If ESPd.CodeReturn = 10 Then
                        T1Mode = 156
                        T1Tick = 0
                        ESPd.CodeReturn = 0
                        F1.SP1.Write(MessESP0205, 0, MessESP0205.Length)
                    ElseIf T1Tick > 350 Then
                        If ESPSetErrors() Then
                            MSGErrorOut()
                        End If
                    End If
                Catch ex As Exception
                    T1Mode = 0
                    MsgBox("Error connected" & vbNewLine & ex.Message & vbNewLine & "Position #" & CStr(T1Mode), MsgBoxStyle.Critical, "Error")
                End Try
            Case 156
                Try
                    If ESPd.CodeReturn = 10 Then
                        T1Mode = 157
                        T1Tick = 0
                        ESPd.CodeReturn = 0
                        F1.SP1.Write(MessESP0206, 0, MessESP0206.Length)
                    ElseIf T1Tick > 350 Then
                        If ESPSetErrors() Then
                            MSGErrorOut()
                        End If
                    End If
                Catch ex As Exception
                    T1Mode = 0
                    MsgBox("Error connected" & vbNewLine & ex.Message & vbNewLine & "Position #" & CStr(T1Mode), MsgBoxStyle.Critical, "Error")
                End Try
            Case 157
                Try
                    If ESPd.CodeReturn = 10 Then
                        T1Mode = 158
                        T1Tick = 0
                        ESPd.CodeReturn = 0
                        F1.SP1.Write(MessESP0207, 0, MessESP0207.Length)
                    ElseIf T1Tick > 350 Then
                        If ESPSetErrors() Then
                            MSGErrorOut()
                        End If
                    End If
                Catch ex As Exception
                    T1Mode = 0
                    MsgBox("Error connected" & vbNewLine & ex.Message & vbNewLine & "Position #" & CStr(T1Mode), MsgBoxStyle.Critical, "Error")
                End Try
            Case 158
                Try
                    If ESPd.CodeReturn = 10 Then
                        T1Mode = 159
                        T1Tick = 0
                        ESPd.CodeReturn = 0
                        F1.SP1.Write(MessESP0208, 0, MessESP0208.Length)
                    ElseIf T1Tick > 350 Then
                        If ESPSetErrors() Then
                            MSGErrorOut()
                        End If
                    End If
                Catch ex As Exception
                    T1Mode = 0
                    MsgBox("Error connected" & vbNewLine & ex.Message & vbNewLine & "Position #" & CStr(T1Mode), MsgBoxStyle.Critical, "Error")
                End Try
            Case 159
                Try
                    If ESPd.CodeReturn = 10 Then
                        T1Mode = 160
                        T1Tick = 0
                        ESPd.CodeReturn = 0
                        F1.SP1.Write(MessESP0209, 0, MessESP0209.Length)
                    ElseIf T1Tick > 350 Then
                        If ESPSetErrors() Then
                            MSGErrorOut()
                        End If
                    End If
                Catch ex As Exception
                    T1Mode = 0
                    MsgBox("Error connected" & vbNewLine & ex.Message & vbNewLine & "Position #" & CStr(T1Mode), MsgBoxStyle.Critical, "Error")
                End Try
            Case 160
                Try
                    If ESPd.CodeReturn = 10 Then
                        T1Mode = 161
                        T1Tick = 0
                        ESPd.CodeReturn = 0
                        F1.SP1.Write(MessESP0210, 0, MessESP0210.Length)
                    ElseIf T1Tick > 350 Then
                        If ESPSetErrors() Then
                            MSGErrorOut()
                        End If
                    End If
                Catch ex As Exception
                    T1Mode = 0
                    MsgBox("Error connected" & vbNewLine & ex.Message & vbNewLine & "Position #" & CStr(T1Mode), MsgBoxStyle.Critical, "Error")
                End Try
            Case 161
                Try
                    If ESPd.CodeReturn = 10 Then
                        T1Mode = 162
                        T1Tick = 0
                        ESPd.CodeReturn = 0
                        F1.SP1.Write(MessESP0211, 0, MessESP0211.Length)
                    ElseIf T1Tick > 350 Then
                        If ESPSetErrors() Then
                            MSGErrorOut()
                        End If
                    End If
                Catch ex As Exception
                    T1Mode = 0
                    MsgBox("Error connected" & vbNewLine & ex.Message & vbNewLine & "Position #" & CStr(T1Mode), MsgBoxStyle.Critical, "Error")
                End Try
            Case 162
                Try
                    If ESPd.CodeReturn = 10 Then
                        T1Mode = 163
                        T1Tick = 0
                        ESPd.CodeReturn = 0
                        F1.SP1.Write(StrDSS1, 0, StrDSS1.Length)
                    ElseIf T1Tick > 350 Then
                        If ESPSetErrors() Then
                            MSGErrorOut()
                        End If
                    End If
                Catch ex As Exception
                    T1Mode = 0
                    MsgBox("Error connected" & vbNewLine & ex.Message & vbNewLine & "Position #" & CStr(T1Mode), MsgBoxStyle.Critical, "Error")
                End Try
            Case 163
                Try
                    ' The write comes before T1Mode moves on, so a failing write leaves the run in
                    ' state 163 until the Catch sends it to idle.
                    If ESPd.CodeReturn = 5 Then
                        T1Tick = 0
                        ESPd.CodeReturn = 0
                        F1.SP1.Write(StrDSS2, 0, StrDSS2.Length)
                        T1Mode = 164
                    ElseIf T1Tick > 350 Then
                        If ESPSetErrors() Then
                            MSGErrorOut()
                        End If
                    End If
                Catch ex As Exception
                    T1Mode = 0
                    MsgBox("Error connected" & vbNewLine & ex.Message & vbNewLine & "Position #" & CStr(T1Mode), MsgBoxStyle.Critical, "Error")
                End Try
            Case 164
                Try
                    If ESPd.CodeReturn = 7 Then
                        T1Mode = 165
                        T1Tick = 0
                        ESPd.CodeReturn = 0
                        F1.SP1.Write(StrDSS3, 0, StrDSS3.Length)
                    ElseIf T1Tick > 350 Then
                        If ESPSetErrors() Then
                            MSGErrorOut()
                        End If
                    End If
                Catch ex As Exception
                    T1Mode = 0
                    MsgBox("Error connected" & vbNewLine & ex.Message & vbNewLine & "Position #" & CStr(T1Mode), MsgBoxStyle.Critical, "Error")
                End Try
            Case 165
                Try
                    If ESPd.CodeReturn = 7 Then
                        T1Mode = 166
                        T1Tick = 0
                        ESPd.CodeReturn = 0
                        F1.SP1.Write(StrDSS4, 0, StrDSS4.Length)
                    ElseIf T1Tick > 350 Then
                        If ESPSetErrors() Then
                            MSGErrorOut()
                        End If
                    End If
                Catch ex As Exception
                    T1Mode = 0
                    MsgBox("Error connected" & vbNewLine & ex.Message & vbNewLine & "Position #" & CStr(T1Mode), MsgBoxStyle.Critical, "Error")
                End Try
            Case 166
                Try
                    If ESPd.CodeReturn = 5 Then
                        T1Mode = 167
                        T1Tick = 0
                        ESPd.CodeReturn = 0
                        F1.SP1.Write(StrDSS5, 0, StrDSS5.Length)
                    ElseIf T1Tick > 350 Then
                        If ESPSetErrors() Then
                            MSGErrorOut()
                        End If
                    End If
                Catch ex As Exception
                    T1Mode = 0
                    MsgBox("Error connected" & vbNewLine & ex.Message & vbNewLine & "Position #" & CStr(T1Mode), MsgBoxStyle.Critical, "Error")
                End Try
            Case 167
                Try
                    If ESPd.CodeReturn = 7 Then
                        T1Mode = 168
                        T1Tick = 0
                        ESPd.CodeReturn = 0
                        F1.SP1.Write(StrDSS6, 0, StrDSS6.Length)
                    ElseIf T1Tick > 350 Then
                        If ESPSetErrors() Then
                            MSGErrorOut()
                        End If
                    End If
                Catch ex As Exception
                    T1Mode = 0
                    MsgBox("Error connected" & vbNewLine & ex.Message & vbNewLine & "Position #" & CStr(T1Mode), MsgBoxStyle.Critical, "Error")
                End Try
            Case 168
                Try
                    If ESPd.CodeReturn = 6 Then
                        T1Mode = 169
                        T1Tick = 0
                        ESPd.CodeReturn = 0
                        F1.SP1.Write(StrDSS7, 0, StrDSS7.Length)
                    ElseIf T1Tick > 350 Then
                        If ESPSetErrors() Then
                            MSGErrorOut()
                        End If
                    End If
                Catch ex As Exception
                    T1Mode = 0
                    MsgBox("Error connected" & vbNewLine & ex.Message & vbNewLine & "Position #" & CStr(T1Mode), MsgBoxStyle.Critical, "Error")
                End Try
            Case 169
                Try
                    ' Needs both code 15 and more than 15 ticks since StrDSS7 was sent before SP1
                    ' switches to 3000000.
                    If ESPd.CodeReturn = 15 And T1Tick > 15 Then
                        T1Mode = 170
                        T1Tick = 0
                        ESPd.CodeReturn = 0
                        F1.SP1.BaudRate = 3000000
                    ElseIf T1Tick > 350 Then
                        If ESPSetErrors() Then
                            MSGErrorOut()
                        End If
                    End If
                Catch ex As Exception
                    T1Mode = 0
                    MsgBox("Error connected" & vbNewLine & ex.Message & vbNewLine & "Position #" & CStr(T1Mode), MsgBoxStyle.Critical, "Error")
                End Try
            Case 170
                ' Waits more than 8 ticks at the new rate before the upload in state 12.
                If T1Tick > 8 Then T1Mode = 12


        End Select
    End Sub


End Module
