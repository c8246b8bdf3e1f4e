' Walks a folder tree, collecting the folders that pass attribute and access filters, and also
' starts a background count of files and folders, reporting progress through events. GetFolderList
' resets the result collection, fills a FILE_GET_INFO with the options and runs the recursive
' GetFolderListSub, either inline or through BeginInvoke. In the BeginInvoke case,
' GetFolderListSubCallBack raises the end event, detaches the handlers and clears the running
' flag. GetFileFolderCount checks and splits the search pattern, attaches three handlers and hands
' the work to GetFileFolderCountSub the same way. Run flags, stop flags, collections and stored
' handler delegates are class fields, so a second run on the same instance clears the first run's
' collection and replaces its stored delegates.
Imports System.ComponentModel
Imports System.IO

Partial Public Class CYRIBEXFile
  Implements IDisposable

#Region "  フォルダ一覧現時作業バリュー  "
#End Region

  ''' <summary>
  ''' Returns True when the inline walk succeeded or the background walk was started. It returns
  ''' False if the resolved path is not a folder, the inline walk returns False, or anything throws;
  ''' in those cases Finally calls GetFolderList_Dispose and sets IntCls_GetFolderListRun back to 0.
  ''' In the inline case no end event is raised.
  ''' </summary>
  Public Function GetFolderList(ByVal StrVal_Path As String, ByVal BlnVal_SubFolder As Boolean, _
                           ByVal IntVal_Attributes As FileAttributes, ByVal IntVal_NotAttributes As FileAttributes, _
                           ByVal BlnVal_AccessFolder As Boolean, _
                           ByVal EventVal_GetFolderListOneAdd As FileListEventHandler, _
                           ByVal EventVal_GetFolderListEnd As FileListEventHandler, _
                           ByRef ObjRef_Object As Object, Optional ByVal BlnVal_Synchronization As Boolean = False) As Boolean
    Dim BlnLocal_Ret As Boolean = False
    ' Set before any check; GetFolderListSubCallBack or the failure branch in Finally puts it back
    ' to 0.
    IntCls_GetFolderListRun = 1
    BlnCls_StopGetFolderList = False
    Dim BlnLocal_MultisThread As Boolean = False
    Try
      'フォルダ有無チェック
      Dim StrLocal_Path As String = GetRunFolderName(StrVal_Path)
      If IsFolder(StrLocal_Path) = True Then
        Dim ClsLocal_FolderGetInfo As New FILE_GET_INFO
        ' ファイル一覧取得情報設定
        Select Case IntCls_GetFolderList_SortStyle
          Case CYRIBEX_FolderList_Sort_Style.LastSort, CYRIBEX_FolderList_Sort_Style.UnKnown
            ' ファイル情報変数インスタンス生成
            If Cls_FolderInfo Is Nothing = False Then            ' インスタンス確認
              Cls_FolderInfo.Clear()
            Else
              Cls_FolderInfo = New Collections.ArrayList
            End If
          Case CYRIBEX_FolderList_Sort_Style.SortOn
            ' ファイル情報変数(Sort キー付き)インスタンス生成
            If Cls_SFolderInfo Is Nothing = False Then
              Cls_SFolderInfo.Clear()
            Else
              ' Each folder is added as both key and value, so the CYRIBEX_FOLDER_SEARCH_DATA_INFO
              ' comparer sets the order. A key the comparer treats as equal makes SortedList.Add
              ' throw, and that GetFolderListSub call then returns False.
              Cls_SFolderInfo = New Collections.SortedList(New CYRIBEX_FOLDER_SEARCH_DATA_INFO)
            End If
        End Select

        ClsLocal_FolderGetInfo.Bln_SubFolder = BlnVal_SubFolder
        ' A starting count of 1 lets the top folder descend into its direct subfolders even when
        ' Bln_SubFolder is False. The count is then 0 for those children, so they are listed but
        ' not walked further.
        ClsLocal_FolderGetInfo.Int_SubFolderCheckCount = 1
        ClsLocal_FolderGetInfo.Int_Attributes = IntVal_Attributes
        ClsLocal_FolderGetInfo.Int_NotAttributes = IntVal_NotAttributes
        ClsLocal_FolderGetInfo.Bln_AccessFolder = BlnVal_AccessFolder
        ClsLocal_FolderGetInfo.Obj_Sender = ObjRef_Object
        ' Copies the class-level depth limit settings into the per-run info; GetFolderListSub
        ' decrements Int_ClassNo before each descent.
        ClsLocal_FolderGetInfo.Bln_ClassNoCheck = BlnCls_GetFolderList_SubFolderClassNoCheck
        ClsLocal_FolderGetInfo.Int_ClassNo = IntCls_GetFolderList_SubFolderClassNo

        ' Handlers are attached before the walk starts so that the first folder's event already
        ' reaches the caller.
        AddHandler_Event_GetFolderListOneAdd(EventVal_GetFolderListOneAdd)
        AddHandler_Event_GetFolderListEnd(EventVal_GetFolderListEnd)
        If BlnVal_Synchronization = True Then
          ' 同期呼び出し
          BlnLocal_Ret = GetFolderListSub(ClsLocal_FolderGetInfo, StrVal_Path)
          RemoveHandler_Event_GetFolderListOneAdd()
          RemoveHandler_Event_GetFolderListEnd()
          If BlnLocal_Ret = False Then
            Exit Try
          End If
        Else
          ' 非同期呼び出し
          Dim Cls_GetFolderListAll_Func As New GetFolderListAll(AddressOf GetFolderListSub)
          ' Set before BeginInvoke, so a throw from BeginInvoke takes the GetFolderList_Dispose(0)
          ' branch in Finally rather than -1.
          BlnLocal_MultisThread = True
          ' The delegate itself is the AsyncState, which GetFolderListSubCallBack casts back to
          ' call EndInvoke.
          Cls_GetFolderListAll_Func.BeginInvoke(ClsLocal_FolderGetInfo, StrVal_Path, _
                                                AddressOf GetFolderListSubCallBack, _
                                                Cls_GetFolderListAll_Func)
        End If
        BlnLocal_Ret = True
      End If
    Catch ex As Exception
    Finally
      If BlnLocal_Ret = False Then
        If BlnLocal_MultisThread = True Then
          GetFolderList_Dispose(0)
        Else
          GetFolderList_Dispose(-1)
        End If
        IntCls_GetFolderListRun = 0
      End If
    End Try
    Return BlnLocal_Ret
  End Function

  ''' <summary>
  ''' Empties and drops both result collections; the next GetFolderList creates a new one. Returns
  ''' False only if Clear throws.
  ''' </summary>
  Public Function Dispose_GetFolderList_Collections() As Boolean
    Dim BlnLocal_Ret As Boolean = False
    Try
      If Cls_FolderInfo Is Nothing = False Then
        Cls_FolderInfo.Clear()
        Cls_FolderInfo = Nothing
      End If
      If Cls_SFolderInfo Is Nothing = False Then
        Cls_SFolderInfo.Clear()
        Cls_SFolderInfo = Nothing
      End If
      BlnLocal_Ret = True
    Catch ex As Exception
    End Try
    Return BlnLocal_Ret
  End Function

  '|  1 |    2    |  Instance変数に発生イベントを一時格納するためイベントを用意した。

  Private Sub AddHandler_Event_GetFolderListOneAdd(ByVal Ev As FileListEventHandler)
    ' The delegate is kept in a field so the matching RemoveHandler can detach exactly this
    ' instance. A Nothing argument leaves the field unchanged, and a second call before removal
    ' overwrites the field with the newer delegate.
    Try
      If Ev Is Nothing = False Then
        IntCls_Instance_Event_GetFolderListOneAdd = Ev
        AddHandler Event_GetFolderListOneAdd, IntCls_Instance_Event_GetFolderListOneAdd
      End If
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Same pattern as the per-folder handler, for the end-of-list event.
  ''' </summary>
  Private Sub AddHandler_Event_GetFolderListEnd(ByVal Ev As FileListEventHandler)
    Try
      If Ev Is Nothing = False Then
        IntCls_Instance_Event_GetFolderListEnd = Ev
        AddHandler Event_GetFolderListEnd, IntCls_Instance_Event_GetFolderListEnd
      End If
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Detaches only the delegate last stored by the AddHandler routine and clears the field, so a
  ''' repeated call does nothing.
  ''' </summary>
  Private Sub RemoveHandler_Event_GetFolderListOneAdd()
    Try
      If Not IntCls_Instance_Event_GetFolderListOneAdd Is Nothing Then
        RemoveHandler Event_GetFolderListOneAdd, IntCls_Instance_Event_GetFolderListOneAdd
        IntCls_Instance_Event_GetFolderListOneAdd = Nothing
      End If
    Catch ex As Exception
    End Try
  End Sub

  Private Sub RemoveHandler_Event_GetFolderListEnd()
    Try
      If Not IntCls_Instance_Event_GetFolderListEnd Is Nothing Then
        RemoveHandler Event_GetFolderListEnd, IntCls_Instance_Event_GetFolderListEnd
        IntCls_Instance_Event_GetFolderListEnd = Nothing
      End If
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Checks one folder, adds it to the collection if it passes, and recurses into its subfolders.
  ''' Returns True when the folder was handled or skipped without a stop. Returns False when a stop
  ''' was requested by an event handler or by BlnCls_StopGetFolderList, or when an exception
  ''' escaped.
  ''' </summary>
  Private Function GetFolderListSub(ByVal ClsVal_FolderGetInfo As FILE_GET_INFO, ByVal StrVal_Path As String) As Boolean
    Dim BlnLocal_Ret As Boolean = False
    Try
      Dim BlnLocal_StopGetFolderList As Boolean = False
      Dim ClsLocal_DirInfo As New System.IO.DirectoryInfo(GetRunFolderName(StrVal_Path))
      ' The folder is rejected if Int_Attributes is nonzero and shares no bit with the folder's
      ' attributes. It is also rejected if the folder has any Int_NotAttributes bit.
      Dim BlnLocal_AccessCheck As Boolean = True

      '( 1 ) フォルダ属性チェック
      If ClsVal_FolderGetInfo.Int_Attributes <> 0 AndAlso (ClsLocal_DirInfo.Attributes And ClsVal_FolderGetInfo.Int_Attributes) = 0 Then
        BlnLocal_AccessCheck = False
      End If
      ' A drive root has Root.Name equal to Name (for example "C:\" and "C:\"), so a root is never
      ' dropped by Int_NotAttributes, even if it carries such bits.
      If (ClsLocal_DirInfo.Attributes And ClsVal_FolderGetInfo.Int_NotAttributes) <> 0 AndAlso _
         ClsLocal_DirInfo.Root.Name <> ClsLocal_DirInfo.Name Then
        BlnLocal_AccessCheck = False
      End If

      If BlnLocal_AccessCheck = True Then
        ' フォルダ属性がOKならこのフォルダはチェックok
        ' ( 2 ) フォルダアクセスチェック
        If ClsVal_FolderGetInfo.Bln_AccessFolder = True Then
          ' フォルダアクセスは必要
          ' 1 アクセスチェック
          Try
            ' Listing the subfolders is used only as a readability probe. Any exception, not just
            ' UnauthorizedAccessException, rejects the folder.
            ClsLocal_DirInfo.GetDirectories()
          Catch ex As UnauthorizedAccessException
            BlnLocal_AccessCheck = False
          Catch ex As Exception
            BlnLocal_AccessCheck = False
          End Try
        End If

        If BlnLocal_AccessCheck = True Then
          ' チェックok  ( 1 )と( 2 )

          ' ( 3 ) フォルダイベント起動
          Dim ClsLocal_EventArgs As CYRIBEXFileFolderListEventArgs = Nothing
          ' Handlers receive the whole collection accumulated so far, not just the new folder,
          ' plus the folder's full path.
          Select Case IntCls_GetFolderList_SortStyle
            Case CYRIBEX_FolderList_Sort_Style.LastSort, CYRIBEX_FolderList_Sort_Style.UnKnown
              '  変数ファイルコレクション追加
              Cls_FolderInfo.Add(ClsLocal_DirInfo)
              'イベント起動の値設定
              ClsLocal_EventArgs = New CYRIBEXFileFolderListEventArgs(Cls_FolderInfo, ClsLocal_DirInfo.FullName)
            Case CYRIBEX_FolderList_Sort_Style.SortOn
              '  変数ファイルコレクション追加
              Cls_SFolderInfo.Add(ClsLocal_DirInfo, ClsLocal_DirInfo)
              'イベント起動の値設定
              ClsLocal_EventArgs = New CYRIBEXFileFolderListEventArgs(Cls_SFolderInfo, ClsLocal_DirInfo.FullName)
          End Select

          ' イベント応答のカスタム値設定
          ClsLocal_EventArgs.SenderObject = ClsVal_FolderGetInfo.Obj_Sender

          ' イベント起動
          RaiseEvent Event_GetFolderListOneAdd(Me, ClsLocal_EventArgs)
          ' A handler setting SearchStop ends descent below this folder only. This call returns
          ' False, but siblings continue unless BlnCls_StopGetFolderList is also set.
          If ClsLocal_EventArgs.SearchStop = True Then
            BlnLocal_StopGetFolderList = True
          End If
          ClsLocal_EventArgs = Nothing

          ' ( 1 )と( 2 )がok で停止されていなければ 次階層のサブフォルダ処理
          If BlnLocal_StopGetFolderList = False AndAlso BlnCls_StopGetFolderList = False Then

            ' サブフォルダ終了クラスコード減算
            If ClsVal_FolderGetInfo.Bln_SubFolder = True OrElse ClsVal_FolderGetInfo.Int_SubFolderCheckCount > 0 Then
              ' Descent happens when Bln_SubFolder is set or when the start-of-run check count is
              ' still positive.
              Dim BlnLocal_SubFolderNextCheck As Boolean = True
              If ClsVal_FolderGetInfo.Bln_ClassNoCheck = True Then
                ' 「SubFolderClassNoチェック」ある場合
                ClsVal_FolderGetInfo.Int_ClassNo -= 1
                ' Example: with Int_ClassNo at 1, the first check takes it to 0 and descends; a
                ' check that takes it to -1 stops descending.
                If ClsVal_FolderGetInfo.Int_ClassNo < 0 Then
                  ' 「SubFolderClassNoチェック」終了 
                  BlnLocal_SubFolderNextCheck = False
                End If
              End If
              If BlnLocal_SubFolderNextCheck = True Then
                ' 次階層 取得
                ClsVal_FolderGetInfo.Int_SubFolderCheckCount -= 1
                Try
                  Dim FolderList() As System.IO.DirectoryInfo
                  Dim MainFolderInfo As System.IO.DirectoryInfo
                  ' If listing fails, the outer Catch skips all children and the folder still
                  ' counts as handled.
                  FolderList = ClsLocal_DirInfo.GetDirectories
                  For Each MainFolderInfo In FolderList
                    Try
                      ' A False from a subfolder after a stop returns False from every level above
                      ' it, so one stop unwinds the recursion. An exception in one subfolder is
                      ' swallowed and the next sibling is still walked.
                      If GetFolderListSub(ClsVal_FolderGetInfo, MainFolderInfo.FullName) = False AndAlso BlnCls_StopGetFolderList Then
                        Return BlnLocal_Ret
                      End If
                    Catch ex As Exception
                    End Try
                  Next
                Catch ex As Exception
                End Try
              End If
            End If
            ' Reached only when neither stop flag was set, even if descent was skipped.
            BlnLocal_Ret = True
          End If
        Else
          ' The folder passed the attribute check but failed the access probe. It is left out
          ' silently and the walk continues.
          BlnLocal_Ret = True
        End If
      Else
        ' フォルダ属性が不必要ならこのフォルダは処理なし
        ' 「abc\」、「\」 が 「abc」、「$RECYCLE.BIN」、 「$RECYCLE.BIN\」、「\System Volume Information\」 の場合OK
        '  停止が指示されてい場合
        '    処理なしでNext
        '  停止が指示がなくていい場合
        '    正常
        If BlnCls_StopGetFolderList = False Then
          ' A folder rejected by attributes is a normal skip unless a stop has been requested, in
          ' which case False is returned.
          BlnLocal_Ret = True
        End If
      End If
    Catch ex As Exception
    End Try
    Return BlnLocal_Ret
  End Function

  ''' <summary>
  ''' Runs on the background thread when the async walk ends. It raises the end event whether the
  ''' walk finished, was stopped or failed.
  ''' </summary>
  Private Sub GetFolderListSubCallBack(ByVal Ar As IAsyncResult)
    Try
      Try
        ' The walk's Boolean result is discarded; EndInvoke is called only to complete the async
        ' call, and its exceptions are ignored.
        CType(Ar.AsyncState, GetFolderListAll).EndInvoke(Ar)
      Catch ex As Exception
      End Try
      '中止が通常か中止かを分ける
      Dim ClsLocal_EventArgs As CYRIBEXFileFolderListEventArgs = Nothing

      ' The end event gets the collection and no path, so handlers read the final result from the
      ' collection.
      Select Case IntCls_GetFolderList_SortStyle
        Case CYRIBEX_FolderList_Sort_Style.LastSort, CYRIBEX_FolderList_Sort_Style.UnKnown
          'イベント起動の値設定
          ClsLocal_EventArgs = New CYRIBEXFileFolderListEventArgs(Cls_FolderInfo, Nothing)
        Case CYRIBEX_FolderList_Sort_Style.SortOn
          'イベント起動の値設定
          ClsLocal_EventArgs = New CYRIBEXFileFolderListEventArgs(Cls_SFolderInfo, Nothing)
      End Select
      ' イベント起動
      RaiseEvent Event_GetFolderListEnd(Me, ClsLocal_EventArgs)
      ClsLocal_EventArgs = Nothing
      ' Handlers are detached only after the end event, so the end handler itself still runs.
      RemoveHandler_Event_GetFolderListOneAdd()
      RemoveHandler_Event_GetFolderListEnd()
    Catch ex As Exception
    Finally
      ' Cleared in Finally so the running flag drops even if an end handler throws.
      IntCls_GetFolderListRun = 0
    End Try
  End Sub

#Region "  ファイルフォルダカウント  "
  ''' <summary>
  ''' Set to Running by GetFileFolderCount; cleared by GetFileFolderCountSubCallBack or when the
  ''' start fails.
  ''' </summary>
  Public ReadOnly Property IsGetFileFolderCountRunning() As CYRIBEX_File_Run_Style
    Get
      Return IntCls_GetFileFolderCountRun
    End Get
  End Property
  ''' <summary>
  ''' Reset to False at each GetFileFolderCount start, so a stop must be requested after the run
  ''' begins.
  ''' </summary>
  Public Property StopGetFileFolderCount() As Boolean
    Get
      Return BlnCls_StopGetFileFolderCount
    End Get
    Set(ByVal value As Boolean)
      BlnCls_StopGetFileFolderCount = value
    End Set
  End Property
  Public Property SearchPatterndelimiter_FileFolderCount() As String
    Get
      Return StrCls_SearchPatterndelimiter_FileFolderCount
    End Get
    Set(ByVal value As String)
      StrCls_SearchPatterndelimiter_FileFolderCount = value
    End Set
  End Property
  ''' <summary>
  ''' Returns True only when the background count was started. An invalid path or a rejected search
  ''' pattern returns False without raising any event.
  ''' </summary>
  Public Function GetFileFolderCount(ByVal StrVal_Path As String, _
                                     ByVal StrVal_SearchPattern As String, _
                                     ByVal BlnVal_SubFolder As Boolean, _
                                     ByVal IntVal_Attributes As FileAttributes, ByVal IntVal_NotAttributes As FileAttributes, _
                                     ByVal IntVal_NotCheckFolderAttributes As FileAttributes, _
                                     ByVal EventVal_GetFileFolderCountOneAdd As FileFolderCountEventHandler, _
                                     ByVal EventVal_GetFileFolderCountOneFolderEnd As FileFolderCountEventHandler, _
                                     ByVal EventVal_GetFileFolderCountEnd As FileFolderCountEventHandler) As Boolean
    Dim BlnLocal_Ret As Boolean = False
    ' The flag is set back to NotRunning in Finally only when the background count was not
    ' started.
    IntCls_GetFileFolderCountRun = CYRIBEX_File_Run_Style.Running
    BlnCls_StopGetFileFolderCount = False
    ' Counters are zeroed here, before the background count starts, so they reflect only this run.
    IntCls_GetFileFolderCount_FileCount = 0
    IntCls_GetFileFolderCount_FolderCount = 0

    Try
      'フォルダ有無チェック
      Dim StrLocal_Path As String = GetRunFolderName(StrVal_Path)
      If IsFolder(StrLocal_Path) = True Then
        Dim ClsLocal_FolderGetInfo As New FILE_GET_INFO

        Dim StrLocal_SearchPattern As String = StrVal_SearchPattern
        If String.IsNullOrEmpty(StrLocal_SearchPattern) = False Then
          ' StringSplitOptions.None keeps empty pieces; the loop below drops them. For example,
          ' with ";" as delimiter, "*.txt;;*.log" gives three pieces and two patterns, style 2.
          Dim StrLocal_SearchPatternArray() As String = StrLocal_SearchPattern.Split({StrCls_SearchPatterndelimiter}, StringSplitOptions.None)
          Dim StrLocal_SearchPatternArray2() As String = Nothing
          Dim IntLocal_SearchPatternArray2Count As Integer = 0
          For Each StrLocal_SearchPattern1 As String In StrLocal_SearchPatternArray
            If String.IsNullOrEmpty(StrLocal_SearchPattern1) = False Then
              ' The array grows one slot per kept pattern, so its length always equals the count.
              ReDim Preserve StrLocal_SearchPatternArray2(IntLocal_SearchPatternArray2Count)
              StrLocal_SearchPatternArray2(IntLocal_SearchPatternArray2Count) = StrLocal_SearchPattern1
              IntLocal_SearchPatternArray2Count += 1
            End If
          Next
          ' The Integer count is tested as a Boolean: zero is False. If every piece was empty,
          ' Str_SearchPattern and Int_SearchPatternStyle stay unset.
          If IntLocal_SearchPatternArray2Count Then
            ClsLocal_FolderGetInfo.Str_SearchPattern = StrLocal_SearchPatternArray2
            If IntLocal_SearchPatternArray2Count <> 1 Then
              ' 指定複数あり
              ClsLocal_FolderGetInfo.Int_SearchPatternStyle = 2
            Else
              ' 指定1つだけ
              ClsLocal_FolderGetInfo.Int_SearchPatternStyle = 1
            End If

            ' 同一階層移動チェック
            For Each StrLocal_SearchPattern1 As String In ClsLocal_FolderGetInfo.Str_SearchPattern
              ' Rejects any pattern that moves up a level ("..\", "../", or a trailing ".."), or
              ' that fails IsUseOkFileName or IsUseOkPathName. Exit Try then leaves BlnLocal_Ret
              ' False.
              If StrLocal_SearchPattern1.IndexOf(".." & System.IO.Path.DirectorySeparatorChar) <> -1 OrElse _
                 StrLocal_SearchPattern1.IndexOf(".." & System.IO.Path.AltDirectorySeparatorChar) <> -1 OrElse _
                 StrLocal_SearchPattern1.EndsWith("..") = True OrElse _
                 IsUseOkFileName(StrLocal_SearchPattern1, True) = False OrElse _
                 IsUseOkPathName(StrLocal_SearchPattern1, False) = False Then
                ' 同一階層へ移動指定された
                Exit Try
              End If
            Next
          End If
        End If

        ' Int_SubFolderCheckCount is not set on this path, unlike GetFolderList.
        ClsLocal_FolderGetInfo.Bln_SubFolder = BlnVal_SubFolder
        ClsLocal_FolderGetInfo.Int_Attributes = IntVal_Attributes
        ClsLocal_FolderGetInfo.Int_NotAttributes = IntVal_NotAttributes
        ClsLocal_FolderGetInfo.Int_NotCheckFolderAttributes = IntVal_NotCheckFolderAttributes

        AddHandler_Event_GetFileFolderCountOneAdd(EventVal_GetFileFolderCountOneAdd)
        AddHandler_Event_GetFileFolderCountOneFolderEnd(EventVal_GetFileFolderCountOneFolderEnd)
        AddHandler_Event_GetFileFolderCountEnd(EventVal_GetFileFolderCountEnd)

        ' 非同期呼び出し
        Dim Cls_GetFileListAll_Func As New GetFileListAll(AddressOf GetFileFolderCountSub)
        ' The delegate is passed as AsyncState so GetFileFolderCountSubCallBack can call EndInvoke
        ' on it.
        Cls_GetFileListAll_Func.BeginInvoke(ClsLocal_FolderGetInfo, StrVal_Path, _
                                            AddressOf GetFileFolderCountSubCallBack, _
                                            Cls_GetFileListAll_Func)
        BlnLocal_Ret = True
      End If
    Catch ex As Exception
    Finally
      ' A started count is left Running; GetFileFolderCountSubCallBack clears it when the count ends.
      If BlnLocal_Ret = False Then IntCls_GetFileFolderCountRun = CYRIBEX_File_Run_Style.NotRunning
    End Try
    Return BlnLocal_Ret
  End Function

  '|  1 |    2    |  Instance変数に発生イベントを一時格納するためイベントを用意した。

  Private Sub AddHandler_Event_GetFileFolderCountOneAdd(ByVal Ev As FileFolderCountEventHandler)
    ' Stores the delegate so the matching RemoveHandler can detach it. A Nothing argument is
    ' ignored, and a later call replaces the stored delegate.
    Try
      If Ev Is Nothing = False Then
        IntCls_Instance_Event_GetFileFolderCountOneAdd = Ev
        AddHandler Event_GetFileFolderCountOneAdd, IntCls_Instance_Event_GetFileFolderCountOneAdd
      End If
    Catch ex As Exception
    End Try
  End Sub

  Private Sub AddHandler_Event_GetFileFolderCountOneFolderEnd(ByVal Ev As FileFolderCountEventHandler)
    Try
      If Ev Is Nothing = False Then
        IntCls_Instance_Event_GetFileFolderCountOneFolderEnd = Ev
        AddHandler Event_GetFileFolderCountOneFolderEnd, IntCls_Instance_Event_GetFileFolderCountOneFolderEnd
      End If
    Catch ex As Exception
    End Try
  End Sub

  Private Sub AddHandler_Event_GetFileFolderCountEnd(ByVal Ev As FileFolderCountEventHandler)
    Try
      If Ev Is Nothing = False Then
        IntCls_Instance_Event_GetFileFolderCountEnd = Ev
        AddHandler Event_GetFileFolderCountEnd, IntCls_Instance_Event_GetFileFolderCountEnd
      End If
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Detaches only the stored delegate and clears the field; a second call finds Nothing and does
  ''' nothing.
  ''' </summary>
  Private Sub RemoveHandler_Event_GetFileFolderCountOneAdd()
    Try
      If Not IntCls_Instance_Event_GetFileFolderCountOneAdd Is Nothing Then
        RemoveHandler Event_GetFileFolderCountOneAdd, IntCls_Instance_Event_GetFileFolderCountOneAdd
        IntCls_Instance_Event_GetFileFolderCountOneAdd = Nothing
      End If
    Catch ex As Exception
    End Try
  End Sub

  Private Sub RemoveHandler_Event_GetFileFolderCountOneFolderEnd()
    Try
      If Not IntCls_Instance_Event_GetFileFolderCountOneFolderEnd Is Nothing Then
        RemoveHandler Event_GetFileFolderCountOneFolderEnd, IntCls_Instance_Event_GetFileFolderCountOneFolderEnd
        IntCls_Instance_Event_GetFileFolderCountOneFolderEnd = Nothing
      End If
    Catch ex As Exception
    End Try
  End Sub

  Private Sub RemoveHandler_Event_GetFileFolderCountEnd()
    Try
      If Not IntCls_Instance_Event_GetFileFolderCountEnd Is Nothing Then
        RemoveHandler Event_GetFileFolderCountEnd, IntCls_Instance_Event_GetFileFolderCountEnd
        IntCls_Instance_Event_GetFileFolderCountEnd = Nothing
      End If
    Catch ex As Exception
    End Try
  End Sub
#End Region

End Class
