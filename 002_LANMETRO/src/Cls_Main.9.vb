Imports System.Runtime.CompilerServices
Partial Public Class Cls_Main
#Region "オリジナル型定義"

#Region "SearchFileFolderイベント定義"
#End Region

#Region " ComListクラス用 イベント定義"
#End Region
#End Region


#Region "SearchFileFolderクラス用の定数"

#End Region

End Class
