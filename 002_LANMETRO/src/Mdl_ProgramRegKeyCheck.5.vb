Option Strict Off
Option Explicit On
Imports System.Security.AccessControl
Imports System.Runtime.InteropServices

#Disable Warning IDE1006 ' 命名スタイル
Partial Module Mdl_ProgramRegKeyCheck

#If False Then
    Private Const FILE_ATTRIBUTE_DIRECTORY As Integer = &H10
#End If

    '''<summary>
    '''Fnc_IniRegKeyCheckDummy02:Iniファイルのレジストリキー確認メソッ
    '''</summary>
    '''<param name="DateRef_Date">日付</param>
    '''<param name="IntRef_ProgramSerialNo">プログラムシリアルナンバー</param>
    '''<param name="ClsRef_R_FileList">プロジェクトリスト</param>
    '''<returns>DateTime</returns>
    '''<decription></decription>
    Public Function Fnc_IniRegKeyCheckDummy02(ByRef DateRef_Date As DateTime, ByRef IntRef_ProgramSerialNo As Integer, ByRef ClsRef_R_FileList As ArrayList) As DateTime
        ' Exceptions are swallowed, so the result is the last date assigned before the failure.
        Fnc_IniRegKeyCheckDummy02 = Nothing
        ' The helper object is created before the Try so that the Finally block can dispose it on
        ' every exit path, including after an exception.
        Dim ClsLocal_CYRIBEXFile As New CYRIBEXFile
        ' Any exception in this block is caught and ignored. The function then returns whatever
        ' date it had last assigned to its result.
        Try
            Dim StrLocal_Path As String
            Dim StrLocal_Section As String
            Dim StrLocal_EntryName As String
            Dim StrLocal_Value As String
            Dim StrLocal_Serial As String
            Dim StrLocal_MyAppFolder As String
            Dim StrLocal_MyProgramFolder As String
            ' These strings start unset. They are filled only by the helper calls below.
            Dim StrLocal_MyRunName As String

            '********************************************
            IntPub_RegKeyCheckValue_2 = 0

            '****日付移行
            Fnc_IniRegKeyCheckDummy02 = DateRef_Date

            '****パス、プログラムフォルダ名、実行ファイル名取得
            Fnc_GetAppAndProgramFloderName(StrLocal_MyAppFolder, StrLocal_MyProgramFolder, StrLocal_MyRunName)

            '****パスのチェック
            StrLocal_Serial = IntRef_ProgramSerialNo
            ' The Integer serial has just been turned into its decimal text. Its length is the
            ' number of digits, plus one for a minus sign, so 1234 gives 4.
            Dim IntLocal_Len As Integer = Len(StrLocal_Serial)
            ' A non-zero Integer counts as True here, so this branch runs whenever the serial text
            ' has at least one character.
            If IntLocal_Len Then
                'シリアルナンバーの先頭の件数を求める
                Dim StrLocal_Temp As String = Left(StrLocal_Serial, IntLocal_Len - 1)
                ' A one-digit serial leaves an empty prefix, which is not numeric. Then nothing is
                ' read, the result stays DateRef_Date, and IntPub_RegKeyCheckValue_2 stays 0.
                If IsNumeric(StrLocal_Temp) Then
                    'シリアルナンバー→数値変換
                    StrLocal_Serial = CInt(StrLocal_Temp) + CInt(Right(StrLocal_Serial, 1))
                    ' Worked example: for serial 1234, the prefix 123 plus the last digit 4 gives
                    ' 127. The text "127" ends in 7, which is odd, so the two-day branch runs. For
                    ' serial 1235, 123 + 5 gives 128, which is even, so the one-day branch runs.
                    If CInt(Right(StrLocal_Serial, 1)) Mod 2 = 0 Then
1:                      'ファイルパス
                        ' The module-level INI name takes priority when set. Otherwise the path is
                        ' the program folder, a separator, the run name from
                        ' Fnc_GetAppAndProgramFloderName, and ".INI".
                        If String.IsNullOrEmpty(StrMdl_MyIniName) Then
                            StrLocal_Path = ClsLocal_CYRIBEXFile.GetMyPath & System.IO.Path.DirectorySeparatorChar & StrLocal_MyRunName & ".INI"
                        Else
                            StrLocal_Path = StrMdl_MyIniName
                        End If
                        StrLocal_Section = "Key"
                        StrLocal_EntryName = "DATAKey1"
                        ' This reads entry DATAKey1 of section Key. The test below treats a value
                        ' that is still empty or unset after this call as a missing key.
                        ClsLocal_CYRIBEXFile.GetProfileStr(StrLocal_Path, StrLocal_Section, StrLocal_EntryName, StrLocal_Value)

                        'StrLocal_ValueがNullのときエラー
                        If String.IsNullOrEmpty(StrLocal_Value) Then
                            ' The key is missing, so the returned date stays equal to the input
                            ' date, and the caller reads that as "not shifted".
                            IntPub_RegKeyCheckValue_2 = 1
                        Else
                            ' Result code 2 records that the key entry was found. Only in this
                            ' case does the returned date move away from DateRef_Date.
                            IntPub_RegKeyCheckValue_2 = 2
                            '****日付取得
                            Fnc_IniRegKeyCheckDummy02 = DateAdd(DateInterval.Day, -1, DateRef_Date)

                        End If
                    Else
2:                      'ファイルパス
                        ' This branch builds the same path and reads the same entry as the even
                        ' branch. It differs only in subtracting two days instead of one.
                        If String.IsNullOrEmpty(StrMdl_MyIniName) Then
                            StrLocal_Path = ClsLocal_CYRIBEXFile.GetMyPath & System.IO.Path.DirectorySeparatorChar & StrLocal_MyRunName & ".INI"
                        Else
                            StrLocal_Path = StrMdl_MyIniName
                        End If
                        StrLocal_Section = "Key"
                        StrLocal_EntryName = "DATAKey1"
                        ClsLocal_CYRIBEXFile.GetProfileStr(StrLocal_Path, StrLocal_Section, StrLocal_EntryName, StrLocal_Value)

                        'StrLocal_ValueがNullのときエラー
                        If String.IsNullOrEmpty(StrLocal_Value) Then
                            IntPub_RegKeyCheckValue_2 = 1
                        Else
                            IntPub_RegKeyCheckValue_2 = 2
                            '****日付取得
                            Fnc_IniRegKeyCheckDummy02 = DateAdd(DateInterval.Day, -2, DateRef_Date)
                        End If
                    End If
                End If
            Else

            End If

        Catch ex As Exception

        Finally
            ' Disposal sits in Finally, so it runs after a normal return, after the Exit paths,
            ' and after a swallowed exception.
            ClsLocal_CYRIBEXFile.Dispose()
            ClsLocal_CYRIBEXFile = Nothing
        End Try
    End Function

    '''<summary>
    '''Fnc_IniRegKeyCheckDummy01:Iniファイルのレジストリキー確認メソッ
    '''</summary>
    '''<param name="DateRef_Date">日付</param>
    '''<param name="IntRef_ProgramSerialNo">プログラムシリアルナンバー</param>
    '''<param name="ClsRef_R_FileList">プロジェクトリスト</param>
    '''<returns>DateTime</returns>
    '''<decription></decription>
    Public Function Fnc_IniRegKeyCheckDummy01(ByRef DateRef_Date As DateTime, ByRef IntRef_ProgramSerialNo As Integer, ByRef ClsRef_R_FileList As ArrayList) As DateTime
        ' The start value is replaced almost at once by the day-before date. From then on, every
        ' exit returns a date one day before DateRef_Date unless DateAdd itself fails.
        Fnc_IniRegKeyCheckDummy01 = Nothing
        ' This flag makes the file-closing part of Finally run only once for this call.
        Dim BlnLocal_SafeFileHandleDispose As Boolean = False
        Dim DateLocal_FRT_Date As DateTime
        ' A file number of 0 means no file is open. The Finally block relies on this to decide
        ' whether FileClose is needed.
        Dim IntLocal_FileNo As Short = 0
        ' The helper is created outside the Try, so Finally can dispose it on every exit path.
        Dim ClsLocal_CYRIBEXFile As New CYRIBEXFile
        Try
            Dim StrLocal_CheckFolderPath As String
            Dim IntLocal_ProgramSerialNo As Integer
            Dim StrLocal_FolderPath01 As String = Nothing
            Dim StrLocal_FolderPath02 As String
            Dim StrLocal_FolderPath03 As String
            Dim StrLocal_FileName As String
            Dim BytLocal_FileData() As Byte = Nothing
            Dim StrLocal_MyRunName As String
            Dim BytLocal_RegDate As Byte

            '****前日にする
            Fnc_IniRegKeyCheckDummy01 = DateAdd(DateInterval.Day, -1, DateRef_Date)

            ' When this check fails, no licence file is read, and the result code is 4.
            If GetFRTDateOrTime(3, DateLocal_FRT_Date) = False Then
                '時間が変更されていた場合、一番最後の時間より前だったらプログラム停止
                IntPub_RegKeyCheckValue_1 = 4
                '****レジストリキー登録できない
                Exit Function
            Else

            End If

10:         IntLocal_FileNo = 0
            BlnLocal_SafeFileHandleDispose = False

            ' This leaves a one-element array, so index 0 is the only valid index into
            ' BytLocal_FileData.
            ReDim BytLocal_FileData(0)

            ' In single-key mode, the name is always the executable's path with a DAT extension.
            ' Otherwise the licence file name in the program folder is used when one is set. This
            ' default is overwritten inside the loop by each list entry whose DAT file exists.
            If BlnMdl_SingleProgramKey = True Then
                StrLocal_FileName = ClsLocal_CYRIBEXFile.GetMyFullPathAndChengeExtension("DAT")
            Else
                If String.IsNullOrEmpty(StrPub_LicenseFileName) = False Then
                    StrLocal_FileName = ClsLocal_CYRIBEXFile.GetMyPath & System.IO.Path.DirectorySeparatorChar & StrPub_LicenseFileName & ".DAT"

                Else
                    StrLocal_FileName = ClsLocal_CYRIBEXFile.GetMyFullPathAndChengeExtension("DAT")

                End If
            End If

            Dim IntLocal_LoopCount As Integer
            ' An empty list skips the loop. The result is then one day before DateRef_Date, and
            ' IntPub_RegKeyCheckValue_1 keeps whatever value the caller left in it.
            For IntLocal_LoopCount = 0 To ClsRef_R_FileList.Count - 1

                ' Each list item must be a CYRIBEX_R_LIST_INFO. Any other type makes CType throw,
                ' and the Catch block then swallows the error.
                With CType(ClsRef_R_FileList.Item(IntLocal_LoopCount), CYRIBEX_R_LIST_INFO)
                    ' Entries whose DAT file does not exist are passed over without changing the
                    ' result code.
                    If ClsLocal_CYRIBEXFile.IsFile(.StrCls_DAT_File) Then
                        StrLocal_FileName = .StrCls_DAT_File

                        '****ディスクリプタ取得
                        IntLocal_FileNo = FreeFile()

                        ' FileSystem positions are 1-based, and FileGet fills all 17 bytes of the
                        ' array, because an array declared (16) holds 17 elements.
                        Microsoft.VisualBasic.FileSystem.FileOpen(IntLocal_FileNo, StrLocal_FileName, OpenMode.Binary,
                                                                        OpenAccess.Read, OpenShare.Shared)

                        'ポジション(1065)まで移動
                        Microsoft.VisualBasic.FileSystem.Seek(IntLocal_FileNo, 1065)

                        'ポジション(1065)からファイルを読み込む
                        'BytLocal_ReadDataに格納する
                        Dim BytLocal_ReadData(16) As Byte
                        ' With Seek at 1065 and 17 elements, this reads file bytes 1065 through
                        ' 1081. If the file is shorter, FileGet throws before FileClose runs.
                        Microsoft.VisualBasic.FileSystem.FileGet(IntLocal_FileNo, BytLocal_ReadData)

                        ' The file is closed right after the read, so no handle stays open during
                        ' the folder checks below.
                        Microsoft.VisualBasic.FileSystem.FileClose(IntLocal_FileNo)
                        ' Resetting the number to 0 tells the Finally block that the file is
                        ' already closed.
                        IntLocal_FileNo = 0

                        '****パス、プログラムフォルダ名、実行ファイル名取得
                        Call Fnc_GetAppAndProgramFloderName(StrLocal_FolderPath02, StrLocal_FolderPath03, StrLocal_MyRunName)

                        ' This copy of the serial is overwritten further down by the loader-value
                        ' difference before it is used.
                        IntLocal_ProgramSerialNo = IntRef_ProgramSerialNo

                        '****パスのチェック
                        StrLocal_FolderPath01 = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
                        ' The folder is tried in this order: the common application data folder,
                        ' then the user's application data folder, then the program's own folder.
                        ' For example, with a common folder of C:\ProgramData, the check path is
                        ' C:\ProgramData, then the program folder name, then the program subfolder
                        ' name, joined by separators.
                        If String.IsNullOrEmpty(StrLocal_FolderPath01) Then
                            StrLocal_FolderPath01 = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                            If String.IsNullOrEmpty(StrLocal_FolderPath01) Then
                                ' This last fallback builds on the executable folder, so the check
                                ' path is nested under the program's own directory.
                                StrLocal_CheckFolderPath = ClsLocal_CYRIBEXFile.GetMyPath & System.IO.Path.DirectorySeparatorChar & StrLocal_FolderPath02 & System.IO.Path.DirectorySeparatorChar & StrLocal_FolderPath03
                            Else
                                StrLocal_CheckFolderPath = StrLocal_FolderPath01.Trim & System.IO.Path.DirectorySeparatorChar & StrLocal_FolderPath02 & System.IO.Path.DirectorySeparatorChar & StrLocal_FolderPath03
                            End If
                        Else
                            StrLocal_CheckFolderPath = StrLocal_FolderPath01.Trim & System.IO.Path.DirectorySeparatorChar & StrLocal_FolderPath02 & System.IO.Path.DirectorySeparatorChar & StrLocal_FolderPath03
                        End If

                        '****レジストリキー登録できない
                        IntPub_RegKeyCheckValue_1 = 4

                        ' When the check folder is missing, the loop ends with result code 4 set
                        ' just above, and the function returns the day-before date.
                        If ClsLocal_CYRIBEXFile.IsFolder(StrLocal_CheckFolderPath) = False Then
                            Exit For
                        End If

                        '***差異が「1」の時、レジストリキーは正しい
                        IntLocal_ProgramSerialNo = (IntPub_PgLoaderSetNoValue_01 - IntPub_PgLoaderSetNoValue_02 + 1)
                        ' Worked example: 5 - 3 + 1 gives 3, which becomes -3. A difference that
                        ' gives 0 or a negative number is kept as it is, so the value here is
                        ' always 0 or less.
                        If IntLocal_ProgramSerialNo >= 1 Then
                            IntLocal_ProgramSerialNo = IntLocal_ProgramSerialNo * -1
                        End If

                        BytLocal_RegDate = BytLocal_FileData(IntLocal_ProgramSerialNo)

                        '****前日にする
                        Fnc_IniRegKeyCheckDummy01 = DateAdd(DateInterval.Day, -1, DateRef_Date)

                    Else

                    End If
                End With
            Next

            ' This exit still passes through Finally, so the file number check and disposal run
            ' before the day-before date is returned.
            Exit Function

        Catch excpt As Exception

        Finally
            ' The flag keeps this cleanup from running twice within the same call.
            If BlnLocal_SafeFileHandleDispose = False Then
                BlnLocal_SafeFileHandleDispose = True

                ' This closes the file only if an exception was raised between FileOpen and
                ' FileClose.
                If IntLocal_FileNo Then
                    ' A non-zero file number means FileOpen succeeded and the matching FileClose
                    ' inside the loop was not reached.
                    FileClose(IntLocal_FileNo)
                End If
                ' Resetting to 0 marks that no file number is held any longer.
                IntLocal_FileNo = 0
            End If
            ' The helper is disposed after the file cleanup, whether the loop finished, exited
            ' early, or threw.
            ClsLocal_CYRIBEXFile.Dispose()
            ClsLocal_CYRIBEXFile = Nothing

        End Try
    End Function

    '''<summary>
    '''レジストリキー入力フォーム表示
    '''</summary>
    '''<param name="DatePara_OkDate">レジストリキー確認用日付</param>
    '''<param name="IntRef_ProgramSerialNo">ProgramSerialNo</param>
    '''<param name="IntRef_DummyProgramSerialNo">ダミーのProgramSerialNo</param>
    '''<param name="BlnVal_AddLicense">追加ライセンスフラッグ</param>
    '''<param name="BlnVal_NotInputForm">入力フォーム表示フラッグ</param>
    '''<remarks>入力フォーム表示</remarks>
    Public Function Fnc_RegInputShow(ByRef DatePara_OkDate As DateTime, ByRef IntRef_ProgramSerialNo As Integer, ByRef IntRef_DummyProgramSerialNo As Integer, Optional BlnVal_AddLicense As Boolean = False,
                                     Optional BlnVal_NotInputForm As Boolean = False) As Boolean

        ' The list is declared outside the Try so that the Finally block can clear it even when
        ' the form setup throws.
        Dim ClsLocal_R_FileList As ArrayList = Nothing
        Try
            ' The Using block disposes the input form when the function leaves it, whether the
            ' dialog was shown or not.
            Using SFrm_RegKeyInput As New SFrm_RegKeyInput

                Dim BlnLocal_SingleProgramKeyB As Boolean
                Dim DateLocal_CheckDay As DateTime

10:             SFrm_RegKeyInput.MyTitle = StrPub_SystemName

                '****乱数の種を作る
                Randomize()

                'ダミーのProgramSerialNo
                IntPub_DummyProgramSerialNo02 = IntRef_DummyProgramSerialNo
                ' With Option Strict Off, "/" gives a Double that is rounded half-to-even into the
                ' Integer: 1234 becomes 123, 1235 becomes 124, and 1245 becomes 124.
                IntPub_DummyProgramSerialNo02 = IntPub_DummyProgramSerialNo02 / 10

                ' This is the running total of the dummy serial's decimal digits, added later to
                ' the scaled dummy serial.
                Dim IntLocal_Serial As Integer = 0
                ' Assigning the Integer to a String gives its decimal text, which the loop below
                ' reads one character at a time.
                Dim StrLocal_Serial As String = IntRef_DummyProgramSerialNo

                ' This adds up the decimal digits of the serial, so 1234 adds 10 and
                ' IntPub_DummyProgramSerialNo02 ends as 123 + 10 = 133. A negative serial makes
                ' CInt("-") throw, and the Catch then returns False.
                Do Until String.IsNullOrEmpty(StrLocal_Serial)

                    ' 一文字ずつ取得
                    Dim strLocal_Char As String = Left(StrLocal_Serial, 1)
                    ' Mid from position 2 drops the first character, so the text shrinks by one
                    ' each pass and the loop stops once it is empty.
                    StrLocal_Serial = Mid(StrLocal_Serial, 2)

                    IntLocal_Serial = IntLocal_Serial + CInt(strLocal_Char)

                Loop

                IntPub_DummyProgramSerialNo02 = IntPub_DummyProgramSerialNo02 + IntLocal_Serial

                ' The unchanged dummy serial is kept here, next to the derived value stored in
                ' IntPub_DummyProgramSerialNo02.
                IntPub_DummyProgramSerialNo01 = IntRef_DummyProgramSerialNo

                ' False is the normal start-up path, which resets the registration state. True is
                ' the add-licence path, which first checks the retry limit.
                Select Case BlnVal_AddLicense
                    Case False

                        '****FirstRunningTimeが作成されているかどうかのチェック
                        Call MakeFirstRunningTimeFile()

                        '****レジストリキーはまだです
                        IntPub_RegKeyCheckValue_1 = -1
                        ' The registration date is stored as given. The program OK date is then
                        ' set a year, a month, and a day earlier.
                        DatePub_RegkeyDate = DatePara_OkDate
                        ' This gives one day, one month and one year before the OK date. DateAdd
                        ' clamps to the month end when a day does not exist.
                        DatePub_OkProgramDate = DateAdd(DateInterval.Year, -1, DateAdd(DateInterval.Month, -1, DateAdd(DateInterval.Day, -1, DatePara_OkDate)))
                        ' Sample mode starts off on this path and is turned on only by the Dummy02
                        ' check further down.
                        BlnPub_SampleProgram = False
                        ' This value is replaced by a fresh Date.Now just before the checks run.
                        DateLocal_CheckDay = Date.Now

                    Case True

                        ' Once the retry count reaches the limit, the message is shown, and the
                        ' function returns False without opening the dialog.
                        If IntPub_RegKeyRetryMaxCount <= IntPub_RegKeyRetryCount Then

                            Call CYRIBEXMsgBox("複数回、正しくないレジストリキーが入力されましたので、レジストリキー登録はできません。" & vbCrLf & "プログラムを再起動して、再度正しいレジストリーキーを入力してください。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)

                            Exit Function
                        End If
                End Select

                '****リトライ回数最大値

                Select Case IntPub_RegKeyRetryMaxCount
                    ' A limit that is already 3 to 5 is kept, so it stays the same across calls.
                    Case 3, 4, 5

                    Case Else
                        ' Environment.TickCount turns negative after about 24.9 days of uptime,
                        ' and Mod then gives -1 to -9, which fall to Case Else and give 5. The
                        ' limit always ends in the range 3 to 5.
                        IntPub_RegKeyRetryMaxCount = Environment.TickCount Mod 10
                        ' Worked example: a TickCount of 123456 gives 6, which maps to 4, and a
                        ' TickCount ending in 1 maps to 3.
                        Select Case IntPub_RegKeyRetryMaxCount
                            Case 3, 4, 5

                            Case 0, 1, 2
                                IntPub_RegKeyRetryMaxCount = 3

                            Case 6, 7, 8
                                IntPub_RegKeyRetryMaxCount = 4

                            Case Else
                                IntPub_RegKeyRetryMaxCount = 5

                        End Select
                End Select

                ' The list is filled with one entry per DAT file found below. It is passed to the
                ' check functions and handed to the form through RList.
                ClsLocal_R_FileList = New ArrayList

                '****ライセンス情報
                Dim ClsLocal_R_Info As CYRIBEX_R_LIST_INFO
                Dim StrLocal_MyProgramFullPath As String
                Using ClsLocal_CYRIBEXFile As New CYRIBEXFile
                    ' The program folder is the base for every DAT and NAME path built in the loop
                    ' below.
                    StrLocal_MyProgramFullPath = ClsLocal_CYRIBEXFile.GetMyPath

                    BlnLocal_SingleProgramKeyB = False
                    ' The loop below puts the folder and a separator in front of each returned
                    ' entry, so the entries are used as bare file names.
                    Dim StrLocal_ProgramFiles() As String = GetFileList(StrLocal_MyProgramFullPath, FileAttribute.Normal, False, "", False, BlnLocal_SingleProgramKeyB)
                    ' Only the first matching .NAME file is read, so this sort decides which file
                    ' supplies the base program info.
                    Array.Sort(Of String)(StrLocal_ProgramFiles)

                    '****基本プログラムのライセンスファイルを取得
                    Dim StrLocal_NS = ClsLocal_CYRIBEXFile.GetMyExeName
                    ' The licence file name replaces the exe name only when single program key
                    ' mode is off.
                    If BlnMdl_SingleProgramKey = False Then
                        If String.IsNullOrEmpty(StrPub_LicenseFileName) = False Then
                            StrLocal_NS = StrPub_LicenseFileName
                        End If
                    Else

                    End If

                    ' This flag lets at most one NAME file be read into the base program info
                    ' during this loop.
                    Dim BlnLocal_LoadBasePgInfoFlg As Boolean = False

                    ' File names are tested in sorted order, so for a given prefix, whichever name
                    ' sorts first decides the base program info.
                    For IntLocal_LoopCount As Integer = 0 To StrLocal_ProgramFiles.Length - 1
                        ' The name prefix match is case-sensitive, but the extension tests below
                        ' use ToUpper, so the extension may be in any case.
                        If StrLocal_ProgramFiles(IntLocal_LoopCount).StartsWith(StrLocal_NS & ".") Then
                            ' Each matching DAT file adds one list entry. The entry pairs the DAT
                            ' path with a NAME path built from the same name through CutExName.
                            If StrLocal_ProgramFiles(IntLocal_LoopCount).ToUpper.EndsWith(".DAT") Then
                                ClsLocal_R_Info = New CYRIBEX_R_LIST_INFO
                                ClsLocal_R_Info.StrCls_DAT_File = StrLocal_MyProgramFullPath & System.IO.Path.DirectorySeparatorChar & StrLocal_ProgramFiles(IntLocal_LoopCount)
                                ClsLocal_R_Info.StrCls_NAME_File = StrLocal_MyProgramFullPath & System.IO.Path.DirectorySeparatorChar & ClsLocal_CYRIBEXFile.CutExName(StrLocal_ProgramFiles(IntLocal_LoopCount)) & ".NAME"
                                ClsLocal_R_FileList.Add(ClsLocal_R_Info)

                                '****基本プログラム情報の取得
                                BlnLocal_SingleProgramKeyB = BlnVal_AddLicense
                                If BlnLocal_SingleProgramKeyB = False Then
                                    If BlnLocal_LoadBasePgInfoFlg = False Then
                                        If ClsLocal_CYRIBEXFile.IsFile(ClsLocal_R_Info.StrCls_NAME_File) Then
                                            Using ClsLocal_CYRIBEXInfoFile As New CYRIBEXInfoFile
                                                ClsLocal_CYRIBEXInfoFile.Cryptography = True
                                                ' ReadInfoFile fills ClsPub_PG_RUN_NAME_INFO with
                                                ' the decrypted contents. Selected fields are then
                                                ' copied into ClsPub_PG_RUN_INFO.
                                                If ClsLocal_CYRIBEXInfoFile.ReadInfoFile(ClsLocal_R_Info.StrCls_NAME_File, ClsPub_PG_RUN_NAME_INFO, GetType(NSDPGName.CYRIBEX_PG_Name_Info), Nothing) Then
                                                    With ClsPub_PG_RUN_INFO
                                                        ' The licence number is copied only when its text is
                                                        ' numeric, so a blank or malformed value leaves the
                                                        ' earlier number in place.
                                                        If IsNumeric(ClsPub_PG_RUN_NAME_INFO.Str_UsedLicenseNo) Then
                                                            .Int32_UsedLicenseNo = ClsPub_PG_RUN_NAME_INFO.Str_UsedLicenseNo
                                                        End If
                                                        ' Adding "...." makes sure indexes 0 to 3 exist even
                                                        ' for an empty or short priority. For example, "2.1"
                                                        ' splits into "2", "1" and empty parts, and the
                                                        ' empty parts are not numeric, so Priority03 and
                                                        ' Priority04 keep their earlier values.
                                                        Dim StrLocal_Priority() As String = (ClsPub_PG_RUN_NAME_INFO.Str_Priority & "....").Split(".")
                                                        If IsNumeric(StrLocal_Priority(0)) Then
                                                            .Int32_Priority01 = StrLocal_Priority(0)
                                                        End If
                                                        If IsNumeric(StrLocal_Priority(1)) Then
                                                            .Int32_Priority02 = StrLocal_Priority(1)
                                                        End If
                                                        If IsNumeric(StrLocal_Priority(2)) Then
                                                            .Int32_Priority03 = StrLocal_Priority(2)
                                                        End If
                                                        If IsNumeric(StrLocal_Priority(3)) Then
                                                            .Int32_Priority04 = StrLocal_Priority(3)
                                                        End If
                                                        ' The names are copied without checks, so empty
                                                        ' names in the file overwrite earlier ones.
                                                        .Str_PgName = ClsPub_PG_RUN_NAME_INFO.Str_PGName
                                                        .Str_CustomizeName = ClsPub_PG_RUN_NAME_INFO.Str_CustomizeName
                                                    End With
                                                End If
                                            End Using
                                            ' The flag is set even when ReadInfoFile fails, so
                                            ' only the first existing .NAME file in sorted order
                                            ' is ever tried.
                                            BlnLocal_LoadBasePgInfoFlg = True
                                        End If
                                    End If
                                End If
                            ElseIf BlnLocal_LoadBasePgInfoFlg = False Then
                                ' This branch takes files that match the prefix but are not DAT
                                ' files. It applies even in add-licence mode, because it depends
                                ' only on the load flag.
                                If StrLocal_ProgramFiles(IntLocal_LoopCount).ToUpper.EndsWith(".NAME") Then
                                    ' The path is rebuilt from the program folder and the name
                                    ' without its extension, and the NAME extension is added back
                                    ' in upper case.
                                    Dim StrLocal_FileName As String = StrLocal_MyProgramFullPath & System.IO.Path.DirectorySeparatorChar & ClsLocal_CYRIBEXFile.CutExName(StrLocal_ProgramFiles(IntLocal_LoopCount)) & ".NAME"
                                    If ClsLocal_CYRIBEXFile.IsFile(StrLocal_FileName) Then
                                        Using ClsLocal_CYRIBEXInfoFile As New CYRIBEXInfoFile
                                            ClsLocal_CYRIBEXInfoFile.Cryptography = True
                                            ' This read matches the DAT-paired case above: the
                                            ' same decryption setting, the same target object, and
                                            ' the same field copying.
                                            If ClsLocal_CYRIBEXInfoFile.ReadInfoFile(StrLocal_FileName, ClsPub_PG_RUN_NAME_INFO, GetType(NSDPGName.CYRIBEX_PG_Name_Info), Nothing) Then
                                                With ClsPub_PG_RUN_INFO
                                                    If IsNumeric(ClsPub_PG_RUN_NAME_INFO.Str_UsedLicenseNo) Then
                                                        .Int32_UsedLicenseNo = ClsPub_PG_RUN_NAME_INFO.Str_UsedLicenseNo
                                                    End If
                                                    Dim StrLocal_Priority() As String = (ClsPub_PG_RUN_NAME_INFO.Str_Priority & "....").Split(".")
                                                    If IsNumeric(StrLocal_Priority(0)) Then
                                                        .Int32_Priority01 = StrLocal_Priority(0)
                                                    End If
                                                    If IsNumeric(StrLocal_Priority(1)) Then
                                                        .Int32_Priority02 = StrLocal_Priority(1)
                                                    End If
                                                    If IsNumeric(StrLocal_Priority(2)) Then
                                                        .Int32_Priority03 = StrLocal_Priority(2)
                                                    End If
                                                    If IsNumeric(StrLocal_Priority(3)) Then
                                                        .Int32_Priority04 = StrLocal_Priority(3)
                                                    End If
                                                    .Str_PgName = ClsPub_PG_RUN_NAME_INFO.Str_PGName
                                                    .Str_CustomizeName = ClsPub_PG_RUN_NAME_INFO.Str_CustomizeName
                                                End With
                                            End If
                                        End Using
                                        ' As in the DAT branch, the flag is set whether or not the
                                        ' read succeeded, so no further NAME file is tried.
                                        BlnLocal_LoadBasePgInfoFlg = True
                                    End If
                                End If
                            End If
                        End If
                    Next
                End Using

                Select Case BlnVal_AddLicense
                    Case False
                        ' A fresh timestamp is taken so that each check function below receives
                        ' the same reference date to shift.
                        DateLocal_CheckDay = Date.Now
                        ' The check functions return a date; a value equal to DateLocal_CheckDay
                        ' means "not shifted", and a different value means the check took effect.
                        If DateLocal_CheckDay = Fnc_IniRegKeyCheckDummy01(DateLocal_CheckDay, IntRef_DummyProgramSerialNo, ClsLocal_R_FileList) Then
                            '****実行中ファイル等ない場合
                        Else
                            ' When the main check leaves the date unshifted, the stored check day
                            ' decides the next step. If it differs, the input dialog is shown. If
                            ' it matches, the Dummy02 check decides whether sample mode is turned
                            ' on.
                            If DateLocal_CheckDay = Fnc_IniRegKeyCheck(DateLocal_CheckDay, IntRef_ProgramSerialNo, ClsLocal_R_FileList) Then
                                If DateMdl_CheckDay <> DateLocal_CheckDay Then
                                    If BlnVal_NotInputForm = False Then
                                        ' TopMost keeps the dialog above other windows while the
                                        ' program is starting.
                                        SFrm_RegKeyInput.TopLevel = True
                                        SFrm_RegKeyInput.TopMost = True
                                        SFrm_RegKeyInput.ShowDialog()
                                    End If
                                ElseIf DateLocal_CheckDay <> Fnc_IniRegKeyCheckDummy02(DateLocal_CheckDay, IntPub_DummyProgramSerialNo02, ClsLocal_R_FileList) Then
                                    ' In sample mode, the program OK date is moved forward to the
                                    ' full OK date passed in, replacing the earlier date set a
                                    ' year, a month, and a day before it.
                                    DatePub_OkProgramDate = DatePara_OkDate
                                    BlnPub_SampleProgram = True
                                End If
                            ElseIf BlnVal_NotInputForm = False Then
                                SFrm_RegKeyInput.TopLevel = True
                                SFrm_RegKeyInput.TopMost = True
                                ' When the main check shifts the date, the form gets the DAT and
                                ' NAME pairs and runs in normal, not add-licence, mode.
                                SFrm_RegKeyInput.RList = ClsLocal_R_FileList
                                SFrm_RegKeyInput.AddLicense = False
                                SFrm_RegKeyInput.ShowDialog()
                            End If

                        End If

                    ' In add-licence mode, the dialog is always shown once the retry limit allows
                    ' it. The shifting checks above are not run.
                    Case True
                        SFrm_RegKeyInput.TopLevel = True
                        SFrm_RegKeyInput.TopMost = True
                        SFrm_RegKeyInput.RList = ClsLocal_R_FileList
                        SFrm_RegKeyInput.AddLicense = BlnVal_AddLicense
                        SFrm_RegKeyInput.ShowDialog()
                    Case Else

                End Select

                ' True means the dialog step finished. An early return after too many retries, or
                ' any exception, leaves the result False.
                Fnc_RegInputShow = True

            End Using

        Catch ex As Exception
            ' Any failure turns sample mode off.
            BlnPub_SampleProgram = False
        Finally
            ' The list exists only if the code got past its creation, so an exception before that
            ' point leaves nothing to clear.
            If ClsLocal_R_FileList Is Nothing = False Then
                ClsLocal_R_FileList.Clear()
                ClsLocal_R_FileList = Nothing
            End If

        End Try
    End Function
End Module
#Enable Warning IDE1006 ' 命名スタイル
