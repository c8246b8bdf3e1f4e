' Holds nested data classes for Cls_Main and the helpers that move them between memory, XML files
' and byte buffers. CopyLockFile builds a field-by-field duplicate of a CYRIBEXLockControl
' settings object. In that object every integer field is marked XmlIgnore, so only its string twin
' is written to or read from XML. ZenvavexResultViewInfo loads and saves its own XML file through
' XmlSerializer, retrying a failed file operation a bounded number of times with a pause between
' attempts; the last failure is swallowed rather than reported. The remaining classes convert
' unsigned integers to and from big-endian bytes, and pick one of ten setup routines from the last
' decimal digit of a number.
Option Strict On
Option Explicit On

Imports System
Imports System.IO
Imports System.Xml.Serialization


Partial Public Class Cls_Main

    ''' <summary>lockファイルのコピー</summary>
    ''' <param name="ClsVal_LockInfo">【I】lockファイル情報</param>
    ''' <returns>lockファイル情報</returns>
    Public Function CopyLockFile(ClsVal_LockInfo As CYRIBEXLockControl) As CYRIBEXLockControl
        ' The copy is a new object, so changing the returned settings never touches the argument.
        ' Value fields are copied and string references are shared, which is harmless because .NET
        ' strings are immutable.
        Dim ClsLcInfo As New CYRIBEXLockControl  '//lockファイル情報クラス

        Try

            ' If ClsVal_LockInfo is Nothing, this line throws, the empty Catch swallows it, and
            ' the caller gets a default instance. A field added to CYRIBEXLockControl must also
            ' be copied here, or it silently stays at its default.
            ClsLcInfo.No = ClsVal_LockInfo.No
            ' Each setting is copied in both forms: the Integer used in code and the String that
            ' XmlSerializer persists. Copying only one form would leave the two twins disagreeing
            ' in the copy.
            ClsLcInfo.No2 = ClsVal_LockInfo.No2
            ClsLcInfo.Int_File_Attribute = ClsVal_LockInfo.Int_File_Attribute
            ClsLcInfo.Str_Int_File_Attribute = ClsVal_LockInfo.Str_Int_File_Attribute
            ClsLcInfo.Int_CreateFileDay = ClsVal_LockInfo.Int_CreateFileDay
            ClsLcInfo.Str_Int_CreateFileDay = ClsVal_LockInfo.Str_Int_CreateFileDay
            ClsLcInfo.Int_LastWriteFileDay = ClsVal_LockInfo.Int_LastWriteFileDay
            ClsLcInfo.Str_Int_LastWriteFileDay = ClsVal_LockInfo.Str_Int_LastWriteFileDay
            ClsLcInfo.Int_AllCheckOrQuickCheck = ClsVal_LockInfo.Int_AllCheckOrQuickCheck
            ClsLcInfo.Str_Int_AllCheckOrQuickCheck = ClsVal_LockInfo.Str_Int_AllCheckOrQuickCheck
            ClsLcInfo.Int_QuickCheck_Binary = ClsVal_LockInfo.Int_QuickCheck_Binary
            ClsLcInfo.Str_Int_QuickCheck_Binary = ClsVal_LockInfo.Str_Int_QuickCheck_Binary
            ClsLcInfo.Int_EqualFileName = ClsVal_LockInfo.Int_EqualFileName
            ClsLcInfo.Str_Int_EqualFileName = ClsVal_LockInfo.Str_Int_EqualFileName
            ClsLcInfo.Int_EqualExtensionName = ClsVal_LockInfo.Int_EqualExtensionName
            ClsLcInfo.Str_Int_EqualExtensionName = ClsVal_LockInfo.Str_Int_EqualExtensionName
            ClsLcInfo.Int_EqualFloderName = ClsVal_LockInfo.Int_EqualFloderName
            ClsLcInfo.Str_Int_EqualFloderName = ClsVal_LockInfo.Str_Int_EqualFloderName
            ClsLcInfo.Int_FileSize = ClsVal_LockInfo.Int_FileSize
            ClsLcInfo.Str_Int_FileSize = ClsVal_LockInfo.Str_Int_FileSize
            ClsLcInfo.Int_FileDate = ClsVal_LockInfo.Int_FileDate
            ClsLcInfo.Str_Int_FileDate = ClsVal_LockInfo.Str_Int_FileDate
            ClsLcInfo.Int_GetExtension = ClsVal_LockInfo.Int_GetExtension
            ClsLcInfo.Str_Int_GetExtension = ClsVal_LockInfo.Str_Int_GetExtension
            ClsLcInfo.Int_TextStringComparison = ClsVal_LockInfo.Int_TextStringComparison
            ClsLcInfo.Str_Int_TextStringComparison = ClsVal_LockInfo.Str_Int_TextStringComparison
            ClsLcInfo.Int_TextEncode = ClsVal_LockInfo.Int_TextEncode
            ClsLcInfo.Str_Int_TextEncode = ClsVal_LockInfo.Str_Int_TextEncode
            ClsLcInfo.Int_TextEncodeCheckSize = ClsVal_LockInfo.Int_TextEncodeCheckSize
            ClsLcInfo.Str_Int_TextEncodeCheckSize = ClsVal_LockInfo.Str_Int_TextEncodeCheckSize
            ClsLcInfo.Int_TextComp = ClsVal_LockInfo.Int_TextComp
            ClsLcInfo.Str_Int_TextComp = ClsVal_LockInfo.Str_Int_TextComp
            ClsLcInfo.Int_TextExtension = ClsVal_LockInfo.Int_TextExtension
            ClsLcInfo.Str_Int_TextExtension = ClsVal_LockInfo.Str_Int_TextExtension
            ClsLcInfo.Int_Disposalmethod = ClsVal_LockInfo.Int_Disposalmethod
            ClsLcInfo.Str_Int_Disposalmethod = ClsVal_LockInfo.Str_Int_Disposalmethod
            ClsLcInfo.Int_Csv_Disp = ClsVal_LockInfo.Int_Csv_Disp
            ClsLcInfo.Str_Int_Csv_Disp = ClsVal_LockInfo.Str_Int_Csv_Disp
            ClsLcInfo.Int_Csv_CreateFile = ClsVal_LockInfo.Int_Csv_CreateFile
            ClsLcInfo.Str_Int_Csv_CreateFile = ClsVal_LockInfo.Str_Int_Csv_CreateFile
            ClsLcInfo.Int_Csv_CreateFolder = ClsVal_LockInfo.Int_Csv_CreateFolder
            ClsLcInfo.Str_Int_Csv_CreateFolder = ClsVal_LockInfo.Str_Int_Csv_CreateFolder
            ClsLcInfo.Int_Csv_CreateFileName = ClsVal_LockInfo.Int_Csv_CreateFileName
            ClsLcInfo.Str_Int_Csv_CreateFileName = ClsVal_LockInfo.Str_Int_Csv_CreateFileName
            ClsLcInfo.Int_Csv_OutItem = ClsVal_LockInfo.Int_Csv_OutItem
            ClsLcInfo.Str_Int_Csv_OutItem = ClsVal_LockInfo.Str_Int_Csv_OutItem
            ClsLcInfo.Int_FileSearchOutItemStyle = ClsVal_LockInfo.Int_FileSearchOutItemStyle
            ClsLcInfo.Str_Int_FileSearchOutItemStyle = ClsVal_LockInfo.Str_Int_FileSearchOutItemStyle
            ClsLcInfo.Int_Use_Mode = ClsVal_LockInfo.Int_Use_Mode
            ClsLcInfo.Str_Int_Use_Mode = ClsVal_LockInfo.Str_Int_Use_Mode
            ClsLcInfo.Int_Check_WritePgIniFile = ClsVal_LockInfo.Int_Check_WritePgIniFile
            ClsLcInfo.Str_Int_Check_WritePgIniFile = ClsVal_LockInfo.Str_Int_Check_WritePgIniFile
            ClsLcInfo.Int_System_DispMode = ClsVal_LockInfo.Int_System_DispMode
            ClsLcInfo.Str_Int_System_DispMode = ClsVal_LockInfo.Str_Int_System_DispMode

        Catch ex As Exception

        End Try

        ' The object returned is always the one created at the top, so the caller never receives
        ' Nothing, even after the Catch.
        Return ClsLcInfo

    End Function


#Region "ユーザー作成クラス"

    ''' <summary>コントロール情報クラス</summary>
    <XmlRoot("LC")> Public Class CYRIBEXLockControl

        '//Excelユーザー使用フィールド
        <XmlElement("NO1")> Public No As UInt32 '//識別子１
        ''' <summary>
        ''' NO2 and every Str_ field are serialized as elements. XmlSerializer omits a string field
        ''' left at Nothing from the output, so a freshly constructed object writes NO1 as its only
        ''' element.
        ''' </summary>
        <XmlElement("NO2")> Public No2 As String '//識別子２
        ''' <summary>
        ''' Every Int_ field is XmlIgnore, so its value is lost on an XML round trip. Only the
        ''' paired Str_ element (J01_01, J01_02 and so on) survives, holding the option code as
        ''' text, such as "0" or "1".
        ''' </summary>
        <XmlIgnore()> Public Int_File_Attribute As Integer  '//カレントディレクトリのファイル属性
        <XmlElement("J01_01")> Public Str_Int_File_Attribute As String '//0:しない / 1:する
        <XmlIgnore()> Public Int_CreateFileDay As Integer   '//作成日時
        <XmlElement("J01_02")> Public Str_Int_CreateFileDay As String '//0:しない / 1:する
        <XmlIgnore()> Public Int_LastWriteFileDay As Integer    '//更新日時
        <XmlElement("J01_03")> Public Str_Int_LastWriteFileDay As String '//0:しない / 1:する

        <XmlIgnore()> Public Int_AllCheckOrQuickCheck As Integer '//全検査or簡易検査
        <XmlElement("J01_04")> Public Str_Int_AllCheckOrQuickCheck As String '//0:全検査 / 1:簡易検査
        <XmlIgnore()> Public Int_QuickCheck_Binary As Integer '//簡易検査選択時のバイナリ取得方法
        <XmlElement("J01_05")> Public Str_Int_QuickCheck_Binary As String '//簡易検査選択時のバイナリ取得方法

        <XmlIgnore()> Public Int_EqualFileName As Integer '//シートを比較する場合、ファイル名が同じか
        <XmlElement("J01_06")> Public Str_Int_EqualFileName As String '//0:しない / 1:する
        <XmlIgnore()> Public Int_EqualExtensionName As Integer '//シートを比較する場合、拡張子が同じか
        <XmlElement("J01_07")> Public Str_Int_EqualExtensionName As String '//0:しない / 1:する
        <XmlIgnore()> Public Int_EqualFloderName As Integer '//シートを比較する場合、連番なしフォルダ名が同じか
        <XmlElement("J01_08")> Public Str_Int_EqualFloderName As String '//0:しない / 1:する
        <XmlIgnore()> Public Int_FileSize As Integer
        <XmlElement("J02_01")> Public Str_Int_FileSize As String '//ファイルサイズ
        <XmlIgnore()> Public Int_FileDate As Integer
        <XmlElement("J02_02")> Public Str_Int_FileDate As String '//ファイル日付
        <XmlIgnore()> Public Int_GetExtension As Integer
        <XmlElement("J02_03")> Public Str_Int_GetExtension As String '//拡張子取得
        <XmlIgnore()> Public Int_TextStringComparison As Integer
        <XmlElement("J03_01")> Public Str_Int_TextStringComparison As String '//0:完全一致 / 1:空白無視 / 2:改行タブ無視 / 3:空白・改行・タブ無視
        <XmlIgnore()> Public Int_TextEncode As Integer
        <XmlElement("J03_02")> Public Str_Int_TextEncode As String '//0:自動判別 / 1:Unicode自動判別 / 2:JIS
        <XmlIgnore()> Public Int_TextEncodeCheckSize As Integer
        <XmlElement("J03_03")> Public Str_Int_TextEncodeCheckSize As String '//0・1・2・3・4・5
        <XmlIgnore()> Public Int_TextComp As Integer
        <XmlElement("J03_04")> Public Str_Int_TextComp As String '//0・1・2・3
        <XmlIgnore()> Public Int_TextExtension As Integer
        <XmlElement("J03_05")> Public Str_Int_TextExtension As String '//0・1・2・3
        <XmlIgnore()> Public Int_Disposalmethod As Integer
        <XmlElement("J04_01")> Public Str_Int_Disposalmethod As String '//0:ファイル名別 / 1:拡張子別
        <XmlIgnore()> Public Int_Csv_Disp As Integer
        ''' <summary>
        ''' Unlike the J01 flags, the listed codes here make 0 the "do" value and 1 the "don't"
        ''' value.
        ''' </summary>
        <XmlElement("J05_01")> Public Str_Int_Csv_Disp As String '//0:する / 1:しない
        <XmlIgnore()> Public Int_Csv_CreateFile As Integer
        <XmlElement("J05_02")> Public Str_Int_Csv_CreateFile As String '//0:ブックごと / 1:1ファイル
        <XmlIgnore()> Public Int_Csv_CreateFolder As Integer
        <XmlElement("J05_03")> Public Str_Int_Csv_CreateFolder As String '//0:ブックごと / 1:1ファイル
        <XmlIgnore()> Public Int_Csv_CreateFileName As Integer
        <XmlElement("J05_04")> Public Str_Int_Csv_CreateFileName As String '//0:ブックごと / 1:1ファイル
        <XmlIgnore()> Public Int_Csv_OutItem As Integer
        <XmlElement("J05_05")> Public Str_Int_Csv_OutItem As String '//0:ブックごと / 1:1ファイル
        <XmlIgnore()> Public Int_FileSearchOutItemStyle As Integer
        <XmlElement("J05_06")> Public Str_Int_FileSearchOutItemStyle As String '//0:ブックごと / 1:1ファイル
        <XmlIgnore()> Public Int_Use_Mode As Integer
        <XmlElement("J06_01")> Public Str_Int_Use_Mode As String '//0:開発モード / 1:通常モード
        <XmlIgnore()> Public Int_Check_WritePgIniFile As Integer
        <XmlElement("J06_02")> Public Str_Int_Check_WritePgIniFile As String '//0・1・2・3
        <XmlIgnore()> Public Int_System_DispMode As Integer
        <XmlElement("J06_03")> Public Str_Int_System_DispMode As String '//0:しない / 1:する

        ''' <summary>
        ''' XmlSerializer calls this parameterless constructor before filling in elements, so any
        ''' element absent from a file leaves its field at the 0 or Nothing set here.
        ''' </summary>
        Sub New()
            No = 0
            ' vbNullString is Nothing rather than an empty string. VB's = operator treats it as
            ' equal to "", but String instance methods called on a Str_ field still at Nothing
            ' throw.
            No2 = vbNullString
            Int_File_Attribute = 0
            Str_Int_File_Attribute = vbNullString
            Int_CreateFileDay = 0
            Str_Int_CreateFileDay = vbNullString
            Int_LastWriteFileDay = 0
            Str_Int_LastWriteFileDay = vbNullString

            Int_AllCheckOrQuickCheck = 0
            Str_Int_AllCheckOrQuickCheck = vbNullString
            Int_QuickCheck_Binary = 0
            Str_Int_QuickCheck_Binary = vbNullString

            Int_EqualFileName = 0
            Str_Int_EqualFileName = vbNullString
            Int_EqualExtensionName = 0
            Str_Int_EqualExtensionName = vbNullString
            Int_EqualFloderName = 0
            Str_Int_EqualFloderName = vbNullString
            Int_FileSize = 0
            Str_Int_FileSize = vbNullString

            Int_FileDate = 0
            Str_Int_FileDate = vbNullString
            Int_GetExtension = 0
            Str_Int_GetExtension = vbNullString
            Int_TextStringComparison = 0
            Str_Int_TextStringComparison = vbNullString

            Int_TextEncode = 0
            Str_Int_TextEncode = vbNullString
            Int_TextEncodeCheckSize = 0
            Str_Int_TextEncodeCheckSize = vbNullString
            Int_TextComp = 0
            Str_Int_TextComp = vbNullString
            Int_TextExtension = 0
            Str_Int_TextExtension = vbNullString
            Int_Disposalmethod = 0
            Str_Int_Disposalmethod = vbNullString
            Int_Csv_Disp = 0
            Str_Int_Csv_Disp = vbNullString
            Int_Csv_CreateFile = 0
            Str_Int_Csv_CreateFile = vbNullString
            Int_Csv_CreateFolder = 0
            Str_Int_Csv_CreateFolder = vbNullString
            Int_Csv_CreateFileName = 0
            Str_Int_Csv_CreateFileName = vbNullString


            Int_Csv_OutItem = 0
            Str_Int_Csv_OutItem = vbNullString
            Int_FileSearchOutItemStyle = 0
            Str_Int_FileSearchOutItemStyle = vbNullString
            Int_Use_Mode = 0
            Str_Int_Use_Mode = vbNullString
            Int_Check_WritePgIniFile = 0
            Str_Int_Check_WritePgIniFile = vbNullString
            Int_System_DispMode = 0
            Str_Int_System_DispMode = vbNullString

        End Sub
    End Class

#If False Then
    Public Class Zenvavex_WindowState
        Public WindowState As Integer '//サイズ状態
        Public Top As Integer '//上位置
        Public Left As Integer '//左位置
        Public Height As Integer '//高さ
        Public Width As Integer '//幅
    End Class
#End If

    ''' <summary>ファイル比較ビュー状態クラス</summary>
    <XmlRoot("NRVI")> Public Class ZenvavexResultViewInfo
        ''' <summary>
        ''' Unlike CYRIBEXLockControl, every field here is serialized. Defaults come from field
        ''' initializers, which also run when XmlSerializer creates the object, so missing elements
        ''' read back as 0 or "".
        ''' </summary>
        <XmlElement("NRVI0001")> Public Int_DataCount As Integer = 0 '//データ数
        ''' <summary>
        ''' Still read and written, because ReadViewInfo uses it as the fallback whenever
        ''' Str_ViewInfo comes back empty.
        ''' </summary>
        <XmlElement("NRVI0002")> Public Str_ViewInfoOld As String = "" '//ビュー情報(旧)
        <XmlElement("NRVI0003")> Public Str_ViewInfo As String = "" '//ビュー情報
        <XmlElement("NRVI0004")> Public Int_DataVersion_Major As Integer = 0 '//データバージョンメジャー番号
        <XmlElement("NRVI0005")> Public Int_DataVersion_Minor As Integer = 0 '//データバージョンマイナー番号
        <XmlElement("NRVI0006")> Public Int_DataVersion_Build As Integer = 0 '//データバージョンビルド番号
        <XmlElement("NRVI0007")> Public Int_ColorGrayScaleStyle As Integer = 0 '//カラースケール選択番号
        <XmlElement("NRVI0008")> Public Int_ResizeStyle As Integer = 0 '//リサイズ選択番号
        <XmlElement("NRVI0009")> Public Int_ResizeGridCount As Integer = 0 '//リサイズグリッド数
        <XmlElement("NRVI0010")> Public Int_HistgramStyle As Integer = 0 '//ヒストグラムスタイル
        <XmlElement("NRVI0011")> Public Int_HistgramLevel As Integer = 0 '//ヒストグラムレベル
        <XmlElement("NRVI0012")> Public Int_AnalysisNo As Integer = 0 '//分析実行日時識別子
        ''' <summary>
        ''' Has no initializer, so it is False both on construction and when its element is missing
        ''' from a file.
        ''' </summary>
        <XmlElement("NRVI0013")> Public Bln_NoCheckExcelEqualFile As Boolean '//Excelファイルが一致する場合、検査を行わない

        ''' <summary>
        ''' The result comes back only through the ByRef argument, which is replaced by a newly
        ''' deserialized object; Me is never read or changed. The argument stays as passed when the
        ''' name is empty, the file is missing, the file is zero-length, or every attempt fails.
        ''' </summary>
        Sub ReadViewInfo(StrVal_FileName As String, ByRef zenvavexResultViewInfo As ZenvavexResultViewInfo)
            Try
                If Not String.IsNullOrEmpty(StrVal_FileName) AndAlso
                                    IO.File.Exists(StrVal_FileName) = True Then
                    Dim Bln_FileRetry As Boolean = False
                    Dim Int_FileRetryCount As Integer = 0
                    '
                    Do
                        ' Reset at the start of each pass so that a successful attempt ends the
                        ' loop; only the Catch sets it back to True.
                        Bln_FileRetry = False
                        '
                        Dim XmlSrl As New XmlSerializer(GetType(ZenvavexResultViewInfo))
                        '
                        Try
                            ' Opened read-only. FileMode.Open throws if the file disappeared after
                            ' the Exists check, and that counts as a failed attempt that may be
                            ' retried.
                            Using FS As New FileStream(StrVal_FileName, FileMode.Open, FileAccess.Read)
                                '
                                If FS.Length <> 0 Then
                                    zenvavexResultViewInfo = DirectCast(XmlSrl.Deserialize(FS), ZenvavexResultViewInfo)
                                    ' VB's = treats Nothing and "" alike, so the fallback to the
                                    ' older field runs whether the element was missing or empty.
                                    If zenvavexResultViewInfo.Str_ViewInfo = "" Then
                                        zenvavexResultViewInfo.Str_ViewInfo = zenvavexResultViewInfo.Str_ViewInfoOld
                                    End If
                                End If
                                FS.Close()
                            End Using
                            '
                        Catch ex As Exception
                            ' With IntPub_FileReadWriteRetryCount = 3, failures raise the count to
                            ' 1 and 2, and both are retried after the sleep. The third failure
                            ' makes it 3, which stops the loop, so the file is tried at most 3
                            ' times. A setting of 0 or 1 means a single attempt.
                            Int_FileRetryCount += 1
                            If Int_FileRetryCount < LANMETRO.Mdl_Common.IntPub_FileReadWriteRetryCount Then
                                Bln_FileRetry = True
                                ' Thread.Sleep takes milliseconds, so the pause between attempts
                                ' is IntPub_FileReadWriteRetryTime ms.
                                Threading.Thread.Sleep(LANMETRO.Mdl_Common.IntPub_FileReadWriteRetryTime)
                            End If
                        End Try
                        XmlSrl = Nothing
                    Loop While Bln_FileRetry = True
                    '
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Writes the given object, not Me, to the file. Like ReadViewInfo it reports nothing, so
        ''' the caller cannot learn whether the write succeeded.
        ''' </summary>
        Public Sub WriteViewInfo(StrVal_FileName As String, zenvavexResultViewInfo As ZenvavexResultViewInfo)

            Dim ZenvavexFile As New CYRIBEXFile

            Try
                Dim FileName As String = StrVal_FileName
                ' The folder steps run once, before the loop. If either throws, the outer Catch is
                ' reached and no write attempt is made.
                Dim FolderName As String = ZenvavexFile.GetFolderPath(FileName, False)
                ZenvavexFile.CreateFolder(FolderName)

                Dim XmlSrz As XmlSerializer = Nothing

                Dim Bln_FileRetry As Boolean = False
                Dim Int_FileRetryCount As Integer = 0
                Do
                    Bln_FileRetry = False
                    XmlSrz = New XmlSerializer(GetType(ZenvavexResultViewInfo))
                    Try
                        ' FileMode.Create replaces any existing content. Each retry recreates the
                        ' file from the start rather than appending to a previous attempt.
                        Using FS As New FileStream(FileName, FileMode.Create)
                            XmlSrz.Serialize(FS, zenvavexResultViewInfo)
                            FS.Close()
                        End Using
                    Catch ex As Exception
                        ' Same bound as ReadViewInfo: the write is attempted at least once and at
                        ' most IntPub_FileReadWriteRetryCount times.
                        Int_FileRetryCount += 1
                        If Int_FileRetryCount < LANMETRO.Mdl_Common.IntPub_FileReadWriteRetryCount Then
                            Bln_FileRetry = True
                            Threading.Thread.Sleep(LANMETRO.Mdl_Common.IntPub_FileReadWriteRetryTime)
                        End If
                    End Try
                    XmlSrz = Nothing
                Loop While (Bln_FileRetry = True)

            Catch ex As Exception

            Finally
                ' Runs on success and failure alike, so the helper is disposed even when the
                ' folder steps or every write fail.
                If ZenvavexFile IsNot Nothing Then
                    ZenvavexFile.Dispose()
                    ZenvavexFile = Nothing
                End If
            End Try
        End Sub

    End Class

    Public Class CYRIBEX_DataHeaderMake
        Enum HEADER_DATA_SIZE As Integer
            HeaderSize = &H40
            ''' <summary>
            ''' UInt16Size, UInt32Size and UInt64Size equal the byte widths of those types: 2, 4 and
            ''' 8.
            ''' </summary>
            UInt16Size = &H2
            UInt32Size = &H4
            UInt64Size = &H8
        End Enum

        ''' <summary>
        ''' Writes IntVal_SetNo as four bytes, most significant first, at IntVal_Offset through
        ''' IntVal_Offset + 3 of the caller's array. For example, &amp;H12345678 at offset 0 gives
        ''' 12 34 56 78. If the array is too short, the exception is swallowed and the bytes already
        ''' written stay in place.
        ''' </summary>
        Public Sub SetUInt32DataToBigEndianByteBuff(IntVal_SetNo As UInt32, ByRef ByteRef_Data() As Byte, IntVal_Offset As Integer)
            Try

                Dim UI_0 As UInt32 = 0
                For I As Integer = 0 To 3
                    ' The shift is 24, 16, 8 and 0 for I = 0 to 3. Subtracting UI_0, the bytes
                    ' already emitted shifted back into place, strips the higher bytes so the
                    ' shifted value fits in 0 to 255; Convert.ToByte would throw on anything
                    ' larger. For &H12345678 at I = 1: &H12345678 - &H12000000 = &H345678, and
                    ' shifting right by 16 gives &H34.
                    ByteRef_Data(I + IntVal_Offset) = Convert.ToByte((IntVal_SetNo - UI_0) >> ((32 - ((I + 1) * 8)) And 31))
                    ' Puts the emitted byte back at its bit position so the next pass can subtract
                    ' it.
                    UI_0 += Convert.ToUInt32(ByteRef_Data(I + IntVal_Offset)) << ((32 - ((I + 1) * 8)) And 31)
                Next I

            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Inverse of the writer. It reads four bytes from IntVal_Offset with the first byte most
        ''' significant, so 12 34 56 78 yields &amp;H12345678. Each byte lands in its own eight
        ''' bits, so the additions never overflow.
        ''' </summary>
        Public Sub SetBigEndianByteToUInt32DataBuff(ByteVal_Data() As Byte, ByRef IntRef_Data As UInt32, IntVal_Offset As Integer)
            Try
                ' Cleared first so the result never includes the caller's old value. If the array
                ' is too short, the swallowed exception leaves only the bytes added before it.
                IntRef_Data = 0
                For I As Integer = 0 To 3
                    IntRef_Data += Convert.ToUInt32(ByteVal_Data(I + IntVal_Offset)) << ((32 - ((I + 1) * 8)) And 31)
                Next I
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Two-byte version with shifts of 8 and then 0, so AB CD at the offset yields &amp;HABCD.
        ''' The largest possible sum, &amp;HFF00 + &amp;HFF, still fits in UInt16.
        ''' </summary>
        Public Sub SetBigEndianByteToUInt16DataBuff(ByteVal_Data() As Byte, ByRef IntRef_Data As UInt16, IntVal_Offset As Integer)
            Try
                IntRef_Data = 0
                For I As Integer = 0 To 1
                    IntRef_Data += CType(Convert.ToUInt16(ByteVal_Data(I + IntVal_Offset)) << ((16 - ((I + 1) * 8)) And 15), UInt16)
                Next I
            Catch ex As Exception

            End Try
        End Sub

    End Class

    Partial Public Class CYRIBEX_ChangeCodeTable

        ''' <summary>
        ''' &amp;HFF is the upper bound in VB, so the array has 256 elements, indices 0 to 255.
        ''' </summary>
        Private ByteCls_Data(&HFF) As Byte

        ''' <summary>
        ''' Reduces the number to its last decimal digit through GetCodeNo, runs the matching setup
        ''' routine, and then returns the array held in ByteCls_Data. For example, 1234 gives digit
        ''' 4 and runs SetCode5.
        ''' </summary>
        Public Function GetCode(IntVal_No As UInt32) As Byte()
            '
            SetCode(CUInt(GetCodeNo(IntVal_No)))

            Return ByteCls_Data

        End Function

        Public Function GetCodeNo(IntVal_No As UInt32) As Integer

            ' Mod 10 on an unsigned value always gives 0 to 9, so CInt cannot overflow.
            Return CInt(IntVal_No Mod 10)

        End Function

        Private Sub SetCode(IntVal_No As UInt32)

            ' Digit n runs SetCode(n + 1). For example, 7 runs SetCode8.
            Select Case IntVal_No
                Case 0
                    SetCode1()
                Case 1
                    SetCode2()
                Case 2
                    SetCode3()
                Case 3
                    SetCode4()
                Case 4
                    SetCode5()
                Case 5
                    SetCode6()
                Case 6
                    SetCode7()
                Case 7
                    SetCode8()
                Case 8
                    SetCode9()
                Case 9
                    SetCode10()
                ' GetCode only passes 0 to 9. Any other value, from another caller, falls back to
                ' the same routine as 0.
                Case Else
                    SetCode1()
            End Select
            '
        End Sub
    End Class


#End Region

End Class
