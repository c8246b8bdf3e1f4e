''' <summary>
''' Converts any value to Boolean with CType and swallows the conversion error, so input that cannot
''' be converted yields False.
''' </summary>
Module Mdl_CYRIBEXCheck

    ''' <summary>
    ''' 値をBOOL型に変換する関数
    ''' </summary>
    ''' <param name="ObjVal">変換する対象</param>
    ''' <returns>変換した値(変換できない場合はFalse)</returns>
    ''' <remarks></remarks>
    Function IsBool(ObjVal As Object) As Boolean

        IsBool = Nothing

        Try

            IsBool = CType(ObjVal, Boolean)

        Catch ex As Exception

        End Try

    End Function
End Module
