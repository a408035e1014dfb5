' Sends an image held in ESPd.Data block by block as framed messages, and decodes the replies,
' with all transfer state kept in the module-level ESPd. ESPGetFlash takes the current block from
' ESPd.Data and puts a 16-byte header in front of it. ESPGetData then adds the frame header and
' XOR checksum, SLIP-escapes the body and returns the frame, which ESPGetFlash writes with
' F1.SP1.Write. ESPDataDecode takes one reply at a time and records accepted sync replies in Init
' and CountInit, and successful command replies in CodeReturn. ESPSetErrors counts failures and
' reports once there are more than five; any counted failure also turns on the frame hex dump in
' ESPGetFlash. Nothing in the module advances DataOffset or BlockNumber, so they must be set
' before each ESPGetFlash call.
Imports System.IO

Module M2
    Public UART As UART_DATA
    ''' <summary>
    ''' The one shared transfer state for every method below. It is a module-level Structure, so it
    ''' is a value type: its fields must be assigned through ESPd itself, because changes made to a
    ''' local copy never reach it.
    ''' </summary>
    Public ESPd As ESP_DATA


    Structure UART_DATA
        Dim Len As Integer
        Dim Count As Integer
        Dim Bytes() As Byte
        Dim StatusRec As Boolean
        Dim EscapeReceived As Boolean
    End Structure

    ''' <summary>
    ''' ESPGetFlash reads Data, DataSize, DataOffset, Data1Block and BlockNumber as the current
    ''' block and writes TransData. ESPDataDecode sets Init, CountInit and CodeReturn, and
    ''' ESPSetErrors owns Errors. The UInt32 fields are written low byte first into each block
    ''' header.
    ''' </summary>
    Structure ESP_DATA
        Public Command As Byte          '<- 0 - Stop; 1 - Write
        Public Data() As Byte           '<- Data
        Public DataBoolEnd As Boolean   '<- Data end transmited
        Public DataSize As UInt32       '<- files size
        Public DataOffset As UInt32     '<- Data ofset
        Public BlockCount As UInt32     '<- number of blocks to send
        Public BlockNumber As UInt32    '<- Data package 
        ''' <summary>
        ''' ESPGetFlash overwrites this with the remaining byte count when a block would run past
        ''' DataSize, and the shortened value stays here after that call.
        ''' </summary>
        Public Data1Block As UInt32     '<- byte count in one package
        Public StepAdress As UInt32     '<- address step
        Public CodeReturn As Byte       '<- command of the last reply with status 0
        Public Init As Boolean          '<- a sync reply was accepted
        Public CountInit As Int16       '<- Counter ESP init
        Public OpenFile As String       '<- Name of file to open
        ''' <summary>
        ''' Any nonzero value also makes ESPGetFlash append a hex dump of each frame it sends to
        ''' sp1tx.
        ''' </summary>
        Public Errors As UInt16         '<- timeouts counted by ESPSetErrors
        Public TransData() As Byte      '<- Transmit Data to UART
    End Structure

    Friend Const BLOCKSIZE_FLASH = 1024

    ''' <summary>
    ''' Returns ESP_Sinchro_1: 368 bytes made of eight identical 46-byte frames, each opened and
    ''' closed by &amp;HC0 as in ESPGetData. Every call builds a fresh array, so a caller may modify
    ''' the result without affecting later calls.
    ''' </summary>
    Public Function ESP_Sinchro_init() As Byte()
        Dim ESP_Sinchro_1(0 To 367) As Byte
        Dim ESP_Sinchro_2(0 To 183) As Byte
        Dim ESP_Sinchro_3(0 To 91) As Byte

        ' No byte between the two &HC0 delimiters of a frame is &HC0 or &HDB, so the frames are
        ' already in the escaped form that ESPGetData produces and can be sent as they are.
        ESP_Sinchro_1(0) = &HC0
        ESP_Sinchro_1(1) = 0
        ESP_Sinchro_1(2) = 8
        ESP_Sinchro_1(3) = &H24

        ESP_Sinchro_1(4) = 0
        ESP_Sinchro_1(5) = 0
        ESP_Sinchro_1(6) = 0
        ESP_Sinchro_1(7) = 0
        ESP_Sinchro_1(8) = 0

        ESP_Sinchro_1(9) = 7
        ESP_Sinchro_1(10) = 7

        ESP_Sinchro_1(11) = &H12
        ESP_Sinchro_1(12) = &H20

        ESP_Sinchro_1(13) = &H55
        ESP_Sinchro_1(14) = &H55
        ESP_Sinchro_1(15) = &H55
        ESP_Sinchro_1(16) = &H55
        ESP_Sinchro_1(17) = &H55
        ESP_Sinchro_1(18) = &H55
        ESP_Sinchro_1(19) = &H55
        ESP_Sinchro_1(20) = &H55
        ESP_Sinchro_1(21) = &H55
        ESP_Sinchro_1(22) = &H55
        ESP_Sinchro_1(23) = &H55
        ESP_Sinchro_1(24) = &H55
        ESP_Sinchro_1(25) = &H55
        ESP_Sinchro_1(26) = &H55
        ESP_Sinchro_1(27) = &H55
        ESP_Sinchro_1(28) = &H55
        ESP_Sinchro_1(29) = &H55
        ESP_Sinchro_1(30) = &H55
        ESP_Sinchro_1(31) = &H55
        ESP_Sinchro_1(32) = &H55
        ESP_Sinchro_1(33) = &H55
        ESP_Sinchro_1(34) = &H55
        ESP_Sinchro_1(35) = &H55
        ESP_Sinchro_1(36) = &H55
        ESP_Sinchro_1(37) = &H55
        ESP_Sinchro_1(38) = &H55
        ESP_Sinchro_1(39) = &H55
        ESP_Sinchro_1(40) = &H55
        ESP_Sinchro_1(41) = &H55
        ESP_Sinchro_1(42) = &H55
        ESP_Sinchro_1(43) = &H55
        ESP_Sinchro_1(44) = &H55
        ESP_Sinchro_1(45) = &HC0

        ESP_Sinchro_1(46) = &HC0
        ESP_Sinchro_1(47) = 0
        ESP_Sinchro_1(48) = 8
        ESP_Sinchro_1(49) = &H24

        ESP_Sinchro_1(50) = 0
        ESP_Sinchro_1(51) = 0
        ESP_Sinchro_1(52) = 0
        ESP_Sinchro_1(53) = 0
        ESP_Sinchro_1(54) = 0

        ESP_Sinchro_1(55) = 7
        ESP_Sinchro_1(56) = 7

        ESP_Sinchro_1(57) = &H12
        ESP_Sinchro_1(58) = &H20

        ESP_Sinchro_1(59) = &H55
        ESP_Sinchro_1(60) = &H55
        ESP_Sinchro_1(61) = &H55
        ESP_Sinchro_1(62) = &H55
        ESP_Sinchro_1(63) = &H55
        ESP_Sinchro_1(64) = &H55
        ESP_Sinchro_1(65) = &H55
        ESP_Sinchro_1(66) = &H55
        ESP_Sinchro_1(67) = &H55
        ESP_Sinchro_1(68) = &H55
        ESP_Sinchro_1(69) = &H55
        ESP_Sinchro_1(70) = &H55
        ESP_Sinchro_1(71) = &H55
        ESP_Sinchro_1(72) = &H55
        ESP_Sinchro_1(73) = &H55
        ESP_Sinchro_1(74) = &H55
        ESP_Sinchro_1(75) = &H55
        ESP_Sinchro_1(76) = &H55
        ESP_Sinchro_1(77) = &H55
        ESP_Sinchro_1(78) = &H55
        ESP_Sinchro_1(79) = &H55
        ESP_Sinchro_1(80) = &H55
        ESP_Sinchro_1(81) = &H55
        ESP_Sinchro_1(82) = &H55
        ESP_Sinchro_1(83) = &H55
        ESP_Sinchro_1(84) = &H55
        ESP_Sinchro_1(85) = &H55
        ESP_Sinchro_1(86) = &H55
        ESP_Sinchro_1(87) = &H55
        ESP_Sinchro_1(88) = &H55
        ESP_Sinchro_1(89) = &H55
        ESP_Sinchro_1(90) = &H55
        ESP_Sinchro_1(91) = &HC0

        ESP_Sinchro_1(92) = &HC0
        ESP_Sinchro_1(93) = 0
        ESP_Sinchro_1(94) = 8
        ESP_Sinchro_1(95) = &H24

        ESP_Sinchro_1(96) = 0
        ESP_Sinchro_1(97) = 0
        ESP_Sinchro_1(98) = 0
        ESP_Sinchro_1(99) = 0
        ESP_Sinchro_1(100) = 0

        ESP_Sinchro_1(101) = 7
        ESP_Sinchro_1(102) = 7

        ESP_Sinchro_1(103) = &H12
        ESP_Sinchro_1(104) = &H20

        ESP_Sinchro_1(105) = &H55
        ESP_Sinchro_1(106) = &H55
        ESP_Sinchro_1(107) = &H55
        ESP_Sinchro_1(108) = &H55
        ESP_Sinchro_1(109) = &H55
        ESP_Sinchro_1(110) = &H55
        ESP_Sinchro_1(111) = &H55
        ESP_Sinchro_1(112) = &H55
        ESP_Sinchro_1(113) = &H55
        ESP_Sinchro_1(114) = &H55
        ESP_Sinchro_1(115) = &H55
        ESP_Sinchro_1(116) = &H55
        ESP_Sinchro_1(117) = &H55
        ESP_Sinchro_1(118) = &H55
        ESP_Sinchro_1(119) = &H55
        ESP_Sinchro_1(120) = &H55
        ESP_Sinchro_1(121) = &H55
        ESP_Sinchro_1(122) = &H55
        ESP_Sinchro_1(123) = &H55
        ESP_Sinchro_1(124) = &H55
        ESP_Sinchro_1(125) = &H55
        ESP_Sinchro_1(126) = &H55
        ESP_Sinchro_1(127) = &H55
        ESP_Sinchro_1(128) = &H55
        ESP_Sinchro_1(129) = &H55
        ESP_Sinchro_1(130) = &H55
        ESP_Sinchro_1(131) = &H55
        ESP_Sinchro_1(132) = &H55
        ESP_Sinchro_1(133) = &H55
        ESP_Sinchro_1(134) = &H55
        ESP_Sinchro_1(135) = &H55
        ESP_Sinchro_1(136) = &H55
        ESP_Sinchro_1(137) = &HC0

        ESP_Sinchro_1(138) = &HC0
        ESP_Sinchro_1(139) = 0
        ESP_Sinchro_1(140) = 8
        ESP_Sinchro_1(141) = &H24

        ESP_Sinchro_1(142) = 0
        ESP_Sinchro_1(143) = 0
        ESP_Sinchro_1(144) = 0
        ESP_Sinchro_1(145) = 0
        ESP_Sinchro_1(146) = 0

        ESP_Sinchro_1(147) = 7
        ESP_Sinchro_1(148) = 7

        ESP_Sinchro_1(149) = &H12
        ESP_Sinchro_1(150) = &H20

        ESP_Sinchro_1(151) = &H55
        ESP_Sinchro_1(152) = &H55
        ESP_Sinchro_1(153) = &H55
        ESP_Sinchro_1(154) = &H55
        ESP_Sinchro_1(155) = &H55
        ESP_Sinchro_1(156) = &H55
        ESP_Sinchro_1(157) = &H55
        ESP_Sinchro_1(158) = &H55
        ESP_Sinchro_1(159) = &H55
        ESP_Sinchro_1(160) = &H55
        ESP_Sinchro_1(161) = &H55
        ESP_Sinchro_1(162) = &H55
        ESP_Sinchro_1(163) = &H55
        ESP_Sinchro_1(164) = &H55
        ESP_Sinchro_1(165) = &H55
        ESP_Sinchro_1(166) = &H55
        ESP_Sinchro_1(167) = &H55
        ESP_Sinchro_1(168) = &H55
        ESP_Sinchro_1(169) = &H55
        ESP_Sinchro_1(170) = &H55
        ESP_Sinchro_1(171) = &H55
        ESP_Sinchro_1(172) = &H55
        ESP_Sinchro_1(173) = &H55
        ESP_Sinchro_1(174) = &H55
        ESP_Sinchro_1(175) = &H55
        ESP_Sinchro_1(176) = &H55
        ESP_Sinchro_1(177) = &H55
        ESP_Sinchro_1(178) = &H55
        ESP_Sinchro_1(179) = &H55
        ESP_Sinchro_1(180) = &H55
        ESP_Sinchro_1(181) = &H55
        ESP_Sinchro_1(182) = &H55
        ESP_Sinchro_1(183) = &HC0

        ESP_Sinchro_1(184) = &HC0
        ESP_Sinchro_1(185) = 0
        ESP_Sinchro_1(186) = 8
        ESP_Sinchro_1(187) = &H24

        ESP_Sinchro_1(188) = 0
        ESP_Sinchro_1(189) = 0
        ESP_Sinchro_1(190) = 0
        ESP_Sinchro_1(191) = 0
        ESP_Sinchro_1(192) = 0

        ESP_Sinchro_1(193) = 7
        ESP_Sinchro_1(194) = 7

        ESP_Sinchro_1(195) = &H12
        ESP_Sinchro_1(196) = &H20

        ESP_Sinchro_1(197) = &H55
        ESP_Sinchro_1(198) = &H55
        ESP_Sinchro_1(199) = &H55
        ESP_Sinchro_1(200) = &H55
        ESP_Sinchro_1(201) = &H55
        ESP_Sinchro_1(202) = &H55
        ESP_Sinchro_1(203) = &H55
        ESP_Sinchro_1(204) = &H55
        ESP_Sinchro_1(205) = &H55
        ESP_Sinchro_1(206) = &H55
        ESP_Sinchro_1(207) = &H55
        ESP_Sinchro_1(208) = &H55
        ESP_Sinchro_1(209) = &H55
        ESP_Sinchro_1(210) = &H55
        ESP_Sinchro_1(211) = &H55
        ESP_Sinchro_1(212) = &H55
        ESP_Sinchro_1(213) = &H55
        ESP_Sinchro_1(214) = &H55
        ESP_Sinchro_1(215) = &H55
        ESP_Sinchro_1(216) = &H55
        ESP_Sinchro_1(217) = &H55
        ESP_Sinchro_1(218) = &H55
        ESP_Sinchro_1(219) = &H55
        ESP_Sinchro_1(220) = &H55
        ESP_Sinchro_1(221) = &H55
        ESP_Sinchro_1(222) = &H55
        ESP_Sinchro_1(223) = &H55
        ESP_Sinchro_1(224) = &H55
        ESP_Sinchro_1(225) = &H55
        ESP_Sinchro_1(226) = &H55
        ESP_Sinchro_1(227) = &H55
        ESP_Sinchro_1(228) = &H55
        ESP_Sinchro_1(229) = &HC0

        ESP_Sinchro_1(230) = &HC0
        ESP_Sinchro_1(231) = 0
        ESP_Sinchro_1(232) = 8
        ESP_Sinchro_1(233) = &H24

        ESP_Sinchro_1(234) = 0
        ESP_Sinchro_1(235) = 0
        ESP_Sinchro_1(236) = 0
        ESP_Sinchro_1(237) = 0
        ESP_Sinchro_1(238) = 0

        ESP_Sinchro_1(239) = 7
        ESP_Sinchro_1(240) = 7

        ESP_Sinchro_1(241) = &H12
        ESP_Sinchro_1(242) = &H20

        ESP_Sinchro_1(243) = &H55
        ESP_Sinchro_1(244) = &H55
        ESP_Sinchro_1(245) = &H55
        ESP_Sinchro_1(246) = &H55
        ESP_Sinchro_1(247) = &H55
        ESP_Sinchro_1(248) = &H55
        ESP_Sinchro_1(249) = &H55
        ESP_Sinchro_1(250) = &H55
        ESP_Sinchro_1(251) = &H55
        ESP_Sinchro_1(252) = &H55
        ESP_Sinchro_1(253) = &H55
        ESP_Sinchro_1(254) = &H55
        ESP_Sinchro_1(255) = &H55
        ESP_Sinchro_1(256) = &H55
        ESP_Sinchro_1(257) = &H55
        ESP_Sinchro_1(258) = &H55
        ESP_Sinchro_1(259) = &H55
        ESP_Sinchro_1(260) = &H55
        ESP_Sinchro_1(261) = &H55
        ESP_Sinchro_1(262) = &H55
        ESP_Sinchro_1(263) = &H55
        ESP_Sinchro_1(264) = &H55
        ESP_Sinchro_1(265) = &H55
        ESP_Sinchro_1(266) = &H55
        ESP_Sinchro_1(267) = &H55
        ESP_Sinchro_1(268) = &H55
        ESP_Sinchro_1(269) = &H55
        ESP_Sinchro_1(270) = &H55
        ESP_Sinchro_1(271) = &H55
        ESP_Sinchro_1(272) = &H55
        ESP_Sinchro_1(273) = &H55
        ESP_Sinchro_1(274) = &H55
        ESP_Sinchro_1(275) = &HC0

        ESP_Sinchro_1(276) = &HC0
        ESP_Sinchro_1(277) = 0
        ESP_Sinchro_1(278) = 8
        ESP_Sinchro_1(279) = &H24

        ESP_Sinchro_1(280) = 0
        ESP_Sinchro_1(281) = 0
        ESP_Sinchro_1(282) = 0
        ESP_Sinchro_1(283) = 0
        ESP_Sinchro_1(284) = 0

        ESP_Sinchro_1(285) = 7
        ESP_Sinchro_1(286) = 7

        ESP_Sinchro_1(287) = &H12
        ESP_Sinchro_1(288) = &H20

        ESP_Sinchro_1(289) = &H55
        ESP_Sinchro_1(290) = &H55
        ESP_Sinchro_1(291) = &H55
        ESP_Sinchro_1(292) = &H55
        ESP_Sinchro_1(293) = &H55
        ESP_Sinchro_1(294) = &H55
        ESP_Sinchro_1(295) = &H55
        ESP_Sinchro_1(296) = &H55
        ESP_Sinchro_1(297) = &H55
        ESP_Sinchro_1(298) = &H55
        ESP_Sinchro_1(299) = &H55
        ESP_Sinchro_1(300) = &H55
        ESP_Sinchro_1(301) = &H55
        ESP_Sinchro_1(302) = &H55
        ESP_Sinchro_1(303) = &H55
        ESP_Sinchro_1(304) = &H55
        ESP_Sinchro_1(305) = &H55
        ESP_Sinchro_1(306) = &H55
        ESP_Sinchro_1(307) = &H55
        ESP_Sinchro_1(308) = &H55
        ESP_Sinchro_1(309) = &H55
        ESP_Sinchro_1(310) = &H55
        ESP_Sinchro_1(311) = &H55
        ESP_Sinchro_1(312) = &H55
        ESP_Sinchro_1(313) = &H55
        ESP_Sinchro_1(314) = &H55
        ESP_Sinchro_1(315) = &H55
        ESP_Sinchro_1(316) = &H55
        ESP_Sinchro_1(317) = &H55
        ESP_Sinchro_1(318) = &H55
        ESP_Sinchro_1(319) = &H55
        ESP_Sinchro_1(320) = &H55
        ESP_Sinchro_1(321) = &HC0

        ESP_Sinchro_1(322) = &HC0
        ESP_Sinchro_1(323) = 0
        ESP_Sinchro_1(324) = 8
        ESP_Sinchro_1(325) = &H24

        ESP_Sinchro_1(326) = 0
        ESP_Sinchro_1(327) = 0
        ESP_Sinchro_1(328) = 0
        ESP_Sinchro_1(329) = 0
        ESP_Sinchro_1(330) = 0

        ESP_Sinchro_1(331) = 7
        ESP_Sinchro_1(332) = 7

        ESP_Sinchro_1(333) = &H12
        ESP_Sinchro_1(334) = &H20

        ESP_Sinchro_1(335) = &H55
        ESP_Sinchro_1(336) = &H55
        ESP_Sinchro_1(337) = &H55
        ESP_Sinchro_1(338) = &H55
        ESP_Sinchro_1(339) = &H55
        ESP_Sinchro_1(340) = &H55
        ESP_Sinchro_1(341) = &H55
        ESP_Sinchro_1(342) = &H55
        ESP_Sinchro_1(343) = &H55
        ESP_Sinchro_1(344) = &H55
        ESP_Sinchro_1(345) = &H55
        ESP_Sinchro_1(346) = &H55
        ESP_Sinchro_1(347) = &H55
        ESP_Sinchro_1(348) = &H55
        ESP_Sinchro_1(349) = &H55
        ESP_Sinchro_1(350) = &H55
        ESP_Sinchro_1(351) = &H55
        ESP_Sinchro_1(352) = &H55
        ESP_Sinchro_1(353) = &H55
        ESP_Sinchro_1(354) = &H55
        ESP_Sinchro_1(355) = &H55
        ESP_Sinchro_1(356) = &H55
        ESP_Sinchro_1(357) = &H55
        ESP_Sinchro_1(358) = &H55
        ESP_Sinchro_1(359) = &H55
        ESP_Sinchro_1(360) = &H55
        ESP_Sinchro_1(361) = &H55
        ESP_Sinchro_1(362) = &H55
        ESP_Sinchro_1(363) = &H55
        ESP_Sinchro_1(364) = &H55
        ESP_Sinchro_1(365) = &H55
        ESP_Sinchro_1(366) = &H55
        ESP_Sinchro_1(367) = &HC0

        ESP_Sinchro_2(0) = &HC0
        ESP_Sinchro_2(1) = 0
        ESP_Sinchro_2(2) = 8
        ESP_Sinchro_2(3) = &H24

        ESP_Sinchro_2(4) = 0
        ESP_Sinchro_2(5) = 0
        ESP_Sinchro_2(6) = 0
        ESP_Sinchro_2(7) = 0
        ESP_Sinchro_2(8) = 0

        ESP_Sinchro_2(9) = 7
        ESP_Sinchro_2(10) = 7

        ESP_Sinchro_2(11) = &H12
        ESP_Sinchro_2(12) = &H20

        ESP_Sinchro_2(13) = &H55
        ESP_Sinchro_2(14) = &H55
        ESP_Sinchro_2(15) = &H55
        ESP_Sinchro_2(16) = &H55
        ESP_Sinchro_2(17) = &H55
        ESP_Sinchro_2(18) = &H55
        ESP_Sinchro_2(19) = &H55
        ESP_Sinchro_2(20) = &H55
        ESP_Sinchro_2(21) = &H55
        ESP_Sinchro_2(22) = &H55
        ESP_Sinchro_2(23) = &H55
        ESP_Sinchro_2(24) = &H55
        ESP_Sinchro_2(25) = &H55
        ESP_Sinchro_2(26) = &H55
        ESP_Sinchro_2(27) = &H55
        ESP_Sinchro_2(28) = &H55
        ESP_Sinchro_2(29) = &H55
        ESP_Sinchro_2(30) = &H55
        ESP_Sinchro_2(31) = &H55
        ESP_Sinchro_2(32) = &H55
        ESP_Sinchro_2(33) = &H55
        ESP_Sinchro_2(34) = &H55
        ESP_Sinchro_2(35) = &H55
        ESP_Sinchro_2(36) = &H55
        ESP_Sinchro_2(37) = &H55
        ESP_Sinchro_2(38) = &H55
        ESP_Sinchro_2(39) = &H55
        ESP_Sinchro_2(40) = &H55
        ESP_Sinchro_2(41) = &H55
        ESP_Sinchro_2(42) = &H55
        ESP_Sinchro_2(43) = &H55
        ESP_Sinchro_2(44) = &H55
        ESP_Sinchro_2(45) = &HC0

        ESP_Sinchro_2(46) = &HC0
        ESP_Sinchro_2(47) = 0
        ESP_Sinchro_2(48) = 8
        ESP_Sinchro_2(49) = &H24

        ESP_Sinchro_2(50) = 0
        ESP_Sinchro_2(51) = 0
        ESP_Sinchro_2(52) = 0
        ESP_Sinchro_2(53) = 0
        ESP_Sinchro_2(54) = 0

        ESP_Sinchro_2(55) = 7
        ESP_Sinchro_2(56) = 7

        ESP_Sinchro_2(57) = &H12
        ESP_Sinchro_2(58) = &H20

        ESP_Sinchro_2(59) = &H55
        ESP_Sinchro_2(60) = &H55
        ESP_Sinchro_2(61) = &H55
        ESP_Sinchro_2(62) = &H55
        ESP_Sinchro_2(63) = &H55
        ESP_Sinchro_2(64) = &H55
        ESP_Sinchro_2(65) = &H55
        ESP_Sinchro_2(66) = &H55
        ESP_Sinchro_2(67) = &H55
        ESP_Sinchro_2(68) = &H55
        ESP_Sinchro_2(69) = &H55
        ESP_Sinchro_2(70) = &H55
        ESP_Sinchro_2(71) = &H55
        ESP_Sinchro_2(72) = &H55
        ESP_Sinchro_2(73) = &H55
        ESP_Sinchro_2(74) = &H55
        ESP_Sinchro_2(75) = &H55
        ESP_Sinchro_2(76) = &H55
        ESP_Sinchro_2(77) = &H55
        ESP_Sinchro_2(78) = &H55
        ESP_Sinchro_2(79) = &H55
        ESP_Sinchro_2(80) = &H55
        ESP_Sinchro_2(81) = &H55
        ESP_Sinchro_2(82) = &H55
        ESP_Sinchro_2(83) = &H55
        ESP_Sinchro_2(84) = &H55
        ESP_Sinchro_2(85) = &H55
        ESP_Sinchro_2(86) = &H55
        ESP_Sinchro_2(87) = &H55
        ESP_Sinchro_2(88) = &H55
        ESP_Sinchro_2(89) = &H55
        ESP_Sinchro_2(90) = &H55
        ESP_Sinchro_2(91) = &HC0

        ESP_Sinchro_2(92) = &HC0
        ESP_Sinchro_2(93) = 0
        ESP_Sinchro_2(94) = 8
        ESP_Sinchro_2(95) = &H24

        ESP_Sinchro_2(96) = 0
        ESP_Sinchro_2(97) = 0
        ESP_Sinchro_2(98) = 0
        ESP_Sinchro_2(99) = 0
        ESP_Sinchro_2(100) = 0

        ESP_Sinchro_2(101) = 7
        ESP_Sinchro_2(102) = 7

        ESP_Sinchro_2(103) = &H12
        ESP_Sinchro_2(104) = &H20

        ESP_Sinchro_2(105) = &H55
        ESP_Sinchro_2(106) = &H55
        ESP_Sinchro_2(107) = &H55
        ESP_Sinchro_2(108) = &H55
        ESP_Sinchro_2(109) = &H55
        ESP_Sinchro_2(110) = &H55
        ESP_Sinchro_2(111) = &H55
        ESP_Sinchro_2(112) = &H55
        ESP_Sinchro_2(113) = &H55
        ESP_Sinchro_2(114) = &H55
        ESP_Sinchro_2(115) = &H55
        ESP_Sinchro_2(116) = &H55
        ESP_Sinchro_2(117) = &H55
        ESP_Sinchro_2(118) = &H55
        ESP_Sinchro_2(119) = &H55
        ESP_Sinchro_2(120) = &H55
        ESP_Sinchro_2(121) = &H55
        ESP_Sinchro_2(122) = &H55
        ESP_Sinchro_2(123) = &H55
        ESP_Sinchro_2(124) = &H55
        ESP_Sinchro_2(125) = &H55
        ESP_Sinchro_2(126) = &H55
        ESP_Sinchro_2(127) = &H55
        ESP_Sinchro_2(128) = &H55
        ESP_Sinchro_2(129) = &H55
        ESP_Sinchro_2(130) = &H55
        ESP_Sinchro_2(131) = &H55
        ESP_Sinchro_2(132) = &H55
        ESP_Sinchro_2(133) = &H55
        ESP_Sinchro_2(134) = &H55
        ESP_Sinchro_2(135) = &H55
        ESP_Sinchro_2(136) = &H55
        ESP_Sinchro_2(137) = &HC0

        ESP_Sinchro_2(138) = &HC0
        ESP_Sinchro_2(139) = 0
        ESP_Sinchro_2(140) = 8
        ESP_Sinchro_2(141) = &H24

        ESP_Sinchro_2(142) = 0
        ESP_Sinchro_2(143) = 0
        ESP_Sinchro_2(144) = 0
        ESP_Sinchro_2(145) = 0
        ESP_Sinchro_2(146) = 0

        ESP_Sinchro_2(147) = 7
        ESP_Sinchro_2(148) = 7

        ESP_Sinchro_2(149) = &H12
        ESP_Sinchro_2(150) = &H20

        ESP_Sinchro_2(151) = &H55
        ESP_Sinchro_2(152) = &H55
        ESP_Sinchro_2(153) = &H55
        ESP_Sinchro_2(154) = &H55
        ESP_Sinchro_2(155) = &H55
        ESP_Sinchro_2(156) = &H55
        ESP_Sinchro_2(157) = &H55
        ESP_Sinchro_2(158) = &H55
        ESP_Sinchro_2(159) = &H55
        ESP_Sinchro_2(160) = &H55
        ESP_Sinchro_2(161) = &H55
        ESP_Sinchro_2(162) = &H55
        ESP_Sinchro_2(163) = &H55
        ESP_Sinchro_2(164) = &H55
        ESP_Sinchro_2(165) = &H55
        ESP_Sinchro_2(166) = &H55
        ESP_Sinchro_2(167) = &H55
        ESP_Sinchro_2(168) = &H55
        ESP_Sinchro_2(169) = &H55
        ESP_Sinchro_2(170) = &H55
        ESP_Sinchro_2(171) = &H55
        ESP_Sinchro_2(172) = &H55
        ESP_Sinchro_2(173) = &H55
        ESP_Sinchro_2(174) = &H55
        ESP_Sinchro_2(175) = &H55
        ESP_Sinchro_2(176) = &H55
        ESP_Sinchro_2(177) = &H55
        ESP_Sinchro_2(178) = &H55
        ESP_Sinchro_2(179) = &H55
        ESP_Sinchro_2(180) = &H55
        ESP_Sinchro_2(181) = &H55
        ESP_Sinchro_2(182) = &H55
        ESP_Sinchro_2(183) = &HC0

        ESP_Sinchro_3(0) = &HC0
        ESP_Sinchro_3(1) = 0
        ESP_Sinchro_3(2) = 8
        ESP_Sinchro_3(3) = &H24

        ESP_Sinchro_3(4) = 0
        ESP_Sinchro_3(5) = 0
        ESP_Sinchro_3(6) = 0
        ESP_Sinchro_3(7) = 0
        ESP_Sinchro_3(8) = 0

        ESP_Sinchro_3(9) = 7
        ESP_Sinchro_3(10) = 7

        ESP_Sinchro_3(11) = &H12
        ESP_Sinchro_3(12) = &H20

        ESP_Sinchro_3(13) = &H55
        ESP_Sinchro_3(14) = &H55
        ESP_Sinchro_3(15) = &H55
        ESP_Sinchro_3(16) = &H55
        ESP_Sinchro_3(17) = &H55
        ESP_Sinchro_3(18) = &H55
        ESP_Sinchro_3(19) = &H55
        ESP_Sinchro_3(20) = &H55
        ESP_Sinchro_3(21) = &H55
        ESP_Sinchro_3(22) = &H55
        ESP_Sinchro_3(23) = &H55
        ESP_Sinchro_3(24) = &H55
        ESP_Sinchro_3(25) = &H55
        ESP_Sinchro_3(26) = &H55
        ESP_Sinchro_3(27) = &H55
        ESP_Sinchro_3(28) = &H55
        ESP_Sinchro_3(29) = &H55
        ESP_Sinchro_3(30) = &H55
        ESP_Sinchro_3(31) = &H55
        ESP_Sinchro_3(32) = &H55
        ESP_Sinchro_3(33) = &H55
        ESP_Sinchro_3(34) = &H55
        ESP_Sinchro_3(35) = &H55
        ESP_Sinchro_3(36) = &H55
        ESP_Sinchro_3(37) = &H55
        ESP_Sinchro_3(38) = &H55
        ESP_Sinchro_3(39) = &H55
        ESP_Sinchro_3(40) = &H55
        ESP_Sinchro_3(41) = &H55
        ESP_Sinchro_3(42) = &H55
        ESP_Sinchro_3(43) = &H55
        ESP_Sinchro_3(44) = &H55
        ESP_Sinchro_3(45) = &HC0

        ESP_Sinchro_3(46) = &HC0
        ESP_Sinchro_3(47) = 0
        ESP_Sinchro_3(48) = 8
        ESP_Sinchro_3(49) = &H24

        ESP_Sinchro_3(50) = 0
        ESP_Sinchro_3(51) = 0
        ESP_Sinchro_3(52) = 0
        ESP_Sinchro_3(53) = 0
        ESP_Sinchro_3(54) = 0

        ESP_Sinchro_3(55) = 7
        ESP_Sinchro_3(56) = 7

        ESP_Sinchro_3(57) = &H12
        ESP_Sinchro_3(58) = &H20

        ESP_Sinchro_3(59) = &H55
        ESP_Sinchro_3(60) = &H55
        ESP_Sinchro_3(61) = &H55
        ESP_Sinchro_3(62) = &H55
        ESP_Sinchro_3(63) = &H55
        ESP_Sinchro_3(64) = &H55
        ESP_Sinchro_3(65) = &H55
        ESP_Sinchro_3(66) = &H55
        ESP_Sinchro_3(67) = &H55
        ESP_Sinchro_3(68) = &H55
        ESP_Sinchro_3(69) = &H55
        ESP_Sinchro_3(70) = &H55
        ESP_Sinchro_3(71) = &H55
        ESP_Sinchro_3(72) = &H55
        ESP_Sinchro_3(73) = &H55
        ESP_Sinchro_3(74) = &H55
        ESP_Sinchro_3(75) = &H55
        ESP_Sinchro_3(76) = &H55
        ESP_Sinchro_3(77) = &H55
        ESP_Sinchro_3(78) = &H55
        ESP_Sinchro_3(79) = &H55
        ESP_Sinchro_3(80) = &H55
        ESP_Sinchro_3(81) = &H55
        ESP_Sinchro_3(82) = &H55
        ESP_Sinchro_3(83) = &H55
        ESP_Sinchro_3(84) = &H55
        ESP_Sinchro_3(85) = &H55
        ESP_Sinchro_3(86) = &H55
        ESP_Sinchro_3(87) = &H55
        ESP_Sinchro_3(88) = &H55
        ESP_Sinchro_3(89) = &H55
        ESP_Sinchro_3(90) = &H55
        ESP_Sinchro_3(91) = &HC0

        Return ESP_Sinchro_1
    End Function
    ''' <summary>
    ''' Folds every byte of b into a running XOR seeded with &amp;HEF, the same seed ESPGetData uses
    ''' for its checksum. For b = {&amp;H01, &amp;H02}: &amp;HEF Xor &amp;H01 = &amp;HEE, then
    ''' &amp;HEE Xor &amp;H02 = &amp;HEC.
    ''' </summary>
    Public Function ESPXorGet(ByVal b() As Byte) As Byte
        Dim XorKey As Byte = &HEF
        Dim i As UInt32
        For i = 0 To b.Length - 1
            XorKey = XorKey Xor b(i)
        Next
        Return XorKey
    End Function
    ''' <summary>
    ''' Wraps Data into one frame and returns it SLIP-escaped. The frame is &amp;HC0, a zero byte,
    ''' the command, a two-byte length, a checksum byte, three zero bytes, Data(0) to Data(dLen -
    ''' 1), and finally &amp;HC0.
    ''' </summary>
    Public Function ESPGetData(ESPComand As Byte, ByVal Data() As Byte, ByVal dStart As UInt32, ByVal dLen As UInt32) As Byte()
        ' Holds 2 * dLen + 1 bytes. The unescaped frame needs dLen + 10, so it fits only when dLen
        ' is at least 9, which the 16-byte block header of ESPGetFlash ensures.
        Dim ESPdata(2 * dLen) As Byte
        Dim ESPd3() As Byte

        Dim i, j, k As UInt32

        ESPdata(0) = &HC0
        ESPdata(1) = &H0 'first byte transmitted returns zero...

        ESPdata(2) = ESPComand
        ' The length goes out low byte first, and only its low 16 bits are kept: dLen = 1040
        ' (&H410) gives &H10 then &H04.
        ESPdata(3) = dLen And &HFF
        ESPdata(4) = (dLen >> 8) And &HFF

        ' The checksum covers Data(16) to the end of Data, whatever dLen is, so it leaves out the
        ' 16-byte block header that ESPGetFlash puts in front of the payload. With &HEF as its
        ' seed it equals ESPXorGet applied to that tail.
        Dim CheckSum As Byte = &HEF
        For i = 16 To Data.Length - 1
            CheckSum = CheckSum Xor Data(i)
        Next
        ESPdata(5) = CheckSum
        ' Bytes 6 to 8 are always zero, so the copied data starts at index 9.
        ESPdata(6) = 0
        ESPdata(7) = 0
        ESPdata(8) = 0
        i = 9

        ' In the worst case every byte between the two delimiters is &HC0 or &HDB and doubles. The
        ' dLen + 8 inner bytes then become 2 * dLen + 16, and the two delimiters make 2 * dLen +
        ' 18, which fits in the 2 * dLen + 21 slots allocated here.
        ReDim ESPd3(2 * dLen + 20)

        ' Data must hold at least dLen bytes. The copy range is set apart from the checksum range
        ' above, so the two cover the same payload only when the caller passes the whole array as
        ' dLen, as ESPGetFlash does.
        For j = 0 To dLen - 1
            ESPdata(i) = Data(j)
            i += 1
        Next
        ESPdata(i) = &HC0
        ' Trims the frame to its real length, dLen + 10, so that the escape loop below treats the
        ' closing &HC0 as the last byte.
        Array.Resize(ESPdata, i + 1)

        k = 0

        '2 sequences - replace 0xDB to DBDD and 0xCO to DBDC
        For i = 0 To ESPdata.Length - 1
            ' Only the first and last bytes pass through unchanged, as frame delimiters. An inner
            ' &HC0 becomes &HDB &HDC and an inner &HDB becomes &HDB &HDD, so a body byte &HC0 adds
            ' one byte to the frame and is never taken for an end marker.
            If ((i > 0) And (i < (ESPdata.Length - 1))) Then
                If ESPdata(i) = &HC0 Then
                    ESPd3(k) = &HDB
                    k += 1
                    ESPd3(k) = &HDC
                    k += 1
                Else
                    If ESPdata(i) = &HDB Then
                        ESPd3(k) = &HDB
                        k += 1
                        ESPd3(k) = &HDD
                        k += 1
                    Else
                        ESPd3(k) = ESPdata(i)
                        k += 1
                    End If
                End If
            Else
                ESPd3(k) = ESPdata(i)
                k += 1
            End If
        Next

        ' Shrinks ESPd3 to the k bytes actually written, so the returned length is the exact frame
        ' size to send.
        Array.Resize(ESPd3, k)

        Return ESPd3
    End Function
    ''' <summary>
    ''' Sends the block of ESPd.Data that starts at ESPd.DataOffset and is ESPd.Data1Block bytes
    ''' long, as command 3. It writes the escaped frame with F1.SP1.Write and keeps a copy in
    ''' ESPd.TransData. The block body is a 16-byte header (size, block number, eight zero bytes)
    ''' followed by the data. ESPd.DataOffset must be below ESPd.DataSize.
    ''' </summary>
    Public Function ESPGetFlash() As Boolean
        ' The buffer holds 24001 bytes, so after the 16-byte header a block can carry at most
        ' 23985 data bytes; Data1Block must not exceed that. Dim zero-fills the buffer.
        Dim ESPData(24000) As Byte 'max size+command

        Dim ESPFlash As Byte()
        Dim ErrorOnFlash As Boolean
        Dim UartCount As UInt32


        ErrorOnFlash = False
        ' The block number goes out low byte first in bytes 4 to 7: BlockNumber = 258 (&H102)
        ' gives 02 01 00 00.
        ESPData(4) = (ESPd.BlockNumber >> 0) And &HFF
        ESPData(5) = (ESPd.BlockNumber >> 8) And &HFF
        ESPData(6) = (ESPd.BlockNumber >> 16) And &HFF
        ESPData(7) = (ESPd.BlockNumber >> 24) And &HFF

        ' Bytes 8 to 15 are zero. The data starts at index 16, which is also where ESPGetData
        ' starts its checksum.
        For UartCount = 8 To 15
            ESPData(UartCount) = 0
        Next
        UartCount = 16

        Dim limit As UInt32
        ' limit is the index of the last byte to send. When a block would run past the image,
        ' limit is clamped and Data1Block is shortened. For example, DataSize = 2500, DataOffset =
        ' 2048 and Data1Block = 1024 give limit 3071; it is clamped to 2499, and Data1Block
        ' becomes 452 and stays that way in ESPd.
        limit = ESPd.DataOffset + ESPd.Data1Block - 1

        If limit >= ESPd.DataSize Then
            limit = ESPd.DataSize - 1
            ESPd.Data1Block = ESPd.DataSize - ESPd.DataOffset
        End If

        ' The size field is written after the clamp, so it always matches the number of data bytes
        ' copied below.
        ESPData(0) = (ESPd.Data1Block >> 0) And &HFF
        ESPData(1) = (ESPd.Data1Block >> 8) And &HFF
        ESPData(2) = (ESPd.Data1Block >> 16) And &HFF
        ESPData(3) = (ESPd.Data1Block >> 24) And &HFF

        Dim a As Integer, n As UInt32

        ' Copies ESPd.Data(DataOffset) through ESPd.Data(limit) inclusive, which leaves UartCount
        ' equal to 16 + Data1Block.
        For n = ESPd.DataOffset To limit
            ESPData(UartCount) = ESPd.Data(n)
            UartCount += 1
        Next
        ' Trims the buffer to header plus data, so that ESPData.Length can serve as dLen:
        ' ESPGetData then copies the whole block and sizes its frame from it.
        Array.Resize(ESPData, UartCount)

        ' Command 3 is the code that ESPDataDecode answers by setting CodeReturn = 3 when the
        ' reply status bytes are zero.
        ESPFlash = ESPGetData(3, ESPData, 0, ESPData.Length)

        ' After any error counted by ESPSetErrors, each frame sent is also appended to sp1tx as
        ' two-digit hex values separated by spaces, followed by >> and a line break. Hex gives
        ' only one digit for values up to &HF, so those get a leading 0: &H5 becomes 05.
        If ESPd.Errors > 0 Then
            For a = 0 To ESPFlash.Length - 1
                If ESPFlash(a) > &HF Then
                    sp1tx += Hex(ESPFlash(a)) + " "
                Else
                    sp1tx += "0" + Hex(ESPFlash(a)) + " "
                End If

            Next
            sp1tx += ">>" + vbCrLf
        End If

        ' TransData keeps the escaped frame exactly as written, not the unescaped block.
        ESPd.TransData = ESPFlash
        F1.SP1.Write(ESPFlash, 0, ESPFlash.Length)

        Return ErrorOnFlash
    End Function
    ''' <summary>
    ''' Decodes one reply that has already been unescaped. A reply starts with 1, then the command
    ''' it answers, then the length low byte first and a 4-byte value. Bytes 8 and 9 carry the
    ''' status, and CodeReturn is set only when both are zero. On a nonzero status CodeReturn keeps
    ''' its old value.
    ''' </summary>
    Public Sub ESPDataDecode(ByVal b() As Byte)
        Dim ComandResponse As Byte

        ' Replies shorter than 10 bytes, or ones whose first byte is not 1, are ignored: the status
        ' checks below read b(8) and b(9).
        If b.Length < 10 Then Exit Sub
        If b(0) = 1 Then
            ComandResponse = b(1)

            ' Every case except 8 follows one rule: CodeReturn takes the command code only when
            ' both status bytes are zero. A command code not listed here leaves ESPd unchanged,
            ' and so does a reply whose first byte is not 1.
            Select Case ComandResponse
                Case 8
                    'ESP Sync reply
                    If M6.BAUD3000 = False Then
                        ' In a single-line If, all statements joined by the colon belong to the
                        ' Then part, so CountInit grows only together with Init. With the status
                        ' checked here, a failed sync reply changes nothing.
                        If b(8) = 0 And b(9) = 0 Then ESPd.Init = True : ESPd.CountInit += 1
                    Else
                        ' When M6.BAUD3000 is True the status bytes are not checked, so any reply
                        ' with command 8 sets Init and adds to CountInit.
                        ESPd.Init = True : ESPd.CountInit += 1
                    End If


                Case 2
                    'flash download start ack
                    If b(8) = 0 And b(9) = 0 Then ESPd.CodeReturn = 2
                Case 3
                    'flash download buffer ack
                    If b(8) = 0 And b(9) = 0 Then ESPd.CodeReturn = 3
                Case 10

                    If b(8) = 0 And b(9) = 0 Then ESPd.CodeReturn = 10

                Case 5
                    'Read Flash
                    If b(8) = 0 And b(9) = 0 Then ESPd.CodeReturn = 5

                Case 6
                    'Read MAC
                    If b(8) = 0 And b(9) = 0 Then ESPd.CodeReturn = 6

                Case 7
                    'Chip Details
                    If b(8) = 0 And b(9) = 0 Then ESPd.CodeReturn = 7

                Case 9
                    'Write Register ack
                    If b(8) = 0 And b(9) = 0 Then ESPd.CodeReturn = 9

                Case 11
                    'Read Register ack
                    If b(8) = 0 And b(9) = 0 Then ESPd.CodeReturn = 11

                Case 15
                    'Flash MD5 ack
                    If b(8) = 0 And b(9) = 0 Then ESPd.CodeReturn = 15

            End Select
        End If
    End Sub
    ''' <summary>
    ''' Adds one to ESPd.Errors and returns True once the count passes five. The sixth call, going
    ''' from 5 to 6, is the first to return True, and every later call does too, since nothing here
    ''' lowers the count.
    ''' </summary>
    Public Function ESPSetErrors() As Boolean
        ESPd.Errors += 1
        If ESPd.Errors > 5 Then Return True Else Return False
    End Function
    ''' <summary>
    ''' Returns 0 when a header field has an unknown code, and -1 otherwise. That includes files
    ''' whose first byte is not 0xE9, which leave the form untouched. With applyToForm = False the
    ''' header is checked but no combo box changes. An empty file throws IndexOutOfRangeException at
    ''' the first-byte check.
    ''' </summary>
    Public Function ESPOpenFile(ByVal fn As String, Optional applyToForm As Boolean = True) As Integer
        Dim ESPFLash As Byte()
        ' 0 is what every Exit Function below returns; only reaching the end sets -1.
        ESPOpenFile = 0
        Dim hi, low As Byte

        ' The whole file is read into memory, but only bytes 0, 2 and 3 are examined.
        ESPFLash = File.ReadAllBytes(fn)

        ' Files whose first byte is not &HE9 skip all the checks and reach the -1 at the end.
        If ESPFLash(0) = &HE9 Then  'bin file
            'get init params FLASH 4mb, QIO, 40Mhz = type 4 files
            Select Case ESPFLash(2)
                ' Byte 2 maps directly to ComboSPIWM index 0 to 3. Any other value stops here,
                ' before the flash size or speed is looked at.
                Case 0 'QIO
                    If applyToForm = True Then F1.ComboSPIWM.SelectedIndex = 0
                Case 1 'QOUT
                    If applyToForm = True Then F1.ComboSPIWM.SelectedIndex = 1
                Case 2 'DIO
                    If applyToForm = True Then F1.ComboSPIWM.SelectedIndex = 2
                Case 3 'DOUT
                    If applyToForm = True Then F1.ComboSPIWM.SelectedIndex = 3
                Case Else
                    Exit Function
            End Select
            ' Byte 3 is split into nibbles: the high one picks the flash size and the low one the
            ' flash speed. For &H2F, hi = 2 and low = &HF, giving ComboFlashSize index 2 and
            ' ComboFlashSpeed index 3.
            hi = (ESPFLash(3) >> 4) And &HF
            low = ESPFLash(3) And &HF

            Select Case hi
                ' Size codes do not map to indices in order: hi 0 selects index 1 and hi 1 selects
                ' index 0, while codes 2 to 4 map to the same index.
                Case 0 '4Mb
                    If applyToForm = True Then F1.ComboFlashSize.SelectedIndex = 1
                Case 1 '2Mb
                    If applyToForm = True Then F1.ComboFlashSize.SelectedIndex = 0
                Case 2 '8Mb
                    If applyToForm = True Then F1.ComboFlashSize.SelectedIndex = 2
                Case 3 '16Mb
                    If applyToForm = True Then F1.ComboFlashSize.SelectedIndex = 3
                Case 4 '32Mb
                    If applyToForm = True Then F1.ComboFlashSize.SelectedIndex = 4
                ' Each field is applied as soon as it is read. An unknown size code therefore
                ' returns 0 with ComboSPIWM already changed, and an unknown speed code returns 0
                ' with both earlier combo boxes already changed.
                Case Else
                    Exit Function
            End Select

            Select Case low
                Case 0 '40Mhz
                    If applyToForm = True Then F1.ComboFlashSpeed.SelectedIndex = 0
                Case 1 '26Mhz
                    If applyToForm = True Then F1.ComboFlashSpeed.SelectedIndex = 1
                Case 2 '20Mhz
                    If applyToForm = True Then F1.ComboFlashSpeed.SelectedIndex = 2
                ' Speed code &HF maps to the last index, 3, so codes 3 to &HE fall through to Case
                ' Else.
                Case &HF '80Mhz
                    If applyToForm = True Then F1.ComboFlashSpeed.SelectedIndex = 3
                Case Else
                    Exit Function
            End Select
        End If
        ESPOpenFile = -1
    End Function

End Module
