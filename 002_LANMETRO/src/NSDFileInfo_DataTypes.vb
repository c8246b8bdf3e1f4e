' Exposes, each as a direct pass-through to a class field: the file-list run state (read-only), a
' stop flag that callers can set, the delimiter that separates multiple search patterns, and the
' StringComparison used for name comparisons. The declarations inside #If False are not compiled.
Option Explicit On
Option Strict On

Imports System.Collections
Partial Public Class CYRIBEXFile
#Region "定数,変数,構造体 "
#If False Then
    Private StrCls_SearchPatterndelimiter As String                                 'ＧｅｔＦｉｌｅＬｉｓｔコマンドに利用する複数検索パターンの追加区分値

    '=================================================================================
    '　機能： ファイル一覧を取得リスト
    '---------------------------------------------------------------------------------
    Public Cls_FileInfo As ArrayList
    Public Cls_SFileInfo As SortedList
    '=================================================================================
    Public IntCls_StringComparison As StringComparison                     '比較区分
#End If

#End Region
#Region "WindowsAPI"

#End Region
#Region "アクセサ"
    ''' <summary>
    '''    機能: ファイル一覧取得の実行状態区分
    ''' </summary>
    Public ReadOnly Property IsGetFileRunning As CYRIBEX_File_Run_Style
        Get
            ' This property is read-only, so callers can observe the run state but cannot change
            ' it through it.
            Return IntCls_GetFileListRun
        End Get
    End Property
    ''' <summary>
    '''    機能: 中止実行指示フラグ
    ''' </summary>
    Public Property StopGetFileList As Boolean
        Get
            ' Setting True only records the request in BlnCls_StopGetFileList; this property does
            ' not stop anything itself.
            Return BlnCls_StopGetFileList
        End Get
        Set(Value As Boolean)
            BlnCls_StopGetFileList = Value
        End Set
    End Property
    ''' <summary>
    '''    機能: GetFileListコマンドに利用する複数検索パターンの追加区分値
    ''' </summary>
    Public Property SearchPatterndelimiter As String
        Get
            Return StrCls_SearchPatterndelimiter
        End Get
        Set(Value As String)
            StrCls_SearchPatterndelimiter = Value
        End Set
    End Property
    ''' <summary>
    '''    機能: 比較区分  
    ''' </summary>
    Public Property GetFileList_StringComparison As StringComparison
        Get
            ' The value is returned exactly as assigned; no comparison mode is checked or
            ' defaulted here.
            Return IntCls_StringComparison
        End Get
        Set(Value As StringComparison)
            IntCls_StringComparison = Value
        End Set
    End Property
#End Region
End Class
