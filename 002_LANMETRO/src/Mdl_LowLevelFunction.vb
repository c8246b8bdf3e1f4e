' Shared low-level helpers that release references and array contents, take substrings and copies
' that fail soft, convert loosely typed or comma-grouped input to numeric types, and classify text
' as half-width or full-width by its Shift_JIS byte count. A second group moves integers into and
' out of byte arrays with Buffer.BlockCopy, in this machine's byte order, so bytes written by
' ConvertBytes read back unchanged through ConvertInt16/ConvertInt32/ConvertInt64 on the same
' machine. The array-level routines ConvertBytes(array, offset), SetInt32DataToByteBuff,
' ConvertInt16s, ConvertInt32s and ConvertInt64s have no Try, so their exceptions reach the
' caller. Every other method catches every exception and returns its default value (Nothing, 0,
' False or STYLE_UNKNOWN), so a default result can mean either bad input or a genuine zero.
#Region "Imports"
Imports Microsoft.Win32.SafeHandles
Imports System.Runtime.InteropServices
Imports System.Text
#End Region

Module Mdl_LowLevelFunction

    Private IntPrv_StructureToPtrRetryCount As Int32 = 5

    ''' <summary>
    ''' Releases what the ByRef argument refers to: an ArrayList is emptied, an array of rank 1 to 4
    ''' has each element reset before the caller's variable is set to Nothing, and any other object
    ''' only has the caller's variable reset.
    ''' </summary>
    Public Function SetObjectNothing(ByRef ObjRef_Object As Object) As Boolean

        SetObjectNothing = False

        Try

            If ObjRef_Object IsNot Nothing Then

                ' The list is emptied in place, so every other reference to the same ArrayList
                ' also sees it empty afterwards.
                If TypeOf ObjRef_Object Is ArrayList Then

                    Dim ArrList_List As ArrayList = DirectCast(ObjRef_Object, ArrayList)

                    For i As Int32 = 0 To ArrList_List.Count - 1

                        ArrList_List(i) = Nothing

                    Next

                    ArrList_List.Clear()

                    ArrList_List = Nothing

                ElseIf IsArray(ObjRef_Object) = True Then

                    ' Rank and the element accesses below are late-bound on Object; an array of
                    ' rank 5 or more matches no Case and is left exactly as passed in.
                    Dim ObjVal_Rank As Object = ObjRef_Object.Rank

                    Select Case ObjVal_Rank

                        Case 1

                            For ObjVal_1 As Int32 = 0 To ObjRef_Object.Length - 1

                                ' Assigning Nothing to an element of a value-type array stores
                                ' that type's default, e.g. 0 in an Int32 array; the clearing
                                ' happens inside the shared array, so other references to it see
                                ' it too.
                                ObjRef_Object(ObjVal_1) = Nothing

                            Next

                            ' The caller's variable is cleared only after its elements, because
                            ' the loop reads the array through this same reference.
                            ObjRef_Object = Nothing

                        Case 2

                            For ObjVal_1 As Int32 = 0 To ObjRef_Object.GetLength(0) - 1

                                For ObjVal_2 As Int32 = 0 To ObjRef_Object.GetLength(1) - 1

                                    ObjRef_Object(ObjVal_1, ObjVal_2) = Nothing

                                Next

                            Next

                            ObjRef_Object = Nothing

                        Case 3

                            For ObjVal_1 As Int32 = 0 To ObjRef_Object.GetLength(0) - 1

                                For ObjVal_2 As Int32 = 0 To ObjRef_Object.GetLength(1) - 1

                                    For ObjVal_3 As Int32 = 0 To ObjRef_Object.GetLength(2) - 1

                                        ObjRef_Object(ObjVal_1, ObjVal_2, ObjVal_3) = Nothing

                                    Next

                                Next

                            Next

                            ObjRef_Object = Nothing

                        Case 4

                            For ObjVal_1 As Int32 = 0 To ObjRef_Object.GetLength(0) - 1

                                For ObjVal_2 As Int32 = 0 To ObjRef_Object.GetLength(1) - 1

                                    For ObjVal_3 As Int32 = 0 To ObjRef_Object.GetLength(2) - 1

                                        For ObjVal_4 As Int32 = 0 To ObjRef_Object.GetLength(3) - 1

                                            ObjRef_Object(ObjVal_1, ObjVal_2, ObjVal_3, ObjVal_4) = Nothing

                                        Next

                                    Next

                                Next

                            Next

                            ObjRef_Object = Nothing

                    End Select

                Else

                    ' Only the caller's reference is dropped; the object itself is not disposed or
                    ' changed.
                    ObjRef_Object = Nothing

                End If

            End If

            ' True is also returned for a Nothing argument; False means an exception stopped the
            ' clearing part-way.
            SetObjectNothing = True

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' GetStringStyle returns these values by comparing a string's Shift_JIS byte count with its
    ''' character count.
    ''' </summary>
    Public Enum CYRIBEX_STRING_STYLE As Integer

        STYLE_UNKNOWN = -1          '未知

        STYLE_HANKAKU = 0           '半角

        STYLE_ZENKAKU = 1           '全角

        STYLE_HANKAKU_AND_ZENKAKU = 2           '半角/全角混在

    End Enum

    ''' <summary>
    ''' Returns Nothing instead of throwing: for "ABCDE", start 1 and length 2 give "BC", start 1
    ''' with length 0 or less gives "BCDE", and start 5, a negative start or a length running past
    ''' the end give Nothing.
    ''' </summary>
    Public Function CYRIBEXSubstring(ByVal StrVal_String As String, ByVal IntVal_StartIndex As Integer, Optional ByVal IntVal_Length As Integer = 0) As String

        CYRIBEXSubstring = Nothing

        Try

            ' An empty string has Length - 1 = -1, so every start index fails here and the result
            ' is Nothing.
            If StrVal_String IsNot Nothing AndAlso IntVal_StartIndex <= StrVal_String.Length - 1 Then

                ' A length of zero or less is taken to mean "to the end of the string".
                If IntVal_Length > 0 Then

                    CYRIBEXSubstring = StrVal_String.Substring(IntVal_StartIndex, IntVal_Length)

                Else

                    CYRIBEXSubstring = StrVal_String.Substring(IntVal_StartIndex)

                End If

            End If

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Strings are immutable, so the result holds the same text as the input; Nothing stays
    ''' Nothing.
    ''' </summary>
    Public Function CloneStringValue(ByVal StrVal_Value As String) As String

        CloneStringValue = Nothing

        Try

            If StrVal_Value IsNot Nothing Then

                CloneStringValue = CType(StrVal_Value.Clone(), String)

            End If

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Array.Clone makes a new array of the same length, so writes to the result do not affect the
    ''' argument; Nothing gives Nothing.
    ''' </summary>
    Public Function CloneInt32s(ByVal IntVal_Value() As Int32) As Int32()

        CloneInt32s = Nothing

        Try

            If IntVal_Value IsNot Nothing Then

                CloneInt32s = CType(IntVal_Value.Clone(), Int32())

            End If

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Same as CloneInt32s for Int64 arrays.
    ''' </summary>
    Public Function CloneInt64s(ByVal IntVal_Value() As Int64) As Int64()

        CloneInt64s = Nothing

        Try

            If IntVal_Value IsNot Nothing Then

                CloneInt64s = CType(IntVal_Value.Clone(), Int64())

            End If

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' String/Boolean to Boolean Convert Function
    ''' </summary>
    ''' <param name="ObjVal_Object"></param>
    ''' <returns></returns>
    Public Function CBool2(ByVal ObjVal_Object As Object,
                           Optional ByVal BlnVal_DefValue As Boolean = False) As Boolean

        ' The default is returned for Nothing, for an empty string and whenever the conversion
        ' throws.
        CBool2 = BlnVal_DefValue

        Try

            If ObjVal_Object IsNot Nothing Then

                If TypeOf ObjVal_Object Is String Then

                    If String.IsNullOrEmpty(CType(ObjVal_Object, String)) = False Then

                        ' VB's conversion accepts "True"/"False" in any case and numeric strings,
                        ' so "0" gives False and "5" gives True, while "abc" throws and leaves the
                        ' default.
                        CBool2 = CType(ObjVal_Object, Boolean)

                    End If

                Else

                    ' Non-string values use VB's Boolean conversion, where any nonzero number
                    ' gives True.
                    CBool2 = CType(ObjVal_Object, Boolean)

                End If

            End If

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Get String Style
    ''' </summary>
    ''' <param name="StrVal_String">String to Check</param>
    ''' <returns>Style Values</returns>
    Public Function GetStringStyle(ByVal StrVal_String As String) As CYRIBEX_STRING_STYLE

        ' Nothing or an empty string, and any failure to get the encoding, give STYLE_UNKNOWN.
        GetStringStyle = CYRIBEX_STRING_STYLE.STYLE_UNKNOWN

        Try

            If Not String.IsNullOrEmpty(StrVal_String) Then

                ' CodePagesEncodingProviderの登録
                Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)

                ' On .NET Core and later the Shift_JIS encoding can only be obtained after the
                ' code-page provider registration just above, so that call must stay before this
                ' line.
                Dim IntVal_ByteCount As Integer = Encoding.GetEncoding("Shift_JIS").GetByteCount(StrVal_String)
                ' In Shift_JIS each character is 1 or 2 bytes, so "ABC" (3 bytes, 3 characters) is
                ' HANKAKU, "あい" (4 bytes, 2 characters) is ZENKAKU, and "Aあ" (3 bytes, 2
                ' characters) matches neither test and is mixed; half-width katakana are
                ' single-byte and count as HANKAKU.
                If IntVal_ByteCount = StrVal_String.Length Then

                    GetStringStyle = CYRIBEX_STRING_STYLE.STYLE_HANKAKU

                ElseIf IntVal_ByteCount = StrVal_String.Length * 2 Then

                    GetStringStyle = CYRIBEX_STRING_STYLE.STYLE_ZENKAKU

                Else

                    GetStringStyle = CYRIBEX_STRING_STYLE.STYLE_HANKAKU_AND_ZENKAKU

                End If

            End If

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Utility function to copy bytes from source byte array
    ''' buffer to destination byte array buffer
    ''' </summary>
    ''' <param name="Byte_Source">Source bytes from here!</param>
    ''' <param name="IntVal_SorceOffset">Offset in Source array</param>
    ''' <param name="Byte_Copys">Destination byte buffer</param>
    ''' <param name="IntVal_CopySize">Number of bytes to copy</param>
    ''' <returns></returns>
    Public Function CYRIBEXCopyBytes(ByVal Byte_Source() As Byte, ByVal IntVal_SorceOffset As Integer, ByRef Byte_Copys() As Byte, ByVal IntVal_CopySize As Integer) As Integer

        ' Copies at most IntVal_CopySize bytes from the source offset into the start of Byte_Copys
        ' and returns the number copied; 0 means the offset was out of range or an exception
        ' occurred.
        CYRIBEXCopyBytes = 0

        Try

            Dim IntVal_SetLBound As Integer = LBound(Byte_Source)
            Dim IntVal_SetUBound As Integer = UBound(Byte_Source)

            ' An offset outside LBound..UBound copies nothing and leaves Byte_Copys unchanged; a
            ' Nothing source throws at LBound and returns 0.
            If IntVal_SetLBound <= IntVal_SorceOffset AndAlso IntVal_SetUBound >= IntVal_SorceOffset Then

                Dim IntVal_SetCopySize As Integer = IntVal_CopySize

                ' The size is clamped to the bytes left: with a 10-byte source, offset 7 and copy
                ' size 5, only 10 - 7 = 3 bytes are copied.
                If IntVal_SetUBound - IntVal_SorceOffset + 1 < IntVal_CopySize Then

                    IntVal_SetCopySize = IntVal_SetUBound - IntVal_SorceOffset + 1

                End If

                ' A missing or too-short destination is replaced by a new array of exactly the
                ' copy size, e.g. 3 bytes in the example above.
                If Byte_Copys Is Nothing OrElse Byte_Copys.Length < IntVal_SetCopySize Then

                    ReDim Byte_Copys(IntVal_SetCopySize - 1)

                Else

                    Dim IntVal_SetSize As Integer = Byte_Copys.Length
                    ' ReDim without Preserve gives the caller a new zero-filled array of the same
                    ' length, so bytes beyond the copied part are 0 rather than their earlier
                    ' contents.
                    ReDim Byte_Copys(IntVal_SetSize - 1)

                End If

                ' The copy always lands at index 0 of the destination.
                Buffer.BlockCopy(Byte_Source, IntVal_SorceOffset, Byte_Copys, 0, IntVal_SetCopySize)

                CYRIBEXCopyBytes = IntVal_SetCopySize

            End If

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Converts ObjVal_Data to the .NET type named by the field-type value and returns it boxed; an
    ''' enum value not listed here, or any conversion that throws, gives Nothing.
    ''' </summary>
    Public Function ConvertValue(ByVal ObjVal_Data As Object, ByVal IntVal_Type As CYRIBEXStrcInfo.CYRIBEX_FieldType) As Object

        ConvertValue = Nothing

        Try

            Select Case IntVal_Type

                Case CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_Unknown

                    ' Unknown and Enum field types pass the value through unconverted.
                    ConvertValue = ObjVal_Data

                Case CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_Enum

                    ConvertValue = ObjVal_Data

                Case CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_Byte, CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_SByte, CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_UShort,
                    CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_Short, CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_UInteger, CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_Integer,
                    CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_ULong, CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_Long, CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_Single,
                    CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_Double, CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_Decimal, CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_Int16,
                    CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_Int32, CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_Int64, CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_UInt16,
                    CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_UInt32, CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_UInt64

                    ' Numeric targets need a value IsNumeric accepts, otherwise the result stays
                    ' Nothing; commas are removed so "1,234" becomes 1234, while "300" for Byte
                    ' overflows and "12.5" for Int32 fails to parse, both giving Nothing.
                    If ObjVal_Data IsNot Nothing AndAlso IsNumeric(ObjVal_Data) Then

                        Dim StrVal_Data As String = ObjVal_Data.ToString()
                        StrVal_Data = StrVal_Data.Replace(",", "")

                        Select Case IntVal_Type

                            Case CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_Byte

                                ConvertValue = Convert.ToByte(StrVal_Data)

                            Case CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_SByte

                                ConvertValue = Convert.ToSByte(StrVal_Data)

                            Case CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_UShort

                                ConvertValue = Convert.ToUInt16(StrVal_Data)

                            Case CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_Short

                                ConvertValue = Convert.ToInt16(StrVal_Data)

                            Case CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_UInteger

                                ConvertValue = Convert.ToUInt32(StrVal_Data)

                            Case CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_Integer

                                ConvertValue = Convert.ToInt32(StrVal_Data)

                            Case CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_ULong

                                ConvertValue = Convert.ToUInt64(StrVal_Data)

                            Case CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_Long

                                ConvertValue = Convert.ToInt64(StrVal_Data)

                            Case CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_Single

                                ConvertValue = Convert.ToSingle(StrVal_Data)

                            Case CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_Double

                                ConvertValue = Convert.ToDouble(StrVal_Data)

                            Case CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_Decimal

                                ConvertValue = Convert.ToDecimal(StrVal_Data)

                            Case CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_Int16

                                ConvertValue = Convert.ToInt16(StrVal_Data)

                            Case CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_Int32

                                ConvertValue = Convert.ToInt32(StrVal_Data)

                            Case CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_Int64

                                ConvertValue = Convert.ToInt64(StrVal_Data)

                            Case CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_UInt16

                                ConvertValue = Convert.ToUInt16(StrVal_Data)

                            Case CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_UInt32

                                ConvertValue = Convert.ToUInt32(StrVal_Data)

                            Case CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_UInt64

                                ConvertValue = Convert.ToUInt64(StrVal_Data)

                        End Select

                    End If

                Case CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_Char

                    ' These targets have no IsNumeric guard; Convert decides, and a value it
                    ' cannot convert throws and gives Nothing.
                    ConvertValue = Convert.ToChar(ObjVal_Data)

                Case CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_String

                    ConvertValue = Convert.ToString(ObjVal_Data)

                Case CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_Boolean

                    ConvertValue = Convert.ToBoolean(ObjVal_Data)

                Case CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_Date

                    ConvertValue = Convert.ToDateTime(ObjVal_Data)

                Case CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_Datetime

                    ConvertValue = Convert.ToDateTime(ObjVal_Data)

                Case CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_Intptr

                    ' The pointer types are built through Int64/UInt64, so the value must fit that
                    ' range before the IntPtr/UIntPtr constructor receives it.
                    ConvertValue = New IntPtr(Convert.ToInt64(ObjVal_Data))

                Case CYRIBEXStrcInfo.CYRIBEX_FieldType.Type_UIntptr

                    ConvertValue = New UIntPtr(Convert.ToUInt64(ObjVal_Data))

            End Select

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Returns the value as a Byte, or 0 for Nothing, non-numeric, fractional or out-of-range
    ''' input; e.g. "1,000" becomes 1000, fails the 0..255 test and gives 0.
    ''' </summary>
    Public Function ConvertByte(ByVal ObjVal_Data As Object) As Byte

        ConvertByte = 0

        Try

            If ObjVal_Data IsNot Nothing AndAlso IsNumeric(ObjVal_Data) Then

                Dim StrVal_Data As String = ObjVal_Data.ToString()
                StrVal_Data = StrVal_Data.Replace(",", "")

                ' Parsing to Int64 first lets the range test below run on the whole value; a
                ' fractional string such as "1.5" throws here and gives 0.
                Dim LngVal_Target As Long = Convert.ToInt64(StrVal_Data)

                If 0 <= LngVal_Target AndAlso LngVal_Target <= 255 Then

                    ConvertByte = Convert.ToByte(StrVal_Data)

                End If

            End If

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Same as ConvertByte for the signed range -128..127, e.g. "-1" gives -1 and "200" gives 0.
    ''' </summary>
    Public Function ConvertSByte(ByVal ObjVal_Data As Object) As SByte

        ConvertSByte = 0

        Try

            If ObjVal_Data IsNot Nothing AndAlso IsNumeric(ObjVal_Data) Then

                Dim StrVal_Data As String = ObjVal_Data.ToString()
                StrVal_Data = StrVal_Data.Replace(",", "")

                Dim LngVal_Target As Long = Convert.ToInt64(StrVal_Data)

                If -128 <= LngVal_Target AndAlso LngVal_Target <= 127 Then

                    ConvertSByte = Convert.ToSByte(StrVal_Data)

                End If

            End If

        Catch ex As Exception

        End Try

    End Function


    ''' <summary>
    ''' Int32 配列の IntVal_Offset 番目から最後までをバイト配列にする（このマシンのバイト順）
    ''' </summary>
    Public Function ConvertBytes(ByVal Int32Val_Data() As Int32, ByVal IntVal_Offset As Int32) As Byte()
        ' The result holds (Length - offset) * 4 bytes: {1, 2, 3} with offset 1 gives 8 bytes, 02
        ' 00 00 00 03 00 00 00 on a little-endian machine; offset equal to Length gives an empty
        ' array, and a larger offset throws to the caller.
        Dim ByteRet_Data((Int32Val_Data.Length - IntVal_Offset) * 4 - 1) As Byte
        ' BlockCopy offsets count bytes, hence the element offset times 4.
        Buffer.BlockCopy(Int32Val_Data, IntVal_Offset * 4, ByteRet_Data, 0, ByteRet_Data.Length)
        Return ByteRet_Data
    End Function

    ''' <summary>
    ''' Int64 配列の IntVal_Offset 番目から最後までをバイト配列にする（このマシンのバイト順）
    ''' </summary>
    Public Function ConvertBytes(ByVal Int64Val_Data() As Int64, ByVal IntVal_Offset As Int32) As Byte()
        ' Same as the Int32 version with 8 bytes per element.
        Dim ByteRet_Data((Int64Val_Data.Length - IntVal_Offset) * 8 - 1) As Byte
        Buffer.BlockCopy(Int64Val_Data, IntVal_Offset * 8, ByteRet_Data, 0, ByteRet_Data.Length)
        Return ByteRet_Data
    End Function

    ''' <summary>
    ''' Int32 の値をバイト配列の IntVal_Offset の位置に書き込む（このマシンのバイト順）
    ''' </summary>
    Public Sub SetInt32DataToByteBuff(ByVal Int32Val_Data As Int32, ByRef ByteRef_Buff() As Byte, ByVal IntVal_Offset As Int32)
        ' The buffer must already hold at least IntVal_Offset + 4 bytes, otherwise BlockCopy
        ' throws to the caller; the bytes are written into the existing array, e.g. value 1 at
        ' offset 2 sets bytes 2..5 to 01 00 00 00 on a little-endian machine.
        Buffer.BlockCopy(ConvertBytes(Int32Val_Data), 0, ByteRef_Buff, IntVal_Offset, 4)
    End Sub

    Public Function ConvertBytes(ByVal Int32Val_Data As Int32) As Byte()

        ConvertBytes = Nothing

        Try

            ' A one-element array with offset 0 yields exactly the 4 bytes of the value.
            ConvertBytes = Mdl_LowLevelFunction.ConvertBytes(New Int32() {Int32Val_Data}, 0)

        Catch ex As Exception

        End Try

    End Function

    Public Function ConvertBytes(ByVal Int64Val_Data As Int64) As Byte()

        ConvertBytes = Nothing

        Try

            ' Yields exactly the 8 bytes of the value.
            ConvertBytes = Mdl_LowLevelFunction.ConvertBytes(New Int64() {Int64Val_Data}, 0)

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Returns a Byte, with the same steps and 0..255 range test as ConvertByte.
    ''' </summary>
    Public Function ConvertString(ByVal ObjVal_Data As Object) As Byte

        ConvertString = 0

        Try

            If ObjVal_Data IsNot Nothing AndAlso IsNumeric(ObjVal_Data) Then

                Dim StrVal_Data As String = ObjVal_Data.ToString()
                StrVal_Data = StrVal_Data.Replace(",", "")

                Dim LngVal_Target As Long = Convert.ToInt64(StrVal_Data)

                If 0 <= LngVal_Target AndAlso LngVal_Target <= 255 Then

                    ConvertString = Convert.ToByte(StrVal_Data)

                End If

            End If

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Input that fails IsNumeric, including Nothing, gives 0; commas are removed before parsing,
    ''' so "1,234.5" gives 1234.5.
    ''' </summary>
    Public Function ConvertSing(ByVal StrVal_Data As String) As Single

        ConvertSing = 0.0F

        Try

            If IsNumeric(StrVal_Data) Then

                ConvertSing = Convert.ToSingle(StrVal_Data.Replace(",", ""))

            End If

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Val_Data is Object, so Replace is late-bound on the string branch.
    ''' </summary>
    Public Function ConvertInteger(ByVal Val_Data As Object) As Int32

        ConvertInteger = 0

        Try

            If IsNumeric(Val_Data) Then

                If TypeOf Val_Data Is String Then

                    ' A string must be a whole number after removing commas: "2.5" throws and
                    ' gives 0.
                    ConvertInteger = Convert.ToInt32(CType(Val_Data.Replace(",", ""), String))

                Else

                    ' A non-string number is rounded by Convert.ToInt32 to the nearest even
                    ' integer on a tie, so 2.5 gives 2 and 3.5 gives 4; values beyond the Int32
                    ' range give 0.
                    ConvertInteger = Convert.ToInt32(Val_Data)

                End If

            End If

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' バイト配列を Int16 配列にする（IntVal_Style 0=先頭から、1=IntVal_Offset から。このマシンのバイト順）
    ''' </summary>
    Public Function ConvertInt16s(ByVal ByteVal_Data() As Byte, ByVal IntVal_Style As Int32, ByVal IntVal_Offset As Int32) As Int16()
        ' Any style other than 1 ignores IntVal_Offset and starts at byte 0.
        Dim IntLoc_Start As Int32 = If(IntVal_Style = 1, IntVal_Offset, 0)
        ' The element count is the remaining bytes divided by 2 with the remainder dropped: 5
        ' bytes from offset 1 give 4 bytes, so 2 elements, and a trailing odd byte is ignored.
        Dim IntRet_Data((ByteVal_Data.Length - IntLoc_Start) \ 2 - 1) As Int16
        Buffer.BlockCopy(ByteVal_Data, IntLoc_Start, IntRet_Data, 0, IntRet_Data.Length * 2)
        Return IntRet_Data
    End Function

    Public Function ConvertInt16(ByVal StrVal_Data As String) As Int16

        ConvertInt16 = 0

        Try

            If IsNumeric(StrVal_Data) Then

                ' Commas are removed before parsing; values outside -32768..32767 give 0.
                ConvertInt16 = Convert.ToInt16(StrVal_Data.Replace(",", ""))

            End If

        Catch ex As Exception

        End Try

    End Function

    Public Function ConvertInt16(ByVal ByteVal_Data() As Byte) As Int16

        ConvertInt16 = 0

        Try

            ' Reads the first 2 bytes; with fewer than 2 the array is empty, reading element 0
            ' throws and the result is 0.
            Dim arryInt16 As Int16() = ConvertInt16s(ByteVal_Data, 0, 0)

            If arryInt16 IsNot Nothing Then

                ConvertInt16 = arryInt16(0)

            End If

        Catch ex As Exception

        End Try

    End Function

    Public Function ConvertInt16(ByVal ByteVal_Data() As Byte, ByVal IntVal_Offset As Int32) As Int16

        ConvertInt16 = 0

        Try

            ' Reads the 2 bytes starting at IntVal_Offset; fewer than 2 remaining bytes give 0.
            Dim arryInt16 As Int16() = ConvertInt16s(ByteVal_Data, 1, IntVal_Offset)

            If arryInt16 IsNot Nothing Then

                ConvertInt16 = arryInt16(0)

            End If

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' バイト配列を Int32 配列にする（IntVal_Style 0=先頭から、1=IntVal_Offset から。このマシンのバイト順）
    ''' </summary>
    Public Function ConvertInt32s(ByVal ByteVal_Data() As Byte, ByVal IntVal_Style As Int32, ByVal IntVal_Offset As Int32) As Int32()
        Dim IntLoc_Start As Int32 = If(IntVal_Style = 1, IntVal_Offset, 0)
        ' Same as ConvertInt16s with 4 bytes per element, so 10 bytes from offset 0 give 2
        ' elements and the last 2 bytes are ignored.
        Dim IntRet_Data((ByteVal_Data.Length - IntLoc_Start) \ 4 - 1) As Int32
        Buffer.BlockCopy(ByteVal_Data, IntLoc_Start, IntRet_Data, 0, IntRet_Data.Length * 4)
        Return IntRet_Data
    End Function

    Public Function ConvertInt32(ByVal StrVal_Data As String) As Int32

        ConvertInt32 = 0

        Try

            If IsNumeric(StrVal_Data) Then

                ' The string must first pass IsNumeric as given; then commas are removed and
                ' full-width digits are mapped to ASCII, so "１２" reaches Convert.ToInt32 as "12".
                ConvertInt32 = Convert.ToInt32(StrVal_Data.Replace(",", "").Replace("０", "0").Replace("１", "1").Replace("２", "2").Replace("３", "3").Replace("４", "4").Replace("５", "5").Replace("６", "6").Replace("７", "7").Replace("８", "8").Replace("９", "9"))

            End If

        Catch ex As Exception

        End Try

    End Function

    Public Function ConvertInt32(ByVal ByteVal_Data() As Byte) As Int32

        ConvertInt32 = 0

        Try

            ' Reads the first 4 bytes; fewer than 4 give 0.
            Dim arryInt32 As Int32() = ConvertInt32s(ByteVal_Data, 0, 0)

            If arryInt32 IsNot Nothing Then

                ConvertInt32 = arryInt32(0)

            End If

        Catch ex As Exception

        End Try

    End Function

    Public Function ConvertInt32(ByVal ByteVal_Data() As Byte, ByVal IntVal_Offset As Int32) As Int32

        ConvertInt32 = 0

        Try

            ' Reads the 4 bytes starting at IntVal_Offset; fewer than 4 remaining give 0.
            Dim arryInt32 As Int32() = ConvertInt32s(ByteVal_Data, 1, IntVal_Offset)

            If arryInt32 IsNot Nothing Then

                ConvertInt32 = arryInt32(0)

            End If

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' バイト配列を Int64 配列にする（IntVal_Style 0=先頭から、1=IntVal_Offset から。このマシンのバイト順）
    ''' </summary>
    Public Function ConvertInt64s(ByVal ByteVal_Data() As Byte, ByVal IntVal_Style As Int32, ByVal IntVal_Offset As Int32) As Int64()
        Dim IntLoc_Start As Int32 = If(IntVal_Style = 1, IntVal_Offset, 0)
        ' Same as ConvertInt16s with 8 bytes per element.
        Dim IntRet_Data((ByteVal_Data.Length - IntLoc_Start) \ 8 - 1) As Int64
        Buffer.BlockCopy(ByteVal_Data, IntLoc_Start, IntRet_Data, 0, IntRet_Data.Length * 8)
        Return IntRet_Data
    End Function

    Public Function ConvertInt64(ByVal Val_Data As Object) As Int64

        ConvertInt64 = 0

        Try

            If Val_Data IsNot Nothing AndAlso IsNumeric(Val_Data) Then

                ' Goes through the String overload, so a numeric value with a fraction, e.g. 1.5,
                ' fails to parse and gives 0 rather than being rounded.
                ConvertInt64 = ConvertInt64(Val_Data.ToString())

            End If

        Catch ex As Exception

        End Try

    End Function

    Public Function ConvertInt64(ByVal StrVal_Data As String) As Int64

        ConvertInt64 = 0

        Try

            If IsNumeric(StrVal_Data) Then

                ' Commas are removed before parsing; input failing IsNumeric gives 0.
                ConvertInt64 = Convert.ToInt64(StrVal_Data.Replace(",", ""))

            End If

        Catch ex As Exception

        End Try

    End Function

    Public Function ConvertInt64(ByVal ByteVal_Data() As Byte) As Int64

        ConvertInt64 = 0

        Try

            ' Reads the first 8 bytes; fewer than 8 give 0.
            Dim arryInt64 As Int64() = ConvertInt64s(ByteVal_Data, 0, 0)

            If arryInt64 IsNot Nothing Then

                ConvertInt64 = arryInt64(0)

            End If

        Catch ex As Exception

        End Try

    End Function

    Public Function ConvertInt64(ByVal ByteVal_Data() As Byte, ByVal IntVal_Offset As Int32) As Int64

        ConvertInt64 = 0

        Try

            ' Reads the 8 bytes starting at IntVal_Offset; fewer than 8 remaining give 0.
            Dim arryInt64 As Int64() = ConvertInt64s(ByteVal_Data, 1, IntVal_Offset)

            If arryInt64 IsNot Nothing Then

                ConvertInt64 = arryInt64(0)

            End If

        Catch ex As Exception

        End Try

    End Function

    Public Function ConvertDouble(ByVal StrVal_Data As String) As Double

        ConvertDouble = 0.0#

        Try

            If IsNumeric(StrVal_Data) Then

                ' Commas are removed before parsing; input failing IsNumeric, including Nothing,
                ' gives 0.
                ConvertDouble = Convert.ToDouble(StrVal_Data.Replace(",", ""))

            End If

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Works like ConvertInteger for Decimal: strings have commas removed, other numeric values go
    ''' straight to Convert.ToDecimal, and anything failing IsNumeric or throwing gives 0.
    ''' </summary>
    Public Function ConvertDecial(ByVal Val_Data As Object) As Decimal

        ConvertDecial = 0

        Try

            If IsNumeric(Val_Data) Then

                If TypeOf Val_Data Is String Then

                    ConvertDecial = Convert.ToDecimal(CType(Val_Data.Replace(",", ""), String))

                Else

                    ConvertDecial = Convert.ToDecimal(Val_Data)

                End If

            End If

        Catch ex As Exception

        End Try

    End Function

End Module
