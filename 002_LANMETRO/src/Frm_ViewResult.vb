' Holds the construction and disposal logic of a result-viewer form, along with the state it
' keeps. The constructor builds the designer controls first. Dispose releases the component
' container before the base form is disposed. The fields cover shrink, grid-resize and
' histogram-level menu items, CSV source records, opened Excel workbooks, paging indices and image
' display settings, each with a fixed starting default.
Imports CsOSIDLibrary
Imports Microsoft.Office.Interop

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Frm_ViewResult
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Any setup that touches controls must run after InitializeComponent, because the controls
    ''' exist only once it has run.
    ''' </summary>
    Sub New()

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The container is released only when disposing is True. It can also be Nothing when
            ' the form has no designer components, hence the check.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This sits in Finally so the base form is still disposed if releasing the container
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers bind to these items' events through Handles clauses.
    ''' </summary>
    Friend WithEvents ShrinkToolStripMenuItem_1 As ToolStripMenuItem
    Friend WithEvents ShrinkToolStripMenuItem_2 As ToolStripMenuItem
    Friend WithEvents ShrinkToolStripMenuItem_3 As ToolStripMenuItem
    Friend WithEvents ShrinkToolStripMenuItem_4 As ToolStripMenuItem
    Friend WithEvents ShrinkToolStripMenuItem_5 As ToolStripMenuItem
    Friend WithEvents ShrinkToolStripMenuItem_6 As ToolStripMenuItem
    Friend WithEvents ShrinkToolStripMenuItem_7 As ToolStripMenuItem
    Friend WithEvents ResizeGridToolStripMenuItem As ToolStripMenuItem
    ''' <summary>
    ''' The entries are named for sizes 8_8 through 16_16 in steps of one, then 32_32 through
    ''' 112_112 in steps of 16.
    ''' </summary>
    Friend WithEvents ResizeGridToolStripMenuItem_8_8 As ToolStripMenuItem
    Friend WithEvents ResizeGridToolStripMenuItem_9_9 As ToolStripMenuItem
    Friend WithEvents ResizeGridToolStripMenuItem_10_10 As ToolStripMenuItem
    Friend WithEvents ResizeGridToolStripMenuItem_11_11 As ToolStripMenuItem
    Friend WithEvents ResizeGridToolStripMenuItem_12_12 As ToolStripMenuItem
    Friend WithEvents ResizeGridToolStripMenuItem_13_13 As ToolStripMenuItem
    Friend WithEvents ResizeGridToolStripMenuItem_14_14 As ToolStripMenuItem
    Friend WithEvents ResizeGridToolStripMenuItem_15_15 As ToolStripMenuItem
    Friend WithEvents ResizeGridToolStripMenuItem_16_16 As ToolStripMenuItem
    Friend WithEvents ResizeGridToolStripMenuItem_32_32 As ToolStripMenuItem
    Friend WithEvents ResizeGridToolStripMenuItem_48_48 As ToolStripMenuItem
    Friend WithEvents ResizeGridToolStripMenuItem_64_64 As ToolStripMenuItem
    Friend WithEvents ResizeGridToolStripMenuItem_80_80 As ToolStripMenuItem
    Friend WithEvents ResizeGridToolStripMenuItem_96_96 As ToolStripMenuItem
    Friend WithEvents ResizeGridToolStripMenuItem_112_112 As ToolStripMenuItem
    Friend WithEvents HistgramLevelToolStripMenuItem As ToolStripMenuItem
    ''' <summary>
    ''' These are children named under the histogram-level entry: two top-level choices and three
    ''' entries with a 1_ prefix.
    ''' </summary>
    Friend WithEvents HistgramLevelToolStripMenuItem_1 As ToolStripMenuItem
    Friend WithEvents HistgramLevelToolStripMenuItem_2 As ToolStripMenuItem
    Friend WithEvents HistgramLevelToolStripMenuItem_1_0 As ToolStripMenuItem
    Friend WithEvents HistgramLevelToolStripMenuItem_1_1 As ToolStripMenuItem
    Friend WithEvents HistgramLevelToolStripMenuItem_1_2 As ToolStripMenuItem

    '選択されたテキストファイルのパスと選択されて表示されているExcel-BOOKの中のシート名とセルIDが入っている
    Private Cs_osid_info As OSID_Info = Nothing

    'CSVファイルのパス
    Private sCSvFilePath As String = ""
    Private sCSvFileFolderPath As String = ""
    Private cls_csv_source_info As CSV_SOURCE_INFO = Nothing

    'CSVファイルのデータをListで保持する
    Private List_Csv As List(Of CSV_SOURCE_INFO) = Nothing

    ''' <summary>
    ''' This field has no initializer, so it stays Nothing until assigned, unlike PicList, which
    ''' starts as an empty list.
    ''' </summary>
    Private List_Data As List(Of CSV_SOURCE_INFO)
    Private PicList As New List(Of Zenvavex_Us_ListItem) 'データリスト
    Private zenvavexUcExcelPicture() As Zenvavex_Uc_ExcelPicture = Nothing


    'Excel操作インスタンス
    Private ObjCls_WorkBook_List As List(Of Excel.Workbook) = Nothing


    Private zenvavex_Us_ListItem_Before As Zenvavex_Us_ListItem = Nothing

    Private IntCls_PicList_SelectIndex As Integer = 0

    ' Page分けで表示するときの最大ページ数と選択ページ
    Private Int_Page_Max As Integer = 0
    ''' <summary>
    ''' The selected page and the previous selection both start at -1, while the page maximum starts
    ''' at 0.
    ''' </summary>
    Private Int_Page_SelectNo As Integer = -1

    Private Int_Page_SelectBeforeIndex As Integer = -1

    Private Bln_MyActivated As Boolean = False


    Private IntCls_ViewResult_ListMaxCount As Integer
    Private IntCls_ListCsvVisibleCount As Integer = 0

    ''' <summary>
    ''' It is created when the form is constructed, so it is never Nothing before other code runs.
    ''' </summary>
    Private _zenvavexResultViewInfo As Cls_Main.ZenvavexResultViewInfo = New Cls_Main.ZenvavexResultViewInfo


    Private Str_NowViewFilePath As String ' 表示中のExcelデータが存在するパス

    'Excel-BOOK表示のときに、Excel-BOOK上のShapeはすべて削除して、枠内のPictureBoxに画像を表示する
    Private Bln_TSMI_View_ItemAllVisible_Enabled As Boolean = False


    Private zenvavexPicListDispInfo As Zenvavex_PicListDispInfo = New Zenvavex_PicListDispInfo
    Private Int_Detail_PictureNo As Integer = -1

    'CSVファイルの読み込みで、停止指定
    Private BlnCls_DataRead As Boolean = False

    'CSVファイルの読み込みで、停止指定
    Private BlnCls_DataRead_Stop As Boolean = False


    Private BlnCls_Timer_PicRefresh As Boolean = False

    Private zenvavex_Us_ListItem_Refresh As Zenvavex_Us_ListItem = Nothing

    ' イメージの画質を隔たる
    Private Int_ColorGrayScaleStyle As Integer = 1   ' 0:未処理  1:グレースケール   

    ''' <summary>
    ''' Starts False, so pictures begin without the zoomed view.
    ''' </summary>
    Private Bln_ZoomPicture As Boolean = False    ' 拡大表示


    ' 浮き出たイメージのリサイズスタイル
    Private Int_ResizeStyle As Integer = 7
    ''' <summary>
    ''' The grid count starts at 2, while the resize style above starts at 7.
    ''' </summary>
    Private Int_ResizeGridCount As Integer = 2

    ' ヒストグラム
    Private Int_HistgramStyle As Integer ' 0:輝度, 1:RGB
    ''' <summary>
    ''' Neither histogram field has an initializer, so both start at the Integer default 0. By the
    ''' style comment, 0 selects luminance.
    ''' </summary>
    Private Int_HistgramLevel As Integer ' 開始量子化ワード数

End Class
