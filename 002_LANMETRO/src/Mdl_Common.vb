''' <summary>
''' Shared module-level state and helpers that other forms and modules call. ClsPub_PgInfo is
''' created once when the module initializes and acts as the common store. SetInitDataFolder fills
''' its client and printer folder paths, but only after a caller has set its system data folder.
''' GetTextFontSize reads its display settings whenever an argument is left at -1. The remaining
''' helpers work on their own input: painting a darkened line on a menu strip, lenient Boolean
''' conversion, white-space tests, reformatting combo text and building an application data folder.
''' Every routine swallows exceptions and returns its initial default, so callers must check for
''' Nothing, False or 0.
''' </summary>
Module Mdl_Common
    '---------------------------------------------------------------------------------------
    '内容：共通(プログラム初期行う内容)
    '---------------------------------------------------------------------------------------

#Region "宣言(Const)"
    Public Const CstPub_DataGridView_SerialNumber As String = "* Copyright (C) 2014-20xx Sample Works Corp. All rights reserved. * <DATAGRIDVIEW_SERIAL_NUMBER>"
    Public Const CstPub_GroupBox_SerialNumber As String = "* Copyright (C) 2014-20xx Sample Works Corp. All rights reserved. * <GROUPBOX_SERIAL_NUMBER>"
    Public Const CstPub_ListView_SerialNumber As String = "* Copyright (C) 2014-20xx Sample Works Corp. All rights reserved. * <LISTVIEW_SERIAL_NUMBER>"
    Public Const CstPub_WaitAnime_SerialNumber As String = "* Copyright (C) 2009-20xx Sample Works Corp. All rights reserved. * <WAITANIME_SERIAL_NUMBER>"

#End Region '宣言(Const)

#Region "宣言(パブリック変数)"
    ''' <summary>
    ''' Shared by every caller of this module; SetInitDataFolder writes its folder paths and
    ''' GetTextFontSize reads its display-size settings.
    ''' </summary>
    Public ClsPub_PgInfo As New ClsSystemMain.CYRIBEXPgInfo

    ''' <summary>
    ''' Both names start as Nothing and nothing in this module assigns them, so other code must set
    ''' them before using them.
    ''' </summary>
    Public StrPub_ProgramIniFileName As String = Nothing        'プログラム用初期ファイル名
    Public StrPub_SystemIniFileName As String = Nothing         'システム用初期ファイル名

    Public ClsPub_PgImage As New CYRIBEXClass.CYRIBEX_ImageList       'プログラムイメージ用呼び出し先

    ''' <summary>
    ''' These field-name variables are public and mutable, so any code can change the names used;
    ''' until then each holds the literal string shown.
    ''' </summary>
    Public StrPub_Field_Name_No As String = "Str_No"                              'パブリックプロジェクト用データファイル用項目名
    Public StrPub_Field_Name_Memo As String = "Str_Memo"                          'パブリックプロジェクト用データファイル用項目名
    Public StrPub_Field_Name_UseKind As String = "Int_UseKind"                    'パブリックプロジェクト用データファイル用項目名
    Public StrPub_Field_Name_DenpyouKind As String = "Int_DenpyouKind"            'パブリックプロジェクト用データファイル用項目名
    Public StrPub_Field_Name_JisyaDenpyouNo As String = "Str_JisyaDenpyouNo"      'パブリックプロジェクト用データファイル用項目名
    Public StrPub_Field_Name_InputDataKind As String = "Int_InputDataKind"        'パブリックプロジェクト用データファイル用項目名
    Public StrPub_Field_Name_DenpyouPrint As String = "Bln_DenpyouPrint"          'パブリックプロジェクト用データファイル用項目名
    Public StrPub_Field_Name_DataInputLastDay As String = "Date_DataInputLastDay" 'パブリックプロジェクト用データファイル用項目名

    Public SngPub_DispSizeRate As Single = 1.0 '実行PCでの現在の表示倍率

    ''' <summary>　デバックモード　ON / OFF（デバック時のみOn） </summary>
    Public BlnPub_DebugOn As Boolean = False '    'デバック時のOn・Off

    ''' <summary>　デバックモード２　ON / OFF（デバック時のみOn） </summary>
    Public BlnPub_DebugOn2 As Boolean = False '    'デバック時のOn・Off

    ' ファイルリード不可の場合の制御
    Public IntPub_FileReadWriteRetryCount As Integer = 5 '       'ファイルリード不可のときのリトライ回数
    ''' <summary>
    ''' Pairs with the retry count above; this module reads neither value, so the code that uses
    ''' them decides the unit and how retries are spaced.
    ''' </summary>
    Public IntPub_FileReadWriteRetryTime As Integer = 10 '       'ファイルリード不可での一回あたりの待ち時間
#End Region  '宣言(パブリック変数)

#Region "システム用データフォルダ"
    '機能：システム用データフォルダの設定
    '返り：True、False
    '内容：システムデータフォルダの設定
    Public Function SetInitDataFolder() As Boolean

        ' Starts as False, so an empty system data folder or any exception reports failure.
        Dim BlnRet_Data As Boolean = False                             '戻り値

        Try
            ' Precondition: the caller must fill Str_SystemDataFolder first; otherwise no derived
            ' folder is set and the function returns False.
            If Not String.IsNullOrEmpty(ClsPub_PgInfo.Str_SystemDataFolder) Then
                ' An existing value is kept, so a second call does not overwrite a folder that was
                ' already set.
                If String.IsNullOrEmpty(ClsPub_PgInfo.Str_SystemClientDataFolder) Then
                    '必ずシステムデータフォルダを使用
                    ClsPub_PgInfo.Str_SystemClientDataFolder = GetSystemClientDataFolder()
                End If

                'プリンター設定ファイル格納フォルダ名をセット
                If String.IsNullOrEmpty(ClsPub_PgInfo.Str_SystemPrinterInfoFolder) Then
                    '必ずシステムデータフォルダを使用
                    ClsPub_PgInfo.Str_SystemPrinterInfoFolder = Mdl_FileFolder.GetPgCommonDataFolder(False, "PrinterInfo", Mdl_CYRIBEXSystemCommonInformation.StrPub_LicenseFileName, False, Nothing)
                End If
                ' True means only that the system folder was present and no exception occurred;
                ' the derived paths may still be Nothing if the helper returned Nothing.
                BlnRet_Data = True
            End If
        Catch ex As Exception
        End Try

        Return BlnRet_Data

    End Function

    ''' <summary>
    ''' Asks Mdl_FileFolder.GetPgCommonDataFolder for a "ClientData" subfolder. It passes the same
    ''' arguments as the printer-folder lookup in SetInitDataFolder except the folder name. If that
    ''' call throws, the result stays Nothing.
    ''' </summary>
    Public Function GetSystemClientDataFolder() As String
        Dim StrRet_Data As String = Nothing '戻り値
        Try
            '必ずシステムデータフォルダを使用
            StrRet_Data = Mdl_FileFolder.GetPgCommonDataFolder(False, "ClientData", Mdl_CYRIBEXSystemCommonInformation.StrPub_LicenseFileName, False, Nothing)

        Catch ex As Exception

        End Try
        Return StrRet_Data
    End Function

#End Region

#Region "表示倍率の対応　コントロールのサイズを設定する"
    ''' <summary>
    ''' コントロールのEnabled,　Visibleプロパテｒの設定(True or Flase)
    ''' </summary>
    ''' <param name="CtrlRef_Ctrl">
    ''' [CYRIBEX_Class】コントロール　(ByRef)
    ''' </param>
    ''' <param name="BlnVal_TrueOrFlase">
    ''' [Boolean】Enabled,Visibleプロパテｒの設定(True or Flase)
    ''' </param>
    Public Sub SetCtrlEnabledVisible(ByRef CtrlRef_Ctrl As Control,
                                     BlnVal_TrueOrFlase As Boolean)

        ' Enabled and Visible always receive the same value. If the control is Nothing, the
        ' resulting exception is caught and ignored.
        Try

            CtrlRef_Ctrl.Enabled = BlnVal_TrueOrFlase
            CtrlRef_Ctrl.Visible = BlnVal_TrueOrFlase

        Catch ex As Exception
        End Try
    End Sub


#End Region '表示倍率の対応　コントロールのサイズを設定する

#Region "表示倍率の対応　タイトル下の隙間のラインカラー設定"
    ''' <summary>
    ''' タイトル下の隙間のラインカラー設定(システムガイド解除 ロック解除時のみ表示)
    ''' </summary>
    ''' <remarks>
    ''' 作成　2018.03
    ''' </remarks>
    Public Sub PaintMenuUnderLine(ByRef ClsRef_MenuStrip As MenuStrip, ByRef e As PaintEventArgs)

        Try
            ' The rectangle is the whole client area of the menu strip, so the line spans the whole
            ' strip and not only the region being repainted.
            Dim Rect As Rectangle = ClsRef_MenuStrip.ClientRectangle
            ' All four sides get a width of 1 pixel, but only the side whose style is not None is
            ' actually drawn.
            Dim BorderWeight As Integer = 1
            ' This amount is subtracted from each colour channel to darken the back colour. For
            ' example, a back colour of (240,240,240) becomes (112,112,112), and (100,50,200)
            ' becomes (0,0,72).
            Dim Number As Integer = 128

            With ClsRef_MenuStrip
                Dim Con As Color
                ' The value 3 is ButtonBorderStyle.Solid. DrawBorder takes its sides in the order
                ' left, top, right, bottom, and this style is passed only for the top side, so one
                ' solid line is drawn along the strip's top edge.
                Dim BorderStyleBs As Windows.Forms.ButtonBorderStyle = 3
                ' The channels are copied into Integers so the subtraction below can go negative
                ' and be tested, which a Byte could not do.
                Dim RgbToColor As Integer() = {.BackColor.R,
                                               .BackColor.G,
                                               .BackColor.B}

                For Index As Integer = 0 To RgbToColor.Length - 1
                    ' Clamps each channel at 0 so that RGB receives a valid byte value.
                    If RgbToColor(Index) - Number < 0 Then
                        RgbToColor(Index) = 0
                    Else
                        RgbToColor(Index) -= Number
                    End If
                Next

                ' RGB packs red into the low byte, and ColorTranslator.FromOle reads that same
                ' layout, so the channels keep their order.
                Con = ColorTranslator.FromOle(RGB(RgbToColor(0), RgbToColor(1), RgbToColor(2)))

                ' Draws on the Graphics from the supplied PaintEventArgs, so the method is meant
                ' to be called from the strip's Paint handler with that event's own arguments.
                Windows.Forms.ControlPaint.DrawBorder(e.Graphics,
                                    Rect, Con, BorderWeight, ButtonBorderStyle.None,
                                    Con, BorderWeight, BorderStyleBs,
                                    Con, BorderWeight, ButtonBorderStyle.None,
                                    Con, BorderWeight, ButtonBorderStyle.None)
            End With
        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "ロック解除などで使用"

    '機能：ボリアン型に変換できるか判断（ロック解除でのみ使用）
    '返り：True、False
    '引数：型は、Object（これにより、ボリアン型、日付型を表す文字列型は判断できる）
    '　　：BlnVal_ErrRet（True:判断できない型のとき、True　False:判断できない型のとき、False）
    '内容：ボリアン型に変換できるか判断
    Public Function IsBool(ByVal ObjVal As Object,
                           Optional ByVal BlnVal_ErrRet As Boolean = False) As Boolean

        ' Returns the converted value itself, not whether a conversion is possible. "True" or "1"
        ' gives True, "False" or "0" gives False, and only a value that CBool rejects, such as
        ' "abc", gives BlnVal_ErrRet.
        Dim BlnRet_Data As Boolean              '戻り値

        Try
            ' Strings are checked first because CBool("") throws. An empty string therefore
            ' returns False rather than BlnVal_ErrRet.
            If TypeOf (ObjVal) Is String Then
                If Not String.IsNullOrEmpty(ObjVal) Then
                    BlnRet_Data = CBool(ObjVal)
                End If
            Else
                BlnRet_Data = CBool(ObjVal)
            End If
        Catch ex As Exception
            ' The caller chooses what an unconvertible value means; the default of False treats it
            ' the same as an explicit false.
            BlnRet_Data = BlnVal_ErrRet
        End Try

        Return BlnRet_Data

    End Function
#End Region   'ロック解除などで使用

#Region "共通 サイズ関連"

    ''' <summary>
    ''' 現在の実測定のテキストボックス内のフォントのサイズを取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTextFontSize(Optional IntVal_DispSize As CYRIBEX.CYRIBEXClass.CYRIBEX_ControlStateInfo.CYRIBEX_CONTROL_STATE_STYLE = -1, Optional IntVal_InputTextSize As CYRIBEXTextBox.CYRIBEX_TEXT_INPUT_TEXT_SIZE = -1) As Single
        ' Stays 0 when the style and size pair matches no case or an exception occurs, so callers
        ' should treat 0 as "no size".
        Dim SngRet_Data As Single = 0 '戻り値

        Try
            '引数が-1の場合、該当した種別を判断する
            Dim IntLoc_DispSize As CYRIBEX.CYRIBEXClass.CYRIBEX_ControlStateInfo.CYRIBEX_CONTROL_STATE_STYLE = IntVal_DispSize
            ' Passing -1 means "use the stored setting". If ClsPub_PgInfo is Nothing, the value
            ' stays -1, matches no case below, and the function returns 0.
            If IntVal_DispSize = -1 Then
                If Not ClsPub_PgInfo Is Nothing Then
                    IntLoc_DispSize = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_DispSize.Int_DispSize
                End If
            End If

            '引数が-1の場合、該当した種別を判断する
            Dim IntLoc_InputTextSize As CYRIBEXTextBox.CYRIBEX_TEXT_INPUT_TEXT_SIZE = IntVal_InputTextSize
            If IntVal_InputTextSize = -1 Then
                If Not ClsPub_PgInfo Is Nothing Then
                    IntLoc_InputTextSize = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_DispSize.Int_InputTextSize
                End If
            End If

            ' The table is a base size plus an offset. NORMAL starts at 9, MIDDLE at 11, LARGE at
            ' 13 and SP_LARGE at 14, and each text-size step from SIZE_01 to SIZE_05 adds 1. For
            ' example, LARGE with SIZE_03 gives 13+3 = 16.
            Select Case IntLoc_DispSize
                Case CYRIBEX.CYRIBEXClass.CYRIBEX_ControlStateInfo.CYRIBEX_CONTROL_STATE_STYLE.STATE_NORMAL       ' = 0,
                    Select Case IntLoc_InputTextSize
                        Case CYRIBEXTextBox.CYRIBEX_TEXT_INPUT_TEXT_SIZE.SIZE_NORMAL       ' //ラベル、テキスト他 1.0-->9、普通　通常
                            SngRet_Data = 9
                        Case CYRIBEXTextBox.CYRIBEX_TEXT_INPUT_TEXT_SIZE.SIZE_01
                            SngRet_Data = 10
                        Case CYRIBEXTextBox.CYRIBEX_TEXT_INPUT_TEXT_SIZE.SIZE_02
                            SngRet_Data = 11
                        Case CYRIBEXTextBox.CYRIBEX_TEXT_INPUT_TEXT_SIZE.SIZE_03
                            SngRet_Data = 12
                        Case CYRIBEXTextBox.CYRIBEX_TEXT_INPUT_TEXT_SIZE.SIZE_04
                            SngRet_Data = 13
                        Case CYRIBEXTextBox.CYRIBEX_TEXT_INPUT_TEXT_SIZE.SIZE_05
                            SngRet_Data = 14
                    End Select
                Case CYRIBEX.CYRIBEXClass.CYRIBEX_ControlStateInfo.CYRIBEX_CONTROL_STATE_STYLE.STATE_MIDDLE       ' = 1,
                    Select Case IntLoc_InputTextSize
                        Case CYRIBEXTextBox.CYRIBEX_TEXT_INPUT_TEXT_SIZE.SIZE_NORMAL       ' //ラベル、テキスト他 1.0-->9、普通　通常
                            SngRet_Data = 11
                        Case CYRIBEXTextBox.CYRIBEX_TEXT_INPUT_TEXT_SIZE.SIZE_01
                            SngRet_Data = 12
                        Case CYRIBEXTextBox.CYRIBEX_TEXT_INPUT_TEXT_SIZE.SIZE_02
                            SngRet_Data = 13
                        Case CYRIBEXTextBox.CYRIBEX_TEXT_INPUT_TEXT_SIZE.SIZE_03
                            SngRet_Data = 14
                        Case CYRIBEXTextBox.CYRIBEX_TEXT_INPUT_TEXT_SIZE.SIZE_04
                            SngRet_Data = 15
                        Case CYRIBEXTextBox.CYRIBEX_TEXT_INPUT_TEXT_SIZE.SIZE_05
                            SngRet_Data = 16
                    End Select
                Case CYRIBEX.CYRIBEXClass.CYRIBEX_ControlStateInfo.CYRIBEX_CONTROL_STATE_STYLE.STATE_LARGE        ' = 2,
                    Select Case IntLoc_InputTextSize
                        Case CYRIBEXTextBox.CYRIBEX_TEXT_INPUT_TEXT_SIZE.SIZE_NORMAL       ' //ラベル、テキスト他 1.0-->9、普通　通常
                            SngRet_Data = 13
                        Case CYRIBEXTextBox.CYRIBEX_TEXT_INPUT_TEXT_SIZE.SIZE_01
                            SngRet_Data = 14
                        Case CYRIBEXTextBox.CYRIBEX_TEXT_INPUT_TEXT_SIZE.SIZE_02
                            SngRet_Data = 15
                        Case CYRIBEXTextBox.CYRIBEX_TEXT_INPUT_TEXT_SIZE.SIZE_03
                            SngRet_Data = 16
                        Case CYRIBEXTextBox.CYRIBEX_TEXT_INPUT_TEXT_SIZE.SIZE_04
                            SngRet_Data = 17
                        Case CYRIBEXTextBox.CYRIBEX_TEXT_INPUT_TEXT_SIZE.SIZE_05
                            SngRet_Data = 18
                    End Select
                Case CYRIBEX.CYRIBEXClass.CYRIBEX_ControlStateInfo.CYRIBEX_CONTROL_STATE_STYLE.STATE_SP_LARGE    ' = 3
                    Select Case IntLoc_InputTextSize
                        Case CYRIBEXTextBox.CYRIBEX_TEXT_INPUT_TEXT_SIZE.SIZE_NORMAL       ' //ラベル、テキスト他 1.0-->9、普通　通常
                            SngRet_Data = 14
                        Case CYRIBEXTextBox.CYRIBEX_TEXT_INPUT_TEXT_SIZE.SIZE_01
                            SngRet_Data = 15
                        Case CYRIBEXTextBox.CYRIBEX_TEXT_INPUT_TEXT_SIZE.SIZE_02
                            SngRet_Data = 16
                        Case CYRIBEXTextBox.CYRIBEX_TEXT_INPUT_TEXT_SIZE.SIZE_03
                            SngRet_Data = 17
                        Case CYRIBEXTextBox.CYRIBEX_TEXT_INPUT_TEXT_SIZE.SIZE_04
                            SngRet_Data = 18
                        Case CYRIBEXTextBox.CYRIBEX_TEXT_INPUT_TEXT_SIZE.SIZE_05
                            SngRet_Data = 19
                    End Select
            End Select

        Catch ex As Exception
        End Try

        Return SngRet_Data

    End Function

#End Region  '共通 サイズ関連

#Region "文字列関数(文字列処理・取得)"

    '機能：指定された文字列が nullか空白であるか、または  Trim を呼び出した後、空白のみで構成されているかどうかの判定
    '返り：True（文字列が nullか空白であるか、または  Trim を呼び出した後、空白のみで構成されている）、False
    '引数：文字列
    '内容：指定された文字列が nullか空白であるか、または  Trim を呼び出した後、空白のみで構成されているかどうかの判定
    Public Function CYRIBEXIsNullOrEmpty(ByVal StrVal_Data As String) As Boolean

        ' Starts as False, so any string with a non-white-space character returns False.
        Dim BlnRet_Data As Boolean          '戻り値

        Try

            ' Nothing and "" are handled here, so Trim below is never called on Nothing.
            If String.IsNullOrEmpty(StrVal_Data) Then
                BlnRet_Data = True
            Else
                ' String.Trim removes Unicode white space, so a string of only ordinary or
                ' ideographic spaces counts as empty, while " a " returns False.
                If String.IsNullOrEmpty(StrVal_Data.Trim) Then
                    BlnRet_Data = True
                End If
            End If
        Catch ex As Exception
        End Try

        Return BlnRet_Data

    End Function

    ''' <summary>
    ''' 文字列 "ABCD:説明|DEF:ｻﾞﾝｷ"の中から"ABCD:説明 DEF:ｻﾞﾝｷ"を変換して戻す
    ''' </summary>
    ''' <param name="StrVal_ComboBoxContents"></param>
    ''' <returns>変換後の文字列</returns>
    ''' <remarks></remarks>
    Public Function GetExplanation_ComboBoxContents(ByVal StrVal_ComboBoxContents As String) As String
        ' Starts as the input, so text without a pipe is only wrapped in parentheses: "ABC"
        ' becomes "(ABC)". A Nothing input makes IndexOf throw, and the function then returns
        ' Nothing.
        Dim StrRet_Data As String = StrVal_ComboBoxContents       '戻り値

        Try

            If StrRet_Data.IndexOf("|"c) <> -1 Then
                'パイプ（|）の文字がある

                '出力文字変換クラス宣言
                Using ClsLoc_StringEx As New CYRIBEX.CYRIBEXClass.CYRIBEX_StringInfo
                    ' Accumulates the rebuilt text. It stays Nothing until the first part is
                    ' appended, which is why a space is added only before later pieces.
                    Dim StrLoc_Delimiter As String = Nothing

                    ' Each pipe-separated piece is then split on colons. Its first part is
                    ' appended, preceded by a space after the first piece, and its second part
                    ' follows a colon. A third or later part stops the inner loop, so "A:b:c"
                    ' contributes only "A:b".
                    Dim StrLoc_Data() As String = ClsLoc_StringEx.CYRIBEXSplit(StrRet_Data, "|")
                    For IntLoc_Index As Integer = 0 To StrLoc_Data.Length - 1

                        Dim StrLoc_Data2() As String = ClsLoc_StringEx.CYRIBEXSplit(StrLoc_Data(IntLoc_Index), ":")
                        For IntLoc_Index2 As Integer = 0 To StrLoc_Data2.Length - 1
                            Select Case IntLoc_Index2
                                Case 0
                                    '説明文字
                                    If Not String.IsNullOrEmpty(StrLoc_Delimiter) Then
                                        StrLoc_Delimiter &= " "
                                    End If
                                    StrLoc_Delimiter &= StrLoc_Data2(IntLoc_Index2)
                                Case 1
                                    '説明文字 : 区切り
                                    StrLoc_Delimiter = StrLoc_Delimiter & ":" & StrLoc_Data2(IntLoc_Index2)
                                ' Exits only the inner loop, so processing continues with the next
                                ' pipe-separated piece.
                                Case Else
                                    Exit For
                            End Select

                        Next

                    Next

                    '文字列作成完了
                    StrRet_Data = StrLoc_Delimiter

                End Using

            End If

            '文字列作成完了　"(" + StrVal_ComboBoxContents + ")"
            StrRet_Data = "(" + StrRet_Data + ")"

        Catch ex As Exception

        End Try

        Return StrRet_Data

    End Function
#End Region '文字列関数(文字列処理・取得)

#Region "PC名とコントロール名から該当のフォルダ名を返す"
    ''' <summary>
    ''' Builds the path base\company\product and creates that folder on disk before returning it. It
    ''' returns Nothing only if an exception occurs before the path is assigned.
    ''' </summary>
    Public Function GetAppDataFolder() As String
        Dim StrRet_Data As String = Nothing     '戻り値
        Try

            Dim StrLoc_ProductName As String = Nothing          '製品名
            Dim StrLoc_CompanyName As String = Nothing           '会社名
            Dim StrLoc_FileDescription As String = Nothing       '説明

            Dim StrLoc_DataFolder As String = Nothing           'データフォルダ

            ' The company and product values from this call become the two folder levels under the
            ' base folder.
            Call Fnc_GetAppAndProgramFloderName(StrLoc_CompanyName, StrLoc_ProductName, StrLoc_FileDescription)

            'データフォルダの取得
            '共通データフォルダ
            StrLoc_DataFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            If String.IsNullOrEmpty(StrLoc_DataFolder) Then
                StrLoc_DataFolder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                If String.IsNullOrEmpty(StrLoc_DataFolder) Then
                    'データフォルダ取得失敗
                    'このプロジェクトのカレントフォルダを使用する
                    Using ClsLoc_File As New CYRIBEX.CYRIBEXFile
                        StrRet_Data = ClsLoc_File.GetMyPath + System.IO.Path.DirectorySeparatorChar + StrLoc_CompanyName + System.IO.Path.DirectorySeparatorChar + StrLoc_ProductName
                    End Using
                Else
                    StrRet_Data = StrLoc_DataFolder.Trim + System.IO.Path.DirectorySeparatorChar + StrLoc_CompanyName + System.IO.Path.DirectorySeparatorChar + StrLoc_ProductName
                End If
            Else
                StrRet_Data = StrLoc_DataFolder.Trim + System.IO.Path.DirectorySeparatorChar + StrLoc_CompanyName + System.IO.Path.DirectorySeparatorChar + StrLoc_ProductName
            End If

            ' Runs on every call. The path is already assigned at this point, so it is returned
            ' even if creating the folder throws.
            Call Mdl_FileFolder.CreateFolder(StrRet_Data)

        Catch ex As Exception

        End Try

        Return StrRet_Data

    End Function

#End Region

End Module
