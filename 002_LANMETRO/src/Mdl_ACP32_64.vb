' Wraps a native licensing library that ships as a 32-bit DLL and a 64-bit DLL. Every wrapper
' picks the build that matches Environment.Is64BitProcess and swallows exceptions, returning 0 (or
' -1 for the time reader) when the call fails. The public functions build on these wrappers: one
' reports a debug-mode flag, one checks a four-value key and refreshes it, and the rest create,
' stamp and read a first-run record. GetLicenseFileName derives that record's path under
' CommonApplicationData. Dates come back from the library as integers in YYYYMMDD form and times
' as HHMMSS; the readers pad, split and validate them before building DateTime values.
Imports System.Globalization
Imports System.Runtime.InteropServices
Module Mdl_ACP32_64
    ' 一般的な登録キーファイル処理

    Public Const CstIntPub_FRT_MakeFile As Integer = 0
    ''' <summary>
    ''' Together with CstIntPub_FRT_MakeFile, these four values 0 to 3 cover exactly the kinds that
    ''' GetFRTDate and GetFRTDateOrTime accept. Any other kind makes those functions return False
    ''' without calling the library.
    ''' </summary>
    Public Const CstIntPub_FRT_LastWriteFile As Integer = 1
    Public Const CstIntPub_FRT_StartProgram As Integer = 2
    Public Const CstIntPub_FRT_RegKeyWrite As Integer = 3

    Private Const CstStrMdl_FatalMsg As String = "致命的なアプリケーションエラーが発生しました。"

    Private Const CstIntMdl_Key2Size As Integer = 64
    Private Const CstIntMdl_CheckSumSize As Integer = 1064

    Private Const CstIntMdl_RegKeyInfoSize As Integer = 64
    Private Const CstIntMdl_CheckKeyPointerSize As Integer = 4


    ''' <summary>
    ''' Every entry point is imported twice under the same EntryPoint name, once from the 32-bit DLL
    ''' and once from the 64-bit one, because a process can load only a native DLL of its own
    ''' bitness. The private wrappers below choose between each pair at run time.
    ''' </summary>
    <DllImport("NSDACP6_32.dll", EntryPoint:="IsRegKeyCheck")>
    Private Function IsRegKeyCheck_32(ByVal Sho_Found0 As Short, ByVal Sho_Found1 As Short, ByVal Sho_Found2 As Short, ByVal Sho_Found3 As Short) As Integer
    End Function
    <DllImport("NSDACP6_64.dll", EntryPoint:="IsRegKeyCheck")>
    Private Function IsRegKeyCheck_64(ByVal Sho_Found0 As Short, ByVal Sho_Found1 As Short, ByVal Sho_Found2 As Short, ByVal Sho_Found3 As Short) As Integer
    End Function

    <DllImport("NSDACP6_32.dll", EntryPoint:="IsRegKeyCheck0")>
    Private Function IsRegKeyCheck0_32(ByVal Sho_Found0 As Short, ByVal Sho_Found1 As Short, ByVal Sho_Found2 As Short, ByVal Sho_Found3 As Short) As Integer
    End Function
    <DllImport("NSDACP6_64.dll", EntryPoint:="IsRegKeyCheck0")>
    Private Function IsRegKeyCheck0_64(ByVal Sho_Found0 As Short, ByVal Sho_Found1 As Short, ByVal Sho_Found2 As Short, ByVal Sho_Found3 As Short) As Integer
    End Function
    <DllImport("NSDACP6_32.dll", EntryPoint:="IsRegKeyCheck1")>
    Private Function IsRegKeyCheck1_32(ByVal Sho_Found0 As Short, ByVal Sho_Found1 As Short, ByVal Sho_Found2 As Short, ByVal Sho_Found3 As Short) As Integer
    End Function
    <DllImport("NSDACP6_64.dll", EntryPoint:="IsRegKeyCheck1")>
    Private Function IsRegKeyCheck1_64(ByVal Sho_Found0 As Short, ByVal Sho_Found1 As Short, ByVal Sho_Found2 As Short, ByVal Sho_Found3 As Short) As Integer
    End Function
    <DllImport("NSDACP6_32.dll", EntryPoint:="IsRegKeyCheck2")>
    Private Function IsRegKeyCheck2_32(ByVal Sho_Found0 As Short, ByVal Sho_Found1 As Short, ByVal Sho_Found2 As Short, ByVal Sho_Found3 As Short) As Integer
    End Function
    <DllImport("NSDACP6_64.dll", EntryPoint:="IsRegKeyCheck2")>
    Private Function IsRegKeyCheck2_64(ByVal Sho_Found0 As Short, ByVal Sho_Found1 As Short, ByVal Sho_Found2 As Short, ByVal Sho_Found3 As Short) As Integer
    End Function
    <DllImport("NSDACP6_32.dll", EntryPoint:="IsRegKeyCheck3")>
    Private Function IsRegKeyCheck3_32(ByVal Sho_Found0 As Short, ByVal Sho_Found1 As Short, ByVal Sho_Found2 As Short, ByVal Sho_Found3 As Short) As Integer
    End Function
    <DllImport("NSDACP6_64.dll", EntryPoint:="IsRegKeyCheck3")>
    Private Function IsRegKeyCheck3_64(ByVal Sho_Found0 As Short, ByVal Sho_Found1 As Short, ByVal Sho_Found2 As Short, ByVal Sho_Found3 As Short) As Integer
    End Function

    ''' <summary>
    ''' String arguments use the DllImport default character set, so the file path reaches the
    ''' native side as an ANSI string.
    ''' </summary>
    <DllImport("NSDACP6_32.dll", EntryPoint:="NSDRKCWriteRegDATE2")>
    Private Function NSDRKCWriteRegDATE2_32(ByVal pFileName As String) As Integer
    End Function
    <DllImport("NSDACP6_64.dll", EntryPoint:="NSDRKCWriteRegDATE2")>
    Private Function NSDRKCWriteRegDATE2_64(ByVal pFileName As String) As Integer
    End Function
    <DllImport("NSDACP6_32.dll", EntryPoint:="NSDRKCGetTime2")>
    Private Function NSDRKCGetTime2_32(ByVal Lng_DateKind As Integer, ByVal Lng_DateOrTime As Integer, ByVal pFileName As String) As Integer
    End Function
    <DllImport("NSDACP6_64.dll", EntryPoint:="NSDRKCGetTime2")>
    Private Function NSDRKCGetTime2_64(ByVal Lng_DateKind As Integer, ByVal Lng_DateOrTime As Integer, ByVal pFileName As String) As Integer
    End Function
    <DllImport("NSDACP6_32.dll", EntryPoint:="NSDRKCMakeDATE2")>
    Private Function NSDRKCMakeDATE2_32(ByVal pFileName As String) As Integer
    End Function
    <DllImport("NSDACP6_64.dll", EntryPoint:="NSDRKCMakeDATE2")>
    Private Function NSDRKCMakeDATE2_64(ByVal pFileName As String) As Integer
    End Function

    <DllImport("NSDACP6_32.dll", EntryPoint:="IsDMode")>
    Private Function IsDMode_32() As Integer
    End Function
    <DllImport("NSDACP6_64.dll", EntryPoint:="IsDMode")>
    Private Function IsDMode_64() As Integer
    End Function


    ''' <summary>
    ''' Returns the library's result, or 0 if the call throws, for example when the DLL for the
    ''' current bitness cannot be found or loaded. IsInputRegKeyOk reads 0 as a failed check.
    ''' </summary>
    Private Function IsRegKeyCheck(ByVal Sho_Found0 As Short, ByVal Sho_Found1 As Short, ByVal Sho_Found2 As Short, ByVal Sho_Found3 As Short) As Integer
        Dim LocInt_Ret As Integer = 0
        Try
            If Environment.Is64BitProcess Then
                LocInt_Ret = IsRegKeyCheck_64(Sho_Found0, Sho_Found1, Sho_Found2, Sho_Found3)
            Else
                LocInt_Ret = IsRegKeyCheck_32(Sho_Found0, Sho_Found1, Sho_Found2, Sho_Found3)
            End If
        Catch ex As Exception
        End Try

        Return LocInt_Ret
    End Function

    ''' <summary>
    ''' IsRegKeyCheck0 to IsRegKeyCheck3 follow the same pattern and yield 0 on failure;
    ''' IsInputRegKeyOk stores their results one per array slot.
    ''' </summary>
    Private Function IsRegKeyCheck0(ByVal Sho_Found0 As Short, ByVal Sho_Found1 As Short, ByVal Sho_Found2 As Short, ByVal Sho_Found3 As Short) As Integer
        Dim LocInt_Ret As Integer = 0
        Try
            If Environment.Is64BitProcess Then
                LocInt_Ret = IsRegKeyCheck0_64(Sho_Found0, Sho_Found1, Sho_Found2, Sho_Found3)
            Else
                LocInt_Ret = IsRegKeyCheck0_32(Sho_Found0, Sho_Found1, Sho_Found2, Sho_Found3)
            End If
        Catch ex As Exception
        End Try

        Return LocInt_Ret
    End Function

    Private Function IsRegKeyCheck1(ByVal Sho_Found0 As Short, ByVal Sho_Found1 As Short, ByVal Sho_Found2 As Short, ByVal Sho_Found3 As Short) As Integer
        Dim LocInt_Ret As Integer = 0
        Try
            If Environment.Is64BitProcess Then
                LocInt_Ret = IsRegKeyCheck1_64(Sho_Found0, Sho_Found1, Sho_Found2, Sho_Found3)
            Else
                LocInt_Ret = IsRegKeyCheck1_32(Sho_Found0, Sho_Found1, Sho_Found2, Sho_Found3)
            End If
        Catch ex As Exception
        End Try

        Return LocInt_Ret
    End Function

    Private Function IsRegKeyCheck2(ByVal Sho_Found0 As Short, ByVal Sho_Found1 As Short, ByVal Sho_Found2 As Short, ByVal Sho_Found3 As Short) As Integer
        Dim LocInt_Ret As Integer = 0
        Try
            If Environment.Is64BitProcess Then
                LocInt_Ret = IsRegKeyCheck2_64(Sho_Found0, Sho_Found1, Sho_Found2, Sho_Found3)
            Else
                LocInt_Ret = IsRegKeyCheck2_32(Sho_Found0, Sho_Found1, Sho_Found2, Sho_Found3)
            End If
        Catch ex As Exception
        End Try

        Return LocInt_Ret
    End Function

    Private Function IsRegKeyCheck3(ByVal Sho_Found0 As Short, ByVal Sho_Found1 As Short, ByVal Sho_Found2 As Short, ByVal Sho_Found3 As Short) As Integer
        Dim LocInt_Ret As Integer = 0
        Try
            If Environment.Is64BitProcess Then
                LocInt_Ret = IsRegKeyCheck3_64(Sho_Found0, Sho_Found1, Sho_Found2, Sho_Found3)
            Else
                LocInt_Ret = IsRegKeyCheck3_32(Sho_Found0, Sho_Found1, Sho_Found2, Sho_Found3)
            End If
        Catch ex As Exception
        End Try

        Return LocInt_Ret
    End Function

    ''' <summary>
    ''' Returns 0 both when the library itself returns 0 and when the call throws, so
    ''' SetRegInputTime cannot tell the two cases apart.
    ''' </summary>
    Private Function NSDRKCWriteRegDATE2(ByVal pFileName As String) As Integer
        Dim LocInt_Ret As Integer = 0
        Try
            If Environment.Is64BitProcess Then
                LocInt_Ret = NSDRKCWriteRegDATE2_64(pFileName)
            Else
                LocInt_Ret = NSDRKCWriteRegDATE2_32(pFileName)
            End If
        Catch ex As Exception
        End Try

        Return LocInt_Ret
    End Function

    Private Function NSDRKCGetTime2(ByVal Lng_DateKind As Integer, ByVal Lng_DateOrTime As Integer, ByVal pFileName As String) As Integer
        ' Starts at -1 rather than 0, so a failed call produces the same -1 that every caller
        ' tests for before parsing the result.
        Dim LocInt_Ret As Integer = -1
        Try
            If Environment.Is64BitProcess Then
                LocInt_Ret = NSDRKCGetTime2_64(Lng_DateKind, Lng_DateOrTime, pFileName)
            Else
                LocInt_Ret = NSDRKCGetTime2_32(Lng_DateKind, Lng_DateOrTime, pFileName)
            End If
        Catch ex As Exception
        End Try

        Return LocInt_Ret
    End Function


    ''' <summary>
    ''' MakeFirstRunningTimeFile ignores the value returned here.
    ''' </summary>
    Private Function NSDRKCMakeDATE2(ByVal pFileName As String) As Integer
        Dim LocInt_Ret As Integer = 0
        Try
            If Environment.Is64BitProcess Then
                LocInt_Ret = NSDRKCMakeDATE2_64(pFileName)
            Else
                LocInt_Ret = NSDRKCMakeDATE2_32(pFileName)
            End If
        Catch ex As Exception
        End Try

        Return LocInt_Ret
    End Function

    ''' <summary>
    ''' Any exception leaves 0, which Fnc_IsRunDebug reads as not in debug mode.
    ''' </summary>
    Private Function IsDMode() As Integer
        Dim Int_Ret As Integer = 0
        Try
            If Environment.Is64BitProcess Then
                Int_Ret = IsDMode_64()
            Else
                Int_Ret = IsDMode_32()
            End If

        Catch ex As Exception

        End Try
        Return Int_Ret
    End Function

    ''' <summary>
    ''' True only when IsDMode returns non-zero. Because IsDMode catches its own exceptions, a
    ''' missing or failing library gives False.
    ''' </summary>
    Public Function Fnc_IsRunDebug() As Boolean
        Dim BlnLoc_Ret As Boolean = True

        Try
            If 0 = IsDMode() Then
                BlnLoc_Ret = False
            Else
                BlnLoc_Ret = True
            End If

        Catch ex As Exception

        End Try
        Return BlnLoc_Ret
    End Function


    ''' <summary>
    ''' SetRegInputTime is the function's own return variable and starts as False. The time is
    ''' written only when GetRegInputTime returns -1; if a time can already be read, nothing is
    ''' written and False is returned. True means the write ran and the library returned non-zero.
    ''' </summary>
    Public Function SetRegInputTime() As Boolean
        SetRegInputTime = False
        Try
            If (GetRegInputTime() = -1) Then
                Dim Lng_ret As Integer = NSDRKCWriteRegDATE2(GetLicenseFileName())
                If Lng_ret <> 0 Then
                    SetRegInputTime = True
                End If
            End If
        Catch ex As Exception

        End Try
        Return SetRegInputTime
    End Function

    Public Function GetRegInputTime() As Integer
        Dim Ret As Integer = -1
        Try
            ' Arguments 3 and 1 are the kind and the part selector that GetFRTDateOrTime also uses
            ' for the time part, so this yields the HHMMSS integer of kind 3, or -1.
            Ret = NSDRKCGetTime2(3, 1, GetLicenseFileName())
        Catch ex As Exception

        End Try
        Return Ret
    End Function

    ''' <summary>
    ''' Validates the four key values in IntRef_Found, which needs at least four elements, and
    ''' replaces them in place. The result signals the outcome: DateRef_Date itself on success and
    ''' the day before it on failure, so a caller compares the result with the date it passed in.
    ''' DateRef_Date is never modified despite being ByRef.
    ''' </summary>
    Public Function IsInputRegKeyOk(ByRef IntRef_Found() As Short, ByRef DateRef_Date As DateTime) As DateTime
        Dim DateLoc_RegDate As DateTime = Nothing
        Try

            ' Keeps the incoming values before the array is zeroed, because all five native checks
            ' must be called with the original key.
            Dim ShoFndLoc_BackFound(CstIntMdl_CheckKeyPointerSize - 1) As Short

            DateLoc_RegDate = DateAdd(Microsoft.VisualBasic.DateInterval.Day, -1, DateRef_Date)

            '更新前のFncCheck値保存&更新前にシステムReg情報クリア
            For IntLoc_LoopControl As Integer = 0 To CstIntMdl_CheckKeyPointerSize - 1
                ShoFndLoc_BackFound(IntLoc_LoopControl) = IntRef_Found(IntLoc_LoopControl)
                ' Zeroing every slot first means a failed check leaves the caller's array all
                ' zeros rather than still holding the old key.
                IntRef_Found(IntLoc_LoopControl) = 0
            Next

            ' The four slots are refilled only when the combined check returns non-zero, each from
            ' its own native function called with the original values. Results are narrowed from
            ' Integer to Short, and a result outside Short's range throws. That leaves the later
            ' slots at 0 and the day-before date as the return value.
            If 0 <> IsRegKeyCheck(ShoFndLoc_BackFound(0), ShoFndLoc_BackFound(1), ShoFndLoc_BackFound(2), ShoFndLoc_BackFound(3)) Then
                '正常処理
                IntRef_Found(0) = IsRegKeyCheck0(ShoFndLoc_BackFound(0), ShoFndLoc_BackFound(1), ShoFndLoc_BackFound(2), ShoFndLoc_BackFound(3))
                IntRef_Found(1) = IsRegKeyCheck1(ShoFndLoc_BackFound(0), ShoFndLoc_BackFound(1), ShoFndLoc_BackFound(2), ShoFndLoc_BackFound(3))
                IntRef_Found(2) = IsRegKeyCheck2(ShoFndLoc_BackFound(0), ShoFndLoc_BackFound(1), ShoFndLoc_BackFound(2), ShoFndLoc_BackFound(3))
                IntRef_Found(3) = IsRegKeyCheck3(ShoFndLoc_BackFound(0), ShoFndLoc_BackFound(1), ShoFndLoc_BackFound(2), ShoFndLoc_BackFound(3))
                DateLoc_RegDate = DateRef_Date
            End If

        Catch ex As Exception

        End Try

        Return DateLoc_RegDate
    End Function

    ''' <summary>
    ''' Creates the folder that will hold the license file, then asks the library to create the
    ''' first-run record there. True means neither step threw; the library's return value is not
    ''' checked.
    ''' </summary>
    Public Function MakeFirstRunningTimeFile() As Boolean
        Dim BlnLoc_Ret As Boolean = False
        '初回起動日時記録ファイルを作成する
        Try

            CreateFolder(GetFullPathFolder(GetLicenseFileName()))
            Call NSDRKCMakeDATE2(GetLicenseFileName())
            BlnLoc_Ret = True
        Catch ex As Exception

        End Try
        Return BlnLoc_Ret
    End Function

    ''' <summary>
    ''' Reads the date and the time of kind IntRef_TimeKind as two separate integers and combines
    ''' them into DateRef_Ret. It returns True only when both parts form a valid date and time; on
    ''' any failure DateRef_Ret keeps its incoming value.
    ''' </summary>
    Public Function GetFRTDateOrTime(ByRef IntRef_TimeKind As Integer, ByRef DateRef_Ret As DateTime) As Boolean
        Dim BlnLoc_Ret As Boolean = False
        Dim StrLoc_Dst As String
        Dim StrLoc_YYYY As String
        Dim StrLoc_MM As String
        Dim StrLoc_DD As String

        Dim StrLoc_HH As String
        Dim StrLoc_MIN As String
        Dim StrLoc_SS As String

        Dim IntLoc_Date As Integer
        Dim StrLoc_DateOnly As String

        Dim CultureInfoLoc_Before As CultureInfo = CultureInfo.CurrentCulture
        Try
            ' Switching to the invariant culture makes IsDate and the later string-to-DateTime
            ' assignment parse the built yyyy/MM/dd HH:mm:ss text the same way on every machine.
            ' The Finally block restores the saved culture even if something throws.
            System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.InvariantCulture
            ''判定キーよりFRTファイルの日付データを求める
            Select Case IntRef_TimeKind
                Case 0, 1, 2, 3
                    '初回起動日(YYYYMMDD)を求める
                    IntLoc_Date = NSDRKCGetTime2(IntRef_TimeKind, 0, GetLicenseFileName())
                    If IntLoc_Date <> -1 Then
                        ' Left-padding to eight digits restores leading zeros the integer lost.
                        ' For example, 9876543 becomes 09876543 and splits into 0987/65/43, which
                        ' IsDate rejects, so the method returns False.
                        StrLoc_Dst = Microsoft.VisualBasic.Right("00000000" & CStr(IntLoc_Date), 8)

                        StrLoc_YYYY = Microsoft.VisualBasic.Left(StrLoc_Dst, 4)
                        StrLoc_MM = Mid(StrLoc_Dst, 5, 2)
                        StrLoc_DD = Microsoft.VisualBasic.Right(StrLoc_Dst, 2)

                        StrLoc_Dst = StrLoc_YYYY & "/" & StrLoc_MM & "/" & StrLoc_DD
                        If IsDate(StrLoc_Dst) = True Then
                            StrLoc_DateOnly = StrLoc_Dst

                            '初回起動時間(HHMMSS)を求める
                            IntLoc_Date = NSDRKCGetTime2(IntRef_TimeKind, 1, GetLicenseFileName())

                            If IntLoc_Date <> -1 Then
                                ' The time integer is padded to six digits the same way: 93005
                                ' becomes 093005 and then 09:30:05.
                                StrLoc_Dst = Microsoft.VisualBasic.Right("000000" & CStr(IntLoc_Date), 6)

                                StrLoc_HH = Microsoft.VisualBasic.Left(StrLoc_Dst, 2)
                                StrLoc_MIN = Mid(StrLoc_Dst, 3, 2)
                                StrLoc_SS = Microsoft.VisualBasic.Right(StrLoc_Dst, 2)

                                StrLoc_Dst = StrLoc_HH & ":" & StrLoc_MIN & ":" & StrLoc_SS
                                If IsDate(StrLoc_DateOnly & " " & StrLoc_Dst) = True Then
                                    ' Assigned from a String through implicit conversion, which
                                    ' runs under the invariant culture set above.
                                    DateRef_Ret = StrLoc_DateOnly & " " & StrLoc_Dst
                                    BlnLoc_Ret = True
                                End If
                            End If
                        End If
                    End If
            End Select

        Catch ex As Exception
        Finally
            System.Threading.Thread.CurrentThread.CurrentCulture = CultureInfoLoc_Before
        End Try

        Return BlnLoc_Ret

    End Function

    ''' <summary>
    ''' Date-only counterpart of GetFRTDateOrTime, with the same kinds 0 to 3 and the same YYYYMMDD
    ''' padding and splitting. It does not switch the culture, so IsDate and CDate parse the
    ''' yyyy/MM/dd text under the thread's current culture.
    ''' </summary>
    Public Function GetFRTDate(ByRef IntRef_DayKind As Integer, ByRef DateRef_Ret As DateTime) As Boolean
        Dim BlnLoc_Ret As Boolean = False
        Dim StrLoc_Dst As String
        Dim StrLoc_YYYY As String
        Dim StrLoc_MM As String
        Dim StrLoc_DD As String

        Dim IntLoc_Date As Integer

        Try
            ''判定キーよりFRTファイルの日付データを求める
            Select Case IntRef_DayKind
                Case 0, 1, 2, 3
                    '初回起動日(YYYYMMDD)を求める
                    IntLoc_Date = NSDRKCGetTime2(IntRef_DayKind, 0, GetLicenseFileName())
                    If IntLoc_Date <> -1 Then
                        StrLoc_Dst = Microsoft.VisualBasic.Right("00000000" & CStr(IntLoc_Date), 8)

                        StrLoc_YYYY = Microsoft.VisualBasic.Left(StrLoc_Dst, 4)
                        StrLoc_MM = Mid(StrLoc_Dst, 5, 2)
                        StrLoc_DD = Microsoft.VisualBasic.Right(StrLoc_Dst, 2)

                        StrLoc_Dst = StrLoc_YYYY & "/" & StrLoc_MM & "/" & StrLoc_DD
                        If IsDate(StrLoc_Dst) = True Then
                            DateRef_Ret = CDate(StrLoc_Dst)
                            BlnLoc_Ret = True
                        End If
                    End If
            End Select

        Catch ex As Exception

        End Try

        Return BlnLoc_Ret

    End Function

    ''' <summary>
    ''' The path is CommonApplicationData, then StrLoc_CmpnyFolderName and StrLoc_AppName as filled
    ''' by Fnc_GetAppAndProgramFloderName, then a file with the .FRT extension. The base name is
    ''' StrPub_LicenseCheckFileName unless Mdl_ProgramRegKeyCheck.IsSingleProgramKey returns True,
    ''' in which case it is StrLoc_ProgramFolderName. Any exception yields Nothing, which callers
    ''' pass straight on to the library.
    ''' </summary>
    Private Function GetLicenseFileName() As String

        Dim StrLoc_LicenseFileName As String = Nothing

        Try
            Dim StrLoc_CmnDat As String = Nothing
            Dim StrLoc_CmpnyFolderName As String = Nothing
            Dim StrLoc_AppName As String = Nothing
            Dim StrLoc_ProgramFolderName As String = Nothing
            ' Commonの保存フォルダフルパスの取得
            Call Fnc_GetAppAndProgramFloderName(StrLoc_CmpnyFolderName, StrLoc_AppName, StrLoc_ProgramFolderName)
            StrLoc_CmnDat = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\" & StrLoc_CmpnyFolderName & "\" & StrLoc_AppName

            If Mdl_ProgramRegKeyCheck.IsSingleProgramKey() = False Then
                StrLoc_LicenseFileName = StrLoc_CmnDat & "\" & StrPub_LicenseCheckFileName & ".FRT"
            Else
                StrLoc_LicenseFileName = StrLoc_CmnDat & "\" & StrLoc_ProgramFolderName & ".FRT"
            End If

        Catch ex As Exception
        End Try

        Return StrLoc_LicenseFileName

    End Function
End Module
