' Fills a byte lookup table in place. Each of two private methods writes a fixed list of 256
' constants into the shared ByteCls_Data array, one index per line. The stored values rise by one
' per line, from &H0 to &HFF, so an entry's value equals its position in the list counted from
' zero. Both methods write to the same array, so for any index both touch, the method that runs
' last sets the value. The array must already exist and have an upper bound of at least &HFF
' before either method is called. Neither method returns a value, and any exception is caught and
' discarded.
Option Explicit On
Imports System.Linq.Expressions
Imports System.Runtime.CompilerServices
Imports System.Security.Cryptography

Partial Public Class Cls_Main

    Partial Public Class CYRIBEX_ChangeCodeTable

#If False Then
        ''' <summary>
        ''' The #If False directive makes the compiler skip this line, so it adds no field to the
        ''' build. ByteCls_Data as used below is whichever array the enclosing class declares under
        ''' that name. Changing the condition to True would declare a second member with that name
        ''' in the same class.
        ''' </summary>
        Private ByteCls_Data() As Byte
#End If

        ''' <summary>
        ''' Writes the first table into ByteCls_Data and returns nothing. It only assigns elements
        ''' and never allocates or resizes the array, so the array's length and any slots it does
        ''' not assign stay as they were. Calling it twice writes the same values again and changes
        ''' nothing further. If it runs after SetCode2, it overwrites every index the two lists
        ''' share.
        ''' </summary>
        Private Sub SetCode1()
            ' The Catch below is empty, so a failure stops the remaining assignments without
            ' telling the caller. If ByteCls_Data is Nothing, the first assignment throws and
            ' nothing is written. If the array is shorter, the method stops at the first index
            ' past its end. For example, with 100 elements (indices 0 to 99), indices &H5F, &H53
            ' and &H21 are written, &HA2 (162) throws, and all later lines are skipped.
            Try
                ' This is the first of 256 assignments, and it stores &H0. Each later line stores
                ' one more than the line before it. Every index and every value here lies between
                ' &H0 and &HFF, so narrowing the constants to Byte cannot overflow.
                ByteCls_Data(&H5F) = &H0
                ByteCls_Data(&H53) = &H1
                ByteCls_Data(&H21) = &H2
                ByteCls_Data(&HA2) = &H3
                ByteCls_Data(&H3) = &H4
                ByteCls_Data(&H4) = &H5
                ByteCls_Data(&HD) = &H6
                ByteCls_Data(&HD5) = &H7
                ByteCls_Data(&HCA) = &H8
                ByteCls_Data(&HF0) = &H9
                ByteCls_Data(&HC7) = &HA
                ByteCls_Data(&HFE) = &HB
                ByteCls_Data(&HA5) = &HC
                ByteCls_Data(&HC9) = &HD
                ByteCls_Data(&H42) = &HE
                ByteCls_Data(&H6) = &HF
                ByteCls_Data(&HC) = &H10
                ByteCls_Data(&H9F) = &H11
                ' Index &H0 is the nineteenth assignment, so it gets &H12, which is 18. SetCode2
                ' writes &H1C to this same index, so after both methods run the slot holds the
                ' value from whichever ran last.
                ByteCls_Data(&H0) = &H12
                ByteCls_Data(&H95) = &H13
                ByteCls_Data(&H6F) = &H14
                ByteCls_Data(&HF1) = &H15
                ByteCls_Data(&H6E) = &H16
                ByteCls_Data(&HF4) = &H17
                ByteCls_Data(&H1A) = &H18
                ByteCls_Data(&HE6) = &H19
                ByteCls_Data(&H24) = &H1A
                ByteCls_Data(&H6C) = &H1B
                ByteCls_Data(&HDB) = &H1C
                ByteCls_Data(&H74) = &H1D
                ByteCls_Data(&HB4) = &H1E
                ByteCls_Data(&H2A) = &H1F
                ' This shows how the values are derived: index &HCB is the thirty-third assignment
                ' in the list, so it stores &H20, which is 32.
                ByteCls_Data(&HCB) = &H20
                ByteCls_Data(&HED) = &H21
                ByteCls_Data(&HA7) = &H22
                ByteCls_Data(&H81) = &H23
                ByteCls_Data(&HB7) = &H24
                ByteCls_Data(&H62) = &H25
                ByteCls_Data(&H13) = &H26
                ByteCls_Data(&H34) = &H27
                ByteCls_Data(&H9C) = &H28
                ByteCls_Data(&H97) = &H29
                ByteCls_Data(&H72) = &H2A
                ByteCls_Data(&H93) = &H2B
                ByteCls_Data(&H50) = &H2C
                ByteCls_Data(&HD2) = &H2D
                ByteCls_Data(&H48) = &H2E
                ByteCls_Data(&HC2) = &H2F
                ByteCls_Data(&H8E) = &H30
                ByteCls_Data(&H70) = &H31
                ByteCls_Data(&H98) = &H32
                ByteCls_Data(&H5C) = &H33
                ByteCls_Data(&H2D) = &H34
                ByteCls_Data(&HF7) = &H35
                ByteCls_Data(&H76) = &H36
                ' Here the index and the stored value are the same number, &H37. This is because
                ' the index happens to equal this line's position in the ascending value sequence.
                ByteCls_Data(&H37) = &H37
                ByteCls_Data(&H7C) = &H38
                ByteCls_Data(&H1E) = &H39
                ByteCls_Data(&H5E) = &H3A
                ByteCls_Data(&HEE) = &H3B
                ByteCls_Data(&HDE) = &H3C
                ByteCls_Data(&H9E) = &H3D
                ByteCls_Data(&H63) = &H3E
                ByteCls_Data(&HBC) = &H3F
                ByteCls_Data(&HF2) = &H40
                ByteCls_Data(&H78) = &H41
                ByteCls_Data(&H26) = &H42
                ByteCls_Data(&H8) = &H43
                ByteCls_Data(&H1B) = &H44
                ByteCls_Data(&H38) = &H45
                ByteCls_Data(&H39) = &H46
                ByteCls_Data(&H52) = &H47
                ByteCls_Data(&H51) = &H48
                ByteCls_Data(&H10) = &H49
                ByteCls_Data(&HF3) = &H4A
                ByteCls_Data(&HD3) = &H4B
                ByteCls_Data(&H91) = &H4C
                ByteCls_Data(&H1D) = &H4D
                ByteCls_Data(&HA) = &H4E
                ByteCls_Data(&H92) = &H4F
                ByteCls_Data(&H71) = &H50
                ByteCls_Data(&HE3) = &H51
                ByteCls_Data(&H60) = &H52
                ByteCls_Data(&H8A) = &H53
                ByteCls_Data(&H65) = &H54
                ByteCls_Data(&HB5) = &H55
                ByteCls_Data(&HD8) = &H56
                ByteCls_Data(&HF8) = &H57
                ByteCls_Data(&H4B) = &H58
                ByteCls_Data(&H73) = &H59
                ByteCls_Data(&HB0) = &H5A
                ByteCls_Data(&HE9) = &H5B
                ByteCls_Data(&HCF) = &H5C
                ByteCls_Data(&HB2) = &H5D
                ByteCls_Data(&HC0) = &H5E
                ByteCls_Data(&HA0) = &H5F
                ByteCls_Data(&HF) = &H60
                ByteCls_Data(&HE7) = &H61
                ByteCls_Data(&H7B) = &H62
                ByteCls_Data(&HE8) = &H63
                ByteCls_Data(&HE5) = &H64
                ByteCls_Data(&HBF) = &H65
                ByteCls_Data(&H8C) = &H66
                ByteCls_Data(&H7) = &H67
                ByteCls_Data(&HBE) = &H68
                ByteCls_Data(&HB9) = &H69
                ByteCls_Data(&HAA) = &H6A
                ByteCls_Data(&HEF) = &H6B
                ByteCls_Data(&H31) = &H6C
                ByteCls_Data(&H32) = &H6D
                ByteCls_Data(&H7E) = &H6E
                ByteCls_Data(&HAF) = &H6F
                ByteCls_Data(&HDA) = &H70
                ByteCls_Data(&HE4) = &H71
                ByteCls_Data(&HB) = &H72
                ByteCls_Data(&HD6) = &H73
                ByteCls_Data(&H20) = &H74
                ByteCls_Data(&HA9) = &H75
                ByteCls_Data(&H3F) = &H76
                ByteCls_Data(&H84) = &H77
                ByteCls_Data(&H82) = &H78
                ByteCls_Data(&H18) = &H79
                ByteCls_Data(&H28) = &H7A
                ByteCls_Data(&HFA) = &H7B
                ByteCls_Data(&H27) = &H7C
                ByteCls_Data(&H4C) = &H7D
                ByteCls_Data(&HAC) = &H7E
                ByteCls_Data(&H36) = &H7F
                ' This is the midpoint of the list. Index &HCD is the 129th assignment and stores
                ' &H80 (128), so every assignment from here to the end stores a value with the
                ' high bit set.
                ByteCls_Data(&HCD) = &H80
                ByteCls_Data(&H40) = &H81
                ByteCls_Data(&HD9) = &H82
                ByteCls_Data(&H8F) = &H83
                ByteCls_Data(&HEA) = &H84
                ByteCls_Data(&H89) = &H85
                ByteCls_Data(&H7D) = &H86
                ByteCls_Data(&H6B) = &H87
                ByteCls_Data(&H75) = &H88
                ByteCls_Data(&H80) = &H89
                ByteCls_Data(&HAD) = &H8A
                ByteCls_Data(&H8D) = &H8B
                ByteCls_Data(&HF5) = &H8C
                ByteCls_Data(&H3E) = &H8D
                ByteCls_Data(&H9B) = &H8E
                ByteCls_Data(&H57) = &H8F
                ByteCls_Data(&H55) = &H90
                ByteCls_Data(&H4A) = &H91
                ByteCls_Data(&HEB) = &H92
                ByteCls_Data(&H11) = &H93
                ByteCls_Data(&H9A) = &H94
                ByteCls_Data(&H3C) = &H95
                ByteCls_Data(&HBA) = &H96
                ByteCls_Data(&H33) = &H97
                ByteCls_Data(&HBB) = &H98
                ByteCls_Data(&H1) = &H99
                ByteCls_Data(&HAE) = &H9A
                ByteCls_Data(&HCC) = &H9B
                ByteCls_Data(&H68) = &H9C
                ByteCls_Data(&H14) = &H9D
                ByteCls_Data(&HA6) = &H9E
                ByteCls_Data(&H54) = &H9F
                ByteCls_Data(&H67) = &HA0
                ByteCls_Data(&H2B) = &HA1
                ByteCls_Data(&HC8) = &HA2
                ByteCls_Data(&HA1) = &HA3
                ByteCls_Data(&H5) = &HA4
                ByteCls_Data(&H5D) = &HA5
                ByteCls_Data(&H2F) = &HA6
                ByteCls_Data(&H2) = &HA7
                ByteCls_Data(&HB1) = &HA8
                ByteCls_Data(&HAB) = &HA9
                ByteCls_Data(&H49) = &HAA
                ByteCls_Data(&H96) = &HAB
                ByteCls_Data(&H99) = &HAC
                ByteCls_Data(&HA3) = &HAD
                ByteCls_Data(&H46) = &HAE
                ByteCls_Data(&HD7) = &HAF
                ByteCls_Data(&H85) = &HB0
                ByteCls_Data(&H64) = &HB1
                ByteCls_Data(&HCE) = &HB2
                ByteCls_Data(&H47) = &HB3
                ByteCls_Data(&H25) = &HB4
                ByteCls_Data(&H35) = &HB5
                ByteCls_Data(&H3A) = &HB6
                ByteCls_Data(&H83) = &HB7
                ByteCls_Data(&HDF) = &HB8
                ByteCls_Data(&HC3) = &HB9
                ByteCls_Data(&H7F) = &HBA
                ByteCls_Data(&H6A) = &HBB
                ByteCls_Data(&H3B) = &HBC
                ByteCls_Data(&H19) = &HBD
                ByteCls_Data(&H30) = &HBE
                ByteCls_Data(&HEC) = &HBF
                ByteCls_Data(&H69) = &HC0
                ByteCls_Data(&HF6) = &HC1
                ByteCls_Data(&H2C) = &HC2
                ByteCls_Data(&HC5) = &HC3
                ByteCls_Data(&HD4) = &HC4
                ByteCls_Data(&HE0) = &HC5
                ByteCls_Data(&HA8) = &HC6
                ByteCls_Data(&H58) = &HC7
                ByteCls_Data(&HD0) = &HC8
                ByteCls_Data(&H90) = &HC9
                ByteCls_Data(&H22) = &HCA
                ByteCls_Data(&H5A) = &HCB
                ByteCls_Data(&HC4) = &HCC
                ' Index &HFF, the highest slot any line in this method writes, gets &HCD. If the
                ' array's upper bound is below &HFF, this line throws. Because of the empty Catch,
                ' the assignments after it never run and the method returns quietly.
                ByteCls_Data(&HFF) = &HCD
                ByteCls_Data(&H1F) = &HCE
                ByteCls_Data(&H56) = &HCF
                ByteCls_Data(&H86) = &HD0
                ByteCls_Data(&H88) = &HD1
                ByteCls_Data(&H6D) = &HD2
                ByteCls_Data(&H4D) = &HD3
                ByteCls_Data(&H12) = &HD4
                ByteCls_Data(&HE1) = &HD5
                ByteCls_Data(&HFC) = &HD6
                ByteCls_Data(&HBD) = &HD7
                ByteCls_Data(&HC1) = &HD8
                ByteCls_Data(&H29) = &HD9
                ByteCls_Data(&H8B) = &HDA
                ByteCls_Data(&HB6) = &HDB
                ByteCls_Data(&H61) = &HDC
                ByteCls_Data(&H4F) = &HDD
                ByteCls_Data(&HDC) = &HDE
                ByteCls_Data(&HA4) = &HDF
                ByteCls_Data(&HB3) = &HE0
                ByteCls_Data(&HE2) = &HE1
                ByteCls_Data(&H23) = &HE2
                ByteCls_Data(&H15) = &HE3
                ByteCls_Data(&H45) = &HE4
                ByteCls_Data(&H3D) = &HE5
                ByteCls_Data(&H59) = &HE6
                ByteCls_Data(&HF9) = &HE7
                ByteCls_Data(&H77) = &HE8
                ByteCls_Data(&HE) = &HE9
                ByteCls_Data(&H41) = &HEA
                ByteCls_Data(&HD1) = &HEB
                ByteCls_Data(&H66) = &HEC
                ByteCls_Data(&H44) = &HED
                ByteCls_Data(&H2E) = &HEE
                ByteCls_Data(&H7A) = &HEF
                ByteCls_Data(&HFB) = &HF0
                ByteCls_Data(&H9D) = &HF1
                ByteCls_Data(&H9) = &HF2
                ByteCls_Data(&H4E) = &HF3
                ByteCls_Data(&HFD) = &HF4
                ByteCls_Data(&H94) = &HF5
                ByteCls_Data(&H1C) = &HF6
                ByteCls_Data(&H79) = &HF7
                ByteCls_Data(&H43) = &HF8
                ByteCls_Data(&H17) = &HF9
                ByteCls_Data(&H5B) = &HFA
                ByteCls_Data(&HC6) = &HFB
                ByteCls_Data(&H16) = &HFC
                ByteCls_Data(&HDD) = &HFD
                ByteCls_Data(&H87) = &HFE
                ' This is the last assignment, and it stores &HFF, the 256th value. Any array
                ' slots beyond index &HFF are not touched by this method.
                ByteCls_Data(&HB8) = &HFF
            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' Writes the second table into the same ByteCls_Data array, using the same scheme as
        ''' SetCode1 with a different index order. Values again rise from &amp;H0 to &amp;HFF, one
        ''' per line, and the array is neither allocated nor resized. If it runs after SetCode1,
        ''' each index listed here is replaced. For example, index &amp;H5F holds &amp;H0 after
        ''' SetCode1 alone, but &amp;H3B once this method has also run.
        ''' </summary>
        Private Sub SetCode2()
            ' As in SetCode1, an exception ends the method silently and leaves only the entries
            ' written before it. With a 100-element array, the very first index, &H96 (150), is
            ' out of range, so this method writes nothing at all and still returns normally.
            Try
                ' This is the first of this method's 256 assignments, and it stores &H0. Each
                ' entry's value is its zero-based position in the list, so reordering or inserting
                ' lines changes the value stored at every later index.
                ByteCls_Data(&H96) = &H0
                ByteCls_Data(&HE5) = &H1
                ByteCls_Data(&HD3) = &H2
                ByteCls_Data(&H87) = &H3
                ByteCls_Data(&HF1) = &H4
                ByteCls_Data(&H50) = &H5
                ByteCls_Data(&HC7) = &H6
                ByteCls_Data(&H45) = &H7
                ByteCls_Data(&HD5) = &H8
                ByteCls_Data(&H5) = &H9
                ByteCls_Data(&H24) = &HA
                ByteCls_Data(&H98) = &HB
                ByteCls_Data(&H1E) = &HC
                ByteCls_Data(&H81) = &HD
                ByteCls_Data(&HE2) = &HE
                ByteCls_Data(&H2C) = &HF
                ByteCls_Data(&HAB) = &H10
                ByteCls_Data(&H16) = &H11
                ByteCls_Data(&HE3) = &H12
                ByteCls_Data(&H1A) = &H13
                ByteCls_Data(&HC4) = &H14
                ByteCls_Data(&H9D) = &H15
                ByteCls_Data(&H1B) = &H16
                ByteCls_Data(&H78) = &H17
                ByteCls_Data(&H84) = &H18
                ByteCls_Data(&H15) = &H19
                ByteCls_Data(&H4A) = &H1A
                ByteCls_Data(&HE6) = &H1B
                ' Index &H0 is the twenty-ninth assignment here, so it stores &H1C (28). SetCode1
                ' stores &H12 at this index, which makes it a quick check of which table was
                ' loaded last.
                ByteCls_Data(&H0) = &H1C
                ByteCls_Data(&HEC) = &H1D
                ByteCls_Data(&H69) = &H1E
                ByteCls_Data(&H20) = &H1F
                ByteCls_Data(&H7) = &H20
                ByteCls_Data(&HFC) = &H21
                ByteCls_Data(&HB9) = &H22
                ByteCls_Data(&H9A) = &H23
                ByteCls_Data(&HF4) = &H24
                ByteCls_Data(&H6C) = &H25
                ByteCls_Data(&H97) = &H26
                ByteCls_Data(&H54) = &H27
                ByteCls_Data(&H6A) = &H28
                ByteCls_Data(&H1) = &H29
                ByteCls_Data(&HCD) = &H2A
                ByteCls_Data(&H99) = &H2B
                ByteCls_Data(&HC6) = &H2C
                ByteCls_Data(&H1C) = &H2D
                ByteCls_Data(&H34) = &H2E
                ByteCls_Data(&H2D) = &H2F
                ByteCls_Data(&HAF) = &H30
                ByteCls_Data(&HCA) = &H31
                ByteCls_Data(&HAD) = &H32
                ByteCls_Data(&HC0) = &H33
                ByteCls_Data(&HBB) = &H34
                ByteCls_Data(&HFA) = &H35
                ByteCls_Data(&H21) = &H36
                ByteCls_Data(&H23) = &H37
                ByteCls_Data(&HB) = &H38
                ByteCls_Data(&HB0) = &H39
                ByteCls_Data(&HF8) = &H3A
                ' Index &H5F is the sixtieth assignment and gets &H3B (59). SetCode1 stores &H0 at
                ' this index, so reading this slot shows which method ran last.
                ByteCls_Data(&H5F) = &H3B
                ByteCls_Data(&HC5) = &H3C
                ByteCls_Data(&H7C) = &H3D
                ByteCls_Data(&H9B) = &H3E
                ByteCls_Data(&H32) = &H3F
                ByteCls_Data(&H65) = &H40
                ByteCls_Data(&HF) = &H41
                ByteCls_Data(&H8A) = &H42
                ByteCls_Data(&HDD) = &H43
                ByteCls_Data(&HDB) = &H44
                ByteCls_Data(&H5D) = &H45
                ByteCls_Data(&HF7) = &H46
                ByteCls_Data(&H59) = &H47
                ByteCls_Data(&HA9) = &H48
                ByteCls_Data(&H2A) = &H49
                ByteCls_Data(&HBF) = &H4A
                ByteCls_Data(&HBE) = &H4B
                ByteCls_Data(&H80) = &H4C
                ByteCls_Data(&H49) = &H4D
                ByteCls_Data(&H2E) = &H4E
                ByteCls_Data(&H47) = &H4F
                ByteCls_Data(&HD8) = &H50
                ByteCls_Data(&HB5) = &H51
                ByteCls_Data(&H7B) = &H52
                ByteCls_Data(&H52) = &H53
                ByteCls_Data(&H77) = &H54
                ByteCls_Data(&HA) = &H55
                ByteCls_Data(&HD9) = &H56
                ByteCls_Data(&HAA) = &H57
                ByteCls_Data(&H1F) = &H58
                ByteCls_Data(&H93) = &H59
                ByteCls_Data(&HFD) = &H5A
                ByteCls_Data(&HF5) = &H5B
                ByteCls_Data(&HBA) = &H5C
                ByteCls_Data(&H6F) = &H5D
                ByteCls_Data(&HB2) = &H5E
                ByteCls_Data(&H9) = &H5F
                ByteCls_Data(&HB7) = &H60
                ByteCls_Data(&H92) = &H61
                ByteCls_Data(&H31) = &H62
                ByteCls_Data(&H3A) = &H63
                ByteCls_Data(&HA7) = &H64
                ByteCls_Data(&H3) = &H65
                ByteCls_Data(&HE) = &H66
                ByteCls_Data(&H19) = &H67
                ByteCls_Data(&H58) = &H68
                ByteCls_Data(&HC3) = &H69
                ByteCls_Data(&HFE) = &H6A
                ByteCls_Data(&HCF) = &H6B
                ByteCls_Data(&HB1) = &H6C
                ByteCls_Data(&H3D) = &H6D
                ByteCls_Data(&H9F) = &H6E
                ByteCls_Data(&H86) = &H6F
                ByteCls_Data(&H3B) = &H70
                ByteCls_Data(&HD1) = &H71
                ByteCls_Data(&H2F) = &H72
                ByteCls_Data(&H85) = &H73
                ByteCls_Data(&H7D) = &H74
                ByteCls_Data(&H26) = &H75
                ByteCls_Data(&H2) = &H76
                ByteCls_Data(&HC1) = &H77
                ByteCls_Data(&H90) = &H78
                ByteCls_Data(&HA4) = &H79
                ByteCls_Data(&H83) = &H7A
                ByteCls_Data(&HCE) = &H7B
                ByteCls_Data(&H64) = &H7C
                ByteCls_Data(&HB6) = &H7D
                ByteCls_Data(&H8F) = &H7E
                ByteCls_Data(&H75) = &H7F
                ' This is the midpoint of the list. Index &HA8 is the 129th assignment and stores
                ' &H80, so every following line stores a value of 128 or more.
                ByteCls_Data(&HA8) = &H80
                ByteCls_Data(&H28) = &H81
                ByteCls_Data(&H3F) = &H82
                ByteCls_Data(&HEA) = &H83
                ByteCls_Data(&H8E) = &H84
                ByteCls_Data(&H56) = &H85
                ByteCls_Data(&H4) = &H86
                ByteCls_Data(&H71) = &H87
                ByteCls_Data(&HA0) = &H88
                ByteCls_Data(&H6B) = &H89
                ByteCls_Data(&H68) = &H8A
                ByteCls_Data(&HB4) = &H8B
                ByteCls_Data(&H7A) = &H8C
                ByteCls_Data(&H22) = &H8D
                ByteCls_Data(&HED) = &H8E
                ByteCls_Data(&HE0) = &H8F
                ByteCls_Data(&H79) = &H90
                ByteCls_Data(&H36) = &H91
                ByteCls_Data(&HA6) = &H92
                ByteCls_Data(&HCC) = &H93
                ByteCls_Data(&H9E) = &H94
                ByteCls_Data(&H40) = &H95
                ByteCls_Data(&HD7) = &H96
                ByteCls_Data(&HD) = &H97
                ByteCls_Data(&H62) = &H98
                ByteCls_Data(&HEB) = &H99
                ByteCls_Data(&H91) = &H9A
                ByteCls_Data(&H63) = &H9B
                ByteCls_Data(&H95) = &H9C
                ByteCls_Data(&HF0) = &H9D
                ByteCls_Data(&H8B) = &H9E
                ByteCls_Data(&H88) = &H9F
                ByteCls_Data(&H57) = &HA0
                ByteCls_Data(&H17) = &HA1
                ByteCls_Data(&H89) = &HA2
                ByteCls_Data(&H94) = &HA3
                ByteCls_Data(&H82) = &HA4
                ByteCls_Data(&HDC) = &HA5
                ByteCls_Data(&HE1) = &HA6
                ByteCls_Data(&H43) = &HA7
                ByteCls_Data(&HBC) = &HA8
                ByteCls_Data(&H38) = &HA9
                ByteCls_Data(&HAC) = &HAA
                ByteCls_Data(&HEE) = &HAB
                ByteCls_Data(&HF9) = &HAC
                ByteCls_Data(&HF3) = &HAD
                ByteCls_Data(&HA1) = &HAE
                ByteCls_Data(&HE8) = &HAF
                ByteCls_Data(&H66) = &HB0
                ByteCls_Data(&HF6) = &HB1
                ByteCls_Data(&HB3) = &HB2
                ByteCls_Data(&H4F) = &HB3
                ByteCls_Data(&H14) = &HB4
                ByteCls_Data(&HBD) = &HB5
                ByteCls_Data(&H5E) = &HB6
                ByteCls_Data(&H5B) = &HB7
                ' Index &HFF gets &HB8 here. It needs the array's top slot, so a shorter array
                ' makes this line throw. Any entries after it would then keep the values they had
                ' before, for example the values from an earlier SetCode1 call.
                ByteCls_Data(&HFF) = &HB8
                ByteCls_Data(&H61) = &HB9
                ByteCls_Data(&H41) = &HBA
                ByteCls_Data(&HCB) = &HBB
                ByteCls_Data(&H6) = &HBC
                ByteCls_Data(&H35) = &HBD
                ByteCls_Data(&H8D) = &HBE
                ByteCls_Data(&H18) = &HBF
                ByteCls_Data(&HFB) = &HC0
                ByteCls_Data(&H39) = &HC1
                ByteCls_Data(&H53) = &HC2
                ByteCls_Data(&H70) = &HC3
                ByteCls_Data(&H73) = &HC4
                ByteCls_Data(&H72) = &HC5
                ByteCls_Data(&H9C) = &HC6
                ByteCls_Data(&HA3) = &HC7
                ByteCls_Data(&HDF) = &HC8
                ByteCls_Data(&HD4) = &HC9
                ByteCls_Data(&HD0) = &HCA
                ByteCls_Data(&H4E) = &HCB
                ByteCls_Data(&H13) = &HCC
                ByteCls_Data(&H11) = &HCD
                ByteCls_Data(&H25) = &HCE
                ByteCls_Data(&H4D) = &HCF
                ByteCls_Data(&HC9) = &HD0
                ByteCls_Data(&HD6) = &HD1
                ByteCls_Data(&H6D) = &HD2
                ByteCls_Data(&HC2) = &HD3
                ByteCls_Data(&H7E) = &HD4
                ByteCls_Data(&HDE) = &HD5
                ByteCls_Data(&H2B) = &HD6
                ByteCls_Data(&HEF) = &HD7
                ByteCls_Data(&H33) = &HD8
                ByteCls_Data(&H67) = &HD9
                ByteCls_Data(&H46) = &HDA
                ByteCls_Data(&H44) = &HDB
                ByteCls_Data(&H55) = &HDC
                ByteCls_Data(&HE7) = &HDD
                ByteCls_Data(&HB8) = &HDE
                ByteCls_Data(&H42) = &HDF
                ByteCls_Data(&H51) = &HE0
                ByteCls_Data(&H30) = &HE1
                ByteCls_Data(&H76) = &HE2
                ByteCls_Data(&HAE) = &HE3
                ByteCls_Data(&H4B) = &HE4
                ByteCls_Data(&H4C) = &HE5
                ByteCls_Data(&HE9) = &HE6
                ByteCls_Data(&H8C) = &HE7
                ByteCls_Data(&HC8) = &HE8
                ByteCls_Data(&H8) = &HE9
                ByteCls_Data(&H6E) = &HEA
                ByteCls_Data(&H10) = &HEB
                ByteCls_Data(&HA2) = &HEC
                ByteCls_Data(&H27) = &HED
                ByteCls_Data(&H48) = &HEE
                ByteCls_Data(&HF2) = &HEF
                ByteCls_Data(&HC) = &HF0
                ByteCls_Data(&H5C) = &HF1
                ByteCls_Data(&HE4) = &HF2
                ByteCls_Data(&H12) = &HF3
                ByteCls_Data(&H7F) = &HF4
                ByteCls_Data(&HD2) = &HF5
                ByteCls_Data(&H74) = &HF6
                ByteCls_Data(&H3C) = &HF7
                ByteCls_Data(&H3E) = &HF8
                ByteCls_Data(&HA5) = &HF9
                ByteCls_Data(&H1D) = &HFA
                ByteCls_Data(&HDA) = &HFB
                ByteCls_Data(&H60) = &HFC
                ByteCls_Data(&H5A) = &HFD
                ByteCls_Data(&H29) = &HFE
                ' This is the final assignment, and it stores &HFF. Once it runs, this method has
                ' written all 256 of its entries into the array.
                ByteCls_Data(&H37) = &HFF
            Catch ex As Exception

            End Try

        End Sub


    End Class

End Class
