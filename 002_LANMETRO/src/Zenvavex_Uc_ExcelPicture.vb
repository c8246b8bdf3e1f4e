''' <summary>Excel画像コントロール</summary>
Public Class Zenvavex_Uc_ExcelPicture
    Implements IDisposable

    ''' <summary>データ情報</summary>
    Public Class Zenvavex_DataInfo
        ''' <summary>画像ファイルパス</summary>
        Public Str_PictureFilePath As String = ""
    End Class
    ''' <summary>データ情報</summary>
    Public Property DataInfo As New Zenvavex_DataInfo
    ''' <summary>
    ''' Calls made through IDisposable run this method, which releases DataInfo and then the control.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Try
            ' Afterwards DataInfo returns Nothing, so reading Str_PictureFilePath would throw.
            _DataInfo = Nothing
        Catch ex As Exception

        End Try
        MyBase.Dispose()
    End Sub
End Class
