' Scrambles a byte array into a new array of the same length, using its last one or two bytes as a
' key. Those key bytes are only inverted. Every other byte is inverted, then taken in pairs as
' 16-character bit text by strBit2, permuted by strBitChange2, and packed back by byteBit2. No
' state is kept between calls.
Option Strict On
Option Explicit On

Module Mdl_AGBitChange2

    ''' <summary>
    ''' ByteRef_retData is replaced by a new array. Errors are not caught: an empty array throws
    ''' IndexOutOfRangeException, and more than 32768 elements overflow the Short conversion.
    ''' </summary>
    Public Function AGBitChange2(ByRef ByteRef_Data() As Byte, ByRef ByteRef_retData() As Byte) As Boolean
        Dim Sho_size As Short
        Dim kazu_data As Short
        Dim bit_ch As String
        Dim bit_ch2 As String
        Dim Byte1 As Byte
        Dim Byte2 As Byte


        Sho_size = CShort(UBound(ByteRef_Data))

        ReDim ByteRef_retData(Sho_size)

        'Old >>> 先頭ブロック
        kazu_data = 0
        ' With an even length, the last two bytes are key bytes and the key is taken from the
        ' second-to-last one. With an odd length, only the last byte is a key byte. Either way the
        ' rest forms whole pairs; for length 5 the key is index 4 and the pairs are (0,1) and
        ' (2,3).
        If (Sho_size Mod 2) = 1 Then
            ' The key is the byte's low two octal digits read as a decimal number, so it lies in 0
            ' to 77. For example, byte 77 gives 77\8=9, 9 Mod 8=1 and 77 Mod 8=5, so the key is
            ' 15.
            kazu_data = CShort((ByteRef_Data(Sho_size - 1) \ 8 Mod 8) * 10 + ByteRef_Data(Sho_size - 1) Mod 8)
            ByteRef_retData(Sho_size - 1) = CByte(ByteRef_Data(Sho_size - 1) Xor 255)

            ByteRef_retData(Sho_size) = CByte(ByteRef_Data(Sho_size) Xor 255)

            Sho_size = CShort(Sho_size - 2)
        Else
            kazu_data = CShort((ByteRef_Data(Sho_size) \ 8 Mod 8) * 10 + ByteRef_Data(Sho_size) Mod 8)
            ByteRef_retData(Sho_size) = CByte(ByteRef_Data(Sho_size) Xor 255)

            Sho_size = CShort(Sho_size - 1)
        End If

        ' &H4D is 77, the largest possible key. Both it and 0 are replaced by &H23, which is 35.
        If kazu_data = 0 Or kazu_data = &H4D Then
            kazu_data = &H23
        End If
        ' The bound keeps shoIndex+1 within the bytes still to process. For lengths 1 and 2 the
        ' loop runs zero times.
        For shoIndex As Short = 0 To CShort(Sho_size - 1) Step CShort(2)
            Byte1 = CByte(ByteRef_Data(shoIndex) Xor 255)
            Byte2 = CByte(ByteRef_Data(shoIndex + 1) Xor 255)

            bit_ch = strBit2(Byte1, Byte2)
            bit_ch2 = strBitChange2(bit_ch, kazu_data)
            Call byteBit2(bit_ch2, Byte1, Byte2)
            ByteRef_retData(shoIndex) = Byte1
            ByteRef_retData(shoIndex + 1) = Byte2
        Next

        AGBitChange2 = True
    End Function

    ''' <summary>
    ''' Splits the key into digits a and b, both 0 to 7, so every position stays within 1 to 16.
    ''' Here a is the first character of its decimal text (equal to b when the key is below 10) and
    ''' b is the key Mod 10. It swaps positions a+1 and 9+b, then b+1 and 9+a, then rotates left by
    ''' ((a+1)*(b+1)) Mod 16. For key 35 this swaps 4 with 14 and 6 with 12, then rotates by 8,
    ''' exchanging the two bytes.
    ''' </summary>
    Private Function strBitChange2(ByRef strPara_Data As String, ByRef intpara_Data As Short) As String
        Dim strData As String = strPara_Data
        Dim Sho_StartPo1 As Short
        Dim Sho_StartPo2 As Short
        Dim Str_Data1 As String
        Dim Str_Data2 As String


        Sho_StartPo1 = CShort(CShort(Microsoft.VisualBasic.Left$(CStr(intpara_Data), 1)) + 1)
        Sho_StartPo2 = CShort(8 + intpara_Data Mod 10 + 1)
        Str_Data1 = Microsoft.VisualBasic.Mid$(strData, Sho_StartPo1, 1)
        Str_Data2 = Microsoft.VisualBasic.Mid$(strData, Sho_StartPo2, 1)
        Mid$(strData, Sho_StartPo1, 1) = Str_Data2
        Mid$(strData, Sho_StartPo2, 1) = Str_Data1
        Sho_StartPo1 = CShort(intpara_Data Mod 10 + 1)
        Sho_StartPo2 = CShort(8 + CShort(Microsoft.VisualBasic.Left$(CStr(intpara_Data), 1)) + 1)
        Str_Data1 = Microsoft.VisualBasic.Mid$(strData, Sho_StartPo1, 1)
        Str_Data2 = Microsoft.VisualBasic.Mid$(strData, Sho_StartPo2, 1)
        Mid$(strData, Sho_StartPo1, 1) = Str_Data2
        Mid$(strData, Sho_StartPo2, 1) = Str_Data1

        Sho_StartPo1 = CShort(CShort(Microsoft.VisualBasic.Left$(CStr(intpara_Data), 1)) + 1)
        Sho_StartPo2 = CShort(intpara_Data Mod 10 + 1)
        Sho_StartPo1 = CShort(Sho_StartPo1 * Sho_StartPo2)
        Sho_StartPo1 = CShort(Sho_StartPo1 Mod 16)
        ' Moves the first n characters to the end; n of 0 leaves the text unchanged.
        strData = Microsoft.VisualBasic.Mid$(strData, Sho_StartPo1 + 1) & Microsoft.VisualBasic.Left$(strData, Sho_StartPo1)

        strBitChange2 = strData

    End Function

    ''' <summary>
    ''' Prepends each remainder, so the bits come out most significant first. A zero byte yields
    ''' empty text, which the padding turns into eight zeros.
    ''' </summary>
    Private Function strBit2(ByRef ByteRef_Data As Byte, ByRef ByteRef_Data2 As Byte) As String
        Dim Byte_Data As Byte = ByteRef_Data
        Dim Str_bit As String = ""

        While Byte_Data <> 0
            If Byte_Data Mod 2 = 1 Then
                Str_bit = "1" & Str_bit
                Byte_Data = CByte(Byte_Data - Byte_Data Mod 2)
                Byte_Data = CByte(Byte_Data \ 2)
            Else
                Str_bit = "0" & Str_bit
                Byte_Data = CByte(Byte_Data \ 2)
            End If
        End While

        Dim Byte_Data2 As Byte = ByteRef_Data2
        Dim Str_bit2 As String = ""

        While Byte_Data2 <> 0
            If Byte_Data2 Mod 2 = 1 Then
                Str_bit2 = "1" & Str_bit2
                Byte_Data2 = CByte(Byte_Data2 - Byte_Data2 Mod 2)
                Byte_Data2 = CByte(Byte_Data2 \ 2)
            Else
                Str_bit2 = "0" & Str_bit2
                Byte_Data2 = CByte(Byte_Data2 \ 2)
            End If
        End While

        strBit2 = CStr(Microsoft.VisualBasic.Right("00000000" & Str_bit, 8)) & CStr(Microsoft.VisualBasic.Right("00000000" & Str_bit2, 8))
    End Function

    ''' <summary>
    ''' Reads each half from its rightmost character as weight 1 up to weight 128, reversing
    ''' strBit2's layout.
    ''' </summary>
    Private Function byteBit2(ByRef strPara_bitdata As String, ByRef ByteRef_retData As Byte, ByRef ByteRef_retData2 As Byte) As Boolean
        Dim strbit As String = Microsoft.VisualBasic.Left$(strPara_bitdata, 8)
        Dim strbit2 As String = Microsoft.VisualBasic.Right$(strPara_bitdata, 8)
        Dim r As String
        Dim DataSum As Byte = 0
        Dim DataSum2 As Byte = 0

        For shoIndex As Short = 1 To 8
            r = Microsoft.VisualBasic.Mid$(strbit, 9 - shoIndex, 1)
            DataSum = CByte(DataSum + (2 ^ (shoIndex - 1)) * CShort(r))
        Next shoIndex

        DataSum2 = 0
        For shoIndex As Short = 1 To 8
            r = Microsoft.VisualBasic.Mid$(strbit2, 9 - shoIndex, 1)
            DataSum2 = CByte(DataSum2 + (2 ^ (shoIndex - 1)) * CShort(r))
        Next shoIndex

        ByteRef_retData = DataSum
        ByteRef_retData2 = DataSum2
        byteBit2 = True
    End Function

End Module
