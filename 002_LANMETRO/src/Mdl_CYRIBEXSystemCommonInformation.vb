' Holds program-wide state shared by the rest of the application: the system name, the program
' file name, the message title, license program names, the version numbers, the reset-on-start
' flag and command-run settings. System_Initialize stores the given system name and then reads the
' version file, so a system name found in that file replaces the one passed in. The version reader
' fills the three version integers and can fall back to 1.0.0. The setters only copy strings into
' these fields. Every routine swallows its exceptions, so callers never see a failure thrown from
' here.
Option Strict On
Option Explicit On

Imports System.Xml.Serialization

Module Mdl_CYRIBEXSystemCommonInformation

    ''' <summary>
    ''' Records the flag passed to the most recent version read; that flag decides whether the 1.0.0
    ''' fallback is applied.
    ''' </summary>
    Public BlnPub_SystemVersion As Boolean
    Public IntPub_SystemVersion_MajorNo As Integer
    Public IntPub_SystemVersion_MinorNo As Integer
    Public IntPub_SystemVersion_RevisionNo As Integer
    Public BlnPub_LicenseInfo As Boolean

#Region "定数宣言"

    Public Const CstPubStr_DataFileExName As String = "CYRIBEX"            '基本となる先頭の拡張子
    Public Const CstPubStr_GZipFileExName As String = "gz"             '基本となる圧縮の拡張子

#End Region

#Region "グローバル宣言(システム共通)"

    Public StrPub_SystemName As String = Nothing                        'システム名称
    Public StrPub_PgName As String = Nothing                            'pgファイル名称
    Public StrPub_MsgAppTitleName As String = Nothing                   'プログラム名称
    'リセット起動フラグ
    Private BlnMdl_StartResetStarting As Boolean = False                'クエリーなしリセットフラグ宣言
    ''' <summary>
    ''' Read by other code to decide whether settings should be reset at startup. It is changed only
    ''' by SetStartResetFlag, and only when the private flag above is True.
    ''' </summary>
    Public BlnPub_ResetStarting As Boolean = False                      'リセットフラグ宣言


    Public StrPub_CYRIBEX_WebAddress As String = "http://www.vendor.example/products/" 'NSDホームページアドレス

    Public StrPub_LicenseFileName As String = Nothing     'ライセンス認証PG名称
    Public StrPub_LicenseCheckFileName As String = Nothing     'ライセンス認証PG名称

    Public BlnPub_Command_Run As Boolean = False
    Public IntPub_Command_Run_WindowState As FormWindowState        '起動時のフォームの表示状態

#End Region

#Region "NSDシステム共通バージョンの取得"

    ''' <summary>
    ''' Reads Version.xml from the folder returned by GetMyPath and copies each non-empty element
    ''' into the public fields. A value that fails its check leaves the earlier field value
    ''' untouched.
    ''' </summary>
    Public Sub GetCYRIBEXSystemVersion(ByVal BlnVal_SystemVersionOn As Boolean)
        Try
            BlnPub_SystemVersion = BlnVal_SystemVersionOn
            Dim BlnSetVersionOk As Boolean = False
            Using objCYRIBEXFile As New CYRIBEXFile
                ' The directory separator is added here, so GetMyPath is expected to return a
                ' folder without a trailing separator.
                Dim StrLocalPath As String = objCYRIBEXFile.GetMyPath & IO.Path.DirectorySeparatorChar & "Version.xml"
                If objCYRIBEXFile.IsFile(StrLocalPath) = True Then
                    Dim BlnExceptionOccured As Boolean = False
                    Dim IntTryCount As Integer = 0
                    ' Each exception counts as one attempt and is followed by a pause. With a
                    ' retry count of 3, the first and second failures give counts 1 and 2 and
                    ' retry, and the third gives 3 and stops, so at most three reads occur.
                    Do
                        BlnExceptionOccured = False
                        Try
                            Dim SLXmlInfo As XmlSerializer = New XmlSerializer(GetType(CYRIBEXSystemCommon))
                            Using SW As New IO.FileStream(StrLocalPath, IO.FileMode.Open, IO.FileAccess.Read)
                                Dim SerialXmlRead As New CYRIBEXSystemCommon
                                SerialXmlRead = CType(SLXmlInfo.Deserialize(SW), CYRIBEXSystemCommon)
                                If String.IsNullOrEmpty(SerialXmlRead.SystemName) = False Then
                                    StrPub_SystemName = SerialXmlRead.SystemName       'システム名称
                                End If
                                ' IsNumeric guards the conversion, so text such as "3" becomes 3,
                                ' while text such as "abc" is skipped instead of throwing.
                                If String.IsNullOrEmpty(SerialXmlRead.VersionMajorNo) = False AndAlso
                                            IsNumeric(SerialXmlRead.VersionMajorNo) = True Then
                                    IntPub_SystemVersion_MajorNo = CType(SerialXmlRead.VersionMajorNo, Integer)
                                    ' Only the major number marks success. The minor and revision
                                    ' numbers alone do not prevent the fallback below.
                                    BlnSetVersionOk = True
                                End If
                                If String.IsNullOrEmpty(SerialXmlRead.VersionMinorNo) = False AndAlso
                                            IsNumeric(SerialXmlRead.VersionMinorNo) = True Then
                                    IntPub_SystemVersion_MinorNo = CType(SerialXmlRead.VersionMinorNo, Integer)
                                End If
                                If String.IsNullOrEmpty(SerialXmlRead.VersionRevisionNo) = False AndAlso
                                            IsNumeric(SerialXmlRead.VersionRevisionNo) = True Then
                                    IntPub_SystemVersion_RevisionNo = CType(SerialXmlRead.VersionRevisionNo, Integer)
                                End If
                                If String.IsNullOrEmpty(SerialXmlRead.PGName) = False Then
                                    StrPub_PgName = SerialXmlRead.PGName              'pgファイル名称
                                End If
                                SW.Close()
                                SerialXmlRead = Nothing
                            End Using
                            SLXmlInfo = Nothing
                        Catch ex As Exception
                            IntTryCount += 1
                            If IntTryCount < IntPub_FileReadWriteRetryCount Then
                                BlnExceptionOccured = True
                                System.Threading.Thread.Sleep(IntPub_FileReadWriteRetryTime)
                            End If
                        End Try
                    Loop While BlnExceptionOccured = True
                End If
            End Using
            ' The fallback applies only when the caller asked for it. It also overwrites minor and
            ' revision values that were parsed while the major number failed. A missing file, or
            ' exhausted retries, reaches this point with the success flag still False.
            If BlnVal_SystemVersionOn = True AndAlso
                   BlnSetVersionOk = False Then
                'xmlの読み込みが失敗した場合は、バージョン(1.0.0)を入れておく
                IntPub_SystemVersion_MajorNo = 1
                IntPub_SystemVersion_MinorNo = 0
                IntPub_SystemVersion_RevisionNo = 0
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "システム初期化時のフラグ設定"

    '---------------------------------------------------------------------
    '   機能：システム初期化時のフラグ設定
    ' 
    '   機能説明：システム初期化時のフラグ設定を行う。
    '       
    '   備考：起動時にShift を押せば設定を初期化する
    '       
    '---------------------------------------------------------------------
    Public Sub SetStartResetFlag()
        Try
            ' When the private flag is False, BlnPub_ResetStarting keeps whatever value it already
            ' had.
            If BlnMdl_StartResetStarting = True Then
                ' Shift is sampled at the moment of this call, so the call must happen while the
                ' user can still be holding the key during startup.
                If (Control.ModifierKeys And Keys.Shift) = Keys.Shift Then
                    BlnPub_ResetStarting = True
                    If CYRIBEXMsgBox("全ての設定を初期状態に戻して起動します。" & vbCrLf &
                            "よろしいですか？",
                             MessageBoxButtons.YesNo, Nothing, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, Nothing) = DialogResult.No Then
                        ' Answering No cancels the reset even though Shift was held.
                        BlnPub_ResetStarting = False
                    End If
                Else
                    BlnPub_ResetStarting = False
                End If
            End If
        Catch ex As Exception
            'エラーが発生した場合は何もしない
        End Try
    End Sub

#End Region

#Region "NSD系クラス用のシステム名称・プログラム設定"

    ''' <summary>
    ''' Copies one name into both license program fields. It returns True unless the assignment
    ''' throws.
    ''' </summary>
    Public Function SetSystemLProgramName(ByVal StrVal_SystemLProgramName As String) As Boolean
        Dim BlnReturn As Boolean = False
        Try
            StrPub_LicenseFileName = StrVal_SystemLProgramName          'ライセンス認証PG名称(レジストリ用)
            StrPub_LicenseCheckFileName = StrVal_SystemLProgramName     'ライセンス認証PG名称(タイトル用)
            BlnReturn = True
        Catch ex As Exception
            '未処理
        End Try
        Return BlnReturn
    End Function

#End Region

#Region "NSD共通メッセージのプログラム名称設定"

    ''' <summary>
    ''' Sets the title used by the shared message routine. It returns True unless the assignment
    ''' throws.
    ''' </summary>
    Public Function SetMsgAppTitleName(ByVal StrVal_ProgramName As String) As Boolean
        Dim BlnReturn As Boolean = False
        Try
            'NSD共通メッセージのプログラム名称設定
            StrPub_MsgAppTitleName = StrVal_ProgramName
            BlnReturn = True
        Catch ex As Exception
            '未処理
        End Try
        Return BlnReturn
    End Function

#End Region

#Region "システム初期設定"

    '---------------------------------------------------------------------
    '   機能：システム初期設定
    ' 
    '   機能説明：システム初期設定を行う。
    '       
    '---------------------------------------------------------------------
    Public Sub System_Initialize(ByVal StrPara_SystemName As String,
                                 ByVal BlnVal_SystemVersionIni As Boolean)
        Try
            ' Stored before the version read so that a system name in Version.xml, when present,
            ' wins over this argument.
            StrPub_SystemName = StrPara_SystemName
            'Systemバージョンの取得
            GetCYRIBEXSystemVersion(False)
            ' License information is marked as not yet obtained every time initialization runs.
            BlnPub_LicenseInfo = False
        Catch ex As Exception
            '未処理
        End Try
    End Sub

#End Region

End Module
