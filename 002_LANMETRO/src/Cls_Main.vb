' Saves and loads two kinds of settings objects as XML files, and converts strings to and from an
' encrypted Base64 form. It also supplies helpers for CSV output: the output file path, the column
' header text, access-right text for a path, and parsing of an extension list. Each file read or
' write is retried up to IntPub_FileReadWriteRetryCount attempts, with a pause of
' IntPub_FileReadWriteRetryTime between attempts. The constructor must run first, because it
' builds the inverse byte tables. ReadPgInfo depends on ReadPgInfoFile having set the shared
' BlnCls_PgInfoRead flag. The CSV helpers read the shared ClsPub_PgInfo settings. Almost every
' method catches its own exceptions and reports failure through a False or Nothing result instead
' of throwing.
Imports System.Threading


Partial Public Class Cls_Main

#Region "設定登録用領域-----------------------------------------------------"

    Private StrCls_KyCode As String = ""

    ''' <summary>
    ''' Set by ReadPgInfoFile and read back by ReadPgInfo. Because it is instance state, it holds
    ''' the outcome of the most recent ReadPgInfoFile call on this object.
    ''' </summary>
    Private BlnCls_PgInfoRead As Boolean = False

#End Region

#Region "Byte変換コード用変数----------------------------------------------------------------"

    ''' <summary>
    ''' GetCryptoData maps every plaintext byte through the _C table before encryption.
    ''' GetCompoundData maps every decrypted byte through the _D table. Both are indexed by a byte
    ''' value, so each table needs 256 entries. Decoding only restores the original text when _D
    ''' undoes _C for every byte value.
    ''' </summary>
    Private ByteCls_Code_C() As Byte
    Private ByteCls_Code_D() As Byte

    ''' <summary>
    ''' Each of these ten fields receives, in the constructor, the inverse of the table that
    ''' CYRIBEX_ChangeCodeTable.GetCode returns for the same index.
    ''' </summary>
    Private ByteCls_Code0() As Byte
    Private ByteCls_Code1() As Byte
    Private ByteCls_Code2() As Byte
    Private ByteCls_Code3() As Byte
    Private ByteCls_Code4() As Byte
    Private ByteCls_Code5() As Byte
    Private ByteCls_Code6() As Byte
    Private ByteCls_Code7() As Byte
    Private ByteCls_Code8() As Byte
    Private ByteCls_Code9() As Byte

#End Region

    ''' <summary>
    ''' A separate instance from the local table object the constructor uses to build the inverse
    ''' tables.
    ''' </summary>
    Private Cls_ChangeCodeTable As CYRIBEX_ChangeCodeTable = New CYRIBEX_ChangeCodeTable

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()
        ' If any step throws, the error is swallowed. Tables for the indexes already handled stay
        ' filled, and the rest stay Nothing.
        Try
            Dim ClsLoc_ChangeCodeTable As CYRIBEX_ChangeCodeTable = New CYRIBEX_ChangeCodeTable
            Dim IntLoc_Cn As Integer

            For IntLoc_Cn = 0 To 9

                ' The inner loop reads indexes 0 to 255 of this array, so GetCode must return at
                ' least 256 bytes for each index 0 to 9.
                Dim ByteLoc_Code() As Byte = ClsLoc_ChangeCodeTable.GetCode(IntLoc_Cn)
                ' Declared with upper bound 256, so the array has 257 elements. The loop below
                ' writes only indexes 0 to 255.
                Dim ByteLoc_CodeD(256) As Byte
                Dim IntLoc_NCn As Integer

                For IntLoc_NCn = 0 To 255
                    ' Builds the inverse table: if the source maps 65 to 200, the result maps 200
                    ' back to 65. If two source positions hold the same byte, the later position
                    ' wins, and any byte value that never appears keeps 0.
                    ByteLoc_CodeD(ByteLoc_Code(IntLoc_NCn)) = CType(IntLoc_NCn, Byte)
                Next

                ' Routes the finished inverse table to the field that matches the loop index.
                Select Case IntLoc_Cn
                    Case 0
                        ByteCls_Code0 = ByteLoc_CodeD

                    Case 1
                        ByteCls_Code1 = ByteLoc_CodeD

                    Case 2
                        ByteCls_Code2 = ByteLoc_CodeD

                    Case 3
                        ByteCls_Code3 = ByteLoc_CodeD

                    Case 4
                        ByteCls_Code4 = ByteLoc_CodeD

                    Case 5
                        ByteCls_Code5 = ByteLoc_CodeD

                    Case 6
                        ByteCls_Code6 = ByteLoc_CodeD

                    Case 7
                        ByteCls_Code7 = ByteLoc_CodeD

                    Case 8
                        ByteCls_Code8 = ByteLoc_CodeD

                    Case 9
                        ByteCls_Code9 = ByteLoc_CodeD

                End Select
LLblCont:
            Next
            Exit Sub

        Catch ex As Exception
            'システムエラーが発生しました。
        End Try

    End Sub

#Region "プロパティデータ保存関連"

    ''' <summary>プロパティデータの読込み</summary>
    ''' <param name="StrVal_FileName">保存場所&amp;ファイル名</param>
    ''' <param name="ClsRef_PgInfo">プロパティオブジェクト</param>
    ''' <returns>0=False、1=True</returns>
    Friend Function ReadPgInfo(ByVal StrVal_FileName As String,
                               ByRef ClsRef_PgInfo As ClsSystemMain.CYRIBEXPgInfo) As Boolean

        ' Stays False when the file is missing, when every read attempt fails, or when an
        ' exception escapes.
        ReadPgInfo = False

        Try

            ' Guarantees the caller gets a usable object back even when nothing is read, so
            ' callers can read its defaults without a null check.
            If ClsRef_PgInfo Is Nothing Then
                ClsRef_PgInfo = New ClsSystemMain.CYRIBEXPgInfo
            End If

            ' For a missing file, the ByRef object is left as it was (or freshly created above),
            ' and the result stays False.
            If System.IO.File.Exists(StrVal_FileName) = True Then

                ' ReadPgInfoFile swallows its own errors and records whether the file was read.
                Call ReadPgInfoFile(StrVal_FileName,
                                    ClsRef_PgInfo)

                ReadPgInfo = BlnCls_PgInfoRead

            End If

        Catch ex As Exception
            'システムエラーが発生しました。
        End Try

    End Function

    ''' <summary>プロパティデータの読込み</summary>
    ''' <param name="StrVal_FileName">保存場所&amp;ファイル名</param>
    ''' <param name="ClsRef_PgInfo">プロパティオブジェクト</param>
    Private Sub ReadPgInfoFile(ByVal StrVal_FileName As String,
                               ByRef ClsRef_PgInfo As ClsSystemMain.CYRIBEXPgInfo)

        ' Reset first so that a failed run cannot leave True behind from an earlier call.
        BlnCls_PgInfoRead = False

        Try

            Dim BlnLoc_Retry As Boolean = False
            Dim IntLoc_Cn As Integer = 0

' Start of the retry loop. Each pass makes one open-and-deserialize attempt. The GoTo below jumps
' back here only after a failed attempt that still has retries left.
Retry:

            BlnLoc_Retry = False

            Dim SerializeLoc_Manager As Xml.Serialization.XmlSerializer
            ' A new serializer is built on every pass; nothing carries over from a failed attempt.
            SerializeLoc_Manager = New Xml.Serialization.XmlSerializer(GetType(ClsSystemMain.CYRIBEXPgInfo))

            '逆シリアル化して読込み
            Try
                ' This FileStream constructor opens the file with read/write access and read
                ' sharing. An open that cannot get that access throws, and the catch below counts
                ' that as a failed attempt.
                Using FsLoc_File As New System.IO.FileStream(StrVal_FileName,
                                                             System.IO.FileMode.Open)
                    ' A zero-length file is treated as read successfully: the passed object is
                    ' kept unchanged, and the flag still becomes True.
                    If FsLoc_File.Length = 0 Then
                    Else
                        ' Replaces the caller's object through the ByRef parameter with the
                        ' deserialized instance. Malformed XML throws and is handled like any
                        ' other failed attempt.
                        ClsRef_PgInfo = SerializeLoc_Manager.Deserialize(FsLoc_File)
                    End If
                    FsLoc_File.Close()
                    ' Reached only after the stream opened and the optional deserialize succeeded.
                    BlnCls_PgInfoRead = True
                End Using
            Catch ex As Exception
                ' With a retry count of 3: the first failure makes the count 1 and retries, the
                ' second makes it 2 and retries, and the third makes it 3 and stops. That gives at
                ' most three attempts. A count of 1 or less allows a single attempt.
                IntLoc_Cn = IntLoc_Cn + 1
                If IntLoc_Cn < IntPub_FileReadWriteRetryCount Then
                    BlnLoc_Retry = True
                    ' Thread.Sleep takes milliseconds, so IntPub_FileReadWriteRetryTime is the
                    ' pause in milliseconds before the next attempt.
                    Threading.Thread.Sleep(IntPub_FileReadWriteRetryTime)
                End If
            End Try

            SerializeLoc_Manager = Nothing

            ' A successful attempt leaves BlnLoc_Retry False, so the loop ends right after success
            ' or after the last permitted failure.
            If BlnLoc_Retry = True Then
                GoTo Retry
            End If


        Catch ex As Exception
            'システムエラーが発生しました。
        End Try

    End Sub


    ''' <summary>パスワードプロパティデータの読込み</summary>
    ''' <param name="StrVal_FileName">保存場所&amp;ファイル名</param>
    ''' <param name="StrRef_UserName">ユーザー名</param>
    ''' <param name="StrRef_Password">パスワード</param>
    ''' <returns>0=False、1=True</returns>
    Friend Function ReadBeforePgPwInfo(ByVal StrVal_FileName As String,
                                       ByRef StrRef_UserName As String,
                                       ByRef StrRef_Password As String) As Boolean

        ReadBeforePgPwInfo = False

        Try

            ' A wrapper that turns any exception from the worker into a False result.
            ReadBeforePgPwInfo = ReadBeforePgPwInfo_Sub(StrVal_FileName,
                                                        StrRef_UserName,
                                                        StrRef_Password)

        Catch ex As Exception
            'システムエラーが発生しました。
        End Try

    End Function

    ''' <summary>パスワードプロパティデータの読込み</summary>
    ''' <param name="StrVal_FileName">保存場所&amp;ファイル名</param>
    ''' <param name="StrRef_UserName">ユーザー名</param>
    ''' <param name="StrRef_Password">パスワード</param>
    ''' <returns>0=False、1=True</returns>
    Private Function ReadBeforePgPwInfo_Sub(ByVal StrVal_FileName As String,
                                            ByRef StrRef_UserName As String,
                                            ByRef StrRef_Password As String) As Boolean

        ReadBeforePgPwInfo_Sub = False

        Try

            ' The file is read into this local object only. Neither it nor the file's content is
            ' copied into the ByRef user name or password, which keep the values the caller
            ' passed.
            Dim ClsLoc_PgInfo As New ClsSystemMain.CYRIBEXPgInfo

            If System.IO.File.Exists(StrVal_FileName) = True Then
                Call ReadPgInfoFile(StrVal_FileName,
                                    ClsLoc_PgInfo)
            End If

            ' Becomes True whenever no exception escapes, whether or not the file exists or could
            ' be read.
            ReadBeforePgPwInfo_Sub = True

        Catch ex As Exception
            'システムエラーが発生しました。
        End Try

    End Function

    ''' <summary>プロパティデータの書込み</summary>
    ''' <param name="StrVal_FileName">保存場所&amp;ファイル名</param>
    ''' <param name="ClsVal_PgInfo">プロパティオブジェクト</param>
    ''' <returns>0=False、1=True</returns>
    Friend Function WritePgInfo(ByVal StrVal_FileName As String,
                                ByVal ClsVal_PgInfo As ClsSystemMain.CYRIBEXPgInfo) As Boolean

        ' Stays False unless one of the write attempts completes.
        WritePgInfo = False

        Dim ClsLoc_Date As New CYRIBEXDate

        Try

            'フォルダーがない場合は、新規作成
            Using ClsLoc_File As New CYRIBEXFile
                ' Creates the missing folders on the file's path first, so that FileMode.Create
                ' below does not fail on a missing directory.
                ClsLoc_File.CreateFolderToFilePath(StrVal_FileName)
            End Using

            Dim BlnLoc_Written As Boolean = False
            Dim BlnLoc_Retry As Boolean = False
            Dim IntLoc_Cn As Integer = 0

Retry:

            BlnLoc_Retry = False

            Dim SerializeLoc_Manager As Xml.Serialization.XmlSerializer
            SerializeLoc_Manager = New Xml.Serialization.XmlSerializer(GetType(ClsSystemMain.CYRIBEXPgInfo))

            'シリアル化して書き込み
            Try
                ' FileMode.Create overwrites an existing file from zero length. If Serialize
                ' throws partway through, the file may be left truncated until a later attempt
                ' rewrites it.
                Using FsLoc_File As New System.IO.FileStream(StrVal_FileName,
                                                             System.IO.FileMode.Create)
                    SerializeLoc_Manager.Serialize(FsLoc_File,
                                                   ClsVal_PgInfo)
                    FsLoc_File.Close()
                    ' Set only after Serialize and Close complete without an exception.
                    BlnLoc_Written = True
                End Using
            Catch ex As Exception
                ' Same attempt counting as ReadPgInfoFile: at most IntPub_FileReadWriteRetryCount
                ' attempts, with a pause of IntPub_FileReadWriteRetryTime milliseconds between
                ' them.
                IntLoc_Cn = IntLoc_Cn + 1
                If IntLoc_Cn < IntPub_FileReadWriteRetryCount Then
                    BlnLoc_Retry = True
                    Threading.Thread.Sleep(IntPub_FileReadWriteRetryTime)
                End If
            End Try

            SerializeLoc_Manager = Nothing

            If BlnLoc_Retry = True Then
                GoTo Retry
            End If

            ' Reached after the retry loop ends. True only when an attempt wrote the file.
            WritePgInfo = BlnLoc_Written

        Catch ex As Exception
            'システムエラーが発生しました。
        End Try

    End Function

    ''' <summary>整数型から書き込む文字列を製作</summary>
    ''' <param name="IntVal_No">整数値</param>
    ''' <returns>書き込む文字列</returns>
    Private Function WritePgInfo_Integer(ByVal IntVal_No As Integer) As String
        WritePgInfo_Integer = IntVal_No.ToString
    End Function

    ''' <summary>書込み前パスワードプロパティデータの書込み</summary>
    ''' <returns>0=False、1=True</returns>
    Friend Function WriteBeforePgPwInfo(ByRef ClsRef_PgInfo As ClsSystemMain.CYRIBEXPgInfo) As Boolean

        WriteBeforePgPwInfo = False

        Try

            ' A wrapper that turns any exception from the worker into a False result.
            WriteBeforePgPwInfo = WriteBeforePgPwInfo_Sub(ClsRef_PgInfo)

        Catch ex As Exception
            'システムエラーが発生しました。
        End Try

    End Function

    ''' <summary>書込み前パスワードプロパティデータの書込み</summary>
    ''' <returns>0=False、1=True</returns>
    Private Function WriteBeforePgPwInfo_Sub(ByRef ClsRef_PgInfo As ClsSystemMain.CYRIBEXPgInfo) As Boolean

        WriteBeforePgPwInfo_Sub = False

        Dim ClsLoc_Date As New CYRIBEXDate

        Try

            ' Nothing is written. The result is True unless creating the CYRIBEXDate above throws,
            ' and that exception is raised outside this Try, so it reaches the wrapper's catch.
            WriteBeforePgPwInfo_Sub = True

        Catch ex As Exception
            'システムエラーが発生しました。
        End Try

    End Function

#End Region

#Region "プロパティ保存用構造体関連"

    ''' <summary>プロパティデータの読込み</summary>
    ''' <param name="StrVal_FileName">保存場所&amp;ファイル名</param>
    ''' <param name="ClsRef_LockInfo">プロパティオブジェクト</param>
    ''' <returns>0=False、1=True</returns>
    Friend Function ReadOptionLockInfo(ByVal StrVal_FileName As String,
                                       ByRef ClsRef_LockInfo As CYRIBEXLockControl) As Boolean

        ' Stays False for a missing file, or when every read attempt fails.
        ReadOptionLockInfo = False

        Try

            ' As in ReadPgInfo, the caller always gets a non-Nothing lock object back, even when
            ' no file is read.
            If ClsRef_LockInfo Is Nothing Then
                ClsRef_LockInfo = New CYRIBEXLockControl
            End If

            ' Unlike ReadPgInfoFile, this path has no zero-length check. An empty file makes
            ' Deserialize throw, uses up all the attempts, and returns False with the current
            ' object kept.
            If System.IO.File.Exists(StrVal_FileName) = True Then


                Dim BlnLoc_Read As Boolean = False
                Dim BlnLoc_Retry As Boolean = False
                Dim IntLoc_Cn As Integer = 0

Retry:

                BlnLoc_Retry = False

                Dim SerializeLoc_Manager As Xml.Serialization.XmlSerializer
                SerializeLoc_Manager = New Xml.Serialization.XmlSerializer(GetType(CYRIBEXLockControl))

                '逆シリアル化して読込み
                Try
                    Using FsLoc_File As New System.IO.FileStream(StrVal_FileName,
                                                                 System.IO.FileMode.Open)
                        ' The caller's object is replaced only when deserialization succeeds. A
                        ' failed attempt leaves the previous reference in place.
                        ClsRef_LockInfo = SerializeLoc_Manager.Deserialize(FsLoc_File)
                        FsLoc_File.Close()
                        BlnLoc_Read = True
                    End Using
                Catch ex As Exception
                    ' At most IntPub_FileReadWriteRetryCount attempts, with a pause of
                    ' IntPub_FileReadWriteRetryTime milliseconds between them, as in the other
                    ' file methods.
                    IntLoc_Cn = IntLoc_Cn + 1
                    If IntLoc_Cn < IntPub_FileReadWriteRetryCount Then
                        BlnLoc_Retry = True
                        Threading.Thread.Sleep(IntPub_FileReadWriteRetryTime)
                    End If
                End Try

                SerializeLoc_Manager = Nothing

                If BlnLoc_Retry = True Then
                    GoTo Retry
                End If

                ' True only when an attempt read the file.
                ReadOptionLockInfo = BlnLoc_Read

            End If

        Catch ex As Exception
            'システムエラーが発生しました。
        End Try

    End Function

    ''' <summary>プロパティデータの読込み</summary>
    ''' <param name="StrVal_Data">読込んだ文字列</param>
    ''' <returns>修正した値</returns>
    Private Function ReadOptionLockInfo_Sub(ByVal StrVal_Data As String) As Integer

        ' Returns 0 when the text is not a valid integer or is out of Int32 range, because the
        ' conversion exception is caught.
        ReadOptionLockInfo_Sub = 0

        Try

            ' Convert.ToInt32 on a Nothing string gives 0, so missing data reads as 0.
            ReadOptionLockInfo_Sub = Convert.ToInt32(StrVal_Data)
            ' Keeps only the last decimal digit, undoing WriteOptionLockInfo_Sub. For example,
            ' 12347 Mod 10 = 7. For a negative input the result keeps the sign: -3 Mod 10 = -3.
            ReadOptionLockInfo_Sub = ReadOptionLockInfo_Sub Mod 10

        Catch ex As Exception
            'システムエラーが発生しました。
        End Try

    End Function

    ''' <summary>プロパティデータの書込み</summary>
    ''' <param name="StrVal_FileName">保存場所&amp;ファイル名</param>
    ''' <param name="ClsVal_LockInfo">プロパティオブジェクト</param>
    ''' <returns>0=False、1=True</returns>
    Friend Function WriteOptionLockInfo(ByVal StrVal_FileName As String,
                                        ByVal ClsVal_LockInfo As CYRIBEXLockControl) As Boolean

        ' Same shape as WritePgInfo: create the folders, then overwrite the file with up to
        ' IntPub_FileReadWriteRetryCount attempts.
        WriteOptionLockInfo = False

        Dim ClsLoc_Date As New CYRIBEXDate

        Try

            'フォルダーがない場合は、新規作成
            Using ClsLoc_File As New CYRIBEXFile
                ClsLoc_File.CreateFolderToFilePath(StrVal_FileName)
            End Using

            Dim BlnLoc_Written As Boolean = False
            Dim BlnLoc_Retry As Boolean = False
            Dim IntLoc_Cn As Integer = 0

Retry:

            BlnLoc_Retry = False

            Dim SerializeLoc_Manager As Xml.Serialization.XmlSerializer
            SerializeLoc_Manager = New Xml.Serialization.XmlSerializer(GetType(CYRIBEXLockControl))

            'シリアル化して書き込み
            Try
                ' FileMode.Create replaces any existing lock file from zero length on each
                ' attempt.
                Using FsLoc_File As New System.IO.FileStream(StrVal_FileName,
                                                             System.IO.FileMode.Create)
                    SerializeLoc_Manager.Serialize(FsLoc_File,
                                                   ClsVal_LockInfo)

                    FsLoc_File.Close()
                    BlnLoc_Written = True
                End Using
            Catch ex As Exception
                IntLoc_Cn = IntLoc_Cn + 1
                If IntLoc_Cn < IntPub_FileReadWriteRetryCount Then
                    BlnLoc_Retry = True
                    Threading.Thread.Sleep(IntPub_FileReadWriteRetryTime)
                End If
            End Try

            SerializeLoc_Manager = Nothing

            If BlnLoc_Retry = True Then
                GoTo Retry
            End If

            ' As in WritePgInfo, True means an attempt wrote the file.
            WriteOptionLockInfo = BlnLoc_Written

        Catch ex As Exception
            'システムエラーが発生しました。
        End Try

    End Function

    ''' <summary>プロパティデータの書込み</summary>
    ''' <param name="IntVal_No">書込む値</param>
    ''' <returns>書込む文字列</returns>
    Private Function WriteOptionLockInfo_Sub(ByVal IntVal_No As Integer) As String
        Dim IntLoc_Lock As Integer
        ' Starts from the plain value, so an exception below still returns the value itself.
        IntLoc_Lock = IntVal_No.ToString

        Try

            ' Hides the value in the last decimal digit. With a random 1234 and a value of 7, the
            ' result is 1234 * 10 + 7 = 12347, which ReadOptionLockInfo_Sub turns back into 7. The
            ' digit survives only for values 0 to 9. The largest result, 65535 * 10 + 9 = 655359,
            ' fits in an Integer.
            IntLoc_Lock = (GetRandNo16() * 10 + IntVal_No).ToString 'ランダム16ビット数値に10を積算して、書込み値を加算

        Catch ex As Exception
            'システムエラーが発生しました。
        End Try

        ' The Integer is converted to its decimal text on return, because the function is declared
        ' As String.
        Return IntLoc_Lock

    End Function

#End Region

#Region "暗号化復号化----------------------------------------------------------------"

#Enable Warning BC42105 ' この関数はすべてのコード パスで値を返さない状態で終わります。
#Enable Warning BC42105 ' この関数はすべてのコード パスで値を返さない状態で終わります。
#Enable Warning BC42105 ' この関数はすべてのコード パスで値を返さない状態で終わります。
#Enable Warning BC42105 ' この関数はすべてのコード パスで値を返さない状態で終わります。
#Enable Warning BC42105 ' この関数はすべてのコード パスで値を返さない状態で終わります。
#Enable Warning BC42105 ' この関数はすべてのコード パスで値を返さない状態で終わります。
#Enable Warning BC42105 ' この関数はすべてのコード パスで値を返さない状態で終わります。
#Enable Warning BC42105 ' この関数はすべてのコード パスで値を返さない状態で終わります。
#Enable Warning BC42105 ' この関数はすべてのコード パスで値を返さない状態で終わります。
#Enable Warning BC42105 ' この関数はすべてのコード パスで値を返さない状態で終わります。
#Enable Warning BC42105 ' この関数はすべてのコード パスで値を返さない状態で終わります。


    ''' <summary>16ビット乱数を取得する</summary>
    ''' <returns>取得した16ビット値</returns>
    Private Function GetRandNo16() As UInt16
        ' Returns 0 when an exception is raised before the helper fills the value.
        GetRandNo16 = 0

        Try

            Dim ByteLoc_Buf() As Byte = Nothing
            ' ReDim with upper bound 1 gives two bytes, exactly 16 bits of random data.
            ReDim ByteLoc_Buf(1)

            ' Random bytes come from the platform's cryptographic random generator, not from
            ' System.Random.
            Dim RandGen As New System.Security.Cryptography.RNGCryptoServiceProvider
            RandGen.GetBytes(ByteLoc_Buf)

            Dim ClsLoc_Data As New CYRIBEX_DataHeaderMake
            ' The function's own return variable is passed as the second argument, so the helper
            ' can fill the result from the two bytes starting at offset 0.
            ClsLoc_Data.SetBigEndianByteToUInt16DataBuff(ByteLoc_Buf, GetRandNo16, 0)

        Catch ex As Exception
            'システムエラーが発生しました。
        End Try

    End Function

    ''' <summary>32ビット乱数を取得する</summary>
    ''' <returns>取得した32ビット値</returns>
    Private Function GetRandNo() As UInt32
        ' Returns 0 when an exception is raised before the helper fills the value.
        GetRandNo = 0

        Try

            Dim ByteLoc_Buf() As Byte = Nothing
            ' Upper bound 3 gives four bytes, enough for a 32-bit value.
            ReDim ByteLoc_Buf(3)

            Dim RandGen As New System.Security.Cryptography.RNGCryptoServiceProvider
            RandGen.GetBytes(ByteLoc_Buf)

            Dim ClsLoc_Data As New CYRIBEX_DataHeaderMake
            ' As in GetRandNo16, the return variable is handed to the helper together with the
            ' random bytes from offset 0.
            ClsLoc_Data.SetBigEndianByteToUInt32DataBuff(ByteLoc_Buf, GetRandNo, 0)

        Catch ex As Exception
            'システムエラーが発生しました。
        End Try

    End Function

    ''' <summary>暗号化する</summary>
    ''' <param name="IntVal_No">プロパティ保存用構造体のメンバー№</param>
    ''' <param name="StrVal_StdKey">標準鍵情報</param>
    ''' <param name="StrVal_SourceData">変換するデータ</param>
    ''' <returns>暗号化データ</returns>
    Private Function GetCryptoData(ByVal IntVal_No As UInt32,
                          ByVal StrVal_StdKey As String,
                          ByVal StrVal_SourceData As String) As String

        ' Stays Nothing for a Nothing or empty source, and is reset to Nothing on any exception,
        ' so both cases return Nothing rather than Base64 text.
        Dim ByteLoc_Buf() As Byte = Nothing

        Try

            ' The whole pipeline runs only for non-empty input: UTF-8 bytes, then byte
            ' substitution, then TripleDES, then Base64.
            If String.IsNullOrEmpty(StrVal_SourceData) = False Then

                ByteLoc_Buf = System.Text.Encoding.UTF8.GetBytes(StrVal_SourceData)

                For IntLoc_Cn As Integer = 0 To ByteLoc_Buf.Length - 1
                    ' Substitutes each byte through the _C table, so the table must already be
                    ' filled before this method is called.
                    ByteLoc_Buf(IntLoc_Cn) = ByteCls_Code_C(ByteLoc_Buf(IntLoc_Cn))
                Next

                ' Substring throws when the key has fewer than 16 characters, and the catch then
                ' makes the method return Nothing. The 16 ASCII bytes give a two-part TripleDES
                ' key.
                Dim StrLoc_Key As String = StrVal_StdKey.Substring(0, 16)
                ' The IV is the first 8 characters of the same key string, which matches
                ' TripleDES's 8-byte block size.
                Dim StrLoc_IV As String = StrVal_StdKey.Substring(0, 8)

                Dim ByteLoc_Key() As Byte = System.Text.Encoding.ASCII.GetBytes(StrLoc_Key)
                Dim ByteLoc_IV() As Byte = System.Text.Encoding.ASCII.GetBytes(StrLoc_IV)

                ' Key and IV are also passed to CreateEncryptor. The provider's defaults of CBC
                ' mode and PKCS7 padding apply, and GetCompoundData must use the same settings to
                ' decrypt.
                Dim DES As Security.Cryptography.TripleDESCryptoServiceProvider = New Security.Cryptography.TripleDESCryptoServiceProvider

                DES.Key = ByteLoc_Key
                DES.IV = ByteLoc_IV

                '文字配列を暗号化する
                Using msLoc_Enc As New System.IO.MemoryStream()
                    Using csLoc_Enc As New Security.Cryptography.CryptoStream(msLoc_Enc,
                                                                              DES.CreateEncryptor(ByteLoc_Key, ByteLoc_IV),
                                                                              Security.Cryptography.CryptoStreamMode.Write)
                        csLoc_Enc.Write(ByteLoc_Buf, 0, ByteLoc_Buf.Length)
                        ' Closing the CryptoStream writes the final padded block. Without it,
                        ' ToArray would miss the last block of ciphertext.
                        csLoc_Enc.Close()

                        ' MemoryStream.ToArray still works after the stream is closed, so the full
                        ' ciphertext is read after the CryptoStream closes it. PKCS7 output is
                        ' always a whole number of 8-byte blocks: 5 input bytes become 8, and 8
                        ' input bytes become 16.
                        ByteLoc_Buf = msLoc_Enc.ToArray()
                        msLoc_Enc.Close()

                    End Using
                End Using
            End If

        Catch ex As Exception
            'システムエラーが発生しました。
            ByteLoc_Buf = Nothing
        End Try

        ' Eight ciphertext bytes encode as 12 Base64 characters, for example.
        If ByteLoc_Buf Is Nothing Then
            Return Nothing
        Else
            'Base64文字列に変換する
            Return System.Convert.ToBase64String(ByteLoc_Buf)
        End If

    End Function

    ''' <summary>暗号解読する</summary>
    ''' <param name="StrVal_StdKey">標準鍵情報</param>
    ''' <param name="StrVal_SourceData">変換するデータ</param>
    ''' <returns>復号化データ</returns>
    Private Function GetCompoundData(ByVal StrVal_StdKey As String,
                                     ByVal StrVal_SourceData As String) As String

        ' Returns Nothing for a Nothing source, and for any failure such as invalid Base64, a
        ' short key, or a padding error from the decryptor.
        GetCompoundData = Nothing

        Try

            ' Only Nothing is skipped here. An empty string goes on to the Base64 and decryption
            ' steps.
            If StrVal_SourceData Is Nothing Then
            Else

                ' Input that is not valid Base64 throws here, and the catch turns that into a
                ' Nothing result.
                Dim ByteLoc_Buf() As Byte = Convert.FromBase64String(StrVal_SourceData)

                '文字列を暗号解除する
                Dim StrLoc_Key As String = StrVal_StdKey
                ' Keys of 16 characters or more are cut to their first 16 characters. Shorter keys
                ' are kept whole and padded below.
                If String.IsNullOrEmpty(StrLoc_Key) = False Then
                    If StrLoc_Key.Length >= 16 Then
                        StrLoc_Key = StrVal_StdKey.Substring(0, 16)
                    End If
                End If
                ' A key shorter than 8 characters makes this Substring throw, so decryption then
                ' returns Nothing.
                Dim StrLoc_IV As String = StrVal_StdKey.Substring(0, 8)

                Dim ByteLoc_Key() As Byte = System.Text.Encoding.ASCII.GetBytes(StrLoc_Key)

                ' Pads short keys with zero bytes up to 16. For example, a 10-character key
                ' becomes its 10 ASCII bytes followed by 6 zeros. Keys of 16 characters or more
                ' give exactly 16 bytes, matching GetCryptoData.
                If ByteLoc_Key.Length < 16 Then ReDim Preserve ByteLoc_Key(15)
                Dim ByteLoc_IV() As Byte = System.Text.Encoding.ASCII.GetBytes(StrLoc_IV)

                Dim DES As Security.Cryptography.TripleDESCryptoServiceProvider = New Security.Cryptography.TripleDESCryptoServiceProvider

                DES.Key = ByteLoc_Key
                DES.IV = ByteLoc_IV

                '暗号を複合するためにいったんMemoryStreamオブジェクトに書き込む
                Using msLoc_Dec As New System.IO.MemoryStream
                    Using csLoc_Dec As New Security.Cryptography.CryptoStream(msLoc_Dec,
                                                                              DES.CreateDecryptor(ByteLoc_Key,
                                                                                                  ByteLoc_IV),
                                                                              Security.Cryptography.CryptoStreamMode.Write)

                        csLoc_Dec.Write(ByteLoc_Buf, 0, ByteLoc_Buf.Length)
                        ' Closing the stream processes the final block and removes the PKCS7
                        ' padding. A wrong key or altered data usually throws here instead of
                        ' producing output.
                        csLoc_Dec.Close()

                        ByteLoc_Buf = msLoc_Dec.ToArray()
                        msLoc_Dec.Close()

                    End Using
                End Using


                For IntLoc_Cn As Integer = 0 To ByteLoc_Buf.Length - 1
                    ' Reverses the substitution from GetCryptoData, one byte at a time, through
                    ' the _D table.
                    ByteLoc_Buf(IntLoc_Cn) = ByteCls_Code_D(ByteLoc_Buf(IntLoc_Cn))
                Next

                ' Decodes the restored bytes as UTF-8, matching the encoding GetCryptoData used.
                Dim StrLoc_String As String = System.Text.Encoding.UTF8.GetString(ByteLoc_Buf)

                GetCompoundData = StrLoc_String

            End If

        Catch ex As Exception
            'システムエラーが発生しました。
        End Try

    End Function

#End Region

#Region "その他"

    ''' <summary>
    ''' Returns Nothing when no folder can be chosen, or when any step such as creating the folder
    ''' or deleting the old file throws.
    ''' </summary>
    Public Function GetCsvFileName() As IO.FileInfo
        GetCsvFileName = Nothing

        Try

            Dim StrLoc_Folder As String = Nothing

            ' The folder comes from the shared settings: the desktop, My Documents, or a
            ' user-chosen path. Any other setting leaves the folder Nothing, and the method
            ' returns Nothing.
            Select Case ClsPub_PgInfo.Int_CreateCsvFolder

                Case CYRIBEXCreateCsvFolder.Desktop
                    StrLoc_Folder = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)

                Case CYRIBEXCreateCsvFolder.MyDocument
                    StrLoc_Folder = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

                Case CYRIBEXCreateCsvFolder.SelectFolder
                    StrLoc_Folder = ClsPub_PgInfo.Str_CreateCsvFolder

            End Select

            ' An empty user-chosen folder setting also ends here with Nothing.
            If String.IsNullOrEmpty(StrLoc_Folder) = False Then

                Dim DriLoc_Folder As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(StrLoc_Folder)
                ' Missing folders are created, and DriLoc_Folder is replaced by the DirectoryInfo
                ' that CreateDirectory returns.
                If DriLoc_Folder.Exists = False Then
                    'フォルダーがなければ作成
                    DriLoc_Folder = System.IO.Directory.CreateDirectory(DriLoc_Folder.FullName)
                End If

                If DriLoc_Folder.Exists = True Then

                    Dim StrLoc_FileName As String = ClsPub_PgInfo.Str_CreateCsvFileName
                    If String.IsNullOrEmpty(StrLoc_FileName) = False Then
                        ' Only the text after the last dot is dropped, so "report.v1.txt" becomes
                        ' "report.v1". A name with a dot but no real extension loses its last part
                        ' as well.
                        Dim IntLoc_Start As Integer = StrLoc_FileName.LastIndexOf("."c)
                        If IntLoc_Start <> -1 Then
                            '拡張子ありの場合は、拡張子なしにする
                            StrLoc_FileName = StrLoc_FileName.Substring(0, IntLoc_Start)
                        End If
                    End If
                    ' The .csv extension is always appended. An empty or Nothing file name setting
                    ' yields the bare name ".csv".
                    StrLoc_FileName = StrLoc_FileName & ".csv"

                    Dim FileLoc_File As System.IO.FileInfo =
                        New System.IO.FileInfo(DriLoc_Folder.FullName & System.IO.Path.DirectorySeparatorChar & StrLoc_FileName)

                    ' An existing file of that name is deleted, so the caller always starts with a
                    ' new file at the returned path.
                    If FileLoc_File.Exists = True Then
                        FileLoc_File.Delete()
                    End If

                    ' The returned FileInfo names a file that does not exist yet.
                    GetCsvFileName = FileLoc_File

                End If

            End If

        Catch ex As Exception
            'システムエラーが発生しました。
        End Try

    End Function

    ''' <summary>CSVで出力する項目を取得する</summary>
    ''' <returns>CSVで出力する項目</returns>
    Public Function GetCsvOutItem() As CYRIBEX_Csv_Out_Kind()
        ' Returns Nothing when there is no item list, or when an exception is raised while
        ' building the result.
        GetCsvOutItem = Nothing

        Try

            Dim StrLoc_Buf() As String = Nothing

            Dim IntLoc_Cn As Integer = 0
            Dim IntLoc_Cn2 As Integer = 0
            Dim IntLoc_Kind As Integer = -1
            Dim BlnLoc_Select As Boolean = False

            With ClsPub_PgInfo
            End With

            ' Nothing in the shown code assigns StrLoc_Buf before this test.
            If StrLoc_Buf Is Nothing Then
            Else

                ' The entries are sorted first, so the order of the returned items follows the
                ' order of the sorted strings.
                SortString(StrLoc_Buf, False)

                For IntLoc_Cn = 0 To StrLoc_Buf.Length - 1

                    ' The result array grows by one element on each pass, so its length equals the
                    ' number of entries.
                    ReDim Preserve GetCsvOutItem(IntLoc_Cn)

                    ' The last three characters of each entry are read as a number and cast to the
                    ' item kind. For example, an entry ending in "005" becomes kind 5. A
                    ' non-numeric ending throws, and the whole method then returns Nothing.
                    GetCsvOutItem(IntLoc_Cn) = CType(Convert.ToInt32(Right(StrLoc_Buf(IntLoc_Cn), 3)), CYRIBEX_Csv_Out_Kind)

                Next

            End If

        Catch ex As Exception
            'システムエラーが発生しました。
        End Try

    End Function

    ''' <summary>CSVで出力する項目を文字列に変換する</summary>
    ''' <param name="IntVal_OutItem">CSVで出力する項目</param>
    ''' <returns>CSVで出力する項目の文字列が入った配列、null=エラー発生</returns>
    Public Function GetCsvOutItemName(ByVal IntVal_OutItem() As CYRIBEX_Csv_Out_Kind,
                                      ByVal IntVal_RunKind As CYRIBEX_Run_Kind) As String()
        ' Returns Nothing for a Nothing input array, or for any exception. An empty input gives an
        ' empty array, because the upper bound is then -1.
        GetCsvOutItemName = Nothing

        Try

            Dim StrLoc_Out(IntVal_OutItem.Length - 1) As String

            For IntLoc_Cn As Integer = 0 To IntVal_OutItem.Length - 1

                Dim StrLoc_Item As String = Nothing

                Select Case IntVal_OutItem(IntLoc_Cn)

                    Case CYRIBEX_Csv_Out_Kind.EqualFileNo
                        ' The number column's header depends on the run kind: runs of the
                        ' equal-file kind get the equal-file-number label, and every other run
                        ' gets "№".
                        Select Case IntVal_RunKind
                            Case CYRIBEX_Run_Kind.Run_EqualFile
                                StrLoc_Item = "同一ファイル番号"
                            Case Else
                                StrLoc_Item = "№"
                        End Select

                    Case CYRIBEX_Csv_Out_Kind.FullPath
                        StrLoc_Item = "フルパス名"

                    Case CYRIBEX_Csv_Out_Kind.FileNameAndExtension
                        StrLoc_Item = "ファイル名+拡張子"

                    Case CYRIBEX_Csv_Out_Kind.FileName
                        StrLoc_Item = "ファイル名"

                    Case CYRIBEX_Csv_Out_Kind.FolderName
                        StrLoc_Item = "フォルダー名"

                    Case CYRIBEX_Csv_Out_Kind.Extension
                        StrLoc_Item = "拡張子"

                    Case CYRIBEX_Csv_Out_Kind.LastWriteDate
                        StrLoc_Item = "最終更新日"

                    Case CYRIBEX_Csv_Out_Kind.CreateDate
                        StrLoc_Item = "作成日"

                    Case CYRIBEX_Csv_Out_Kind.LastAccessDate
                        StrLoc_Item = "最終アクセス日"

                    Case CYRIBEX_Csv_Out_Kind.FileSize
                        StrLoc_Item = "ファイルサイズ"

                    Case CYRIBEX_Csv_Out_Kind.CompressionFileSize
                        StrLoc_Item = "圧縮ファイルサイズ"

                    Case CYRIBEX_Csv_Out_Kind.ReadOnlyAttributes
                        StrLoc_Item = "読み込み専用属性"

                    Case CYRIBEX_Csv_Out_Kind.HiddenAttributes
                        StrLoc_Item = "隠しファイル属性"

                    Case CYRIBEX_Csv_Out_Kind.CompressedAttributes
                        StrLoc_Item = "圧縮ファイル属性"

                    Case CYRIBEX_Csv_Out_Kind.ArchiveAttributes
                        StrLoc_Item = "アーカイブ属性"

                    Case CYRIBEX_Csv_Out_Kind.RightToAccess
                        StrLoc_Item = "アクセス権"

                    Case CYRIBEX_Csv_Out_Kind.OneLineString
                        StrLoc_Item = "1行の文字列"

                End Select

                ' A kind with no matching Case leaves Nothing at that position, so the output
                ' always has the same length and order as the input.
                StrLoc_Out(IntLoc_Cn) = StrLoc_Item

            Next

            GetCsvOutItemName = StrLoc_Out

        Catch ex As Exception
            'システムエラーが発生しました。
        End Try

    End Function

    ''' <summary>ファイルのアクセス権を取得する</summary>
    ''' <param name="StrVal_PathName">ファイル名（フルパス）</param>
    ''' <returns>string()=ファイルのアクセス権、Nothing=なし</returns>
    Public Function GetFileAccessInfo(ByVal StrVal_PathName As String) As String()
        ' Builds one text line per access entry. The result array is assigned after the Try, so if
        ' an exception is raised midway, the lines built so far are still returned.
        GetFileAccessInfo = Nothing
        Dim StrRet_Data() As String = Nothing   '戻り値

        Try

            Dim IntLoc_Cn As Integer = 0

            Using ClsLoc_Share As New Main_ShareList

                Dim ClsLoc_One As Main_ShareList.ShareListInfo = Nothing
                Dim StrLoc_Access As String = Nothing
                ' GetLmshareAccess reports through its ByRef arguments: a share information object
                ' and an access text.
                If ClsLoc_Share.GetLmshareAccess(StrVal_PathName,
                                                 ClsLoc_One,
                                                 StrLoc_Access) = True Then

                    ' No lines are added when the call succeeds but returns a non-empty access
                    ' text, so that case returns Nothing.
                    If String.IsNullOrEmpty(StrLoc_Access) = True Then
                        ' With no share information object, the result is the single placeholder
                        ' "-".
                        If ClsLoc_One Is Nothing Then
                            ReDim Preserve StrRet_Data(IntLoc_Cn)
                            StrRet_Data(IntLoc_Cn) = "-"
                            IntLoc_Cn = IntLoc_Cn + 1
                        Else

                            ' A share with no access entries gives the single line meaning no
                            ' access rights.
                            If ClsLoc_One.AccessInfo Is Nothing Then
                                ReDim Preserve StrRet_Data(IntLoc_Cn)
                                StrRet_Data(IntLoc_Cn) = "アクセス権なし(なし)"
                                IntLoc_Cn = IntLoc_Cn + 1
                            Else

                                With ClsLoc_One
                                    ' One line is added per access entry, in the order the entries
                                    ' are stored.
                                    For IntLoc_Cn2 As Integer = 0 To ClsLoc_One.AccessInfo.Length - 1

                                        StrLoc_Access = Nothing

                                        With .AccessInfo(IntLoc_Cn2)

                                            If String.IsNullOrEmpty(.AccountName) = True Then
                                                StrLoc_Access = StrLoc_Access & .AccessInfoName & ":" & .DomainName
                                            ElseIf String.IsNullOrEmpty(.DomainName) = True Then
                                                StrLoc_Access = StrLoc_Access & .AccessInfoName & ":" & .AccountName
                                            Else
                                                StrLoc_Access = StrLoc_Access & .AccessInfoName & ":" & .DomainName & System.IO.Path.DirectorySeparatorChar & .AccountName
                                            End If

                                        End With

                                        ReDim Preserve StrRet_Data(IntLoc_Cn)
                                        StrRet_Data(IntLoc_Cn) = StrLoc_Access
                                        IntLoc_Cn = IntLoc_Cn + 1
                                    Next

                                End With

                            End If

                        End If
                    End If

                Else
                    ' When GetLmshareAccess returns False, the result is the single placeholder
                    ' "-".
                    ReDim Preserve StrRet_Data(IntLoc_Cn)
                    StrRet_Data(IntLoc_Cn) = "-"
                    IntLoc_Cn = IntLoc_Cn + 1
                End If

            End Using

        Catch ex As Exception
            'システムエラーが発生しました。
        End Try
        GetFileAccessInfo = StrRet_Data

    End Function

    ''' <summary>拡張子リストを取得する</summary>
    ''' <param name="StrVal_Extension">拡張子</param>
    ''' <param name="BlnRef_Ok">拡張子リストの可不可情報（True=処理する、False=処理しない）</param>
    ''' <param name="StrRef_ExtensionList">拡張子リスト</param>
    ''' <returns>True=完了、False=エラー発生</returns>
    Public Function GetExtensionList(ByVal StrVal_Extension As String,
                                     ByRef BlnRef_Ok() As Boolean,
                                     ByRef StrRef_ExtensionList() As String) As Boolean
        ' Becomes True as soon as one entry is stored, so True means at least one usable extension
        ' was found.
        GetExtensionList = False

        Dim BlnLoc_Ok() As Boolean = Nothing
        Dim StrLoc_Extension() As String = Nothing
        Dim IntLoc_Point As Integer = 0

        Try

            ' Nothing, empty, or whitespace-only input stores no entries. Both output arrays then
            ' come back Nothing through the Finally block.
            If String.IsNullOrEmpty(StrVal_Extension) = True Then
            Else

                Dim StrLoc_ExtensionList As String = StrVal_Extension.Trim

                If String.IsNullOrEmpty(StrLoc_ExtensionList) = True OrElse
                   StrLoc_ExtensionList.Length = 0 Then
                Else

                    ' The input is a "|"-separated list of "flag:extension" pairs, for example
                    ' "1:txt| 0:log |bad".
                    Dim StrLoc_Item() As String = Split(StrLoc_ExtensionList, "|")
                    If StrLoc_Item Is Nothing Then
                    Else

                        For IntLoc_Cn As Integer = 0 To StrLoc_Item.Length - 1

                            ' Each item has its own Try, so an item that throws is skipped and the
                            ' remaining items are still parsed.
                            Try
                                If String.IsNullOrEmpty(StrLoc_Item(IntLoc_Cn)) = True Then
                                    Continue For
                                End If

                                StrLoc_Item(IntLoc_Cn) = StrLoc_Item(IntLoc_Cn).Trim
                                If String.IsNullOrEmpty(StrLoc_Item(IntLoc_Cn)) = True OrElse
                                   StrLoc_Item(IntLoc_Cn).Length = 0 Then
                                    Continue For
                                End If

                                Dim StrLoc_ExtensionValue() As String = Split(StrLoc_Item(IntLoc_Cn), ":")
                                If StrLoc_ExtensionValue Is Nothing Then
                                    Continue For
                                End If

                                ' Forces exactly two parts. "bad" becomes {"bad", Nothing} and is
                                ' skipped by the next check. "1:a:b" is cut to {"1", "a"}, so any
                                ' text after a second colon is dropped.
                                ReDim Preserve StrLoc_ExtensionValue(1)
                                If String.IsNullOrEmpty(StrLoc_ExtensionValue(1)) = True OrElse
                                   StrLoc_ExtensionValue(1).Trim.Length = 0 Then
                                    Continue For
                                End If

                                ReDim Preserve BlnLoc_Ok(IntLoc_Point)
                                ReDim Preserve StrLoc_Extension(IntLoc_Point)

                                ' The flag part is converted by IsBool. The extension is stored as
                                ' split, without a Trim, so in "1: txt" the stored value keeps its
                                ' leading space.
                                BlnLoc_Ok(IntLoc_Point) = IsBool(StrLoc_ExtensionValue(0))
                                StrLoc_Extension(IntLoc_Point) = StrLoc_ExtensionValue(1)

                                ' The two arrays grow together at IntLoc_Point, so the flag at
                                ' each index always belongs to the extension at the same index.
                                GetExtensionList = True

                                IntLoc_Point = IntLoc_Point + 1

                            Catch ex As Exception
                                'システムエラーが発生しました。
                            End Try

                        Next

                    End If

                End If

            End If

        Catch ex As Exception
            'システムエラーが発生しました。
        Finally
            ' Runs on success and on failure alike, so the caller always receives the entries
            ' parsed so far, or Nothing for both arrays when none were parsed.
            BlnRef_Ok = BlnLoc_Ok
            StrRef_ExtensionList = StrLoc_Extension
        End Try

    End Function

#End Region

End Class
