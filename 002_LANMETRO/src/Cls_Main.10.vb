' Collects two kinds of listing for later display or CSV output, and defines the enums that
' describe processing, comparison and output choices. Main_ShareList enumerates the shares of one
' server through the share-enumeration API first and falls back to a network-resource walk when
' that yields nothing, gathering ShareListInfo entries. Main_FolderFileList reads the immediate
' subfolders and files of one folder into two ArrayLists, capping each at five entries unless a
' flag and date check allow more. Both classes use the shared GetACLInfo to turn a DACL into
' ShareAccessInfo records: file and folder entries are read as file objects, while
' GetLmshareAccess reads a share path.
Imports CYRIBEXLibrary
Imports System.Security
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Xml.Serialization


Partial Public Class Cls_Main
    '==========================================================================================
    'クラス名：Cls_Main_ShareList
    '説明　　：共有情報を取得するクラス
    '==========================================================================================
    Partial Public Class Main_ShareList : Implements IDisposable
        '共有情報のコレクション
        Private Cls_ShareItemList As ArrayList
        ''' <summary>
        ''' Set only after GetShareList finishes without an exception, and always holds the name
        ''' with its leading backslashes.
        ''' </summary>
        Private StrCls_ServerName As String

        '==========================================================================================
        '関数名：Public Function GetShareList(ByVal StrVal_ServerName As String) As Boolean
        '戻り値：True=定常終了　False=異常終了
        '機能　：共有リストを取得する
        '機能説明　
        '　　Cls_ShareItemList:共有ディレクトリー情報のコレクション
        '==========================================================================================
        Public Function GetShareList(ByVal StrVal_ServerName As String) As Boolean
            ' Stays False for an empty name or any exception, so True means the enumeration ran,
            ' even if it found no shares.
            Dim BlnRet As Boolean = False
            Dim Cls_ShareAPI As CYRIBEXNetShare = Nothing
            Try
                If String.IsNullOrEmpty(StrVal_ServerName) = False Then
                    Dim StrServerName As String = StrVal_ServerName
                    ' The caller may pass a bare host name; for example "FS01" becomes "\\FS01"
                    ' before either lookup uses it.
                    If StrServerName.StartsWith("\\") = False Then
                        StrServerName = "\\" + StrServerName
                    Else
                    End If
                    Cls_ShareAPI = New CYRIBEXNetShare
                    Dim BlnTargetNet As Boolean = False
                    ' A False result here leaves BlnTargetNet False, which sends control to the
                    ' fallback below.
                    If Cls_ShareAPI.GetShareEnum502(StrServerName) = True Then
                        Dim Cls_ShareInfoList As ArrayList = Cls_ShareAPI.ShareInfo502
                        ' Comparing Count with Nothing is a comparison with 0, so an empty API
                        ' result is treated like a failure and also triggers the fallback.
                        If Cls_ShareInfoList Is Nothing OrElse Cls_ShareInfoList.Count = Nothing Then
                        Else
                            'APIから取得できた
                            BlnTargetNet = True
                            For i As Integer = 0 To Cls_ShareInfoList.Count - 1
                                Dim Cls_ShareInfo502 As CYRIBEXNetShare.SHAER_INFO_502 = Cls_ShareInfoList.Item(i)

                                ' Shares whose Type equals none of the three listed values are
                                ' left out of Cls_ShareItemList.
                                Select Case Cls_ShareInfo502.Type
                                    Case CYRIBEXNetShare.STYPE.STYPE_SPECIAL, CYRIBEXNetShare.STYPE.STYPE_DISKTREE,
                                        CYRIBEXNetShare.STYPE.STYPE_TEMPORARY

                                        ' A new ShareListInfo is made per kept share, so each
                                        ' entry in the collection is an independent object.
                                        Dim Cls_ShareListInfo As New ShareListInfo
                                        Cls_ShareListInfo.ShareName = Cls_ShareInfo502.NetName
                                        Cls_ShareListInfo.Path = Cls_ShareInfo502.Path
                                        Cls_ShareItemList.Add(Cls_ShareListInfo)
                                End Select

                            Next
                        End If
                    Else
                        'APIが失敗 NACLの可能性あり
                    End If
                    ' The fallback also runs when the API call succeeded but returned no entries.
                    If BlnTargetNet = False Then
                        'APIから取得失敗　旧来の手法で取得を試みる
                        Using Cls_SerOnly As New ServerName
                            Dim Cls_ResourceArray() As ServerName.cNetResource
                            '共有ディレクトリー情報を取得
                            Cls_ResourceArray = Cls_SerOnly.GetNetWorkResource(StrServerName, ServerName.ResourceScope.Globalnet, ServerName.ResourceDisplayType.Server, CType(0, ServerName.ResourceUsage))
                            ' As above, a zero-length array is handled like Nothing and adds
                            ' nothing.
                            If Cls_ResourceArray Is Nothing OrElse Cls_ResourceArray.Length = Nothing Then
                            Else
                                '共有ディレクトリをコレクションへ格納
                                For i As Integer = 0 To Cls_ResourceArray.Length - 1
                                    Dim Cls_ShareListInfo As New ShareListInfo
                                    Dim Cls_NetResource As ServerName.cNetResource = Cls_ResourceArray(i)
                                    ' Only disk resources are stored; other resource types are
                                    ' skipped, although a ShareListInfo was already created for
                                    ' them.
                                    If Cls_NetResource.Type = ServerName.ResourceType.Disk Then
                                        Cls_ShareListInfo.ShareName = Cls_NetResource.RemoteName
                                        ' The fallback yields no local path for a share, so a
                                        ' fixed text is stored in place of one.
                                        Cls_ShareListInfo.Path = "不明"
                                        Cls_ShareItemList.Add(Cls_ShareListInfo)
                                        Cls_NetResource = Nothing
                                    End If
                                Next
                            End If
                        End Using
                    End If
                    ' Reached after either lookup path, whether or not any share was found.
                    StrCls_ServerName = StrServerName
                    BlnRet = True
                Else
                End If
            Catch ex As Exception

            Finally
                ' The Finally releases the API object on every path, including the exception path
                ' and the empty-name path, where it stays Nothing and is skipped.
                If Cls_ShareAPI Is Nothing Then
                Else
                    Cls_ShareAPI.Dispose()
                    Cls_ShareAPI = Nothing
                End If
            End Try
            Return BlnRet
        End Function

        '==========================================================================================
        '関数名：Public Function GetLmshareAccess(ByVal StrVal_PathName As String,
        '　　　　ByRef ClsRef_ShareListInfo As ShareListInfo, ByRef StrRef_ErrMsg As String) As Boolean
        '戻り値：True=定常終了　False=異常終了
        '機能　：共有（\\サーバー名\共有名）のアクセス権を取得する
        '機能説明　
        '　ClsRef_ShareListInfo:共有名とアクセス権（AccessInfo）
        '　StrRef_ErrMsg:Windowsがエラーを返した時のメッセージ（成功時はNothing）
        '==========================================================================================
        Public Function GetLmshareAccess(ByVal StrVal_PathName As String,
                                         ByRef ClsRef_ShareListInfo As ShareListInfo,
                                         ByRef StrRef_ErrMsg As String) As Boolean
            ' False comes back for an empty name and when the lookup could not run at all
            ' (exception, for example no advapi32 on Linux). When Windows answered with an error
            ' code, the result is True, ClsRef_ShareListInfo is Nothing and StrRef_ErrMsg holds
            ' the error text.
            Dim BlnRet As Boolean = False
            ' Both ByRef outputs are cleared first, so a False return never leaves values from an
            ' earlier call in the caller's variables.
            ClsRef_ShareListInfo = Nothing
            StrRef_ErrMsg = Nothing
            Try
                If String.IsNullOrEmpty(StrVal_PathName) = False Then
                    Dim ClsLoc_ShareListInfo As New ShareListInfo
                    ClsLoc_ShareListInfo.ShareName = StrVal_PathName
                    ' Share name and path both receive the full UNC text given by the caller, for
                    ' example "\\FS01\data".
                    ClsLoc_ShareListInfo.Path = StrVal_PathName
                    Dim IntLoc_ErrCode As Integer = 0
                    ' False as the last argument makes GetACLInfo read the path as a share, not as
                    ' a file object; the AccessInfo field is filled in place through ByRef.
                    If Main_FolderFileList.GetACLInfo(StrVal_PathName, ClsLoc_ShareListInfo.AccessInfo, False, IntLoc_ErrCode) = True Then
                        ClsRef_ShareListInfo = ClsLoc_ShareListInfo
                        BlnRet = True
                    ElseIf IntLoc_ErrCode > 0 Then
                        ' Only positive codes come here; -1, which GetACLInfo sets on an
                        ' exception, falls through and the method returns False.
                        StrRef_ErrMsg = New System.ComponentModel.Win32Exception(IntLoc_ErrCode).Message
                        BlnRet = True
                    End If
                Else
                End If
            Catch ex As Exception

            End Try
            Return BlnRet
        End Function

        '----------------------------------------------------------------------
        '名前：ShareAccessInfo
        '----------------------------------------------------------------------
        Public Class ShareAccessInfo
            ''' <summary>
            ''' Holds the ACE type as read from the entry header; GetACLInfo keeps only allow and
            ''' deny types.
            ''' </summary>
            Public AceType As CYRIBEXSecurity.ACE_TYPE
            ''' <summary>
            ''' Display text built by GetAccessInfoName, for example "許可(読み取り)".
            ''' </summary>
            Public AccessInfoName As String = Nothing
            Public AccessMask As CYRIBEXSecurity.FILE_TYPE
            ''' <summary>
            ''' When the account lookup fails, GetACLInfo stores the SID string form here and leaves
            ''' AccountName as Nothing.
            ''' </summary>
            Public DomainName As String
            Public AccountName As String
            ''' <summary>
            ''' Set to SidTypeUnknown when the SID could not be resolved to an account.
            ''' </summary>
            Public Int_Use As CYRIBEXSecurity.SID_NAME_USE
        End Class
        '----------------------------------------------------------------------
        '名前：ShareListInfo
        '----------------------------------------------------------------------
        Public Class ShareListInfo
            ''' <summary>
            ''' For entries from GetShareList this is the share name reported by the API or the
            ''' remote name from the fallback.
            ''' </summary>
            Public ShareName As String = Nothing
            Public Path As String = Nothing
            Public FileSystem As String = Nothing
            ''' <summary>
            ''' GetShareList and GetLmshareAccess never set the drive fields, so they keep their
            ''' zero or default values there.
            ''' </summary>
            Public DriveFreeSpace As Long = Nothing
            Public DriveTotalSize As Long = Nothing
            Public DriveType As CYRIBEXFile.CYRIBEX_DRIVE_TYPE = Nothing
            ''' <summary>
            ''' Nothing means either that no DACL was read or that the object has a NULL DACL; a
            ''' readable but empty DACL gives an empty array.
            ''' </summary>
            Public AccessInfo() As ShareAccessInfo = Nothing
        End Class
    End Class

    '==========================================================================================
    'クラス名：Cls_Main_FolderFileList
    '説明　　：対象のフォルダー内にあるファイル、フォルダー情報を取得するクラス
    '==========================================================================================
    Partial Public Class Main_FolderFileList
        Implements IDisposable

        '----------------------------------------------
        'フォルダーのコレクション
        '----------------------------------------------
        Private Cls_FolderList As ArrayList = Nothing

        '----------------------------------------------
        'ファイルのコレクション
        '----------------------------------------------
        Private Cls_FileList As ArrayList = Nothing

        '==========================================================================================
        '関数名：Public Sub New()
        '機能　：コンストラクタ
        '機能説明　
        '　オブジェクトの初期化の場所
        '　フォルダーのコレクション
        '　ファイルのコレクション
        '==========================================================================================
        Public Sub New()
            ' Both collections exist right after construction, so the FoldeList and FileList
            ' getters return empty lists rather than Nothing until Dispose runs.
            Try
                '----------------------------------------------
                'フォルダーのコレクション
                '----------------------------------------------
                Cls_FolderList = New ArrayList

                '----------------------------------------------
                'ファイルのコレクション
                '----------------------------------------------
                Cls_FileList = New ArrayList
            Catch ex As Exception

            End Try
        End Sub
        '==========================================================================================
        '関数名：Public Sub Dispose() Implements System.IDisposable.Dispose
        '機能　：デストラクタ
        '機能説明　
        '　オブジェクトの破棄の場所
        '　フォルダーのコレクション
        '　ファイルのコレクション
        '==========================================================================================
        Public Overridable Sub Dispose() Implements System.IDisposable.Dispose
            ' After Dispose both collections are Nothing, so the property getters return Nothing
            ' until GetFolderFileInfo runs again.
            Try
                '----------------------------------------------
                'フォルダーのコレクション
                '----------------------------------------------
                Dispose_FolderList()

                '----------------------------------------------
                'ファイルのコレクション
                '----------------------------------------------
                Dispose_FileList()
            Catch ex As Exception

            End Try
        End Sub


        '==========================================================================================
        '関数名：Private Sub Dispose_FolderList()
        '機能　：フォルダーのコレクションの後片付け
        '機能説明　
        '　オブジェクトの破棄の場所
        '　フォルダーのコレクション
        '==========================================================================================
        Private Sub Dispose_FolderList()
            ' Each helper checks for Nothing first, so calling Dispose or GetFolderFileInfo
            ' repeatedly is tolerated.
            Try
                '----------------------------------------------
                'フォルダーのコレクション
                '----------------------------------------------
                If Cls_FolderList Is Nothing Then
                Else
                    ' Clearing each slot and then calling Clear empties the list object itself; a
                    ' caller holding the same ArrayList through the property sees it emptied too.
                    For i As Integer = 0 To Cls_FolderList.Count - 1
                        Cls_FolderList.Item(i) = Nothing
                    Next
                    ' The field is set to Nothing afterwards, so callers must assign a new list
                    ' before the next Add, as GetFolderFileInfo does.
                    Cls_FolderList.Clear()
                    Cls_FolderList = Nothing
                End If
            Catch ex As Exception

            End Try
        End Sub
        '==========================================================================================
        '関数名：Private Sub Dispose_FileList()
        '機能　：ファイルのコレクションの後片付け
        '機能説明　
        '　オブジェクトの破棄の場所
        '　ファイルのコレクション
        '==========================================================================================
        Private Sub Dispose_FileList()
            Try
                '----------------------------------------------
                'ファイルのコレクション
                '----------------------------------------------
                If Cls_FileList Is Nothing Then
                Else
                    For i As Integer = 0 To Cls_FileList.Count - 1
                        Cls_FileList.Item(i) = Nothing
                    Next
                    Cls_FileList.Clear()
                    Cls_FileList = Nothing
                End If
            Catch ex As Exception

            End Try
        End Sub

        '==========================================================================================
        '関数名：Public Property FoldeList() As ArrayList
        '機能　：フォルダーのプロパティー
        '機能説明　
        '　フォルダーのコレクション　Set
        '　フォルダーのコレクション　Get
        '==========================================================================================
        Public Property FoldeList() As ArrayList
            Set(ByVal value As ArrayList)
                ' The setter stores the caller's list by reference, and a later GetFolderFileInfo
                ' or Dispose clears that same list.
                Cls_FolderList = value
            End Set
            Get
                Return (Cls_FolderList)
            End Get
        End Property
        '==========================================================================================
        '関数名：Public Property FileList() As ArrayList
        '機能　：ファイルのプロパティー
        '機能説明　
        '　ファイルのコレクション　Set
        '　ファイルのコレクション　Get
        '==========================================================================================
        Public Property FileList() As ArrayList
            Set(ByVal value As ArrayList)
                Cls_FileList = value
            End Set
            Get
                Return (Cls_FileList)
            End Get
        End Property

        '==========================================================================================
        '関数名：Public Function GetFolderFileInfo( _
        'ByVal StrVal_FolderPath As String) As Boolean
        '戻り値：True=定常終了　False=異常終了
        '機能　：フォルダー内の配下にあるフォルダー情報とファイル情報を取得する
        '機能説明　
        '　Cls_FolderList:収集したフォルダー情報
        '　Cls_FileList:収集したファイル情報
        '==========================================================================================
        Public Function GetFolderFileInfo( _
            ByVal StrVal_FolderPath As String) As Boolean

            ' Stays False if the DirectoryInfo constructor throws, for example on a Nothing or
            ' empty path.
            Dim BlnRet As Boolean = False
            Try
                '=========================================
                'フォルダー情報とフィルリストのコレクション
                '上記がれば一回破棄して再度イニシャルする
                '=========================================
                Dispose_FolderList()
                ' A fresh list replaces the cleared one on every call, so results from an earlier
                ' folder never mix with the new ones.
                Cls_FolderList = New ArrayList
                Dispose_FileList()
                Cls_FileList = New ArrayList

                '=========================================
                '対象のフォルダーを起点に配下リストと
                'フィルリストを取得していく
                '=========================================
                Dim DirInfo As DirectoryInfo
                Dim BlnListOk As Boolean = True
                ' The constructor does not check that the folder exists; a missing folder surfaces
                ' as an exception from GetDirectories or GetFiles below.
                DirInfo = New DirectoryInfo(StrVal_FolderPath)

                '-----------------------------------------
                '配下のフォルダーリストを収集
                '-----------------------------------------
                Try
                    Dim DirInfoArray() As DirectoryInfo
                    Dim DirInfo2 As DirectoryInfo
                    ' A failure listing subfolders, such as a missing folder or denied access, is
                    ' recorded. Files are still collected, but the method then returns False.
                    DirInfoArray = DirInfo.GetDirectories
                    For Each DirInfo2 In DirInfoArray
                        Try
                            ' The inner Try makes a failure on one subfolder drop only that entry
                            ' and continue with the next.
                            Dim CYRIBEX_FolderInfo As New CYRIBEX_FOLDER_INFO
                            With CYRIBEX_FolderInfo
                                .Str_Name = DirInfo2.Name
                                .Str_FullPath = DirInfo2.FullName
                                .Int_Attributes = DirInfo2.Attributes
                                .Date_LastWriteDate = DirInfo2.LastWriteTime
                                .Date_CreateDate = DirInfo2.CreationTime
                                ' True selects file-object security; GetACLInfo catches its own
                                ' errors, so a folder whose ACL cannot be read is still added with
                                ' AccessInfo Nothing.
                                GetACLInfo(.Str_FullPath, .AccessInfo, True)
                            End With
                            Cls_FolderList.Add(CYRIBEX_FolderInfo)
                            ' The five-entry cap is skipped only when BlnPub_SampleProgram is True
                            ' and DateEqual reports the two dates as equal; in every other case at
                            ' most five folders are kept.
                            If BlnPub_SampleProgram AndAlso Mdl_Main.ClsPub_CYRIBEXDateCheck.DateEqual( _
                                    DatePub_RegkeyDate, _
                                    DatePub_OkProgramDate _
                                    ) Then
                            Else
                                ' The check comes after Add, so the loop stops once the fifth
                                ' folder is stored.
                                If Cls_FolderList.Count >= 5 Then
                                    Exit For
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                Catch ex As Exception
                    BlnListOk = False
                End Try


                '-----------------------------------------
                '配下のファイルリストを収集
                '-----------------------------------------
                Try
                    Dim FileInfoArray() As FileInfo
                    Dim FileInfo2 As FileInfo
                    ' Size is left at its default for folders because only the file loop fills
                    ' Int64_Size.
                    FileInfoArray = DirInfo.GetFiles()
                    For Each FileInfo2 In FileInfoArray
                        Try
                            Dim CYRIBEX_FileInfo As New CYRIBEX_FILE_INFO
                            With CYRIBEX_FileInfo
                                .Str_Name = FileInfo2.Name
                                .Str_FullPath = FileInfo2.FullName
                                .Int_Attributes = FileInfo2.Attributes
                                .Date_LastWriteDate = FileInfo2.LastWriteTime
                                .Date_CreateDate = FileInfo2.CreationTime
                                .Int64_Size = FileInfo2.Length
                                GetACLInfo(.Str_FullPath, .AccessInfo, True)
                                ' An exception from reading the version information drops this
                                ' file through the inner Catch before it reaches Add.
                                .Cls_FileVersionInfo = FileVersionInfo.GetVersionInfo(.Str_FullPath)
                            End With
                            ' The same flag and date condition as for folders decides whether the
                            ' file count is capped.
                            If BlnPub_SampleProgram AndAlso Mdl_Main.ClsPub_CYRIBEXDateCheck.DateEqual( _
                                    DatePub_RegkeyDate, _
                                    DatePub_OkProgramDate _
                                    ) Then
                            Else
                                ' Here the check comes before Add, so when five files are already
                                ' stored the sixth breaks the loop unadded, giving the same
                                ' five-entry limit as for folders.
                                If Cls_FileList.Count >= 5 Then
                                    Exit For
                                End If
                            End If
                            ' Only entries that passed every step above are added, so each stored
                            ' entry has its name, size, dates and version information set.
                            Cls_FileList.Add(CYRIBEX_FileInfo)
                        Catch ex As Exception

                        End Try
                    Next
                Catch ex As Exception
                    BlnListOk = False
                End Try

                ' False is returned if either listing failed, so an empty list with True means
                ' the folder was read.
                BlnRet = BlnListOk
            Catch ex As Exception

            End Try
            Return BlnRet
        End Function

        '==========================================================================================
        '関数名：Public Shared Function GetACLInfo(ByVal StrVal_Path As String,
        '　　　　ByRef ClsRef_AccessInfo() As Cls_Main.Main_ShareList.ShareAccessInfo,
        '　　　　ByVal BlnVal_FileObject As Boolean, Optional ByRef IntRef_ErrCode As Integer = 0) As Boolean
        '戻り値：True=定常終了　False=異常終了
        '機能　：ファイル・フォルダー（BlnVal_FileObject=True）または共有（False）のアクセス権を取得する
        '機能説明　
        '　ClsRef_AccessInfo:アクセス許可・拒否のエントリー（DACLが無い時はNothing）
        '　IntRef_ErrCode:0=成功　正の値=Windowsのエラーコード　-1=例外
        '==========================================================================================
        Public Shared Function GetACLInfo(ByVal StrVal_Path As String,
                                          ByRef ClsRef_AccessInfo() As Cls_Main.Main_ShareList.ShareAccessInfo,
                                          ByVal BlnVal_FileObject As Boolean,
                                          Optional ByRef IntRef_ErrCode As Integer = 0) As Boolean
            ' Every exception is caught here (on Linux the advapi32 calls throw
            ' DllNotFoundException), so the listing that calls this keeps its entry.
            Dim BlnRet As Boolean = False
            ' The security helper is used for the lookup, ACL reading, SID resolution and for
            ' freeing the descriptor in the Finally.
            Dim ClsLoc_Security As New CYRIBEXSecurity
            Dim IntLoc_pSD As IntPtr = IntPtr.Zero
            Dim IntLoc_AclSize As IntPtr = IntPtr.Zero
            ClsRef_AccessInfo = Nothing
            ' Starting at -1 means an exception before the API call leaves the error code as -1,
            ' which GetLmshareAccess treats as "could not run".
            IntRef_ErrCode = -1
            Try
                Dim IntLoc_pOwner As IntPtr = IntPtr.Zero
                Dim IntLoc_pGroup As IntPtr = IntPtr.Zero
                Dim IntLoc_pDacl As IntPtr = IntPtr.Zero
                Dim IntLoc_pSacl As IntPtr = IntPtr.Zero
                ' Share security is the default object type; BlnVal_FileObject switches to
                ' file-object security.
                Dim IntLoc_ObjectType As CYRIBEXSecurity.SE_OBJECT_TYPE = CYRIBEXSecurity.SE_OBJECT_TYPE.SE_LMSHARE
                If BlnVal_FileObject = True Then
                    IntLoc_ObjectType = CYRIBEXSecurity.SE_OBJECT_TYPE.SE_FILE_OBJECT
                End If
                IntRef_ErrCode = ClsLoc_Security.APIGetNamedSecurityInfo(StrVal_Path, IntLoc_ObjectType,
                                                                         CYRIBEXSecurity.SECURITY_INFORMATION.DACL_SECURITY_INFORMATION,
                                                                         IntLoc_pOwner, IntLoc_pGroup, IntLoc_pDacl, IntLoc_pSacl, IntLoc_pSD)
                ' A non-zero result is a Windows error code and is returned to the caller
                ' unchanged through IntRef_ErrCode.
                If IntRef_ErrCode <> 0 Then
                    Return False
                End If
                'DACLが無い（NULL DACL）時はエントリーなし
                If IntLoc_pDacl = IntPtr.Zero Then
                    ' Returns True with IntRef_ErrCode 0 and ClsRef_AccessInfo Nothing, which
                    ' callers must accept as a valid result.
                    Return True
                End If

                'エントリー数を取得
                Dim IntLoc_SizeLength As Integer = Marshal.SizeOf(GetType(CYRIBEXSecurity.ACL_SIZE_INFORMATION))
                ' Unmanaged memory for the size structure is freed in the Finally, including on
                ' the early returns below.
                IntLoc_AclSize = Marshal.AllocHGlobal(IntLoc_SizeLength)
                If ClsLoc_Security.APIGetAclInformation(IntLoc_pDacl, IntLoc_AclSize, IntLoc_SizeLength,
                                                        CYRIBEXSecurity.ACL_INFORMATION_CLASS.AclSizeInformation) = 0 Then
                    IntRef_ErrCode = Marshal.GetLastWin32Error()
                    Return False
                End If
                ' AceCount from this structure bounds the loop, so an ACL with zero entries
                ' produces an empty array rather than Nothing.
                Dim StrcLoc_AclSize As CYRIBEXSecurity.ACL_SIZE_INFORMATION =
                    Marshal.PtrToStructure(IntLoc_AclSize, GetType(CYRIBEXSecurity.ACL_SIZE_INFORMATION))

                ' Entries are collected in ACL order, so allow and deny records keep the order in
                ' which Windows evaluates them.
                Dim ClsLoc_List As New List(Of Cls_Main.Main_ShareList.ShareAccessInfo)
                For IntLoc_Cn As Integer = 0 To StrcLoc_AclSize.AceCount - 1
                    Dim IntLoc_pAce As IntPtr = IntPtr.Zero
                    ' An entry that cannot be fetched is skipped and does not end the listing.
                    If CInt(ClsLoc_Security.APIGetAce(IntLoc_pDacl, IntLoc_Cn, IntLoc_pAce)) = 0 Then
                        Continue For
                    End If
                    Dim StrcLoc_Ace As CYRIBEXSecurity.ACCESS_ALLOWED_ACE =
                        Marshal.PtrToStructure(IntLoc_pAce, GetType(CYRIBEXSecurity.ACCESS_ALLOWED_ACE))
                    ' Only allow and deny entries share the header, mask, identifier layout read
                    ' here; object and other entries are skipped.
                    Select Case StrcLoc_Ace.Header.AceType
                        Case CYRIBEXSecurity.ACE_TYPE.ACCESS_ALLOWED_ACE_TYPE, CYRIBEXSecurity.ACE_TYPE.ACCESS_DENIED_ACE_TYPE
                        Case Else
                            Continue For
                    End Select

                    ' The record is built fully inside the With block and added only after SID
                    ' resolution, so each stored record has a name or a SID string.
                    Dim ClsLoc_One As New Cls_Main.Main_ShareList.ShareAccessInfo
                    With ClsLoc_One
                        .AceType = StrcLoc_Ace.Header.AceType
                        .AccessMask = StrcLoc_Ace.Mask
                        ' AceType and AccessMask are assigned first because the display name is
                        ' computed from both.
                        .AccessInfoName = GetAccessInfoName(.AceType, .AccessMask)

                        'SIDはエントリーの先頭から8バイト目（ヘッダー4バイト＋マスク4バイト）
                        Dim IntLoc_pSid As IntPtr = IntPtr.Add(IntLoc_pAce, 8)
                        Dim IntLoc_NameLength As Integer = 0
                        Dim IntLoc_DomainLength As Integer = 0
                        Dim IntLoc_Use As Integer = 0
                        Dim IntLoc_pName As IntPtr = IntPtr.Zero
                        Dim IntLoc_pDomain As IntPtr = IntPtr.Zero
                        '1回目で必要な文字数を取得し、2回目で名前を取得する
                        ClsLoc_Security.APILookupAccountSid(Nothing, IntLoc_pSid, IntLoc_pName, IntLoc_NameLength,
                                                            IntLoc_pDomain, IntLoc_DomainLength, IntLoc_Use)
                        Try
                            ' The +1 leaves room for the terminating character; the sizes come
                            ' from the lengths returned by the first lookup call.
                            IntLoc_pName = Marshal.AllocHGlobal((IntLoc_NameLength + 1) * Marshal.SystemDefaultCharSize)
                            IntLoc_pDomain = Marshal.AllocHGlobal((IntLoc_DomainLength + 1) * Marshal.SystemDefaultCharSize)
                            If ClsLoc_Security.APILookupAccountSid(Nothing, IntLoc_pSid, IntLoc_pName, IntLoc_NameLength,
                                                                   IntLoc_pDomain, IntLoc_DomainLength, IntLoc_Use) <> 0 Then
                                ' Both strings are read back as null-terminated text from the
                                ' buffers filled by the second lookup.
                                .AccountName = Marshal.PtrToStringAuto(IntLoc_pName)
                                .DomainName = Marshal.PtrToStringAuto(IntLoc_pDomain)
                                .Int_Use = IntLoc_Use
                            Else
                                'アカウント名が分からない時はSIDの文字列
                                .DomainName = New System.Security.Principal.SecurityIdentifier(IntLoc_pSid).Value
                                .Int_Use = CYRIBEXSecurity.SID_NAME_USE.SidTypeUnknown
                            End If
                        Finally
                            ' Runs even when an allocation throws, since both pointers start as
                            ' IntPtr.Zero and FreeHGlobal does nothing for a zero pointer.
                            Marshal.FreeHGlobal(IntLoc_pName)
                            Marshal.FreeHGlobal(IntLoc_pDomain)
                        End Try
                    End With
                    ClsLoc_List.Add(ClsLoc_One)
                Next
                ' The array is assigned only after every entry has been processed, so an exception
                ' part-way leaves ClsRef_AccessInfo as Nothing.
                ClsRef_AccessInfo = ClsLoc_List.ToArray()
                BlnRet = True
            Catch ex As Exception
                IntRef_ErrCode = -1
            Finally
                ' The pointer is checked because an early return or exception can occur before the
                ' allocation.
                If IntLoc_AclSize <> IntPtr.Zero Then
                    Marshal.FreeHGlobal(IntLoc_AclSize)
                End If
                'GetNamedSecurityInfoが確保したセキュリティ記述子を解放する
                If IntLoc_pSD <> IntPtr.Zero Then
                    ' The descriptor belongs to the caller of GetNamedSecurityInfo, and the DACL
                    ' pointer points into it, so it is freed only after all entries are read.
                    ClsLoc_Security.APILocalFree(IntLoc_pSD)
                End If
            End Try
            Return BlnRet
        End Function

        '==========================================================================================
        '関数名：Private Shared Function GetAccessInfoName(ByVal IntVal_AceType As CYRIBEXSecurity.ACE_TYPE,
        '　　　　ByVal IntVal_Mask As CYRIBEXSecurity.FILE_TYPE) As String
        '戻り値：アクセス権の表示名（例：許可(フルコントロール)）
        '==========================================================================================
        Private Shared Function GetAccessInfoName(ByVal IntVal_AceType As CYRIBEXSecurity.ACE_TYPE,
                                                  ByVal IntVal_Mask As CYRIBEXSecurity.FILE_TYPE) As String
            Dim StrLoc_Kind As String
            ' Modify is taken as every generic file right plus the standard delete right, and
            ' read-and-execute as generic read plus generic execute.
            Dim IntLoc_Modify As Integer = CYRIBEXSecurity.FILE_TYPE.FILE_GENERIC_ALL Or CYRIBEXSecurity.STD_TYPE.STD_DELETE
            Dim IntLoc_ReadExecute As Integer = CYRIBEXSecurity.FILE_TYPE.FILE_GENERIC_READ Or CYRIBEXSecurity.FILE_TYPE.FILE_GENERIC_EXECUTE
            ' Checks run from the widest right to the narrowest and the first full match wins; for
            ' example a deny entry holding every generic read bit but not every generic execute
            ' bit gives "拒否(読み取り)".
            If (IntVal_Mask And CYRIBEXSecurity.FILE_TYPE.FILE_ALL_ACCESS) = CYRIBEXSecurity.FILE_TYPE.FILE_ALL_ACCESS Then
                StrLoc_Kind = "フルコントロール"
            ElseIf (IntVal_Mask And IntLoc_Modify) = IntLoc_Modify Then
                StrLoc_Kind = "変更"
            ElseIf (IntVal_Mask And IntLoc_ReadExecute) = IntLoc_ReadExecute Then
                StrLoc_Kind = "読み取りと実行"
            ElseIf (IntVal_Mask And CYRIBEXSecurity.FILE_TYPE.FILE_GENERIC_READ) = CYRIBEXSecurity.FILE_TYPE.FILE_GENERIC_READ Then
                StrLoc_Kind = "読み取り"
            ElseIf (IntVal_Mask And CYRIBEXSecurity.FILE_TYPE.FILE_GENERIC_WRITE) = CYRIBEXSecurity.FILE_TYPE.FILE_GENERIC_WRITE Then
                StrLoc_Kind = "書き込み"
            Else
                StrLoc_Kind = "特殊なアクセス許可"
            End If
            ' Only the deny type changes the prefix; GetACLInfo passes nothing but allow and deny
            ' types here.
            If IntVal_AceType = CYRIBEXSecurity.ACE_TYPE.ACCESS_DENIED_ACE_TYPE Then
                Return "拒否(" & StrLoc_Kind & ")"
            End If
            Return "許可(" & StrLoc_Kind & ")"
        End Function

        '----------------------------------------------------------------------
        '名前：CYRIBEX_FOLDER_INFO
        '説明：フォルダー情報
        '----------------------------------------------------------------------
        Public Class CYRIBEX_FOLDER_INFO
            'フォルダー名
            Public Str_Name As String = Nothing

            'フォルダーのフルパス
            Public Str_FullPath As String = Nothing

            'ファイルの属性
            Public Int_Attributes As FileAttributes = Nothing

            '作成日時
            Public Date_CreateDate As Date

            '最終書き込み時刻
            Public Date_LastWriteDate As Date

            'ファイルサイズ
            Public Int64_Size As UInt64 = Nothing

            'アクセス権の設定情報
            Public AccessInfo() As Cls_Main.Main_ShareList.ShareAccessInfo = Nothing
        End Class

        '----------------------------------------------------------------------
        '名前：CYRIBEX_FILE_INFO
        '説明：ファイル情報
        '----------------------------------------------------------------------
        Public Class CYRIBEX_FILE_INFO
            'ファイル名
            Public Str_Name As String = Nothing

            'ファイルのフルパス
            Public Str_FullPath As String = Nothing

            'ファイルの属性
            Public Int_Attributes As FileAttributes = Nothing

            '作成日時
            Public Date_CreateDate As Date

            '最終書き込み時刻
            Public Date_LastWriteDate As Date

            'ファイルサイズ
            Public Int64_Size As UInt64 = Nothing

            'アクセス権の設定情報
            Public AccessInfo() As Cls_Main.Main_ShareList.ShareAccessInfo = Nothing

            'バージョン情報
            Public Cls_FileVersionInfo As FileVersionInfo = Nothing
        End Class
    End Class

    '------------------------------------------------------------------------------------------
    '名前：Enum CYRIBEXProcessingRunStyle
    '説明：処理対象の動作
    '------------------------------------------------------------------------------------------
    Enum CYRIBEXProcessingRunStyle As Integer
        ''' <summary>
        ''' Selects how items are filtered for processing; All applies no size or date condition.
        ''' </summary>
        All = 0            '全ての項目を選択しない
        SizeLarge = 1      'サイズが大きい 
        SizeSmall = 2      'サイズが小さい
        LastWriteTime_NewDay = 3  '最終書き込み時刻（ファイルの更新）より後
        LastWriteTime_OldDay = 4  '最終書き込み時刻（ファイルの更新）より前
        CreationTime_NewDay = 5  '作成日 より後
        CreationTime_OldDay = 6  '作成日 より前
    End Enum

    '------------------------------------------------------------------------------------------
    '名前：Enum CYRIBEXProcessingStyle
    '説明：処理対象の動作
    '------------------------------------------------------------------------------------------
    Enum CYRIBEXProcessingStyle As Integer
        ''' <summary>
        ''' Action applied to the selected items.
        ''' </summary>
        Processing_Only = 0           'のみ
        Processing_Copy = 1         'コピー
        Processing_Move = 2         '移動
        Processing_Delete = 3       '削除
    End Enum

    '------------------------------------------------------------------------------------------
    '名前：Enum CYRIBEXEqualCompModeStyle
    '説明：処理対象の動作
    '------------------------------------------------------------------------------------------
    Enum CYRIBEXEqualCompModeStyle As Integer
        ''' <summary>
        ''' Comparison mode used when files are compared for equality.
        ''' </summary>
        Comp_Binary = 0             'バイナリーモード
        Comp_Text = 1               'テキストモード
        Comp_BinaryAndText = 2      'バイナリーとテキスト
    End Enum

    '------------------------------------------------------------------------------------------
    '名前：Enum CYRIBEXCompFileAttributesStyle
    '説明：比較するファイル属性の指定
    '------------------------------------------------------------------------------------------
    Enum CYRIBEXCompFileAttributesStyle As Integer
        ''' <summary>
        ''' All_Check compares every attribute, Select_Check only the chosen ones.
        ''' </summary>
        All_Check = 0               '全て
        Select_Check = 1            '選択した属性
    End Enum

    '------------------------------------------------------------------------------------------
    '名前：Enum CYRIBEXCompQuickKind
    '説明：クイック比較の種類
    '------------------------------------------------------------------------------------------
    Enum CYRIBEXCompQuickKind As Integer
        ''' <summary>
        ''' Kinds of quick comparison, used with Comp_Quick.
        ''' </summary>
        AllOrNothing = 0
        Select_StartComp = 1
        Select_EndComp = 2
        SmallSizeComp = 3
        NotSelectSize = 4
    End Enum

    '------------------------------------------------------------------------------------------
    '名前：Enum CYRIBEXCompStyle
    '説明：比較の方法
    '------------------------------------------------------------------------------------------
    Enum CYRIBEXCompStyle As Integer
        ''' <summary>
        ''' Chooses between full content comparison and quick comparison.
        ''' </summary>
        Comp_Completeness = 0       '完全比較
        Comp_Quick = 1              'クイック比較
    End Enum

    '------------------------------------------------------------------------------------------
    '名前：CompFolderKind
    '説明：２つのフォルダが指定されているか判定するENUM
    '------------------------------------------------------------------------------------------
    Public Enum CompFolderKind As Integer
        ''' <summary>
        ''' Tells whether one folder or two were given for the comparison.
        ''' </summary>
        OneFolder = 0 '1つの場合
        TwoFolder = 1 '2つの場合
    End Enum
    '------------------------------------------------------------------------------------------
    '名前：Enum CYRIBEXCreateCsvFolder
    '説明：作成するCSVファイルの場所の列挙子
    '------------------------------------------------------------------------------------------
    Enum CYRIBEXCreateCsvFolder As Integer
        ''' <summary>
        ''' Target location of the created CSV file.
        ''' </summary>
        Desktop = 0             'デスクトップ
        MyDocument = 1         'マイドキュメント
        SelectFolder = 2        '参照して選んだフォルダー
    End Enum

    '------------------------------------------------------------------------------------------
    '名前：Enum CYRIBEXSearch_FileOrFolder
    '説明：ファイルとフォルダー検索指定
    '------------------------------------------------------------------------------------------
    Enum CYRIBEXSearch_FileOrFolder As Integer
        ''' <summary>
        ''' Limits a search to files, folders or both.
        ''' </summary>
        Check_FileOnly = 0          'ファイル
        Check_FolderOnly = 1         'フォルダー
        Check_FileAndFolder = 2    'ファイルフォルダーすべて
    End Enum

    '------------------------------------------------------------------------------------------
    '名前：Enum CYRIBEXGetFileSizeStyle
    '説明：ファイルのサイズにて選択する時のファイルサイズ取得項目
    '------------------------------------------------------------------------------------------
    Enum CYRIBEXGetFileSizeStyle As Integer
        ''' <summary>
        ''' Says whether a size value is the lower or upper bound of a size filter.
        ''' </summary>
        Minimum = 0    '下限
        Maximum = 1   '上限
    End Enum

    '------------------------------------------------------------------------------------------
    '名前：Enum CYRIBEXGetFileDateStyle
    '説明：日付にて選択する際の取得項目
    '------------------------------------------------------------------------------------------
    Enum CYRIBEXGetFileDateStyle As Integer
        ''' <summary>
        ''' Kind of date range used when selecting by date.
        ''' </summary>
        Before_Month = 0         '前月日
        Before_Day = 1         '前日日
        Range_SelectDay = 2         '範囲
    End Enum

    '------------------------------------------------------------------------------------------
    '名前：Enum CYRIBEXGetExtensionStyle
    '説明：拡張子にて選択する際の取得項目
    '------------------------------------------------------------------------------------------
    Enum CYRIBEXGetExtensionStyle As Integer
        ''' <summary>
        ''' Whether all extensions are taken or only the selected ones.
        ''' </summary>
        All_Extension = 0                 '全て選択
        Select_Extension = 1             '選択している項目
    End Enum


    '------------------------------------------------------------------------------------------
    '名前：Enum CYRIBEXGetFileDateKind
    '説明：日付の種類
    '------------------------------------------------------------------------------------------
    Enum CYRIBEXGetFileDateKind As Integer
        ''' <summary>
        ''' Which file time a date filter uses.
        ''' </summary>
        LastWriteTime = 0    '最終書き込み時刻
        CreationTime = 1    '作成日時
    End Enum

    '------------------------------------------------------------------------------------------
    '名前：Enum NSDCSV_OutputItemNo
    '説明：比較した結果の項目番号
    '------------------------------------------------------------------------------------------
    Enum NSDCSV_OutputItemNo As Integer
        ''' <summary>
        ''' Numbered member for member like CYRIBEX_Csv_Out_Kind, from 0 to 16.
        ''' </summary>
        No_EqualFileNo = 0                     '同じファイルのグループ番号
        ''' <summary>
        ''' Members hold the same numbers in the same order as CYRIBEX_Csv_Out_Kind, so a value
        ''' converted between the two keeps its meaning.
        ''' </summary>
        No_FullPath = 1                        'フルパス
        No_FileNameAndExtension = 2             'ファイル名と拡張子
        No_FileName = 3     'ファイル名
        No_FolderName = 4    'フォルダー名
        No_Extension = 5     '拡張子
        No_LastWriteDate = 6     '最終更新時刻
        No_CreateDate = 7                       '作成日
        No_LastAccessDate = 8    '最終アクセス時刻
        No_FileSize = 9      'ファイルサイズ
        No_CompressionFileSize = 10   '圧縮時の実際の容量
        No_ReadOnlyAttributes = 11  '読み取り専用
        No_HiddenAttributes = 12  '隠しファイル 
        No_CompressedAttributes = 13 '圧縮
        No_ArchiveAttributes = 14  'アーカイブ
        No_RightToAccess = 15  'アクセス権
        No_OneLineString = 16   '一行で結合した文字列
    End Enum

    '------------------------------------------------------------------------------------------
    '名前：Enum CYRIBEX_Csv_Out_Kind
    '------------------------------------------------------------------------------------------
    Enum CYRIBEX_Csv_Out_Kind As Integer
        ''' <summary>
        ''' Output item kinds for the CSV, numbered 0 to 16 in the same order as
        ''' NSDCSV_OutputItemNo.
        ''' </summary>
        EqualFileNo = 0                     '同じファイルのグループ番号
        FullPath = 1                        'フルパス
        FileNameAndExtension = 2             'ファイル名と拡張子
        FileName = 3     'ファイル名
        FolderName = 4    'フォルダー名
        Extension = 5     '拡張子
        LastWriteDate = 6     '最終更新時刻
        CreateDate = 7                       '作成日
        LastAccessDate = 8    '最終アクセス時刻
        FileSize = 9      'ファイルサイズ
        CompressionFileSize = 10   '圧縮時の実際の容量
        ReadOnlyAttributes = 11  '読み取り専用
        HiddenAttributes = 12  '隠しファイル 
        CompressedAttributes = 13 '圧縮
        ArchiveAttributes = 14  'アーカイブ
        RightToAccess = 15  'アクセス権
        OneLineString = 16 '一行で結合した文字列
    End Enum

    '------------------------------------------------------------------------------------------
    '名前：Enum CYRIBEX_FileOutItemStyle
    '説明：処理対象の動作
    '------------------------------------------------------------------------------------------
    Enum CYRIBEX_FileOutItemStyle As Integer
        ''' <summary>
        ''' Standard output or only the selected items.
        ''' </summary>
        Standard = 0          '標準
        SelectItem = 1       '選択した項目のみ
    End Enum

    'リスト表示をアイコンで表示か、リストのみか
    <Serializable()>
    Public Enum CYRIBEX_EQUAL_FILE_DISP_MODE
        ''' <summary>
        ''' XmlEnum makes XML serialization write "0", "1" or "2" instead of member names, so
        ''' members can be renamed but these strings must stay fixed to read values already stored.
        ''' </summary>
        <XmlEnum("0")> MODE_ICON_ON = 0
        <XmlEnum("1")> MODE_ICON_OFF = 1
        <XmlEnum("2")> MODE_NORMAL = 2
    End Enum

End Class
