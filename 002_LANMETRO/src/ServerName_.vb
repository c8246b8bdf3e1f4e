Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices
Imports System.Windows.Forms.ListBox
Imports Microsoft.VisualBasic.FileIO.FileSystem

Partial Friend Class ServerName
    Implements System.IDisposable

#Region "Dispose"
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
    ''' Win32 return codes compared against the results of the mpr.dll calls.
    ''' </summary>
    Private Enum Err

        NO_ERROR = 0
        ERROR_NO_MORE_ITEMS = 259
        ERROR_MORE_DATA = 234

    End Enum

    Friend Declare Auto Function WNetGetLastError Lib "mpr.dll" Alias "WNetGetLastError" (ByRef lpError As Integer, ByVal lpErrorBuf As IntPtr,
                                                                                     ByVal nErrorBufSize As Integer, ByVal lpNameBuf As IntPtr, ByVal nNameBufSize As Integer) As Integer

    ''' <summary>
    ''' Must match the Win32 RESOURCE_* values. Implicit numbering gives Connected 1, Globalnet 2,
    ''' Rememberd 3, Recent 4 and Context 5, so do not reorder these members.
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
        ''' Implicit numbering gives Any 0, Disk 1 and Print 2, which match RESOURCETYPE_*.
        ''' </summary>
        Any
        Disk
        Print
        Reserved = &H8
    End Enum

    'RESOURCEDISPLAYTYPEフラグの定数 
    Friend Enum ResourceDisplayType
        ''' <summary>
        ''' Values run 0 to 11 in declaration order to match RESOURCEDISPLAYTYPE_*. Inserting or
        ''' reordering a member shifts every value after it.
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
        ''' All is 0x13, the same as RESOURCEUSAGE_ALL. NoLocalDevice and Sibling are not included.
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
    ''' Same layout as NetResource but with raw pointers, for reading the unmanaged buffer that
    ''' WNetEnumResource fills. Field order and types must match NETRESOURCE.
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
    ''' Managed tree node. Child holds the resources found beneath this one.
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
                                                        ByVal NetResource As Object,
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
    ''' Cleared before each walk so that a value left from an earlier call does not carry over.
    ''' </summary>
    Private BlnCls_WNetOpenEnumErr1208 As Boolean

    Friend Cls_NetResource() As cNetResource = Nothing
    Friend Int_NetResourceCount As Integer

    ''' <summary>
    ''' Defaults enumerate container resources on the whole network. The result is kept in
    ''' Cls_NetResource and also returned.
    ''' </summary>
    Friend Function GetNetWorkResource(Optional ByVal IntVal_Scope As ResourceScope = ResourceScope.Globalnet,
                                     Optional ByVal IntVal_Usage As ResourceUsage = ResourceUsage.Container) As cNetResource()

        Dim StrLoc_Host As NetResource_IntPtr = Nothing

        Try
            ' Earlier results are dropped so that each call returns a fresh tree.
            If Cls_NetResource IsNot Nothing Then
                Cls_NetResource = Nothing
            End If
            Int_NetResourceCount = 0

            ' Only Scope and Usage are set on the starting resource. Every other field stays zero.
            StrLoc_Host.Scope = IntVal_Scope
            StrLoc_Host.Usage = IntVal_Usage
            BlnCls_WNetOpenEnumErr1208 = False
            Cls_NetResource = Get_NetWorkResource(Nothing, 0, StrLoc_Host, IntVal_Scope, IntVal_Usage, True)

        Catch ex As Exception
        End Try

        ' Returns Nothing if the walk throws, because the earlier result was cleared before the
        ' call.
        Return Cls_NetResource

    End Function

End Class
