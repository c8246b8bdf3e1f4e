Partial Public Class Cls_Main
    Partial Public Class CYRIBEX_ChangeCodeTable

#Region "変数"
#End Region


#Region "関数"

#Region "コード変換データ定義"

        ''' <summary>
        ''' Fills ByteCls_Data with one substitution table. Lines are ordered by the value on the
        ''' right, which runs from &amp;H0 up to &amp;HFF, not by index. To find what a given input
        ''' byte becomes, search the left-hand indices. Each index is assigned once, so reordering
        ''' lines does not change the result. If an index were repeated, the later line would
        ''' silently overwrite the earlier one.
        ''' </summary>
        Private Sub SetCode7()
            ' Any exception is caught and discarded, for example when ByteCls_Data is Nothing or
            ' has fewer than 256 elements. The assignments completed before the failing line stay
            ' in the array, and the caller gets no signal that the table is incomplete.
            Try
                ' Example: this line stores &H0 in element &H82, so looking up byte &H82 in this
                ' table yields &H0.
                ByteCls_Data(&H82) = &H0
                ' Byte &H6C converts to &H1 here, but SetCode8 stores &HF7 in the same element, so
                ' the two tables disagree on this byte. To change the value on the right of any
                ' line, swap it with the line that already holds the new value. Otherwise one
                ' output appears twice and another never appears.
                ByteCls_Data(&H6C) = &H1
                ByteCls_Data(&H29) = &H2
                ByteCls_Data(&H9E) = &H3
                ByteCls_Data(&HCC) = &H4
                ByteCls_Data(&HDC) = &H5
                ByteCls_Data(&H83) = &H6
                ByteCls_Data(&H24) = &H7
                ' Lines are numbered by output value, so the line for output n is the (n+1)-th
                ' assignment in the method. Here the ninth assignment holds &H8. This is the
                ' quickest way to find the input that produces a given output.
                ByteCls_Data(&H6F) = &H8
                ByteCls_Data(&H49) = &H9
                ByteCls_Data(&HEA) = &HA
                ByteCls_Data(&H96) = &HB
                ByteCls_Data(&H35) = &HC
                ByteCls_Data(&H46) = &HD
                ByteCls_Data(&HB1) = &HE
                ByteCls_Data(&HAB) = &HF
                ByteCls_Data(&HD9) = &H10
                ' Byte &H6 converts to &H11. Inputs that are close together are spread far apart:
                ' &H6 and &H7 give &H11 and &H6A, and &H8 gives &H45.
                ByteCls_Data(&H6) = &H11
                ByteCls_Data(&HA8) = &H12
                ByteCls_Data(&H74) = &H13
                ByteCls_Data(&H7B) = &H14
                ByteCls_Data(&H84) = &H15
                ByteCls_Data(&H56) = &H16
                ByteCls_Data(&H69) = &H17
                ByteCls_Data(&HA2) = &H18
                ByteCls_Data(&HE) = &H19
                ByteCls_Data(&H15) = &H1A
                ByteCls_Data(&H55) = &H1B
                ByteCls_Data(&H67) = &H1C
                ByteCls_Data(&H61) = &H1D
                ByteCls_Data(&HE7) = &H1E
                ByteCls_Data(&HA1) = &H1F
                ByteCls_Data(&H45) = &H20
                ByteCls_Data(&H92) = &H21
                ' Input byte &H0 converts to &H22, while &H82 is the index that converts to &H0.
                ' Looking &H22 up again gives &H7D, not &H0, so this table is not its own inverse.
                ' Undoing a conversion means searching the right-hand values for the byte, not
                ' doing a second lookup.
                ByteCls_Data(&H0) = &H22
                ByteCls_Data(&H99) = &H23
                ByteCls_Data(&H6D) = &H24
                ByteCls_Data(&H8D) = &H25
                ByteCls_Data(&HE0) = &H26
                ByteCls_Data(&H51) = &H27
                ByteCls_Data(&HAE) = &H28
                ByteCls_Data(&HC0) = &H29
                ByteCls_Data(&H62) = &H2A
                ByteCls_Data(&H3C) = &H2B
                ByteCls_Data(&H79) = &H2C
                ByteCls_Data(&H16) = &H2D
                ByteCls_Data(&H27) = &H2E
                ByteCls_Data(&H31) = &H2F
                ByteCls_Data(&H17) = &H30
                ' In these three lines the outputs step &H31, &H32 and &H33 while the indices jump
                ' from &H19 to &H28 to &H32. An inserted or moved line must keep this value
                ' sequence unbroken, so that each output still appears once.
                ByteCls_Data(&H19) = &H31
                ByteCls_Data(&H28) = &H32
                ByteCls_Data(&H32) = &H33
                ByteCls_Data(&H71) = &H34
                ByteCls_Data(&HA0) = &H35
                ByteCls_Data(&HFB) = &H36
                ByteCls_Data(&H58) = &H37
                ByteCls_Data(&HAA) = &H38
                ByteCls_Data(&HD7) = &H39
                ByteCls_Data(&HD4) = &H3A
                ByteCls_Data(&H6A) = &H3B
                ByteCls_Data(&H64) = &H3C
                ' Byte &H37 converts to &H3D. In SetCode8 the same byte converts to &H5A, another
                ' case where one element holds different values depending on which method ran
                ' last.
                ByteCls_Data(&H37) = &H3D
                ByteCls_Data(&HF) = &H3E
                ByteCls_Data(&HB) = &H3F
                ByteCls_Data(&H4A) = &H40
                ByteCls_Data(&HEF) = &H41
                ByteCls_Data(&HE9) = &H42
                ByteCls_Data(&H7D) = &H43
                ByteCls_Data(&HCA) = &H44
                ByteCls_Data(&H8) = &H45
                ByteCls_Data(&HAD) = &H46
                ByteCls_Data(&HD5) = &H47
                ByteCls_Data(&HBF) = &H48
                ' Byte &H47 becomes &H49. The next two lines show adjacent inputs in descending
                ' order, &H3E and &H3D, producing &H4A and &H4B in ascending order.
                ByteCls_Data(&H47) = &H49
                ByteCls_Data(&H3E) = &H4A
                ByteCls_Data(&H3D) = &H4B
                ByteCls_Data(&H2F) = &H4C
                ByteCls_Data(&HB3) = &H4D
                ByteCls_Data(&H1D) = &H4E
                ByteCls_Data(&HD8) = &H4F
                ByteCls_Data(&HDA) = &H50
                ByteCls_Data(&HE5) = &H51
                ByteCls_Data(&H9A) = &H52
                ByteCls_Data(&H9F) = &H53
                ByteCls_Data(&H59) = &H54
                ByteCls_Data(&HED) = &H55
                ByteCls_Data(&H2C) = &H56
                ByteCls_Data(&HAC) = &H57
                ByteCls_Data(&H85) = &H58
                ByteCls_Data(&H13) = &H59
                ByteCls_Data(&HE6) = &H5A
                ByteCls_Data(&HA) = &H5B
                ByteCls_Data(&HD0) = &H5C
                ByteCls_Data(&H42) = &H5D
                ByteCls_Data(&HFA) = &H5E
                ' Byte &HA3 becomes &H5F here, and &H5F becomes &H60 on the next line. Running
                ' this table twice over a buffer therefore changes the data again instead of
                ' leaving it as it was after the first pass.
                ByteCls_Data(&HA3) = &H5F
                ByteCls_Data(&H5F) = &H60
                ByteCls_Data(&H66) = &H61
                ByteCls_Data(&H14) = &H62
                ByteCls_Data(&H40) = &H63
                ByteCls_Data(&HF7) = &H64
                ByteCls_Data(&H2B) = &H65
                ByteCls_Data(&H4) = &H66
                ByteCls_Data(&H9C) = &H67
                ByteCls_Data(&H30) = &H68
                ByteCls_Data(&HBB) = &H69
                ByteCls_Data(&H7) = &H6A
                ByteCls_Data(&H1F) = &H6B
                ' The highest input byte, &HFF, converts to &H6C, and &H6C converts to &H1 on the
                ' first numbered assignment of this method. Repeated lookups keep moving the
                ' value.
                ByteCls_Data(&HFF) = &H6C
                ByteCls_Data(&HD) = &H6D
                ByteCls_Data(&H44) = &H6E
                ByteCls_Data(&HF8) = &H6F
                ByteCls_Data(&HCB) = &H70
                ByteCls_Data(&HB6) = &H71
                ByteCls_Data(&H9) = &H72
                ByteCls_Data(&HBA) = &H73
                ByteCls_Data(&HEB) = &H74
                ByteCls_Data(&H8F) = &H75
                ByteCls_Data(&H1A) = &H76
                ByteCls_Data(&HE2) = &H77
                ByteCls_Data(&H36) = &H78
                ByteCls_Data(&H2D) = &H79
                ByteCls_Data(&H33) = &H7A
                ByteCls_Data(&HA9) = &H7B
                ByteCls_Data(&H91) = &H7C
                ByteCls_Data(&H22) = &H7D
                ByteCls_Data(&HB8) = &H7E
                ByteCls_Data(&H94) = &H7F
                ' Byte &H1 converts to &H80. Together with &H0 converting to &H22, this means the
                ' smallest inputs land in unrelated parts of the output range, so no code may
                ' assume small bytes stay small.
                ByteCls_Data(&H1) = &H80
                ByteCls_Data(&H8C) = &H81
                ByteCls_Data(&H4D) = &H82
                ByteCls_Data(&H73) = &H83
                ByteCls_Data(&H7E) = &H84
                ByteCls_Data(&HCE) = &H85
                ByteCls_Data(&HBE) = &H86
                ByteCls_Data(&H97) = &H87
                ByteCls_Data(&H89) = &H88
                ' Byte &H10 becomes &H89, directly before the line that leaves &H8A unchanged. The
                ' values next to a fixed entry are still moved.
                ByteCls_Data(&H10) = &H89
                ' Index and value are both &H8A here, so this table leaves byte &H8A unchanged.
                ByteCls_Data(&H8A) = &H8A
                ByteCls_Data(&HF5) = &H8B
                ByteCls_Data(&HD2) = &H8C
                ByteCls_Data(&H4B) = &H8D
                ByteCls_Data(&HF2) = &H8E
                ByteCls_Data(&H43) = &H8F
                ByteCls_Data(&H9B) = &H90
                ByteCls_Data(&HFC) = &H91
                ByteCls_Data(&HEC) = &H92
                ByteCls_Data(&HDF) = &H93
                ' Byte &HFD becomes &H94 in this table, but &H1 in SetCode8. The value held in
                ' element &HFD after both methods have run depends on which one ran second.
                ByteCls_Data(&HFD) = &H94
                ByteCls_Data(&HA5) = &H95
                ByteCls_Data(&H52) = &H96
                ByteCls_Data(&H76) = &H97
                ByteCls_Data(&HCD) = &H98
                ByteCls_Data(&HA6) = &H99
                ByteCls_Data(&H3F) = &H9A
                ByteCls_Data(&HD6) = &H9B
                ByteCls_Data(&HC7) = &H9C
                ByteCls_Data(&H23) = &H9D
                ByteCls_Data(&H20) = &H9E
                ByteCls_Data(&H80) = &H9F
                ByteCls_Data(&HA4) = &HA0
                ByteCls_Data(&H8B) = &HA1
                ByteCls_Data(&H78) = &HA2
                ByteCls_Data(&H54) = &HA3
                ByteCls_Data(&H68) = &HA4
                ByteCls_Data(&HB9) = &HA5
                ByteCls_Data(&HFE) = &HA6
                ByteCls_Data(&H18) = &HA7
                ByteCls_Data(&H2A) = &HA8
                ByteCls_Data(&HAF) = &HA9
                ByteCls_Data(&HB2) = &HAA
                ByteCls_Data(&H53) = &HAB
                ByteCls_Data(&H34) = &HAC
                ByteCls_Data(&H48) = &HAD
                ByteCls_Data(&H98) = &HAE
                ByteCls_Data(&HC9) = &HAF
                ByteCls_Data(&H88) = &HB0
                ' Byte &HB1 converts to &HEE here. SetCode8 moves the same byte only one step, to
                ' &HB2.
                ByteCls_Data(&HEE) = &HB1
                ByteCls_Data(&HDB) = &HB2
                ByteCls_Data(&H75) = &HB3
                ByteCls_Data(&H6E) = &HB4
                ByteCls_Data(&H77) = &HB5
                ByteCls_Data(&H81) = &HB6
                ByteCls_Data(&HBC) = &HB7
                ByteCls_Data(&HF9) = &HB8
                ByteCls_Data(&H95) = &HB9
                ByteCls_Data(&H4E) = &HBA
                ByteCls_Data(&HDE) = &HBB
                ByteCls_Data(&H12) = &HBC
                ByteCls_Data(&H5C) = &HBD
                ByteCls_Data(&H5B) = &HBE
                ByteCls_Data(&H1E) = &HBF
                ByteCls_Data(&HC6) = &HC0
                ByteCls_Data(&HF6) = &HC1
                ByteCls_Data(&H38) = &HC2
                ByteCls_Data(&H41) = &HC3
                ' Byte &H2 becomes &HC4 here, and &HC4 becomes &HC8 a few lines below. The entry
                ' for a byte and the entry for its converted value sit on unrelated lines of this
                ' file.
                ByteCls_Data(&H2) = &HC4
                ByteCls_Data(&H4F) = &HC5
                ByteCls_Data(&H3A) = &HC6
                ByteCls_Data(&HB4) = &HC7
                ByteCls_Data(&HC4) = &HC8
                ByteCls_Data(&H3B) = &HC9
                ByteCls_Data(&H5A) = &HCA
                ByteCls_Data(&H63) = &HCB
                ByteCls_Data(&HE4) = &HCC
                ' Byte &H3 converts to &HCD in this table and to &HA in SetCode8.
                ByteCls_Data(&H3) = &HCD
                ByteCls_Data(&H39) = &HCE
                ByteCls_Data(&HA7) = &HCF
                ByteCls_Data(&HC2) = &HD0
                ByteCls_Data(&HB7) = &HD1
                ByteCls_Data(&H21) = &HD2
                ByteCls_Data(&H4C) = &HD3
                ByteCls_Data(&H86) = &HD4
                ByteCls_Data(&HE1) = &HD5
                ByteCls_Data(&H60) = &HD6
                ByteCls_Data(&H72) = &HD7
                ByteCls_Data(&H25) = &HD8
                ByteCls_Data(&H65) = &HD9
                ByteCls_Data(&H2E) = &HDA
                ByteCls_Data(&HD3) = &HDB
                ByteCls_Data(&HC5) = &HDC
                ByteCls_Data(&HC1) = &HDD
                ByteCls_Data(&H8E) = &HDE
                ByteCls_Data(&HC8) = &HDF
                ByteCls_Data(&HF3) = &HE0
                ByteCls_Data(&HD1) = &HE1
                ByteCls_Data(&HF4) = &HE2
                ByteCls_Data(&H5D) = &HE3
                ByteCls_Data(&H9D) = &HE4
                ' Byte &HC converts to &HE5 here. SetCode8 sends it to &H4D instead.
                ByteCls_Data(&HC) = &HE5
                ByteCls_Data(&H26) = &HE6
                ByteCls_Data(&H1C) = &HE7
                ByteCls_Data(&H11) = &HE8
                ByteCls_Data(&HBD) = &HE9
                ByteCls_Data(&H87) = &HEA
                ByteCls_Data(&HF0) = &HEB
                ByteCls_Data(&H1B) = &HEC
                ByteCls_Data(&H5) = &HED
                ByteCls_Data(&H7F) = &HEE
                ByteCls_Data(&H57) = &HEF
                ByteCls_Data(&HB5) = &HF0
                ByteCls_Data(&H50) = &HF1
                ByteCls_Data(&HE3) = &HF2
                ByteCls_Data(&HF1) = &HF3
                ByteCls_Data(&HCF) = &HF4
                ByteCls_Data(&H5E) = &HF5
                ByteCls_Data(&H7C) = &HF6
                ByteCls_Data(&H70) = &HF7
                ByteCls_Data(&HC3) = &HF8
                ByteCls_Data(&HE8) = &HF9
                ByteCls_Data(&H90) = &HFA
                ByteCls_Data(&H7A) = &HFB
                ByteCls_Data(&HDD) = &HFC
                ByteCls_Data(&H6B) = &HFD
                ' Byte &HB0 becomes &HFE, the second-highest output. In SetCode8, &HB0 becomes
                ' &H8E, and &HFE comes from &H4D instead.
                ByteCls_Data(&HB0) = &HFE
                ' Last assignment. The right-hand side has now covered every value from &H0 to
                ' &HFF exactly once, so the 256 lines produce 256 distinct output bytes. Any
                ' element whose index is not named on a left-hand side keeps whatever the array
                ' held before this call.
                ByteCls_Data(&H93) = &HFF
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Fills the same ByteCls_Data array as SetCode7 with a different table. Calling one after
        ''' the other overwrites every index the second method assigns, so the table in effect is
        ''' the one filled last. As in SetCode7, lines are ordered by the stored value from &amp;H0
        ''' to &amp;HFF, and an input byte is found on the left.
        ''' </summary>
        Private Sub SetCode8()
            ' Same handling as in SetCode7. A failure partway through is swallowed, which leaves a
            ' mix of this table's entries and whatever the array held before.
            Try
                ' Example: this line stores &H0 in element &HB, so in this table byte &HB converts
                ' to &H0. In SetCode7, by contrast, &HB converts to &H3F.
                ByteCls_Data(&HB) = &H0
                ' Byte &HFD converts to &H1. As in SetCode7, this second numbered assignment holds
                ' output &H1, so the line for output n is still the (n+1)-th assignment. Keep that
                ' order when editing, and swap outputs between lines rather than overwrite one.
                ByteCls_Data(&HFD) = &H1
                ByteCls_Data(&HE1) = &H2
                ByteCls_Data(&HED) = &H3
                ByteCls_Data(&H2B) = &H4
                ByteCls_Data(&HA0) = &H5
                ByteCls_Data(&HB8) = &H6
                ByteCls_Data(&H9E) = &H7
                ByteCls_Data(&H43) = &H8
                ByteCls_Data(&HBB) = &H9
                ByteCls_Data(&H3) = &HA
                ByteCls_Data(&H19) = &HB
                ByteCls_Data(&H3B) = &HC
                ByteCls_Data(&H1E) = &HD
                ByteCls_Data(&H6E) = &HE
                ByteCls_Data(&H4A) = &HF
                ByteCls_Data(&HDB) = &H10
                ByteCls_Data(&HD9) = &H11
                ByteCls_Data(&H16) = &H12
                ByteCls_Data(&H96) = &H13
                ByteCls_Data(&HB2) = &H14
                ByteCls_Data(&H4E) = &H15
                ByteCls_Data(&HCB) = &H16
                ByteCls_Data(&HAA) = &H17
                ByteCls_Data(&H35) = &H18
                ByteCls_Data(&H81) = &H19
                ByteCls_Data(&H5C) = &H1A
                ByteCls_Data(&H92) = &H1B
                ' Byte &HFF becomes &H1C here, and &H1C becomes &H1D on the next line. Two passes
                ' over &HFF with this table give &H1D, while one pass with SetCode7 gives &H6C.
                ByteCls_Data(&HFF) = &H1C
                ByteCls_Data(&H1C) = &H1D
                ByteCls_Data(&H49) = &H1E
                ByteCls_Data(&HE0) = &H1F
                ByteCls_Data(&HA6) = &H20
                ByteCls_Data(&H6D) = &H21
                ByteCls_Data(&H40) = &H22
                ByteCls_Data(&HA4) = &H23
                ByteCls_Data(&H9) = &H24
                ByteCls_Data(&H6A) = &H25
                ByteCls_Data(&HC1) = &H26
                ByteCls_Data(&H88) = &H27
                ' Byte &H7E converts to &H28. In SetCode7 the same byte converts to &H84.
                ByteCls_Data(&H7E) = &H28
                ' Index and value are both &H29, so this table leaves byte &H29 unchanged. In
                ' SetCode7, &H29 converts to &H2 instead.
                ByteCls_Data(&H29) = &H29
                ByteCls_Data(&HA9) = &H2A
                ByteCls_Data(&H69) = &H2B
                ByteCls_Data(&H8F) = &H2C
                ByteCls_Data(&H7C) = &H2D
                ByteCls_Data(&H4F) = &H2E
                ByteCls_Data(&H54) = &H2F
                ByteCls_Data(&HD5) = &H30
                ByteCls_Data(&H85) = &H31
                ByteCls_Data(&H80) = &H32
                ByteCls_Data(&H50) = &H33
                ByteCls_Data(&HAB) = &H34
                ByteCls_Data(&H3D) = &H35
                ByteCls_Data(&H4B) = &H36
                ByteCls_Data(&H79) = &H37
                ByteCls_Data(&HEF) = &H38
                ByteCls_Data(&HDE) = &H39
                ByteCls_Data(&H6) = &H3A
                ByteCls_Data(&H41) = &H3B
                ByteCls_Data(&HC0) = &H3C
                ByteCls_Data(&HE3) = &H3D
                ByteCls_Data(&HB7) = &H3E
                ByteCls_Data(&H45) = &H3F
                ByteCls_Data(&HF1) = &H40
                ByteCls_Data(&HC3) = &H41
                ' Byte &H1 becomes &H42 here, compared with &H80 in SetCode7. Further down, &H0
                ' becomes &H7A, so in this table too the smallest bytes land in unrelated parts of
                ' the output range.
                ByteCls_Data(&H1) = &H42
                ByteCls_Data(&H3E) = &H43
                ByteCls_Data(&H99) = &H44
                ByteCls_Data(&H25) = &H45
                ByteCls_Data(&H76) = &H46
                ByteCls_Data(&HBD) = &H47
                ByteCls_Data(&H70) = &H48
                ByteCls_Data(&H9F) = &H49
                ByteCls_Data(&H6F) = &H4A
                ByteCls_Data(&H58) = &H4B
                ByteCls_Data(&H9A) = &H4C
                ByteCls_Data(&HC) = &H4D
                ByteCls_Data(&HF6) = &H4E
                ByteCls_Data(&HB6) = &H4F
                ByteCls_Data(&HE4) = &H50
                ByteCls_Data(&H38) = &H51
                ByteCls_Data(&HA3) = &H52
                ByteCls_Data(&HBA) = &H53
                ByteCls_Data(&H86) = &H54
                ByteCls_Data(&HDF) = &H55
                ByteCls_Data(&H10) = &H56
                ByteCls_Data(&H26) = &H57
                ByteCls_Data(&HB4) = &H58
                ByteCls_Data(&H5F) = &H59
                ByteCls_Data(&H37) = &H5A
                ByteCls_Data(&HC7) = &H5B
                ByteCls_Data(&H21) = &H5C
                ByteCls_Data(&HD) = &H5D
                ByteCls_Data(&HC6) = &H5E
                ByteCls_Data(&H8C) = &H5F
                ByteCls_Data(&HCF) = &H60
                ByteCls_Data(&HAC) = &H61
                ByteCls_Data(&H8B) = &H62
                ByteCls_Data(&H44) = &H63
                ByteCls_Data(&HEB) = &H64
                ByteCls_Data(&H7B) = &H65
                ByteCls_Data(&H67) = &H66
                ByteCls_Data(&HB9) = &H67
                ' Byte &H93 converts to &H68 here. SetCode7 stores &HFF in this element on its
                ' last line.
                ByteCls_Data(&H93) = &H68
                ByteCls_Data(&HF3) = &H69
                ByteCls_Data(&H98) = &H6A
                ByteCls_Data(&HF0) = &H6B
                ByteCls_Data(&HE8) = &H6C
                ByteCls_Data(&H68) = &H6D
                ByteCls_Data(&H97) = &H6E
                ByteCls_Data(&H23) = &H6F
                ByteCls_Data(&H22) = &H70
                ByteCls_Data(&HE9) = &H71
                ByteCls_Data(&H82) = &H72
                ByteCls_Data(&H9C) = &H73
                ByteCls_Data(&HCE) = &H74
                ByteCls_Data(&H4) = &H75
                ByteCls_Data(&H24) = &H76
                ByteCls_Data(&HFA) = &H77
                ByteCls_Data(&HF7) = &H78
                ByteCls_Data(&HA7) = &H79
                ' Input &H0 converts to &H7A here. Looking &H7A up again gives &HEB rather than
                ' &H0, while the index that produces &H0 is &HB. Reversing this table therefore
                ' also means searching the right-hand values.
                ByteCls_Data(&H0) = &H7A
                ByteCls_Data(&H72) = &H7B
                ByteCls_Data(&H52) = &H7C
                ByteCls_Data(&H95) = &H7D
                ByteCls_Data(&HF2) = &H7E
                ByteCls_Data(&HCA) = &H7F
                ByteCls_Data(&HF) = &H80
                ByteCls_Data(&H87) = &H81
                ByteCls_Data(&H8E) = &H82
                ByteCls_Data(&HCD) = &H83
                ByteCls_Data(&H3C) = &H84
                ByteCls_Data(&H2F) = &H85
                ByteCls_Data(&H2A) = &H86
                ByteCls_Data(&H11) = &H87
                ByteCls_Data(&H12) = &H88
                ByteCls_Data(&HAD) = &H89
                ByteCls_Data(&HAE) = &H8A
                ByteCls_Data(&H62) = &H8B
                ByteCls_Data(&HA) = &H8C
                ByteCls_Data(&HEC) = &H8D
                ByteCls_Data(&HB0) = &H8E
                ByteCls_Data(&H30) = &H8F
                ByteCls_Data(&H1B) = &H90
                ByteCls_Data(&HD3) = &H91
                ByteCls_Data(&H9D) = &H92
                ByteCls_Data(&HBF) = &H93
                ByteCls_Data(&HBE) = &H94
                ByteCls_Data(&H28) = &H95
                ByteCls_Data(&H5) = &H96
                ByteCls_Data(&H1A) = &H97
                ByteCls_Data(&HEE) = &H98
                ByteCls_Data(&H4C) = &H99
                ByteCls_Data(&H17) = &H9A
                ByteCls_Data(&H78) = &H9B
                ByteCls_Data(&H48) = &H9C
                ByteCls_Data(&H5B) = &H9D
                ByteCls_Data(&H66) = &H9E
                ByteCls_Data(&HD1) = &H9F
                ByteCls_Data(&H71) = &HA0
                ByteCls_Data(&H14) = &HA1
                ByteCls_Data(&H6B) = &HA2
                ByteCls_Data(&H61) = &HA3
                ByteCls_Data(&H2D) = &HA4
                ByteCls_Data(&HE2) = &HA5
                ByteCls_Data(&H39) = &HA6
                ByteCls_Data(&H53) = &HA7
                ByteCls_Data(&HD7) = &HA8
                ByteCls_Data(&H56) = &HA9
                ByteCls_Data(&H7) = &HAA
                ByteCls_Data(&HFC) = &HAB
                ByteCls_Data(&H5A) = &HAC
                ByteCls_Data(&HE) = &HAD
                ByteCls_Data(&HC9) = &HAE
                ByteCls_Data(&H57) = &HAF
                ByteCls_Data(&HC8) = &HB0
                ByteCls_Data(&HC2) = &HB1
                ' Byte &HB1 becomes &HB2 here, a move of one step, while SetCode7 sends &HB1 to
                ' &HEE.
                ByteCls_Data(&HB1) = &HB2
                ByteCls_Data(&HD4) = &HB3
                ByteCls_Data(&H89) = &HB4
                ByteCls_Data(&H94) = &HB5
                ByteCls_Data(&H60) = &HB6
                ByteCls_Data(&H3F) = &HB7
                ByteCls_Data(&H84) = &HB8
                ByteCls_Data(&H1D) = &HB9
                ByteCls_Data(&H55) = &HBA
                ByteCls_Data(&HAF) = &HBB
                ByteCls_Data(&H36) = &HBC
                ByteCls_Data(&H13) = &HBD
                ByteCls_Data(&HEA) = &HBE
                ByteCls_Data(&HB3) = &HBF
                ' Byte &H8A converts to &HC0 in this table, while SetCode7 leaves &H8A unchanged.
                ' An unchanged entry in one table is not unchanged in the other.
                ByteCls_Data(&H8A) = &HC0
                ByteCls_Data(&HBC) = &HC1
                ByteCls_Data(&HD0) = &HC2
                ByteCls_Data(&HA5) = &HC3
                ByteCls_Data(&H5D) = &HC4
                ByteCls_Data(&H1F) = &HC5
                ByteCls_Data(&HE7) = &HC6
                ByteCls_Data(&H91) = &HC7
                ByteCls_Data(&H2) = &HC8
                ByteCls_Data(&HD2) = &HC9
                ByteCls_Data(&H2C) = &HCA
                ByteCls_Data(&H5E) = &HCB
                ByteCls_Data(&HF9) = &HCC
                ByteCls_Data(&H74) = &HCD
                ByteCls_Data(&HF5) = &HCE
                ByteCls_Data(&H42) = &HCF
                ByteCls_Data(&H8D) = &HD0
                ByteCls_Data(&HA8) = &HD1
                ByteCls_Data(&H63) = &HD2
                ByteCls_Data(&HC4) = &HD3
                ByteCls_Data(&HC5) = &HD4
                ByteCls_Data(&H73) = &HD5
                ' Byte &HB5 converts to &HD6 here and to &HF0 in SetCode7.
                ByteCls_Data(&HB5) = &HD6
                ByteCls_Data(&H77) = &HD7
                ByteCls_Data(&H18) = &HD8
                ByteCls_Data(&H46) = &HD9
                ByteCls_Data(&H9B) = &HDA
                ByteCls_Data(&H27) = &HDB
                ByteCls_Data(&H59) = &HDC
                ByteCls_Data(&HA1) = &HDD
                ByteCls_Data(&H31) = &HDE
                ByteCls_Data(&H32) = &HDF
                ByteCls_Data(&H15) = &HE0
                ByteCls_Data(&H33) = &HE1
                ByteCls_Data(&H64) = &HE2
                ByteCls_Data(&HCC) = &HE3
                ByteCls_Data(&H7D) = &HE4
                ByteCls_Data(&H51) = &HE5
                ByteCls_Data(&H3A) = &HE6
                ByteCls_Data(&H34) = &HE7
                ByteCls_Data(&HD6) = &HE8
                ByteCls_Data(&H75) = &HE9
                ByteCls_Data(&H65) = &HEA
                ByteCls_Data(&H7A) = &HEB
                ByteCls_Data(&H2E) = &HEC
                ByteCls_Data(&HE5) = &HED
                ByteCls_Data(&HFE) = &HEE
                ByteCls_Data(&HDD) = &HEF
                ByteCls_Data(&HFB) = &HF0
                ByteCls_Data(&H20) = &HF1
                ' Byte &HA2 becomes &HF2 here. In SetCode7 the same element is set to &H18.
                ByteCls_Data(&HA2) = &HF2
                ByteCls_Data(&H83) = &HF3
                ByteCls_Data(&H7F) = &HF4
                ByteCls_Data(&HDA) = &HF5
                ByteCls_Data(&HF8) = &HF6
                ByteCls_Data(&H6C) = &HF7
                ByteCls_Data(&H8) = &HF8
                ByteCls_Data(&HF4) = &HF9
                ByteCls_Data(&H47) = &HFA
                ByteCls_Data(&H90) = &HFB
                ByteCls_Data(&HDC) = &HFC
                ByteCls_Data(&HE6) = &HFD
                ' Byte &H4D converts to &HFE here, while SetCode7 gives &H82 for &H4D and takes
                ' &HFE from &HB0. When moving entries near the end of either table, check both the
                ' index column and the value column so that neither gains a duplicate.
                ByteCls_Data(&H4D) = &HFE
                ' Last assignment. As in SetCode7, the stored values &H0 through &HFF each appear
                ' once. Every literal on the right must stay within &H0 to &HFF, because a
                ' constant outside the Byte range cannot be stored into a Byte element.
                ByteCls_Data(&HD8) = &HFF
            Catch ex As Exception
            End Try
        End Sub
#End Region

#End Region

        End Class

End Class
