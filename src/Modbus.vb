' Builds Modbus request frames, sends them over frmMain's serial port Comm1, parses the replies,
' and converts between Single values and pairs of 16-bit register words. Each request builder
' first records what it asks for in the Rx* globals. It then fills the shared OutBuf with address,
' function code and fields, appends the table-driven CRC from CRC16, and hands the frame to
' SerialOut. StoreReadings_Modbus expects a reply in InBuf, matches it against the Rx* globals,
' and copies its data into CoilStatus or HoldRegs. InitArrays must run before any CRC is computed,
' and OpenComPort1 must run before anything can be sent.
Option Strict Off
Option Explicit On
Module Modbus
    Public Const Inp As Short = 0
    Public Const OUTP As Short = 1
    Public Const pi = 3.14159265358979
    ''' <summary>
    ''' VB.NET gives every name in this declaration the type Short, so OdPtr, ID_Hi and ID_Lo are
    ''' all Short.
    ''' </summary>
    Public OdPtr, ID_Hi, ID_Lo As Short
    Public Const MAX_CONNS As Short = 20
    Public Const MAX_CMDS As Short = 50
    Public Const MAX_DTS As Short = 3
    ''' <summary>
    ''' An array declared with bound MAX_REGS has MAX_REGS + 1 elements, indices 0 to 400. MAXSTATUS
    ''' and MAXBUF take the same value, so HoldRegs, InBuf and OutBuf all run from 0 to 400.
    ''' </summary>
    Public Const MAX_REGS As Short = 400 '*Global max entries
    Public Const MAXSTATUS As Short = MAX_REGS
    Public Const MAXBUF As Short = MAX_REGS
    Public Const MAX_TOKENS As Short = 10 'Max number of tokens in command files
    Public Const MAX_TOKEN_STR As Short = 10   'Max length of token
    Public Const MAX_OD_PULSE As Short = 10
    Public Const MAX_RETRIES As Short = 20
    Public Const COMDT As Short = 1
    Public COMMOD As Short
    Public Const MB_TCP As Short = 51
    Public Const COMMS_HELP As Short = 0
    Public Const COMMS_DT1 As Short = 1
    Public Const COMMS_DT2 As Short = 2
    Public Const COMMS_DT3 As Short = 3
    Public Const COMMS_MODBUS As Short = 4
    Public Const COMMS_STOP As Short = 5
    Public Const COMMS_SUMMARY As Short = 6
    Public Const NOERROR As Short = 0
    Public Const TIMEOUT As Short = 4
    Public Const DATARDY As Short = 5
    Public Const FAULT As Short = 6
    Public OdPulses(MAX_OD_PULSE) As Short
    Public OdTimes(MAX_OD_PULSE) As Single
    Public strData(MAX_CONNS) As String
    Public intPollAttempts(MAX_DTS) As Object 'Integer
    Public intPollOK(MAX_DTS) As Object 'Integer
    Public intPollFail(MAX_DTS) As Object 'Integer
    Public intReset(MAX_DTS) As Object 'Integer
    ''' <summary>
    ''' Holds one PollInfoStruct per DT number (0..MAX_DTS) and command slot (0..MAX_CMDS), so the
    ''' array is 4 by 51.
    ''' </summary>
    Public PollInfo(MAX_DTS, MAX_CMDS) As PollInfoStruct
    Public Structure PollInfoStruct
        Dim iDTno As Short
        Dim chrDataType As String
        Dim strDTCmd As String
        Dim intModbusAddress As Short
        Dim iPollInterval As Short
        Dim uintLastTime As Single
    End Structure
    Public intRxBuffer(MAX_DTS, MAXBUF) As Short
    Public intRxPtr(MAX_DTS) As Short
    Public Buffer(MAX_CONNS, MAXBUF) As Short 'Tokenised buffer
    Public OutBuffer(MAX_CONNS, MAXBUF) As Short 'Tokenised buffer
    Public InBufTCP(MAX_CONNS, MAXBUF) As Short
    Public OutBufferTCP(MAX_CONNS, MAXBUF) As Short
    ''' <summary>
    ''' Both arrays are Integer. StoreReadings_Modbus fills CoilStatus from index 1 with one packed
    ''' byte of eight status bits per element, not one element per coil.
    ''' </summary>
    Public CoilStatus(MAXSTATUS), InputStatus(MAXSTATUS) As Integer   'binary bit fields
    ''' <summary>
    ''' Replies to both function 3 and function 4 land in HoldRegs. WriteHoldRegs_Modbus reads its
    ''' outgoing values from HoldRegs, indexed by the 1-based register number.
    ''' </summary>
    Public InputRegs(MAXSTATUS), HoldRegs(MAXSTATUS) As Integer  'each element is a word (16 bits)
    Public intComstate(MAX_DTS) As Short
    Public intNoTries(MAX_DTS) As Short
    ''' <summary>
    ''' CRCH and CRCL are the 256-entry lookup tables that CRC16 and Reg_CRC16 index by a byte
    ''' value. They stay all zero until InitArrays fills them.
    ''' </summary>
    Public CRCH(255) As Short
    Public CRCL(255) As Short
    Private iCh(2) As Short
    ''' <summary>
    ''' InBuf holds one received frame and OutBuf the frame being built. Every request builder
    ''' overwrites OutBuf from index 0, so only one outgoing request exists at a time.
    ''' </summary>
    Public InBuf(MAXBUF) As Integer
    Public OutBuf(MAXBUF) As Integer
    Public OutBufTCP(MAXBUF) As Short
    Private LRC, iChNum As Short
    Private ill As Object
    ''' <summary>
    ''' MAX_REGS / 2 evaluates to 200, so ReadRegs has 201 elements.
    ''' </summary>
    Public ReadRegs(MAX_REGS / 2) As Integer
    ''' <summary>
    ''' Every request builder stores the slave address, function code, 1-based start register and
    ''' count here, and StoreReadings_Modbus checks each reply against them. RxReg is set only by
    ''' WriteCoil_Modbus.
    ''' </summary>
    Public RxStartReg, RxRTUAddr, RxReg, RxModFunc As Short
    Public RxNoOfRegs As Short
    ''' <summary>
    ''' CRC16 and Reg_CRC16 leave their running result in these two globals. The request builders
    ''' copy CRCHi and then CRCLo into the frame after calling CRC16 rather than using its return
    ''' value.
    ''' </summary>
    Public CRCHi, CRCLo As Integer
    Public gSerialPortNo As Short
    Public lngBaudRate As Integer
    Public sParity As String
    Public lwd32 As Integer 'top word of IEEE floating point number
    Public lwd10 As Integer 'lower word of IEEE floating point number
    Public initialised As Short
    Public gTimeout As Short
    Public gsUnits As String
    Public gAddress As Short
    Public gBaudRate As Short
    Public gsParity As String
    Public SpdUnits, THigh, TLow, Offset, STransMode As Object
    Public DTransMode As Short
    Public bDLOffset, bDLTrans, bDLSpdUnits As Object
    Public skip As Boolean
    Private Const RTU As Short = 0
    ''' <summary>
    ''' gReadReg is the HoldRegs index at which StoreReadings_Modbus begins writing register values,
    ''' so it must be set before a register reply is stored.
    ''' </summary>
    Public gReadReg, gReadCoil, gModbusType, PortNo, PollAddress As Short
    Public PollStart, PollNum As Short, bCommsUpload As Object
    Public bCommsDownload As Boolean
    Public Baudrate, Parity As String
    Public BaudIndex, ParityIndex As Byte
    ''' <summary>
    ''' Runs the same table-driven CRC as CRC16, but over the first Datalen characters of a string
    ''' and starting from caller-supplied seeds. The result is left only in CRCHi and CRCLo; nothing
    ''' is returned.
    ''' </summary>
    Public Sub Reg_CRC16(ByRef Seed1 As Integer, ByRef Seed2 As Integer, ByRef SNo As String, ByRef Datalen As Short)

        Dim lngMLengthCount As Integer 'string length count
        Dim N1, N2 As Integer
        Dim iholder As Integer 'character
        Dim sA1, iHi, iLo As Integer
        Dim l As Integer
        ' Passing back the CRCHi and CRCLo of a previous call lets a CRC continue across several
        ' strings.
        CRCHi = Seed1
        CRCLo = Seed2
        For l = 0 To Datalen - 1 'Data length passed
            ' Mid counts from 1, so character l + 1 is byte l. Datalen must not exceed Len(SNo),
            ' because Asc of an empty Mid result raises an error.
            iholder = Asc(Mid(SNo, l + 1, 1)) 'pick up string character (Note that string character places start at 0)
            sA1 = CRCHi Xor iholder 'exclusive or with new character
            sA1 = sA1 And 255
            ' One step maps index = old high XOR data byte to new high = old low XOR CRCH(index)
            ' and new low = CRCL(index). The iHi and iLo copies stay local.
            CRCHi = CRCLo Xor CRCH(sA1) 'take low part of calculated value for which is exclusive or with constant
            CRCHi = CRCHi And 255
            iHi = CRCHi 'Store high byte (call higher order byte)
            CRCLo = CRCL(sA1)
            iLo = CRCLo 'Store low byte (call lower order byte)
        Next l
        iHi = CRCHi And 255
        iLo = CRCLo And 255
    End Sub
    ''' <summary>
    ''' Computes the CRC over the first Datalen entries of InBuf (direction 0) or OutBuf (any other
    ''' direction). It returns high * 256 + low and also leaves both bytes in CRCHi and CRCLo.
    ''' </summary>
    Public Function CRC16(ByRef ind As Short, ByRef Datalen As Short, ByRef direction As Short) As Integer
        Dim lngMLengthCount As Integer 'string length count
        Dim N1, N2 As Integer
        Dim iholder As Integer 'character
        Dim sA1, iHi, iLo As Integer
        Dim l As Integer
        ' Both halves start at 255, so the CRC register begins at 65535.
        CRCHi = &HFFs
        CRCLo = &HFFs
        For l = 0 To Datalen - 1 'Data length passed
            ' Direction 0 checks a received frame in InBuf. Any other value covers a frame being
            ' built in OutBuf.
            If direction = 0 Then
                iholder = InBuf(l) 'pick up string character (Note that string character places start at 0)
            Else
                iholder = OutBuf(l)
            End If
            sA1 = CRCHi Xor iholder 'exclusive or with new character
            sA1 = sA1 And 255
            CRCHi = CRCLo Xor CRCH(sA1) 'take low part of calculated value for which is exclusive or with constant
            CRCHi = CRCHi And 255
            iHi = CRCHi 'Store high byte (call higher order byte)
            CRCLo = CRCL(sA1)
            iLo = CRCLo 'Store low byte (call lower order byte)
        Next l
        iHi = CRCHi And 255
        iLo = CRCLo And 255
        ' For example, CRCHi 18 and CRCLo 52 return 18 * 256 + 52 = 4660.
        CRC16 = iHi * 256 + iLo ' Form hex word from 2 decimal bytes (high order and lower order byte)
    End Function
    'Call this procedure to initialise
    Public Sub InitArrays()
        ' Fills both 256-entry CRC tables with fixed values and must run once before any call to
        ' CRC16 or Reg_CRC16. Calling it again rewrites the same values. CRCH is filled here, then
        ' CRCL.
        CRCH(0) = 0
        CRCH(1) = 193
        CRCH(2) = 129
        CRCH(3) = 64
        CRCH(4) = 1
        CRCH(5) = 192
        CRCH(6) = 128
        CRCH(7) = 65
        CRCH(8) = 1
        CRCH(9) = 192
        CRCH(10) = 128
        CRCH(11) = 65
        CRCH(12) = 0
        CRCH(13) = 193
        CRCH(14) = 129
        CRCH(15) = 64
        CRCH(16) = 1
        CRCH(17) = 192
        CRCH(18) = 128
        CRCH(19) = 65
        CRCH(20) = 0
        CRCH(21) = 193
        CRCH(22) = 129
        CRCH(23) = 64
        CRCH(24) = 0
        CRCH(25) = 193
        CRCH(26) = 129
        CRCH(27) = 64
        CRCH(28) = 1
        CRCH(29) = 192
        CRCH(30) = 128
        CRCH(31) = 65
        CRCH(32) = 1
        CRCH(33) = 192
        CRCH(34) = 128
        CRCH(35) = 65
        CRCH(36) = 0
        CRCH(37) = 193
        CRCH(38) = 129
        CRCH(39) = 64
        CRCH(40) = 0
        CRCH(41) = 193
        CRCH(42) = 129
        CRCH(43) = 64
        CRCH(44) = 1
        CRCH(45) = 192
        CRCH(46) = 128
        CRCH(47) = 65
        CRCH(48) = 0
        CRCH(49) = 193
        CRCH(50) = 129
        CRCH(51) = 64
        CRCH(52) = 1
        CRCH(53) = 192
        CRCH(54) = 128
        CRCH(55) = 65
        CRCH(56) = 1
        CRCH(57) = 192
        CRCH(58) = 128
        CRCH(59) = 65
        CRCH(60) = 0
        CRCH(61) = 193
        CRCH(62) = 129
        CRCH(63) = 64
        CRCH(64) = 1
        CRCH(65) = 192
        CRCH(66) = 128
        CRCH(67) = 65
        CRCH(68) = 0
        CRCH(69) = 193
        CRCH(70) = 129
        CRCH(71) = 64
        CRCH(72) = 0
        CRCH(73) = 193
        CRCH(74) = 129
        CRCH(75) = 64
        CRCH(76) = 1
        CRCH(77) = 192
        CRCH(78) = 128
        CRCH(79) = 65
        CRCH(80) = 0
        CRCH(81) = 193
        CRCH(82) = 129
        CRCH(83) = 64
        CRCH(84) = 1
        CRCH(85) = 192
        CRCH(86) = 128
        CRCH(87) = 65
        CRCH(88) = 1
        CRCH(89) = 192
        CRCH(90) = 128
        CRCH(91) = 65
        CRCH(92) = 0
        CRCH(93) = 193
        CRCH(94) = 129
        CRCH(95) = 64
        CRCH(96) = 0
        CRCH(97) = 193
        CRCH(98) = 129
        CRCH(99) = 64
        CRCH(100) = 1
        CRCH(101) = 192
        CRCH(102) = 128
        CRCH(103) = 65
        CRCH(104) = 1
        CRCH(105) = 192
        CRCH(106) = 128
        CRCH(107) = 65
        CRCH(108) = 0
        CRCH(109) = 193
        CRCH(110) = 129
        CRCH(111) = 64
        CRCH(112) = 1
        CRCH(113) = 192
        CRCH(114) = 128
        CRCH(115) = 65
        CRCH(116) = 0
        CRCH(117) = 193
        CRCH(118) = 129
        CRCH(119) = 64
        CRCH(120) = 0
        CRCH(121) = 193
        CRCH(122) = 129
        CRCH(123) = 64
        CRCH(124) = 1
        CRCH(125) = 192
        CRCH(126) = 128
        CRCH(127) = 65
        CRCH(128) = 1
        CRCH(129) = 192
        CRCH(130) = 128
        CRCH(131) = 65
        CRCH(132) = 0
        CRCH(133) = 193
        CRCH(134) = 129
        CRCH(135) = 64
        CRCH(136) = 0
        CRCH(137) = 193
        CRCH(138) = 129
        CRCH(139) = 64
        CRCH(140) = 1
        CRCH(141) = 192
        CRCH(142) = 128
        CRCH(143) = 65
        CRCH(144) = 0
        CRCH(145) = 193
        CRCH(146) = 129
        CRCH(147) = 64
        CRCH(148) = 1
        CRCH(149) = 192
        CRCH(150) = 128
        CRCH(151) = 65
        CRCH(152) = 1
        CRCH(153) = 192
        CRCH(154) = 128
        CRCH(155) = 65
        CRCH(156) = 0
        CRCH(157) = 193
        CRCH(158) = 129
        CRCH(159) = 64
        CRCH(160) = 0
        CRCH(161) = 193
        CRCH(162) = 129
        CRCH(163) = 64
        CRCH(164) = 1
        CRCH(165) = 192
        CRCH(166) = 128
        CRCH(167) = 65
        CRCH(168) = 1
        CRCH(169) = 192
        CRCH(170) = 128
        CRCH(171) = 65
        CRCH(172) = 0
        CRCH(173) = 193
        CRCH(174) = 129
        CRCH(175) = 64
        CRCH(176) = 1
        CRCH(177) = 192
        CRCH(178) = 128
        CRCH(179) = 65
        CRCH(180) = 0
        CRCH(181) = 193
        CRCH(182) = 129
        CRCH(183) = 64
        CRCH(184) = 0
        CRCH(185) = 193
        CRCH(186) = 129
        CRCH(187) = 64
        CRCH(188) = 1
        CRCH(189) = 192
        CRCH(190) = 128
        CRCH(191) = 65
        CRCH(192) = 0
        CRCH(193) = 193
        CRCH(194) = 129
        CRCH(195) = 64
        CRCH(196) = 1
        CRCH(197) = 192
        CRCH(198) = 128
        CRCH(199) = 65
        CRCH(200) = 1
        CRCH(201) = 192
        CRCH(202) = 128
        CRCH(203) = 65
        CRCH(204) = 0
        CRCH(205) = 193
        CRCH(206) = 129
        CRCH(207) = 64
        CRCH(208) = 1
        CRCH(209) = 192
        CRCH(210) = 128
        CRCH(211) = 65
        CRCH(212) = 0
        CRCH(213) = 193
        CRCH(214) = 129
        CRCH(215) = 64
        CRCH(216) = 0
        CRCH(217) = 193
        CRCH(218) = 129
        CRCH(219) = 64
        CRCH(220) = 1
        CRCH(221) = 192
        CRCH(222) = 128
        CRCH(223) = 65
        CRCH(224) = 1
        CRCH(225) = 192
        CRCH(226) = 128
        CRCH(227) = 65
        CRCH(228) = 0
        CRCH(229) = 193
        CRCH(230) = 129
        CRCH(231) = 64
        CRCH(232) = 0
        CRCH(233) = 193
        CRCH(234) = 129
        CRCH(235) = 64
        CRCH(236) = 1
        CRCH(237) = 192
        CRCH(238) = 128
        CRCH(239) = 65
        CRCH(240) = 0
        CRCH(241) = 193
        CRCH(242) = 129
        CRCH(243) = 64
        CRCH(244) = 1
        CRCH(245) = 192
        CRCH(246) = 128
        CRCH(247) = 65
        CRCH(248) = 1
        CRCH(249) = 192
        CRCH(250) = 128
        CRCH(251) = 65
        CRCH(252) = 0
        CRCH(253) = 193
        CRCH(254) = 129
        CRCH(255) = 64

        ' CRCL is indexed by the same byte as CRCH within each CRC step and supplies the new low
        ' byte.
        CRCL(0) = 0
        CRCL(1) = 192
        CRCL(2) = 193
        CRCL(3) = 1
        CRCL(4) = 195
        CRCL(5) = 3
        CRCL(6) = 2
        CRCL(7) = 194
        CRCL(8) = 198
        CRCL(9) = 6
        CRCL(10) = 7
        CRCL(11) = 199
        CRCL(12) = 5
        CRCL(13) = 197
        CRCL(14) = 196
        CRCL(15) = 4
        CRCL(16) = 204
        CRCL(17) = 12
        CRCL(18) = 13
        CRCL(19) = 205
        CRCL(20) = 15
        CRCL(21) = 207
        CRCL(22) = 206
        CRCL(23) = 14
        CRCL(24) = 10
        CRCL(25) = 202
        CRCL(26) = 203
        CRCL(27) = 11
        CRCL(28) = 201
        CRCL(29) = 9
        CRCL(30) = 8
        CRCL(31) = 200
        CRCL(32) = 216
        CRCL(33) = 24
        CRCL(34) = 25
        CRCL(35) = 217
        CRCL(36) = 27
        CRCL(37) = 219
        CRCL(38) = 218
        CRCL(39) = 26
        CRCL(40) = 30
        CRCL(41) = 222
        CRCL(42) = 223
        CRCL(43) = 31
        CRCL(44) = 221
        CRCL(45) = 29
        CRCL(46) = 28
        CRCL(47) = 220
        CRCL(48) = 20
        CRCL(49) = 212
        CRCL(50) = 213
        CRCL(51) = 21
        CRCL(52) = 215
        CRCL(53) = 23
        CRCL(54) = 22
        CRCL(55) = 214
        CRCL(56) = 210
        CRCL(57) = 18
        CRCL(58) = 19
        CRCL(59) = 211
        CRCL(60) = 17
        CRCL(61) = 209
        CRCL(62) = 208
        CRCL(63) = 16
        CRCL(64) = 240
        CRCL(65) = 48
        CRCL(66) = 49
        CRCL(67) = 241
        CRCL(68) = 51
        CRCL(69) = 243
        CRCL(70) = 242
        CRCL(71) = 50
        CRCL(72) = 54
        CRCL(73) = 246
        CRCL(74) = 247
        CRCL(75) = 55
        CRCL(76) = 245
        CRCL(77) = 53
        CRCL(78) = 52
        CRCL(79) = 244
        CRCL(80) = 60
        CRCL(81) = 252
        CRCL(82) = 253
        CRCL(83) = 61
        CRCL(84) = 255
        CRCL(85) = 63
        CRCL(86) = 62
        CRCL(87) = 254
        CRCL(88) = 250
        CRCL(89) = 58
        CRCL(90) = 59
        CRCL(91) = 251
        CRCL(92) = 57
        CRCL(93) = 249
        CRCL(94) = 248
        CRCL(95) = 56
        CRCL(96) = 40
        CRCL(97) = 232
        CRCL(98) = 233
        CRCL(99) = 41
        CRCL(100) = 235
        CRCL(101) = 43
        CRCL(102) = 42
        CRCL(103) = 234
        CRCL(104) = 238
        CRCL(105) = 46
        CRCL(106) = 47
        CRCL(107) = 239
        CRCL(108) = 45
        CRCL(109) = 237
        CRCL(110) = 236
        CRCL(111) = 44
        CRCL(112) = 228
        CRCL(113) = 36
        CRCL(114) = 37
        CRCL(115) = 229
        CRCL(116) = 39
        CRCL(117) = 231
        CRCL(118) = 230
        CRCL(119) = 38
        CRCL(120) = 34
        CRCL(121) = 226
        CRCL(122) = 227
        CRCL(123) = 35
        CRCL(124) = 225
        CRCL(125) = 33
        CRCL(126) = 32
        CRCL(127) = 224
        CRCL(128) = 160
        CRCL(129) = 96
        CRCL(130) = 97
        CRCL(131) = 161
        CRCL(132) = 99
        CRCL(133) = 163
        CRCL(134) = 162
        CRCL(135) = 98
        CRCL(136) = 102
        CRCL(137) = 166
        CRCL(138) = 167
        CRCL(139) = 103
        CRCL(140) = 165
        CRCL(141) = 101
        CRCL(142) = 100
        CRCL(143) = 164
        CRCL(144) = 108
        CRCL(145) = 172
        CRCL(146) = 173
        CRCL(147) = 109
        CRCL(148) = 175
        CRCL(149) = 111
        CRCL(150) = 110
        CRCL(151) = 174
        CRCL(152) = 170
        CRCL(153) = 106
        CRCL(154) = 107
        CRCL(155) = 171
        CRCL(156) = 105
        CRCL(157) = 169
        CRCL(158) = 168
        CRCL(159) = 104
        CRCL(160) = 120
        CRCL(161) = 184
        CRCL(162) = 185
        CRCL(163) = 121
        CRCL(164) = 187
        CRCL(165) = 123
        CRCL(166) = 122
        CRCL(167) = 186
        CRCL(168) = 190
        CRCL(169) = 126
        CRCL(170) = 127
        CRCL(171) = 191
        CRCL(172) = 125
        CRCL(173) = 189
        CRCL(174) = 188
        CRCL(175) = 124
        CRCL(176) = 180
        CRCL(177) = 116
        CRCL(178) = 117
        CRCL(179) = 181
        CRCL(180) = 119
        CRCL(181) = 183
        CRCL(182) = 182
        CRCL(183) = 118
        CRCL(184) = 114
        CRCL(185) = 178
        CRCL(186) = 179
        CRCL(187) = 115
        CRCL(188) = 177
        CRCL(189) = 113
        CRCL(190) = 112
        CRCL(191) = 176
        CRCL(192) = 80
        CRCL(193) = 144
        CRCL(194) = 145
        CRCL(195) = 81
        CRCL(196) = 147
        CRCL(197) = 83
        CRCL(198) = 82
        CRCL(199) = 146
        CRCL(200) = 150
        CRCL(201) = 86
        CRCL(202) = 87
        CRCL(203) = 151
        CRCL(204) = 85
        CRCL(205) = 149
        CRCL(206) = 148
        CRCL(207) = 84
        CRCL(208) = 156
        CRCL(209) = 92
        CRCL(210) = 93
        CRCL(211) = 157
        CRCL(212) = 95
        CRCL(213) = 159
        CRCL(214) = 158
        CRCL(215) = 94
        CRCL(216) = 90
        CRCL(217) = 154
        CRCL(218) = 155
        CRCL(219) = 91
        CRCL(220) = 153
        CRCL(221) = 89
        CRCL(222) = 88
        CRCL(223) = 152
        CRCL(224) = 136
        CRCL(225) = 72
        CRCL(226) = 73
        CRCL(227) = 137
        CRCL(228) = 75
        CRCL(229) = 139
        CRCL(230) = 138
        CRCL(231) = 74
        CRCL(232) = 78
        CRCL(233) = 142
        CRCL(234) = 143
        CRCL(235) = 79
        CRCL(236) = 141
        CRCL(237) = 77
        CRCL(238) = 76
        CRCL(239) = 140
        CRCL(240) = 68
        CRCL(241) = 132
        CRCL(242) = 133
        CRCL(243) = 69
        CRCL(244) = 135
        CRCL(245) = 71
        CRCL(246) = 70
        CRCL(247) = 134
        CRCL(248) = 130
        CRCL(249) = 66
        CRCL(250) = 67
        CRCL(251) = 131
        CRCL(252) = 65
        CRCL(253) = 129
        CRCL(254) = 128
        CRCL(255) = 64
    End Sub
    ''' <summary>
    ''' Builds and sends an eight-byte function 5 frame that forces one coil on or off: address, 5,
    ''' address high, address low, state, 0, and the two CRC bytes.
    ''' </summary>
    Public Sub WriteCoil_Modbus(ByRef Index As Short, ByRef RTUAddr As Short, ByRef StartReg As Short, ByVal State As Short)
        Dim i As Short

        ' Any nonzero State becomes 255, so the frame carries 255 0 for on and 0 0 for off. RxReg
        ' records this normalised value.
        If State <> 0 Then State = &HFFs
        RxStartReg = StartReg
        RxModFunc = 5
        RxRTUAddr = RTUAddr
        RxNoOfRegs = 1
        RxReg = State
        ' StartReg is passed ByRef here, unlike in the other builders, so the caller's variable is
        ' also decremented. The 1-based number 40 becomes protocol address 39, sent as 0 and 39.
        StartReg = StartReg - 1
        OutBuf(0) = RTUAddr
        OutBuf(1) = 5
        OutBuf(2) = StartReg \ 256
        OutBuf(3) = StartReg Mod 256
        OutBuf(4) = State
        OutBuf(5) = 0
        ' The CRC covers OutBuf(0) to OutBuf(5) and lands in bytes 6 and 7, high byte first.
        CRC16(Index, 6, 1)
        OutBuf(6) = CRCHi
        OutBuf(7) = CRCLo
        ' SerialOut treats its argument as the last index, so 7 sends eight bytes.
        SerialOut(7)

    End Sub

    ''' <summary>
    ''' Writes OutBuf(0) through OutBuf(iNumCh) to Comm1 one byte at a time and echoes each value as
    ''' a number into txtTx.
    ''' </summary>
    Public Sub SerialOut(ByRef iNumCh As Short)
        Dim q1(MAXBUF) As Char
        Dim i As Short
        ' Any error during writing or display moves on to the next statement, so a failed byte is
        ' skipped without notice.
        On Error Resume Next
        ' Both boxes are emptied on every send, so txtTx shows only the latest frame.
        frmMain.txtTx.Text = ""
        frmMain.txtRx.Text = ""
        ' The bound is inclusive: iNumCh is the index of the last byte, so iNumCh + 1 bytes go
        ' out.
        For i = 0 To iNumCh

            ' While the port is closed the loop still runs but nothing is written or echoed.
            If frmMain.Comm1.IsOpen Then
                ' Each byte goes out as itself, whatever the system's ANSI code page.
                frmMain.Comm1.Write(New Byte() {OutBuf(i)}, 0, 1)
                frmMain.txtTx.Text = frmMain.txtTx.Text & " " & Str(OutBuf(i))
            End If
        Next

    End Sub
    ''' <summary>
    ''' Sends a string character by character. Port number 1 is the only one handled.
    ''' </summary>
    Public Sub SerialStringOut(ByRef iPortno As Short, ByRef strOut As String)
        Dim i, iLen As Short
        On Error Resume Next

        iLen = Len(strOut)
        For i = 1 To iLen
            ' Any port number other than 1 falls through the Select and sends nothing.
            Select Case iPortno
                Case 1
                    If frmMain.Comm1.IsOpen Then
                        ' Each character is converted through Comm1's Encoding, which OpenComPort1
                        ' sets to code page 1252.
                        frmMain.Comm1.Write(Mid(strOut, i, 1))
                    End If
            End Select
        Next

    End Sub
    ''' <summary>
    ''' Returns the LRC of OutBuf(0) to OutBuf(iNumChs - 1): the byte sum mod 256, negated mod 256.
    ''' For bytes 1, 3, 0, 0, 0, 10, the sum is 14 and the result is 242.
    ''' </summary>
    Public Function CalcTxLRC(ByRef iNumChs As Short) As Short
        Dim i As Object, LRC As Short

        LRC = 0
        For i = 0 To (iNumChs - 1)
            LRC = LRC + OutBuf(i)
            LRC = LRC And &HFFs
        Next
        ' The final mask maps a zero sum to 0 rather than 256.
        LRC = (256 - LRC) And &HFFs
        CalcTxLRC = LRC
    End Function
    ''' <summary>
    ''' Computes the same LRC over InBuf. Summing a received frame including its own LRC byte gives
    ''' 0, because that byte cancels the sum mod 256.
    ''' </summary>
    Public Function CalcRxLRC(ByRef iNumChs As Short) As Short
        Dim i As Object, LRC As Short

        LRC = 0
        For i = 0 To (iNumChs - 1)
            LRC = LRC + InBuf(i)
            LRC = LRC And &HFFs
        Next
        ' When the running sum is 0, this yields 256, and the next line turns it into 0 to match
        ' CalcTxLRC.
        LRC = 256 - LRC
        If LRC = 256 Then LRC = 0

        CalcRxLRC = LRC
    End Function
    ''' <summary>
    ''' Builds and sends an eight-byte function 6 frame that writes one holding register. The value
    ''' is sent high byte first.
    ''' </summary>
    Public Sub WriteHoldReg_Modbus(ByRef Index As Short, ByRef RTUAddr As Short, ByVal StartReg As Short, ByVal lReg As Object)
        Dim i As Short
        RxStartReg = StartReg
        RxModFunc = 6
        RxRTUAddr = RTUAddr
        RxNoOfRegs = 1
        StartReg = StartReg - 1
        OutBuf(0) = RTUAddr
        OutBuf(1) = 6
        OutBuf(2) = StartReg \ 256
        OutBuf(3) = StartReg Mod 256

        ' Keeps only the low 16 bits, so -1 becomes 65535 and is sent as 255 255.
        lReg = lReg And 65535

        OutBuf(4) = lReg \ 256
        OutBuf(5) = lReg Mod 256
        CRC16(Index, 6, 1)
        OutBuf(6) = CRCHi
        OutBuf(7) = CRCLo
        SerialOut(7)
    End Sub
    ''' <summary>
    ''' Builds and sends an eight-byte function 1 request: address, 1, 0-based start address and
    ''' coil count (each high byte first), then the CRC.
    ''' </summary>
    Public Sub ReadCoils_Modbus(ByRef Index As Short, ByRef RTUAddr As Short, ByVal StartReg As Short, ByRef NoOfRegs As Short)
        RxStartReg = StartReg
        RxModFunc = 1
        RxRTUAddr = RTUAddr
        RxNoOfRegs = NoOfRegs
        StartReg = StartReg - 1
        OutBuf(0) = RTUAddr
        OutBuf(1) = 1
        OutBuf(2) = StartReg \ 256
        OutBuf(3) = StartReg Mod 256
        OutBuf(4) = NoOfRegs \ 256
        OutBuf(5) = NoOfRegs Mod 256
        CRC16(Index, 6, 1)
        OutBuf(6) = CRCHi
        OutBuf(7) = CRCLo
        SerialOut(7)
    End Sub
    ''' <summary>
    ''' Builds and sends an eight-byte function 3 request for NoOfRegs holding registers starting at
    ''' the 1-based register StartReg.
    ''' </summary>
    Public Sub ReadHoldRegs_Modbus(ByRef Index As Short, ByRef RTUAddr As Short, ByVal StartReg As Short, ByRef NoOfRegs As Short)
        RxStartReg = StartReg
        RxModFunc = 3
        RxRTUAddr = RTUAddr
        RxNoOfRegs = NoOfRegs
        StartReg = StartReg - 1

        OutBuf(0) = RTUAddr
        OutBuf(1) = 3
        OutBuf(2) = StartReg \ 256
        OutBuf(3) = StartReg Mod 256
        ' Register numbers from 300 up are shifted to a different protocol address. StartReg 301
        ' gives address 300, then 300 - 300 + 9990 = 9990, sent as 39 and 6.
        If StartReg >= 299 Then
            OutBuf(2) = (StartReg - 300 + 9990) \ 256
            OutBuf(3) = (StartReg - 300 + 9990) Mod 256
        End If
        OutBuf(4) = NoOfRegs \ 256
        OutBuf(5) = NoOfRegs Mod 256
        CRC16(Index, 6, 1)
        OutBuf(6) = CRCHi
        OutBuf(7) = CRCLo
        SerialOut(7)
    End Sub
    ''' <summary>
    ''' Same frame layout as ReadHoldRegs_Modbus, with function 4 for input registers and no address
    ''' remapping.
    ''' </summary>
    Public Sub ReadInputRegs_Modbus(ByRef Index As Short, ByRef RTUAddr As Short, ByVal StartReg As Short, ByRef NoOfRegs As Short)
        RxStartReg = StartReg
        RxModFunc = 4
        RxRTUAddr = RTUAddr
        RxNoOfRegs = NoOfRegs
        StartReg = StartReg - 1
        OutBuf(0) = RTUAddr
        OutBuf(1) = 4
        OutBuf(2) = StartReg \ 256
        OutBuf(3) = StartReg Mod 256
        OutBuf(4) = NoOfRegs \ 256
        OutBuf(5) = NoOfRegs Mod 256
        CRC16(Index, 6, 1)
        OutBuf(6) = CRCHi
        OutBuf(7) = CRCLo
        SerialOut(7)
    End Sub
    ''' <summary>
    ''' Same frame layout as ReadCoils_Modbus, with function 2 for discrete inputs.
    ''' </summary>
    Public Sub ReadInputStatus_Modbus(ByRef Index As Short, ByRef RTUAddr As Short, ByVal StartReg As Short, ByRef NoOfRegs As Short)
        RxStartReg = StartReg
        RxModFunc = 2
        RxRTUAddr = RTUAddr
        RxNoOfRegs = NoOfRegs
        StartReg = StartReg - 1
        OutBuf(0) = RTUAddr
        OutBuf(1) = 2
        OutBuf(2) = StartReg \ 256
        OutBuf(3) = StartReg Mod 256
        OutBuf(4) = NoOfRegs \ 256
        OutBuf(5) = NoOfRegs Mod 256
        CRC16(Index, 6, 1)
        OutBuf(6) = CRCHi
        OutBuf(7) = CRCLo
        SerialOut(7)
    End Sub
    ''' <summary>
    ''' Builds and sends a function 16 frame that writes exactly two consecutive holding registers
    ''' with l1 and l2.
    ''' </summary>
    Public Sub Write2HoldRegs_Modbus(ByRef Index As Short, ByRef RTUAddr As Short, ByVal StartReg As Short, ByRef l1 As Integer, ByRef l2 As Integer)
        Dim N, i, j As Short
        Dim l As Short
        Dim ns As Short

        RxStartReg = StartReg
        RxModFunc = 16
        RxRTUAddr = RTUAddr
        RxNoOfRegs = 2

        l = 2

        StartReg = StartReg - 1
        OutBuf(0) = RTUAddr
        OutBuf(1) = RxModFunc
        OutBuf(2) = StartReg \ 256
        OutBuf(3) = StartReg Mod 256
        ' The register count 2 goes out as 0 and 2, and the byte count that follows is 4.
        OutBuf(4) = l \ 256
        OutBuf(5) = l Mod 256
        ns = l Mod 256
        OutBuf(6) = ns * 2
        j = 7
        StartReg = (RTUAddr - 1) * 20 + StartReg + 1
        ' Each value is split high byte first. l1 and l2 must lie in 0..65535 for each half to fit
        ' in one byte.
        OutBuf(j) = l1 \ 256
        OutBuf(j + 1) = l1 Mod 256
        OutBuf(j + 2) = l2 \ 256
        OutBuf(j + 3) = l2 Mod 256
        ' Data ends at index 10, so the CRC sits at indices 11 and 12, and SerialOut(12) sends
        ' thirteen bytes.
        j = j + 4
        CRC16(Index, j, 1)
        OutBuf(j) = CRCHi
        OutBuf(j + 1) = CRCLo
        SerialOut(j + 1)
    End Sub
    ''' <summary>
    ''' Builds and sends a function 16 frame that writes NoOfRegs holding registers. The values come
    ''' from HoldRegs at the 1-based register numbers.
    ''' </summary>
    Public Sub WriteHoldRegs_Modbus(ByRef Index As Short, ByRef RTUAddr As Short, ByVal StartReg As Short, ByRef NoOfRegs As Short)
        Dim N, i, j As Short
        Dim l As Short
        Dim ns As Short
        RxStartReg = StartReg
        RxModFunc = 16
        RxRTUAddr = RTUAddr
        RxNoOfRegs = NoOfRegs
        StartReg = StartReg - 1

        OutBuf(0) = RTUAddr
        OutBuf(1) = RxModFunc
        OutBuf(2) = StartReg \ 256
        OutBuf(3) = StartReg Mod 256
        ' Applies the same remapping as ReadHoldRegs_Modbus to register numbers from 300 up.
        If StartReg >= 299 Then
            OutBuf(2) = (StartReg - 300 + 9990) \ 256
            OutBuf(3) = (StartReg - 300 + 9990) Mod 256
        End If
        OutBuf(4) = NoOfRegs \ 256
        OutBuf(5) = NoOfRegs Mod 256
        ns = NoOfRegs
        OutBuf(6) = ns * 2
        j = 7

        ' Restores the 1-based number. HoldRegs is read at that number even when the address sent
        ' on the wire has been remapped.
        StartReg = StartReg + 1
        ' For StartReg 10 and NoOfRegs 3, this reads HoldRegs(10) to HoldRegs(12) into indices 7
        ' to 12. The CRC then goes at 13 and 14, and fifteen bytes are sent.
        For i = StartReg To StartReg + NoOfRegs - 1
            OutBuf(j) = HoldRegs(i) \ 256
            OutBuf(j + 1) = HoldRegs(i) Mod 256
            j = j + 2
        Next
        CRC16(Index, j, 1)
        OutBuf(j) = CRCHi
        OutBuf(j + 1) = CRCLo
        SerialOut(j + 1)
    End Sub
    ''' <summary>
    ''' Copies the data of a reply in InBuf into CoilStatus (functions 1 and 2) or HoldRegs
    ''' (functions 3 and 4). It checks only the slave address, the function code and the byte count
    ''' against the last request.
    ''' </summary>
    Public Sub StoreReadings_Modbus()
        Dim iByte, i, LRC1, MsgDataLength As Short
        Dim ModAdd, ModFunc, j As Short

        ModAdd = InBuf(0)
        ModFunc = InBuf(1)
        ' A reply from another address, or for another function, is discarded without storing
        ' anything.
        If ModAdd <> RxRTUAddr Or ModFunc <> RxModFunc Then Exit Sub
        'Theoretically should have to check TX msg to get reg numbs etc.
        'Check ModFunc. If 1 & 2 then Coils stored
        If ModFunc = 1 Or ModFunc = 2 Then
            MsgDataLength = InBuf(2)
            'Calculate number of bytes (RxNoOfRegs / 8 bits)
            iByte = (RxNoOfRegs + 7) \ 8
            ' Status replies pack eight points per byte, rounded up. Ten coils need (10 + 7) \ 8 =
            ' 2 bytes, and any other byte count is rejected.
            If MsgDataLength <> iByte Then Exit Sub
            For i = 1 To MsgDataLength
                ' The raw packed bytes are stored, one per element from CoilStatus(1). Both
                ' function 1 and function 2 replies go into CoilStatus.
                CoilStatus(i) = InBuf(2 + i)
            Next
        End If
        If ModFunc = 3 Or ModFunc = 4 Then
            ' The byte count is halved to give a register count, which must equal the number
            ' requested.
            MsgDataLength = InBuf(2) \ 2
            If MsgDataLength <> RxNoOfRegs Then Exit Sub
            j = 3
            ' Values are stored from HoldRegs(gReadReg), not from RxStartReg, and ModAdd is reused
            ' as the running index.
            ModAdd = gReadReg
            For i = 1 To RxNoOfRegs
                HoldRegs(ModAdd) = InBuf(j)
                ' Registers arrive high byte first, so the bytes 1 and 44 combine to 1 * 256 + 44
                ' = 300.
                HoldRegs(ModAdd) = HoldRegs(ModAdd) * 256 + InBuf(j + 1)
                ModAdd = ModAdd + 1
                j = j + 2
            Next
        End If
        Exit Sub

    End Sub
    ''' <summary>
    ''' Reads and discards whatever Comm1 has buffered, repeating until a pass finds nothing
    ''' waiting.
    ''' </summary>
    Public Sub ClearComPort()
        Dim s As String
        Dim i As Single
        Do
            s = If(frmMain.Comm1.BytesToRead > 0, frmMain.Comm1.ReadExisting(), "")
        Loop While s <> ""
    End Sub
    ''' <summary>
    ''' Closes Comm1 if it is open, then sets port name, baud rate, parity and encoding before
    ''' reopening it. Any error shows a message box.
    ''' </summary>
    Public Sub OpenComPort1(ByRef PortNo As String, ByRef BR As String, ByRef DB As Short, ByRef sParity As String, ByRef SB As Short)
        Dim resp As String
        Dim iParity As Short
        On Error GoTo L0
        resp = Left(sParity, 1)
        ' The port is closed first, because SerialPort does not allow the port name to change
        ' while it is open.
        If frmMain.Comm1.IsOpen Then frmMain.Comm1.Close()
        frmMain.Comm1.PortName = PortNo
        ' With Option Strict Off, the baud rate string is converted implicitly. A non-numeric
        ' value raises an error that jumps to L0.
        frmMain.Comm1.BaudRate = BR
        ' Only the first letter of sParity counts, and the match is case-sensitive: "Even" gives
        ' even parity, while "even" falls through to none.
        If resp = "E" Then
            frmMain.Comm1.Parity = System.IO.Ports.Parity.Even
        ElseIf resp = "O" Then
            frmMain.Comm1.Parity = System.IO.Ports.Parity.Odd
        Else
            frmMain.Comm1.Parity = System.IO.Ports.Parity.None
        End If
        ' Code page 1252 maps each character of string writes, such as those from SerialStringOut,
        ' to a single byte.
        frmMain.Comm1.Encoding = System.Text.Encoding.GetEncoding(1252)
        frmMain.Comm1.Open()
        Exit Sub
L0:
        ' After a failure the port stays closed, so later sends write nothing.
        MsgBox("Unable to open Com Port " & PortNo & " at " & BR & " Baud", MsgBoxStyle.OkOnly, "Error")
    End Sub
    ''' <summary>
    ''' Rebuilds a Single from its two 16-bit halves, iw32 high and iw10 low, using arithmetic
    ''' instead of a bit cast. Sign, exponent and mantissa are taken from their fields.
    ''' </summary>
    Public Function IntegerToIEEE754(ByRef iw32 As Integer, ByRef iw10 As Integer) As Single
        Dim iExp, iCount, iff As Integer
        Dim i As Object
        Dim Sign As Integer
        Dim Expnt, Dvsr As Single
        Dim iTemp As Integer
        Dim iRem As Integer
        Dim MantNo As Integer, fp2 As Single
        Dim PowOfTwo As Single

        ' Two zero words give 0.
        If iw32 = 0 And iw10 = 0 Then
            fp2 = 0.0#
        Else
            'determine sign
            Sign = iw32 And &H8000
            'Calculate exponent by subtrating 127 from first 7 bits
            iExp = iw32 And &H7F80s
            ' Dividing the masked exponent field by 128 shifts it right seven bits, and
            ' subtracting 127 removes the bias.
            iExp = iExp / 128
            iExp = iExp - 127
            'Now calculate mantissa but adding 2^-n for each bit depending on whether 1 or not
            MantNo = iw32 And &H7Fs
            MantNo = (MantNo * 65536) + iw10
            ' The implicit leading 1 contributes 2^iExp, and each mantissa bit from bit 22 down
            ' adds the next halving.
            PowOfTwo = System.Math.Pow(2, iExp)
            Expnt = PowOfTwo / 2
            iff = &H400000
            ' For 1.5, the words are 16320 and 0. The exponent is 0, the mantissa is 4194304 with
            ' only bit 22 set, and the result is 1 + 0.5.
            For i = 1 To 23
                iTemp = MantNo And iff
                If iTemp <> 0 Then PowOfTwo = PowOfTwo + Expnt
                iff = iff / 2
                Expnt = Expnt / 2
            Next
            ' The sign bit only negates the value built from exponent and mantissa.
            If Sign <> 0 Then PowOfTwo = -1.0# * PowOfTwo
            fp2 = PowOfTwo
        End If
        IntegerToIEEE754 = fp2
    End Function
    ''' <summary>
    ''' Splits a Single into the high and low 16-bit words of its IEEE single-precision pattern and
    ''' leaves them in lwd32 and lwd10.
    ''' </summary>
    Public Sub ConvertToIEEE754(ByRef fp As Single)
        Dim i, ib32, ib10 As Integer
        Dim lMant As Object
        Dim iMant As Integer
        Dim iSign As Integer
        Dim iExp As Integer
        Dim j As Object
        Dim testconvert As Single
        Dim iw2to23 As Integer
        Dim powoftwo As Single
        Dim expnt As Object

        ' Zero takes the else branch and produces two zero words.
        If fp <> 0 Then
            'Check sign = bit 31
            iSign = 0
            iExp = 0
            If fp < 0 Then
                iSign = 1
                ' fp is ByRef and is negated and reduced in place, so the caller's variable no
                ' longer holds the original value afterwards.
                fp = fp * -1.0#
            End If
            'Calc exponent
            lMant = fp
            ' Halving until below 1, then doubling once, finds the exponent. For 6: 3, 1.5, 0.75
            ' gives iExp 3, then back to 1.5 with iExp 2.
            If fp >= 2.0# Then
                Do While lMant >= 1
                    lMant = lMant / 2
                    iExp = iExp + 1
                Loop
                lMant = lMant * 2
                iExp = iExp - 1
            End If
            ' Values below 1 are doubled until they reach 1. For 0.25 that takes two steps, giving
            ' iExp -2. Values from 1 up to 2 keep iExp 0.
            If fp < 1.0# Then
                Do While lMant < 1
                    lMant = lMant * 2
                    iExp = iExp - 1
                Loop
            End If
            lMant = lMant - 1
            'calculate mantissa
            iMant = 0
            ' After the leading power of two is removed, the remainder is converted greedily into
            ' 23 bits, from 2^(iExp - 1) downward.
            fp = fp - System.Math.Pow(2, iExp)
            expnt = iExp - 1
            For j = 1 To 23
                powoftwo = 2 ^ expnt
                expnt = expnt - 1
                iMant = iMant * 2
                If fp >= powoftwo Then
                    fp = fp - powoftwo
                    iMant = iMant Or 1
                End If
            Next

            'Now work out bits 16-30
            'first shift all bits 7 left
            lwd32 = iSign * 32768 + (127 + iExp) * 128
            'get 16-23 of mantissa into lower byte
            iw2to23 = 65536
            ' For 6.0: (127 + 2) * 128 = 16512, OR iMant \ 65536 = 64, gives 16576. The low word
            ' is 0, forming the pattern of 6.0.
            lwd32 = lwd32 Or (iMant \ iw2to23)

            'Finally put 0-15 into 2 byte word
            'Get lower word
            lwd10 = iMant Mod 65536
        Else
            iSign = 0
            iExp = 0
            iMant = 0
            ' Zero gives both output words 0.
            lwd32 = 0
            lwd10 = 0
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' Returns TIMEOUT when more than iTimeinterval seconds have passed since uOld_time, otherwise
    ''' NOERROR; both are seconds since midnight as given by Timer.
    ''' </summary>
    Public Function CheckTime(ByRef uOld_time As Single, ByRef iTimeinterval As Single) As Short
        ' Reads the current seconds since midnight from Timer and compares the elapsed time
        ' against the interval.
        Dim uNew_time As Single
        Dim iElapsed_time As Single
        Dim imsgs As Single
        Dim i As Short
        Dim iHours As Short
        Dim iMin As Short
        Dim iCent As Short
        Dim scrap As Single

        iElapsed_time = 0.0#
        uNew_time = DateAndTime.Timer

        ' A start time later than the current time means midnight has passed, so a day of 86400
        ' seconds is added. A start of 86390 and a now of 5 give 15 seconds.
        If uOld_time <= uNew_time Then
            iElapsed_time = uNew_time - uOld_time
        Else
            uNew_time = uNew_time + 86400
            iElapsed_time = uNew_time - uOld_time
        End If

        ' The comparison is strict, so an elapsed time exactly equal to the interval still returns
        ' NOERROR.
        If iElapsed_time > iTimeinterval Then
            CheckTime = TIMEOUT
        Else
            CheckTime = NOERROR
        End If

    End Function

End Module
