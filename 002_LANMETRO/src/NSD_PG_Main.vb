' Declares Windows security interop for reading who may access a file or other object, plus a
' small class pairing a name with an integer. NSDSecurity imports advapi32 and kernel32 functions
' privately and exposes thin public instance wrappers that pass arguments straight through and
' return the native result unchanged. A caller gets a security descriptor from
' APIGetNamedSecurityInfo, reads the DACL's entry count with APIGetAclInformation, fetches each
' entry by index with APIGetAce, resolves each SID with APILookupAccountSid, and releases the
' descriptor with APILocalFree. The owner, group and ACL pointers point inside that descriptor, so
' they must not be used after it is freed.
Option Explicit On

Imports System.Runtime.InteropServices
Public Class NSDPG_Main
#If False Then
    ''' <summary>
    ''' Pairs a display name with a Text.Encoding, and ToString returns the name.
    ''' </summary>
    Public Class NSD_EncodeInfo

        Private Str_Name As String = Nothing
        Private Enc As Text.Encoding = Nothing
        Public Sub New(ByVal ByVal_Name As String, ByVal ByVal_Enc As Text.Encoding)
            Try
                Str_Name = ByVal_Name
                Enc = ByVal_Enc
            Catch ex As Exception
            End Try
        End Sub
        Public ReadOnly Property Encode As Text.Encoding
            Get
                Return Enc
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return Str_Name.ToString
        End Function
    End Class
#End If

    ''' <summary>
    ''' Pairs a display name with an integer, so string conversion shows the name while Value
    ''' carries the number. The name must not be Nothing, because ToString calls ToString on it.
    ''' </summary>
    Public Class CYRIBEX_IntInfo
        Private Str_Name As String = Nothing
        ''' <summary>
        ''' Assigning Nothing to an Integer gives 0.
        ''' </summary>
        Private myvalue As Integer = Nothing

        Public Sub New(ByVal ByVal_Name As String, ByVal ByVal_Value As Integer)
            Try
                Str_Name = ByVal_Name
                myvalue = ByVal_Value
            Catch ex As Exception
            End Try
        End Sub

        Public ReadOnly Property Value As Integer
            Get
                Return myvalue
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return Str_Name.ToString
        End Function
    End Class
End Class
Public Class NSDSecurity
#Region "GUI+PRoperty"
    Private Const MAX_PATH As Short = 260

    ''' <summary>
    ''' VB structures default to sequential layout, so the fields sit in declaration order. SidStart
    ''' is the SID's first 4 bytes, and the SID itself starts 8 bytes into the entry (4-byte header
    ''' plus 4-byte Mask), so callers take that address rather than this field's value.
    ''' </summary>
    Public Structure ACCESS_ALLOWED_ACE
        Dim Header As NSDSecurity.ACE_HEADER
        Dim Mask As Integer
        Dim SidStart As Integer
    End Structure

    ''' <summary>
    ''' These are single bits meant to be combined with Or. For example, OBJECT_INHERIT_ACE Or
    ''' CONTAINER_INHERIT_ACE gives &amp;H3.
    ''' </summary>
    Public Enum ACE_FLAGS As Byte
        CONTAINER_INHERIT_ACE = &H2
        FAILED_ACCESS_ACE_FLAG = &H80
        INHERIT_ONLY_ACE = &H8
        INHERITED_ACE = &H10
        NO_PROPAGATE_INHERIT_ACE = &H4
        OBJECT_INHERIT_ACE = &H1
        SUCCESSFUL_ACCESS_ACE_FLAG = &H40
    End Enum

    ''' <summary>
    ''' One Byte, one Byte and a Short give the 4-byte header that begins every ACL entry.
    ''' </summary>
    Public Structure ACE_HEADER
        Dim AceType As NSDSecurity.ACE_TYPE
        Dim AceFlags As NSDSecurity.ACE_FLAGS
        Dim AceSize As Short
    End Structure

    ''' <summary>
    ''' Values are implicit from 0 in declaration order, so ACCESS_DENIED_ACE_TYPE is 1. Reordering
    ''' or inserting members would change the numbers compared with the native byte.
    ''' </summary>
    Public Enum ACE_TYPE As Byte
        ACCESS_ALLOWED_ACE_TYPE
        ACCESS_DENIED_ACE_TYPE
        SYSTEM_AUDIT_ACE_TYPE
        SYSTEM_ALARM_ACE_TYPE
        ACCESS_ALLOWED_COMPOUND_ACE_TYPE
        ACCESS_ALLOWED_OBJECT_ACE_TYPE
        ACCESS_DENIED_OBJECT_ACE_TYPE
        SYSTEM_AUDIT_OBJECT_ACE_TYPE
        SYSTEM_ALARM_OBJECT_ACE_TYPE
        ACCESS_ALLOWED_CALLBACK_ACE_TYPE
        ACCESS_DENIED_CALLBACK_ACE_TYPE
        ACCESS_ALLOWED_CALLBACK_OBJECT_ACE_TYPE
        ACCESS_DENIED_CALLBACK_OBJECT_ACE_TYPE
        SYSTEM_AUDIT_CALLBACK_ACE_TYPE
        SYSTEM_ALARM_CALLBACK_ACE_TYPE
        SYSTEM_AUDIT_CALLBACK_OBJECT_ACE_TYPE
        SYSTEM_ALARM_CALLBACK_OBJECT_ACE_TYPE
        SYSTEM_MANDATORY_LABEL_ACE_TYPE
        SYSTEM_RESOURCE_ATTRIBUTE_ACE_TYPE
        SYSTEM_SCOPED_POLICY_ID_ACE_TYPE
    End Enum

    Public Enum ACL_INFORMATION_CLASS As Integer
        AclRevisionInformation = 1
        AclSizeInformation = 2
    End Enum

    ''' <summary>
    ''' Filled by GetAclInformation with AclSizeInformation and occupies 12 bytes (three Integers).
    ''' AceCount bounds the indices valid for GetAce.
    ''' </summary>
    Public Structure ACL_SIZE_INFORMATION
        Public AceCount As Integer
        Public AclBytesInUse As Integer
        Public AclBytesFree As Integer
    End Structure

    ''' <summary>
    ''' Several names share a bit because one bit means different rights on files and on
    ''' directories, so converting such a value to a name yields only one of them.
    ''' </summary>
    Public Enum FILE_TYPE As Integer
        FILE_READ_DATA = &H1
        FILE_LIST_DIRECTORY = &H1
        FILE_WRITE_DATA = &H2
        FILE_ADD_FILE = &H2
        FILE_APPEND_DATA = &H4
        FILE_ADD_SUBDIRECTORY = &H4
        FILE_CREATE_PIPE_INSTANCE = &H4
        FILE_READ_EA = &H8
        FILE_WRITE_EA = &H10
        FILE_EXECUTE = &H20
        FILE_TRAVERSE = &H20
        FILE_DELETE_CHILD = &H40
        FILE_READ_ATTRIBUTES = &H80
        FILE_WRITE_ATTRIBUTES = &H100
        FILE_ALL_ACCESS = &H1F01FF
        ''' <summary>
        ''' &amp;H120089 is STD_SYNCHRONIZE &amp;H100000 + STD_READ_CONTROL &amp;H20000 +
        ''' FILE_READ_ATTRIBUTES &amp;H80 + FILE_READ_EA &amp;H8 + FILE_READ_DATA &amp;H1.
        ''' </summary>
        FILE_GENERIC_READ = &H120089
        FILE_GENERIC_WRITE = &H120116
        FILE_GENERIC_EXECUTE = &H1200A0
        ''' <summary>
        ''' Equals the Or of the generic read, write and execute masks: &amp;H89 Or &amp;H116 Or
        ''' &amp;HA0 = &amp;H1BF.
        ''' </summary>
        FILE_GENERIC_ALL = &H1201BF
    End Enum

    ''' <summary>
    ''' Returns a Win32 error code, with 0 meaning success. The system allocates the descriptor, and
    ''' it must be released with LocalFree.
    ''' </summary>
    <DllImport("advapi32.dll", SetLastError:=True, CharSet:=CharSet.Auto)>
    Private Shared Function GetNamedSecurityInfo(ByVal pObjectName As String, ByVal ObjectType As NSDSecurity.SE_OBJECT_TYPE, ByVal SecurityInfo As NSDSecurity.SECURITY_INFORMATION, ByRef ppsidOwner As IntPtr, ByRef ppsidGroup As IntPtr, ByRef ppDacl As IntPtr, ByRef ppSacl As IntPtr, ByRef ppSecurityDescriptor As IntPtr) As Integer
    End Function

    Public Enum SECURITY_INFORMATION
        OWNER_SECURITY_INFORMATION = &H1
        GROUP_SECURITY_INFORMATION = &H2
        DACL_SECURITY_INFORMATION = &H4
        SACL_SECURITY_INFORMATION = &H8
        LABEL_SECURITY_INFORMATION = &H10
        ATTRIBUTE_SECURITY_INFORMATION = &H20
        SCOPE_SECURITY_INFORMATION = &H40
        BACKUP_SECURITY_INFORMATION = &H10000
        ''' <summary>
        ''' In VB, &amp;H80000000 is a negative Integer, so this member's value compares as below
        ''' zero.
        ''' </summary>
        PROTECTED_DACL_SECURITY_INFORMATION = &H80000000
        PROTECTED_SACL_SECURITY_INFORMATION = &H40000000
        UNPROTECTED_DACL_SECURITY_INFORMATION = &H20000000
        UNPROTECTED_SACL_SECURITY_INFORMATION = &H10000000
    End Enum

    ''' <summary>
    ''' Implicit numbering makes SE_FILE_OBJECT equal to 1, the value used for file and directory
    ''' paths.
    ''' </summary>
    Public Enum SE_OBJECT_TYPE
        SE_UNKNOWN_OBJECT_TYPE = 0
        SE_FILE_OBJECT
        SE_SERVICE
        SE_PRINTER
        SE_REGISTRY_KEY
        SE_LMSHARE
        SE_KERNEL_OBJECT
        SE_WINDOW_OBJECT
        SE_DS_OBJECT
        SE_DS_OBJECT_ALL
        SE_PROVIDER_DEFINED_OBJECT
        SE_WMIGUID_OBJECT
        SE_REGISTRY_WOW64_32KEY
    End Enum

    ''' <summary>
    ''' Numbering starts at 1 to match the peUse value returned by LookupAccountSid.
    ''' </summary>
    Public Enum SID_NAME_USE As Integer
        SidTypeUser = 1
        SidTypeGroup
        SidTypeDomain
        SidTypeAlias
        SidTypeWellKnownGroup
        SidTypeDeletedAccount
        SidTypeInvalid
        SidTypeUnknown
    End Enum

    ''' <summary>
    ''' READ, WRITE and EXECUTE all equal &amp;H20000, the same bit as STD_READ_CONTROL.
    ''' </summary>
    Public Enum STANDARD_TYPE As Integer
        STANDARD_RIGHTS_ALL = &H1F0000
        STANDARD_RIGHTS_EXECUTE = &H20000
        STANDARD_RIGHTS_READ = &H20000
        STANDARD_RIGHTS_REQUIRED = &HF0000
        STANDARD_RIGHTS_WRITE = &H20000
    End Enum

    Public Enum STD_TYPE As Integer
        STD_DELETE = &H10000
        STD_READ_CONTROL = &H20000
        STD_SYNCHRONIZE = &H100000
        STD_WRITE_DAC = &H40000
        STD_WRITE_OWNER = &H80000
        STD_SPECIFIC_RIGHTS_ALL = &HFFFF
    End Enum

    ''' <summary>
    ''' Returns 0 on success.
    ''' </summary>
    <DllImport("kernel32.dll", SetLastError:=True, CharSet:=CharSet.Auto)>
    Private Shared Function LocalFree(ByVal hMem As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Returns nonzero on success, and the index runs from 0 to AceCount - 1. pAce points into the
    ''' ACL and is not freed separately.
    ''' </summary>
    <DllImport("advapi32.dll", SetLastError:=True, CharSet:=CharSet.Auto)>
    Private Shared Function GetAce(ByVal pAcl As IntPtr, ByVal dwAceIndex As Integer, _
ByRef pAce As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' pAclInformation is a buffer the caller allocates, and its length must cover the requested
    ''' structure, for example 12 bytes for ACL_SIZE_INFORMATION.
    ''' </summary>
    <DllImport("advapi32.dll", SetLastError:=True, CharSet:=CharSet.Auto)>
    Private Shared Function GetAclInformation(ByVal pAcl As IntPtr, ByVal pAclInformation As IntPtr, _
            ByVal nAclInformationLength As Integer, ByVal dwAclInformationClass As NSDSecurity.ACL_INFORMATION_CLASS) As Integer
    End Function

    ''' <summary>
    ''' Buffer sizes count characters. If a buffer is too small, the call fails and writes the
    ''' required sizes into cbName and cbReferencedDomainName, so callers typically call twice.
    ''' </summary>
    <DllImport("advapi32.dll", SetLastError:=True, CharSet:=CharSet.Auto)>
    Private Shared Function LookupAccountSid(ByVal lpSystemName As String, ByVal Sid As IntPtr, _
     ByVal Name As IntPtr, ByRef cbName As Integer, ByVal ReferencedDomainName As IntPtr, ByRef cbReferencedDomainName As Integer, _
     ByRef peUse As Integer) As Integer
    End Function

    ''' <summary>
    ''' The name buffers are unmanaged memory the caller allocates, and their sizes count
    ''' characters.
    ''' </summary>
    <DllImport("kernel32.dll", SetLastError:=True, CharSet:=CharSet.Auto)>
    Private Shared Function GetVolumeInformation(ByVal lpRootPathName As String, ByVal lpVolumeNameBuffer As IntPtr, _
                    ByVal nVolumeNameSize As Integer, ByRef lpVolumeSerialNumber As UInteger, ByRef lpMaximumComponentLength As UInteger, _
                    ByRef lpFileSystemFlags As UInteger, ByVal lpFileSystemNameBuffer As IntPtr, ByVal nFileSystemNameSize As Integer) As Integer
    End Function
#End Region
#Region "Function"

    Public Function APIGetNamedSecurityInfo(ByVal StrVal_Path As String, ByVal IntVal_SE_OBJECT_TYPE As NSDSecurity.SE_OBJECT_TYPE, ByVal IntVal_SECURITY_INFORMATION As NSDSecurity.SECURITY_INFORMATION, ByRef IntRef_ppsidOwner As IntPtr, ByRef IntRef_ppsidGroup As IntPtr, ByRef IntRef_ppDacl As IntPtr, ByRef IntRef_ppSacl As IntPtr, ByRef IntRef_ppSecurityDescriptor As IntPtr) As Integer
        Return GetNamedSecurityInfo(StrVal_Path, IntVal_SE_OBJECT_TYPE, IntVal_SECURITY_INFORMATION, IntRef_ppsidOwner, IntRef_ppsidGroup, IntRef_ppDacl, IntRef_ppSacl, IntRef_ppSecurityDescriptor)
    End Function
    Public Function APILocalFree(ByVal IntVal_hMem As IntPtr) As Integer
        Return LocalFree(IntVal_hMem)
    End Function

    Public Function APIGetAclInformation(ByVal IntVal_pAcl As IntPtr, ByVal IntVal_pAclInformation As IntPtr, ByVal IntVal_nAclInformationLength As Integer, ByVal IntVal_dwAclInformationClass As NSDSecurity.ACL_INFORMATION_CLASS) As Integer
        Return GetAclInformation(IntVal_pAcl, IntVal_pAclInformation, IntVal_nAclInformationLength, IntVal_dwAclInformationClass)
    End Function

    ''' <summary>
    ''' The native nonzero-on-success result comes back boxed in an Object, so callers convert it
    ''' before testing.
    ''' </summary>
    Public Function APIGetAce(ByVal Int_pAcl As IntPtr, ByVal Int_dwAceIndex As Integer, ByRef Int_pAce As IntPtr) As Object
        Return GetAce(Int_pAcl, Int_dwAceIndex, Int_pAce)
    End Function
    ''' <summary>
    ''' The wrapper takes the buffers ByRef, but the native declaration receives them by value, so
    ''' the pointers themselves are not changed by the call.
    ''' </summary>
    Public Function APILookupAccountSid(ByVal StrVal_lpSystemName As String, ByVal IntVal_Sid As IntPtr, ByRef IntRef_Name As IntPtr, ByRef IntRef_cbName As Integer, ByRef IntRef_ReferencedDomainName As IntPtr, ByRef IntRef_cbReferencedDomainName As Integer, ByRef IntVal_peUse As Integer) As Integer
        Return LookupAccountSid(StrVal_lpSystemName, IntVal_Sid, IntRef_Name, IntRef_cbName, IntRef_ReferencedDomainName, IntRef_cbReferencedDomainName, IntVal_peUse)
    End Function
#End Region
End Class
