Imports LANMETRO.Mdl_ProgramRegKeyCheck
Public Class SFrm_About

#Region " システム情報列挙"
    ''' <summary>
    ''' システム情報アイテム名
    ''' </summary>
    Private Enum CYRIBEX_System_Info As Integer
        ''' <summary>
        ''' Values run 0 to 8 in declaration order, and SetsystemInfo adds one ListView row per
        ''' value in that order, so a new item needs a matching Case there and MAXINDEX moved to it.
        ''' </summary>
        Info_OSFullName = 0                'オペレーティングシステム
        Info_OSPlatform                    'プラットフォーム
        Into_OS64                          'システム種類
        Into_PGRunMode                     'プログラム動作モード
        Into_NetFramework
        Into_TotalPhysicalMemory           '合計物理メモリ
        Into_AvailablePhysicalMemory       '利用可能物理メモリ
        Into_TotalVirtualMemory            '合計仮想メモリ
        Into_AvailableVirtualMemory        '利用可能仮想メモリ

        ''' <summary>
        ''' Upper bound of the loop in SetsystemInfo; equal to the last item (8), which gives nine
        ''' rows.
        ''' </summary>
        MAXINDEX = Into_AvailableVirtualMemory
    End Enum
#End Region


#Region " 表示アイコンイメージ設定メソッド "
    ''' <summary>
    ''' Backing field for myIcon; read only in the Load handler, and only when there is no main form
    ''' or its icon gives no bitmap.
    ''' </summary>
    Private _myIcon As Icon = Nothing
    ''' <summary>
    ''' その他画面で与えられたIconイメージ
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property myIcon() As Icon
        Get
            Return _myIcon
        End Get
        Set(ByVal value As Icon)
            _myIcon = value
        End Set
    End Property
#End Region

    '
    ' 表示初期処理
    '
    Private Sub SFrm_About_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Helpers for the expiry check; created inside the Try and released in Finally.
        Dim n_cDate As CYRIBEXDate = Nothing
        Dim nCls As CYRIBEXDate.CYRIBEXDateDiff = Nothing
        Try

            ' Layout stays suspended while controls move and hide, and Finally resumes it even
            ' when an exception stops the setup partway; the empty Catch leaves any controls not
            ' yet reached as they were designed.
            Me.SuspendLayout()
            n_cDate = New CYRIBEXDate
            nCls = New CYRIBEXDate.CYRIBEXDateDiff

            Dim _PgName As String
            Dim _Ass As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly

            Dim _title As System.Reflection.AssemblyTitleAttribute = CType(System.Attribute.GetCustomAttribute(_Ass, GetType(System.Reflection.AssemblyTitleAttribute)), System.Reflection.AssemblyTitleAttribute)
            Dim _description As System.Reflection.AssemblyCopyrightAttribute = CType(System.Attribute.GetCustomAttribute(_Ass, GetType(System.Reflection.AssemblyCopyrightAttribute)), System.Reflection.AssemblyCopyrightAttribute)
            Dim strIniFilePath As String
            Dim strIniSection As String
            Dim strIniKeyName As String
            Dim strUserName As String = ""
            ' Height freed by hiding the license group; it stays 0 when the group is shown, so the
            ' later upward shifts move nothing.
            Dim IntVal As Integer = 0

            ' The main form's icon takes precedence over myIcon; if neither yields a bitmap,
            ' Pic_Icon keeps its designer image.
            If Not My.Application.ApplicationContext.MainForm Is Nothing AndAlso Not My.Application.ApplicationContext.MainForm.Icon.ToBitmap Is Nothing Then
                Pic_Icon.Image = My.Application.ApplicationContext.MainForm.Icon.ToBitmap
            ElseIf Not _myIcon Is Nothing AndAlso Not _myIcon.ToBitmap Is Nothing Then
                Pic_Icon.Image = _myIcon.ToBitmap
            End If

            ' Window title source, first match of: the run-info program name, the assembly title
            ' when no system version is in use, otherwise the system name; a result of only spaces
            ' falls back to the assembly's simple name.
            If Not String.IsNullOrEmpty(ClsPub_PG_RUN_INFO.Str_PgName) Then
                _PgName = ClsPub_PG_RUN_INFO.Str_PgName
            ElseIf Not Mdl_CYRIBEXSystemCommonInformation.BlnPub_SystemVersion Then
                _PgName = _title.Title
            Else
                _PgName = Mdl_CYRIBEXSystemCommonInformation.StrPub_SystemName
            End If
            If "" = Trim(_PgName) Then
                _PgName = Reflection.Assembly.GetExecutingAssembly.GetName.Name
            End If
            'タイトル
            Me.Text = _PgName & "のバージョン情報"
            ' _PgName is reused for the label text with its own order: StrPub_PgName if set, else
            ' the assembly title, again falling back to the assembly name when blank.
            If String.IsNullOrEmpty(Mdl_CYRIBEXSystemCommonInformation.StrPub_PgName) Then
                _PgName = _title.Title
            Else
                _PgName = Mdl_CYRIBEXSystemCommonInformation.StrPub_PgName
            End If
            If "" = Trim(_PgName) Then
                _PgName = Reflection.Assembly.GetExecutingAssembly.GetName.Name
            End If

            Dim strLblApplicationTitle As String = _PgName
            ' The customization name is appended in parentheses unless it already starts with "(";
            ' e.g. App with Std gives App(Std), while (Std) is appended unchanged as App(Std).
            If Not String.IsNullOrEmpty(StrPub_CustomizationDispName) Then
                Dim strKakko As String = Nothing
                If StrPub_CustomizationDispName.StartsWith("("c) Then
                    strKakko = StrPub_CustomizationDispName
                Else
                    strKakko = "(" & StrPub_CustomizationDispName & ")"
                End If
                strLblApplicationTitle = strLblApplicationTitle & strKakko
            End If

            'アプリケーションタイトル
            Label1.Text = strLblApplicationTitle

            'バージョン
            If Not Mdl_CYRIBEXSystemCommonInformation.BlnPub_SystemVersion Then
                _PgName = "バージョン " & FileVersionInfo.GetVersionInfo( _
                                        System.Reflection.Assembly.GetExecutingAssembly.Location).FileMajorPart _
                & "." & FileVersionInfo.GetVersionInfo( _
                                        System.Reflection.Assembly.GetExecutingAssembly.Location).FileMinorPart _
                & "." & FileVersionInfo.GetVersionInfo( _
                                        System.Reflection.Assembly.GetExecutingAssembly.Location).FileBuildPart
            Else
                ' With a system version in use both are shown, e.g. システムバージョン 3.0.1, three spaces,
                ' then プログラムバージョン 2.1.305.
                _PgName = "システムバージョン " & Mdl_CYRIBEXSystemCommonInformation.IntPub_SystemVersion_MajorNo.ToString _
                & "." & Mdl_CYRIBEXSystemCommonInformation.IntPub_SystemVersion_MinorNo.ToString _
                & "." & Mdl_CYRIBEXSystemCommonInformation.IntPub_SystemVersion_RevisionNo.ToString

                _PgName = _PgName & "   "

                _PgName = _PgName & "プログラムバージョン " & FileVersionInfo.GetVersionInfo( _
                                        System.Reflection.Assembly.GetExecutingAssembly.Location).FileMajorPart _
                & "." & FileVersionInfo.GetVersionInfo( _
                                        System.Reflection.Assembly.GetExecutingAssembly.Location).FileMinorPart _
                & "." & FileVersionInfo.GetVersionInfo( _
                                        System.Reflection.Assembly.GetExecutingAssembly.Location).FileBuildPart
            End If

            Label2.Text = _PgName

            ' License number, then the four Priority values joined with dots, e.g. 1, 2, 0 and 5
            ' give 1.2.0.5.
            L_No.Text = ClsPub_PG_RUN_INFO.Int32_UsedLicenseNo.ToString
            L_Info.Text = ClsPub_PG_RUN_INFO.Int32_Priority01.ToString & "." & _
                          ClsPub_PG_RUN_INFO.Int32_Priority02.ToString & "." & _
                          ClsPub_PG_RUN_INFO.Int32_Priority03.ToString & "." & _
                          ClsPub_PG_RUN_INFO.Int32_Priority04.ToString

            ' With license info off, the group's height plus a 10-pixel gap is collected, e.g. a
            ' 60-pixel group gives IntVal 70, and every control below it moves up by that much
            ' further down.
            If Mdl_CYRIBEXSystemCommonInformation.BlnPub_LicenseInfo = False Then
                IntVal = GB_UsedLicense.Height + 10
            End If

            GB_UsedLicense.Visible = Mdl_CYRIBEXSystemCommonInformation.BlnPub_LicenseInfo

            ' In VB an unset string compares equal to "", so a missing customize name hides the
            ' label just as an empty one does.
            If ("" = ClsPub_PG_RUN_INFO.Str_CustomizeName) Then
                With Lbl_CustomizeName
                    .Visible = False
                    .Enabled = False
                End With
            Else
                With Lbl_CustomizeName
                    .Text = ClsPub_PG_RUN_INFO.Str_CustomizeName
                    .Visible = True
                    .Enabled = True
                End With
            End If

            ' The expiry row appears only when Bln_EndDay is set; a negative DateDiff result from
            ' now to Date_EndDay replaces the caption with the expired message and hides the date,
            ' while zero or more shows the date as yyyy/MM/dd.
            If ClsPub_PG_RUN_INFO.Bln_EndDay = True Then
                Dim _Rtn As Integer = nCls.DateDiff(DateInterval.Day, Now, _
                        ClsPub_PG_RUN_INFO.Date_EndDay, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                If 0 > _Rtn Then
                    With Lbl_Day
                        .Text = "有効期限が切れています。"
                        .Visible = True
                        .Enabled = True
                    End With
                    With Lbl_DayValue
                        .Visible = False
                        .Enabled = False
                    End With
                Else
                    With Lbl_Day
                        .Visible = True
                        .Enabled = True
                    End With
                    With Lbl_DayValue
                        .Text = n_cDate.DateFormat(ClsPub_PG_RUN_INFO.Date_EndDay, "yyyy/MM/dd")
                        .Visible = True
                        .Enabled = True
                    End With
                End If
            Else
                With Lbl_Day
                    .Visible = False
                    .Enabled = False
                End With
                With Lbl_DayValue
                    .Visible = False
                    .Enabled = False
                End With
            End If

            '著作権
            With Label3
                .Text = _description.Copyright
                .Top = .Top - IntVal
            End With

            With Label4
                .Top = .Top - IntVal
            End With
            With GroupBox1
                .Top = .Top - IntVal
            End With

            With Lbl_System
                .Top = .Top - IntVal
            End With
            With ListView1
                .Top = .Top - IntVal
            End With
            With GroupBox2
                .Top = .Top - IntVal
            End With

            ' A normal program hides Panel2 and Label4 and keeps Panel1; a sample program hides
            ' Panel1 instead and shows the user name in Label4.
            If False = Mdl_ProgramRegKeyCheck.BlnPub_SampleProgram Then
                With Panel2
                    .Visible = False
                End With
                ' The extra 32 is removed in this branch only; both branches subtract IntVal once
                ' from the form height.
                Me.Height -= 32
                Me.Height -= IntVal

                Label4.Visible = False

                With Panel1
                    .Top = Panel1.Top - IntVal
                End With
            Else
                With Panel1
                    .Visible = False
                End With
                With Panel2
                    .Top = Panel2.Top - IntVal
                End With
                Me.Height -= IntVal
                Dim strCOMPANYName As String = Nothing
                Dim strSYSTEMName As String = Nothing
                Dim strPGRegKeyName As String = Nothing
                Dim desPath As String = Nothing

                ' Company, system and key names come back through the arguments and make up the
                ' INI path below.
                Fnc_GetAppAndProgramFloderName(strCOMPANYName, strSYSTEMName, strPGRegKeyName)
                ' Base folder: common application data, else per-user application data, else
                ' lcls.GetMyPath; the file is base, company, system, then key plus .INI joined
                ' with the directory separator, e.g. C:\ProgramData\A\B\C.INI.
                desPath = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)

                Dim strINIFloder As String = Nothing

                Using lcls As New CYRIBEXFile
                    If String.IsNullOrEmpty(desPath) Then
                        desPath = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                        If String.IsNullOrEmpty(desPath) Then
                            'ini保存フォルダ(共通)
                            strINIFloder = lcls.GetMyPath() & System.IO.Path.DirectorySeparatorChar & strCOMPANYName & System.IO.Path.DirectorySeparatorChar & strSYSTEMName
                        Else
                            'ini保存フォルダ(共通)
                            strINIFloder = desPath.Trim & System.IO.Path.DirectorySeparatorChar & strCOMPANYName & System.IO.Path.DirectorySeparatorChar & strSYSTEMName
                        End If
                    Else
                        'ini保存フォルダ(共通)
                        strINIFloder = desPath.Trim & System.IO.Path.DirectorySeparatorChar & strCOMPANYName & System.IO.Path.DirectorySeparatorChar & strSYSTEMName
                    End If
                    strIniFilePath = strINIFloder & System.IO.Path.DirectorySeparatorChar & strPGRegKeyName & ".INI"
                    strIniSection = "USER"
                    strIniKeyName = "Name"
                    'データ取得
                    lcls.GetProfileStr(strIniFilePath, strIniSection, strIniKeyName, strUserName)
                End Using
                Label4.Text = "ユーザー名：" & strUserName
            End If

            ' Runs last, inside the same Try, so an exception earlier in Load leaves ListView1
            ' empty.
            SetsystemInfo()

        Catch ex As Exception
        Finally
            nCls = Nothing
            n_cDate = Nothing
            Me.ResumeLayout()
        End Try
    End Sub

    ''' <summary>
    ''' システム環境情報を表示する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetsystemInfo()
        ' Adds one row per enum value from 0 to MAXINDEX; ListView1 needs at least two columns,
        ' and an exception stops adding rows with no error shown.
        Try
            With ListView1
                .Columns(0).Width = 200
                .Columns(1).Width = 200

                'システムインフォメーション
                For _Lop01 As Integer = 0 To CInt(CYRIBEX_System_Info.MAXINDEX)
                    Dim _Str_Item As String = Nothing
                    Dim _ull_MemoryValue As ULong = Nothing
                    Dim _ull_MemoryPer As ULong = Nothing
                    Dim _Str_Value As String = Nothing
                    Select Case _Lop01
                        Case CYRIBEX_System_Info.Info_OSFullName
                            _Str_Item = "オペレーティングシステム"
                            _Str_Value = My.Computer.Info.OSFullName
                        Case CYRIBEX_System_Info.Info_OSPlatform
                            _Str_Item = "プラットフォーム"
                            _Str_Value = My.Computer.Info.OSPlatform
                        Case CYRIBEX_System_Info.Into_OS64
                            _Str_Item = "システム種類"
                            Try
                                ' On Windows NT platforms the machine-level PROCESSOR_ARCHITECTURE
                                ' decides: missing or x86 means 32-bit and any other value 64-bit;
                                ' other platforms report 32-bit, and a failure reports 不明.
                                If (System.Environment.OSVersion.Platform = PlatformID.Win32NT) Then
                                    Dim architecture As String = System.Environment.GetEnvironmentVariable("PROCESSOR_ARCHITECTURE", _
                                                                      EnvironmentVariableTarget.Machine)
                                    If (architecture Is Nothing OrElse architecture = "x86") Then
                                        _Str_Value = "32ビットオペレーティングシステム"
                                    Else
                                        _Str_Value = "64ビットオペレーティングシステム"
                                    End If
                                Else
                                    _Str_Value = "32ビットオペレーティングシステム"
                                End If
                            Catch ex As Exception
                                _Str_Value = "不明"
                            End Try
                        Case CYRIBEX_System_Info.Into_PGRunMode
                            _Str_Item = "プログラム動作モード"
                            ' Pointer size in bytes of the running process, 4 for a 32-bit process
                            ' and 8 for a 64-bit one, so this row can differ from the OS row
                            ' above.
                            Select Case IntPtr.Size
                                Case 4
                                    _Str_Value = "32ビットモード"
                                Case 8
                                    _Str_Value = "64ビットモード"
                                Case 16
                                    _Str_Value = "128ビットモード"
                                Case Else
                                    _Str_Value = "不明"
                            End Select
                        Case CYRIBEX_System_Info.Into_NetFramework
                            _Str_Item = ".NET Framework"
                            ' Version string of the runtime the process is running on, such as
                            ' v4.0.30319.
                            _Str_Value = System.Runtime.InteropServices.RuntimeEnvironment.GetSystemVersion.ToString
                        Case CYRIBEX_System_Info.Into_TotalPhysicalMemory
                            _Str_Item = "合計物理メモリ"
                            _ull_MemoryValue = My.Computer.Info.TotalPhysicalMemory
                        Case CYRIBEX_System_Info.Into_AvailablePhysicalMemory
                            _Str_Item = "利用可能物理メモリ"
                            _ull_MemoryValue = My.Computer.Info.AvailablePhysicalMemory
                        Case CYRIBEX_System_Info.Into_TotalVirtualMemory
                            _Str_Item = "合計仮想メモリ"
                            _ull_MemoryValue = My.Computer.Info.TotalVirtualMemory
                        Case CYRIBEX_System_Info.Into_AvailableVirtualMemory
                            _Str_Item = "利用仮想メモリ"
                            _ull_MemoryValue = My.Computer.Info.AvailableVirtualMemory
                    End Select
                    ' Only the memory rows, indices 5 to 8, need formatting; the other rows
                    ' already hold their text.
                    Select Case _Lop01
                        Case CYRIBEX_System_Info.Into_TotalPhysicalMemory To _
                             CYRIBEX_System_Info.Into_AvailableVirtualMemory

                            ' Bytes become hundredths of a GiB (1073741824 bytes), rounded; under
                            ' 100 the value is shown in MB, otherwise in GB. E.g. 536870912 bytes
                            ' gives 50, shown as 512.00 MB; 8589934592 gives 800, shown as 8.00
                            ' GB.
                            _ull_MemoryPer = CULng(_ull_MemoryValue / CLng(1073741824) * 100)
                            If 100 > CDec(_ull_MemoryPer) Then
                                _Str_Value = Format(CType((_ull_MemoryValue / 1048576), Double), "#.00") & " MB"
                            Else
                                _ull_MemoryValue = _ull_MemoryPer
                                _Str_Value = Format(CSng(_ull_MemoryPer) / 100, "#.00") & " GB"
                            End If
                    End Select
                    ' Item name goes in the first column and the value in the second as a
                    ' sub-item.
                    .Items.Add(_Str_Item).SubItems.Add(_Str_Value)
                Next
            End With
        Catch ex As Exception
        End Try
    End Sub

#Region "OKボタン クリック時の処理"
    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        Try
            Me.Close()
        Catch ex As Exception
            ' 終了クリック時エラーログに出してもしょうがない、
            ' ってかこのエラーがでること事体ないでしょ。
        End Try
    End Sub
#End Region

    '
    ' ホームページアドレスクリック時
    '
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            ' The label's own text is passed to the shell, so it must be something the shell can
            ' open; disposing the Process object after Start does not end the launched program,
            ' and any failure is ignored.
            Using _Prc As New System.Diagnostics.Process()
                With _Prc.StartInfo
                    .FileName = DirectCast(sender, Windows.Forms.LinkLabel).Text
                    .UseShellExecute = True
                End With
                _Prc.Start()
            End Using
        Catch ex As Exception
        End Try
    End Sub

    '
    ' メールアドレスクリック時
    '
    Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        Try
            Using _Prc As New System.Diagnostics.Process()
                With _Prc.StartInfo
                    ' The mailto: prefix makes the shell open the default mail program with the
                    ' label text as recipient.
                    .FileName = "mailto:" & DirectCast(sender, Windows.Forms.LinkLabel).Text
                    .UseShellExecute = True
                End With
                _Prc.Start()
            End Using
        Catch ex As Exception
        End Try
    End Sub

End Class
