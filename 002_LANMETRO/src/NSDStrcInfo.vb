' Uses reflection to describe the public fields of record structures: their byte size when laid
' out with fixed-length strings and arrays, the character width of their widest value, a value
' converted to the field's type, and a type code. Each method first reduces the field's type to an
' upper-case System type name. For an enum field, it reads the type from the part of the field
' name before the first underscore. It then picks a case by that name. GetOneFieldSize falls back
' on GetFileOneDataSize, which recurses into field values, for types it does not list. No state is
' kept between calls, so they can be made in any order.
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports LANMETRO.CYRIBEXData
Imports LANMETRO.CYRIBEXData.CYRIBEX_DATA_STYLE


Public Class CYRIBEXStrcInfo
    ''' <summary>
    ''' 数据结构包含的NSD字段的类型信息
    ''' </summary>
    Public Enum CYRIBEX_FieldType
        ''' <summary>
        ''' Numbering starts at 0 for Type_Unknown, and each later member is one more than the one
        ''' before it, so inserting or reordering members shifts the value of every member after it.
        ''' </summary>
        Type_Unknown = 0 '未定义或未知的类型
        Type_Enum
        Type_Byte
        Type_SByte
        Type_UShort
        Type_Short
        Type_UInteger
        Type_Integer
        Type_ULong
        Type_Long
        Type_Single
        Type_Double
        Type_Char
        Type_String
        Type_Boolean
        Type_Date
        Type_Datetime
        Type_Decimal
        Type_Int16
        Type_Int32
        Type_Int64
        Type_UInt16
        Type_UInt32
        Type_UInt64
        Type_Intptr
        Type_UIntptr
    End Enum

    ''' <summary>
    ''' FieldSize asks GetOneFieldSize for the bytes a field takes in a record. DataSize asks for
    ''' the number of characters in the longer text of the type's smallest or largest value.
    ''' </summary>
    Public Enum NSD_Field_Size_Style
        FieldSize = 0
        DataSize
    End Enum

    ''' <summary>
    ''' 将自身转化为byte字节数组
    ''' </summary>
    ''' <returns>返回自身转化的字节数组</returns>
    ''' <remarks></remarks>
    Friend Function StrcToByte() As Byte()
        Dim mByteOut() As Byte = Nothing
        Return mByteOut
    End Function

    ''' <summary>
    ''' 获取这个数据文件元素结构包含的所有字段的字节长度
    ''' </summary>
    ''' <param name="Val_Obj">欲求包含的字段的字节长度的数据结构(结构对象)</param>
    ''' <returns></returns>
    ''' <remarks>将指定数据文件元素结构包含的所有字段的字节长度累加，求和。</remarks>
    Friend Function GetFileOneDataSize(Val_Obj As Object) As Integer
        ' Sums the byte sizes of the public fields of Val_Obj. Nothing gives 0. If an exception
        ' occurs, it is passed on to the caller.
        Dim mDataSize As Integer = 0  '文件记录的字节长度的累加值
        ' GetFields() without binding flags returns public fields, Shared ones included, so a
        ' public Shared field is added to the total as well; non-public fields are never counted.
        Try
            If Val_Obj IsNot Nothing Then
                Dim mFields As FieldInfo() = Val_Obj.GetType().GetFields()
                ' Each field's size is found on its own and then added, so the order in which
                ' fields are returned does not change the result.
                For Each Val_OneField In mFields
                    Dim mOneDataSize As Integer = 0 '获取的一个字段的字节长度
                    Dim mBaseFlag As Boolean = False '是否是基本类型
                    '以下获取字段的类型名称并去掉命名空间的名称
                    Dim mTypeName As String = Val_OneField.FieldType.FullName.ToUpper()
                    '如果是枚举类型则获取它的实际类型
                    If Val_OneField.FieldType.IsEnum Then
                        ' An enum's BaseType is System.Enum, so every enum field is routed to the
                        ' ENUM case below, whatever its underlying type.
                        mTypeName = Val_OneField.FieldType.BaseType.FullName.ToUpper()
                    End If
                    ' Only one trailing pair of brackets is removed, so a one-dimensional array is
                    ' sized as its element type and then multiplied by its VBFixedArray count
                    ' further down.
                    If mTypeName.EndsWith("[]") Then
                        mTypeName = mTypeName.Substring(0, mTypeName.Length - 2)
                    End If
                    '如果是基本类型或者是基本类型的数组则获取字段的类型
                    If mTypeName.StartsWith("SYSTEM.") Then
                        ' Removing the 7 characters of "SYSTEM." leaves names such as INT32 or
                        ' DATETIME. A type outside the System namespace, such as a structure
                        ' declared in this program, never sets mBaseFlag and adds 0 to the total.
                        mTypeName = mTypeName.Substring(7)
                        mBaseFlag = True
                    End If
                    '如果是基本类型则获取基本类型的大小
                    If mBaseFlag Then
                        Dim mGetEnumFlag As Boolean = False
                        ' The loop runs again only after the ENUM case has replaced the name with
                        ' the field name's prefix. An enum field named Integer_Mode is then sized
                        ' as Int32, 4 bytes. A prefix other than ENUM ends the loop on the second
                        ' pass.
                        Do
                            mGetEnumFlag = False
                            Select Case mTypeName
                                Case "ENUM"
                                    ' Split always returns at least one item, so a field name
                                    ' without an underscore is used whole; an enum field named
                                    ' Mode then matches no case and falls to Case Else.
                                    mTypeName = Val_OneField.Name.ToUpper().Split({"_"c}, StringSplitOptions.None)(0)
                                    mGetEnumFlag = True
                                Case "BYTE"
                                    ' Marshal.SizeOf gives unmanaged sizes and depends only on the
                                    ' type argument, not on the value passed. Boolean therefore
                                    ' counts 4 bytes, and IntPtr and UIntPtr count 4 or 8
                                    ' depending on the process.
                                    mOneDataSize = Marshal.SizeOf(Of Byte)(0)
                                Case "SBYTE"
                                    mOneDataSize = Marshal.SizeOf(Of SByte)(0)
                                Case "USHORT"
                                    mOneDataSize = Marshal.SizeOf(Of UInt16)(0)
                                Case "SHORT"
                                    mOneDataSize = Marshal.SizeOf(Of Int16)(0)
                                Case "UINTEGER"
                                    mOneDataSize = Marshal.SizeOf(Of UInt32)(0)
                                ' Names such as USHORT, INTEGER, LONG and DATE are Visual Basic
                                ' keywords, not System type names, so these cases are reached only
                                ' through an enum field's name prefix.
                                Case "INTEGER"
                                    mOneDataSize = Marshal.SizeOf(Of Int32)(0)
                                Case "ULONG"
                                    mOneDataSize = Marshal.SizeOf(Of UInt64)(0)
                                Case "LONG"
                                    mOneDataSize = Marshal.SizeOf(Of Int64)(0)
                                Case "SINGLE"
                                    mOneDataSize = Marshal.SizeOf(Of Single)(0)
                                Case "DOUBLE"
                                    mOneDataSize = Marshal.SizeOf(Of Double)(0)
                                Case "CHAR"
                                    mOneDataSize = Marshal.SizeOf(Of Char)(ChrW(0))
                                Case "STRING"
                                    ' A string counts exactly its VBFixedString length, so
                                    ' VBFixedString(20) adds 20 to the total.
                                    Dim mVBFSA As VBFixedStringAttribute = Attribute.GetCustomAttribute(Val_OneField, GetType(VBFixedStringAttribute))
                                    If mVBFSA IsNot Nothing Then
                                        mOneDataSize = mVBFSA.Length '定长字符串的实际长度
                                    Else
                                        mOneDataSize = 0 '非定长字符串的长度为0
                                    End If
                                Case "BOOLEAN"
                                    mOneDataSize = Marshal.SizeOf(Of Boolean)(0)
                                ' Date and DateTime are counted as a fixed 8 bytes rather than
                                ' through Marshal.SizeOf.
                                Case "DATE"
                                    mOneDataSize = 8
                                Case "DATETIME"
                                    mOneDataSize = 8
                                Case "DECIMAL"
                                    mOneDataSize = Marshal.SizeOf(Of Decimal)(0)
                                Case "INT16"
                                    mOneDataSize = Marshal.SizeOf(Of Int16)(0)
                                Case "INT32"
                                    mOneDataSize = Marshal.SizeOf(Of Int32)(0)
                                Case "INT64"
                                    mOneDataSize = Marshal.SizeOf(Of Int64)(0)
                                Case "UINT16"
                                    mOneDataSize = Marshal.SizeOf(Of UInt16)(0)
                                Case "UINT32"
                                    mOneDataSize = Marshal.SizeOf(Of UInt32)(0)
                                Case "UINT64"
                                    mOneDataSize = Marshal.SizeOf(Of UInt64)(0)
                                Case "INTPTR"
                                    mOneDataSize = Marshal.SizeOf(Of IntPtr)(0)
                                Case "UINTPTR"
                                    mOneDataSize = Marshal.SizeOf(Of UIntPtr)(0)
                                Case Else
                                    ' Reached only by System types not listed above. Their current
                                    ' value is measured field by field, and a Nothing value adds
                                    ' 0. An enum whose name prefix names no listed type counts
                                    ' the size of its underlying type.
                                    If Val_OneField.FieldType.IsEnum Then
                                        mOneDataSize = Marshal.SizeOf([Enum].GetUnderlyingType(Val_OneField.FieldType))
                                    Else
                                        mOneDataSize = GetFileOneDataSize(Val_OneField.GetValue(Val_Obj))
                                    End If
                            End Select
                        Loop While mGetEnumFlag
                        '如果字段是数组则添加上数组大小
                        Dim mVBFAA As VBFixedArrayAttribute = Attribute.GetCustomAttribute(Val_OneField, GetType(VBFixedArrayAttribute))
                        ' The size of one element is multiplied by the VBFixedArray element count.
                        ' For example, Int32 with VBFixedArray(9) gives 4 × 10 = 40. An overflow
                        ' here is passed on to the caller.
                        If mVBFAA IsNot Nothing Then mOneDataSize *= mVBFAA.Length
                    End If
                    ' A field that matched no test leaves mOneDataSize at 0 and so adds nothing.
                    mDataSize += mOneDataSize
                Next
            End If
        Catch ex As Exception
            Throw
        End Try
        ' For a structure holding an Int32, a Double and a VBFixedString(10) string, the result is
        ' 4 + 8 + 10 = 22.
        Return mDataSize
    End Function


    ''' <summary>
    ''' 获取结构信息中的字段的字节长度，字符串为所能容纳的最大长度，还可以获取字段所对应的数据样式(参考NSD_DATA_STYLE)
    ''' </summary>
    ''' <param name="Val_OneField">欲获取长度的域信息(FieldInfo)</param>
    ''' <param name="IntVal_FieldSize">指明要获取的大小的类型：字段长度(FieldSize)、数据长度(DataSize)</param>
    ''' <param name="IntRef_DataStyle">返回该字段的数据样式(参考NSD_DATA_STYLE)</param>
    ''' <param name="Val_Object">若字段为（注意不是数组，指的可用值类型传参数或Object传参数的复合不可用值类型的结构传参数）结构类型则传入相应的数据并指定要获取它的数据大小IntVal_FieldSize为DataSize</param>
    ''' <returns>返回欲求的字节长度(字符串为所能容纳的最大长度)</returns>
    ''' <remarks></remarks>
    Friend Function GetOneFieldSize(Val_OneField As FieldInfo, IntVal_FieldSize As NSD_Field_Size_Style, ByRef IntRef_DataStyle As CYRIBEX_DATA_STYLE, Optional Val_Object As Object = Nothing) As Integer
        ' Holds bytes in FieldSize mode and characters in DataSize mode. The Catch below is empty,
        ' so on any exception the method returns whatever mLen held at that moment, such as 0 or
        ' the size before the array multiplication.
        Dim mLen As Integer = 0 '文件记录的字节长度
        Try
            Dim mBaseFlag As Boolean = False '是否是基本类型
            '以下获取字段的类型名称并去掉命名空间的名称
            Dim mTypeName As String = Val_OneField.FieldType.FullName.ToUpper()
            '如果是枚举类型则获取它的实际类型
            If Val_OneField.FieldType.IsEnum Then
                mTypeName = Val_OneField.FieldType.BaseType.FullName.ToUpper()
            End If
            If mTypeName.EndsWith("[]") Then
                mTypeName = mTypeName.Substring(0, mTypeName.Length - 2)
            End If
            '如果是基本类型或者是基本类型的数组则获取字段的类型
            If mTypeName.StartsWith("SYSTEM.") Then
                mTypeName = mTypeName.Substring(7)
                mBaseFlag = True
            End If
            '如果是基本类型则获取基本类型的大小
            If mBaseFlag Then
                ' Only System types reach this block; for any other type mLen stays 0 and
                ' IntRef_DataStyle keeps the value the caller passed in.
                Dim mGetEnumFlag As Boolean = False '是否是枚举类型
                Do
                    mGetEnumFlag = False '先变量初始化为“不是枚举”
                    ' Declared inside the loop, so both strings are Nothing again on each pass.
                    ' The ENUM pass leaves them unset and so skips the length step at the bottom.
                    Dim mDataMaxStr As String = Nothing, mDataMinStr As String = Nothing
                    Select Case mTypeName
                        Case "ENUM" 'If是枚举类型(修改类型，不跳出，使循环再循环，最终获取实际类型的值）
                            ' STYLE_ENUM is set first, but the next pass overwrites it with the
                            ' style of the prefix's type, or with STYLE_OBJECT when the prefix
                            ' names no listed type.
                            IntRef_DataStyle = STYLE_ENUM '赋值该字段的数据样式
                            mTypeName = Val_OneField.Name.ToUpper().Split({"_"c}, StringSplitOptions.None)(0) '获取它的实际类型(可以直接这样，也可以用FieldInfo.FieldType获取类型并做一些处理如GetType().UnderlyingSystemType或IsEnum判断）
                            mGetEnumFlag = True '变量赋值为“是枚举”
                        Case "BYTE" 'If已确定类型(设置或获取相关基本数据类型Case出并设值)
                            IntRef_DataStyle = STYLE_BYTE
                            Dim mByte As Byte = Nothing
                            Select Case IntVal_FieldSize
                                Case NSD_Field_Size_Style.FieldSize
                                    ' In FieldSize mode only mLen is set; in DataSize mode only
                                    ' the range strings are set, and their length becomes mLen
                                    ' after the Select.
                                    mLen = Marshal.SizeOf(Of Byte)(mByte)
                                Case NSD_Field_Size_Style.DataSize
                                    mDataMaxStr = Byte.MaxValue.ToString
                                    mDataMinStr = Byte.MinValue.ToString
                            End Select
                        Case "SBYTE"
                            IntRef_DataStyle = STYLE_SBYTE
                            Dim mSByte As SByte = Nothing
                            Select Case IntVal_FieldSize
                                Case NSD_Field_Size_Style.FieldSize
                                    mLen = Marshal.SizeOf(Of SByte)(mSByte)
                                Case NSD_Field_Size_Style.DataSize
                                    mDataMaxStr = SByte.MaxValue.ToString
                                    mDataMinStr = SByte.MinValue.ToString
                            End Select
                        Case "USHORT"
                            IntRef_DataStyle = STYLE_USHORT
                            Dim mUShort As UShort = Nothing
                            Select Case IntVal_FieldSize
                                Case NSD_Field_Size_Style.FieldSize
                                    mLen = Marshal.SizeOf(Of UInt16)(mUShort)
                                Case NSD_Field_Size_Style.DataSize
                                    mDataMaxStr = UInt16.MaxValue.ToString
                                    mDataMinStr = UInt16.MinValue.ToString
                            End Select
                        Case "SHORT"
                            IntRef_DataStyle = STYLE_SHORT
                            Dim mShort As Short = Nothing
                            Select Case IntVal_FieldSize
                                Case NSD_Field_Size_Style.FieldSize
                                    mLen = Marshal.SizeOf(Of Int16)(mShort)
                                Case NSD_Field_Size_Style.DataSize
                                    mDataMaxStr = Int16.MaxValue.ToString
                                    mDataMinStr = Int16.MinValue.ToString
                            End Select
                        Case "UINTEGER"
                            IntRef_DataStyle = STYLE_UINTEGER
                            Dim mUInteger As UInteger = Nothing
                            Select Case IntVal_FieldSize
                                Case NSD_Field_Size_Style.FieldSize
                                    mLen = Marshal.SizeOf(Of UInt32)(mUInteger)
                                Case NSD_Field_Size_Style.DataSize
                                    mDataMaxStr = UInt32.MaxValue.ToString
                                    mDataMinStr = UInt32.MinValue.ToString
                            End Select
                        Case "INTEGER"
                            IntRef_DataStyle = STYLE_INTEGER
                            Dim mInteger As Integer = Nothing
                            Select Case IntVal_FieldSize
                                Case NSD_Field_Size_Style.FieldSize
                                    mLen = Marshal.SizeOf(Of Int32)(mInteger)
                                Case NSD_Field_Size_Style.DataSize
                                    mDataMaxStr = Int32.MaxValue.ToString
                                    mDataMinStr = Int32.MinValue.ToString
                            End Select
                        Case "ULONG"
                            IntRef_DataStyle = STYLE_ULONG
                            Dim mULong As ULong = Nothing
                            Select Case IntVal_FieldSize
                                Case NSD_Field_Size_Style.FieldSize
                                    mLen = Marshal.SizeOf(Of UInt64)(mULong)
                                Case NSD_Field_Size_Style.DataSize
                                    mDataMaxStr = UInt64.MaxValue.ToString
                                    mDataMinStr = UInt64.MinValue.ToString
                            End Select
                        Case "LONG"
                            IntRef_DataStyle = STYLE_LONG
                            Dim mLong As Long = Nothing
                            Select Case IntVal_FieldSize
                                Case NSD_Field_Size_Style.FieldSize
                                    mLen = Marshal.SizeOf(Of Int64)(mLong)
                                Case NSD_Field_Size_Style.DataSize
                                    mDataMaxStr = Int64.MaxValue.ToString
                                    mDataMinStr = Int64.MinValue.ToString
                            End Select
                        Case "SINGLE"
                            IntRef_DataStyle = STYLE_SINGLE
                            Dim mSingle As Single = Nothing
                            Select Case IntVal_FieldSize
                                Case NSD_Field_Size_Style.FieldSize
                                    mLen = Marshal.SizeOf(Of Single)(mSingle)
                                Case NSD_Field_Size_Style.DataSize
                                    ' Floating-point range texts come from ToString, so their
                                    ' length follows the current culture's and the runtime's
                                    ' number formatting.
                                    mDataMaxStr = Single.MaxValue.ToString
                                    mDataMinStr = Single.MinValue.ToString
                            End Select
                        Case "DOUBLE"
                            IntRef_DataStyle = STYLE_DOUBLE
                            Dim mDouble As Double = Nothing
                            Select Case IntVal_FieldSize
                                Case NSD_Field_Size_Style.FieldSize
                                    mLen = Marshal.SizeOf(Of Double)(mDouble)
                                Case NSD_Field_Size_Style.DataSize
                                    mDataMaxStr = Double.MaxValue.ToString
                                    mDataMinStr = Double.MinValue.ToString
                            End Select
                        Case "CHAR"
                            IntRef_DataStyle = STYLE_CHAR
                            Dim mChar As Char = Nothing
                            Select Case IntVal_FieldSize
                                Case NSD_Field_Size_Style.FieldSize
                                    mLen = Marshal.SizeOf(Of Char)(mChar)
                                Case NSD_Field_Size_Style.DataSize
                                    ' Char gives its marshaled byte size in both modes, because no
                                    ' range strings are set for it.
                                    mLen = Marshal.SizeOf(Of Char)(mChar)
                            End Select
                        Case "STRING"
                            IntRef_DataStyle = STYLE_STRING
                            Dim mVBFSA As VBFixedStringAttribute = Attribute.GetCustomAttribute(Val_OneField, GetType(VBFixedStringAttribute))
                            If mVBFSA IsNot Nothing Then
                                ' Strings give the VBFixedString length in both modes; no range
                                ' strings are set, so DataSize leaves this value as it is.
                                mLen = mVBFSA.Length '定长字符串的实际长度(字符串的取值范围由设置处保证，不再获取)
                            Else
                                mLen = 0 '非定长字符串的长度为0
                            End If
                        Case "BOOLEAN"
                            IntRef_DataStyle = STYLE_BOOLEAN
                            Dim mBoolean As Boolean = Nothing
                            Select Case IntVal_FieldSize
                                Case NSD_Field_Size_Style.FieldSize
                                    mLen = Marshal.SizeOf(Of Boolean)(mBoolean)
                                Case NSD_Field_Size_Style.DataSize
                                    ' "False" has 5 characters and "True" has 4, so DataSize for
                                    ' Boolean gives 5.
                                    mDataMaxStr = Boolean.FalseString
                                    mDataMinStr = Boolean.TrueString
                            End Select
                        Case "DATE"
                            IntRef_DataStyle = STYLE_DATE
                            Dim mDate As Date = Now '日起与当前日期一样
                            Select Case IntVal_FieldSize
                                Case NSD_Field_Size_Style.FieldSize
                                    ' Date and DateTime take a fixed 8 bytes. In DataSize mode
                                    ' their pattern texts give 10 and 19 characters.
                                    mLen = 8
                                Case NSD_Field_Size_Style.DataSize
                                    '“日期”和“日期时间”的数据域是同一个值
                                    mDataMaxStr = "9999/99/99"
                                    mDataMinStr = "9999/99/99"
                            End Select
                        Case "DATETIME"
                            IntRef_DataStyle = STYLE_DATETIME
                            Dim mDatetime As Date = Now '日期与当前日期一样
                            Select Case IntVal_FieldSize
                                Case NSD_Field_Size_Style.FieldSize
                                    ' Fixed at 8 bytes, as DATE is.
                                    mLen = 8
                                Case NSD_Field_Size_Style.DataSize
                                    '“日期”和“日期时间”的数据域是同一个值
                                    mDataMaxStr = "9999/99/99 99:99:99"
                                    mDataMinStr = "9999/99/99 99:99:99"
                            End Select
                        Case "DECIMAL"
                            IntRef_DataStyle = STYLE_DECIMAL
                            Dim mDecimal As Decimal = Nothing
                            Select Case IntVal_FieldSize
                                Case NSD_Field_Size_Style.FieldSize
                                    mLen = Marshal.SizeOf(Of Decimal)(mDecimal)
                                Case NSD_Field_Size_Style.DataSize
                                    ' Decimal(-1, -1, -1, sign, 0) sets all 96 bits of the integer
                                    ' part with scale 0, giving Decimal.MaxValue and MinValue.
                                    ' These have 29 digits, or 30 characters with the minus sign.
                                    mDataMaxStr = New Decimal(-1, -1, -1, False, 0).ToString
                                    mDataMinStr = New Decimal(-1, -1, -1, True, 0).ToString
                            End Select
                        Case "INT16"
                            IntRef_DataStyle = STYLE_INT16
                            Dim mInt16 As Int16 = Nothing
                            Select Case IntVal_FieldSize
                                Case NSD_Field_Size_Style.FieldSize
                                    mLen = Marshal.SizeOf(Of Int16)(mInt16)
                                Case NSD_Field_Size_Style.DataSize
                                    mDataMaxStr = Int16.MaxValue.ToString
                                    mDataMinStr = Int16.MinValue.ToString
                            End Select
                        Case "INT32"
                            IntRef_DataStyle = STYLE_INT32
                            Dim mInt32 As Int32 = Nothing
                            Select Case IntVal_FieldSize
                                Case NSD_Field_Size_Style.FieldSize
                                    mLen = Marshal.SizeOf(Of Int32)(mInt32)
                                Case NSD_Field_Size_Style.DataSize
                                    mDataMaxStr = Int32.MaxValue.ToString
                                    mDataMinStr = Int32.MinValue.ToString
                            End Select
                        Case "INT64"
                            IntRef_DataStyle = STYLE_INT64
                            Dim mInt64 As Int64 = Nothing
                            Select Case IntVal_FieldSize
                                Case NSD_Field_Size_Style.FieldSize
                                    mLen = Marshal.SizeOf(Of Int64)(mInt64)
                                Case NSD_Field_Size_Style.DataSize
                                    mDataMaxStr = Int64.MaxValue.ToString
                                    mDataMinStr = Int64.MinValue.ToString
                            End Select
                        Case "UINT16"
                            IntRef_DataStyle = STYLE_UINT16
                            Dim mUInt16 As UInt16 = Nothing
                            Select Case IntVal_FieldSize
                                Case NSD_Field_Size_Style.FieldSize
                                    mLen = Marshal.SizeOf(Of UInt16)(mUInt16)
                                Case NSD_Field_Size_Style.DataSize
                                    mDataMaxStr = UInt16.MaxValue.ToString
                                    mDataMinStr = UInt16.MinValue.ToString
                            End Select
                        Case "UINT32"
                            IntRef_DataStyle = STYLE_UINT32
                            Dim mUInt32 As UInt32 = Nothing
                            Select Case IntVal_FieldSize
                                Case NSD_Field_Size_Style.FieldSize
                                    mLen = Marshal.SizeOf(Of UInt32)(mUInt32)
                                Case NSD_Field_Size_Style.DataSize
                                    mDataMaxStr = UInt32.MaxValue.ToString
                                    mDataMinStr = UInt32.MinValue.ToString
                            End Select
                        Case "UINT64"
                            IntRef_DataStyle = STYLE_UINT64
                            Dim mUInt64 As UInt64 = Nothing
                            Select Case IntVal_FieldSize
                                Case NSD_Field_Size_Style.FieldSize
                                    mLen = Marshal.SizeOf(Of UInt64)(mUInt64)
                                Case NSD_Field_Size_Style.DataSize
                                    mDataMaxStr = UInt64.MaxValue.ToString
                                    mDataMinStr = UInt64.MinValue.ToString
                            End Select
                        Case "INTPTR"
                            IntRef_DataStyle = STYLE_INTPTR
                            Dim mIntPtr As IntPtr = Nothing
                            Select Case IntVal_FieldSize
                                Case NSD_Field_Size_Style.FieldSize
                                    mLen = Marshal.SizeOf(Of IntPtr)(mIntPtr)
                                ' The range follows the pointer width. A 32-bit process uses the
                                ' Int32 range, giving 11 characters; a 64-bit process uses the
                                ' Int64 range, giving 20.
                                Case NSD_Field_Size_Style.DataSize
                                    'IntPtr为32位整数或64位整数过方法IntPtr.Size判断
                                    If IntPtr.Size = 4 Then
                                        mDataMaxStr = Int32.MaxValue.ToString
                                        mDataMinStr = Int32.MinValue.ToString
                                    Else
                                        mDataMaxStr = Int64.MaxValue.ToString
                                        mDataMinStr = Int64.MinValue.ToString
                                    End If
                            End Select
                        Case "UINTPTR"
                            IntRef_DataStyle = STYLE_UINTPTR
                            Dim mUIntPtr As UIntPtr = Nothing
                            Select Case IntVal_FieldSize
                                Case NSD_Field_Size_Style.FieldSize
                                    mLen = Marshal.SizeOf(Of UIntPtr)(mUIntPtr)
                                Case NSD_Field_Size_Style.DataSize
                                    'UIntPtr为32位整数或64位整数过方法UIntPtr.Size判断
                                    If UIntPtr.Size = 4 Then
                                        mDataMaxStr = UInt32.MaxValue.ToString
                                        mDataMinStr = UInt32.MinValue.ToString
                                    Else
                                        mDataMaxStr = UInt64.MaxValue.ToString
                                        mDataMinStr = UInt64.MinValue.ToString
                                    End If
                            End Select
                        Case Else
                            ' Unlisted System types, such as Object or an enum whose prefix names
                            ' no listed type, are measured only when Val_Object is given. They are
                            ' measured by summing the bytes of the field's current value through
                            ' GetFileOneDataSize, even in DataSize mode. Without Val_Object, mLen
                            ' stays 0.
                            IntRef_DataStyle = STYLE_OBJECT '如果未知才赋值为空
                            '只用计算结构类型的大小，不用计算数组类型的大小
                            If Val_Object IsNot Nothing Then mLen = GetFileOneDataSize(Val_OneField.GetValue(Val_Object))
                    End Select
                    ' Uses the longer of the two texts. Int32 gives 11 from "-2147483648" over the
                    ' 10 of "2147483647", and Byte gives 3 from "255".
                    If IntVal_FieldSize = NSD_Field_Size_Style.DataSize AndAlso Not String.IsNullOrEmpty(mDataMaxStr) AndAlso Not String.IsNullOrEmpty(mDataMinStr) Then
                        '如果获取数据的值所占的长度则取最大值和最小值所占长度的较大值
                        If mDataMaxStr.Length >= mDataMinStr.Length Then
                            mLen = mDataMaxStr.Length
                        Else
                            mLen = mDataMinStr.Length
                        End If
                    End If
                Loop While mGetEnumFlag
                '如果字段是数组则添加上数组大小
                Dim mVBFAA As VBFixedArrayAttribute = Attribute.GetCustomAttribute(Val_OneField, GetType(VBFixedArrayAttribute))
                ' The element count multiplies the result in either mode, so a VBFixedArray(4)
                ' Int32 field gives 4 × 5 = 20 bytes, or 11 × 5 = 55 characters. An overflow here
                ' is caught, and the unmultiplied value is returned.
                If mVBFAA IsNot Nothing Then mLen = CInt(mLen * mVBFAA.Length)
            End If
        Catch ex As Exception
        End Try
        Return mLen
    End Function

    ''' <summary>
    ''' 获取结构类型的字段的值
    ''' </summary>
    ''' <param name="Val_OneField">欲获取的字段</param>
    ''' <param name="ObjVal_Data">结构类型实例</param>
    ''' <returns>返回结构类型此字段的值</returns>
    ''' <remarks></remarks>
    Friend Function GetOneFieldValue(Val_OneField As FieldInfo, ObjVal_Data As Object) As Object
        ' Converts ObjVal_Data itself to the field's type; the field only chooses the target type
        ' and its value is not read from ObjVal_Data. A failed conversion is caught, and Nothing
        ' is returned.
        Dim mValObj As Object = Nothing
        Try
            Dim mBaseFlag As Boolean = False '是否是基本类型
            '以下获取字段的类型名称并去掉命名空间的名称
            Dim mTypeName As String = Val_OneField.FieldType.FullName.ToUpper()
            '如果是枚举类型则获取它的实际类型
            If Val_OneField.FieldType.IsEnum Then
                mTypeName = Val_OneField.FieldType.BaseType.FullName.ToUpper()
            End If
            If mTypeName.EndsWith("[]") Then
                mTypeName = mTypeName.Substring(0, mTypeName.Length - 2)
            End If
            '如果是基本类型或者是基本类型的数组则获取字段的类型
            If mTypeName.StartsWith("SYSTEM.") Then
                mTypeName = mTypeName.Substring(7)
                mBaseFlag = True
            End If
            ' A field type outside the System namespace leaves mValObj at Nothing.
            If mBaseFlag Then
                Dim mGetEnumFlag As Boolean = False
                Do
                    mGetEnumFlag = False
                    Select Case mTypeName
                        Case "ENUM"
                            ' An enum field is converted to the type named by its field-name
                            ' prefix, so the result is a plain number, not an enum value. A prefix
                            ' that names no listed type returns ObjVal_Data unchanged.
                            mTypeName = Val_OneField.Name.ToUpper().Split({"_"c}, StringSplitOptions.None)(0)
                            mGetEnumFlag = True
                        Case "BYTE"
                            ' The Convert methods turn Nothing into 0 for numeric types. They
                            ' parse a string input using the current culture and raise an error on
                            ' text or values out of range, which is caught above.
                            mValObj = Convert.ToByte(ObjVal_Data)
                        Case "SBYTE"
                            mValObj = Convert.ToSByte(ObjVal_Data)
                        Case "USHORT"
                            mValObj = Convert.ToUInt16(ObjVal_Data)
                        Case "SHORT"
                            mValObj = Convert.ToInt16(ObjVal_Data)
                        Case "UINTEGER"
                            mValObj = Convert.ToUInt32(ObjVal_Data)
                        Case "INTEGER"
                            mValObj = Convert.ToInt32(ObjVal_Data)
                        Case "ULONG"
                            mValObj = Convert.ToUInt64(ObjVal_Data)
                        Case "LONG"
                            mValObj = Convert.ToInt64(ObjVal_Data)
                        Case "SINGLE"
                            mValObj = Convert.ToSingle(ObjVal_Data)
                        Case "DOUBLE"
                            mValObj = Convert.ToDouble(ObjVal_Data)
                        Case "CHAR"
                            mValObj = Convert.ToChar(ObjVal_Data)
                        Case "STRING"
                            mValObj = Convert.ToString(ObjVal_Data)
                        Case "BOOLEAN"
                            mValObj = Convert.ToBoolean(ObjVal_Data)
                        Case "DATE"
                            ' Date and DateTime both come back as a DateTime.
                            mValObj = Convert.ToDateTime(ObjVal_Data)
                        Case "DATETIME"
                            mValObj = Convert.ToDateTime(ObjVal_Data)
                        Case "DECIMAL"
                            mValObj = Convert.ToDecimal(ObjVal_Data)
                        Case "INT16"
                            mValObj = Convert.ToInt16(ObjVal_Data)
                        Case "INT32"
                            mValObj = Convert.ToInt32(ObjVal_Data)
                        Case "INT64"
                            mValObj = Convert.ToInt64(ObjVal_Data)
                        Case "UINT16"
                            mValObj = Convert.ToUInt16(ObjVal_Data)
                        Case "UINT32"
                            mValObj = Convert.ToUInt32(ObjVal_Data)
                        Case "UINT64"
                            mValObj = Convert.ToUInt64(ObjVal_Data)
                        Case "INTPTR"
                            ' Pointer-sized types come back as Int64 and UInt64, not as IntPtr and
                            ' UIntPtr, whatever the process width.
                            mValObj = Convert.ToInt64(ObjVal_Data)
                        Case "UINTPTR"
                            mValObj = Convert.ToUInt64(ObjVal_Data)
                        Case Else
                            ' Unlisted System types, such as Object, pass ObjVal_Data through
                            ' without conversion.
                            mValObj = ObjVal_Data
                    End Select
                Loop While mGetEnumFlag
            End If
        Catch ex As Exception
        End Try
        Return mValObj
    End Function

    ''' <summary>
    ''' Byte文件中用于处理文件（写入文件或者读取文件）的类型枚举，如果没有定义显示类型的字段则检测它的值的类型
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function GetOneFieldType(Val_OneField As FieldInfo) As NSD_FieldType
        ' Starts as Type_Unknown. That value is returned for a type outside the System namespace,
        ' for an unlisted System type, and when an exception is raised before any case matches.
        Dim mTypeName As NSD_FieldType = NSD_FieldType.Type_Unknown
        Try
            Dim mBaseFlag As Boolean = False '是否是基本类型
            '以下获取字段的类型名称并去掉命名空间的名称
            Dim mFieldType As String = Val_OneField.FieldType.FullName.ToUpper()
            '如果是枚举类型则获取它的实际类型
            If Val_OneField.FieldType.IsEnum Then
                mFieldType = Val_OneField.FieldType.BaseType.FullName.ToUpper()
            End If
            If mFieldType.EndsWith("[]") Then
                mFieldType = mFieldType.Substring(0, mFieldType.Length - 2)
            End If
            '如果是基本类型或者是基本类型的数组则获取字段的类型
            If mFieldType.StartsWith("SYSTEM.") Then
                mFieldType = mFieldType.Substring(7)
                mBaseFlag = True
            End If
            If mBaseFlag Then
                Dim mGetEnumFlag As Boolean = False
                Do
                    mGetEnumFlag = False
                    Select Case mFieldType
                        Case "ENUM"
                            mFieldType = Val_OneField.Name.ToUpper().Split({"_"c}, StringSplitOptions.None)(0)
                            ' Type_Enum is kept only when the name prefix matches none of the
                            ' cases below. Otherwise the second pass replaces it with the prefix's
                            ' type, so an enum field named Byte_Flag gives Type_Byte.
                            mTypeName = NSD_FieldType.Type_Enum
                            mGetEnumFlag = True
                        Case "BYTE"
                            mTypeName = NSD_FieldType.Type_Byte
                        Case "SBYTE"
                            mTypeName = NSD_FieldType.Type_SByte
                        Case "USHORT"
                            mTypeName = NSD_FieldType.Type_UShort
                        Case "SHORT"
                            mTypeName = NSD_FieldType.Type_Short
                        Case "UINTEGER"
                            mTypeName = NSD_FieldType.Type_UInteger
                        Case "INTEGER"
                            mTypeName = NSD_FieldType.Type_Integer
                        Case "ULONG"
                            mTypeName = NSD_FieldType.Type_ULong
                        Case "LONG"
                            mTypeName = NSD_FieldType.Type_Long
                        Case "SINGLE"
                            mTypeName = NSD_FieldType.Type_Single
                        Case "DOUBLE"
                            mTypeName = NSD_FieldType.Type_Double
                        Case "CHAR"
                            mTypeName = NSD_FieldType.Type_Char
                        Case "STRING"
                            mTypeName = NSD_FieldType.Type_String
                        Case "BOOLEAN"
                            mTypeName = NSD_FieldType.Type_Boolean
                        Case "DATE"
                            mTypeName = NSD_FieldType.Type_Date
                        Case "DATETIME"
                            mTypeName = NSD_FieldType.Type_Datetime
                        Case "DECIMAL"
                            mTypeName = NSD_FieldType.Type_Decimal
                        Case "INT16"
                            mTypeName = NSD_FieldType.Type_Int16
                        Case "INT32"
                            mTypeName = NSD_FieldType.Type_Int32
                        Case "INT64"
                            mTypeName = NSD_FieldType.Type_Int64
                        Case "UINT16"
                            mTypeName = NSD_FieldType.Type_UInt16
                        Case "UINT32"
                            mTypeName = NSD_FieldType.Type_UInt32
                        Case "UINT64"
                            mTypeName = NSD_FieldType.Type_UInt64
                        Case "INTPTR"
                            ' Unlike GetOneFieldValue, pointer-sized types keep their own codes
                            ' here instead of being mapped to the 64-bit integer types.
                            mTypeName = NSD_FieldType.Type_Intptr
                        Case "UINTPTR"
                            mTypeName = NSD_FieldType.Type_UIntptr
                    End Select
                Loop While mGetEnumFlag
            End If
        Catch ex As Exception
        End Try
        Return mTypeName
    End Function
End Class
