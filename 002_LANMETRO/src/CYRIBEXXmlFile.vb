' Serialises objects to XML files and reads them back with XmlSerializer, retrying file access
' after a short pause when an attempt fails. ReadXmlFile and WriteXmlFile both use the Cls_File
' helper, the first to check that the file exists and the second to create the target folder. Both
' take their limits from RetryCount and RetryTime, which can be changed between calls, and Dispose
' releases the helper.
Partial Public Class CYRIBEXFile
    Public Class CYRIBEXXmlFile
        Implements System.IDisposable

        Public Overridable Sub Dispose() Implements IDisposable.Dispose
            Try
                If Cls_File IsNot Nothing Then
                    Cls_File.Dispose()
                    Cls_File = Nothing
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Total attempts per call, the first one included. With 5, an operation is tried at most
        ''' five times; a value of 1 or less means a single attempt.
        ''' </summary>
        Private IntCls_FileReadWriteRetryCount As Integer = 5
        Public Property RetryCount As Integer
            Set(value As Integer)
                Me.IntCls_FileReadWriteRetryCount = value
            End Set
            Get
                Return Me.IntCls_FileReadWriteRetryCount
            End Get
        End Property
        ''' <summary>
        ''' Pause in milliseconds before each retry.
        ''' </summary>
        Private IntCls_FileReadWriteRetryTime As Integer = 10
        Public Property RetryTime As Integer
            Set(value As Integer)
                Me.IntCls_FileReadWriteRetryTime = value
            End Set
            Get
                Return Me.IntCls_FileReadWriteRetryTime
            End Get
        End Property
        ''' <summary>
        ''' After Dispose this is Nothing, so later reads and writes raise inside their Try blocks
        ''' and return False.
        ''' </summary>
        Private Cls_File As New CYRIBEXFile
        ''' <summary>
        ''' On success ClsRef_Info holds the deserialised object, which the caller casts to
        ''' Val_Type. Returns False when the file is missing, when it has zero length (at once, with
        ''' no retry and ClsRef_Info unchanged) or when every attempt fails. Malformed XML makes
        ''' Deserialize throw just as a locked file does, so it is retried as well.
        ''' </summary>
        Public Function ReadXmlFile(ByVal StrVal_FileName As String, ByVal Val_Type As System.Type, ByRef ClsRef_Info As Object) As Boolean
            Dim BlnRet_Result As Boolean = False
            Try
                ' --------------------------------------------------
                ' 指定パスにてXMLファイルが存在する場合※不正データのでの例外はチェックしない
                ' --------------------------------------------------
                If Me.Cls_File.IsFile(StrVal_FileName) = True Then
                    Dim BlnInfraStructure As Boolean = False
                    Dim BlnSuccessTerminate As Boolean = False
                    Dim IntCnt As Integer = 0
                    Do
                        BlnInfraStructure = False
                        '--------------------------------------------------
                        'XMLシリアライズ定義
                        '--------------------------------------------------
                        Dim Cls_Serialize As New System.Xml.Serialization.XmlSerializer(Val_Type)
                        Try
                            ' --------------------------------------------------
                            ' 読込み
                            ' --------------------------------------------------
                            Using FSr_XmlFile As New System.IO.FileStream(StrVal_FileName, IO.FileMode.Open, IO.FileAccess.Read)
                                If 0 <> FSr_XmlFile.Length Then
                                    ClsRef_Info = Cls_Serialize.Deserialize(FSr_XmlFile)
                                    BlnSuccessTerminate = True
                                End If
                                FSr_XmlFile.Close()
                            End Using
                            ' --------------------------------------------------
                        Catch ex As Exception
                            ' 共有対応のため
                            IntCnt += 1
                            ' Retries only while the number of failed attempts is below
                            ' RetryCount. After the last failure the loop ends with
                            ' BlnSuccessTerminate still False.
                            If IntCnt < IntCls_FileReadWriteRetryCount Then
                                BlnInfraStructure = True
                                System.Threading.Thread.Sleep(IntCls_FileReadWriteRetryTime)
                            End If
                        End Try
                        Cls_Serialize = Nothing
                    Loop While BlnInfraStructure = True
                    If BlnSuccessTerminate Then
                        BlnRet_Result = True
                    End If
                End If
                ' --------------------------------------------------
            Catch ex As Exception

            End Try
            Return BlnRet_Result
        End Function
        ''' <summary>
        ''' Creates the folder first, then serialises with FileMode.Create, which empties any
        ''' existing file before writing. Returns True only when the final attempt succeeded.
        ''' </summary>
        Public Function WriteXmlFile(ByVal StrVal_FileName As String, ByVal Val_Type As System.Type, ByVal ClsVal_Data As Object) As Boolean
            Dim BlnRet_Write As Boolean = False
            Try
                ' --------------------------------------------------
                ' XMLファイルの確実な生成処理
                ' --------------------------------------------------
                Me.Cls_File.CreateFolderToFilePath(StrVal_FileName)

                ' --------------------------------------------------
                ' CreateXMLファイル
                ' --------------------------------------------------
                Dim BlnInfraStructure As Boolean = False
                Dim IntCnt As Integer = 0
                Do
                    BlnInfraStructure = False
                    ' --------------------------------------------------
                    'XMLシリアライズ定義
                    ' --------------------------------------------------
                    Dim Cls_Serialize As New System.Xml.Serialization.XmlSerializer(Val_Type)
                    Try
                        Using FSw_XmlFile As New System.IO.FileStream(StrVal_FileName, IO.FileMode.Create)
                            Cls_Serialize.Serialize(FSw_XmlFile, ClsVal_Data)
                            FSw_XmlFile.Close()
                        End Using
                        BlnRet_Write = True
                    Catch ex As Exception
                        ' 共有対応のため
                        BlnRet_Write = False
                        IntCnt += 1
                        ' Same retry rule as ReadXmlFile: at most RetryCount attempts, with
                        ' RetryTime milliseconds between them.
                        If IntCnt < IntCls_FileReadWriteRetryCount Then
                            BlnInfraStructure = True
                            System.Threading.Thread.Sleep(IntCls_FileReadWriteRetryTime)
                        End If
                    End Try
                    Cls_Serialize = Nothing
                Loop While BlnInfraStructure = True
                ' --------------------------------------------------
            Catch ex As Exception

            End Try
            Return BlnRet_Write
        End Function
    End Class
End Class
