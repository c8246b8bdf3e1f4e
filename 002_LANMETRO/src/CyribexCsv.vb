' Reads and writes comma-separated text files. Writing goes through one StreamWriter kept in a
' field: set Path and Encode, set Title, call CsvFileOpen, then call WriteTitel and WriteData as
' many times as needed, and finish with CsvFileClose or Dispose. Each written field passes through
' ChangeWriteOneData, which adds quotes where needed, and WriteData sizes every row from the Title
' array. ReadData does not use the writer: it parses the whole file twice with TextFieldParser,
' once to measure it and once to fill a two-dimensional string array. Nearly every method catches
' and discards exceptions, so a call made out of order writes nothing and raises no error.
Imports LANMETRO.ClsSystemMain

''' <summary>
''' Csvファイル管理クラス
''' </summary>
''' <remarks></remarks>
Public Class CYRIBEXCsv
  Implements IDisposable

  Public StrCls_FileFullPath As String = Nothing
  Public StrCls_Title As String() = Nothing
  Public IntCls_LineNo As Integer = 0      '読み込んだデータの行位置

  ''' <summary>
  ''' ReadData and CsvFileOpen both use this encoding. Set Encode before opening the file, because
  ''' changing it later does not affect a writer that is already open.
  ''' </summary>
  Private Cls_Encode As System.Text.Encoding = System.Text.Encoding.Default

  ''' <summary>
  ''' A value of Nothing means no file is open for writing. CsvFileOpen and CsvFileClose both rely
  ''' on this.
  ''' </summary>
  Private StreamW As System.IO.StreamWriter = Nothing

  ''' <summary>
  ''' クラスの新しいインスタンスを初期化します。
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub New()
    Try
      'システムメンバーの初期化
      Me.StrCls_FileFullPath = Nothing
      Me.StrCls_Title = Nothing
      Me.IntCls_LineNo = -1
      Me.Cls_Encode = System.Text.Encoding.Default
      Me.StreamW = Nothing
    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  '''  デストラクタ
  ''' </summary>
  ''' <remarks></remarks>
  Public Overridable Sub Dispose() Implements IDisposable.Dispose

    Try
      'システムメンバーの解放
      Me.StrCls_FileFullPath = Nothing
      Me.StrCls_Title = Nothing
      Me.IntCls_LineNo = -1
      Me.Cls_Encode = Nothing

      ' Closing the writer flushes buffered lines to the file, so skipping Dispose or CsvFileClose
      ' can leave the file incomplete.
      Me.CsvFileClose()
    Catch ex As Exception

    End Try
  End Sub

#Region "プロパティ設定"
  ''' <summary>
  ''' ファイルのパスを設定します。
  ''' </summary>
  ''' <value>文字列型</value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property Path() As String
    Get
      Return Me.StrCls_FileFullPath
    End Get
    Set(ByVal value As String)
      Me.StrCls_FileFullPath = value
    End Set
  End Property

  ''' <summary>
  ''' エンコードを設定します。
  ''' </summary>
  ''' <value>Encodingの値を設定する</value>
  ''' <returns>Encodingの値を返す</returns>
  ''' <remarks></remarks>
  Public Property Encode() As System.Text.Encoding
    Get
      Return Me.Cls_Encode
    End Get
    Set(ByVal value As System.Text.Encoding)
      Me.Cls_Encode = value
    End Set
  End Property
#End Region

#Region "メソッド"

  ''' <summary>
  ''' タイトル行目に書き込む項目を設定する
  ''' </summary>
  ''' <value>書き込む項目一覧</value>
  ''' <returns>設定している一覧を返す</returns>
  ''' <remarks></remarks>
  Public Property Title(Optional ByVal StrVal_AddBeforeData As String() = Nothing) As String()
    Set(ByVal Wari As String())
      ' The optional index argument goes in front of the assigned array. For example, an argument
      ' of {"No"} and an assigned value of {"A","B"} store {"No","A","B"}. The getter ignores the
      ' argument and returns the combined array.
      Dim IntL_MaxCount As Integer = Wari.Length
      Dim DataVal_arg1 As Integer = 0

      If StrVal_AddBeforeData IsNot Nothing Then
        DataVal_arg1 = StrVal_AddBeforeData.Length
        IntL_MaxCount = IntL_MaxCount + DataVal_arg1
      End If

      Dim IntL_MCnt1 As Integer = 0

      ' ReDim replaces the array on every assignment, so the previous title is discarded.
      ReDim StrCls_Title(IntL_MaxCount - 1)

      If DataVal_arg1 <> 0 Then
        For IntL_MCnt1 = 0 To DataVal_arg1 - 1
          Me.StrCls_Title(IntL_MCnt1) = StrVal_AddBeforeData(IntL_MCnt1)
        Next IntL_MCnt1
      End If

      For IntL_MCnt1 = 0 To Wari.Length - 1
        Me.StrCls_Title(IntL_MCnt1 + DataVal_arg1) = Wari(IntL_MCnt1)
      Next IntL_MCnt1

    End Set
    Get
      Return StrCls_Title
    End Get
  End Property


  ''' <summary>
  ''' 設定されているタイトルを１行目へ書き込む
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub WriteTitel()
    Try
      Dim StrL_WriteLine As String = ""

      ' The title must be set and the file must be open. Otherwise the exception is swallowed and
      ' nothing is written.
      For IntL_MCnt1 As Integer = 0 To StrCls_Title.Length - 1
        Dim StrL_Text As String = StrCls_Title(IntL_MCnt1)
        Me.ChangeWriteOneData(StrL_Text)

        If IntL_MCnt1 = 0 Then
          StrL_WriteLine = StrL_Text
        Else
          StrL_WriteLine = StrL_WriteLine + "," & StrL_Text
        End If

      Next IntL_MCnt1

      ' Rows always end with CRLF, on every platform.
      StrL_WriteLine = StrL_WriteLine & vbCrLf
      Me.StreamW.Write(StrL_WriteLine)

    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  '''  Csv ファイルを読み込む
  ''' </summary>
  ''' <param name="IntRef_ColMax"></param>
  ''' <param name="IntRef_RowMax"></param>
  ''' <param name="StrVal_Path"></param>
  ''' <param name="StrVal_Delimiters"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function ReadData(ByRef IntRef_ColMax As Integer, ByRef IntRef_RowMax As Integer, Optional ByVal StrVal_Path As String = "", Optional ByVal StrVal_Delimiters As String = ",") As String(,)

    Dim StrL_ReadData As String(,) = Nothing

    Try
      Dim StrL_FilePath As String = StrVal_Path

      ' A non-empty path argument also replaces the stored path, so later calls without a path
      ' reuse it.
      If StrL_FilePath <> "" Then
        Me.StrCls_FileFullPath = StrL_FilePath
      Else
        StrL_FilePath = Me.StrCls_FileFullPath
      End If

      ' This starts at -1 so that the first record always sets the column count.
      Dim IntL_ColMaxL As Integer = -1
      Dim IntL_RowMaxL As Integer = 0

      Using objCsvFileReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(StrL_FilePath, Me.Cls_Encode)
        objCsvFileReader.TextFieldType = FileIO.FieldType.Delimited
        objCsvFileReader.HasFieldsEnclosedInQuotes = True
        objCsvFileReader.SetDelimiters(StrVal_Delimiters)

        Do Until objCsvFileReader.EndOfData

          Dim currentRecord() As String = objCsvFileReader.ReadFields()

          If IntL_ColMaxL < currentRecord.Length Then
            IntL_ColMaxL = currentRecord.Length
          End If

          IntL_RowMaxL = IntL_RowMaxL + 1
        Loop
      End Using

      ' The array is sized to the widest record. Shorter records leave their trailing cells as
      ' Nothing: the lines "a,b" and "c" give a 2x2 array whose (1,1) cell is Nothing.
      ReDim StrL_ReadData(IntL_RowMaxL - 1, IntL_ColMaxL - 1)
      Dim IntL_RCnt As Integer = -1

      ' A second parser rereads the file from the start with the same settings, so its records
      ' line up with the counts from the first pass.
      Using objCsvFileReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(StrL_FilePath, Me.Cls_Encode)
        objCsvFileReader.TextFieldType = FileIO.FieldType.Delimited
        objCsvFileReader.HasFieldsEnclosedInQuotes = True
        objCsvFileReader.SetDelimiters(StrVal_Delimiters)
        Do Until objCsvFileReader.EndOfData

          Dim currentRecord() As String = objCsvFileReader.ReadFields()
          IntL_RCnt = IntL_RCnt + 1

          Dim IntL_CCnt As Integer = -1
          For Each oneData As String In currentRecord
            IntL_CCnt = IntL_CCnt + 1
            StrL_ReadData(IntL_RCnt, IntL_CCnt) = oneData.ToString

          Next
        Loop

      End Using

      ' The ByRef counts are set only after both passes succeed. On an exception the function
      ' returns Nothing and leaves them unchanged.
      IntRef_RowMax = IntL_RowMaxL
      IntRef_ColMax = IntL_ColMaxL

    Catch ex As Exception
      StrL_ReadData = Nothing
    End Try

    Return StrL_ReadData
  End Function


  ''' <summary>
  ''' １行の書き込みを行う
  ''' </summary>
  ''' <param name="StrVal_addBeforeData"></param>
  ''' <param name="StrVal_Data"></param>
  ''' <param name="StrVal_addAfterData"></param>
  ''' <param name="IntVal_DecTitleCount"></param>
  ''' <remarks>
  ''' 引数のデータは書き込むデータの設定を行う
  ''' データ項目がタイトルの項目数より少ない場合は、不足する項目は書き込まない。
  ''' タイトル項目より多い場合、タイトル設定が優先されます
  ''' </remarks>

  Public Sub WriteData(ByVal StrVal_addBeforeData As String, ByVal StrVal_Data As String(), ByVal StrVal_addAfterData As String, Optional ByVal IntVal_DecTitleCount As Integer = 0)

    Try

      Dim StrL_V1 = StrVal_Data

      ' The row is resized to the title count minus IntVal_DecTitleCount. Extra items are dropped,
      ' and missing ones become Nothing and are then written as "". For example, with 5 titles, a
      ' DecTitleCount of 1, the data {"d0","d1"} and a before value "X", the line is X,d0,d1,, .
      ' ReDim Preserve builds a new array, so the caller's array keeps its length.
      If StrL_V1.Length <> StrCls_Title.Length - IntVal_DecTitleCount Then
        ReDim Preserve StrL_V1(StrCls_Title.Length - 1 - IntVal_DecTitleCount)
      End If

      Dim StrL_WriteLine As String = ""

      For IntL_MCnt1 As Integer = 0 To StrL_V1.Length - 1
        Dim StrL_Text As String = StrL_V1(IntL_MCnt1)
        If StrL_Text Is Nothing Then StrL_Text = ""
        Me.ChangeWriteOneData(StrL_Text)

        If IntL_MCnt1 = 0 Then
          StrL_WriteLine = StrL_Text
        Else
          StrL_WriteLine = StrL_WriteLine + "," & StrL_Text
        End If

      Next IntL_MCnt1

      ' The before and after values are not passed through ChangeWriteOneData. An empty string or
      ' Nothing adds no column, because Nothing compares equal to "".
      If StrVal_addBeforeData <> "" Then
        StrL_WriteLine = StrVal_addBeforeData & "," & StrL_WriteLine
      End If

      If StrVal_addAfterData <> "" Then
        StrL_WriteLine = StrL_WriteLine & "," & StrVal_addAfterData
      End If

      StrL_WriteLine = StrL_WriteLine & vbCrLf
      Me.StreamW.Write(StrL_WriteLine)

    Catch ex As Exception

    End Try

  End Sub

  ''' <summary>
  ''' 書き込み文字列のルールを実行し、書き込みデータを作成する
  ''' </summary>
  ''' <param name="StrRef_OneData"></param>
  ''' <remarks></remarks>
  Private Sub ChangeWriteOneData(ByRef StrRef_OneData As String)

    Try
      Dim BoolL_ChangeExists As Boolean = False
      Dim BoolL_ChangeDecode As Boolean = False

      ' A value that contains a double quote has each quote doubled and is then wrapped in quotes.
      ' A comma, CR, LF, or a leading or trailing space or tab only causes wrapping. For example,
      ' a"b becomes "a""b".
      If StrRef_OneData.IndexOf(""""c) <> -1 Then
        BoolL_ChangeExists = True
        BoolL_ChangeDecode = True
      ElseIf (StrRef_OneData.IndexOf(","c) <> -1) Or _
             (StrRef_OneData.IndexOf(ControlChars.Cr) <> -1) Or _
             (StrRef_OneData.IndexOf(ControlChars.Lf) <> -1) Then
        BoolL_ChangeExists = True
      ElseIf StrRef_OneData.StartsWith(" ") = True Or StrRef_OneData.StartsWith(ControlChars.Tab) = True Then
        BoolL_ChangeExists = True
      ElseIf StrRef_OneData.EndsWith(" ") = True Or StrRef_OneData.EndsWith(ControlChars.Tab) = True Then
        BoolL_ChangeExists = True
      End If

      If BoolL_ChangeExists = True Then
        If BoolL_ChangeDecode = True Then
          StrRef_OneData = StrRef_OneData.Replace("""", """" & """")
        End If
        StrRef_OneData = """" & StrRef_OneData & """"
      End If

    Catch ex As Exception
    End Try

  End Sub


  ''' <summary>
  ''' 書き込み用にCSVファイルをオープンする。
  ''' </summary>
  ''' <param name="StrVal_Path"></param>
  ''' <remarks></remarks>
  Public Sub CsvFileOpen(Optional ByVal StrVal_Path As String = "")
    Try
      ' The file is opened only when no writer is open. While one is open, a call with another
      ' path is ignored and that path is not stored.
      If Me.StreamW Is Nothing Then
        If StrVal_Path <> "" Then
          Me.StrCls_FileFullPath = StrVal_Path
        End If
        ' The False argument overwrites an existing file instead of appending to it.
        Me.StreamW = New System.IO.StreamWriter(Me.StrCls_FileFullPath, False, Me.Cls_Encode)
      End If

    Catch ex As Exception

    End Try

  End Sub

  ''' <summary>
  ''' 書き込み用のオープンしているCsvファイルのクローズ
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub CsvFileClose()
    Try
      If Me.StreamW IsNot Nothing Then
        Me.StreamW.Close()
        Me.StreamW.Dispose()
        ' Resetting the field lets CsvFileOpen open a file again, and makes a second close do
        ' nothing.
        Me.StreamW = Nothing
      End If
    Catch ex As Exception

    End Try
  End Sub

#End Region

End Class
