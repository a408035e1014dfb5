' Writes a file's bytes to flash over the serial port F1.SP1. ESPWriting checks the port and the
' chosen file, loads the file into ESPd.Data, patches two header bytes from the form's lists,
' pulses DTR and RTS and waits for ESPd.Init. StartThreadData starts a background thread. On that
' thread, the GetThreadData state machine sends a start frame and then the data block by block.
' Each step waits on ESPd.CodeReturn, times out on T1Tick, and can sync again for another write.
' FormFact01 and FormFact02 turn a text hex dump into Visual Basic array declarations.
Imports System.IO
Imports System
Imports System.Threading
Module M5
    Friend ThreadStatus As Boolean
    ''' <summary>
    ''' A Thread can be started only once, so StartThreadData makes a new one for each write.
    ''' </summary>
    Private gData As Thread
    ''' <summary>
    ''' The F1 of the thread that called StartThreadData. Default form instances belong to the
    ''' thread that uses them, so the worker runs each step on this form's thread.
    ''' </summary>
    Private gForm As F1
    Private Delegate Sub d_getText(ByVal t As String)
    ''' <summary>
    ''' gForm is captured on the caller's thread before the worker starts, since the worker reaches
    ''' the form only through it; IsBackground lets the process end while the loop still runs.
    ''' </summary>
    Sub StartThreadData()
        gForm = F1
        gData = New Thread(AddressOf GetThreadData)
        gData.IsBackground = True
        M5.ThreadStatus = True
        gData.Start()
    End Sub
    ''' <summary>
    ''' State machine for the write. It runs until ThreadStatus is set False, each step on F1's own
    ''' thread (the forms, the port and the message boxes are that thread's), calls
    ''' Application.DoEvents on every pass, and always returns Nothing.
    ''' </summary>
    Function GetThreadData()
        ' The state and Remainder are locals captured by the lambda, so they persist from one
        ' Invoke to the next; each Invoke blocks the worker until its step has run.
        Dim themodeThread As Integer = 0

        Dim Remainder As UInt16
        M5.ThreadStatus = True

        Do While M5.ThreadStatus = True
            gForm.Invoke(Sub()
            Select Case themodeThread
                Case 0

                    ' State 0 sets the block size, block count, F1.PB's range and the counters,
                    ' then moves to state 1. State 4 also returns here after a failed block, so
                    ' that failure restarts the whole write.
                    ESPd.DataSize = ESPd.Data.Length
                    F1.Status.Text = "Status: Writing FLASH"
                    ESPd.Data1Block = BLOCKSIZE_FLASH
                    ' BlockCount counts whole 1024-byte blocks plus one for a partial tail: 2148
                    ' bytes gives 2148 \ 1024 = 2, remainder 100, so 3 blocks.
                    ESPd.BlockCount = ESPd.DataSize \ ESPd.Data1Block
                    Remainder = ESPd.DataSize Mod ESPd.Data1Block
                    If Remainder > 0 Then
                        ESPd.BlockCount = ESPd.BlockCount + 1
                    End If
                    themodeThread = 1
                    ESPd.Errors = 0
                    F1.PB.Maximum = ESPd.BlockCount
                    F1.PB.Minimum = 0
                    F1.PB.Value = 0

                    ESPd.DataOffset = 0
                    ESPd.BlockNumber = 0
                Case 1
                    ' State 1 builds the 26-byte start frame, whose fixed bytes are sent as they
                    ' stand, and passes it through ReCoderByte before writing.
                    Dim aa(25) As Byte
                    aa(0) = 192
                    aa(1) = 0
                    aa(2) = 2
                    aa(3) = 16
                    aa(4) = 0
                    aa(5) = 120
                    aa(6) = 1
                    aa(7) = 58
                    aa(8) = 0
                    ' Bytes 9 to 20 carry DataSize, BlockCount and Data1Block as 32-bit
                    ' little-endian values; a DataSize of 2148 gives 100, 8, 0, 0.
                    aa(9) = ESPd.DataSize >> 0 And 255
                    aa(10) = ESPd.DataSize >> 8 And 255
                    aa(11) = ESPd.DataSize >> 16 And 255
                    aa(12) = ESPd.DataSize >> 24 And 255
                    aa(13) = ESPd.BlockCount >> 0 And 255
                    aa(14) = ESPd.BlockCount >> 8 And 255
                    aa(15) = ESPd.BlockCount >> 16 And 255
                    aa(16) = ESPd.BlockCount >> 24 And 255
                    aa(17) = ESPd.Data1Block >> 0 And 255
                    aa(18) = ESPd.Data1Block >> 8 And 255
                    aa(19) = ESPd.Data1Block >> 16 And 255
                    aa(20) = ESPd.Data1Block >> 24 And 255
                    aa(21) = 0
                    aa(22) = 0
                    aa(23) = 0
                    aa(24) = 0
                    aa(25) = 192
                    themodeThread = 2
                    ' T1Tick and CodeReturn are cleared before the write, so the reply and the
                    ' timeout in state 2 count from this frame.
                    T1Tick = 0
                    ESPd.CodeReturn = 0
                    aa = ReCoderByte(aa)
                    F1.SP1.Write(aa, 0, aa.Length)
                Case 2
                    ' State 2 waits for CodeReturn 2. Past 350 ticks, ESPSetErrors decides: True
                    ' stops the loop and reports the block number. False leaves the state at 2
                    ' with T1Tick unchanged, so the check repeats on the next pass.
                    If ESPd.CodeReturn = 2 Then
                        ESPd.Errors = 0
                        themodeThread = 3
                    Else
                        If T1Tick > 350 Then

                            If ESPSetErrors() Then
                                M5.ThreadStatus = False
                                MsgBox("Programing as failed. Number block: " & ESPd.BlockNumber, MsgBoxStyle.Critical, "Warning!")
                            End If
                        End If
                    End If
                Case 3
                    ' State 3 clears the reply and timer, sends the block at DataOffset through
                    ' ESPGetFlash and keeps its result in DataBoolEnd; state 4 then waits for
                    ' CodeReturn 3.
                    T1Tick = 0
                    ESPd.CodeReturn = 0
                    ESPd.DataBoolEnd = ESPGetFlash()

                    themodeThread = 4
                Case 4
                    If ESPd.CodeReturn = 3 Then
                        ESPd.Errors = 0
                        ' Worked: 2148 bytes in 1024-byte blocks. The first two acks move the
                        ' offset to 1024 and 2048. On the third, 3072 passes 2148, so Data1Block
                        ' becomes 100, the offset stays at 2048, and BlockNumber reaches the count
                        ' of 3.
                        Dim NextBlock As UInt32 = ESPd.DataOffset + ESPd.Data1Block
                        If NextBlock > ESPd.DataSize Then
                            ESPd.Data1Block = ESPd.DataSize - ESPd.DataOffset
                        Else
                            ESPd.DataOffset = ESPd.DataOffset + ESPd.Data1Block
                        End If
                        themodeThread = 3
                        ESPd.BlockNumber += 1
                        ' The write is finished once BlockNumber reaches BlockCount.
                        If ESPd.BlockNumber = ESPd.BlockCount Then
                            themodeThread = 5
                        End If
                        F1.PB.Value = ESPd.BlockNumber
                    Else
                        ' On timeout, True from ESPSetErrors restarts at state 0; False resends
                        ' the same block, since DataOffset has not moved.
                        If T1Tick > 350 Then
                            If ESPSetErrors() Then
                                themodeThread = 0
                                MsgBox("Programing as failed", MsgBoxStyle.Critical, "Warning!")
                            Else
                                themodeThread = 3
                            End If
                        End If
                    End If
                Case 5
                    ' With ChSingle ticked the loop keeps running into the sync states 10 to 12;
                    ' otherwise it ends and resets the button and status.
                    If F1.ChSingle.Checked Then
                        themodeThread = 10
                        F1.PB.Value = 0
                    Else
                        M5.ThreadStatus = False
                        MsgBox("Programing complite", MsgBoxStyle.OkOnly, "Flash prog")
                        F1.Button7.Text = "Start"
                        F1.Status.Text = "Status: Writing complete"
                    End If
                Case 10
                    themodeThread = 11
                    T1Tick = 0
                    F1.Status.Text = "Status: Waiting module"
                    ' Init is cleared before the sync frame goes out, so state 11 sees only a
                    ' fresh reply.
                    ESPd.Init = False
                    Dim aa As Byte() = ESP_Sinchro_init()
                    F1.SP1.Write(aa, 0, aa.Length)


                Case 11
                    ' Init with CountInit above 3 leads to state 12, a 200-tick pause and a new
                    ' sync. Init with a lower count, or no reply within 100 ticks, starts a new
                    ' write at state 0.
                    If ESPd.Init = True Then
                        If ESPd.CountInit > 3 Then
                            themodeThread = 12
                            T1Retries = 0
                            T1Tick = 0

                        Else
                            themodeThread = 0
                        End If
                    Else
                        If T1Tick > 100 Then
                            themodeThread = 0
                        End If
                    End If
                Case 12
                    If T1Tick > 200 Then
                        themodeThread = 10
                        T1Tick = 0
                    End If


            End Select
            End Sub)
            Application.DoEvents()
        Loop
        Return Nothing
    End Function

    ''' <summary>
    ''' Each failed check shows a message and returns; only the missing-file case also sets T1Mode
    ''' back to 0.
    ''' </summary>
    Sub ESPWriting()
        F1.PB.Value = 0
        F1.Status.Text = "Status: Ready"
        T1Tick = 0
        T1Retries = 0
        T1Mode = 2

        T1Tick = 0
        F1.Status.Text = "Status: Initialization"
        T1Retries = 0
        ESPd.Init = False
        ESPd.CountInit = 0
        If F1.SP1.IsOpen = False Then
            MsgBox("COM port is closed", MsgBoxStyle.Critical, "Error")
            Exit Sub
        End If
        If ESPd.OpenFile = "" Then
            T1Mode = 0
            MsgBox("File not open", MsgBoxStyle.Critical, "Error")
            Exit Sub
        End If
        Try
            ESPd.Data = System.IO.File.ReadAllBytes(ESPd.OpenFile)
            ' Files under 100 or over 4,200,000 bytes are refused, and ESPOpenFile must then
            ' return -1.
            If (ESPd.Data.Length < 100) Or (ESPd.Data.Length > 4200000) Then
                MsgBox("Loading file is not correct. Lenght file error.", MsgBoxStyle.Critical, "Warning!")
                Exit Sub
            End If
            If ESPOpenFile(ESPd.OpenFile, True) <> -1 Then
                MsgBox("Loading file is not correct. Error data.", MsgBoxStyle.Critical, "Warning!")
                Exit Sub
            End If

            ' The patches change only the array in memory, not the file on disk. Byte 2 takes the
            ' ComboSPIWM index 0 to 4 as is; any other index keeps the file's value.
            Select Case F1.ComboSPIWM.SelectedIndex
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
            ' Byte 3 is rebuilt with the size index times 16 in the high bits, 0 for any other
            ' index, and the speed index ORs the low bits. Size index 2 with speed index 3 gives
            ' 32 Or 15 = 47, while speed index 4 adds nothing.
            Select Case F1.ComboFlashSize.SelectedIndex
                Case 0
                    ESPd.Data(3) = 0
                Case 1
                    ESPd.Data(3) = 16
                Case 2
                    ESPd.Data(3) = 32
                Case 3
                    ESPd.Data(3) = 48
                Case 4
                    ESPd.Data(3) = 64
                Case 5
                    ESPd.Data(3) = 80
                Case Else
                    ESPd.Data(3) = 0
            End Select
            Select Case F1.ComboFlashSpeed.SelectedIndex
                Case 0
                    ESPd.Data(3) = ESPd.Data(3) Or 0 '40MHz
                Case 1
                    ESPd.Data(3) = ESPd.Data(3) Or 1 '26MHz
                Case 2
                    ESPd.Data(3) = ESPd.Data(3) Or 2 '20MHz
                Case 3
                    ESPd.Data(3) = ESPd.Data(3) Or 15 '80MHz
                Case 4

            End Select
        Catch ex As Exception
            MsgBox("Error open file" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "Error")
            Exit Sub
        End Try

        ' The pins go RTS alone, then DTR alone, each held 50 ms by Thread.Sleep on the calling
        ' thread, and end with both low.
        F1.SP1.DtrEnable = False
        F1.SP1.RtsEnable = False
        F1.Button7.Text = "Stop"

        ESPd.DataOffset = 0
        T1Retries = 0
        Thread.Sleep(50)
        F1.SP1.DtrEnable = False
        F1.SP1.RtsEnable = True
        Thread.Sleep(50)
        F1.SP1.DtrEnable = True
        F1.SP1.RtsEnable = False
        Thread.Sleep(50)
        F1.SP1.DtrEnable = False
        F1.SP1.RtsEnable = False
        T1Tick = 0
        F1.Status.Text = "Status: Sinchronization"
        Dim aa As Byte() = ESP_Sinchro_init()
        ' Waits for ESPd.Init to be set elsewhere, calling DoEvents on each pass, and reports
        ' failure once T1Tick passes 100.
        While (ESPd.Init = False)

            If T1Tick > 100 Then
                MsgBox("Initialisation failed", MsgBoxStyle.Critical, "Error")
                Exit Sub
            End If
            Application.DoEvents()
        End While


    End Sub
    ''' <summary>
    ''' Lines starting with a space are data. Any run of other lines closes the current array and
    ''' opens the next of StrDSS1, StrDSS2 and so on.
    ''' </summary>
    Sub FormFact01()
        Try
            With F1
                If .OFD.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Dim LinesOfText() As String = IO.File.ReadAllLines(.OFD.FileName)
                    Dim aa As String = ""
                    Dim StrN As Integer = 1
                    Dim F As Boolean = False

                    For i As Integer = 0 To LinesOfText.Length - 1
                        ' Only the first 49 characters count. With spaces removed, each character
                        ' pair becomes one item, so " c0 00 08" gives " &Hc0, &H00, &H08, _", and
                        ' an odd last character is dropped.
                        If (Microsoft.VisualBasic.Mid(LinesOfText(i), 1, 1) = " ") Then
                            Dim S1 As String
                            S1 = Microsoft.VisualBasic.Mid(LinesOfText(i), 1, 49)
                            S1 = Replace(S1, " ", "", 1, -1, CompareMethod.Text)
                            Dim S2 As String = ""
                            For j As Integer = 1 To Len(S1) - 1 Step 2
                                S2 = S2 & " &H" & Microsoft.VisualBasic.Mid(S1, j, 2) & ","
                            Next

                            S1 = S2 & " _"


                            aa = aa & S1 & vbCrLf
                            F = False
                        Else
                            ' F makes a run of several non-data lines open just one array.
                            If F = False Then
                                F = True
                                If aa = "" Then
                                    aa = aa & vbCrLf & "Friend StrDSS" & StrN & " As Byte() = { "
                                Else
                                    StrN += 1
                                    ' The array ends at its last item: the comma and " _" after it go.
                                    aa = aa.TrimEnd((" _" & vbCrLf).ToCharArray()).TrimEnd(","c) & " } " & vbCrLf & "Friend StrDSS" & StrN & " As Byte() = { "
                                End If
                            End If

                        End If

                    Next
                    ' The last array is closed the same way.
                    If aa <> "" Then aa = aa.TrimEnd((" _" & vbCrLf).ToCharArray()).TrimEnd(","c) & " }" & vbCrLf
                    If .SFD.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        IO.File.WriteAllText(.SFD.FileName, aa)

                    End If
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Builds one Byte(,) named MessESP from the same dump format, with each group of data lines as
    ''' a row ending in an extra 0 item; the text goes to Tx1 and is saved with .txt added.
    ''' </summary>
    Sub FormFact02()
        Try
            With F1

                If .OFD.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Dim LinesOfText() As String = IO.File.ReadAllLines(.OFD.FileName)
                    Dim aa As String = "Friend MessESP as Byte(,) = { _" & vbCrLf & "{"
                    Dim StrN As Integer = 1
                    ' F starts True, so non-data lines before the first data do not close the row
                    ' that the prefix already opened.
                    Dim F As Boolean = True

                    For i As Integer = 0 To LinesOfText.Length - 1
                        If (Microsoft.VisualBasic.Mid(LinesOfText(i), 1, 1) = " ") Then
                            Dim S1 As String
                            S1 = Microsoft.VisualBasic.Mid(LinesOfText(i), 1, 49)
                            S1 = Replace(S1, " ", "", 1, -1, CompareMethod.Text)
                            Dim S2 As String = ""
                            For j As Integer = 1 To Len(S1) - 1 Step 2
                                S2 = S2 & " &H" & Microsoft.VisualBasic.Mid(S1, j, 2) & ","
                            Next

                            S1 = S2 & " _"


                            aa = aa & S1 & vbCrLf
                            F = False
                        Else
                            If F = False Then
                                F = True
                                If aa = "" Then

                                Else
                                    StrN += 1
                                    aa = aa & " 0 }, _ " & vbCrLf & "{"
                                End If
                            End If

                        End If

                    Next
                    ' The last row gets its 0 item and brace, then the outer brace closes.
                    aa = aa & " 0 } _" & vbCrLf & "}"
                    F1.Tx1.Text = aa
                    If .SFD.ShowDialog = Windows.Forms.DialogResult.OK Then
                        IO.File.WriteAllText(.SFD.FileName & ".txt", aa)
                    End If
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
End Module
