Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop

''' <summary>
''' Excel操作(起動・ワークブックのオープン/保存/クローズ・シート選択・終了)
''' </summary>
''' <remarks>
''' Excelは CreateObject("Excel.Application") で一度だけ起動し、モジュール内で共有する。
''' Linux/Mono では stubs/ExcelInterop の代替アセンブリ(Excel本体ではない)がこれに応える。
''' </remarks>
Public Module Mdl_Excel

#Region "宣言"
    ''' <summary>メニューバー(リボン)の表示方法</summary>
    Public Enum MenuBarDispStyle
        ''' <summary>変更しない</summary>
        NotChange = 0
        ''' <summary>非表示にする</summary>
        VisibleOff = 1
    End Enum

    ''' <summary>シート一覧の接頭辞(3文字): 表示シート</summary>
    Public Const CstPub_SheetList_Visible As String = "VS:"
    ''' <summary>シート一覧の接頭辞(3文字): 非表示シート</summary>
    Public Const CstPub_SheetList_Hidden As String = "HS:"
    ''' <summary>シート一覧の接頭辞(3文字): 完全非表示シート</summary>
    Public Const CstPub_SheetList_VeryHidden As String = "VH:"

    ''' <summary>SelectSheetList で複数シートを指定するときの区切り文字(シート名に使えない文字)</summary>
    Public Const CstPub_SheetList_Separator As Char = ":"c

    'Excelアプリケーション(一つだけ起動して共有する)
    Private ObjCls_ExcelApp As Excel.Application = Nothing

    'メニューバー(リボン)を非表示にしたかどうか
    Private BlnCls_MenuBarVisibleOff As Boolean = False
#End Region

#Region "Excelの起動・終了"
    ' ************************************************************************************************
    '   機能      : Excelを起動する
    '
    '   返り値    : なし(SngRef_Version にExcelのバージョンを返す)
    '
    '   機能説明  : 起動していなければ CreateObject で起動する。起動済みならそのExcelを使う。
    '               BlnVal_Visible = True のときExcelを表示する(False のときは表示状態を変えない)。
    '
    '   備考      : 起動できなかったときは何もしない(後の OpenWorkBook が False を返す)
    ' ************************************************************************************************
    Public Sub LoadExcel(ByRef SngRef_Version As Single,
                         ByVal BlnVal_Visible As Boolean,
                         ByVal StyleVal_MenuBar As MenuBarDispStyle)

        ' Every failure here, such as Excel not being installed, is swallowed. ObjCls_ExcelApp can
        ' then stay Nothing and SngRef_Version keeps whatever the caller passed in. Later routines
        ' test the field for Nothing instead of receiving an error.
        Try
            'Excel起動
            If ObjCls_ExcelApp Is Nothing Then
                ' Only runs while the shared field is empty, so repeated calls reuse one instance
                ' and just apply their Visible and menu settings to it. With Option Strict Off,
                ' the Object returned by CreateObject is assigned to the typed field without a
                ' cast.
                ObjCls_ExcelApp = CreateObject("Excel.Application")
            End If

            'バージョン取得("16.0" など)
            SngRef_Version = CSng(Val(ObjCls_ExcelApp.Version))

            '表示
            If BlnVal_Visible Then
                ' Only ever turns visibility on. Passing False leaves an instance that is already
                ' visible as it is.
                ObjCls_ExcelApp.Visible = True
            End If

            'メニューバー(リボン)の表示
            If StyleVal_MenuBar = MenuBarDispStyle.VisibleOff Then
                ' The Excel 4 macro hides the ribbon for the whole application, not for one
                ' workbook, so it stays hidden until ExcelEnd restores it or Excel closes.
                ObjCls_ExcelApp.ExecuteExcel4Macro("SHOW.TOOLBAR(""Ribbon"",False)")
                ' Records that this module hid the ribbon, so ExcelEnd shows it again only in that
                ' case.
                BlnCls_MenuBarVisibleOff = True
            End If

        Catch ex As Exception

        End Try
    End Sub

    ' ************************************************************************************************
    '   機能      : Excelを終了する
    '
    '   返り値    : なし
    '
    '   機能説明  : BlnVal_Quit = True のときExcelを終了(Quit)してから解放する。
    '               False のときは解放のみ(参照がなくなるとExcelは終了する)。
    '               BlnVal_MenuBarRestore = True のとき、非表示にしたメニューバー(リボン)を元に戻す。
    '
    '   備考      : 起動していなければ何もしない。次の LoadExcel で新しく起動する。
    ' ************************************************************************************************
    Public Sub ExcelEnd(ByVal BlnVal_Quit As Boolean,
                        ByVal BlnVal_MenuBarRestore As Boolean)

        ' With no instance there is nothing to restore, quit or release.
        If ObjCls_ExcelApp Is Nothing Then
            Exit Sub
        End If

        ' Kept in its own Try so that a failed ribbon restore cannot stop the Quit and release
        ' below.
        Try
            'メニューバー(リボン)を戻す
            If BlnVal_MenuBarRestore AndAlso BlnCls_MenuBarVisibleOff Then
                ' Runs only when the caller asks for a restore and this module hid the ribbon
                ' earlier.
                ObjCls_ExcelApp.ExecuteExcel4Macro("SHOW.TOOLBAR(""Ribbon"",True)")
                BlnCls_MenuBarVisibleOff = False
            End If
        Catch ex As Exception

        End Try

        Try
            'Excel終了
            If BlnVal_Quit Then
                ' Without Quit, only this module's COM reference is dropped.
                ObjCls_ExcelApp.Quit()
            End If
        Catch ex As Exception

        Finally
            'COM解放
            ReleaseComObject(ObjCls_ExcelApp)
            ' Cleared in Finally even if Quit throws, so the next LoadExcel starts a fresh
            ' instance instead of reusing a dead one.
            ObjCls_ExcelApp = Nothing
            ' The flag belongs to the instance just dropped, so it is reset along with the field.
            BlnCls_MenuBarVisibleOff = False
        End Try
    End Sub
#End Region

#Region "ワークブック"
    ' ************************************************************************************************
    '   機能      : ワークブックを開く
    '
    '   返り値    : 終了ステータス(Boolean) True=正常終了、False=異常終了
    '
    '   機能説明  : LoadExcel で起動したExcelでワークブックを開き、ObjRef_WorkBook に返す。
    '               BlnVal_ReadOnly = True で読み取り専用、BlnVal_AddToMru = True で最近使ったファイルに追加する。
    '
    '   備考      : 開けなかったときは ObjRef_WorkBook = Nothing
    ' ************************************************************************************************
    Public Function OpenWorkBook(ByVal StrVal_FileName As String,
                                 ByRef ObjRef_WorkBook As Excel.Workbook,
                                 ByVal BlnVal_ReadOnly As Boolean,
                                 ByVal BlnVal_AddToMru As Boolean) As Boolean

        ' Starts False and becomes True only when Open returns a workbook.
        Dim BlnRet_Data As Boolean = False '戻り値
        Dim ObjVal_WorkBooks As Excel.Workbooks = Nothing

        ' Cleared first so that the caller sees Nothing on every failure path, including when
        ' Excel was never started.
        ObjRef_WorkBook = Nothing

        Try
            ' If LoadExcel failed, this returns False without raising an error.
            If ObjCls_ExcelApp IsNot Nothing Then
                ' The Workbooks collection is kept in a local so that this intermediate COM
                ' reference can be released in Finally.
                ObjVal_WorkBooks = ObjCls_ExcelApp.Workbooks
                ' Named arguments pass only these three settings, and every other Open parameter
                ' keeps Excel's default.
                ObjRef_WorkBook = ObjVal_WorkBooks.Open(Filename:=StrVal_FileName, ReadOnly:=BlnVal_ReadOnly, AddToMru:=BlnVal_AddToMru)
                BlnRet_Data = (ObjRef_WorkBook IsNot Nothing)
            End If
        Catch ex As Exception
            ' On an exception the caller gets Nothing together with the False return.
            ObjRef_WorkBook = Nothing
        Finally
            '後処理
            ReleaseComObject(ObjVal_WorkBooks)
            ' Only the collection is released here. The workbook now belongs to the caller, who
            ' frees it through Close or CloseWorkBook.
            ObjVal_WorkBooks = Nothing
        End Try

        Return BlnRet_Data
    End Function

    ' ************************************************************************************************
    '   機能      : ワークブックを別名で保存する
    '
    '   返り値    : なし
    '
    '   機能説明  : XffVal_FileFormat の形式で StrVal_FileName に保存する(上書き確認は表示しない)。
    '               BlnVal_AddToMru = True で最近使ったファイルに追加する。
    '
    '   備考      : 保存できなかったときは例外を呼び出し元に返す
    ' ************************************************************************************************
    Public Sub SaveAs(ByVal ObjVal_WorkBook As Excel.Workbook,
                      ByVal StrVal_FileName As String,
                      ByVal XffVal_FileFormat As Excel.XlFileFormat,
                      ByVal BlnVal_AddToMru As Boolean)

        ' The default matters only if reading DisplayAlerts throws. The Finally block then writes
        ' True back.
        Dim BlnVal_DisplayAlerts As Boolean = True

        ' There is no Catch, so save errors reach the caller, but only after Finally has restored
        ' the alert setting.
        Try
            '確認メッセージを表示しない
            If ObjCls_ExcelApp IsNot Nothing Then
                ' The previous value is saved so that the caller's own setting is restored, rather
                ' than the setting being forced to True.
                BlnVal_DisplayAlerts = ObjCls_ExcelApp.DisplayAlerts
                ' Turning alerts off stops Excel from asking before it overwrites an existing
                ' file.
                ObjCls_ExcelApp.DisplayAlerts = False
            End If

            '保存
            ObjVal_WorkBook.SaveAs(Filename:=StrVal_FileName, FileFormat:=XffVal_FileFormat, AddToMru:=BlnVal_AddToMru)

        Finally
            '確認メッセージの表示を戻す
            Try
                ' Errors during the restore are swallowed by the inner Try, so the exception that
                ' propagates is the one from SaveAs.
                If ObjCls_ExcelApp IsNot Nothing Then
                    ObjCls_ExcelApp.DisplayAlerts = BlnVal_DisplayAlerts
                End If
            Catch ex As Exception
            End Try
        End Try
    End Sub

    ' ************************************************************************************************
    '   機能      : ワークブックを閉じる(保存しない)
    '
    '   返り値    : なし
    '
    '   機能説明  : 変更を保存せずに閉じ、解放して ObjRef_WorkBook = Nothing にする
    '
    '   備考      : 
    ' ************************************************************************************************
    Public Sub CloseWorkBook(ByRef ObjRef_WorkBook As Excel.Workbook)
        ' Passing False discards any unsaved edits.
        Close(ObjRef_WorkBook, False)
    End Sub

    ' ************************************************************************************************
    '   機能      : ワークブックを閉じる
    '
    '   返り値    : なし
    '
    '   機能説明  : ObjVal_SaveChanges を Workbook.Close の SaveChanges に渡す(Nothing のときは保存しない)。
    '               閉じた後、解放して ObjRef_WorkBook = Nothing にする。
    '
    '   備考      : Nothing や既に閉じたワークブックを渡してもエラーにしない
    ' ************************************************************************************************
    Public Sub Close(ByRef ObjRef_WorkBook As Excel.Workbook,
                     ByVal ObjVal_SaveChanges As Object)

        ' Errors from Close are swallowed, but the workbook is always released in Finally.
        Try
            If ObjRef_WorkBook IsNot Nothing Then
                ' When SaveChanges is Nothing, False is substituted, so the default is to discard
                ' changes.
                If ObjVal_SaveChanges Is Nothing Then
                    ObjVal_SaveChanges = False
                End If
                ' Passed as Object, so the caller may supply True, False or any value that
                ' Workbook.Close accepts for SaveChanges.
                ObjRef_WorkBook.Close(SaveChanges:=ObjVal_SaveChanges)
            End If
        Catch ex As Exception

        Finally
            'COM解放
            ReleaseComObject(ObjRef_WorkBook)
            ' Because the parameter is ByRef, the caller's variable is cleared too. Calling Close
            ' again then stops at the Nothing test.
            ObjRef_WorkBook = Nothing
        End Try
    End Sub

    ' ************************************************************************************************
    '   機能      : ワークブックを表示する
    '
    '   返り値    : なし
    '
    '   機能説明  : Excelを表示し、BlnVal_Activate = True のときワークブックをアクティブにする
    '
    '   備考      : 
    ' ************************************************************************************************
    Public Sub ShowWorkbook(ByVal ObjVal_WorkBook As Excel.Workbook,
                            ByVal BlnVal_Activate As Boolean)

        ' Exceptions are swallowed, including the one raised when ObjVal_WorkBook is Nothing and
        ' activation is requested.
        Try
            If ObjCls_ExcelApp IsNot Nothing Then
                ' Sets Visible only while Excel is hidden.
                If Not ObjCls_ExcelApp.Visible Then
                    ObjCls_ExcelApp.Visible = True
                End If
            End If

            If BlnVal_Activate Then
                ObjVal_WorkBook.Activate()
            End If

        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "シート"
    ' ************************************************************************************************
    '   機能      : シート一覧を取得する
    '
    '   返り値    : 終了ステータス(Boolean) True=正常終了、False=異常終了
    '
    '   機能説明  : ワークブックのワークシート名を、Excelの並び順で StrRef_SheetNames に返す。
    '               各要素は接頭辞3文字 + シート名(例: "VS:Sheet1")。シート名は Mid(要素, 4) で取り出す。
    '                 接頭辞  VS: 表示  HS: 非表示  VH: 完全非表示
    '               StrVal_SheetName が空でなければ、それに一致する(Like)シートだけを返す。
    '               BlnVal_Visible = True で表示シート、BlnVal_Hidden = True で非表示シートを含める。
    '
    '   備考      : 該当シートがなければ True で IntRef_SheetCount = 0、StrRef_SheetNames = Nothing
    ' ************************************************************************************************
    Public Function GetUsedSheetList(ByVal ObjVal_WorkBook As Excel.Workbook,
                                     ByVal StrVal_SheetName As String,
                                     ByRef StrRef_SheetNames() As String,
                                     ByRef IntRef_SheetCount As Integer,
                                     ByVal BlnVal_Visible As Boolean,
                                     ByVal BlnVal_Hidden As Boolean) As Boolean

        ' Becomes True only after every sheet has been examined.
        Dim BlnRet_Data As Boolean = False '戻り値
        Dim ObjVal_Sheets As Excel.Sheets = Nothing

        ' Reset at the start so that an empty result and a failure both leave Nothing and 0. The
        ' return value is what tells the two apart.
        StrRef_SheetNames = Nothing
        IntRef_SheetCount = 0

        Try
            ' The Worksheets collection holds worksheets only, so chart sheets never appear in the
            ' list.
            ObjVal_Sheets = ObjVal_WorkBook.Worksheets

            ' The collection is 1-based. Count is evaluated once, when the For loop starts.
            For IntVal_Loop As Integer = 1 To ObjVal_Sheets.Count
                Dim ObjVal_Sheet As Excel.Worksheet = Nothing
                Try
                    ' Each sheet is released in the inner Finally even when a property read
                    ' throws. That exception then reaches the outer Catch, which discards the
                    ' partial list.
                    ObjVal_Sheet = ObjVal_Sheets.Item(IntVal_Loop)

                    Dim StrVal_Name As String = ObjVal_Sheet.Name
                    Dim StrVal_Prefix As String
                    Dim BlnVal_Target As Boolean

                    '表示状態
                    Select Case ObjVal_Sheet.Visible
                        ' Visible sheets are included according to BlnVal_Visible. Both hidden
                        ' states are included according to BlnVal_Hidden.
                        Case Excel.XlSheetVisibility.xlSheetVisible
                            StrVal_Prefix = CstPub_SheetList_Visible
                            BlnVal_Target = BlnVal_Visible
                        Case Excel.XlSheetVisibility.xlSheetVeryHidden
                            StrVal_Prefix = CstPub_SheetList_VeryHidden
                            BlnVal_Target = BlnVal_Hidden
                        ' Covers xlSheetHidden and any value other than the two cases above.
                        Case Else
                            StrVal_Prefix = CstPub_SheetList_Hidden
                            BlnVal_Target = BlnVal_Hidden
                    End Select

                    'シート名の条件
                    If BlnVal_Target AndAlso Not String.IsNullOrEmpty(StrVal_SheetName) Then
                        ' Like uses pattern syntax. "Sheet*" matches "Sheet1", but a name such as
                        ' "Data#1" does not match itself, because # in the pattern matches only a
                        ' digit.
                        BlnVal_Target = (StrVal_Name Like StrVal_SheetName)
                    End If

                    If BlnVal_Target Then
                        ' Grows the array one slot per match. The index is the count before the
                        ' increment, so three matches fill 0 to 2 and leave the count at 3.
                        ReDim Preserve StrRef_SheetNames(IntRef_SheetCount)
                        StrRef_SheetNames(IntRef_SheetCount) = StrVal_Prefix & StrVal_Name
                        IntRef_SheetCount = IntRef_SheetCount + 1
                    End If
                Finally
                    '後処理
                    ReleaseComObject(ObjVal_Sheet)
                    ObjVal_Sheet = Nothing
                End Try
            Next

            BlnRet_Data = True

        Catch ex As Exception
            ' Discards whatever was collected before the error.
            StrRef_SheetNames = Nothing
            IntRef_SheetCount = 0
        Finally
            '後処理
            ReleaseComObject(ObjVal_Sheets)
            ObjVal_Sheets = Nothing
        End Try

        Return BlnRet_Data
    End Function

    ' ************************************************************************************************
    '   機能      : シートを取得する
    '
    '   返り値    : 終了ステータス(Boolean) True=正常終了、False=異常終了
    '
    '   機能説明  : IntVal_SheetIndex が1以上ならその位置(1から)のシート、それ以外(-1 など)なら
    '               StrVal_SheetName のシートを ObjRef_Sheet に返す
    '
    '   備考      : 見つからなければ ObjRef_Sheet = Nothing
    ' ************************************************************************************************
    Public Function GetSheet(ByVal ObjVal_WorkBook As Excel.Workbook,
                             ByRef ObjRef_Sheet As Excel.Worksheet,
                             ByVal StrVal_SheetName As String,
                             ByVal IntVal_SheetIndex As Integer) As Boolean

        Dim BlnRet_Data As Boolean = False '戻り値
        Dim ObjVal_Sheets As Excel.Sheets = Nothing

        ' Cleared first so that a failed lookup always leaves Nothing.
        ObjRef_Sheet = Nothing

        Try
            ObjVal_Sheets = ObjVal_WorkBook.Worksheets

            ' A position of 1 or more takes priority. With 0 or -1 the name is used instead.
            If IntVal_SheetIndex >= 1 Then
                ObjRef_Sheet = ObjVal_Sheets.Item(IntVal_SheetIndex)
            Else
                ' A name that no sheet has makes this lookup fail. The failure goes to Catch, and
                ' the function returns False.
                ObjRef_Sheet = ObjVal_Sheets.Item(StrVal_SheetName)
            End If

            ' The sheet goes back to the caller, who must release it. Only the Sheets collection
            ' is released here.
            BlnRet_Data = (ObjRef_Sheet IsNot Nothing)

        Catch ex As Exception
            ObjRef_Sheet = Nothing
        Finally
            '後処理
            ReleaseComObject(ObjVal_Sheets)
            ObjVal_Sheets = Nothing
        End Try

        Return BlnRet_Data
    End Function

    ' ************************************************************************************************
    '   機能      : シートをアクティブにする
    '
    '   返り値    : 終了ステータス(Boolean) True=正常終了、False=異常終了
    '
    '   機能説明  : 
    '
    '   備考      : 
    ' ************************************************************************************************
    Public Function SetActiveSheet(ByVal ObjVal_Sheet As Excel.Worksheet) As Boolean

        Dim BlnRet_Data As Boolean = False '戻り値

        Try
            ' Passing Nothing or a sheet that has been released throws here, which turns into a
            ' False return.
            ObjVal_Sheet.Activate()
            BlnRet_Data = True
        Catch ex As Exception

        End Try

        Return BlnRet_Data
    End Function

    ' ************************************************************************************************
    '   機能      : シートを選択する
    '
    '   返り値    : なし
    '
    '   機能説明  : StrVal_SheetName のシートを選択する。複数のときは ":" で区切る。
    '               BlnVal_Extend = True なら現在の選択に追加、False なら選択し直す。
    '               BlnVal_Activate = True なら先頭のシートをアクティブにする。
    '
    '   備考      : 見つからないシートは飛ばす
    ' ************************************************************************************************
    Public Sub SelectSheetList(ByVal ObjVal_WorkBook As Excel.Workbook,
                               ByVal StrVal_SheetName As String,
                               ByVal BlnVal_Extend As Boolean,
                               ByVal BlnVal_Activate As Boolean)

        Try
            ' An empty argument selects nothing and leaves the current selection unchanged.
            If String.IsNullOrEmpty(StrVal_SheetName) Then
                Exit Sub
            End If

            ' "A:B:C" splits into three names, which are processed left to right.
            Dim StrVal_SheetNames() As String = StrVal_SheetName.Split(CstPub_SheetList_Separator)
            Dim BlnVal_First As Boolean = True

            For Each StrVal_Name As String In StrVal_SheetNames
                Dim ObjVal_Sheet As Excel.Worksheet = Nothing
                Try
                    ' The index -1 forces GetSheet to look the sheet up by name.
                    If GetSheet(ObjVal_WorkBook, ObjVal_Sheet, StrVal_Name, -1) Then
                        ' Only the first sheet that is actually found is activated, and this
                        ' happens before it is selected.
                        If BlnVal_First AndAlso BlnVal_Activate Then
                            ObjVal_Sheet.Activate()
                        End If
                        ' With "A:B" and BlnVal_Extend False, A replaces the current selection and
                        ' B is added to it. Because BlnVal_First is cleared only once a sheet is
                        ' found, a missing first name passes the replace to the next sheet that
                        ' exists.
                        ObjVal_Sheet.Select(Replace:=(BlnVal_First AndAlso Not BlnVal_Extend))
                        BlnVal_First = False
                    End If
                Catch ex As Exception

                Finally
                    '後処理
                    ReleaseComObject(ObjVal_Sheet)
                    ' Each sheet is released within its own iteration, so a failure on one name
                    ' does not keep earlier sheets alive.
                    ObjVal_Sheet = Nothing
                End Try
            Next

        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "COM解放"
    ' ************************************************************************************************
    '   機能      : COMオブジェクトを解放する
    '
    '   返り値    : なし
    '
    '   機能説明  : COMオブジェクトのときだけ Marshal.ReleaseComObject で解放する
    '
    '   備考      : Nothing やCOMでないオブジェクトは何もしない
    ' ************************************************************************************************
    Public Sub ReleaseComObject(ByVal ObjVal_Obj As Object)
        Try
            ' Marshal.ReleaseComObject throws for objects that are not COM objects. The
            ' IsComObject test lets Nothing and plain managed objects pass through without effect.
            If ObjVal_Obj IsNot Nothing AndAlso Marshal.IsComObject(ObjVal_Obj) Then
                ' Decrements the reference count of the runtime wrapper, so the caller must not
                ' use the object after this call.
                Marshal.ReleaseComObject(ObjVal_Obj)
            End If
        Catch ex As Exception

        End Try
    End Sub
#End Region

End Module
