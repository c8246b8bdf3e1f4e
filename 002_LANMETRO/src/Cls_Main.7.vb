Imports System.IO
Imports Directory = System.IO.Directory
Imports File = System.IO.File
Imports Path = System.IO.Path


Partial Public Class Cls_Main


    Partial Public Class CYRIBEX_ChangeCodeTable
        ''' <summary>
        ''' Fills the table by writing a fixed code at a fixed position. The ''n line above each
        ''' assignment is the code being written, not the position, so ''0 at ByteCls_Data(73) means
        ''' position 73 receives 0. The assignments run in order, so if the array is Nothing the
        ''' first write throws and nothing changes. If the array is shorter than 256, every write
        ''' before the first out-of-range position has already happened and stays. The empty Catch
        ''' hides either failure, so the caller cannot tell a full table from a partial one.
        ''' </summary>
        Private Sub SetCode9()
            ' Any exception ends the fill at the failing assignment, and the method returns
            ' normally.
            Try
                ''0
                ByteCls_Data(73) = &H0
                ''1
                ByteCls_Data(48) = &H1
                ''2
                ByteCls_Data(50) = &H2
                ''3
                ByteCls_Data(158) = &H3
                ''4
                ByteCls_Data(188) = &H4
                ''5
                ByteCls_Data(28) = &H5
                ''6
                ByteCls_Data(154) = &H6
                ''7
                ByteCls_Data(11) = &H7
                ''8
                ByteCls_Data(168) = &H8
                ''9
                ByteCls_Data(184) = &H9
                ''10
                ByteCls_Data(62) = &HA
                ''11
                ByteCls_Data(161) = &HB
                ''12
                ByteCls_Data(0) = &HC
                ''13
                ByteCls_Data(99) = &HD
                ''14
                ByteCls_Data(85) = &HE
                ''15
                ByteCls_Data(207) = &HF
                ''16
                ByteCls_Data(231) = &H10
                ''17
                ByteCls_Data(37) = &H11
                ''18
                ByteCls_Data(248) = &H12
                ''19
                ByteCls_Data(38) = &H13
                ''20
                ByteCls_Data(79) = &H14
                ''21
                ByteCls_Data(222) = &H15
                ''22
                ByteCls_Data(122) = &H16
                ''23
                ByteCls_Data(223) = &H17
                ''24
                ByteCls_Data(18) = &H18
                ''25
                ByteCls_Data(164) = &H19
                ''26
                ByteCls_Data(220) = &H1A
                ''27
                ByteCls_Data(4) = &H1B
                ''28
                ByteCls_Data(123) = &H1C
                ''29
                ByteCls_Data(227) = &H1D
                ''30
                ByteCls_Data(174) = &H1E
                ''31
                ByteCls_Data(9) = &H1F
                ''32
                ByteCls_Data(53) = &H20
                ''33
                ByteCls_Data(183) = &H21
                ''34
                ByteCls_Data(219) = &H22
                ''35
                ByteCls_Data(126) = &H23
                ''36
                ByteCls_Data(96) = &H24
                ''37
                ByteCls_Data(252) = &H25
                ''38
                ByteCls_Data(98) = &H26
                ''39
                ByteCls_Data(46) = &H27
                ''40
                ByteCls_Data(34) = &H28
                ''41
                ByteCls_Data(192) = &H29
                ''42
                ByteCls_Data(202) = &H2A
                ''43
                ByteCls_Data(3) = &H2B
                ''44
                ByteCls_Data(173) = &H2C
                ''45
                ByteCls_Data(91) = &H2D
                ''46
                ByteCls_Data(233) = &H2E
                ''47
                ByteCls_Data(251) = &H2F
                ''48
                ByteCls_Data(51) = &H30
                ''49
                ByteCls_Data(204) = &H31
                ''50
                ByteCls_Data(153) = &H32
                ''51
                ByteCls_Data(6) = &H33
                ''52
                ByteCls_Data(1) = &H34
                ''53
                ByteCls_Data(170) = &H35
                ''54
                ByteCls_Data(160) = &H36
                ''55
                ByteCls_Data(76) = &H37
                ''56
                ByteCls_Data(215) = &H38
                ''57
                ByteCls_Data(61) = &H39
                ''58
                ByteCls_Data(105) = &H3A
                ''59
                ByteCls_Data(237) = &H3B
                ''60
                ByteCls_Data(181) = &H3C
                ''61
                ByteCls_Data(127) = &H3D
                ''62
                ByteCls_Data(8) = &H3E
                ''63
                ByteCls_Data(21) = &H3F
                ''64
                ByteCls_Data(14) = &H40
                ''65
                ByteCls_Data(155) = &H41
                ''66
                ByteCls_Data(17) = &H42
                ''67
                ByteCls_Data(166) = &H43
                ''68
                ByteCls_Data(92) = &H44
                ''69
                ByteCls_Data(214) = &H45
                ''70
                ByteCls_Data(162) = &H46
                ''71
                ByteCls_Data(119) = &H47
                ''72
                ByteCls_Data(200) = &H48
                ''73
                ByteCls_Data(190) = &H49
                ''74
                ByteCls_Data(142) = &H4A
                ''75
                ByteCls_Data(196) = &H4B
                ''76
                ByteCls_Data(43) = &H4C
                ''77
                ByteCls_Data(186) = &H4D
                ''78
                ByteCls_Data(254) = &H4E
                ''79
                ByteCls_Data(24) = &H4F
                ''80
                ByteCls_Data(36) = &H50
                ''81
                ByteCls_Data(216) = &H51
                ''82
                ByteCls_Data(246) = &H52
                ''83
                ByteCls_Data(35) = &H53
                ''84
                ByteCls_Data(211) = &H54
                ''85
                ByteCls_Data(208) = &H55
                ''86
                ByteCls_Data(121) = &H56
                ''87
                ByteCls_Data(146) = &H57
                ''88
                ByteCls_Data(47) = &H58
                ''89
                ByteCls_Data(179) = &H59
                ''90
                ByteCls_Data(136) = &H5A
                ''91
                ByteCls_Data(128) = &H5B
                ''92
                ByteCls_Data(45) = &H5C
                ''93
                ByteCls_Data(250) = &H5D
                ''94
                ByteCls_Data(63) = &H5E
                ''95
                ByteCls_Data(197) = &H5F
                ''96
                ByteCls_Data(95) = &H60
                ''97
                ByteCls_Data(7) = &H61
                ''98
                ByteCls_Data(156) = &H62
                ''99
                ByteCls_Data(44) = &H63
                ''100
                ByteCls_Data(54) = &H64
                ''101
                ByteCls_Data(93) = &H65
                ''102
                ByteCls_Data(102) = &H66
                ''103
                ByteCls_Data(12) = &H67
                ''104
                ByteCls_Data(177) = &H68
                ''105
                ByteCls_Data(139) = &H69
                ''106
                ByteCls_Data(213) = &H6A
                ''107
                ByteCls_Data(175) = &H6B
                ''108
                ByteCls_Data(167) = &H6C
                ''109
                ByteCls_Data(198) = &H6D
                ''110
                ByteCls_Data(249) = &H6E
                ''111
                ByteCls_Data(180) = &H6F
                ''112
                ByteCls_Data(118) = &H70
                ''113
                ByteCls_Data(55) = &H71
                ''114
                ByteCls_Data(124) = &H72
                ''115
                ByteCls_Data(65) = &H73
                ''116
                ByteCls_Data(25) = &H74
                ''117
                ByteCls_Data(253) = &H75
                ''118
                ByteCls_Data(137) = &H76
                ''119
                ByteCls_Data(83) = &H77
                ''120
                ByteCls_Data(152) = &H78
                ''121
                ByteCls_Data(141) = &H79
                ''122
                ByteCls_Data(52) = &H7A
                ''123
                ByteCls_Data(133) = &H7B
                ''124
                ByteCls_Data(209) = &H7C
                ''125
                ByteCls_Data(182) = &H7D
                ''126
                ByteCls_Data(234) = &H7E
                ''127
                ByteCls_Data(64) = &H7F
                ''128
                ByteCls_Data(49) = &H80
                ''129
                ByteCls_Data(66) = &H81
                ''130
                ByteCls_Data(59) = &H82
                ''131
                ByteCls_Data(23) = &H83
                ''132
                ByteCls_Data(138) = &H84
                ''133
                ByteCls_Data(114) = &H85
                ''134
                ByteCls_Data(212) = &H86
                ''135
                ByteCls_Data(108) = &H87
                ''136
                ByteCls_Data(244) = &H88
                ''137
                ByteCls_Data(157) = &H89
                ''138
                ByteCls_Data(70) = &H8A
                ''139
                ByteCls_Data(113) = &H8B
                ''140
                ByteCls_Data(13) = &H8C
                ''141
                ByteCls_Data(150) = &H8D
                ''142
                ByteCls_Data(42) = &H8E
                ''143
                ByteCls_Data(241) = &H8F
                ''144
                ByteCls_Data(120) = &H90
                ''145
                ByteCls_Data(111) = &H91
                ''146
                ByteCls_Data(193) = &H92
                ''147
                ByteCls_Data(217) = &H93
                ''148
                ByteCls_Data(94) = &H94
                ''149
                ByteCls_Data(144) = &H95
                ''150
                ByteCls_Data(5) = &H96
                ''151
                ByteCls_Data(203) = &H97
                ''152
                ByteCls_Data(26) = &H98
                ''153
                ByteCls_Data(143) = &H99
                ''154
                ByteCls_Data(221) = &H9A
                ''155
                ByteCls_Data(104) = &H9B
                ''156
                ByteCls_Data(151) = &H9C
                ''157
                ByteCls_Data(135) = &H9D
                ''158
                ByteCls_Data(194) = &H9E
                ''159
                ByteCls_Data(41) = &H9F
                ''160
                ByteCls_Data(69) = &HA0
                ''161
                ByteCls_Data(172) = &HA1
                ''162
                ByteCls_Data(29) = &HA2
                ''163
                ByteCls_Data(101) = &HA3
                ''164
                ByteCls_Data(178) = &HA4
                ''165
                ByteCls_Data(224) = &HA5
                ''166
                ByteCls_Data(90) = &HA6
                ''167
                ByteCls_Data(110) = &HA7
                ''168
                ByteCls_Data(86) = &HA8
                ''169
                ByteCls_Data(68) = &HA9
                ''170
                ByteCls_Data(81) = &HAA
                ''171
                ByteCls_Data(132) = &HAB
                ''172
                ByteCls_Data(100) = &HAC
                ''173
                ByteCls_Data(206) = &HAD
                ''174
                ByteCls_Data(89) = &HAE
                ''175
                ByteCls_Data(129) = &HAF
                ''176
                ByteCls_Data(109) = &HB0
                ''177
                ByteCls_Data(229) = &HB1
                ''178
                ByteCls_Data(40) = &HB2
                ''179
                ByteCls_Data(255) = &HB3
                ''180
                ByteCls_Data(77) = &HB4
                ''181
                ByteCls_Data(115) = &HB5
                ''182
                ByteCls_Data(195) = &HB6
                ''183
                ByteCls_Data(218) = &HB7
                ''184
                ByteCls_Data(71) = &HB8
                ''185
                ByteCls_Data(187) = &HB9
                ''186
                ByteCls_Data(228) = &HBA
                ''187
                ByteCls_Data(19) = &HBB
                ''188
                ByteCls_Data(201) = &HBC
                ''189
                ByteCls_Data(245) = &HBD
                ''190
                ByteCls_Data(125) = &HBE
                ''191
                ByteCls_Data(145) = &HBF
                ''192
                ByteCls_Data(72) = &HC0
                ''193
                ByteCls_Data(236) = &HC1
                ''194
                ByteCls_Data(163) = &HC2
                ''195
                ByteCls_Data(116) = &HC3
                ''196
                ByteCls_Data(225) = &HC4
                ''197
                ByteCls_Data(2) = &HC5
                ''198
                ByteCls_Data(67) = &HC6
                ''199
                ByteCls_Data(169) = &HC7
                ''200
                ByteCls_Data(60) = &HC8
                ''201
                ByteCls_Data(205) = &HC9
                ''202
                ByteCls_Data(140) = &HCA
                ''203
                ByteCls_Data(238) = &HCB
                ''204
                ByteCls_Data(80) = &HCC
                ''205
                ByteCls_Data(189) = &HCD
                ''206
                ByteCls_Data(32) = &HCE
                ''207
                ByteCls_Data(106) = &HCF
                ''208
                ByteCls_Data(75) = &HD0
                ''209
                ByteCls_Data(20) = &HD1
                ''210
                ByteCls_Data(30) = &HD2
                ''211
                ByteCls_Data(191) = &HD3
                ''212
                ByteCls_Data(97) = &HD4
                ''213
                ByteCls_Data(230) = &HD5
                ''214
                ByteCls_Data(78) = &HD6
                ''215
                ByteCls_Data(232) = &HD7
                ''216
                ByteCls_Data(149) = &HD8
                ''217
                ByteCls_Data(159) = &HD9
                ''218
                ByteCls_Data(171) = &HDA
                ''219
                ByteCls_Data(22) = &HDB
                ''220
                ByteCls_Data(87) = &HDC
                ''221
                ByteCls_Data(112) = &HDD
                ''222
                ByteCls_Data(107) = &HDE
                ''223
                ByteCls_Data(31) = &HDF
                ''224
                ByteCls_Data(84) = &HE0
                ''225
                ByteCls_Data(57) = &HE1
                ''226
                ByteCls_Data(210) = &HE2
                ''227
                ByteCls_Data(58) = &HE3
                ''228
                ByteCls_Data(82) = &HE4
                ''229
                ByteCls_Data(185) = &HE5
                ''230
                ByteCls_Data(27) = &HE6
                ''231
                ByteCls_Data(239) = &HE7
                ''232
                ByteCls_Data(147) = &HE8
                ''233
                ByteCls_Data(247) = &HE9
                ''234
                ByteCls_Data(88) = &HEA
                ''235
                ByteCls_Data(240) = &HEB
                ''236
                ByteCls_Data(39) = &HEC
                ''237
                ByteCls_Data(117) = &HED
                ''238
                ByteCls_Data(15) = &HEE
                ''239
                ByteCls_Data(226) = &HEF
                ''240
                ByteCls_Data(165) = &HF0
                ''241
                ByteCls_Data(33) = &HF1
                ''242
                ByteCls_Data(103) = &HF2
                ''243
                ByteCls_Data(56) = &HF3
                ''244
                ByteCls_Data(242) = &HF4
                ''245
                ByteCls_Data(134) = &HF5
                ''246
                ByteCls_Data(148) = &HF6
                ''247
                ByteCls_Data(176) = &HF7
                ''248
                ByteCls_Data(199) = &HF8
                ''249
                ByteCls_Data(74) = &HF9
                ''250
                ByteCls_Data(16) = &HFA
                ''251
                ByteCls_Data(235) = &HFB
                ''252
                ByteCls_Data(243) = &HFC
                ''253
                ByteCls_Data(130) = &HFD
                ''254
                ByteCls_Data(131) = &HFE
                ''255
                ByteCls_Data(10) = &HFF
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Same layout as SetCode9 with its own fixed position-to-code pairs. The ''n line is again
        ''' the code written, and the same partial-fill behaviour applies on failure. Positions this
        ''' method does not assign keep whatever an earlier fill left there.
        ''' </summary>
        Private Sub SetCode10()
            ' A failure stops the fill at that assignment and is swallowed here.
            Try
                ''0
                ByteCls_Data(202) = &H0
                ''1
                ByteCls_Data(103) = &H1
                ''2
                ByteCls_Data(184) = &H2
                ''3
                ByteCls_Data(196) = &H3
                ''4
                ByteCls_Data(13) = &H4
                ''5
                ByteCls_Data(104) = &H5
                ''6
                ByteCls_Data(30) = &H6
                ''7
                ByteCls_Data(77) = &H7
                ''8
                ByteCls_Data(48) = &H8
                ''9
                ByteCls_Data(250) = &H9
                ''10
                ByteCls_Data(39) = &HA
                ''11
                ByteCls_Data(70) = &HB
                ''12
                ByteCls_Data(122) = &HC
                ''13
                ByteCls_Data(120) = &HD
                ''14
                ByteCls_Data(247) = &HE
                ''15
                ByteCls_Data(8) = &HF
                ''16
                ByteCls_Data(241) = &H10
                ''17
                ByteCls_Data(37) = &H11
                ''18
                ByteCls_Data(34) = &H12
                ''19
                ByteCls_Data(215) = &H13
                ''20
                ByteCls_Data(204) = &H14
                ''21
                ByteCls_Data(68) = &H15
                ''22
                ByteCls_Data(105) = &H16
                ''23
                ByteCls_Data(10) = &H17
                ''24
                ByteCls_Data(179) = &H18
                ''25
                ByteCls_Data(132) = &H19
                ''26
                ByteCls_Data(59) = &H1A
                ''27
                ByteCls_Data(172) = &H1B
                ''28
                ByteCls_Data(231) = &H1C
                ''29
                ByteCls_Data(46) = &H1D
                ''30
                ByteCls_Data(94) = &H1E
                ''31
                ByteCls_Data(106) = &H1F
                ''32
                ByteCls_Data(65) = &H20
                ''33
                ByteCls_Data(109) = &H21
                ''34
                ByteCls_Data(252) = &H22
                ''35
                ByteCls_Data(52) = &H23
                ''36
                ByteCls_Data(92) = &H24
                ''37
                ByteCls_Data(74) = &H25
                ''38
                ByteCls_Data(209) = &H26
                ''39
                ByteCls_Data(166) = &H27
                ''40
                ByteCls_Data(192) = &H28
                ''41
                ByteCls_Data(176) = &H29
                ''42
                ByteCls_Data(32) = &H2A
                ''43
                ByteCls_Data(212) = &H2B
                ''44
                ByteCls_Data(191) = &H2C
                ''45
                ByteCls_Data(4) = &H2D
                ''46
                ByteCls_Data(133) = &H2E
                ''47
                ByteCls_Data(24) = &H2F
                ''48
                ByteCls_Data(197) = &H30
                ''49
                ByteCls_Data(158) = &H31
                ''50
                ByteCls_Data(111) = &H32
                ''51
                ByteCls_Data(156) = &H33
                ''52
                ByteCls_Data(160) = &H34
                ''53
                ByteCls_Data(35) = &H35
                ''54
                ByteCls_Data(217) = &H36
                ''55
                ByteCls_Data(224) = &H37
                ''56
                ByteCls_Data(205) = &H38
                ''57
                ByteCls_Data(246) = &H39
                ''58
                ByteCls_Data(40) = &H3A
                ''59
                ByteCls_Data(79) = &H3B
                ''60
                ByteCls_Data(228) = &H3C
                ''61
                ByteCls_Data(126) = &H3D
                ''62
                ByteCls_Data(102) = &H3E
                ''63
                ByteCls_Data(19) = &H3F
                ''64
                ByteCls_Data(225) = &H40
                ''65
                ByteCls_Data(28) = &H41
                ''66
                ByteCls_Data(232) = &H42
                ''67
                ByteCls_Data(165) = &H43
                ''68
                ByteCls_Data(12) = &H44
                ''69
                ByteCls_Data(182) = &H45
                ''70
                ByteCls_Data(73) = &H46
                ''71
                ByteCls_Data(29) = &H47
                ''72
                ByteCls_Data(81) = &H48
                ''73
                ByteCls_Data(144) = &H49
                ''74
                ByteCls_Data(31) = &H4A
                ''75
                ByteCls_Data(54) = &H4B
                ''76
                ByteCls_Data(200) = &H4C
                ''77
                ByteCls_Data(154) = &H4D
                ''78
                ByteCls_Data(130) = &H4E
                ''79
                ByteCls_Data(1) = &H4F
                ''80
                ByteCls_Data(75) = &H50
                ''81
                ByteCls_Data(125) = &H51
                ''82
                ByteCls_Data(64) = &H52
                ''83
                ByteCls_Data(141) = &H53
                ''84
                ByteCls_Data(138) = &H54
                ''85
                ByteCls_Data(148) = &H55
                ''86
                ByteCls_Data(44) = &H56
                ''87
                ByteCls_Data(62) = &H57
                ''88
                ByteCls_Data(41) = &H58
                ''89
                ByteCls_Data(124) = &H59
                ''90
                ByteCls_Data(9) = &H5A
                ''91
                ByteCls_Data(210) = &H5B
                ''92
                ByteCls_Data(155) = &H5C
                ''93
                ByteCls_Data(50) = &H5D
                ''94
                ByteCls_Data(243) = &H5E
                ''95
                ByteCls_Data(218) = &H5F
                ''96
                ByteCls_Data(129) = &H60
                ''97
                ByteCls_Data(22) = &H61
                ''98
                ByteCls_Data(66) = &H62
                ''99
                ByteCls_Data(21) = &H63
                ''100
                ByteCls_Data(251) = &H64
                ''101
                ByteCls_Data(161) = &H65
                ''102
                ByteCls_Data(174) = &H66
                ''103
                ByteCls_Data(49) = &H67
                ''104
                ByteCls_Data(139) = &H68
                ''105
                ByteCls_Data(113) = &H69
                ''106
                ByteCls_Data(193) = &H6A
                ''107
                ByteCls_Data(88) = &H6B
                ''108
                ByteCls_Data(199) = &H6C
                ''109
                ByteCls_Data(87) = &H6D
                ''110
                ByteCls_Data(173) = &H6E
                ''111
                ByteCls_Data(116) = &H6F
                ''112
                ByteCls_Data(26) = &H70
                ''113
                ByteCls_Data(235) = &H71
                ''114
                ByteCls_Data(175) = &H72
                ''115
                ByteCls_Data(208) = &H73
                ''116
                ByteCls_Data(169) = &H74
                ''117
                ByteCls_Data(181) = &H75
                ''118
                ByteCls_Data(45) = &H76
                ''119
                ByteCls_Data(82) = &H77
                ''120
                ByteCls_Data(150) = &H78
                ''121
                ByteCls_Data(100) = &H79
                ''122
                ByteCls_Data(36) = &H7A
                ''123
                ByteCls_Data(114) = &H7B
                ''124
                ByteCls_Data(18) = &H7C
                ''125
                ByteCls_Data(223) = &H7D
                ''126
                ByteCls_Data(57) = &H7E
                ''127
                ByteCls_Data(14) = &H7F
                ''128
                ByteCls_Data(5) = &H80
                ''129
                ByteCls_Data(159) = &H81
                ''130
                ByteCls_Data(118) = &H82
                ''131
                ByteCls_Data(89) = &H83
                ''132
                ByteCls_Data(112) = &H84
                ''133
                ByteCls_Data(56) = &H85
                ''134
                ByteCls_Data(123) = &H86
                ''135
                ByteCls_Data(255) = &H87
                ''136
                ByteCls_Data(20) = &H88
                ''137
                ByteCls_Data(136) = &H89
                ''138
                ByteCls_Data(128) = &H8A
                ''139
                ByteCls_Data(187) = &H8B
                ''140
                ByteCls_Data(67) = &H8C
                ''141
                ByteCls_Data(98) = &H8D
                ''142
                ByteCls_Data(146) = &H8E
                ''143
                ByteCls_Data(248) = &H8F
                ''144
                ByteCls_Data(194) = &H90
                ''145
                ByteCls_Data(236) = &H91
                ''146
                ByteCls_Data(167) = &H92
                ''147
                ByteCls_Data(91) = &H93
                ''148
                ByteCls_Data(95) = &H94
                ''149
                ByteCls_Data(164) = &H95
                ''150
                ByteCls_Data(234) = &H96
                ''151
                ByteCls_Data(85) = &H97
                ''152
                ByteCls_Data(7) = &H98
                ''153
                ByteCls_Data(72) = &H99
                ''154
                ByteCls_Data(239) = &H9A
                ''155
                ByteCls_Data(151) = &H9B
                ''156
                ByteCls_Data(27) = &H9C
                ''157
                ByteCls_Data(221) = &H9D
                ''158
                ByteCls_Data(55) = &H9E
                ''159
                ByteCls_Data(178) = &H9F
                ''160
                ByteCls_Data(145) = &HA0
                ''161
                ByteCls_Data(237) = &HA1
                ''162
                ByteCls_Data(157) = &HA2
                ''163
                ByteCls_Data(42) = &HA3
                ''164
                ByteCls_Data(93) = &HA4
                ''165
                ByteCls_Data(153) = &HA5
                ''166
                ByteCls_Data(140) = &HA6
                ''167
                ByteCls_Data(76) = &HA7
                ''168
                ByteCls_Data(195) = &HA8
                ''169
                ByteCls_Data(189) = &HA9
                ''170
                ByteCls_Data(23) = &HAA
                ''171
                ByteCls_Data(162) = &HAB
                ''172
                ByteCls_Data(149) = &HAC
                ''173
                ByteCls_Data(254) = &HAD
                ''174
                ByteCls_Data(51) = &HAE
                ''175
                ByteCls_Data(253) = &HAF
                ''176
                ByteCls_Data(249) = &HB0
                ''177
                ByteCls_Data(3) = &HB1
                ''178
                ByteCls_Data(78) = &HB2
                ''179
                ByteCls_Data(53) = &HB3
                ''180
                ByteCls_Data(115) = &HB4
                ''181
                ByteCls_Data(96) = &HB5
                ''182
                ByteCls_Data(206) = &HB6
                ''183
                ByteCls_Data(119) = &HB7
                ''184
                ByteCls_Data(216) = &HB8
                ''185
                ByteCls_Data(142) = &HB9
                ''186
                ByteCls_Data(143) = &HBA
                ''187
                ByteCls_Data(0) = &HBB
                ''188
                ByteCls_Data(99) = &HBC
                ''189
                ByteCls_Data(127) = &HBD
                ''190
                ByteCls_Data(214) = &HBE
                ''191
                ByteCls_Data(60) = &HBF
                ''192
                ByteCls_Data(108) = &HC0
                ''193
                ByteCls_Data(131) = &HC1
                ''194
                ByteCls_Data(58) = &HC2
                ''195
                ByteCls_Data(83) = &HC3
                ''196
                ByteCls_Data(84) = &HC4
                ''197
                ByteCls_Data(238) = &HC5
                ''198
                ByteCls_Data(43) = &HC6
                ''199
                ByteCls_Data(171) = &HC7
                ''200
                ByteCls_Data(2) = &HC8
                ''201
                ByteCls_Data(15) = &HC9
                ''202
                ByteCls_Data(152) = &HCA
                ''203
                ByteCls_Data(38) = &HCB
                ''204
                ByteCls_Data(201) = &HCC
                ''205
                ByteCls_Data(188) = &HCD
                ''206
                ByteCls_Data(198) = &HCE
                ''207
                ByteCls_Data(227) = &HCF
                ''208
                ByteCls_Data(185) = &HD0
                ''209
                ByteCls_Data(230) = &HD1
                ''210
                ByteCls_Data(101) = &HD2
                ''211
                ByteCls_Data(121) = &HD3
                ''212
                ByteCls_Data(242) = &HD4
                ''213
                ByteCls_Data(220) = &HD5
                ''214
                ByteCls_Data(177) = &HD6
                ''215
                ByteCls_Data(63) = &HD7
                ''216
                ByteCls_Data(163) = &HD8
                ''217
                ByteCls_Data(86) = &HD9
                ''218
                ByteCls_Data(137) = &HDA
                ''219
                ByteCls_Data(71) = &HDB
                ''220
                ByteCls_Data(147) = &HDC
                ''221
                ByteCls_Data(226) = &HDD
                ''222
                ByteCls_Data(69) = &HDE
                ''223
                ByteCls_Data(180) = &HDF
                ''224
                ByteCls_Data(229) = &HE0
                ''225
                ByteCls_Data(244) = &HE1
                ''226
                ByteCls_Data(240) = &HE2
                ''227
                ByteCls_Data(6) = &HE3
                ''228
                ByteCls_Data(17) = &HE4
                ''229
                ByteCls_Data(190) = &HE5
                ''230
                ByteCls_Data(183) = &HE6
                ''231
                ByteCls_Data(134) = &HE7
                ''232
                ByteCls_Data(110) = &HE8
                ''233
                ByteCls_Data(233) = &HE9
                ''234
                ByteCls_Data(213) = &HEA
                ''235
                ByteCls_Data(90) = &HEB
                ''236
                ByteCls_Data(211) = &HEC
                ''237
                ByteCls_Data(186) = &HED
                ''238
                ByteCls_Data(203) = &HEE
                ''239
                ByteCls_Data(16) = &HEF
                ''240
                ByteCls_Data(25) = &HF0
                ''241
                ByteCls_Data(222) = &HF1
                ''242
                ByteCls_Data(219) = &HF2
                ''243
                ByteCls_Data(33) = &HF3
                ''244
                ByteCls_Data(61) = &HF4
                ''245
                ByteCls_Data(97) = &HF5
                ''246
                ByteCls_Data(107) = &HF6
                ''247
                ByteCls_Data(11) = &HF7
                ''248
                ByteCls_Data(117) = &HF8
                ''249
                ByteCls_Data(80) = &HF9
                ''250
                ByteCls_Data(245) = &HFA
                ''251
                ByteCls_Data(168) = &HFB
                ''252
                ByteCls_Data(47) = &HFC
                ''253
                ByteCls_Data(170) = &HFD
                ''254
                ByteCls_Data(135) = &HFE
                ''255
                ByteCls_Data(207) = &HFF
            Catch ex As Exception

            End Try
        End Sub
    End Class

    ''' <summary>
    ''' One compared entry. It holds the file's attributes, times and sizes as plain fields
    ''' alongside FInfo, so these values can be kept and compared without going back to FInfo.
    ''' </summary>
    Public Class CYRIBEXCompListItem
        ''' <summary>
        ''' Reference to the file entry this item describes, from System.IO. It starts as Nothing,
        ''' and nothing in this class sets it. FileInfo caches its state on first read and only
        ''' picks up later changes on disk after Refresh. So the F_ fields below and the values read
        ''' through FInfo can differ if one side is refreshed and the other is not. Code that reads
        ''' FInfo must allow for Nothing. It must also allow for FileInfo members that throw when
        ''' the file no longer exists.
        ''' </summary>
        Public FInfo As FileInfo
        ''' <summary>
        ''' Plain Integer with a default of 0 and no range check. An entry whose number was never
        ''' assigned therefore reads the same as one given 0 on purpose. Any Integer, including
        ''' negatives, is accepted, so any meaning attached to particular values has to be kept by
        ''' the code that writes this field.
        ''' </summary>
        Public EqualFileNo As Integer
        ''' <summary>
        ''' Also an unchecked Integer that defaults to 0, so an entry created without setting it
        ''' cannot be told apart from one set to 0. Nothing here limits it to a fixed set of values.
        ''' Comparisons on it depend entirely on the values the writing code chooses.
        ''' </summary>
        Public SourceOrDestination As Integer
        ''' <summary>
        ''' Starts as None, so an entry whose attributes were never set reads as having no attribute
        ''' flags.
        ''' </summary>
        Public F_Attributes As FileAttributes = CType(0, FileAttributes)
        ''' <summary>
        ''' Defaults to DateTime.MinValue with an Unspecified kind until assigned. Comparing against
        ''' MinValue is the only way to spot an unset time. FileInfo.CreationTime reports local time
        ''' while CreationTimeUtc reports UTC, so values copied from one must only be compared with
        ''' values taken the same way.
        ''' </summary>
        Public F_CreationTime As DateTime
        ''' <summary>
        ''' Same default and comparison rule as F_CreationTime. This copy keeps whatever value was
        ''' written into it and does not follow later reads of the file. A stored value compared
        ''' with a fresh one can differ just because the file was opened in between.
        ''' </summary>
        Public F_LastAccessTime As DateTime
        ''' <summary>
        ''' Same default and local-or-UTC rule as the other two times. A difference between two
        ''' entries here only means the written values differ. The comparison is only as
        ''' fine-grained as the timestamps the file system stored and the code copied in.
        ''' </summary>
        Public F_LastWriteTime As DateTime
        ''' <summary>
        ''' Byte count kept as a plain Long that defaults to 0. An unset entry therefore reads the
        ''' same as an empty file. Reading this field never touches the disk, whereas
        ''' FileInfo.Length throws when the file is missing or the entry is a directory.
        ''' </summary>
        Public F_Length As Long
        ''' <summary>
        ''' Separate from F_Length and also defaulting to 0. Nothing in this class keeps the two in
        ''' step, so code that needs both must set each one itself rather than assume one follows
        ''' the other.
        ''' </summary>
        Public F_CompLength As Long
        ''' <summary>
        ''' Stays Nothing until something assigns it, so readers must allow for Nothing as well as
        ''' an empty array.
        ''' </summary>
        Public F_AccessInfo() As String = Nothing
        ''' <summary>
        ''' Starts as Nothing; nothing here sets it.
        ''' </summary>
        Public Obj As Object = Nothing
    End Class

    ''' <summary>
    ''' One search result row. It defaults to the file-only setting, with no item, text or image key
    ''' until they are assigned.
    ''' </summary>
    Public Class CYRIBEXSearchListItem
        ''' <summary>
        ''' An entry created without setting this is treated as file-only.
        ''' </summary>
        Public Int_FileOrFolder As CYRIBEXSearch_FileOrFolder = CYRIBEXSearch_FileOrFolder.Check_FileOnly
        ''' <summary>
        ''' Declared as Object, so it accepts any value. Callers must cast it back to the type they
        ''' stored before using its members, and a wrong cast fails only at run time. It stays
        ''' Nothing until assigned, so readers must check for Nothing before casting.
        ''' </summary>
        Public Item As Object = Nothing
        ''' <summary>
        ''' Nothing until filled; readers must allow for it.
        ''' </summary>
        Public OutText() As String = Nothing
        ''' <summary>
        ''' Nothing until assigned, not an empty string. Code that only tests for an empty string
        ''' will miss the unset case. String.IsNullOrEmpty covers both states.
        ''' </summary>
        Public ImageKey As String = Nothing
    End Class

    Partial Public Class Main_Comp_FileListSort : Implements IDisposable

        ''' <summary>
        ''' Working copy used only while SortFileList runs. It is Nothing before the first sort and
        ''' after a sort that completes. If the sort throws, the copy is kept here until Dispose.
        ''' </summary>
        Private Cls_FileInfo As ArrayList = Nothing
        ''' <summary>
        ''' Set only when a sort actually runs, so a list of 0 or 1 items leaves the previous style
        ''' in place.
        ''' </summary>
        Private IntCls_SortStyle As NSD_Comp_File_Sort_Style
        ''' <summary>
        ''' Reset to zero at the start of every SortFileList call, so counts do not carry over
        ''' between sorts.
        ''' </summary>
        Private LngCls_SortRuningCounter As Long = 0
        ''' <summary>
        ''' Kept after SortFileList returns and dropped only by Dispose, so the class holds on to
        ''' the label until it is disposed.
        ''' </summary>
        Private Cls_SortRuningCounterLabel As Label = Nothing
        ''' <summary>
        ''' Backing field for SenderForm. It is written only by the property setter and by Dispose,
        ''' so after Dispose the property reads Nothing until it is set again.
        ''' </summary>
        Private Cls_SenderForm As Form = Nothing
        ''' <summary>
        ''' Every field is checked or simply set to Nothing, so calling Dispose more than once does
        ''' no harm. Clearing Cls_FileInfo empties only the working copy. The caller's list is a
        ''' separate ArrayList and keeps its items.
        ''' </summary>
        Public Overridable Sub Dispose() Implements IDisposable.Dispose
            ' Everything inside only clears a list or assigns Nothing. If Cls_FileInfo.Clear
            ' throws, the Catch swallows it, and the later assignments in this block are skipped
            ' for that call. A second Dispose call then repeats the same steps.
            Try
                ' Only non-Nothing when a sort threw before the working copy was released.
                If Cls_FileInfo IsNot Nothing Then
                    ' The working copy is a shallow Clone, so Clear removes only this list's
                    ' references. The entries themselves are not disposed or changed, and the
                    ' caller's list and the list returned from the last sort still hold them.
                    Cls_FileInfo.Clear()
                    ' Dropping the reference after Clear returns the class to its pre-sort state.
                    ' The next SortFileList call assigns a fresh Clone here anyway.
                    Cls_FileInfo = Nothing
                End If

                ' Only this class's reference to the label is released. The label itself is not
                ' disposed, hidden or changed, so it keeps showing whatever it last displayed and
                ' stays owned by the form that holds it.
                Cls_SortRuningCounterLabel = Nothing
                ' Either way the field ends up Nothing, so SenderForm returns Nothing after
                ' Dispose. The form itself is not closed or disposed, and the caller still owns
                ' it.
                If Cls_SenderForm IsNot Nothing Then Cls_SenderForm = Nothing
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Stored only for other members to read. This class never shows or closes the form, and
        ''' Dispose only drops the reference.
        ''' </summary>
        Public Property SenderForm As Form
            Get
                ' Returns the stored reference unchanged. That is Nothing before any set and after
                ' Dispose, so readers must check for Nothing before using the form.
                Return Cls_SenderForm
            End Get
            Set(value As Form)
                ' No check is made, so Nothing is accepted and clears the field. Any previous form
                ' is simply replaced without being touched. Dispose does not block later use, so
                ' setting this after Dispose stores the new form normally.
                Cls_SenderForm = value
            End Set
        End Property
        ''' <summary>
        ''' Sorts a copy of the list and hands the caller a new ArrayList through ClsRef_FileInfo.
        ''' Because ArrayList.Clone is a shallow copy, the entries are the same objects. The
        ''' caller's original ArrayList object keeps its original order, and any other variable
        ''' pointing at it will not see the sort. If ClsRef_FileInfo is Nothing, the first Clone
        ''' throws, the exception is swallowed, and the caller's reference stays Nothing.
        ''' </summary>
        Friend Sub SortFileList(ByRef ClsRef_FileInfo As ArrayList, IntVal_SortStyle As NSD_Comp_File_Sort_Style, ByRef ClsRef_Lable As Label)


            ' Any failure, including during the sort itself, ends up in the empty Catch. In that
            ' case ClsRef_FileInfo is left pointing at the unsorted original and the caller gets
            ' no signal.
            Try

                ''ソートをかけるリストの最初と最後のインデックスをセット
                Dim IntLoc_First As Integer = 0
                ' Last index of the range to sort. It stays 0 when there is nothing to sort, and
                ' the guard below then skips the sort.
                Dim IntLoc_End As Integer = 0

                ' Sorting happens on this copy, so the caller's list is never reordered in place.
                Cls_FileInfo = ClsRef_FileInfo.Clone()

                ''ソート中のカウントをゼロで初期化
                LngCls_SortRuningCounter = 0

                ''処理状況表示ラベルをセット
                Cls_SortRuningCounterLabel = ClsRef_Lable
                ''処理状況をセット
                SetLableCounter()

                ''比較するリストの数が０じゃないかチェック
                If Cls_FileInfo Is Nothing Then
                    ' With no list, the range is empty and the 0 < IntLoc_End test below skips the
                    ' sort.
                    IntLoc_End = 0
                Else
                    ''比較するリストの数（配列の場合は最後の配列の値を返す
                    IntLoc_End = Cls_FileInfo.Count - 1
                End If
                ''比較するリストがある場合のみソートを実行
                If 0 < IntLoc_End Then
                    ''ソート中の実行コードをセット
                    IntCls_SortStyle = IntVal_SortStyle
                    ''ソートを実行
                    SortFileList_Sub(IntLoc_First, IntLoc_End)
                End If
                ' Replaces the caller's reference with a fresh copy of the sorted working list.
                ' For example, a 5-item list is sorted over indexes 0 to 4 and returned as a new
                ' 5-item ArrayList. A list of 0 or 1 items skips the sort and comes back as a
                ' same-order copy.
                ClsRef_FileInfo = Cls_FileInfo.Clone()
                ' Clearing the working copy does not empty the list just returned, because each
                ' Clone has its own storage. Only the shared entries are common to both.
                Cls_FileInfo.Clear()
                ' Releasing the working copy here means a completed sort leaves nothing for
                ' Dispose to clear except the label and form references.
                Cls_FileInfo = Nothing
            Catch ex As Exception

            End Try
        End Sub
    End Class

End Class
