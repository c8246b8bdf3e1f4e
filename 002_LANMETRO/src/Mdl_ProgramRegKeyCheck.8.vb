' Resolves the program's folder and name settings from an IFI profile file, converts byte buffers
' to and from strings of '0' and '1' digits so they can be bit-rotated, and checks a trial period
' stored in an FRT file. Fnc_GetAppAndProgramFloderName feeds both trial routines. Each builds a
' folder under the common application-data directory, syncs the FRT file between there and the
' startup folder, then reads its date through GetFRTDateOrTime. DataRoll drives the bit helpers in
' order: GetBinaryCode expands bytes with GetBinaryNo per nibble, the string is rotated, and
' SetBinaryToByte packs it back with SetBinaryToHex. The mode flag BlnMdl_SingleProgramKey and the
' shared license file name decide which IFI and FRT names are used.
Option Strict On
Option Explicit On
Imports System
Imports Microsoft.Win32
Imports System.Runtime.InteropServices


Partial Module Mdl_ProgramRegKeyCheck

#If False Then
    Private Const FILE_ATTRIBUTE_DIRECTORY As Integer = &H10
#End If

#Region "構造体の定義"
    ''' <summary>
    ''' Record with fixed-size strings. VBFixedString sizes them for VB file I/O, and ByValTStr with
    ''' the same SizeConst makes them inline arrays of 64 or 32 characters when marshalled, so the
    ''' layout has a fixed length.
    ''' </summary>
    Private Structure FontInfoType
        <VBFixedString(64), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=64)> Public Str_FontName As String
        Public Int_Size As Integer                      'フォントサイズ(ポイント単位)
        Public Bln_Bold As Boolean                      '太字かどうか
        Public Bln_Italic As Boolean                    'イタリックかどうか
        Public Bln_Underline As Boolean                 '下線ありかどうか
        Public Bln_Strikethrough As Boolean             '取消線ありかどうか
        Public Int_Angle As Integer                     '文字列の傾き角度
        <VBFixedString(32), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=32)> Public Str_ForeColor As String
        <VBFixedString(32), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=32)> Public Str_BackColor As String
        Public Int_VorH As Short                        '縦書き・横書き
    End Structure
    ''' <summary>
    ''' Holds a data-file name, a name-file name and a check number. The constructor starts both
    ''' names as vbNullString (Nothing) and the number as -1, so code reading an unfilled instance
    ''' sees Nothing rather than empty strings.
    ''' </summary>
    Friend Class CYRIBEX_R_LIST_INFO
        Public StrCls_DAT_File As String
        Public StrCls_NAME_File As String
        Public IntCls_CheckNo As Integer
        Public Sub New()
            StrCls_DAT_File = vbNullString
            StrCls_NAME_File = vbNullString
            IntCls_CheckNo = -1
        End Sub
    End Class
#End Region

    ''' <summary>
    ''' Reads three values from the "APFolder" section of an IFI profile file and returns them
    ''' through the ByRef arguments. Any key that is missing or empty falls back to a default.
    ''' Returns True only when all three reads finish without an exception; on an exception it
    ''' returns False, and outputs already assigned keep their values. The helper object is disposed
    ''' in Finally on every path.
    ''' </summary>
    Public Function Fnc_GetAppAndProgramFloderName(ByRef StrRef_APDataFolder As String, ByRef StrRef_PgNameFolder As String, ByRef StrRef_PgName As String) As Boolean
        Dim BlnFunctionRtn As Boolean
        Dim CYRIBEXFileClass As CYRIBEXFile

        BlnFunctionRtn = False
        CYRIBEXFileClass = New CYRIBEXFile()
        Try
            Dim StrFunction_LicFilePath As String = vbNullString
            Dim StrFunction_SectionName As String = vbNullString
            Dim StrFunction_KeyString As String = vbNullString
            Dim StrFunction_StrBuf As String = vbNullString

            ' In single-program-key mode the IFI sits beside the executable with the same base
            ' name. Otherwise StrPub_LicenseFileName, when set, names the IFI in the executable's
            ' folder, and an empty name falls back to the executable-based path. Example: license
            ' name "ABC" gives <exe folder>\ABC.IFI.
            If BlnMdl_SingleProgramKey = True Then
                StrFunction_LicFilePath = CYRIBEXFileClass.GetMyFullPathAndChengeExtension("IFI")
            Else
                If Not String.IsNullOrEmpty(Mdl_CYRIBEXSystemCommonInformation.StrPub_LicenseFileName) Then
                    StrFunction_LicFilePath = CYRIBEXFileClass.GetMyPath() _
                                  & System.IO.Path.DirectorySeparatorChar _
                                  & Mdl_CYRIBEXSystemCommonInformation.StrPub_LicenseFileName _
                                  & ".IFI"
                Else
                    StrFunction_LicFilePath = CYRIBEXFileClass.GetMyFullPathAndChengeExtension("IFI")
                End If
            End If

            StrFunction_SectionName = "APFolder"

            '===== APフォルダ復元
            StrFunction_KeyString = "APFolder"
            ' GetProfileStr fills the buffer through its ByRef argument. The buffer is reset
            ' before each read so a value from the previous key cannot carry over into this one.
            StrFunction_StrBuf = vbNullString
            CYRIBEXFileClass.GetProfileStr(StrFunction_LicFilePath, StrFunction_SectionName, StrFunction_KeyString, StrFunction_StrBuf)
            If String.IsNullOrEmpty(StrFunction_StrBuf) Then
                ' A missing APFolder key falls back to the fixed literal, so the common-data path
                ' built by the callers never has an empty first segment.
                StrRef_APDataFolder = "ZENVAVEX"
            Else
                StrRef_APDataFolder = StrFunction_StrBuf
            End If

            '===== プログラムフォルダ復元
            StrFunction_KeyString = "PgFolder"
            StrFunction_StrBuf = vbNullString
            CYRIBEXFileClass.GetProfileStr(StrFunction_LicFilePath, StrFunction_SectionName, StrFunction_KeyString, StrFunction_StrBuf)
            ' The default for PgFolder follows the same rule as the IFI path: the executable name
            ' in single-key mode, otherwise the license name if set, else the executable name.
            If String.IsNullOrEmpty(StrFunction_StrBuf) Then
                If BlnMdl_SingleProgramKey = True Then
                    StrRef_PgNameFolder = CYRIBEXFileClass.GetMyExeName()
                Else
                    If Not String.IsNullOrEmpty(Mdl_CYRIBEXSystemCommonInformation.StrPub_LicenseFileName) Then
                        StrRef_PgNameFolder = Mdl_CYRIBEXSystemCommonInformation.StrPub_LicenseFileName
                    Else
                        StrRef_PgNameFolder = CYRIBEXFileClass.GetMyExeName()
                    End If
                End If
            Else
                StrRef_PgNameFolder = StrFunction_StrBuf
            End If

            '===== プログラム名称復元
            StrFunction_KeyString = "PgName"
            StrFunction_StrBuf = vbNullString
            CYRIBEXFileClass.GetProfileStr(StrFunction_LicFilePath, StrFunction_SectionName, StrFunction_KeyString, StrFunction_StrBuf)
            ' PgName uses the identical fallback chain, so with no IFI entries the program folder
            ' and the FRT base name end up as the same string.
            If String.IsNullOrEmpty(StrFunction_StrBuf) Then
                If BlnMdl_SingleProgramKey = True Then
                    StrRef_PgName = CYRIBEXFileClass.GetMyExeName()
                Else
                    If Not String.IsNullOrEmpty(Mdl_CYRIBEXSystemCommonInformation.StrPub_LicenseFileName) Then
                        StrRef_PgName = Mdl_CYRIBEXSystemCommonInformation.StrPub_LicenseFileName
                    Else
                        StrRef_PgName = CYRIBEXFileClass.GetMyExeName()
                    End If
                End If
            Else
                StrRef_PgName = StrFunction_StrBuf
            End If

            BlnFunctionRtn = True
        Catch ex As System.Exception
        Finally
            CYRIBEXFileClass.Dispose()
            CYRIBEXFileClass = Nothing
        End Try
        Return BlnFunctionRtn

    End Function

    ''' <summary>
    ''' Rotates the bits of the first IntRef_DataSize bytes of ByteRef_Data as one continuous bit
    ''' string and writes the result back into the same array. The count is capped at the array
    ''' length so the expansion step never indexes past the end. Returns True if no exception
    ''' occurred.
    ''' </summary>
    Public Function DataRoll(ByRef IntRef_RightOrLeft As Integer, ByRef IntRef_RollNo As Integer, ByRef IntRef_DataSize As Integer, ByRef ByteRef_Data() As Byte) As Boolean
        Dim BlnFunctionReturnValue As Boolean
        Dim StrFunction_Binary As String = vbNullString
        Dim IntFunction_Length As Integer
        Dim StrFunction_StrBuf1 As String = vbNullString
        Dim StrFunction_StrBuf2 As String = vbNullString
        Dim IntFunction_LoopMax As Integer

        BlnFunctionReturnValue = False
        Try

            IntFunction_LoopMax = IntRef_DataSize
            If UBound(ByteRef_Data) + 1 < IntFunction_LoopMax Then
                IntFunction_LoopMax = UBound(ByteRef_Data) + 1
            End If
            Call GetBinaryCode(IntFunction_LoopMax, ByteRef_Data, StrFunction_Binary)

            IntFunction_Length = StrFunction_Binary.Length

            ' Mode 0 rotates right, moving the last RollNo digits to the front. Example with one
            ' byte &HA5 ("10100101") and RollNo 3: "101" + "10100" gives "10110100", which is
            ' &HB4. Mode 1 rotates left: "00101" + "101" gives "00101101", which is &H2D. Any
            ' other mode leaves the string unchanged but still rewrites the bytes.
            Select Case IntRef_RightOrLeft
                Case 0
                    StrFunction_StrBuf1 = Right(StrFunction_Binary, IntRef_RollNo)
                    StrFunction_StrBuf2 = Left(StrFunction_Binary, IntFunction_Length - IntRef_RollNo)
                    StrFunction_Binary = StrFunction_StrBuf1 + StrFunction_StrBuf2
                Case 1
                    StrFunction_StrBuf1 = Left(StrFunction_Binary, IntRef_RollNo)
                    StrFunction_StrBuf2 = Mid(StrFunction_Binary, IntRef_RollNo + 1)
                    StrFunction_Binary = StrFunction_StrBuf2 + StrFunction_StrBuf1
            End Select

            ' Packing overwrites only the leading bytes. Bytes past the rotated count keep their
            ' values because the bit string covers just IntFunction_LoopMax bytes.
            Call SetBinaryToByte(StrFunction_Binary, ByteRef_Data)

            BlnFunctionReturnValue = True
        Catch ex As Exception
        End Try
        Return BlnFunctionReturnValue

    End Function

    ''' <summary>
    ''' Builds the bit string by splitting each byte into its high and low nibbles and appending
    ''' four digits for each, most significant first, so N bytes give 8*N characters. Example:
    ''' &amp;HA5 becomes "1010" &amp; "0101". An out-of-range index is caught, and the method then
    ''' returns False with StrRef_Binary untouched.
    ''' </summary>
    Public Function GetBinaryCode(ByRef IntRef_Size As Integer, ByRef ByteRef_Data() As Byte, ByRef StrRef_Binary As String) As Boolean
        Dim BlnFunctionReturnValue As Boolean
        Dim StrFunction_Binary As String
        Dim StrFunction_OneByte As String
        Dim ByteFunction_Left As Byte
        Dim ByteFunction_Right As Byte
        Dim IntFunction_Cnt As Integer

        BlnFunctionReturnValue = False
        Try

            StrFunction_OneByte = vbNullString
            StrFunction_Binary = vbNullString
            For IntFunction_Cnt = 0 To IntRef_Size - 1 Step +1
                '//DataをHEXし二分割する
                ByteFunction_Left = CByte(ByteRef_Data(IntFunction_Cnt) And &HF0)
                If ByteFunction_Left <> 0 Then
                    ' Masking with &HF0 leaves a multiple of 16, so the division is exact and
                    ' CByte yields 0 to 15. The zero check only skips dividing zero.
                    ByteFunction_Left = CByte(ByteFunction_Left / &H10)
                End If
                ByteFunction_Right = CByte(ByteRef_Data(IntFunction_Cnt) And &HF)
                '//二分割した数値2BINARYを行う
                StrFunction_OneByte = GetBinaryNo(ByteFunction_Left) & GetBinaryNo(ByteFunction_Right)
                StrFunction_Binary = StrFunction_Binary & StrFunction_OneByte
            Next IntFunction_Cnt

            StrRef_Binary = StrFunction_Binary
            BlnFunctionReturnValue = True
        Catch ex As Exception
        End Try
        Return BlnFunctionReturnValue

    End Function

    ''' <summary>
    ''' Maps a value from 0 to 15 to its four-digit binary string. Values above 15 fall to Case Else
    ''' and return vbNullString (Nothing). Callers here pass only masked nibbles, so every call
    ''' matches a case.
    ''' </summary>
    Public Function GetBinaryNo(ByRef ByteRef_No As Byte) As String
        Dim StrFunctionReturnValue As String
        StrFunctionReturnValue = vbNullString

        Try

            Select Case ByteRef_No
                Case 0
                    StrFunctionReturnValue = "0000"
                Case 1
                    StrFunctionReturnValue = "0001"
                Case 2
                    StrFunctionReturnValue = "0010"
                Case 3
                    StrFunctionReturnValue = "0011"
                Case 4
                    StrFunctionReturnValue = "0100"
                Case 5
                    StrFunctionReturnValue = "0101"
                Case 6
                    StrFunctionReturnValue = "0110"
                Case 7
                    StrFunctionReturnValue = "0111"

                Case 8
                    StrFunctionReturnValue = "1000"
                Case 9
                    StrFunctionReturnValue = "1001"
                Case 10
                    StrFunctionReturnValue = "1010"
                Case 11
                    StrFunctionReturnValue = "1011"
                Case 12
                    StrFunctionReturnValue = "1100"
                Case 13
                    StrFunctionReturnValue = "1101"
                Case 14
                    StrFunctionReturnValue = "1110"
                Case 15
                    StrFunctionReturnValue = "1111"

                Case Else
                    '//ERROR

            End Select
        Catch ex As Exception
        End Try
        Return StrFunctionReturnValue

    End Function

    ''' <summary>
    ''' Inverse of GetBinaryNo: a four-character string of '0' and '1' sets ByteRef_Hex to a value
    ''' from 0 to 15. A string matching no case leaves ByteRef_Hex as it was, and the method still
    ''' returns True.
    ''' </summary>
    Public Function SetBinaryToHex(ByRef StrRef_Binary As String, ByRef ByteRef_Hex As Byte) As Boolean
        Dim BlnFunctionReturnValue As Boolean
        BlnFunctionReturnValue = False
        Try

            Select Case StrRef_Binary

                Case "0000"
                    ByteRef_Hex = CByte(&H0)
                Case "0001"
                    ByteRef_Hex = CByte(&H1)
                Case "0010"
                    ByteRef_Hex = CByte(&H2)
                Case "0011"
                    ByteRef_Hex = CByte(&H3)
                Case "0100"
                    ByteRef_Hex = CByte(&H4)
                Case "0101"
                    ByteRef_Hex = CByte(&H5)
                Case "0110"
                    ByteRef_Hex = CByte(&H6)
                Case "0111"
                    ByteRef_Hex = CByte(&H7)

                Case "1000"
                    ByteRef_Hex = CByte(&H8)
                Case "1001"
                    ByteRef_Hex = CByte(&H9)
                Case "1010"
                    ByteRef_Hex = &HA
                Case "1011"
                    ByteRef_Hex = &HB
                Case "1100"
                    ByteRef_Hex = &HC
                Case "1101"
                    ByteRef_Hex = &HD
                Case "1110"
                    ByteRef_Hex = &HE
                Case "1111"
                    ByteRef_Hex = &HF

            End Select

            BlnFunctionReturnValue = True
        Catch ex As Exception
        End Try
        Return BlnFunctionReturnValue

    End Function

    ''' <summary>
    ''' Packs a bit string back into bytes, eight characters per byte. The byte count is CInt(Length
    ''' / 8), which rounds, so lengths that are multiples of 8, as GetBinaryCode produces, convert
    ''' exactly. The array is reallocated only when too small, and because it is passed ByRef the
    ''' caller receives the new array. An array that is already large enough is overwritten in place
    ''' from index 0.
    ''' </summary>
    Public Function SetBinaryToByte(ByRef StrRef_Binary As String, ByRef ByteRef_Data() As Byte) As Boolean
        Dim BlnFunctionReturnValue As Boolean
        Dim IntFunction_Size As Integer
        Dim IntFunction_BinaryCount As Integer
        Dim StrFunction_WK1 As String
        Dim StrFunction_WK2 As String
        Dim ByteFunction_HexL As Byte
        Dim ByteFunction_HexR As Byte
        Dim ByteFunction_Ans As Byte
        Dim IntFunction_DimWk As Integer
        BlnFunctionReturnValue = False
        Try

            StrFunction_WK1 = vbNullString
            StrFunction_WK2 = vbNullString

            '//String case Binary to Byte case Binary  8Bit Count Up
            IntFunction_Size = CInt(StrRef_Binary.Length / 8)

            Dim IntFunction_LoopMax As Integer
            IntFunction_LoopMax = IntFunction_Size * 8

            If UBound(ByteRef_Data) < IntFunction_Size - 1 Then
                ReDim ByteRef_Data(IntFunction_Size - 1)
            End If

            IntFunction_DimWk = 0
            For IntFunction_BinaryCount = 0 To IntFunction_LoopMax - 1 Step +8
                '//Binary Data --> Hex High Low Conventer
                StrFunction_WK1 = Mid$(StrRef_Binary, IntFunction_BinaryCount + 1, 4)
                StrFunction_WK2 = Mid$(StrRef_Binary, IntFunction_BinaryCount + 1 + 4, 4)
                Call SetBinaryToHex(StrFunction_WK1, ByteFunction_HexL)
                ' The high nibble is shifted left by multiplying by 16; the largest result, 15 *
                ' 16 = 240, still fits in a Byte. Example: "1011" and "0100" give &HB0 Or &H4,
                ' which is &HB4.
                ByteFunction_HexL = CByte(ByteFunction_HexL * &H10)
                Call SetBinaryToHex(StrFunction_WK2, ByteFunction_HexR)

                ByteFunction_Ans = (ByteFunction_HexL) Or (ByteFunction_HexR)

                ByteRef_Data(IntFunction_DimWk) = ByteFunction_Ans
                IntFunction_DimWk = IntFunction_DimWk + 1
            Next

            BlnFunctionReturnValue = True
        Catch ex As Exception
        End Try
        Return BlnFunctionReturnValue

    End Function
    ''' <summary>
    ''' Checks the trial period against an allowed day count and an earliest accepted date string.
    ''' Returns True only when the FRT date can be read, is not in the future, is fewer than
    ''' IntVal_OkDayCount whole days ago, and is not earlier than StrVal_Date. IntFunction_DayCount
    ''' stays -1 on every failing path and decides which message Finally shows.
    ''' </summary>
    Friend Function Fnc_IsOkFrtFileTime(ByVal IntVal_OkDayCount As Integer, ByVal StrVal_Date As String) As Boolean
        Dim BlnFunctionRtn As Boolean
        BlnFunctionRtn = False
        Dim IntFunction_DayCount As Integer = -1
        Try

            Dim StrFunction_ProFolder As String = vbNullString
            Dim StrFunction_AppFolder As String = vbNullString
            Dim StrFunction_LicName As String = vbNullString
            Dim StrFunction_CmnFrtFilePath As String = vbNullString
            Dim StrFunction_PrgFrtFilePath As String = vbNullString

            ' The arguments receive APFolder, then PgFolder, then PgName, giving the path <common
            ' app data>\<APFolder>\<PgFolder>\<PgName>.FRT. The Boolean result is ignored, so
            ' whatever values were assigned are used.
            Call Fnc_GetAppAndProgramFloderName(StrFunction_ProFolder, StrFunction_AppFolder, StrFunction_LicName)

            Dim StrFunction_CmnPath As String
            StrFunction_CmnPath = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) _
                          & System.IO.Path.DirectorySeparatorChar _
                          & StrFunction_ProFolder _
                          & System.IO.Path.DirectorySeparatorChar _
                          & StrFunction_AppFolder
            ' The folder is created before any copy so that File.Copy into the common location has
            ' a target directory.
            Call CreateFolder(StrFunction_CmnPath)

            StrFunction_CmnFrtFilePath = StrFunction_CmnPath & System.IO.Path.DirectorySeparatorChar & StrFunction_LicName & ".FRT"
            StrFunction_PrgFrtFilePath = Application.StartupPath & System.IO.Path.DirectorySeparatorChar & StrFunction_LicName & ".FRT"

            ' When both copies exist, the common copy overwrites the startup-folder copy, and the
            ' startup copy then gets back its own previous creation and write times. When only the
            ' startup copy exists, it is copied to the common folder. When only the common copy
            ' exists, nothing is copied.
            If IsFile(StrFunction_CmnFrtFilePath) = True Then
                If IsFile(StrFunction_PrgFrtFilePath) = True Then
                    '----- コピー元のファイルの作成日時と更新日時を取得
                    Dim FI As New System.IO.FileInfo(StrFunction_PrgFrtFilePath)
                    Dim DateFunction_CreationTime As Date = FI.CreationTime
                    Dim DateFunction_LastWriteTime As Date = FI.LastWriteTime
                    '----- ファイルをコピーする
                    System.IO.File.Copy(StrFunction_CmnFrtFilePath, StrFunction_PrgFrtFilePath, True)
                    '----- 設定していた作成日時と更新日時を設定する
                    Dim FI2 As New System.IO.FileInfo(StrFunction_PrgFrtFilePath)
                    FI2.CreationTime = DateFunction_CreationTime
                    FI2.LastWriteTime = DateFunction_LastWriteTime
                End If
            Else
                If IsFile(StrFunction_PrgFrtFilePath) = True Then
                    System.IO.File.Copy(StrFunction_PrgFrtFilePath, StrFunction_CmnFrtFilePath, True)
                End If
            End If

            Dim IntFunction_FrtDiv As Integer
            Dim DateFunction_FrtDate As Date
            Dim TimeFunction_DiffTimeSpan As TimeSpan

            IntFunction_FrtDiv = 2
            DateFunction_FrtDate = Nothing
            ' GetFRTDateOrTime is called with selector 2 and fills DateFunction_FrtDate through
            ' its ByRef argument. If it returns False, the function falls through with the result
            ' still False.
            If GetFRTDateOrTime(IntFunction_FrtDiv, DateFunction_FrtDate) = True Then

                TimeFunction_DiffTimeSpan = Now.Subtract(DateFunction_FrtDate)

                ' Fix truncates elapsed days toward zero, so with 30 allowed days an elapsed 29.9
                ' counts as 29 and passes, while 30.0 fails. A negative span means the stored date
                ' is later than now and is rejected. Or evaluates both sides.
                If Fix(TimeFunction_DiffTimeSpan.TotalDays) >= IntVal_OkDayCount Or TimeFunction_DiffTimeSpan.TotalDays < 0 Then
                    Exit Function
                End If

                ' CDate parses StrVal_Date with the current culture. An unparsable string throws
                ' and lands in Catch, leaving the result False.
                If DateFunction_FrtDate.Subtract(CDate(StrVal_Date)).TotalDays < 0 Then
                    Exit Function
                End If

                ' Example: with 30 allowed and 12.7 elapsed, Fix gives 12, so 18 days remain. The
                ' check above ensures elapsed is below the allowance, so the count here is at
                ' least 1.
                IntFunction_DayCount = CInt(IntVal_OkDayCount - Fix(TimeFunction_DiffTimeSpan.TotalDays))

                BlnFunctionRtn = True
            End If
        Catch ex As Exception
        Finally

            ' The message sits in Finally, so it appears on every exit, including Exit Function
            ' and exceptions. Any path that left IntFunction_DayCount at -1 shows the expired
            ' text.
            Dim StrLocal_Msg As String = Nothing

            If IntFunction_DayCount < 0 Then
                StrLocal_Msg = "試用期限が切れました。　　　　"
            Else
                StrLocal_Msg = "このプログラムはあと、" & Convert.ToString(IntFunction_DayCount) & "日間試用できます。"
            End If
            CYRIBEXMsgBox(StrLocal_Msg, MessageBoxButtons.OK, Nothing, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Nothing)

        End Try

        Return BlnFunctionRtn

    End Function
    ''' <summary>
    ''' Returns the number of whole days elapsed since the FRT date, truncated toward zero, after
    ''' the same folder creation and FRT sync as Fnc_IsOkFrtFileTime. Returns 0 when the date cannot
    ''' be read or any step throws, so failure cannot be told apart from a date less than one day
    ''' old. No message is shown, and a date more than a day in the future gives a negative value.
    ''' </summary>
    Friend Function GetFrtFileTimeToAfterDayCount() As Integer
        Dim IntFunctionReturnValue As Integer = Nothing
        Try

            Dim StrFunction_ProFolder As String, StrFunction_AppFolder As String
            Dim StrFunction_LicName As String
            Dim StrFunction_CmnFrtFilePath As String
            Dim StrFunction_PrgFrtFilePath As String
            Dim DateFunction_FrtDate As Date

            StrFunction_ProFolder = vbNullString
            StrFunction_AppFolder = vbNullString
            StrFunction_LicName = vbNullString
            StrFunction_CmnFrtFilePath = vbNullString
            StrFunction_PrgFrtFilePath = vbNullString
            DateFunction_FrtDate = Nothing
            Call Fnc_GetAppAndProgramFloderName(StrFunction_ProFolder, StrFunction_AppFolder, StrFunction_LicName)

            Dim StrFunction_CmnPath As String
            StrFunction_CmnPath = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) _
                          & System.IO.Path.DirectorySeparatorChar _
                          & StrFunction_ProFolder _
                          & System.IO.Path.DirectorySeparatorChar _
                          & StrFunction_AppFolder
            Call CreateFolder(StrFunction_CmnPath)

            StrFunction_CmnFrtFilePath = StrFunction_CmnPath & System.IO.Path.DirectorySeparatorChar & StrFunction_LicName & ".FRT"
            StrFunction_PrgFrtFilePath = Application.StartupPath & System.IO.Path.DirectorySeparatorChar & StrFunction_LicName & ".FRT"

            ' Same sync rule as in Fnc_IsOkFrtFileTime: the common copy wins when both exist and
            ' the startup copy keeps its own timestamps.
            If IsFile(StrFunction_CmnFrtFilePath) = True Then
                If IsFile(StrFunction_PrgFrtFilePath) = True Then
                    '----- コピー元のファイルの作成日時と更新日時を取得
                    Dim FI As New System.IO.FileInfo(StrFunction_PrgFrtFilePath)
                    Dim DateFunction_CreationTime As Date = FI.CreationTime
                    Dim DateFunction_LastWriteTime As Date = FI.LastWriteTime
                    '----- ファイルをコピーする
                    System.IO.File.Copy(StrFunction_CmnFrtFilePath, StrFunction_PrgFrtFilePath, True)
                    '----- 設定していた作成日時と更新日時を設定する
                    Dim FI2 As New System.IO.FileInfo(StrFunction_PrgFrtFilePath)
                    FI2.CreationTime = DateFunction_CreationTime
                    FI2.LastWriteTime = DateFunction_LastWriteTime
                End If
            Else
                If IsFile(StrFunction_PrgFrtFilePath) = True Then
                    System.IO.File.Copy(StrFunction_PrgFrtFilePath, StrFunction_CmnFrtFilePath, True)
                End If
            End If

            Dim IntFunction_FrtDiv As Integer
            Dim TimeFunction_DiffTimeSpan As TimeSpan
            IntFunction_FrtDiv = 2
            ' The truncated day count is assigned only when the date was read; otherwise the
            ' initial value Nothing, which is 0 for Integer, is returned.
            If GetFRTDateOrTime(IntFunction_FrtDiv, DateFunction_FrtDate) = True Then
                TimeFunction_DiffTimeSpan = Now.Subtract(DateFunction_FrtDate)
                IntFunctionReturnValue = CInt(Fix(TimeFunction_DiffTimeSpan.TotalDays))
            End If

        Catch ex As Exception
        End Try

        Return IntFunctionReturnValue

    End Function
End Module
