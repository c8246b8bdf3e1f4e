''' <summary>
''' Holds string helpers. IsNullOrEmpty_Trim treats Nothing, empty text and whitespace-only text
''' alike as having no value.
''' </summary>
Module Mdl_String
    '''=========================================================
    ''' <summary>
    ''' 文字列に値があるかを調べる（空白も含めて）
    ''' </summary>
    ''' <param name="StrVal_Data">チェック文字列</param>
    '''=========================================================
    Friend Function IsNullOrEmpty_Trim(ByVal StrVal_Data As String) As Boolean
        Dim BlnRet As Boolean = True
        Try
            ' Trim removes surrounding whitespace, so "  " returns True and " a " returns False.
            If Not String.IsNullOrEmpty(StrVal_Data) AndAlso _
                Not String.IsNullOrEmpty(StrVal_Data.Trim()) Then
                BlnRet = False
            End If
        Catch ex As Exception

        End Try
        Return BlnRet
    End Function
End Module
