Option Explicit On

Imports System.IO
Imports System.Reflection
Imports LANMETRO.CYRIBEXData

''' <summary>
''' 情報ファイル（ライセンス情報のレコード）の読み書き。
''' 形式：
'''   0-3  変換コードテーブル番号（ビッグエンディアン UInt32）
'''   4-7  レコードのバイト数（ビッグエンディアン UInt32）
'''   8-   レコード。型の Public フィールドを宣言順に、CYRIBEXStrcInfo が決める長さで並べる。
'''        Cryptography = True のとき、各バイトを変換コードテーブルで置き換える。
''' 形式に合わないデータ（長さ違い、扱えないフィールド型など）は読まずに False を返す。
''' </summary>
Public Class CYRIBEXInfoFile
    Implements IDisposable

    ''' <summary>
    ''' Every offset into the record is shifted by this header length, and both reading and writing
    ''' check array lengths against it.
    ''' </summary>
    Private Const CstInt_HeaderSize As Integer = 8

    ''' <summary>
    ''' ReadInfoFile and WriteInfoFile both read this flag when they run, so a read needs the same
    ''' setting as the write; a file written with it on and read with it off yields the substituted
    ''' bytes as field data.
    ''' </summary>
    Private BlnCls_Cryptography As Boolean = False

    ''' <summary>ヘッダーの数値変換（Cls_Main.CYRIBEX_DataHeaderMake）</summary>
    Public Class CDataHeaderMake
        Inherits Cls_Main.CYRIBEX_DataHeaderMake
    End Class

    ''' <summary>変換コードテーブル（Cls_Main.CYRIBEX_ChangeCodeTable）</summary>
    Public Class CYRIBEX_ChangeCodeTable
        Inherits Cls_Main.CYRIBEX_ChangeCodeTable
    End Class

    ''' <summary>レコードを変換コードテーブルで置き換えて読み書きするか</summary>
    Public Property Cryptography As Boolean
        Get
            Return BlnCls_Cryptography
        End Get
        Set(value As Boolean)
            BlnCls_Cryptography = value
        End Set
    End Property

    ''' <summary>
    ''' ファイルからレコードを読み込む。
    ''' </summary>
    ''' <param name="StrVal_FileName">ファイル名</param>
    ''' <param name="ObjRef_Data">読み込み先（Nothing なら新しく作る）</param>
    ''' <param name="TypeVal_Data">レコードの型</param>
    ''' <param name="ObjVal_Option">未使用（呼び出し側は Nothing を渡す）</param>
    ''' <returns>読めたとき True</returns>
    Public Function ReadInfoFile(ByVal StrVal_FileName As String, ByRef ObjRef_Data As Object, ByVal TypeVal_Data As Type, ByVal ObjVal_Option As Object) As Boolean
        ' Any exception while reading the file, such as a missing path, leaves the result False.
        ReadInfoFile = False
        Try
            Dim ByteLoc_File() As Byte = File.ReadAllBytes(StrVal_FileName)
            ' The whole file is taken as one record starting at offset 0; bytes after the record
            ' are not checked, so a longer file still reads.
            ReadInfoFile = ReadInfoFile(ObjRef_Data, TypeVal_Data, ByteLoc_File, 0)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' バイト配列の IntVal_Offset の位置からレコードを読み込む。
    ''' 全フィールドが読めたときだけ ObjRef_Data に値を入れる。
    ''' </summary>
    Public Function ReadInfoFile(ByRef ObjRef_Data As Object, ByVal TypeVal_Data As Type, ByVal ByteVal_Data() As Byte, ByVal IntVal_Offset As Integer) As Boolean
        ReadInfoFile = False
        Try
            Dim ClsLoc_Header As New CDataHeaderMake
            Dim UIntLoc_CodeNo As UInt32 = 0
            Dim UIntLoc_Size As UInt32 = 0

            ' At least the 8 header bytes must exist from the offset; for example offset 10 in a
            ' 17-byte array fails because 17 is less than 18.
            If ByteVal_Data Is Nothing OrElse IntVal_Offset < 0 OrElse ByteVal_Data.Length < IntVal_Offset + CstInt_HeaderSize Then
                Exit Function
            End If
            ' Both header numbers are read as big-endian, which matches the order WriteInfoFile
            ' uses for them.
            ClsLoc_Header.SetBigEndianByteToUInt32DataBuff(ByteVal_Data, UIntLoc_CodeNo, IntVal_Offset)
            ClsLoc_Header.SetBigEndianByteToUInt32DataBuff(ByteVal_Data, UIntLoc_Size, IntVal_Offset + 4)

            ' The layout comes from the type, not from the file, so the reading type must have the
            ' same public fields, order and sizes as the type that was written.
            Dim FieldLoc_List() As FieldInfo = GetRecordFields(TypeVal_Data)
            Dim IntLoc_Size As Integer = GetRecordSize(FieldLoc_List)
            'レコード長が型と合わなければ読まない
            If IntLoc_Size <= 0 OrElse UIntLoc_Size <> CUInt(IntLoc_Size) OrElse
               ByteVal_Data.Length - IntVal_Offset - CstInt_HeaderSize < IntLoc_Size Then
                Exit Function
            End If

            ' Copying the record out means the decoding below does not change the caller's array.
            Dim ByteLoc_Record(IntLoc_Size - 1) As Byte
            Array.Copy(ByteVal_Data, IntVal_Offset + CstInt_HeaderSize, ByteLoc_Record, 0, IntLoc_Size)
            If BlnCls_Cryptography Then
                '書き込み時の置き換えを逆表で戻す
                Dim ByteLoc_Decode() As Byte = GetDecodeTable(UIntLoc_CodeNo)
                For IntLoc_Cn As Integer = 0 To ByteLoc_Record.Length - 1
                    ' Each stored byte indexes the inverse table; if the write table turned 5 into
                    ' 200, then decode(200) gives back 5.
                    ByteLoc_Record(IntLoc_Cn) = ByteLoc_Decode(ByteLoc_Record(IntLoc_Cn))
                Next
            End If

            ' Values are gathered first and assigned only after every field converts, so an
            ' unsupported field exits without touching ObjRef_Data.
            Dim ObjLoc_Value(FieldLoc_List.Length - 1) As Object
            Dim IntLoc_Pos As Integer = 0
            For IntLoc_Cn As Integer = 0 To FieldLoc_List.Length - 1
                Dim IntLoc_Style As CYRIBEXData.CYRIBEX_DATA_STYLE
                ' The style picks the conversion, and the size is how far the position moves
                ' afterwards.
                Dim IntLoc_FieldSize As Integer = GetFieldSize(FieldLoc_List(IntLoc_Cn), IntLoc_Style)
                Select Case IntLoc_Style
                    Case CYRIBEX_DATA_STYLE.STYLE_STRING
                        ' The fixed-length field is decoded as Shift_JIS and its zero padding is
                        ' trimmed; a 10-byte field written as "AB" decodes to "AB" plus 8 NULs,
                        ' which become "AB".
                        ObjLoc_Value(IntLoc_Cn) = GetStringEncoding().GetString(ByteLoc_Record, IntLoc_Pos, IntLoc_FieldSize).TrimEnd(ChrW(0))
                    Case CYRIBEX_DATA_STYLE.STYLE_INT32, CYRIBEX_DATA_STYLE.STYLE_INTEGER
                        ObjLoc_Value(IntLoc_Cn) = ConvertInt32(ByteLoc_Record, IntLoc_Pos)
                    Case CYRIBEX_DATA_STYLE.STYLE_BOOLEAN
                        ' Booleans are stored as Int32, so any nonzero value reads as True,
                        ' matching the 1 or 0 the write side stores.
                        ObjLoc_Value(IntLoc_Cn) = (ConvertInt32(ByteLoc_Record, IntLoc_Pos) <> 0)
                    Case CYRIBEX_DATA_STYLE.STYLE_DATETIME, CYRIBEX_DATA_STYLE.STYLE_DATE
                        ' Dates are stored as the Int64 from ToBinary, so FromBinary restores the
                        ' DateTimeKind as well as the ticks.
                        ObjLoc_Value(IntLoc_Cn) = Date.FromBinary(ConvertInt64(ByteLoc_Record, IntLoc_Pos))
                    Case Else
                        ' A field type with no conversion ends the read with False.
                        Exit Function
                End Select
                ' The position moves by the declared field size, not by the bytes a value actually
                ' used.
                IntLoc_Pos += IntLoc_FieldSize
            Next

            ' A new instance is made when the caller passes Nothing or an object of another type,
            ' and it returns through the ByRef argument; Activator.CreateInstance needs a
            ' parameterless constructor for this.
            If ObjRef_Data Is Nothing OrElse Not TypeVal_Data.IsInstanceOfType(ObjRef_Data) Then
                ObjRef_Data = Activator.CreateInstance(TypeVal_Data)
            End If
            For IntLoc_Cn As Integer = 0 To FieldLoc_List.Length - 1
                FieldLoc_List(IntLoc_Cn).SetValue(ObjRef_Data, ObjLoc_Value(IntLoc_Cn))
            Next
            ' True is reached only after every field has been set.
            ReadInfoFile = True

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' レコードをバイト配列にする。
    ''' </summary>
    ''' <param name="ObjVal_Data">書き込むデータ</param>
    ''' <param name="TypeVal_Data">レコードの型</param>
    ''' <param name="ByteRef_Data">作成したバイト配列（失敗時は Nothing）</param>
    ''' <returns>作成できたとき True</returns>
    Public Function WriteInfoFile(ByVal ObjVal_Data As Object, ByVal TypeVal_Data As Type, ByRef ByteRef_Data() As Byte) As Boolean
        WriteInfoFile = False
        ' Cleared first so a caller never sees bytes from an earlier call when the result is
        ' False.
        ByteRef_Data = Nothing
        Try
            Dim FieldLoc_List() As FieldInfo = GetRecordFields(TypeVal_Data)
            Dim IntLoc_Size As Integer = GetRecordSize(FieldLoc_List)
            ' A Nothing value, or a type whose record size is 0 because some field has no length,
            ' fails before any bytes are built.
            If ObjVal_Data Is Nothing OrElse IntLoc_Size <= 0 Then
                Exit Function
            End If

            ' The new array is zero-filled, so string bytes past the text stay 0, which the read
            ' side trims.
            Dim ByteLoc_Data(CstInt_HeaderSize + IntLoc_Size - 1) As Byte
            ' Fields are written after the header space, and the header itself is filled in last.
            Dim IntLoc_Pos As Integer = CstInt_HeaderSize
            For Each FieldLoc_One As FieldInfo In FieldLoc_List
                Dim IntLoc_Style As CYRIBEXData.CYRIBEX_DATA_STYLE
                Dim IntLoc_FieldSize As Integer = GetFieldSize(FieldLoc_One, IntLoc_Style)
                Dim ObjLoc_Value As Object = FieldLoc_One.GetValue(ObjVal_Data)
                Dim ByteLoc_Field() As Byte
                Select Case IntLoc_Style
                    Case CYRIBEX_DATA_STYLE.STYLE_STRING
                        ' A Nothing string is written as empty, leaving the whole field as zeros.
                        ByteLoc_Field = GetStringEncoding().GetBytes(If(CStr(ObjLoc_Value), ""))
                    Case CYRIBEX_DATA_STYLE.STYLE_INT32, CYRIBEX_DATA_STYLE.STYLE_INTEGER
                        ' A value that CInt cannot convert throws, and the Catch returns False
                        ' with Nothing bytes.
                        ByteLoc_Field = ConvertBytes(CInt(ObjLoc_Value))
                    Case CYRIBEX_DATA_STYLE.STYLE_BOOLEAN
                        ' True is stored as 1 and False as 0 in an Int32 field.
                        ByteLoc_Field = ConvertBytes(If(CBool(ObjLoc_Value), 1, 0))
                    Case CYRIBEX_DATA_STYLE.STYLE_DATETIME, CYRIBEX_DATA_STYLE.STYLE_DATE
                        ByteLoc_Field = ConvertBytes(CDate(ObjLoc_Value).ToBinary())
                    Case Else
                        Exit Function
                End Select
                '文字列はフィールド長で切り詰め、残りは 0 のまま
                Array.Copy(ByteLoc_Field, 0, ByteLoc_Data, IntLoc_Pos, Math.Min(ByteLoc_Field.Length, IntLoc_FieldSize))
                IntLoc_Pos += IntLoc_FieldSize
            Next

            ' Random.Next excludes its upper bound, so the table number is 0 to 9; it goes in the
            ' header even when Cryptography is off.
            Dim UIntLoc_CodeNo As UInt32 = CUInt(New Random().Next(0, 10))
            If BlnCls_Cryptography Then
                ' The table is indexed by each byte value from 0 to 255.
                Dim ByteLoc_Code() As Byte = New CYRIBEX_ChangeCodeTable().GetCode(UIntLoc_CodeNo)
                ' The loop starts after the header, so only the record is substituted and the
                ' header stays readable before decoding.
                For IntLoc_Cn As Integer = CstInt_HeaderSize To ByteLoc_Data.Length - 1
                    ByteLoc_Data(IntLoc_Cn) = ByteLoc_Code(ByteLoc_Data(IntLoc_Cn))
                Next
            End If

            Dim ClsLoc_Header As New CDataHeaderMake
            ' The header is written after substitution, so its numbers are never changed by the
            ' table.
            ClsLoc_Header.SetUInt32DataToBigEndianByteBuff(UIntLoc_CodeNo, ByteLoc_Data, 0)
            ClsLoc_Header.SetUInt32DataToBigEndianByteBuff(CUInt(IntLoc_Size), ByteLoc_Data, 4)

            ByteRef_Data = ByteLoc_Data
            WriteInfoFile = True

        Catch ex As Exception
            ' Any exception leaves no partial bytes for the caller.
            ByteRef_Data = Nothing
        End Try
    End Function

    ''' <summary>レコードにする Public フィールド（宣言順）</summary>
    Private Function GetRecordFields(ByVal TypeVal_Data As Type) As FieldInfo()
        ' Only public instance fields form the record; they are sorted by metadata token because
        ' GetFields does not promise declaration order.
        Return TypeVal_Data.GetFields(BindingFlags.Public Or BindingFlags.Instance).OrderBy(Function(FieldVal_One) FieldVal_One.MetadataToken).ToArray()
    End Function

    ''' <summary>フィールドのバイト数とデータ型（CYRIBEXStrcInfo による）</summary>
    Private Function GetFieldSize(ByVal FieldVal_One As FieldInfo, ByRef IntRef_Style As CYRIBEXData.CYRIBEX_DATA_STYLE) As Integer
        ' If GetOneFieldSize leaves the style unchanged, STYLE_OBJECT falls to Case Else in both
        ' read and write, which ends with False.
        IntRef_Style = CYRIBEX_DATA_STYLE.STYLE_OBJECT
        Return New CYRIBEXStrcInfo().GetOneFieldSize(FieldVal_One, CYRIBEXStrcInfo.NSD_Field_Size_Style.FieldSize, IntRef_Style)
    End Function

    ''' <summary>レコード全体のバイト数。長さ 0 のフィールドがあれば 0（レコードにできない）</summary>
    Private Function GetRecordSize(ByVal FieldVal_List() As FieldInfo) As Integer
        Dim IntLoc_Size As Integer = 0
        For Each FieldLoc_One As FieldInfo In FieldVal_List
            Dim IntLoc_Style As CYRIBEXData.CYRIBEX_DATA_STYLE
            Dim IntLoc_FieldSize As Integer = GetFieldSize(FieldLoc_One, IntLoc_Style)
            ' One field without a length makes the whole type unusable; fields of 10, 4 and 0
            ' bytes give 0, not 14, and a type with no fields also gives 0.
            If IntLoc_FieldSize <= 0 Then
                Return 0
            End If
            IntLoc_Size += IntLoc_FieldSize
        Next
        Return IntLoc_Size
    End Function

    ''' <summary>GetCode の表の逆表</summary>
    Private Function GetDecodeTable(ByVal UIntVal_CodeNo As UInt32) As Byte()
        Dim ByteLoc_Decode(255) As Byte
        Dim ByteLoc_Code() As Byte = New CYRIBEX_ChangeCodeTable().GetCode(UIntVal_CodeNo)
        For IntLoc_Cn As Integer = 0 To 255
            ' If the write table maps b to c, the inverse maps c back to b; when two entries share
            ' a value, the later index wins.
            ByteLoc_Decode(ByteLoc_Code(IntLoc_Cn)) = CByte(IntLoc_Cn)
        Next
        Return ByteLoc_Decode
    End Function

    ''' <summary>文字列フィールドの文字コード（VBFixedString の長さをバイト数として数える）</summary>
    Private Function GetStringEncoding() As System.Text.Encoding
        ' Runs before the lookup on every call, since GetEncoding throws for shift_jis where no
        ' provider supplies that code page.
        setCodePagesEncodingProvider()
        Return System.Text.Encoding.GetEncoding("shift_jis")
    End Function

    ''' <summary>
    ''' The instance holds only a Boolean, so there is nothing to release.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

End Class
