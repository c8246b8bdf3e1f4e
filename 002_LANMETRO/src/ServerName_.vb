' Lists Windows network resources through the mpr.dll WNet functions and keeps the result on the
' instance. Each GetNetWorkResource overload clears Cls_NetResource, Int_NetResourceCount and the
' 1208 flag, builds a starting NetResource_IntPtr and hands it to the recursive
' Get_NetWorkResource. That method opens an enumeration handle and reads batches of NETRESOURCE
' records into an unmanaged buffer. It copies each record into a cNetResource, optionally descends
' into containers, and closes the handle and frees its memory in Finally. Every call replaces the
' result left by the previous one.
Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices
Imports System.Windows.Forms.ListBox
Imports Microsoft.VisualBasic.FileIO.FileSystem

Partial Friend Class ServerName
    Implements System.IDisposable

#Region "Dispose"
    ''' <summary>
    ''' Only drops the last result; no handle or unmanaged memory outlives a call, because
    ''' Get_NetWorkResource releases them in its Finally.
    ''' </summary>
    Friend Overridable Overloads Sub Dispose() Implements System.IDisposable.Dispose
        Try
            If Cls_NetResource IsNot Nothing Then
                Cls_NetResource = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Win32 result codes compared with WNet return values: 0 success, 259 end of enumeration, 234
    ''' buffer too small, 1208 provider-specific error.
    ''' </summary>
    Private Enum Err

        NO_ERROR = 0
        ERROR_NO_MORE_ITEMS = 259
        ERROR_MORE_DATA = 234
        ERROR_EXTENDED_ERROR = 1208

    End Enum

    ''' <summary>
    ''' Reads the provider's own error code and text after a WNet call has reported
    ''' ERROR_EXTENDED_ERROR (1208).
    ''' </summary>
    Friend Declare Auto Function WNetGetLastError Lib "mpr.dll" Alias "WNetGetLastError" (ByRef lpError As Integer, ByVal lpErrorBuf As IntPtr,
                                                                                     ByVal nErrorBufSize As Integer, ByVal lpNameBuf As IntPtr, ByVal nNameBufSize As Integer) As Integer

    ''' <summary>
    ''' Numbering starts at 1, so the following members take Globalnet = 2, Rememberd = 3, Recent =
    ''' 4 and Context = 5, the Win32 RESOURCE_* scope values.
    ''' </summary>
    Friend Enum ResourceScope
        Connected = 1 'RESOURCE_CONNECTED 
        Globalnet     'RESOURCE_GLOBALNET 
        Rememberd     'RESOURCE_REMEMBERED 
        Recent
        Context
    End Enum

    'RESOURCETYPEフラグの定数 
    Friend Enum ResourceType
        ''' <summary>
        ''' Implicit values give Any = 0, Disk = 1 and Print = 2, matching the Win32 constants, and
        ''' Reserved jumps to 8.
        ''' </summary>
        Any
        Disk
        Print
        Reserved = &H8
    End Enum

    'RESOURCEDISPLAYTYPEフラグの定数 
    Friend Enum ResourceDisplayType
        ''' <summary>
        ''' Values run from Generic = 0 up to NdsContainer = 11 in declaration order, so inserting
        ''' or reordering a member would shift every later value read from Windows.
        ''' </summary>
        Generic
        Domain
        Server
        Share
        File
        Group
        Network
        Root
        ShareAdmin
        Directory
        Tree
        NdsContainer
    End Enum

    'RESOURCEUSAGEフラグの定数 
    Friend Enum ResourceUsage
        Connectable = &H1
        Container = &H2
        NoLocalDevice = &H4
        Sibling = &H8
        Attached = &H10
        ''' <summary>
        ''' Combines Connectable, Container and Attached: &amp;H1 Or &amp;H2 Or &amp;H10 = &amp;H13;
        ''' NoLocalDevice and Sibling are left out.
        ''' </summary>
        All =
        Connectable Or Container Or Attached
    End Enum

    'メソッドに渡される構造体　NETRESOURCE 
    Friend Structure NetResource
        Friend Scope As ResourceScope
        Friend Type As ResourceType
        Friend DisplayType As ResourceDisplayType
        Friend Usage As ResourceUsage
        Friend LocalName As String
        Friend RemoteName As String
        Friend Comment As String
        Friend Provider As String
    End Structure

    ''' <summary>
    ''' Same field order as NetResource but with raw pointers, so records can be read straight out
    ''' of the WNetEnumResource buffer and a name from StringToHGlobalAuto can be placed in
    ''' RemoteName. Four 4-byte enums and four pointers make 32 bytes in a 32-bit process and 48 in
    ''' a 64-bit one, the stride used to step through the buffer.
    ''' </summary>
    Friend Structure NetResource_IntPtr
        Friend Scope As ResourceScope
        Friend Type As ResourceType
        Friend DisplayType As ResourceDisplayType
        Friend Usage As ResourceUsage
        Friend LocalName As IntPtr
        Friend RemoteName As IntPtr
        Friend Comment As IntPtr
        Friend Provider As IntPtr
    End Structure

    ''' <summary>
    ''' Managed copy of one record whose strings no longer depend on the unmanaged buffer. Child
    ''' stays Nothing when recursion was not asked for, when the entry is not a container, or when
    ''' its own enumeration could not be opened.
    ''' </summary>
    Friend Class cNetResource
        Friend Scope As ResourceScope
        Friend Type As ResourceType
        Friend DisplayType As ResourceDisplayType
        Friend Usage As ResourceUsage
        Friend LocalName As String
        Friend RemoteName As String
        Friend Comment As String
        Friend Provider As String
        Friend Child() As cNetResource

    End Class

    'WNetOpenEnum 
    'ネットワークにある構造にアクセスするための列挙ハンドルを返します。 

    Friend Declare Auto Function WNetOpenEnum Lib "mpr.dll" (ByVal Scope As ResourceScope,
                                                        ByVal Type As ResourceType,
                                                        ByVal Usage As ResourceUsage,
                                                        <MarshalAs(UnmanagedType.AsAny)> ByVal NetResource As Object,
                                                        ByRef EnumHandle As IntPtr) As Integer


    'WNetCloseEnum 
    '列挙ハンドルによって起動されている列挙を閉じます。 
    Friend Declare Auto Function WNetCloseEnum Lib "mpr.dll" (ByVal EnumHandle As IntPtr) As Integer


    'WNetEnumResource 
    'WNetOpenEnumで返された列挙ハンドルを使ってネット グラフの列挙を始めます。 
    Friend Declare Auto Function WNetEnumResource Lib "mpr.dll" (ByVal EnumHandle As IntPtr,
                                                                         ByRef Count As Integer,
                                                                         ByVal Buffer As IntPtr,
                                                                         ByRef BufferSize As Integer) As Integer

    ''' <summary>
    ''' Cleared by each public call and set when any WNetOpenEnum in the walk, nested ones included,
    ''' returns 1208; that level then yields Nothing while the rest of the walk goes on.
    ''' </summary>
    Private BlnCls_WNetOpenEnumErr1208 As Boolean

    ''' <summary>
    ''' Result of the most recent call; it is Nothing when the first open failed or an exception
    ''' ended the walk.
    ''' </summary>
    Friend Cls_NetResource() As cNetResource = Nothing
    ''' <summary>
    ''' Counts every record converted at every depth, children included; after an exception it keeps
    ''' the number reached before the throw while Cls_NetResource stays Nothing.
    ''' </summary>
    Friend Int_NetResourceCount As Integer

    ''' <summary>
    ''' Walks from the top of the network and recurses into every container. Scope and Usage are
    ''' copied into StrLoc_Host, but because its RemoteName stays zero, Get_NetWorkResource passes
    ''' Nothing to WNetOpenEnum and only the IntVal_ arguments take effect.
    ''' </summary>
    Friend Function GetNetWorkResource(Optional ByVal IntVal_Scope As ResourceScope = ResourceScope.Globalnet,
                                     Optional ByVal IntVal_Usage As ResourceUsage = ResourceUsage.Container) As cNetResource()

        Dim StrLoc_Host As NetResource_IntPtr = Nothing

        Try
            If Cls_NetResource IsNot Nothing Then
                Cls_NetResource = Nothing
            End If
            Int_NetResourceCount = 0

            StrLoc_Host.Scope = IntVal_Scope
            StrLoc_Host.Usage = IntVal_Usage
            BlnCls_WNetOpenEnumErr1208 = False
            ' Nothing as the name and level 0 start the walk at the network root, and True
            ' requests the full tree.
            Cls_NetResource = Get_NetWorkResource(Nothing, 0, StrLoc_Host, IntVal_Scope, IntVal_Usage, True)

        Catch ex As Exception
        End Try

        ' Returns the same array that is kept in Cls_NetResource, so the caller and the instance
        ' share it.
        Return Cls_NetResource

    End Function

    ''' <summary>
    ''' Lists the resources under one server (for example its shares). Nothing is returned when
    ''' the walk throws, for example DllNotFoundException where mpr.dll does not exist.
    ''' </summary>
    Friend Function GetNetWorkResource(ByVal StrVal_ServerName As String,
                                       ByVal IntVal_Scope As ResourceScope,
                                       ByVal IntVal_DisplayType As ResourceDisplayType,
                                       ByVal IntVal_Usage As ResourceUsage) As cNetResource()

        Dim StrLoc_Host As NetResource_IntPtr = Nothing

        Try
            If Cls_NetResource IsNot Nothing Then
                Cls_NetResource = Nothing
            End If
            Int_NetResourceCount = 0

            ' The server is opened as a container; IntVal_Usage (0 = all) selects what is listed
            ' under it. Its name is set on the starting resource inside Get_NetWorkResource.
            StrLoc_Host.Scope = IntVal_Scope
            StrLoc_Host.DisplayType = IntVal_DisplayType
            StrLoc_Host.Usage = ResourceUsage.Container
            BlnCls_WNetOpenEnumErr1208 = False
            ' False limits the listing to one level, so every returned entry has Child = Nothing.
            Cls_NetResource = Get_NetWorkResource(StrVal_ServerName, 0, StrLoc_Host, IntVal_Scope, IntVal_Usage, False)

        Catch ex As Exception
        End Try

        Return Cls_NetResource

    End Function

    '==========================================================================================
    '関数名：Private Function Get_NetWorkResource(...) As cNetResource()
    '戻り値：列挙した資源の配列　Nothing=列挙を開けなかった
    '機能　：WNetOpenEnum/WNetEnumResourceでネットワーク資源を列挙する
    '機能説明　
    '　StrVal_RemoteName:開始する資源の名前（\\サーバー名など）。Nothing=StrVal_Hostのまま
    '　IntVal_Level:階層（最上位=0）
    '　StrVal_Host:開始する資源。RemoteNameが無い時はネットワークの最上位から列挙する
    '　BlnVal_Child:True=コンテナの配下も列挙してChildに格納する
    '==========================================================================================
    Private Function Get_NetWorkResource(ByVal StrVal_RemoteName As String,
                                         ByVal IntVal_Level As Integer,
                                         ByVal StrVal_Host As NetResource_IntPtr,
                                         ByVal IntVal_Scope As ResourceScope,
                                         ByVal IntVal_Usage As ResourceUsage,
                                         ByVal BlnVal_Child As Boolean) As cNetResource()

        ' Exceptions are not caught here; they end the whole walk in GetNetWorkResource's Catch.
        Dim ClsLoc_List As New List(Of cNetResource)
        ' All three start at IntPtr.Zero so the Finally block releases only what was actually
        ' obtained.
        Dim IntLoc_Handle As IntPtr = IntPtr.Zero
        Dim IntLoc_Buffer As IntPtr = IntPtr.Zero
        Dim IntLoc_RemoteName As IntPtr = IntPtr.Zero

        Try
            If StrVal_RemoteName IsNot Nothing Then
                ' The string is allocated in unmanaged memory and freed in Finally; StrVal_Host is
                ' a ByVal copy, so the caller's structure keeps its own RemoteName.
                IntLoc_RemoteName = Marshal.StringToHGlobalAuto(StrVal_RemoteName)
                StrVal_Host.RemoteName = IntLoc_RemoteName
            End If

            '開始する資源が無い時はNothing（ネットワークの最上位）を渡す
            Dim ObjLoc_Host As Object = Nothing
            ' A child call arrives with RemoteName pointing into the parent's buffer, so the
            ' record is passed as is; only a zero pointer means enumerate from the root.
            If StrVal_Host.RemoteName <> IntPtr.Zero Then
                ObjLoc_Host = StrVal_Host
            End If
            ' The type filter is always Any, so disk, print and container entries all come back;
            ' scope and usage come from the caller.
            Dim IntLoc_Ret As Integer = WNetOpenEnum(IntVal_Scope, ResourceType.Any, IntVal_Usage, ObjLoc_Host, IntLoc_Handle)
            ' Any failure to open returns Nothing for this level; the Finally block still runs but
            ' finds the handle still zero.
            If IntLoc_Ret <> Err.NO_ERROR Then
                If IntLoc_Ret = Err.ERROR_EXTENDED_ERROR Then
                    BlnCls_WNetOpenEnumErr1208 = True
                End If
                Return Nothing
            End If

            ' 16384 bytes is only the first guess; the loop below enlarges the buffer when one
            ' record does not fit.
            Dim IntLoc_BufferSize As Integer = 16384
            Dim IntLoc_StrcSize As Integer = Marshal.SizeOf(GetType(NetResource_IntPtr))
            IntLoc_Buffer = Marshal.AllocHGlobal(IntLoc_BufferSize)
            Do
                ' Count = -1 asks for as many records as fit; on return, Count holds how many were
                ' written and Size the bytes needed when none fit.
                Dim IntLoc_Count As Integer = -1    '-1=入るだけ取得
                Dim IntLoc_Size As Integer = IntLoc_BufferSize
                IntLoc_Ret = WNetEnumResource(IntLoc_Handle, IntLoc_Count, IntLoc_Buffer, IntLoc_Size)
                If IntLoc_Ret = Err.ERROR_MORE_DATA Then
                    '1件も入らない時は必要なサイズで取り直す
                    Marshal.FreeHGlobal(IntLoc_Buffer)
                    ' Zeroing the pointer between free and allocate keeps Finally from freeing it
                    ' twice if AllocHGlobal throws.
                    IntLoc_Buffer = IntPtr.Zero
                    IntLoc_BufferSize = IntLoc_Size
                    IntLoc_Buffer = Marshal.AllocHGlobal(IntLoc_BufferSize)
                    Continue Do
                End If
                'ERROR_NO_MORE_ITEMS（終了）またはエラー
                If IntLoc_Ret <> Err.NO_ERROR Then
                    Exit Do
                End If

                ' Records lie back to back from the start of the buffer, so record n starts n ×
                ' StrcSize bytes in; the third record (n = 2) in a 64-bit process starts at byte
                ' 96.
                For IntLoc_Cn As Integer = 0 To IntLoc_Count - 1
                    Dim StrLoc_One As NetResource_IntPtr = DirectCast(Marshal.PtrToStructure(
                        IntPtr.Add(IntLoc_Buffer, IntLoc_Cn * IntLoc_StrcSize), GetType(NetResource_IntPtr)), NetResource_IntPtr)
                    Dim ClsLoc_One As New cNetResource
                    With ClsLoc_One
                        .Scope = StrLoc_One.Scope
                        .Type = StrLoc_One.Type
                        .DisplayType = StrLoc_One.DisplayType
                        .Usage = StrLoc_One.Usage
                        ' PtrToStringAuto copies each string out before the next WNetEnumResource
                        ' call overwrites the buffer; a zero pointer gives Nothing.
                        .LocalName = Marshal.PtrToStringAuto(StrLoc_One.LocalName)
                        .RemoteName = Marshal.PtrToStringAuto(StrLoc_One.RemoteName)
                        .Comment = Marshal.PtrToStringAuto(StrLoc_One.Comment)
                        .Provider = Marshal.PtrToStringAuto(StrLoc_One.Provider)
                    End With
                    Int_NetResourceCount += 1

                    'コンテナの配下を列挙する（名前はバッファー内を指すので、解放前に辿る）
                    If BlnVal_Child = True AndAlso (StrLoc_One.Usage And ResourceUsage.Container) = ResourceUsage.Container Then
                        ' Passes the record itself as the start with Nothing as the name, so its
                        ' own RemoteName pointer, still valid in this buffer, selects what to open
                        ' next.
                        ClsLoc_One.Child = Get_NetWorkResource(Nothing, IntVal_Level + 1, StrLoc_One, IntVal_Scope, IntVal_Usage, True)
                    End If
                    ClsLoc_List.Add(ClsLoc_One)
                Next
            Loop

        Finally
            ' Cleanup runs on every exit, including the early Return Nothing and exceptions: close
            ' the handle, then free the record buffer and the name string.
            If IntLoc_Handle <> IntPtr.Zero Then
                WNetCloseEnum(IntLoc_Handle)
            End If
            If IntLoc_Buffer <> IntPtr.Zero Then
                Marshal.FreeHGlobal(IntLoc_Buffer)
            End If
            If IntLoc_RemoteName <> IntPtr.Zero Then
                Marshal.FreeHGlobal(IntLoc_RemoteName)
            End If
        End Try

        ' An enumeration that opened but found nothing yields an empty array, unlike a failed
        ' open, which yields Nothing.
        Return ClsLoc_List.ToArray()

    End Function

End Class
