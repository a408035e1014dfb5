' Keeps the program's settings in conf.dd beside the executable, one key===value=== line per
' setting, with lines starting with // ignored. SaveConfFile rebuilds the whole file from the
' current controls and ESPd.OpenFile. LoadConfFile reads the file back line by line and pushes
' each value into its control. Both swallow every exception, so a missing or damaged file leaves
' whatever was already set, and saving writes nothing until SetStart is True.
Imports System.IO

Module M4
    '//работа с файлом настроек
    Public SetStart As Boolean = False
    ''' <summary>
    ''' Settings are applied in file order. SaveConfFile writes RememberFile before File, so the
    ''' File line sees the checkbox state loaded from the same file; a hand-edited file with File
    ''' first uses the checkbox's earlier state.
    ''' </summary>
    Sub LoadConfFile()
        Try
            Dim sFile As String = Application.StartupPath & "\conf.dd"
            Dim LinesOfText() As String = IO.File.ReadAllLines(sFile)
            For i As Integer = 0 To LinesOfText.Count - 1
                If (Microsoft.VisualBasic.Mid(LinesOfText(i), 1, 2) = "//") = False Then
                    Dim S1() As String
                    ' The limit of 3 parts matches the saved form: "BAUD===3===" splits into
                    ' "BAUD", "3" and "", while a line without the closing === gives 2 parts and
                    ' is skipped. A value holding === is cut at its first one.
                    S1 = Split(LinesOfText(i), "===", 3)
                    If S1.Length = 3 Then
                        Select Case S1(0)
                            Case "File"
                                ' "0" is what SaveConfFile writes when no file was open, so it
                                ' means there is nothing to reopen.
                                If F1.ChRememberFile.Checked And (S1(1) <> "0") Then
                                    ' Only a result of -1 from ESPOpenFile makes the path become
                                    ' ESPd.OpenFile.
                                    If ESPOpenFile(S1(1), True) = -1 Then
                                        ESPd.OpenFile = S1(1)
                                        If Len(S1(1)) < 36 Then
                                            F1.LSelFile.Text = S1(1)
                                        Else
                                            ' Long paths show only their last 36 characters: for a
                                            ' 50-character path Mid starts at 50 - 35 = 15 and
                                            ' takes characters 15 to 50.
                                            F1.LSelFile.Text = Mid(S1(1), Len(S1(1)) - 35, 36)
                                        End If
                                    Else
                                        MsgBox("Open file is not correct", MsgBoxStyle.Critical, "Warning!")
                                    End If
                                End If
                            Case "COMPort"
                                If F1.SP1.IsOpen = False Then
                                    ' Indices are stored as text; a non-numeric value throws and
                                    ' ends loading. An index that names no port in the list, -1
                                    ' (none chosen) or one past it (a port that is gone), keeps the
                                    ' current choice.
                                    If CInt(S1(1)) >= 0 And CInt(S1(1)) < F1.ComPort.Items.Count Then F1.ComPort.SelectedIndex = S1(1)
                                    ' This runs even when the index was not applied, so the port
                                    ' name follows whatever is selected; with nothing selected,
                                    ' SelectedItem is Nothing and ToString throws, ending loading.
                                    F1.SP1.PortName = F1.ComPort.SelectedItem.ToString
                                End If
                            Case "RememberFile"
                                If S1(1) = "1" Then
                                    F1.ChRememberFile.Checked = True
                                Else
                                    F1.ChRememberFile.Checked = False
                                End If
                            Case "Single"
                                If S1(1) = "1" Then
                                    F1.ChSingle.Checked = True
                                Else
                                    F1.ChSingle.Checked = False
                                End If
                            Case "BAUD"
                                ' The string converts to an index implicitly; a non-number or an
                                ' index beyond the list throws here, and the lines after it are
                                ' not applied.
                                F1.ComBAUD.SelectedIndex = S1(1)
                            Case "FlashSize"
                                F1.ComboFlashSize.SelectedIndex = S1(1)
                            Case "FlashSpeed"
                                F1.ComboFlashSpeed.SelectedIndex = S1(1)
                            Case "TerminalList"
                                F21.CBox1.SelectedIndex = S1(1)
                            Case "TerminalString"
                                ' In SaveConfFile's order this comes after TerminalList, so the
                                ' saved text replaces the text picked by the index.
                                F21.CBox1.Text = S1(1)
                            Case "AutoProgSet"

                                If S1(1) = "1" Then
                                    F1.ChProgSet.Checked = True
                                Else
                                    F1.ChProgSet.Checked = False
                                End If

                        End Select
                    End If

                End If

            Next
        Catch ex As Exception

        End Try
    End Sub
    Sub SaveConfFile()

        If SetStart = True Then
            Try
                Dim sFile As String = Application.StartupPath & "\conf.dd"
                ' The text is built whole and written in one call that replaces the old file.
                Dim SSetings As String = "//ZALRETRO Research Configuration File" & vbCrLf

                SSetings = SSetings & "//http://updates.example" & vbCrLf
                SSetings = SSetings & "//ESP programmer from ZALRETRO Research, 2020" & vbCrLf

                ' Lists are saved by index, -1 when nothing is selected; LoadConfFile checks the
                ' range only for COMPort.
                SSetings = SSetings & "COMPort===" & F1.ComPort.SelectedIndex & "===" & vbCrLf
                SSetings = SSetings & "BAUD===" & F1.ComBAUD.SelectedIndex & "===" & vbCrLf
                SSetings = SSetings & "FlashSize===" & F1.ComboFlashSize.SelectedIndex & "===" & vbCrLf
                SSetings = SSetings & "FlashSpeed===" & F1.ComboFlashSpeed.SelectedIndex & "===" & vbCrLf
                SSetings = SSetings & "TerminalList===" & F21.CBox1.SelectedIndex & "===" & vbCrLf
                ' The text is saved raw, so a line break in it splits the entry on reload.
                SSetings = SSetings & "TerminalString===" & F21.CBox1.Text & "===" & vbCrLf

                Dim TMP As String = "0"
                If F1.ChRememberFile.Checked = True Then
                    TMP = "1"
                End If
                SSetings = SSetings & "RememberFile===" & TMP & "===" & vbCrLf

                TMP = "0"
                If F1.ChSingle.Checked = True Then
                    TMP = "1"
                End If
                SSetings = SSetings & "Single===" & TMP & "===" & vbCrLf

                ' An empty path is saved as 0, the marker LoadConfFile reads as no file.
                If ESPd.OpenFile <> "" Then
                    SSetings = SSetings & "File===" & ESPd.OpenFile & "===" & vbCrLf
                Else
                    SSetings = SSetings & "File===0===" & vbCrLf
                End If

                If F1.ChProgSet.Checked = True Then
                    SSetings = SSetings & "AutoProgSet===1===" & vbCrLf
                Else
                    SSetings = SSetings & "AutoProgSet===0===" & vbCrLf

                End If

                SSetings = SSetings & "//updating  http://updates.example/esp" & vbCrLf
                SSetings = SSetings & "//" & vbCrLf
                SSetings = SSetings & "//" & vbCrLf
                SSetings = SSetings & "//" & vbCrLf
                SSetings = SSetings & "//END" & vbCrLf


                System.IO.File.WriteAllText(sFile, SSetings)
            Catch ex As Exception

            End Try

        End If


    End Sub
End Module
