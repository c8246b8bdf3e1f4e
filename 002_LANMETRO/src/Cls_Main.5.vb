' Two private subs each load the shared array ByteCls_Data with a 256-entry lookup table. Each
' writes the values 0 through 255 in ascending order at indices taken from its own fixed list, so
' a read at a listed index returns that index's position in the list. Both subs write into the
' same array without clearing it, so whichever ran last decides what a later lookup sees; for
' example, index 137 reads 0 after SetCode5 but 55 after SetCode6. The array must already exist
' with an upper bound of at least 255, since both lists reach index 255. Any exception stops the
' fill at the failing line and is caught inside the sub, leaving earlier entries in place and
' giving the caller no sign that the table is only partly filled.
Partial Public Class Cls_Main
    Partial Public Class CYRIBEX_ChangeCodeTable

        ''' <summary>
        ''' Builds the first of the two tables in ByteCls_Data. It takes no arguments and returns
        ''' nothing, so its only effect is on the shared array. It has to run after that array is
        ''' allocated and before any code reads the table it builds.
        ''' </summary>
        Private Sub SetCode5()
            ' One Try covers every assignment, so a failure at any line skips all later lines, not
            ' just the bad one. For example, with an array whose upper bound is 200, the fill
            ' would stop at index 244 four lines down, after writing only values 0 through 7.
            Try
                ' The value written on each line equals the number of assignments before it in
                ' this block, counting from 0 here up to 255 on the last line. That keeps every
                ' stored value within the 0 to 255 range of a byte, and each value appears on
                ' exactly one line.
                ByteCls_Data(137) = 0
                ByteCls_Data(152) = 1
                ByteCls_Data(2) = 2
                ByteCls_Data(37) = 3
                ByteCls_Data(41) = 4
                ByteCls_Data(18) = 5
                ByteCls_Data(75) = 6
                ByteCls_Data(125) = 7
                ' Index 244 is the first entry in this list above 200, so it is where a short
                ' array would first throw. Everything from here down would then be left unwritten
                ' by this call.
                ByteCls_Data(244) = 8
                ByteCls_Data(168) = 9
                ByteCls_Data(111) = 10
                ByteCls_Data(171) = 11
                ByteCls_Data(223) = 12
                ByteCls_Data(40) = 13
                ByteCls_Data(133) = 14
                ByteCls_Data(219) = 15
                ByteCls_Data(127) = 16
                ByteCls_Data(161) = 17
                ByteCls_Data(30) = 18
                ByteCls_Data(64) = 19
                ByteCls_Data(129) = 20
                ByteCls_Data(14) = 21
                ByteCls_Data(55) = 22
                ByteCls_Data(96) = 23
                ByteCls_Data(26) = 24
                ByteCls_Data(10) = 25
                ByteCls_Data(122) = 26
                ByteCls_Data(221) = 27
                ByteCls_Data(38) = 28
                ByteCls_Data(36) = 29
                ByteCls_Data(90) = 30
                ByteCls_Data(224) = 31
                ' Indices are not written in ascending order. This line, index 108, follows 224
                ' and precedes 92, so a partial fill leaves scattered entries rather than a
                ' contiguous block.
                ByteCls_Data(108) = 32
                ByteCls_Data(92) = 33
                ByteCls_Data(183) = 34
                ByteCls_Data(140) = 35
                ByteCls_Data(28) = 36
                ByteCls_Data(12) = 37
                ByteCls_Data(204) = 38
                ByteCls_Data(198) = 39
                ByteCls_Data(225) = 40
                ByteCls_Data(252) = 41
                ByteCls_Data(117) = 42
                ByteCls_Data(118) = 43
                ByteCls_Data(243) = 44
                ByteCls_Data(4) = 45
                ByteCls_Data(103) = 46
                ByteCls_Data(202) = 47
                ByteCls_Data(25) = 48
                ByteCls_Data(226) = 49
                ByteCls_Data(245) = 50
                ByteCls_Data(206) = 51
                ByteCls_Data(216) = 52
                ByteCls_Data(104) = 53
                ByteCls_Data(194) = 54
                ByteCls_Data(86) = 55
                ByteCls_Data(174) = 56
                ByteCls_Data(201) = 57
                ByteCls_Data(232) = 58
                ByteCls_Data(181) = 59
                ByteCls_Data(235) = 60
                ByteCls_Data(27) = 61
                ByteCls_Data(166) = 62
                ByteCls_Data(88) = 63
                ' At this point 64 entries, values 0 through 63, have been written. An exception
                ' from here onward would still leave those 64 entries in place.
                ByteCls_Data(43) = 64
                ByteCls_Data(54) = 65
                ByteCls_Data(238) = 66
                ByteCls_Data(155) = 67
                ByteCls_Data(114) = 68
                ByteCls_Data(227) = 69
                ByteCls_Data(109) = 70
                ByteCls_Data(5) = 71
                ByteCls_Data(190) = 72
                ByteCls_Data(72) = 73
                ByteCls_Data(3) = 74
                ByteCls_Data(172) = 75
                ByteCls_Data(182) = 76
                ByteCls_Data(135) = 77
                ByteCls_Data(45) = 78
                ByteCls_Data(192) = 79
                ByteCls_Data(84) = 80
                ByteCls_Data(222) = 81
                ByteCls_Data(163) = 82
                ByteCls_Data(78) = 83
                ByteCls_Data(94) = 84
                ByteCls_Data(153) = 85
                ByteCls_Data(173) = 86
                ByteCls_Data(60) = 87
                ByteCls_Data(130) = 88
                ByteCls_Data(151) = 89
                ByteCls_Data(162) = 90
                ByteCls_Data(159) = 91
                ByteCls_Data(61) = 92
                ByteCls_Data(233) = 93
                ByteCls_Data(251) = 94
                ByteCls_Data(197) = 95
                ByteCls_Data(97) = 96
                ByteCls_Data(170) = 97
                ByteCls_Data(186) = 98
                ByteCls_Data(39) = 99
                ByteCls_Data(51) = 100
                ByteCls_Data(215) = 101
                ByteCls_Data(24) = 102
                ByteCls_Data(98) = 103
                ByteCls_Data(32) = 104
                ByteCls_Data(11) = 105
                ByteCls_Data(71) = 106
                ByteCls_Data(230) = 107
                ByteCls_Data(126) = 108
                ByteCls_Data(99) = 109
                ByteCls_Data(120) = 110
                ByteCls_Data(131) = 111
                ByteCls_Data(203) = 112
                ByteCls_Data(110) = 113
                ByteCls_Data(237) = 114
                ByteCls_Data(132) = 115
                ByteCls_Data(77) = 116
                ByteCls_Data(101) = 117
                ByteCls_Data(147) = 118
                ByteCls_Data(121) = 119
                ByteCls_Data(134) = 120
                ' Index 33 receives 121 here. SetCode6 gives the same index 255 on its last line,
                ' so a lookup of 33 depends entirely on which sub ran last.
                ByteCls_Data(33) = 121
                ByteCls_Data(144) = 122
                ByteCls_Data(150) = 123
                ByteCls_Data(250) = 124
                ByteCls_Data(239) = 125
                ByteCls_Data(52) = 126
                ByteCls_Data(67) = 127
                ' From here onward the values are 128 or higher. Code that copies entries into a
                ' signed 8-bit type would see them wrap to negative numbers, while a Byte or
                ' Integer keeps them as written.
                ByteCls_Data(214) = 128
                ByteCls_Data(195) = 129
                ByteCls_Data(49) = 130
                ByteCls_Data(217) = 131
                ' Index 177 gets 132 under this table, while SetCode6 writes 0 there on its first
                ' line. The two tables therefore disagree from their first entry.
                ByteCls_Data(177) = 132
                ByteCls_Data(50) = 133
                ByteCls_Data(8) = 134
                ByteCls_Data(249) = 135
                ByteCls_Data(23) = 136
                ByteCls_Data(213) = 137
                ByteCls_Data(205) = 138
                ByteCls_Data(148) = 139
                ByteCls_Data(124) = 140
                ' Index 1 maps to 141 in this table but to 208 in SetCode6. This is a worked case
                ' of the same input giving a different lookup result depending on the last table
                ' loaded.
                ByteCls_Data(1) = 141
                ByteCls_Data(210) = 142
                ByteCls_Data(167) = 143
                ByteCls_Data(138) = 144
                ByteCls_Data(46) = 145
                ByteCls_Data(70) = 146
                ByteCls_Data(79) = 147
                ByteCls_Data(116) = 148
                ByteCls_Data(229) = 149
                ByteCls_Data(85) = 150
                ByteCls_Data(105) = 151
                ByteCls_Data(164) = 152
                ByteCls_Data(76) = 153
                ByteCls_Data(199) = 154
                ByteCls_Data(81) = 155
                ByteCls_Data(169) = 156
                ByteCls_Data(29) = 157
                ByteCls_Data(188) = 158
                ByteCls_Data(65) = 159
                ByteCls_Data(115) = 160
                ByteCls_Data(141) = 161
                ByteCls_Data(80) = 162
                ByteCls_Data(176) = 163
                ByteCls_Data(106) = 164
                ByteCls_Data(113) = 165
                ByteCls_Data(42) = 166
                ByteCls_Data(17) = 167
                ByteCls_Data(123) = 168
                ByteCls_Data(87) = 169
                ByteCls_Data(102) = 170
                ByteCls_Data(184) = 171
                ByteCls_Data(73) = 172
                ByteCls_Data(68) = 173
                ByteCls_Data(112) = 174
                ByteCls_Data(91) = 175
                ByteCls_Data(241) = 176
                ByteCls_Data(248) = 177
                ByteCls_Data(254) = 178
                ByteCls_Data(44) = 179
                ByteCls_Data(15) = 180
                ByteCls_Data(180) = 181
                ByteCls_Data(187) = 182
                ByteCls_Data(59) = 183
                ByteCls_Data(212) = 184
                ByteCls_Data(93) = 185
                ByteCls_Data(242) = 186
                ByteCls_Data(47) = 187
                ByteCls_Data(154) = 188
                ByteCls_Data(178) = 189
                ByteCls_Data(57) = 190
                ByteCls_Data(231) = 191
                ByteCls_Data(53) = 192
                ' Index 9 receives 193 here. In SetCode6 the same index receives 98, so no entry
                ' can be assumed to carry over between the two tables.
                ByteCls_Data(9) = 193
                ByteCls_Data(149) = 194
                ByteCls_Data(189) = 195
                ByteCls_Data(193) = 196
                ByteCls_Data(31) = 197
                ByteCls_Data(16) = 198
                ByteCls_Data(211) = 199
                ByteCls_Data(145) = 200
                ByteCls_Data(209) = 201
                ByteCls_Data(62) = 202
                ByteCls_Data(196) = 203
                ByteCls_Data(157) = 204
                ByteCls_Data(34) = 205
                ByteCls_Data(7) = 206
                ByteCls_Data(247) = 207
                ByteCls_Data(107) = 208
                ByteCls_Data(48) = 209
                ByteCls_Data(95) = 210
                ByteCls_Data(158) = 211
                ByteCls_Data(146) = 212
                ByteCls_Data(253) = 213
                ByteCls_Data(119) = 214
                ByteCls_Data(208) = 215
                ByteCls_Data(156) = 216
                ByteCls_Data(83) = 217
                ByteCls_Data(240) = 218
                ByteCls_Data(128) = 219
                ByteCls_Data(185) = 220
                ByteCls_Data(160) = 221
                ByteCls_Data(143) = 222
                ByteCls_Data(13) = 223
                ByteCls_Data(6) = 224
                ByteCls_Data(179) = 225
                ByteCls_Data(234) = 226
                ByteCls_Data(21) = 227
                ' Here the index and the value coincide, both 228. SetCode6 stores 146 at index
                ' 228, so this match holds only while SetCode5's table is the one in place.
                ByteCls_Data(228) = 228
                ' Index 255 is the highest index written by this list, which is why ByteCls_Data
                ' needs an upper bound of at least 255. SetCode6 stores 183 at the same index.
                ByteCls_Data(255) = 229
                ByteCls_Data(66) = 230
                ByteCls_Data(69) = 231
                ByteCls_Data(89) = 232
                ByteCls_Data(142) = 233
                ByteCls_Data(200) = 234
                ByteCls_Data(20) = 235
                ByteCls_Data(136) = 236
                ByteCls_Data(139) = 237
                ByteCls_Data(236) = 238
                ByteCls_Data(63) = 239
                ByteCls_Data(35) = 240
                ByteCls_Data(58) = 241
                ByteCls_Data(82) = 242
                ' Index 0 is written near the end of this list and gets 243. SetCode6 stores 126
                ' there, so even the lowest index depends on which sub ran last.
                ByteCls_Data(0) = 243
                ByteCls_Data(22) = 244
                ByteCls_Data(246) = 245
                ByteCls_Data(175) = 246
                ByteCls_Data(74) = 247
                ByteCls_Data(19) = 248
                ByteCls_Data(207) = 249
                ByteCls_Data(165) = 250
                ByteCls_Data(220) = 251
                ByteCls_Data(56) = 252
                ByteCls_Data(191) = 253
                ByteCls_Data(100) = 254
                ' Reaching past this line means all 256 assignments completed. No flag records
                ' that, so nothing in this code lets a caller tell a full fill from one cut short
                ' by the Catch below.
                ByteCls_Data(218) = 255
            Catch ex As System.Exception

            End Try
        End Sub

        ''' <summary>
        ''' Builds the second table into the same ByteCls_Data array, using the same ascending
        ''' values 0 through 255 but in a different index order. It does not clear the array first,
        ''' so calling it after SetCode5 overwrites the entries at the indices it lists.
        ''' </summary>
        Private Sub SetCode6()
            ' As in SetCode5, one Try wraps every assignment. Here the second line already uses
            ' index 213, so an array with upper bound 200 would keep only value 0 at index 177
            ' before the Catch ends the sub.
            Try
                ' As in SetCode5, the value on each line equals the count of assignments above it
                ' in this block, so values run 0 to 255 with each used once.
                ByteCls_Data(177) = 0
                ByteCls_Data(213) = 1
                ByteCls_Data(192) = 2
                ByteCls_Data(100) = 3
                ByteCls_Data(88) = 4
                ByteCls_Data(159) = 5
                ByteCls_Data(220) = 6
                ByteCls_Data(81) = 7
                ByteCls_Data(17) = 8
                ByteCls_Data(28) = 9
                ByteCls_Data(29) = 10
                ByteCls_Data(31) = 11
                ByteCls_Data(138) = 12
                ByteCls_Data(45) = 13
                ByteCls_Data(179) = 14
                ByteCls_Data(167) = 15
                ByteCls_Data(165) = 16
                ByteCls_Data(111) = 17
                ByteCls_Data(125) = 18
                ByteCls_Data(230) = 19
                ByteCls_Data(35) = 20
                ByteCls_Data(145) = 21
                ByteCls_Data(186) = 22
                ByteCls_Data(134) = 23
                ByteCls_Data(15) = 24
                ByteCls_Data(120) = 25
                ByteCls_Data(251) = 26
                ByteCls_Data(172) = 27
                ByteCls_Data(25) = 28
                ByteCls_Data(103) = 29
                ByteCls_Data(26) = 30
                ByteCls_Data(87) = 31
                ' Index 242 receives 32 here, while SetCode5 stored 242 at index 82. The index and
                ' value ranges overlap fully, so a stored value cannot be told apart from an index
                ' by its size.
                ByteCls_Data(242) = 32
                ByteCls_Data(106) = 33
                ByteCls_Data(131) = 34
                ByteCls_Data(66) = 35
                ByteCls_Data(30) = 36
                ByteCls_Data(239) = 37
                ByteCls_Data(6) = 38
                ByteCls_Data(147) = 39
                ByteCls_Data(215) = 40
                ByteCls_Data(195) = 41
                ByteCls_Data(132) = 42
                ByteCls_Data(133) = 43
                ByteCls_Data(219) = 44
                ByteCls_Data(49) = 45
                ByteCls_Data(62) = 46
                ByteCls_Data(209) = 47
                ByteCls_Data(69) = 48
                ByteCls_Data(153) = 49
                ByteCls_Data(109) = 50
                ByteCls_Data(152) = 51
                ByteCls_Data(24) = 52
                ByteCls_Data(57) = 53
                ByteCls_Data(97) = 54
                ' Index 137 gets 55 here, where SetCode5 wrote 0 as its first entry. This is the
                ' example used to show that the later call decides the lookup.
                ByteCls_Data(137) = 55
                ByteCls_Data(7) = 56
                ByteCls_Data(117) = 57
                ByteCls_Data(36) = 58
                ByteCls_Data(236) = 59
                ByteCls_Data(171) = 60
                ByteCls_Data(148) = 61
                ByteCls_Data(224) = 62
                ByteCls_Data(241) = 63
                ByteCls_Data(65) = 64
                ' At this point 65 entries, values 0 through 64, are in place. If a fill were cut
                ' short here, indices written by an earlier SetCode5 call and not yet reached
                ' would still hold SetCode5's values, mixing the two tables.
                ByteCls_Data(115) = 65
                ByteCls_Data(226) = 66
                ByteCls_Data(19) = 67
                ByteCls_Data(234) = 68
                ByteCls_Data(237) = 69
                ByteCls_Data(105) = 70
                ByteCls_Data(208) = 71
                ByteCls_Data(74) = 72
                ByteCls_Data(156) = 73
                ByteCls_Data(72) = 74
                ByteCls_Data(180) = 75
                ByteCls_Data(185) = 76
                ByteCls_Data(12) = 77
                ByteCls_Data(85) = 78
                ByteCls_Data(110) = 79
                ByteCls_Data(63) = 80
                ByteCls_Data(141) = 81
                ByteCls_Data(176) = 82
                ByteCls_Data(14) = 83
                ByteCls_Data(56) = 84
                ByteCls_Data(18) = 85
                ByteCls_Data(196) = 86
                ByteCls_Data(11) = 87
                ByteCls_Data(198) = 88
                ByteCls_Data(58) = 89
                ByteCls_Data(121) = 90
                ByteCls_Data(232) = 91
                ByteCls_Data(86) = 92
                ByteCls_Data(136) = 93
                ByteCls_Data(194) = 94
                ByteCls_Data(64) = 95
                ByteCls_Data(102) = 96
                ByteCls_Data(166) = 97
                ByteCls_Data(9) = 98
                ByteCls_Data(203) = 99
                ByteCls_Data(107) = 100
                ByteCls_Data(68) = 101
                ByteCls_Data(168) = 102
                ByteCls_Data(191) = 103
                ByteCls_Data(181) = 104
                ByteCls_Data(174) = 105
                ByteCls_Data(52) = 106
                ByteCls_Data(243) = 107
                ByteCls_Data(233) = 108
                ByteCls_Data(184) = 109
                ByteCls_Data(253) = 110
                ByteCls_Data(217) = 111
                ByteCls_Data(3) = 112
                ByteCls_Data(189) = 113
                ByteCls_Data(99) = 114
                ByteCls_Data(98) = 115
                ByteCls_Data(4) = 116
                ByteCls_Data(59) = 117
                ByteCls_Data(158) = 118
                ByteCls_Data(155) = 119
                ByteCls_Data(223) = 120
                ByteCls_Data(235) = 121
                ByteCls_Data(61) = 122
                ByteCls_Data(139) = 123
                ByteCls_Data(41) = 124
                ByteCls_Data(149) = 125
                ' Index 0 receives 126 here, compared with 243 under SetCode5.
                ByteCls_Data(0) = 126
                ByteCls_Data(142) = 127
                ' Value 128 begins the upper half of the range. As in SetCode5, any copy into a
                ' signed 8-bit type would turn this and every later value negative.
                ByteCls_Data(70) = 128
                ByteCls_Data(175) = 129
                ByteCls_Data(16) = 130
                ByteCls_Data(83) = 131
                ByteCls_Data(135) = 132
                ByteCls_Data(5) = 133
                ByteCls_Data(222) = 134
                ByteCls_Data(248) = 135
                ByteCls_Data(225) = 136
                ByteCls_Data(55) = 137
                ByteCls_Data(82) = 138
                ByteCls_Data(54) = 139
                ByteCls_Data(202) = 140
                ByteCls_Data(50) = 141
                ByteCls_Data(170) = 142
                ByteCls_Data(183) = 143
                ByteCls_Data(187) = 144
                ByteCls_Data(200) = 145
                ' Index 228 receives 146 here. It held 228 under SetCode5, so a table where index
                ' and value matched at 228 no longer does after this call.
                ByteCls_Data(228) = 146
                ByteCls_Data(101) = 147
                ByteCls_Data(44) = 148
                ByteCls_Data(108) = 149
                ByteCls_Data(254) = 150
                ByteCls_Data(162) = 151
                ByteCls_Data(34) = 152
                ByteCls_Data(163) = 153
                ByteCls_Data(247) = 154
                ByteCls_Data(161) = 155
                ByteCls_Data(96) = 156
                ByteCls_Data(205) = 157
                ByteCls_Data(204) = 158
                ByteCls_Data(252) = 159
                ByteCls_Data(27) = 160
                ByteCls_Data(113) = 161
                ByteCls_Data(123) = 162
                ByteCls_Data(207) = 163
                ByteCls_Data(32) = 164
                ByteCls_Data(90) = 165
                ByteCls_Data(46) = 166
                ByteCls_Data(22) = 167
                ByteCls_Data(231) = 168
                ByteCls_Data(37) = 169
                ByteCls_Data(71) = 170
                ByteCls_Data(38) = 171
                ByteCls_Data(20) = 172
                ByteCls_Data(164) = 173
                ByteCls_Data(112) = 174
                ByteCls_Data(76) = 175
                ByteCls_Data(199) = 176
                ByteCls_Data(114) = 177
                ByteCls_Data(246) = 178
                ByteCls_Data(144) = 179
                ByteCls_Data(146) = 180
                ByteCls_Data(188) = 181
                ByteCls_Data(10) = 182
                ' Index 255, the highest index in this list too, receives 183. This line alone
                ' requires the array to have an upper bound of at least 255.
                ByteCls_Data(255) = 183
                ByteCls_Data(245) = 184
                ByteCls_Data(126) = 185
                ByteCls_Data(216) = 186
                ByteCls_Data(129) = 187
                ByteCls_Data(127) = 188
                ByteCls_Data(94) = 189
                ByteCls_Data(60) = 190
                ByteCls_Data(43) = 191
                ByteCls_Data(79) = 192
                ByteCls_Data(73) = 193
                ByteCls_Data(84) = 194
                ByteCls_Data(119) = 195
                ByteCls_Data(124) = 196
                ByteCls_Data(240) = 197
                ByteCls_Data(21) = 198
                ByteCls_Data(48) = 199
                ByteCls_Data(78) = 200
                ByteCls_Data(178) = 201
                ByteCls_Data(143) = 202
                ByteCls_Data(201) = 203
                ByteCls_Data(2) = 204
                ByteCls_Data(130) = 205
                ByteCls_Data(13) = 206
                ByteCls_Data(214) = 207
                ' Index 1 receives 208 here, against 141 in SetCode5. This gives a second worked
                ' case of the same lookup differing between the two tables.
                ByteCls_Data(1) = 208
                ByteCls_Data(249) = 209
                ByteCls_Data(128) = 210
                ByteCls_Data(190) = 211
                ByteCls_Data(169) = 212
                ByteCls_Data(42) = 213
                ByteCls_Data(151) = 214
                ByteCls_Data(75) = 215
                ByteCls_Data(8) = 216
                ByteCls_Data(197) = 217
                ByteCls_Data(122) = 218
                ByteCls_Data(67) = 219
                ByteCls_Data(157) = 220
                ByteCls_Data(206) = 221
                ByteCls_Data(227) = 222
                ByteCls_Data(91) = 223
                ByteCls_Data(51) = 224
                ByteCls_Data(92) = 225
                ' Index 238 gets 226 here. Under SetCode5 index 238 held 66, a further example
                ' that the later sub fully determines each entry it writes.
                ByteCls_Data(238) = 226
                ByteCls_Data(154) = 227
                ByteCls_Data(250) = 228
                ByteCls_Data(39) = 229
                ByteCls_Data(23) = 230
                ByteCls_Data(211) = 231
                ByteCls_Data(40) = 232
                ByteCls_Data(173) = 233
                ByteCls_Data(89) = 234
                ByteCls_Data(244) = 235
                ByteCls_Data(150) = 236
                ByteCls_Data(104) = 237
                ByteCls_Data(229) = 238
                ByteCls_Data(116) = 239
                ByteCls_Data(212) = 240
                ByteCls_Data(140) = 241
                ByteCls_Data(80) = 242
                ByteCls_Data(53) = 243
                ByteCls_Data(47) = 244
                ByteCls_Data(160) = 245
                ByteCls_Data(210) = 246
                ByteCls_Data(182) = 247
                ByteCls_Data(221) = 248
                ByteCls_Data(218) = 249
                ByteCls_Data(193) = 250
                ByteCls_Data(93) = 251
                ByteCls_Data(77) = 252
                ByteCls_Data(95) = 253
                ByteCls_Data(118) = 254
                ' The final assignment gives value 255 to index 33, which held 121 under SetCode5.
                ' Reaching past this line means all 256 entries of this table were written. As
                ' before, an exception anywhere above would end the sub silently with a partly
                ' mixed array.
                ByteCls_Data(33) = 255
            Catch ex As System.Exception

            End Try
        End Sub

    End Class

End Class
