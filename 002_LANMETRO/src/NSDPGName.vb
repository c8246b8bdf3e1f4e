Option Explicit On

''' <summary>
''' ライセンス（プログラム名）情報の型。
''' CYRIBEX_PG_INFO と CYRIBEX_PG_Name_Info は CYRIBEXInfoFile がレコードとして読み書きする。
''' レコードの並びは宣言順で、各フィールドの長さは CYRIBEXStrcInfo が型名から決める
''' （文字列は VBFixedString の長さ）。
''' </summary>
Public Class NSDPGName

    ''' <summary>ライセンスファイルの拡張子（ファイル選択ダイアログのフィルター用）</summary>
    Public Const CstStr_LicenseExName As String = "LIC"

    ''' <summary>レコード内の文字列フィールドの長さ（バイト）</summary>
    Private Const CstInt_StringSize As Integer = 256

    ''' <summary>
    ''' 実行中プログラムのライセンス情報（ClsPub_PG_RUN_INFO）。
    ''' </summary>
    Public Class CYRIBEX_PG_INFO
        ''' <summary>
        ''' Records are laid out in this order with every string at CstInt_StringSize bytes.
        ''' Reordering or inserting fields, or changing that size, makes existing files read back
        ''' misaligned.
        ''' </summary>
        <VBFixedString(CstInt_StringSize)> Public Str_PgName As String               'プログラム名
        <VBFixedString(CstInt_StringSize)> Public Str_CustomizeName As String        'カスタマイズ名
        <VBFixedString(CstInt_StringSize)> Public Str_OkFileName As String           'OK(NG)結果出力用のファイル名
        <VBFixedString(CstInt_StringSize)> Public Str_LicenseFileName As String      'ライセンスファイル名
        Public Int32_PgNameNo As Int32                                                'プログラム名番号
        Public Int32_UsedLicenseNo As Int32                                           '使用ライセンス番号
        Public Int32_Priority01 As Int32                                              '優先度
        Public Int32_Priority02 As Int32
        Public Int32_Priority03 As Int32
        Public Int32_Priority04 As Int32
        Public Bln_StartDay As Boolean                                                '開始日を使用する
        Public Date_StartDay As Date                                                  '開始日
        Public Bln_EndDay As Boolean                                                  '終了日を使用する
        Public Date_EndDay As Date                                                    '終了日
    End Class

    ''' <summary>
    ''' ライセンスの名前ファイル（*.NAME）の内容。
    ''' </summary>
    Public Class CYRIBEX_PG_Name_Info
        <VBFixedString(CstInt_StringSize)> Public Str_PGName As String               'プログラム名
        <VBFixedString(CstInt_StringSize)> Public Str_CustomizeName As String        'カスタマイズ名
        <VBFixedString(CstInt_StringSize)> Public Str_UsedLicenseNo As String        '使用ライセンス番号（数字）
        <VBFixedString(CstInt_StringSize)> Public Str_Priority As String             '優先度（"1.2.3.4" 形式）
    End Class

    ''' <summary>
    ''' 任意クライアント情報。メンバーを使う呼び出し元はない。
    ''' </summary>
    Public Class CYRIBEX_ANY_CLIENT
    End Class

    ''' <summary>
    ''' 変換コードテーブル。表は Cls_Main.CYRIBEX_ChangeCodeTable のものを使う。
    ''' Using で使われるので IDisposable（解放する資源はない）。
    ''' </summary>
    Public Class CYRIBEX_ChangeCodeTable
        Inherits Cls_Main.CYRIBEX_ChangeCodeTable
        Implements IDisposable

        ''' <summary>
        ''' There is nothing to release, so the object stays usable after Dispose; everything else
        ''' comes from the base class.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Class
