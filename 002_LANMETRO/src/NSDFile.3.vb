' Stores the filter settings used by the GetFileList members: whether to filter by file size, with
' a size style code and a size value; whether to filter by file date, with date kind and style
' codes, a month, a day and a from/to date range; and an arbitrary sender object. Every property
' is a plain get/set over a class field with no validation, so callers must set consistent values
' themselves. Dispose_GetFileList_Collections empties and releases the collections Cls_FileInfo
' and Cls_SFileInfo.
Partial Public Class CYRIBEXFile
#Region "定数,変数,構造体 "

#End Region
#Region "アクセサ"
    ''' <summary>
    '''    機能: 詳細取得(ファイルサイズ)
    ''' </summary>
    Public Property GetFileList_SelectFileSize As Boolean
        Get
            Return BlnCls_GetFileList_SelectFileSize
        End Get
        Set(Value As Boolean)
            BlnCls_GetFileList_SelectFileSize = Value
        End Set
    End Property
    ''' <summary>
    '''    機能: 抽出区分(ファイルサイズ)
    ''' </summary>
    Public Property GetFileList_SelectFileSize_Style As Integer
        Get
            Return IntCls_GetFileList_SelectFileSize_Style
        End Get
        Set(Value As Integer)
            IntCls_GetFileList_SelectFileSize_Style = Value
        End Set
    End Property
    ''' <summary>
    '''    機能: 指定ファイルサイズ
    ''' </summary>
    Public Property GetFileList_SelectFileSize_Size As Integer
        Get
            Return IntCls_GetFileList_SelectFileSize_Size
        End Get
        Set(Value As Integer)
            IntCls_GetFileList_SelectFileSize_Size = Value
        End Set
    End Property
    ''' <summary>
    '''    機能: 詳細取得(ファイル日付)
    ''' </summary>
    Public Property GetFileList_GetDate As Boolean
        Get
            Return BlnCls_GetFileList_GetDate
        End Get
        Set(Value As Boolean)
            BlnCls_GetFileList_GetDate = Value
        End Set
    End Property
    ''' <summary>
    '''    機能: 詳細取得(ファイル日付)の日付区分
    ''' </summary>
    Public Property GetFileList_GetDate_Kind As Integer
        Get
            Return IntCls_GetFileList_GetDate_Kind
        End Get
        Set(Value As Integer)
            IntCls_GetFileList_GetDate_Kind = Value
        End Set
    End Property
    ''' <summary>
    '''    機能: 検索(ファイル日付)の指定区分
    ''' </summary>
    Public Property GetFileList_GetDate_Style As Integer
        Get
            Return IntCls_GetFileList_GetDate_Style
        End Get
        Set(Value As Integer)
            IntCls_GetFileList_GetDate_Style = Value
        End Set
    End Property
    ''' <summary>
    '''    機能: 指定【月】
    ''' </summary>
    Public Property GetFileList_GetDate_Style_Month As Integer
        Get
            Return IntCls_GetFileList_GetDate_Style_Month
        End Get
        Set(Value As Integer)
            IntCls_GetFileList_GetDate_Style_Month = Value
        End Set
    End Property
    ''' <summary>
    '''    機能: 指定【日】
    ''' </summary>
    Public Property GetFileList_GetDate_Style_Day As Integer
        Get
            Return IntCls_GetFileList_GetDate_Style_Day
        End Get
        Set(Value As Integer)
            IntCls_GetFileList_GetDate_Style_Day = Value
        End Set
    End Property
    ''' <summary>
    '''    機能: FROM:年月日
    ''' </summary>
    Public Property GetFileList_GetDate_Style_StartYMD As Date
        Get
            ' The FROM and TO dates are stored independently, and nothing here checks that the
            ' start is not after the end.
            Return DateCls_GetFileList_GetDate_Style_StartYMD
        End Get
        Set(Value As Date)
            DateCls_GetFileList_GetDate_Style_StartYMD = Value
        End Set
    End Property
    ''' <summary>
    '''    機能: TO:年月日
    ''' </summary>
    Public Property GetFileList_GetDate_Style_EndYMD As Date
        Get
            Return DateCls_GetFileList_GetDate_Style_EndYMD
        End Get
        Set(Value As Date)
            DateCls_GetFileList_GetDate_Style_EndYMD = Value
        End Set
    End Property
    ''' <summary>
    '''    機能: SENDER
    ''' </summary>
    Public Property GetFileList_SenderObject As Object
        Get
            ' The sender is stored as a plain Object with no type check, so any value can be
            ' assigned.
            Return ObjCls_Sender
        End Get
        Set(Value As Object)
            ObjCls_Sender = Value
        End Set
    End Property
#End Region
#Region "メソッド "
    ''' <summary>
    ''' ファイル一覧の取得リストを破棄する
    ''' </summary>
    ''' <returns>True:正常終了 False:エラー</returns>
    ''' <remarks></remarks>
    Public Function Dispose_GetFileList_Collections() As Boolean
        ' The result starts as False. Any exception in the Try block is caught and ignored, which
        ' leaves the result False.
        Dispose_GetFileList_Collections = False
        Try
            ' Each collection is checked for Nothing first. Calling this again after an earlier
            ' dispose, or before any list was built, skips both blocks and still returns True.
            If Cls_FileInfo IsNot Nothing Then
                Cls_FileInfo.Clear()
                ' Clearing before setting to Nothing empties the collection for any other code
                ' that still holds a reference to the same instance.
                Cls_FileInfo = Nothing
            End If
            If Cls_SFileInfo IsNot Nothing Then
                Cls_SFileInfo.Clear()
                Cls_SFileInfo = Nothing
            End If
            Dispose_GetFileList_Collections = True
        Catch ex As Exception

        End Try
    End Function
#End Region
End Class
