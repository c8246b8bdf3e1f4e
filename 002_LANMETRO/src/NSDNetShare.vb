''' <summary>
''' Lists the shares of a server through the Netapi32 NetShareEnum call and keeps each level-502
''' share as a managed SHAER_INFO_502 object in an ArrayList exposed by ShareInfo502.
''' GetShareEnum502 calls the API page by page, copies every native record out of the API-allocated
''' buffer, frees that buffer and repeats while the API reports more data. The enums and structures
''' mirror the native flag values and record layouts those calls read. The 503 list is created,
''' exposed and released alongside the 502 one. Dispose empties both lists and drops them, and a
''' later GetShareEnum502 builds a new 502 list.
''' </summary>
Public Class CYRIBEXNetShare
    Implements IDisposable

    ''' <summary>
    ''' -1 asks NetShareEnum to allocate a buffer big enough for all available entries, so a single
    ''' call can return everything; the loop still handles ERROR_MORE_DATA if it does not.
    ''' </summary>
    Private Const MAX_PREFERRED_LENGTH As Integer = -1
    ''' <summary>
    ''' Return code meaning further entries remain; GetShareEnum502 keeps calling while it sees this
    ''' value, passing the same resume handle each time.
    ''' </summary>
    Private Const ERROR_MORE_DATA = 234

    ''' <summary>
    ''' resume_handle carries the enumeration position between calls; BufPtr receives a buffer
    ''' allocated by the API, which the caller must release with NetApiBufferFree.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("Netapi32.dll", CharSet:=System.Runtime.InteropServices.CharSet.Auto, _
        SetLastError:=True)>
    Public Shared Function NetShareEnum(ServerName As String, Level As NSDShareInfoNo, ByRef BufPtr As IntPtr, prefmaxbufferlen As Integer, _
        ByRef entriesread As Integer, ByRef totalentries As Integer, ByRef resume_handle As IntPtr) As Integer
    End Function
    <System.Runtime.InteropServices.DllImport("Netapi32.dll", CharSet:=System.Runtime.InteropServices.CharSet.Auto, _
        SetLastError:=True)>
    Public Shared Function NetApiBufferFree(buffer As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Filled by GetShareEnum502 and shared by reference through ShareInfo502, so a list assigned
    ''' from outside is cleared and refilled on the next enumeration.
    ''' </summary>
    Private Cls_ShareInfo502List As ArrayList = Nothing
    Private Cls_ShareInfo503List As ArrayList = Nothing
    Public Sub New()
        Try
            Cls_ShareInfo502List = New ArrayList
            Cls_ShareInfo503List = New ArrayList
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' After this runs, both properties return Nothing until GetShareEnum502 creates a new 502
    ''' list.
    ''' </summary>
    Public Overridable Overloads Sub Dispose() Implements IDisposable.Dispose
        Try
            If Cls_ShareInfo502List IsNot Nothing Then
                Cls_ShareInfo502List.Clear()
                Cls_ShareInfo502List = Nothing
            End If

            If Cls_ShareInfo503List IsNot Nothing Then
                Cls_ShareInfo503List.Clear()
                Cls_ShareInfo503List = Nothing
            End If

        Catch ex As Exception

        End Try
    End Sub
    Public Enum ACCESS
        ACCESS_NONE = &H0
        ACCESS_READ = &H1
        ACCESS_WRITE = &H2
        ACCESS_CREATE = &H4
        ACCESS_EXEC = &H8
        ACCESS_DELETE = &H10
        ACCESS_ATRIB = &H20
        ACCESS_PERM = &H40
        ACCESS_GROUP = &H8000
        ''' <summary>
        ''' &amp;H5F combines READ, WRITE, CREATE, EXEC, DELETE and PERM
        ''' (1+2+4+8+&amp;H10+&amp;H40); ACCESS_ATRIB (&amp;H20) is not included.
        ''' </summary>
        ACCESS_ALL = &H5F
    End Enum
    ''' <summary>
    ''' String members are raw pointers, so any reader must convert them with Marshal rather than
    ''' expect managed strings.
    ''' </summary>
    Public Structure NETRESOURCE
        Dim dwScope As NSD_RESOURCE
        Dim dwType As NSD_RESOURCETYPE
        Dim dwDisplayType As NSD_RESOURCEDISPLAYTYPE
        Dim dwUsage As NSD_RESOURCEUSAGE
        Dim lpLocalName As IntPtr
        Dim lpRemoteName As IntPtr
        Dim lpComment As IntPtr
        Dim lpProvider As IntPtr
    End Structure
    Public Enum NSDShareInfoNo
        SHAER_INFO_0 = 0
        SHAER_INFO_1 = 1
        SHAER_INFO_2 = 2
        SHAER_INFO_50 = 50
        SHAER_INFO_502 = 502
        SHAER_INFO_503 = 503
        SHAER_INFO_1005 = 1005
    End Enum
    Public Enum NSD_RESOURCE
        RESOURCE_CONNECTED = 1
        RESOURCE_GLOBALNET = 2
        RESOURCE_REMEMBERED = 3
    End Enum
    Public Enum NSD_RESOURCEDISPLAYTYPE
        RESOURCEDISPLAYTYPE_GENERIC = 0
        RESOURCEDISPLAYTYPE_DOMAIN = 1
        RESOURCEDISPLAYTYPE_SERVER = 2
        RESOURCEDISPLAYTYPE_SHARE = 3
        RESOURCEDISPLAYTYPE_FILE = 4
        RESOURCEDISPLAYTYPE_GROUP = 5
        RESOURCEDISPLAYTYPE_NETWORK = 6
        RESOURCEDISPLAYTYPE_ROOT = 7
        RESOURCEDISPLAYTYPE_SHAREADMIN = 8
        RESOURCEDISPLAYTYPE_DIRECTORY = 9
        RESOURCEDISPLAYTYPE_TREE = 10
        RESOURCEDISPLAYTYPE_NDSCONTAINER = 11
    End Enum
    Public Enum NSD_RESOURCETYPE
        RESOURCETYPE_ANY = 0
        RESOURCETYPE_DISK = 1
        RESOURCETYPE_PRINT = 2
        RESOURCETYPE_UNKNOWN = &HFFFF
    End Enum
    Public Enum NSD_RESOURCEUSAGE
        RESOURCEUSAGE_CONNECTABLE = &H1
        RESOURCEUSAGE_CONTAINER = &H2
        RESOURCEUSAGE_NOLOCALDEVICE = &H4
        RESOURCEUSAGE_SIBLING = &H8
        RESOURCEUSAGE_ATTACHED = &H10
        ''' <summary>
        ''' &amp;H13 is CONNECTABLE, CONTAINER and ATTACHED together (1+2+&amp;H10).
        ''' </summary>
        RESOURCEUSAGE_ALL = (&H13)
        RESOURCEUSAGE_RESERVED = &H80000000
    End Enum
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=1, CharSet:=System.Runtime.InteropServices.CharSet.Auto)>
    Public Structure SHAER_INFO_1005_Strc
        Dim shi1005_flags As Integer
    End Structure
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Auto)>
    Public Structure SHAER_INFO_502_Strc
        Dim shi502_netname As IntPtr
        Dim shi502_type As STYPE
        Dim shi502_remark As IntPtr
        Dim shi502_permissions As ACCESS
        Dim shi502_max_uses As Integer
        Dim shi502_current_uses As Integer
        Dim shi502_path As IntPtr
        Dim shi502_passwd As IntPtr
        Dim shi502_reserved As Integer
        Dim shi502_security_descriptor As IntPtr
    End Structure
    ''' <summary>
    ''' Managed copy of one record; its strings are copied out of the API buffer so they stay valid
    ''' after that buffer is freed.
    ''' </summary>
    Public Class SHAER_INFO_502
        Public NetName As String
        Public Type As STYPE
        Public Remark As String
        Public Permissions As ACCESS
        Public Max_Uses As Integer
        Public Current_Uses As Integer
        Public Path As String
        Public Passwd As String
        Public Reserved As Integer
        Public Security_Descriptor As IntPtr

    End Class
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=1, CharSet:=System.Runtime.InteropServices.CharSet.Auto)>
    Public Structure SHAER_INFO_503_Strc
        Dim shi503_netname As IntPtr
        Dim shi503_type As STYPE
        Dim shi503_remark As IntPtr
        Dim shi503_permissions As ACCESS
        Dim shi503_max_uses As Integer
        Dim shi503_current_uses As Integer
        Dim shi503_path As IntPtr
        Dim shi503_passwd As IntPtr
        Dim shi503_servername As IntPtr
        Dim shi503_reserved As Integer
        Dim shi503_security_descriptor As IntPtr
    End Structure
    Public Class SHAER_INFO_503
        Public NetName As String
        Public Type As STYPE
        Public Remark As String
        Public Permissions As ACCESS
        Public Max_Uses As Integer
        Public Current_Uses As Integer
        Public Path As String
        Public Passwd As String
        Public ServerName As String
        Public Reserved As Integer
        Public Security_Descriptor As IntPtr
    End Class
    ''' <summary>
    ''' TEMPORARY and SPECIAL are high-bit flags that can be ORed onto a base type, so
    ''' STYPE_DISKTREE Or STYPE_SPECIAL does not equal STYPE_DISKTREE; mask before comparing.
    ''' </summary>
    Public Enum STYPE
        STYPE_DISKTREE = 0
        STYPE_PRINTQ = 1
        STYPE_DEVICE = 2
        STYPE_IPC = 3
        STYPE_TEMPORARY = &H40000000
        STYPE_SPECIAL = &H80000000
    End Enum

    ''' <summary>
    ''' Returns the live list, not a copy; callers see it change on the next GetShareEnum502 call.
    ''' </summary>
    Public Property ShareInfo502() As ArrayList
        Get
            Return Cls_ShareInfo502List
        End Get
        Set(ByVal Value As ArrayList)
            Cls_ShareInfo502List = Value
        End Set
    End Property
    Public Property ShareInfo503() As ArrayList
        Get
            Return Cls_ShareInfo503List
        End Get
        Set(ByVal Value As ArrayList)
            Cls_ShareInfo503List = Value
        End Set
    End Property

    '==========================================================================================
    '関数名：Public Function GetShareEnum502(ByVal StrVal_ServerName As String) As Boolean
    '戻り値：True=定常終了　False=異常終了
    '機能　：指定したサーバーの共有情報（レベル502）を取得する
    '機能説明　
    '　Cls_ShareInfo502List:SHAER_INFO_502のコレクション（前回の内容は消してから格納する）
    '==========================================================================================
    Public Function GetShareEnum502(ByVal StrVal_ServerName As String) As Boolean
        ' NetShareEnum returns an error code, 0 on success. Any other code, or an exception such
        ' as DllNotFoundException where Netapi32 does not exist, gives False.
        Dim BlnRet As Boolean = False
        Try
            ' Recreates the list after Dispose or empties it otherwise. Because it is cleared only
            ' here, a failure on a later page leaves the earlier pages' entries in the list while
            ' the function returns False.
            If Cls_ShareInfo502List Is Nothing Then
                Cls_ShareInfo502List = New ArrayList
            Else
                Cls_ShareInfo502List.Clear()
            End If

            ' Zero starts the enumeration from the first share; the API updates it on each call,
            ' so it must persist across iterations.
            Dim IntLoc_Resume As IntPtr = IntPtr.Zero
            Dim IntLoc_Ret As Integer = 0
            Dim IntLoc_StrcSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(GetType(SHAER_INFO_502_Strc))
            Do
                ' Reset on each pass so Finally frees only a buffer that the current call
                ' returned.
                Dim IntLoc_Buffer As IntPtr = IntPtr.Zero
                Dim IntLoc_EntriesRead As Integer = 0
                Dim IntLoc_TotalEntries As Integer = 0
                IntLoc_Ret = NetShareEnum(StrVal_ServerName, NSDShareInfoNo.SHAER_INFO_502, IntLoc_Buffer, MAX_PREFERRED_LENGTH,
                                          IntLoc_EntriesRead, IntLoc_TotalEntries, IntLoc_Resume)
                Try
                    ' Both success and ERROR_MORE_DATA deliver IntLoc_EntriesRead valid records;
                    ' any other code reads nothing and ends the loop, leaving BlnRet False.
                    If IntLoc_Ret = 0 OrElse IntLoc_Ret = ERROR_MORE_DATA Then
                        'バッファーに並んだSHARE_INFO_502を順に読み出す
                        For i As Integer = 0 To IntLoc_EntriesRead - 1
                            ' Records lie back to back, so entry i starts at i times the structure
                            ' size; with 40-byte records in a 32-bit process, entry 2 is read at
                            ' offset 80.
                            Dim StrcLoc_Info As SHAER_INFO_502_Strc = System.Runtime.InteropServices.Marshal.PtrToStructure(
                                IntPtr.Add(IntLoc_Buffer, i * IntLoc_StrcSize), GetType(SHAER_INFO_502_Strc))
                            Dim ClsLoc_Info As New SHAER_INFO_502
                            With ClsLoc_Info
                                ' PtrToStringUni reads up to the terminating null and returns
                                ' Nothing for a null pointer.
                                .NetName = System.Runtime.InteropServices.Marshal.PtrToStringUni(StrcLoc_Info.shi502_netname)
                                .Type = StrcLoc_Info.shi502_type
                                .Remark = System.Runtime.InteropServices.Marshal.PtrToStringUni(StrcLoc_Info.shi502_remark)
                                .Permissions = StrcLoc_Info.shi502_permissions
                                .Max_Uses = StrcLoc_Info.shi502_max_uses
                                .Current_Uses = StrcLoc_Info.shi502_current_uses
                                .Path = System.Runtime.InteropServices.Marshal.PtrToStringUni(StrcLoc_Info.shi502_path)
                                .Passwd = System.Runtime.InteropServices.Marshal.PtrToStringUni(StrcLoc_Info.shi502_passwd)
                                .Reserved = StrcLoc_Info.shi502_reserved
                                .Security_Descriptor = StrcLoc_Info.shi502_security_descriptor
                            End With
                            Cls_ShareInfo502List.Add(ClsLoc_Info)
                        Next
                    End If
                Finally
                    'APIが確保したバッファーを解放する
                    If IntLoc_Buffer <> IntPtr.Zero Then
                        ' Runs even when marshalling throws, so the buffer is released before the
                        ' outer Catch turns the exception into False.
                        NetApiBufferFree(IntLoc_Buffer)
                    End If
                End Try
            Loop While IntLoc_Ret = ERROR_MORE_DATA

            ' Only a final code of 0 counts as success; ERROR_MORE_DATA cannot remain here,
            ' because the loop exits only on a different code.
            If IntLoc_Ret = 0 Then
                BlnRet = True
            End If
        Catch ex As Exception

        End Try
        Return BlnRet
    End Function
End Class
