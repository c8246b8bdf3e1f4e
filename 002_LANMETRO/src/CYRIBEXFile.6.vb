' Shows folder-search and copy progress in Windows Forms controls, and holds the settings and
' event data that go with it. Display entries are registered through the AddProgressBar and
' AddControl overloads. All of them lead to one method that builds a CYRIBEX_DispControl and
' appends it to a lazily created ArrayList. SetControl_FolderSize_Sub walks the list returned by
' FolderSize_Control.Control and rewrites each text entry from counts formatted by GetDisp_Text,
' which decodes a packed display-style number. CYRIBEXFolderSizeEventArgs carries search results
' and lets a handler ask for a stop, and CYRIBEXCopyFile holds copy options, run state and
' end-state messages.
Imports System.ComponentModel

Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports Microsoft.VisualBasic.FileIO
Imports System.Security.AccessControl
Imports System.Security.Cryptography

Partial Public Class CYRIBEXFile

    '''-----------------------------------------------------------------------
    ''' <summary>
    ''' フォルダーの個数、ファイルの個数、サイズを取得するクラス
    ''' </summary>
    Partial Public Class CYRIBEXFolderSize

        ''' <summary>
        ''' Refreshes each ChangeText entry with the current file count, folder count or folder
        ''' size. The text is rebuilt from the stored Str_SourceText every time, so repeated
        ''' refreshes replace the text rather than append to it. Entries with a Nothing control, and
        ''' styles other than ChangeText, are left untouched. Any exception, such as a Nothing list
        ''' or an object that cannot be cast to Control, is swallowed and ends the loop, so entries
        ''' after the failing one keep their old text for that call.
        ''' </summary>
        Public Sub SetControl_FolderSize_Sub()
            Try
                Dim Ary_Control As ArrayList = FolderSize_Control.Control

                For i As Integer = 0 To Ary_Control.Count - 1
                    Dim Dsp_Cls As CYRIBEX_DispControl = Ary_Control(i)
                    If Not Dsp_Cls.Obj_Control Is Nothing Then
                        Select Case Dsp_Cls.Int_ControlStyle
                            Case CYRIBEX_DispControl_Style.NotControl
                            Case CYRIBEX_DispControl_Style.ChangeText
                                ' intStyle is only a placeholder. Each GetDisp_Text call
                                ' overwrites it ByRef with the entry's Int_DispStyle Mod 1000, so
                                ' after the calls it holds the layout the entry chose; a style of
                                ' 11003, for example, yields 3.
                                Dim intStyle As CYRIBEX_DispControl_TextStyle = CYRIBEX_DispControl_TextStyle.CopyFile_NotText
                                ' All three values are formatted with the same entry's separator
                                ' and scaling digits. If the scaling digit is set, the counts are
                                ' scaled to KB or MB just like the size.
                                Dim StrData1 As String = Dsp_Cls.GetDisp_Text(LngCls_FileCount, intStyle)
                                Dim StrData2 As String = Dsp_Cls.GetDisp_Text(LngCls_FolderCount, intStyle)
                                Dim StrData3 As String = Dsp_Cls.GetDisp_Text(LngCls_FolderSize, intStyle)

                                Select Case intStyle
                                    Case CYRIBEX_DispControl_TextStyle.FolderSize_FileCount

                                        ' Each single-value layout writes base text, prefix, one
                                        ' formatted value and suffix. For example, base "Files: ",
                                        ' an empty prefix, 1234 with separators and suffix "
                                        ' items" gives "Files: 1,234 items".
                                        CType(Dsp_Cls.Obj_Control, Control).Text = Dsp_Cls.Str_SourceText & Dsp_Cls.Str_AddBeforeText & StrData1 & Dsp_Cls.Str_AddAfterText
                                    Case CYRIBEX_DispControl_TextStyle.FolderSize_FolderCount

                                        CType(Dsp_Cls.Obj_Control, Control).Text = Dsp_Cls.Str_SourceText & Dsp_Cls.Str_AddBeforeText & StrData2 & Dsp_Cls.Str_AddAfterText
                                    Case CYRIBEX_DispControl_TextStyle.FolderSize_FolderSize

                                        CType(Dsp_Cls.Obj_Control, Control).Text = Dsp_Cls.Str_SourceText & Dsp_Cls.Str_AddBeforeText & StrData3 & Dsp_Cls.Str_AddAfterText
                                    Case CYRIBEX_DispControl_TextStyle.FolderSize_FileCountAndFolderCount

                                        ' The combined layout puts the prefix before the file
                                        ' count and the suffix between the two numbers; the folder
                                        ' count gets no text after it.
                                        CType(Dsp_Cls.Obj_Control, Control).Text = Dsp_Cls.Str_SourceText & Dsp_Cls.Str_AddBeforeText & StrData1 & Dsp_Cls.Str_AddAfterText & StrData2
                                    ' Any other layout leaves the control's text as it was.
                                    Case Else
                                End Select
                        End Select
                    End If
                Next i
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' フォルダーサイズ取得イベント情報クラス
        ''' </summary>
        Public Class CYRIBEXFolderSizeEventArgs : Inherits EventArgs

            ''' <summary>
            ''' This is the only state a handler can change, through SearchStop; every other value
            ''' is fixed by the constructor.
            ''' </summary>
            Private Bln_Stop As Boolean = False 'True:中止 False:なにもしない
            Private Lng_FileCount As Long = 0 'サーチしたファイル数
            Private Lng_FileSize As Long = 0 'サーチしたファイルサイズ（単位：Byte）
            Private Lng_FolderCount As Long = 0 'サーチしたフォルダー数
            Private Lng_FolderSize As Long = 0 'サーチしたフォルダーサイズ（単位：Byte）
            ''' <summary>
            ''' Stored as Integer and cast back by EndStyle, so the enum value passed to the
            ''' constructor comes back unchanged.
            ''' </summary>
            Private IntCls_EndStyle As Integer = 0 '終了状態

            ''' <summary>
            ''' フォルダーサイズ取得イベント
            ''' </summary>
            ''' <param name="LngVal_FileCount">サーチしたファイル数</param>
            ''' <param name="LngVal_FileSize">サーチしたファイルサイズ（単位：Byte）</param>
            ''' <param name="LngVal_FolderCount">サーチしたフォルダー数</param>
            ''' <param name="LngVal_FolderSize">サーチしたフォルダーサイズ（単位：Byte）</param>
            ''' <param name="IntVal_EndStyle">終了状態</param>
            Public Sub New(LngVal_FileCount As Long, LngVal_FileSize As Long, LngVal_FolderCount As Long, LngVal_FolderSize As Long, IntVal_EndStyle As CYRIBEXFolderSize_EndStyle)
                MyBase.New()
                Try
                    Lng_FileCount = LngVal_FileCount
                    Lng_FileSize = LngVal_FileSize
                    Lng_FolderCount = LngVal_FolderCount
                    Lng_FolderSize = LngVal_FolderSize
                    IntCls_EndStyle = IntVal_EndStyle
                Catch ex As Exception
                End Try
            End Sub

            ''' <summary>
            ''' サーチしたファイル数
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public ReadOnly Property FileCount As Long
                Get
                    Return Lng_FileCount
                End Get
            End Property

            ''' <summary>
            ''' サーチしたファイルサイズ（単位：Byte）
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public ReadOnly Property FileSize As Long
                Get
                    Return Lng_FileSize
                End Get
            End Property

            ''' <summary>
            ''' サーチしたフォルダー数
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public ReadOnly Property FolderCount As Long
                Get
                    Return Lng_FolderCount
                End Get
            End Property

            ''' <summary>
            ''' サーチしたフォルダーサイズ（単位：Byte）
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public ReadOnly Property FolderSize As Long
                Get
                    Return Lng_FolderSize
                End Get
            End Property

            ''' <summary>
            ''' 終了状態
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public ReadOnly Property EndStyle As CYRIBEXFolderSize_EndStyle
                Get
                    Return CType(IntCls_EndStyle, CYRIBEXFolderSize_EndStyle)
                End Get
            End Property


            ''' <summary>
            ''' フォルダーのサーチ中にTrueに変更すると、サーチを中止します
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property SearchStop As Boolean
                Get
                    ' Only the setter below writes this field, so once a handler sets True it
                    ' stays True for this args instance.
                    Return Bln_Stop
                End Get
                Set(ByVal value As Boolean)
                    Bln_Stop = value
                End Set
            End Property

        End Class 'CYRIBEXFolderSizeEventArgs

        ''' <summary>
        ''' The args object is passed by reference, so a handler that sets SearchStop changes the
        ''' same instance the raising code holds and can read afterwards.
        ''' </summary>
        Public Delegate Sub FolderSizeEventHandler(ByVal sender As Object, ByVal e As CYRIBEXFolderSizeEventArgs) 'フォルダーサイズイベントハンドラ

        ''' <summary>
        ''' フォルダーサイズ取得の終了状態
        ''' </summary>
        Public Enum CYRIBEXFolderSize_EndStyle As Integer
            ''' <summary>
            ''' Values 4 and 5 are not defined, so code converting raw integers to this enum should
            ''' not assume a continuous range.
            ''' </summary>
            NoErr = 0 '正常終了
            Running = 1 '実行中
            ErrStop = 2 'エラーで終了
            UserStop = 3 '中止
            NotSourceFolder = 6 'フォルダーがない
        End Enum

    End Class 'CYRIBEXFolderSize

    ''' <summary>
    ''' 表示用コントロールに設定する個数情報クラス
    ''' </summary>
    Public Class CYRIBEX_DispControl_CountInfo
        Public Int_Style As CYRIBEX_DISPCONTROL_COUNT_INFO_STYLE '個数情報の種類
        ''' <summary>
        ''' Holds the count values as untyped objects; which values appear depends on Int_Style.
        ''' </summary>
        Public Item() As Object '個数情報
    End Class

    ''' <summary>
    ''' 表示用コントロールに設定するファイル数クラス
    ''' </summary>
    Public Class CYRIBEX_DispControl_FileCount
        ''' <summary>
        ''' Defaults to CopyFileCount with a Nothing display name until a caller sets them.
        ''' </summary>
        Public FileCountStyle As CYRIBEX_DISPCONTROL_FILECOUNT_STYLE = CYRIBEX_DISPCONTROL_FILECOUNT_STYLE.CopyFileCount 'ファイル数の種類
        Public DispName As String = Nothing '表示名
    End Class

    ''' <summary>
    ''' 表示用コントロールクラス
    ''' </summary>
    Public Class CYRIBEX_DispControl
        ''' <summary>
        ''' Held as Object; the code that writes Text casts it to a Windows Forms Control, so a
        ''' non-control value makes those writes throw.
        ''' </summary>
        Public Obj_Control As Object = Nothing 'コントロール
        Public Int_ControlStyle As CYRIBEX_DispControl_Style '更新するコントロールの種類
        ''' <summary>
        ''' Packed number decoded by GetDisp_Text. The remainder by 1000 is the text layout, a
        ''' thousands digit of 1 adds group separators, and a ten-thousands digit of 1 scales byte
        ''' values to KB or MB.
        ''' </summary>
        Public Int_DispStyle As CYRIBEX_DispControl_TextStyle '表示するスタイル
        Public Int_ControlKind As CYRIBEX_DispControl_ControlKind 'コントロールの種類
        ''' <summary>
        ''' Captured at registration so each refresh can rebuild the text from this base instead of
        ''' appending to what is already shown.
        ''' </summary>
        Public Str_SourceText As String = Nothing '更新対象のコントロールに最初から書かれている文字列
        Public Str_AddBeforeText As String = Nothing '更新対象のコントロールに追加する文字列（先頭）
        Public Str_AddAfterText As String = Nothing '更新対象のコントロールに追加する文字列（末尾）
        Public Obj_OtherInfo() As Object = Nothing '更新対象のコントロールの追加情報


        ''' <summary>
        ''' 表示する文字列を取得する
        ''' </summary>
        ''' <param name="LngVal_Data">データ</param>
        ''' <param name="IntVal_DispStyle">表示方法</param>
        ''' <returns>表示する文字列</returns>
        ''' <remarks></remarks>
        Public Function GetDisp_Text(ByVal LngVal_Data As Long, ByRef IntVal_DispStyle As CYRIBEX_DispControl_TextStyle) As String
            ' Preset to the plain digits so that, if formatting throws, the caller still gets an
            ' unformatted number.
            GetDisp_Text = LngVal_Data.ToString
            Try
                Dim LngData As Long = LngVal_Data
                ' The caller's incoming IntVal_DispStyle is ignored and replaced with the layout
                ' part of this entry's own style; this is how SetControl_FolderSize_Sub learns
                ' which layout to render.
                Dim IntStyle As Integer = Int_DispStyle Mod 1000
                IntVal_DispStyle = CType(IntStyle, CYRIBEX_DispControl_TextStyle)

                Dim BlnUseSep As Boolean = False
                ' The thousands digit must be exactly 1. Both 1003 and 11003 give 1000 here and
                ' turn separators on, while 2003 gives 2000 and leaves them off.
                If (Int_DispStyle Mod 10000) - IntStyle = 1000 Then BlnUseSep = True

                ' Only the ten-thousands digit is tested here, so scaling applies whether or not
                ' the separator digit is set, as in 10003 or 11003.
                If (Int_DispStyle Mod 100000) - (Int_DispStyle Mod 10000) = 10000 Then
                    ' The boundaries are strict. Exactly 1048576 bytes falls to the KB case and
                    ' shows 1024 KB, and exactly 1024 bytes falls to Case Else and shows the bare
                    ' number with no unit.
                    Select Case LngData
                        Case Is > 1024 * 1024
                            ' Megabytes keep two decimals by multiplying by 100 before CLng rounds
                            ' and dividing by 100 when formatting. For 1572864 bytes: 1572864 /
                            ' 1048576 = 1.5, times 100 = 150, shown as 1.5 MB.
                            LngData = Fix(CLng(LngData / (1024 * 1024) * 100))
                            If BlnUseSep = True Then
                                ' The digits after the point are optional, so trailing zeros are
                                ' dropped; 150 / 100 prints as 1.5, not 1.50.
                                GetDisp_Text = Format(LngData / 100, "###,##0.##")
                            Else
                                GetDisp_Text = Format(LngData / 100, "##0.##")
                            End If
                            GetDisp_Text = GetDisp_Text & " MB"
                        Case Is > 1024
                            ' CLng rounds halves to the even neighbour, so 2560 bytes (2.5 KB)
                            ' shows as 2 KB while 3584 bytes (3.5 KB) shows as 4 KB.
                            LngData = Fix(CLng(LngData / 1024))
                            If BlnUseSep = True Then
                                GetDisp_Text = Format(LngData, "###,##0")
                            Else

                                GetDisp_Text = Format(LngData, "##0")
                            End If
                            GetDisp_Text = GetDisp_Text & " KB"
                        ' Values up to 1024, including zero and negatives, are shown as plain
                        ' numbers without a unit.
                        Case Else
                            If BlnUseSep = True Then
                                GetDisp_Text = Format(LngData, "###,##0")
                            Else

                                GetDisp_Text = Format(LngData, "##0")
                            End If
                    End Select
                Else
                    ' Without the scaling digit the number is shown as given, so counts and byte
                    ' sizes share this path and differ only in the separator choice.
                    If BlnUseSep = True Then
                        GetDisp_Text = Format(LngData, "###,##0")
                    Else
                        GetDisp_Text = Format(LngData, "##0")

                    End If
                End If
            Catch ex As Exception
            End Try
        End Function

    End Class

    ''' <summary>
    ''' 非同期表示管理クラス
    ''' </summary>
    Public Class CYRIBEX_Asynchronization_DispControl : Implements IDisposable

        ''' <summary>
        ''' Created by the first AddControl call that reaches the end; until then the Control
        ''' property returns Nothing.
        ''' </summary>
        Private ObjCls_Control As ArrayList = Nothing 'コントロール

        ''' <summary>
        ''' Empties the list but keeps the ArrayList, so entries can be added again afterwards; the
        ''' registered controls themselves are not disposed.
        ''' </summary>
        Public Overridable Sub Dispose() Implements IDisposable.Dispose
            Try
                If Not ObjCls_Control Is Nothing Then
                    ObjCls_Control.Clear()
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' コントロール
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Control As ArrayList
            Get
                ' Returns the live list rather than a copy, so a caller holding it sees later
                ' additions and the clearing done by Dispose.
                Return Me.ObjCls_Control
            End Get
        End Property

        ''' <summary>
        ''' コントロール追加
        ''' <para>非同期処理対象のプログレスバーを追加します。</para>
        ''' </summary>
        ''' <param name="ObjVal_Control">プログレスバー</param>
        ''' <returns>False：エラー Ture：成功</returns>
        ''' <remarks></remarks>
        Public Function AddProgressBar(ByVal ObjVal_Control As Object) As Boolean
            ' A progress-bar entry has no text layout; its three Nothing strings become empty
            ' strings in the final AddControl overload.
            AddProgressBar = False
            Try
                AddProgressBar = AddControl(ObjVal_Control, CYRIBEX_DispControl_Style.ProgressBar, CYRIBEX_DispControl_TextStyle.CopyFile_NotText, Nothing, Nothing, Nothing)
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>
        ''' コントロール追加
        ''' <para>非同期処理対象のプログレスバーを追加します。</para>
        ''' </summary>
        ''' <param name="ObjVal_Control">プログレスバー</param>
        ''' <param name="IntVal_ControlKind">コントロールの種類</param>
        ''' <returns>False：エラー Ture：成功</returns>
        ''' <remarks></remarks>
        Public Function AddProgressBar(ByVal ObjVal_Control As Object, ByVal IntVal_ControlKind As CYRIBEX_DispControl_ControlKind) As Boolean
            AddProgressBar = False
            Try
                ' Same as the one-argument form, but records the given control kind instead of
                ' NotSelect.
                AddProgressBar = AddControl(ObjVal_Control, CYRIBEX_DispControl_Style.ProgressBar, CYRIBEX_DispControl_TextStyle.CopyFile_NotText, Nothing, Nothing, Nothing, IntVal_ControlKind)
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>
        ''' コントロール追加
        ''' <para>ProgressBar以外で、非同期処理対象のコントロールを追加します。</para>
        ''' </summary>
        ''' <param name="ObjVal_Control">コントロール</param>
        ''' <param name="IntVal_ControlStyle">更新するコントロールの種類</param>
        ''' <param name="StrVal_SourceText">更新対象のコントロールに最初から書かれている文字列</param>
        ''' <param name="IntVal_DispStyle">表示方法</param>
        ''' <param name="StrVal_AddBeforeText">更新対象のコントロールに追加する文字列（先頭）</param>
        ''' <param name="StrVal_AddAfterText">更新対象のコントロールに追加する文字列（末尾）</param>
        ''' <returns>False：エラー Ture：成功</returns>
        ''' <remarks></remarks>
        Public Function AddControl(ByVal ObjVal_Control As Object, ByVal IntVal_ControlStyle As CYRIBEX_DispControl_Style, ByVal IntVal_DispStyle As CYRIBEX_DispControl_TextStyle, ByVal StrVal_SourceText As String, ByVal StrVal_AddBeforeText As String, ByVal StrVal_AddAfterText As String) As Boolean
            AddControl = False
            Try
                ' In the overload chain, this six-argument form supplies ControlKind NotSelect and
                ' the seven-argument form supplies a Nothing OtherInfo. Only the eight-argument
                ' form builds and stores the entry, so defaults change there.
                AddControl = AddControl(ObjVal_Control, IntVal_ControlStyle, IntVal_DispStyle, StrVal_SourceText, StrVal_AddBeforeText, StrVal_AddAfterText, CYRIBEX_DispControl_ControlKind.NotSelect)
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>
        ''' コントロール追加
        ''' <para>ProgressBar以外で、非同期処理対象のコントロールを追加します。</para>
        ''' </summary>
        ''' <param name="ObjVal_Control">コントロール</param>
        ''' <param name="IntVal_ControlStyle">更新するコントロールの種類</param>
        ''' <param name="StrVal_SourceText">更新対象のコントロールに最初から書かれている文字列</param>
        ''' <param name="IntVal_DispStyle">表示方法</param>
        ''' <param name="StrVal_AddBeforeText">更新対象のコントロールに追加する文字列（先頭）</param>
        ''' <param name="StrVal_AddAfterText">更新対象のコントロールに追加する文字列（末尾）</param>
        ''' <param name="IntVal_ControlKind">コントロールの種類</param>
        ''' <returns>False：エラー Ture：成功</returns>
        ''' <remarks></remarks>
        Public Function AddControl(ByVal ObjVal_Control As Object, ByVal IntVal_ControlStyle As CYRIBEX_DispControl_Style, ByVal IntVal_DispStyle As CYRIBEX_DispControl_TextStyle, ByVal StrVal_SourceText As String, ByVal StrVal_AddBeforeText As String, ByVal StrVal_AddAfterText As String, ByVal IntVal_ControlKind As CYRIBEX_DispControl_ControlKind) As Boolean
            AddControl = False
            Try
                AddControl = AddControl(ObjVal_Control, IntVal_ControlStyle, IntVal_DispStyle, StrVal_SourceText, StrVal_AddBeforeText, StrVal_AddAfterText, IntVal_ControlKind, Nothing)
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>
        ''' コントロール追加
        ''' <para>非同期処理対象のコントロールを追加します。</para>
        ''' </summary>
        ''' <param name="ObjVal_Control">コントロール</param>
        ''' <param name="IntVal_ControlStyle">更新するコントロールの種類</param>
        ''' <param name="StrVal_SourceText">更新対象のコントロールに最初から書かれている文字列</param>
        ''' <param name="IntVal_DispStyle">表示方法</param>
        ''' <param name="StrVal_AddBeforeText">更新対象のコントロールに追加する文字列（先頭）</param>
        ''' <param name="StrVal_AddAfterText">更新対象のコントロールに追加する文字列（末尾）</param>
        ''' <param name="IntVal_ControlKind">コントロールの種類</param>
        ''' <param name="ObjVal_OtherInfo">更新対象のコントロールの追加情報</param>
        ''' <returns>False：エラー Ture：成功</returns>
        ''' <remarks></remarks>
        Public Function AddControl(ByVal ObjVal_Control As Object, ByVal IntVal_ControlStyle As CYRIBEX_DispControl_Style, ByVal IntVal_DispStyle As CYRIBEX_DispControl_TextStyle, ByVal StrVal_SourceText As String, ByVal StrVal_AddBeforeText As String, ByVal StrVal_AddAfterText As String, ByVal IntVal_ControlKind As CYRIBEX_DispControl_ControlKind, ByVal ObjVal_OtherInfo As Object) As Boolean
            AddControl = False
            Try
                ' Builds a fresh entry on each call without checking for duplicates, so
                ' registering the same control twice makes each refresh update it twice.
                Dim Cls As New CYRIBEX_DispControl
                With Cls
                    .Obj_Control = ObjVal_Control
                    .Int_ControlStyle = IntVal_ControlStyle
                    .Int_DispStyle = IntVal_DispStyle
                    .Int_ControlKind = IntVal_ControlKind
                    .Str_SourceText = StrVal_SourceText
                    ' A Nothing source text becomes empty. For ChangeText entries it becomes the
                    ' control's current Text instead, so a label's original caption is kept as the
                    ' base that later refreshes build on. If the cast or the read fails, the base
                    ' stays empty and registration still goes ahead.
                    If .Str_SourceText Is Nothing Then
                        .Str_SourceText = ""
                        If .Int_ControlStyle = CYRIBEX_DispControl_Style.ChangeText Then
                            Try
                                If Not .Obj_Control Is Nothing Then
                                    .Str_SourceText = CType(.Obj_Control, System.Windows.Forms.Control).Text
                                End If
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                    ' The prefix and suffix are set to empty strings when Nothing, so a stored
                    ' entry always carries non-Nothing strings.
                    .Str_AddBeforeText = StrVal_AddBeforeText
                    If .Str_AddBeforeText Is Nothing Then .Str_AddBeforeText = ""
                    .Str_AddAfterText = StrVal_AddAfterText
                    If .Str_AddAfterText Is Nothing Then .Str_AddAfterText = ""

                    ' Obj_OtherInfo is declared as an Object array, so the value must be Nothing
                    ' or an array convertible to Object(). Anything else makes this assignment
                    ' throw; the entry is then not added and the method returns False.
                    .Obj_OtherInfo = ObjVal_OtherInfo

                End With
                ' The lazy creation here is why Control and Dispose have to cope with a Nothing
                ' list.
                If ObjCls_Control Is Nothing Then ObjCls_Control = New ArrayList
                ObjCls_Control.Add(Cls)
                ' True is set only after the entry is in the list; any earlier exception leaves
                ' the result False.
                AddControl = True
            Catch ex As Exception
            End Try
        End Function

    End Class

    ''' <summary>
    ''' ファイル等のコピーを管理するクラス
    ''' </summary>
    Partial Public Class CYRIBEXCopyFile : Implements IDisposable

        Private BlnCls_CopySourceFolderAttributes As Boolean = False
        Private BlnCls_CopyDestinationFileExists As Boolean = False 'コピー先にファイルがすでに存在する場合の処理 'False:エラー True:上書き
        Private BlnCls_CopyDestinationOverWriteNoErr As Boolean = False 'コピー先にコピー元ファイルよりも新しいファイルがあるのにtrueにした場合にエラーとするか  'False:エラー True:エラーしない
        Private BlnCls_CopyCompare As Boolean = False 'True:コピー実行後にコピーしたファイルとコピー元のファイルの中身の比較を行う False:行わない
        Private BlnCls_SetControlCopyFileFlag As Boolean = False 'コピー情報を描画するフラグ
        Public Event Event_CopyFileDataWrite As FileCopyEventHandler 'コピー中にDataWriteするたびに発生するイベント
        Public Event Event_CopyFileEnd As FileCopyEventHandler 'コピー終了時に発生するイベント

        ''' <summary>
        ''' Owned by this instance and released in Dispose.
        ''' </summary>
        Private Cls_File As CYRIBEXFile = New CYRIBEXFile() 'ファイル取得
        ''' <summary>
        ''' Exposed only through IsCopyFileRunning, which casts this raw integer to
        ''' CYRIBEX_File_Run_Style.
        ''' </summary>
        Private IntCls_CopyFileRun As Integer = 0 '0:されていない　1:されている　-1:中止指示がなされており実行中
        Private BlnCls_SynchronizationCopyFileEnd As Boolean = False '非同期のコピーが終了している
        Private BlnCls_StopCopyFile As Boolean = False
        ''' <summary>
        ''' Default of 65536 bytes; the CopyFile_AsynchronizationSize setter stores any Long exactly
        ''' as given.
        ''' </summary>
        Private LngCls_AsynchronizationSize As Long = 65536 'コピーする時の非同期に実行する時「実行終了後にUI更新を行う単位」となるサイズ（単位Byte）
        Private StrCls_SourcePath As String = Nothing 'コピー元フォルダーパス保存
        Private StrCls_DestinationPath As String = Nothing 'コピー先フォルダーパス保存
        Private StrCls_DestinationPaths() As String = Nothing

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Releases the two event handler stores and the owned CYRIBEXFile, setting each reference
        ''' to Nothing afterwards so that a second Dispose skips them. Errors during release are
        ''' swallowed.
        ''' </summary>
        Public Overridable Sub Dispose() Implements IDisposable.Dispose

            Try
                If Not Instance_Event_CopyFileDataWrite Is Nothing Then
                    Instance_Event_CopyFileDataWrite.Clear()
                    Instance_Event_CopyFileDataWrite = Nothing
                End If
                If Not Instance_Event_CopyFileEnd Is Nothing Then
                    Instance_Event_CopyFileEnd.Clear()
                    Instance_Event_CopyFileEnd = Nothing
                End If

                ' The colon keeps both statements under the single-line If, so Cls_File is
                ' disposed and reset only when it is not Nothing.
                If Not Cls_File Is Nothing Then Cls_File.Dispose() : Cls_File = Nothing
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Copy実行中
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IsCopyFileRunning As CYRIBEX_File_Run_Style
            Get
                IsCopyFileRunning = CType(IntCls_CopyFileRun, CYRIBEX_File_Run_Style)
            End Get
        End Property

        ''' <summary>
        ''' 同期のコピーが終了している
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property SynchronizationCopyFileEnd As Boolean
            Get
                SynchronizationCopyFileEnd = BlnCls_SynchronizationCopyFileEnd
            End Get
        End Property

        ''' <summary>
        ''' Copy実行中の変数に設定しているコピー元フォルダーパス
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property SourceFile As String
            Get
                Return StrCls_SourcePath
            End Get
        End Property

        ''' <summary>
        ''' Copy実行中の変数に設定しているコピー先フォルダーパス
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property DestinationFile As String
            Get
                Return StrCls_DestinationPath
            End Get
        End Property

        ''' <summary>
        ''' True：Copy中止　False：なにもしない
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property StopCopyFile As Boolean
            Get
                Return BlnCls_StopCopyFile
            End Get
            Set(ByVal value As Boolean)
                ' Storing True only records the request; the setter itself does not interrupt
                ' anything.
                BlnCls_StopCopyFile = value
            End Set
        End Property

        ''' <summary>
        ''' コピーする時の非同期に実行する時「実行終了後にUI更新を行う単位」となるサイズ（単位Byte）（デフォルト値：65536バイト）
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property CopyFile_AsynchronizationSize As Long
            Get
                Return LngCls_AsynchronizationSize
            End Get
            Set(ByVal value As Long)
                LngCls_AsynchronizationSize = value
            End Set
        End Property

        ''' <summary>
        ''' コピーする場合にコピー元ディレクトリーから属性を取得してコピー先に設定する
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property CopySourceFolderAttributes As Boolean
            Get
                Return BlnCls_CopySourceFolderAttributes
            End Get
            Set(ByVal value As Boolean)
                BlnCls_CopySourceFolderAttributes = value
            End Set
        End Property

        ''' <summary>
        ''' コピー先にファイルがすでに存在する場合の処理
        ''' <para>True:上書き　False:上書きしない（エラーになる）</para>
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IsDestinationFileExists As Boolean
            Get
                Return BlnCls_CopyDestinationFileExists
            End Get
        End Property

        ''' <summary>
        ''' コピー先にコピー元ファイルよりも新しいファイルがあるのにtrueにした場合にエラーとするか
        ''' <para>True:エラーなしでコピーを実行する　False:エラー</para>
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property CopyDestinationOverWriteNoErr As Boolean
            Get
                Return BlnCls_CopyDestinationOverWriteNoErr
            End Get
            Set(ByVal value As Boolean)
                BlnCls_CopyDestinationOverWriteNoErr = value
            End Set
        End Property

        ''' <summary>
        ''' コピー実行後にコピーしたファイルとコピー元のファイルの中身の比較を行う
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property CopyCompare As Boolean
            Get
                Return BlnCls_CopyCompare
            End Get
            Set(ByVal value As Boolean)
                BlnCls_CopyCompare = value
            End Set
        End Property

        ''' <summary>
        ''' 終了スタイルをもとに終了メッセージを取得する
        ''' </summary>
        ''' <param name="IntVal_EndStyle">コピー終了時の状態</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetEndStyleMsg(ByVal IntVal_EndStyle As CYRIBEXFileCopy_EndStyle) As String
            ' The unknown-error text is the fallback for any value without a matching Case, such
            ' as an integer outside the enum.
            GetEndStyleMsg = "不明なエラーで終了しました。"
            Try
                Select Case IntVal_EndStyle
                    Case CYRIBEXFileCopy_EndStyle.NoErr
                        GetEndStyleMsg = "コピーが終了しました。"
                    Case CYRIBEXFileCopy_EndStyle.Running
                        GetEndStyleMsg = "コピー中です。"
                    Case CYRIBEXFileCopy_EndStyle.ErrStop
                        GetEndStyleMsg = "コピー中にエラーが発生しました。"
                    Case CYRIBEXFileCopy_EndStyle.UserStop
                        GetEndStyleMsg = "コピー中を中止しました。"
                    Case CYRIBEXFileCopy_EndStyle.NotFreeSpace
                        GetEndStyleMsg = "コピー先に空き容量がありません。"
                    Case CYRIBEXFileCopy_EndStyle.NotSourceFile
                        GetEndStyleMsg = "コピー元ファイルがありません。"
                    Case CYRIBEXFileCopy_EndStyle.NotSourceFolder
                        GetEndStyleMsg = "コピー元フォルダーがありません。"
                    Case CYRIBEXFileCopy_EndStyle.DestinationOverMaxPath
                        ' The limit appears only as this literal turned into text, so the message
                        ' reads 260 characters; changing the limit means changing this number.
                        GetEndStyleMsg = "コピー先のフルパス名の長さが" & Int(260).ToString & "文字を超えます。"
                End Select
            Catch ex As Exception
            End Try
        End Function

    End Class


End Class
