''' <summary>
''' Registers the code-pages encoding provider so Encoding.GetEncoding can return code pages beyond
''' the built-in set.
''' </summary>
Module Mdl_SystemFileCommon
#If False Then
    'ファイルリトライ回数
    Public IntPub_FileReadWriteRetryCount As Integer = 5
    'ファイルリトライ秒数
    Public IntPub_FileReadWriteRetryTime As Integer = 10
#End If

    Public Sub setCodePagesEncodingProvider()
        System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)
    End Sub

End Module
