' Calls functions of a native 64-bit library: a check on four Short values that, when it returns
' nonzero, allows four derived values to be fetched; a mode flag; and calls that create, write and
' read timestamps kept in a .FRT file. Each native function is reached through a private wrapper
' that swallows exceptions and returns a fallback value (0, or -1 for the time query), so callers
' see a failed result rather than an error when the library cannot be loaded. Every file-based
' call takes its path from GetLicenseFileName. The public date functions turn the native integers
' into Date values.
Option Strict On
Option Explicit On

Module Mdl_ACP64
    ''' <summary>
    ''' Each entry point binds to the native library at its first call; if the library or entry
    ''' point cannot be found, the runtime throws there, and the wrappers below catch it.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("NSDACP6_64.dll", EntryPoint:="IsRegKeyCheck")>
    Private Function IsRegKeyCheck_64(ByVal Sho_Found0 As Short, ByVal Sho_Found1 As Short, ByVal Sho_Found2 As Short, ByVal Sho_Found3 As Short) As Integer
    End Function
    <System.Runtime.InteropServices.DllImport("NSDACP6_64.dll", EntryPoint:="IsRegKeyCheck0")>
    Private Function IsRegKeyCheck0_64(ByVal Sho_Found0 As Short, ByVal Sho_Found1 As Short, ByVal Sho_Found2 As Short, ByVal Sho_Found3 As Short) As Integer
    End Function
    <System.Runtime.InteropServices.DllImport("NSDACP6_64.dll", EntryPoint:="IsRegKeyCheck1")>
    Private Function IsRegKeyCheck1_64(ByVal Sho_Found0 As Short, ByVal Sho_Found1 As Short, ByVal Sho_Found2 As Short, ByVal Sho_Found3 As Short) As Integer
    End Function
    <System.Runtime.InteropServices.DllImport("NSDACP6_64.dll", EntryPoint:="IsRegKeyCheck2")>
    Private Function IsRegKeyCheck2_64(ByVal Sho_Found0 As Short, ByVal Sho_Found1 As Short, ByVal Sho_Found2 As Short, ByVal Sho_Found3 As Short) As Integer
    End Function
    <System.Runtime.InteropServices.DllImport("NSDACP6_64.dll", EntryPoint:="IsRegKeyCheck3")>
    Private Function IsRegKeyCheck3_64(ByVal Sho_Found0 As Short, ByVal Sho_Found1 As Short, ByVal Sho_Found2 As Short, ByVal Sho_Found3 As Short) As Integer
    End Function
    <System.Runtime.InteropServices.DllImport("NSDACP6_64.dll", EntryPoint:="NSDRKCWriteRegDATE2")>
    Private Function NSDRKCWriteRegDATE2_64(ByVal pFileName As String) As Integer
    End Function
    <System.Runtime.InteropServices.DllImport("NSDACP6_64.dll", EntryPoint:="NSDRKCGetTime2")>
    Private Function NSDRKCGetTime2_64(ByVal Lng_DateKind As Integer, ByVal Lng_DateOrTime As Integer, ByVal pFileName As String) As Integer
    End Function
    <System.Runtime.InteropServices.DllImport("NSDACP6_64.dll", EntryPoint:="NSDRKCMakeDATE2")>
    Private Function NSDRKCMakeDATE2_64(ByVal pFileName As String) As Integer
    End Function
    <System.Runtime.InteropServices.DllImport("NSDACP6_64.dll", EntryPoint:="IsDMode")>
    Private Function IsDMode_64() As Integer
    End Function

    Private Const CstStrMdl_FatalMsg As String = "致命的なアプリケーションエラーが発生しました。"
    Private Const CstIntMdl_Key2Size As Integer = 64
    Private Const CstIntMdl_CheckSumSize As Integer = 16 * 64 + 40
    Private Const CstIntMdl_RegKeyInfoSize As Integer = 64
    Private Const CstIntMdl_CheckKeyPointerSize As Integer = 4
    ''' <summary>
    ''' Kind codes 0 to 3 are passed unchanged as the first argument of NSDRKCGetTime2 to choose
    ''' which stored timestamp is read. GetFRTDate and GetFRTDateOrTime return False for any other
    ''' value without calling the library.
    ''' </summary>
    Public Const CstIntPub_FRT_MakeFile As Integer = 0          'Old 起動時間を作成する処理
    Public Const CstIntPub_FRT_LastWriteFile As Integer = 1     'Old Program起動した処理
    Public Const CstIntPub_FRT_StartProgram As Integer = 2
    Public Const CstIntPub_FRT_RegKeyWrite As Integer = 3


    ''' <summary>
    ''' Like the other wrappers here, returns 0 when the native call throws, so a missing library or
    ''' entry point reads as a failed check.
    ''' </summary>
    Private Function IsRegKeyCheck(ByVal Sho_Found0 As Short, ByVal Sho_Found1 As Short, ByVal Sho_Found2 As Short, ByVal Sho_Found3 As Short) As Integer
        Dim Sho_Res As Integer = 0
        Try
            Sho_Res = IsRegKeyCheck_64(Sho_Found0, Sho_Found1, Sho_Found2, Sho_Found3)
        Catch ex As Exception
        End Try
        Return Sho_Res
    End Function
    Private Function IsRegKeyCheck0(ByVal Sho_Found0 As Short, ByVal Sho_Found1 As Short, ByVal Sho_Found2 As Short, ByVal Sho_Found3 As Short) As Integer
        Dim Sho_Res As Integer = 0
        Try
            Sho_Res = IsRegKeyCheck0_64(Sho_Found0, Sho_Found1, Sho_Found2, Sho_Found3)
        Catch ex As Exception
        End Try
        Return Sho_Res
    End Function
    Private Function IsRegKeyCheck1(ByVal Sho_Found0 As Short, ByVal Sho_Found1 As Short, ByVal Sho_Found2 As Short, ByVal Sho_Found3 As Short) As Integer
        Dim Sho_Res As Integer = 0
        Try
            Sho_Res = IsRegKeyCheck1_64(Sho_Found0, Sho_Found1, Sho_Found2, Sho_Found3)
        Catch ex As Exception
        End Try
        Return Sho_Res
    End Function
    Private Function IsRegKeyCheck2(ByVal Sho_Found0 As Short, ByVal Sho_Found1 As Short, ByVal Sho_Found2 As Short, ByVal Sho_Found3 As Short) As Integer
        Dim Sho_Res As Integer = 0
        Try
            Sho_Res = IsRegKeyCheck2_64(Sho_Found0, Sho_Found1, Sho_Found2, Sho_Found3)
        Catch ex As Exception
        End Try
        Return Sho_Res
    End Function
    Private Function IsRegKeyCheck3(ByVal Sho_Found0 As Short, ByVal Sho_Found1 As Short, ByVal Sho_Found2 As Short, ByVal Sho_Found3 As Short) As Integer
        Dim Sho_Res As Integer = 0
        Try
            Sho_Res = IsRegKeyCheck3_64(Sho_Found0, Sho_Found1, Sho_Found2, Sho_Found3)
        Catch ex As Exception
        End Try
        Return Sho_Res
    End Function
    Private Function NSDRKCWriteRegDATE2(ByVal pFileName As String) As Integer
        Dim Sho_Res As Integer = 0
        Try
            Sho_Res = NSDRKCWriteRegDATE2_64(pFileName)
        Catch ex As Exception
        End Try
        Return Sho_Res
    End Function
    ''' <summary>
    ''' Falls back to -1 rather than 0 because every caller treats -1 as "no value", so a failed
    ''' call is handled the same way as an absent timestamp.
    ''' </summary>
    Private Function NSDRKCGetTime2(ByVal Lng_DateKind As Integer, ByVal Lng_DateOrTime As Integer, ByVal pFileName As String) As Integer
        Dim Sho_Res As Integer = -1
        Try
            Sho_Res = NSDRKCGetTime2_64(Lng_DateKind, Lng_DateOrTime, pFileName)
        Catch ex As Exception
        End Try
        Return Sho_Res
    End Function
    Private Function NSDRKCMakeDATE2(ByVal pFileName As String) As Integer
        Dim Sho_Res As Integer = 0
        Try
            Sho_Res = NSDRKCMakeDATE2_64(pFileName)
        Catch ex As Exception
        End Try
        Return Sho_Res
    End Function

    'Old 20141218 If DModeから
    Private Function IsDMode() As Integer
        Dim Sho_Res As Integer = 0
        Try
            Sho_Res = IsDMode_64()
        Catch ex As Exception
        End Try
        Return Sho_Res
    End Function
    'Old---------------------------------------------

    Public Function Fnc_IsRunDebug() As Boolean
        ' IsDMode maps a failed native call to 0, so a missing library yields False here, and any
        ' nonzero native result yields True.
        Dim IsRet As Boolean = True
        Try
            If IsDMode() = 0 Then
                IsRet = False
            Else
                IsRet = True
            End If
        Catch ex As Exception
        End Try
        Return IsRet
    End Function

    'Old 入力の時
    Public Function SetRegInputTime() As Boolean
        ' Writes only when GetRegInputTime reports -1, meaning no value is stored or the query
        ' failed. Once a value exists, later calls return False without writing. The result is
        ' True only when the native write returns nonzero.
        Dim IsRet As Boolean = False
        Try
            'Old 入力の時
            If GetRegInputTime() = -1 Then
                If NSDRKCWriteRegDATE2(GetLicenseFileName()) <> 0 Then IsRet = True
            End If
        Catch ex As Exception

        End Try
        SetRegInputTime = IsRet
    End Function

    Public Function GetRegInputTime() As Integer
        Dim Int_Ret As Integer = -1
        Try
            ' Kind 3 with second argument 1 requests the same HHMMSS time-of-day part that
            ' GetFRTDateOrTime reads, so -1 means absent or failed.
            Int_Ret = NSDRKCGetTime2(CstIntPub_FRT_RegKeyWrite, 1, GetLicenseFileName())
        Catch ex As Exception
        End Try
        Return Int_Ret
    End Function

    ''' <summary>
    ''' Returns DateRef_Date when the native check passes and one day earlier otherwise, so callers
    ''' detect success by comparing the result with the date they passed. IntRef_Found is in/out: it
    ''' needs at least four elements, is zeroed first, and on success receives the four derived
    ''' values.
    ''' </summary>
    Public Function IsInputRegKeyOk(ByRef IntRef_Found As Short(), ByRef DateRef_Date As Date) As Date

        Dim DateRet As Date = Nothing
        Try
            Dim Sho_Loop As Integer
            Dim getIntRef_Found(3) As Short
            ' Set before anything that can throw, so an exception below still leaves the
            ' one-day-earlier failure result.
            DateRet = DateAdd(DateInterval.Day, -1, DateRef_Date)
            ' The inputs are copied before the caller's slots are zeroed so that each derived
            ' value below is computed from the original four values, not from slots already
            ' overwritten.
            For Sho_Loop = 0 To 3
                getIntRef_Found(Sho_Loop) = CShort(IntRef_Found(Sho_Loop))
                IntRef_Found(Sho_Loop) = 0
            Next Sho_Loop
            If IsRegKeyCheck(getIntRef_Found(0), getIntRef_Found(1), getIntRef_Found(2), getIntRef_Found(3)) <> 0 Then
                ' CShort throws OverflowException if a native result falls outside the Short
                ' range. The Catch then leaves the remaining slots at 0 and returns the failure
                ' date, because the date assignment is never reached.
                IntRef_Found(0) = CShort(IsRegKeyCheck0(getIntRef_Found(0), getIntRef_Found(1), getIntRef_Found(2), getIntRef_Found(3)))
                IntRef_Found(1) = CShort(IsRegKeyCheck1(getIntRef_Found(0), getIntRef_Found(1), getIntRef_Found(2), getIntRef_Found(3)))
                IntRef_Found(2) = CShort(IsRegKeyCheck2(getIntRef_Found(0), getIntRef_Found(1), getIntRef_Found(2), getIntRef_Found(3)))
                IntRef_Found(3) = CShort(IsRegKeyCheck3(getIntRef_Found(0), getIntRef_Found(1), getIntRef_Found(2), getIntRef_Found(3)))
                DateRet = DateRef_Date
            End If
        Catch ex As Exception

        End Try
        IsInputRegKeyOk = DateRet
    End Function


    Public Function MakeFirstRunningTimeFile() As Boolean
        Dim IsRet As Boolean = False
        Try
            ' The folder is created first so the native call can create the file inside it. The
            ' native return value is not examined, so True only means neither call threw.
            Mdl_FileFolder.CreateFolder(Mdl_FileFolder.GetFullPathFolder(GetLicenseFileName()))
            NSDRKCMakeDATE2(GetLicenseFileName())
            IsRet = True
        Catch ex As Exception
        End Try
        Return IsRet
    End Function

    Public Function GetFRTDateOrTime(ByRef IntRef_TimeKind As Integer, ByRef DateRef_Ret As DateTime) As Boolean
        Dim IsRet As Boolean = False
        ' The culture captured here is restored in Finally, so the thread's culture is the same on
        ' every exit path.
        Dim uiCultureInfo As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture

        Dim stTimeDate As String
        Dim stYear As String, stMonth As String, stDay As String
        Dim stHour As String, stMinite As String, stSecond As String
        Dim lngTimeDate As Integer
        Dim stDate As String = vbNullString

        Dim stTime As String

        ' IsDate and CDate parse with the current culture, so switching to invariant makes the
        ' year-first slash text and the colon text parse the same way whatever the user's regional
        ' settings are.
        Try
            '現在のスレッドのカルチャをインバリアントカルチャに変更する
            System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.InvariantCulture

            Select Case IntRef_TimeKind
                Case CstIntPub_FRT_MakeFile, CstIntPub_FRT_LastWriteFile, CstIntPub_FRT_StartProgram, CstIntPub_FRT_RegKeyWrite
                    lngTimeDate = NSDRKCGetTime2(IntRef_TimeKind, 0, GetLicenseFileName())
                    If lngTimeDate <> -1 Then
                        ' The date part is an integer read as YYYYMMDD and left-padded to 8
                        ' digits. For example, 12345 becomes 00012345 and then 0001/23/45, which
                        ' IsDate rejects, so False is returned.
                        stTimeDate = Microsoft.VisualBasic.Right("00000000" & CStr(lngTimeDate), 8)
                        stYear = Microsoft.VisualBasic.Left(stTimeDate, 4)
                        stMonth = Microsoft.VisualBasic.Mid(stTimeDate, 5, 2)
                        stDay = Microsoft.VisualBasic.Right(stTimeDate, 2)
                        stTimeDate = stYear & "/" & stMonth & "/" & stDay
                        If IsDate(stTimeDate) = True Then
                            stDate = stTimeDate
                            ' The time part is requested only after the date part has parsed, so a
                            ' bad date never reaches the second native call.
                            lngTimeDate = NSDRKCGetTime2(IntRef_TimeKind, 1, GetLicenseFileName())
                            If lngTimeDate <> -1 Then
                                ' The time part is read as HHMMSS. For example, 93005 pads to
                                ' 093005 and becomes 09:30:05.
                                stTimeDate = Microsoft.VisualBasic.Right("000000" & CStr(lngTimeDate), 6)
                                stHour = Microsoft.VisualBasic.Left(stTimeDate, 2)
                                stMinite = Microsoft.VisualBasic.Mid(stTimeDate, 3, 2)
                                stSecond = Microsoft.VisualBasic.Right(stTimeDate, 2)
                                stTimeDate = stHour & ":" & stMinite & ":" & stSecond

                                stTime = stTimeDate
                                ' DateRef_Ret is set only when both parts decode and the combined
                                ' text is a valid date. On any other path it keeps the caller's
                                ' value and False is returned.
                                If IsDate(stDate & " " & stTime) = True Then
                                    DateRef_Ret = CDate(stDate & " " & stTime)
                                    IsRet = True
                                End If
                            End If
                        End If
                    End If
            End Select
        Catch ex As Exception
        Finally
            'CultureInfoを復元する
            System.Threading.Thread.CurrentThread.CurrentCulture = uiCultureInfo
        End Try

        GetFRTDateOrTime = IsRet
    End Function

    ''' <summary>
    ''' Decodes the date part the same way as GetFRTDateOrTime but without switching culture, so
    ''' IsDate and CDate here follow the thread's current culture. The result carries a midnight
    ''' time of day.
    ''' </summary>
    Public Function GetFRTDate(ByRef IntRef_DayKind As Integer, ByRef DateRef_Ret As Date) As Boolean
        Dim IsRet As Boolean = False

        Dim stTimeDate As String
        Dim stYear As String, stMonth As String, stDay As String
        Dim lngTimeDate As Integer

        Try
            Select Case IntRef_DayKind
                Case CstIntPub_FRT_MakeFile, CstIntPub_FRT_LastWriteFile, CstIntPub_FRT_StartProgram, CstIntPub_FRT_RegKeyWrite
                    lngTimeDate = NSDRKCGetTime2(IntRef_DayKind, 0, GetLicenseFileName())
                    If lngTimeDate <> -1 Then
                        stTimeDate = Microsoft.VisualBasic.Right("00000000" & CStr(lngTimeDate), 8)
                        stYear = Microsoft.VisualBasic.Left(stTimeDate, 4)
                        stMonth = Microsoft.VisualBasic.Mid(stTimeDate, 5, 2)
                        stDay = Microsoft.VisualBasic.Right(stTimeDate, 2)
                        stTimeDate = stYear & "/" & stMonth & "/" & stDay
                        If IsDate(stTimeDate) = True Then
                            DateRef_Ret = CDate(stTimeDate)
                            IsRet = True
                        End If
                    End If
            End Select
        Catch ex As Exception
        End Try

        GetFRTDate = IsRet
    End Function

    Private Function GetLicenseFileName() As String
        ' Returns Nothing if building the path throws, and callers pass that on to the native
        ' functions as is.
        Dim strRet As String = vbNullString
        Try
            Dim strPath As String = vbNullString
            Dim StrRet_ApplicationName As String = vbNullString
            Dim StrRet_ApplicationFolderName As String = vbNullString
            Dim StrRet_ProgramName As String = vbNullString

            'Old アプリケーションフォルダ名の取得
            Call Mdl_ProgramRegKeyCheck.Fnc_GetAppAndProgramFloderName(StrRet_ApplicationName, StrRet_ApplicationFolderName, StrRet_ProgramName)

            'Old フォルダpath
            strPath = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & StrRet_ApplicationName & "\" & StrRet_ApplicationFolderName
            ' Gives CommonApplicationData\application name\folder name\base.FRT. The base is the
            ' shared license-check file name unless IsSingleProgramKey is True; in that case the
            ' program name is used, giving one file per program.
            If Mdl_ProgramRegKeyCheck.IsSingleProgramKey() = False Then
                strRet = strPath & "\" & Mdl_CYRIBEXSystemCommonInformation.StrPub_LicenseCheckFileName & ".FRT"
            Else
                strRet = strPath & "\" & StrRet_ProgramName & ".FRT"
            End If
        Catch ex As Exception

        End Try

        GetLicenseFileName = strRet
    End Function


End Module
