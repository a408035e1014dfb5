''' <summary>
''' Prepared request frames for the ROM loader, each one whole frame already escaped: C0, 00,
''' command, length low, length high, four checksum bytes, payload, C0.
''' StrDSS1 to StrDSS6 load a program into the module's RAM. That RAM program is not this
''' project's and can't be had: its data here is a blank placeholder (48 zero bytes), so the
''' frames only carry the loader's requests and sizes.
''' </summary>
Module M6
    ''' <summary>
    ''' Set in TimerFunct case 2 when the 3,000,000 baud path (ComBAUD index 6) is chosen.
    ''' </summary>
    Friend BAUD3000 As Boolean

    ' Sync (command 8): the same 46 bytes as each frame of ESP_Sinchro_init.
    Friend MessESPP01 As Byte() = { &HC0, &H00, &H08, &H24, &H00, &H00, &H00, &H00, &H00, &H07, &H07, &H12, &H20, &H55, &H55, &H55, _
        &H55, &H55, &H55, &H55, &H55, &H55, &H55, &H55, &H55, &H55, &H55, &H55, &H55, &H55, &H55, &H55, _
        &H55, &H55, &H55, &H55, &H55, &H55, &H55, &H55, &H55, &H55, &H55, &H55, &H55, &HC0 }

    ' READ_REG (command &H0A), answered with code 10: registers &H3FF00050 to &H3FF0007C.
    Friend MessESP0200 As Byte() = { &HC0, &H00, &H0A, &H04, &H00, &H00, &H00, &H00, &H00, &H50, &H00, &HF0, &H3F, &HC0 }
    Friend MessESP0201 As Byte() = { &HC0, &H00, &H0A, &H04, &H00, &H00, &H00, &H00, &H00, &H54, &H00, &HF0, &H3F, &HC0 }
    Friend MessESP0202 As Byte() = { &HC0, &H00, &H0A, &H04, &H00, &H00, &H00, &H00, &H00, &H58, &H00, &HF0, &H3F, &HC0 }
    Friend MessESP0203 As Byte() = { &HC0, &H00, &H0A, &H04, &H00, &H00, &H00, &H00, &H00, &H5C, &H00, &HF0, &H3F, &HC0 }
    Friend MessESP0204 As Byte() = { &HC0, &H00, &H0A, &H04, &H00, &H00, &H00, &H00, &H00, &H60, &H00, &HF0, &H3F, &HC0 }
    Friend MessESP0205 As Byte() = { &HC0, &H00, &H0A, &H04, &H00, &H00, &H00, &H00, &H00, &H64, &H00, &HF0, &H3F, &HC0 }
    Friend MessESP0206 As Byte() = { &HC0, &H00, &H0A, &H04, &H00, &H00, &H00, &H00, &H00, &H68, &H00, &HF0, &H3F, &HC0 }
    Friend MessESP0207 As Byte() = { &HC0, &H00, &H0A, &H04, &H00, &H00, &H00, &H00, &H00, &H6C, &H00, &HF0, &H3F, &HC0 }
    Friend MessESP0208 As Byte() = { &HC0, &H00, &H0A, &H04, &H00, &H00, &H00, &H00, &H00, &H70, &H00, &HF0, &H3F, &HC0 }
    Friend MessESP0209 As Byte() = { &HC0, &H00, &H0A, &H04, &H00, &H00, &H00, &H00, &H00, &H74, &H00, &HF0, &H3F, &HC0 }
    Friend MessESP0210 As Byte() = { &HC0, &H00, &H0A, &H04, &H00, &H00, &H00, &H00, &H00, &H78, &H00, &HF0, &H3F, &HC0 }
    Friend MessESP0211 As Byte() = { &HC0, &H00, &H0A, &H04, &H00, &H00, &H00, &H00, &H00, &H7C, &H00, &HF0, &H3F, &HC0 }

    ' MEM_BEGIN (5: size, blocks, block size, address), two MEM_DATA (7: size, sequence, 0, 0,
    ' data; checksum &HEF Xor the data), MEM_BEGIN, MEM_DATA, MEM_END (6: flag, entry).
    Friend StrDSS1 As Byte() = { &HC0, &H00, &H05, &H10, &H00, &H00, &H00, &H00, &H00, &H20, &H00, &H00, &H00, &H02, &H00, &H00, _
        &H00, &H10, &H00, &H00, &H00, &H00, &H00, &H10, &H40, &HC0 }
    Friend StrDSS2 As Byte() = { &HC0, &H00, &H07, &H20, &H00, &HEF, &H00, &H00, &H00, &H10, &H00, &H00, &H00, &H00, &H00, &H00, _
        &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, _
        &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &HC0 }
    Friend StrDSS3 As Byte() = { &HC0, &H00, &H07, &H20, &H00, &HEF, &H00, &H00, &H00, &H10, &H00, &H00, &H00, &H01, &H00, &H00, _
        &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, _
        &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &HC0 }
    Friend StrDSS4 As Byte() = { &HC0, &H00, &H05, &H10, &H00, &H00, &H00, &H00, &H00, &H10, &H00, &H00, &H00, &H01, &H00, &H00, _
        &H00, &H10, &H00, &H00, &H00, &H00, &H80, &HFE, &H3F, &HC0 }
    Friend StrDSS5 As Byte() = { &HC0, &H00, &H07, &H20, &H00, &HEF, &H00, &H00, &H00, &H10, &H00, &H00, &H00, &H00, &H00, &H00, _
        &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, _
        &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &HC0 }
    Friend StrDSS6 As Byte() = { &HC0, &H00, &H06, &H08, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H10, _
        &H40, &HC0 }

    ' CHANGE_BAUDRATE (&H0F: new rate, old rate 115200): 3000000, then 115200, 230400, 460800, 921600.
    Friend StrDSS7 As Byte() = { &HC0, &H00, &H0F, &H08, &H00, &H00, &H00, &H00, &H00, &HDB, &HDC, &HC6, &H2D, &H00, &H00, &HC2, _
        &H01, &H00, &HC0 }
    Friend StrDSS8 As Byte() = { &HC0, &H00, &H0F, &H08, &H00, &H00, &H00, &H00, &H00, &H00, &HC2, &H01, &H00, &H00, &HC2, &H01, _
        &H00, &HC0 }
    Friend StrDSS9 As Byte() = { &HC0, &H00, &H0F, &H08, &H00, &H00, &H00, &H00, &H00, &H00, &H84, &H03, &H00, &H00, &HC2, &H01, _
        &H00, &HC0 }
    Friend StrDSS10 As Byte() = { &HC0, &H00, &H0F, &H08, &H00, &H00, &H00, &H00, &H00, &H00, &H08, &H07, &H00, &H00, &HC2, &H01, _
        &H00, &HC0 }
    Friend StrDSS11 As Byte() = { &HC0, &H00, &H0F, &H08, &H00, &H00, &H00, &H00, &H00, &H00, &H10, &H0E, &H00, &H00, &HC2, &H01, _
        &H00, &HC0 }

    ' WRITE_REG (9: address, value, mask, delay), then SPI_SET_PARAMS (&H0B).
    Friend StrDSSP1 As Byte() = { &HC0, &H00, &H09, &H10, &H00, &H00, &H00, &H00, &H00, &H00, &H02, &H00, &H60, &H00, &H00, &H00, _
        &H00, &HFF, &HFF, &HFF, &HFF, &H00, &H00, &H00, &H00, &HC0 }
    Friend StrDSSP2 As Byte() = { &HC0, &H00, &H09, &H10, &H00, &H00, &H00, &H00, &H00, &H04, &H02, &H00, &H60, &H00, &H00, &H00, _
        &H00, &HFF, &HFF, &HFF, &HFF, &H00, &H00, &H00, &H00, &HC0 }
    Friend StrDSSP3 As Byte() = { &HC0, &H00, &H09, &H10, &H00, &H00, &H00, &H00, &H00, &H08, &H02, &H00, &H60, &H00, &H00, &H00, _
        &H00, &HFF, &HFF, &HFF, &HFF, &H00, &H00, &H00, &H00, &HC0 }
    Friend StrDSSP4 As Byte() = { &HC0, &H00, &H09, &H10, &H00, &H00, &H00, &H00, &H00, &H0C, &H02, &H00, &H60, &H00, &H00, &H00, _
        &H00, &HFF, &HFF, &HFF, &HFF, &H00, &H00, &H00, &H00, &HC0 }
    Friend StrDSSP5 As Byte() = { &HC0, &H00, &H09, &H10, &H00, &H00, &H00, &H00, &H00, &H10, &H02, &H00, &H60, &H00, &H00, &H00, _
        &H00, &HFF, &HFF, &HFF, &HFF, &H00, &H00, &H00, &H00, &HC0 }
    Friend StrDSSP6 As Byte() = { &HC0, &H00, &H09, &H10, &H00, &H00, &H00, &H00, &H00, &H14, &H02, &H00, &H60, &H00, &H00, &H00, _
        &H00, &HFF, &HFF, &HFF, &HFF, &H00, &H00, &H00, &H00, &HC0 }
    Friend StrDSSP7 As Byte() = { &HC0, &H00, &H09, &H10, &H00, &H00, &H00, &H00, &H00, &H18, &H02, &H00, &H60, &H00, &H00, &H00, _
        &H00, &HFF, &HFF, &HFF, &HFF, &H00, &H00, &H00, &H00, &HC0 }
    Friend StrDSSP8 As Byte() = { &HC0, &H00, &H0B, &H18, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H00, &H40, _
        &H00, &H00, &H00, &H01, &H00, &H00, &H10, &H00, &H00, &H00, &H01, &H00, &H00, &HFF, &HFF, &H00, _
        &H00, &HC0 }
End Module
