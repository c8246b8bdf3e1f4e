''' <summary>
''' Holds only the CYRIBEX_DATA_STYLE enum. Its members take the values 0 upward in declaration
''' order, so inserting a member renumbers every member after it.
''' </summary>
Public Class CYRIBEXData

#Region "列挙型"

  ''' <summary>
  ''' データの型タイプの定義
  ''' </summary>
  ''' <remarks></remarks>
  Public Enum CYRIBEX_DATA_STYLE
    ''' <summary>データタイプを列挙する。</summary>
    STYLE_ENUM
    ''' <summary>データタイプをバイトとする。</summary>
    STYLE_BYTE
    ''' <summary>データタイプをSBYTEとする。</summary>
    STYLE_SBYTE
    ''' <summary>データタイプをUSHORTとする。</summary>
    STYLE_USHORT
    ''' <summary>データタイプをSHORTとする。</summary>
    STYLE_SHORT
    ''' <summary>データタイプをUINTEGERとする。</summary>
    STYLE_UINTEGER
    ''' <summary>データタイプをINTEGERとする。</summary>
    STYLE_INTEGER
    ''' <summary>データタイプをULONGとする。</summary>
    STYLE_ULONG
    ''' <summary>データタイプをLONGとする。</summary>
    STYLE_LONG
    ''' <summary>データタイプをSINGLEとする。</summary>
    STYLE_SINGLE
    ''' <summary> データタイプをDOUBLEとする。</summary>
    STYLE_DOUBLE
    ''' <summary>データタイプをCHARとする。</summary>
    STYLE_CHAR
    ''' <summary>データタイプを文字列とする。</summary>
    STYLE_STRING
    ''' <summary>データタイプを真偽値とする。</summary>
    STYLE_BOOLEAN
    ''' <summary>データタイプを年月日とする。</summary>
    STYLE_DATE
    ''' <summary>データタイプを年月日時分とする。</summary>
    STYLE_DATETIME
    ''' <summary>データタイプを小数点とする。</summary>
    STYLE_DECIMAL
    'ミドルウェア用
    ''' <summary>int16に対応</summary>
    STYLE_INT16
    ''' <summary>int32に対応</summary>
    STYLE_INT32
    ''' <summary>int64に対応</summary>
    STYLE_INT64
    ''' <summary>uint16に対応</summary>
    STYLE_UINT16
    ''' <summary>uint32に対応</summary>
    STYLE_UINT32
    ''' <summary>uint64に対応</summary>
    STYLE_UINT64
    ''' <summary>intptrに対応</summary>
    STYLE_INTPTR
    ''' <summary>uintptrに対応</summary>
    STYLE_UINTPTR
    ''' <summary>objectに対応</summary>
    STYLE_OBJECT
  End Enum

#End Region

End Class


#Region "データ型毎のクラス定義"
''' <summary>
''' 日付データの処理定義
''' </summary>
''' <remarks></remarks>
Public Class CYRIBEXDate

#Region "日付データの処理"
  ''' <summary>
  ''' 日付データを指定したフォーマットで変換し、文字列として返す
  ''' </summary>
  ''' <param name="DateVal_Day"></param>
  ''' <param name="StrVal_Format"></param>
  ''' <returns></returns>
  ''' <remarks>
  ''' </remarks>
  Public Function DateFormat(ByVal DateVal_Day As Date, ByVal StrVal_Format As String) As String

    ' Nothing is assigned first so that it stays the result when Format throws, because the Catch
    ' does nothing else.
    DateFormat = Nothing
    ' The caller's culture is saved before the Try so that the Finally can restore it whether
    ' formatting succeeds or fails. Without this, the temporary culture would stay on the thread
    ' for every later culture-sensitive call.
    Dim CultureInfoL_Bak As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture

    Try
      ' カレント カルチャをインバリアント カルチャに変更する
      System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.InvariantCulture

      ' Format uses the thread's current culture, so separators and AM/PM designators come out in
      ' invariant form whatever the user's settings. For example, "tthh:mm" for 14:05 gives
      ' "PM02:05".
      DateFormat = Format(DateVal_Day, StrVal_Format)

    Catch ex As Exception

    Finally
      ' 退避したカルチャを戻す
      System.Threading.Thread.CurrentThread.CurrentCulture = CultureInfoL_Bak
    End Try

  End Function

  ''' <summary>
  ''' 日付データを指定したフォーマットで変換し、文字列として返す
  ''' </summary>
  ''' <param name="StrVal_Day"></param>
  ''' <param name="StrVal_Format"></param>
  ''' <returns></returns>
  ''' <remarks>
  ''' </remarks>
  Public Function DateFormat(ByVal StrVal_Day As String, ByVal StrVal_Format As String) As String

    DateFormat = Nothing
    Dim CultureInfoL_Bak As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture

    Try
      ' カレント カルチャをインバリアント カルチャに変更する
      System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.InvariantCulture

      ' The text is parsed while the invariant culture is active, so its day and month order
      ' follows invariant rules, not the user's. Unparseable text ends in the empty Catch, and the
      ' result stays Nothing.
      DateFormat = Format(Convert.ToDateTime(StrVal_Day), StrVal_Format)

    Catch ex As Exception

    Finally
      ' 退避したカルチャを戻す
      System.Threading.Thread.CurrentThread.CurrentCulture = CultureInfoL_Bak
    End Try

  End Function


  ''' <summary>
  ''' 日付データを指定したフォーマットで変換し、文字列として返す
  ''' </summary>
  ''' <param name="DateVal_Day"></param>
  ''' <param name="StrVal_Format"></param>
  ''' <returns></returns>
  ''' <remarks>
  ''' </remarks>
  Public Function DateFormat(ByVal DateVal_Day As Date, ByVal StrVal_Format As String, ByVal Val_CInfo As System.Globalization.CultureInfo) As String

    ' This overload formats with the caller's culture instead of the invariant one.
    ' GetDay_DateFormat passes a ja-JP culture that uses the Japanese calendar, so "gg" and "yy"
    ' give the era name and the year within the era.
    DateFormat = Nothing
    Dim CultureInfoL_Bak As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture

    Try
      ' カレント カルチャを指定されたカルチャに変更する
      System.Threading.Thread.CurrentThread.CurrentCulture = Val_CInfo

      DateFormat = Format(DateVal_Day, StrVal_Format)

    Catch ex As Exception

    Finally
      ' 退避したカルチャを戻す
      System.Threading.Thread.CurrentThread.CurrentCulture = CultureInfoL_Bak
    End Try

  End Function

  ''' <summary>
  ''' 文字列で定義されている日付を日付型にキャストする。
  ''' </summary>
  ''' <param name="StrVal_DateTime"></param>
  ''' <returns></returns>
  ''' <remarks>
  ''' </remarks>
  Public Function GetDateTime(ByVal StrVal_DateTime As String) As Date

    ' Nothing for a Date is DateTime.MinValue. An unparseable string therefore returns MinValue,
    ' which IsNothingDate reports as True.
    GetDateTime = Nothing
    Dim CultureInfoL_Bak As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
    Try
      ' カレント カルチャをインバリアント カルチャに変更する
      System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.InvariantCulture

      ' A Return inside the Try still runs the Finally before the value reaches the caller, so the
      ' culture is restored on this path as well.
      Return CDate(StrVal_DateTime)

    Catch ex As Exception

    Finally
      ' 退避したカルチャを戻す
      System.Threading.Thread.CurrentThread.CurrentCulture = CultureInfoL_Bak
    End Try

  End Function

  ''' <summary>
  ''' 日付時間の日付データのみをキャストし返す
  ''' </summary>
  ''' <param name="DateVal_DateTime"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function GetDateOnly(ByVal DateVal_DateTime As Date) As Date

    GetDateOnly = Nothing
    Dim CultureInfoL_Bak As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture

    Try
      ' カレント カルチャをインバリアント カルチャに変更する
      System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.InvariantCulture

      ' The time is dropped by formatting only the date part and parsing it back. Both steps run
      ' under invariant rules, so the "yyyy/MM/dd" text round-trips, and a value at 14:30 comes
      ' back at 00:00 of the same day. On failure the result is MinValue.
      Return Convert.ToDateTime(Format(DateVal_DateTime, "yyyy/MM/dd"))

    Catch ex As Exception

    Finally
      ' 退避したカルチャを戻す
      System.Threading.Thread.CurrentThread.CurrentCulture = CultureInfoL_Bak
    End Try

  End Function
#End Region

#Region "日付チェック"

  ''' <summary>
  ''' 日付がNothingであるかの判定を行う
  ''' </summary>
  ''' <param name="DateVal_Day"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function IsNothingDate(ByVal DateVal_Day As Date) As Boolean

    IsNothingDate = False

    Try
      ' A Date cannot hold Nothing, because assigning Nothing stores MinValue, so the test is
      ' against MinValue. The shared DateTime.Equals compares ticks only and ignores Kind.
      IsNothingDate = DateTime.Equals(System.DateTime.MinValue, DateVal_Day)

    Catch ex As Exception
    End Try

  End Function

  ''' <summary>
  ''' 日付変換文字一覧を取得する
  ''' </summary>
  ''' <param name="ClsRef_List"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function GetDayformatInfo(ByRef ClsRef_List As Collections.ArrayList) As Boolean

    GetDayformatInfo = False

    Try
      ' Because the list is ByRef, the caller receives a new list when it passed Nothing. The list
      ' is then cleared so that repeated calls do not duplicate entries.
      If ClsRef_List Is Nothing Then
        ClsRef_List = New Collections.ArrayList()
      End If

      With ClsRef_List
        If .Count <> 0 Then
          .Clear()
        End If

        ' The method adds 48 entries in four groups of 12: four-digit year, two-digit year, 和暦A
        ' and 和暦B. Each group covers slash and hyphen separators, padded and unpadded month and
        ' day, and no time, 24-hour time or AM/PM 12-hour time.
        .Add("yyyy/MM/dd")
        .Add("yyyy/M/d")
        .Add("yyyy-MM-dd")
        .Add("yyyy-M-d")
        .Add("yyyy/MM/dd HH:mm")
        .Add("yyyy-MM-dd HH:mm")
        .Add("yyyy/M/d HH:mm")
        .Add("yyyy-M-d HH:mm")
        .Add("yyyy/MM/dd tthh:mm")
        .Add("yyyy-MM-dd tthh:mm")
        .Add("yyyy/M/d tthh:mm")
        .Add("yyyy-M-d tthh:mm")


        .Add("yy/MM/dd")
        .Add("yy/M/d")
        .Add("yy-MM-dd")
        .Add("yy-M-d")
        .Add("yy/MM/dd HH:mm")
        .Add("yy-MM-dd HH:mm")
        .Add("yy/M/d HH:mm")
        .Add("yy-M-d HH:mm")
        .Add("yy/MM/dd tthh:mm")
        .Add("yy-MM-dd tthh:mm")
        .Add("yy/M/d tthh:mm")
        .Add("yy-M-d tthh:mm")

        ' The "和暦A " and "和暦B " tags are not format syntax. GetDay_DateFormat reads them to choose
        ' the Japanese calendar and removes them before formatting.
        .Add("和暦A ggyy/MM/dd")
        .Add("和暦A ggyy/M/d")
        .Add("和暦A ggyy-MM-dd")
        .Add("和暦A ggyy-M-d")
        .Add("和暦A ggyy/MM/dd HH:mm")
        .Add("和暦A ggyy-MM-dd HH:mm")
        .Add("和暦A ggyy/M/d HH:mm")
        .Add("和暦A ggyy-M-d HH:mm")
        .Add("和暦A ggyy/MM/dd tthh:mm")
        .Add("和暦A ggyy-MM-dd tthh:mm")
        .Add("和暦A ggyy/M/d tthh:mm")
        .Add("和暦A ggyy-M-d tthh:mm")

        .Add("和暦B ggyy/MM/dd")
        .Add("和暦B ggyy/M/d")
        .Add("和暦B ggyy-MM-dd")
        .Add("和暦B ggyy-M-d")
        .Add("和暦B ggyy/MM/dd HH:mm")
        .Add("和暦B ggyy-MM-dd HH:mm")
        .Add("和暦B ggyy/M/d HH:mm")
        .Add("和暦B ggyy-M-d HH:mm")
        .Add("和暦B ggyy/MM/dd tthh:mm")
        .Add("和暦B ggyy-MM-dd tthh:mm")
        .Add("和暦B ggyy/M/d tthh:mm")
        .Add("和暦B ggyy-M-d tthh:mm")

      End With

      ' The result is True only after every entry has been added. On an exception it stays False,
      ' and the list may be only partly filled.
      GetDayformatInfo = True

    Catch ex As Exception
    End Try

  End Function

  ''' <summary>
  ''' 和暦を含む西暦から日付文字列を取得する
  ''' </summary>
  ''' <param name="StrVal_FormatString"></param>
  ''' <param name="DateVal_Day"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function GetDay_DateFormat(ByVal StrVal_FormatString As String, ByVal DateVal_Day As Date) As String

    ' The result is Nothing on any exception, including a Nothing format string, where StartsWith
    ' throws.
    GetDay_DateFormat = Nothing

    Try
      If StrVal_FormatString.StartsWith("和暦") = True Then
        Dim StrL_FormatString As String = Nothing

        ' Substring(4) removes the three-character tag and the space after it, so "和暦B ggyy/M/d"
        ' becomes "ggyy/M/d".
        StrL_FormatString = StrVal_FormatString.Substring(4)

        ' 和暦用カルチャを作る
        Dim cltja As New System.Globalization.CultureInfo("ja-JP", True)
        ' 和暦にする
        cltja.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()

        GetDay_DateFormat = Me.DateFormat(DateVal_Day, StrL_FormatString, cltja)

        ' Only the B form shortens full era names to single Latin letters, so "平成05/1/2" becomes
        ' "H05/1/2". Era text that none of these four replacements matches is left as formatted.
        If StrVal_FormatString.StartsWith("和暦B") = True Then
          GetDay_DateFormat = GetDay_DateFormat.Replace("平成", "H")
          GetDay_DateFormat = GetDay_DateFormat.Replace("昭和", "S")
          GetDay_DateFormat = GetDay_DateFormat.Replace("大正", "T")
          GetDay_DateFormat = GetDay_DateFormat.Replace("明治", "M")
        End If

      Else
        ' A format without a tag is formatted with the invariant culture and the Gregorian
        ' calendar.
        GetDay_DateFormat = Me.DateFormat(DateVal_Day, StrVal_FormatString)

      End If

    Catch ex As Exception
    End Try

  End Function


#End Region


#Region "日付計算"

  ''' <summary>
  ''' 日付差の計算
  ''' </summary>
  ''' <remarks>
  ''' 日付処理を行う
  ''' </remarks>
  Public Class CYRIBEXDateDiff

    ''' <summary>
    ''' This wraps DateAndTime.DateDiff under the invariant culture. The result is also 0 when the
    ''' call throws. With DateInterval.Month, counting from the last day of one month to the first
    ''' day of the next gives 1.
    ''' </summary>
    Public Function DateDiff(ByVal Val_Interval As Microsoft.VisualBasic.DateInterval, _
                             ByVal Val_Date1 As Date, ByVal Val_Date2 As Date, _
                             Optional ByVal Val_DayOfWeek As Microsoft.VisualBasic.FirstDayOfWeek = Microsoft.VisualBasic.FirstDayOfWeek.Sunday, _
                             Optional ByVal Val_WeekOfYear As Microsoft.VisualBasic.FirstWeekOfYear = Microsoft.VisualBasic.FirstWeekOfYear.Jan1) As Long

      Dim CultureInfoL_Bak As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture

      DateDiff = 0

      Try
        ' カレント カルチャをインバリアント カルチャに変更する
        System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.InvariantCulture

        DateDiff = DateAndTime.DateDiff(Val_Interval, Val_Date1, Val_Date2, Val_DayOfWeek, Val_WeekOfYear)

        ' Exit Function inside the Try still runs the Finally, so the caller's culture is
        ' restored.
        Exit Function

      Catch ex As Exception
      Finally
        ' 退避したカルチャを戻す
        System.Threading.Thread.CurrentThread.CurrentCulture = CultureInfoL_Bak
      End Try

    End Function


    ''' <summary>
    ''' This overload takes a string interval such as "d" or "m" and Object dates. String arguments
    ''' are converted to dates under the invariant culture set below, not the user's.
    ''' </summary>
    Public Function DateDiff(ByVal Val_Interval As String, _
          ByVal Val_Date1 As Object, ByVal Val_Date2 As Object, _
          Optional ByVal Val_DayOfWeek As Microsoft.VisualBasic.FirstDayOfWeek = Microsoft.VisualBasic.FirstDayOfWeek.Sunday, _
          Optional ByVal Val_WeekOfYear As Microsoft.VisualBasic.FirstWeekOfYear = Microsoft.VisualBasic.FirstWeekOfYear.Jan1) As Long

      Dim CultureInfoL_Bak As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture

      DateDiff = 0

      Try
        ' カレント カルチャをインバリアント カルチャに変更する
        System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.InvariantCulture

        DateDiff = DateAndTime.DateDiff(Val_Interval, Val_Date1, Val_Date2, Val_DayOfWeek, Val_WeekOfYear)

        Exit Function

      Catch ex As Exception
      Finally
        ' 退避したカルチャを戻す
        System.Threading.Thread.CurrentThread.CurrentCulture = CultureInfoL_Bak
      End Try


    End Function
  End Class

#End Region

#Region "日付コピー"

  ''' <summary>
  ''' 日付クラスのコピーを行う
  ''' </summary>
  ''' <remarks></remarks>
  Public Class CYRIBEXDateCopy


    Public Function DateCopy(ByVal DateVal_Source As Object, ByRef DateRef_Destination As Object) As Boolean

      Dim CultureInfoL_Bak As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture

      DateCopy = False

      Try
        ' カレント カルチャをインバリアント カルチャに変更する
        System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.InvariantCulture

        ' The source is assigned to the caller's variable without any conversion or check, so a
        ' value of any type passes through. The result is True unless the assignment throws.
        DateRef_Destination = DateVal_Source

        DateCopy = True

      Catch ex As Exception
      Finally
        ' 退避したカルチャを戻す
        System.Threading.Thread.CurrentThread.CurrentCulture = CultureInfoL_Bak
      End Try

    End Function

  End Class
#End Region

#Region "日付チェック"
  ''' <summary>
  ''' 日付チェックを行う
  ''' </summary>
  ''' <remarks></remarks>
  Public Class CYRIBEXDateCheck

    Public Function DateEqual(ByVal DateVal_Source1 As Object, ByVal DateVal_Source2 As Object) As Boolean

      DateEqual = False
      Dim CultureInfoL_Bak As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture

      Try
        ' カレント カルチャをインバリアント カルチャに変更する
        System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.InvariantCulture

        ' CDate converts each argument, and string arguments are read under invariant rules. Any
        ' conversion failure leaves the result False.
        Dim Date1 As Date = CDate(DateVal_Source1)
        Dim Date2 As Date = CDate(DateVal_Source2)

        ' The pattern covers every component down to seven fractional digits, one 100-nanosecond
        ' tick. Two values therefore match only when their ticks are equal. The ":" before the
        ' fraction is literal text in the pattern.
        If (Format(Date1, "yyyy/MM/dd HH:mm:ss:fffffff") = Format(Date2, "yyyy/MM/dd HH:mm:ss:fffffff")) = True Then
          DateEqual = True
        End If

      Catch ex As Exception
      Finally
        ' 退避したカルチャを戻す
        System.Threading.Thread.CurrentThread.CurrentCulture = CultureInfoL_Bak
      End Try

    End Function
  End Class
#End Region

End Class

#End Region
