' Declares the Windows shell, image-list and resource interop used to obtain file and folder
' icons, display names and type names, along with the enums and delegates shared by the partial
' CYRIBEXFile class. The nested CYRIBEXFileFolderIcon holds the results: a managed Icon, a raw
' icon handle and two strings, which Dispose releases or clears. Its MyEnumResNameProc callback
' walks a module's resource names through EnumResourceNames, with a CYRIBEX_ExtractIconData passed
' by GCHandle. It stops at the zero-based position held in Index and records whether that resource
' is named by integer ID or by string. That record is what the two FindResource overloads need to
' look the resource up by ID or by name.
Option Strict On
Option Explicit On
Option Infer Off

Partial Public Class CYRIBEXFile
    Implements IDisposable

    ''' <summary>
    ''' Owns one managed Icon plus cached name strings; call Dispose when done so the Icon's native
    ''' resources are released promptly rather than at finalization.
    ''' </summary>
    Public Class CYRIBEXFileFolderIcon
        Implements IDisposable
        Private Declare Function API_DestroyIcon Lib "user32.dll" Alias "DestroyIcon" (ByVal hIcon As IntPtr) As Integer

        ''' <summary>
        ''' Overload taking the path as a String, for asking about a file-system path; the
        ''' SHFILEINFO is filled in place, so cbFileInfo must be the marshaled size of that
        ''' structure.
        ''' </summary>
        Private Declare Function SHGetFileInfo Lib "shell32.dll" Alias "SHGetFileInfo" (ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As UInt32, ByVal uFlags As UInt32) As IntPtr
        ''' <summary>
        ''' Same entry point with the path as an IntPtr, for when uFlags includes the PIDL flag and
        ''' the first argument is an item ID list rather than text.
        ''' </summary>
        Private Declare Function SHGetFileInfoIntPath Lib "shell32.dll" Alias "SHGetFileInfo" (ByVal pszPath As IntPtr, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Integer, ByVal uFlags As Integer) As IntPtr
        ''' <summary>
        ''' Returns the system image list as the COM IImageList declared below; riid must carry that
        ''' interface's GUID or ppv will not match the declared type.
        ''' </summary>
        Private Declare Function SHGetImageList Lib "shell32.dll" (iImageList As Integer, ByRef riid As Guid, ByRef ppv As IImageList) As Integer
        Private Declare Function ExtractIconEx Lib "shell32.dll" Alias "ExtractIconExA" (ByVal lpszFile As String, ByVal nIconIndex As Int32, ByRef phiconLarge As IntPtr, ByRef phiconSmall As IntPtr, ByVal nIcons As Int32) As Int32
        ''' <summary>
        ''' Produces a new icon handle from an image list by index, which the caller must release
        ''' with DestroyIcon.
        ''' </summary>
        Private Declare Function ImageList_GetIcon Lib "comctl32.dll" (ByVal himl As IntPtr, ByVal i As Integer, ByVal flags As Integer) As IntPtr
        Private Declare Function GetDesktopWindow Lib "user32" () As Integer

        ''' <summary>
        ''' COM binds these methods by vtable position, not by name, so the declaration order must
        ''' match the native interface exactly; adding, removing or reordering a line shifts every
        ''' later slot and calls the wrong native method.
        ''' </summary>
        <Runtime.InteropServices.ComImport(),
         Runtime.InteropServices.Guid("46EB5926-582E-4017-9FDF-E8998DAA0950"),
         Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)>
        Private Interface IImageList
            ''' <summary>
            ''' PreserveSig on every member returns the raw HRESULT as Integer instead of throwing,
            ''' so callers must test the result (0 means success) themselves.
            ''' </summary>
            <Runtime.InteropServices.PreserveSig()> Function Add(hbmImage As IntPtr, hbmMask As IntPtr, ByRef pi As Integer) As Integer
            <Runtime.InteropServices.PreserveSig()> Function ReplaceIcon(ByVal i As Integer, ByVal hicon As IntPtr, ByRef pi As Integer) As Integer
            <Runtime.InteropServices.PreserveSig()> Function SetOverlayImage(ByVal iImage As Integer, ByVal iOverlay As Integer) As Integer
            <Runtime.InteropServices.PreserveSig()> Function Replace(ByVal i As Integer, hbmImage As IntPtr, hbmMask As IntPtr) As Integer
            <Runtime.InteropServices.PreserveSig()> Function AddMasked(hbmImage As IntPtr, ByVal crMask As Integer, ByRef pi As Integer) As Integer
            <Runtime.InteropServices.PreserveSig()> Function Draw(ByRef pimldp As IMAGELISTDRAWPARAMS) As Integer
            <Runtime.InteropServices.PreserveSig()> Function Draw(ByVal i As Integer) As Integer
            ''' <summary>
            ''' Fills picon with a new icon handle for image i; as with ImageList_GetIcon, the
            ''' handle belongs to the caller.
            ''' </summary>
            <Runtime.InteropServices.PreserveSig()> Function GetIcon(ByVal i As Integer, ByVal flags As Integer, ByRef picon As IntPtr) As Integer
            <Runtime.InteropServices.PreserveSig()> Function GetImageInfo(ByVal i As Integer, ByRef pImageInfo As IMAGEINFO) As Integer
            <Runtime.InteropServices.PreserveSig()> Function Copy(ByVal iDst As Integer, punkSrc As IImageList, ByVal iSrc As Integer, ByVal uFlags As Integer) As Integer
            <Runtime.InteropServices.PreserveSig()> Function Merge(ByVal i1 As Integer, punk2 As IImageList, ByVal i2 As Integer, ByVal dx As Integer, ByVal dy As Integer, ByRef riid As Guid, ByRef ppv As IntPtr) As Integer
            <Runtime.InteropServices.PreserveSig()> Function Clone(ByRef riid As Guid, ByRef ppv As IntPtr) As Integer
            <Runtime.InteropServices.PreserveSig()> Function Clone(ByVal i As Integer, ByRef prc As Rect) As Integer
            <Runtime.InteropServices.PreserveSig()> Function GetIconSize(ByRef cx As Integer, ByRef cy As Integer) As Integer
            <Runtime.InteropServices.PreserveSig()> Function SetIconSize(ByVal cx As Integer, ByVal cy As Integer) As Integer

            <Runtime.InteropServices.PreserveSig()> Function GetImageCount(ByRef pi As Integer) As Integer
            <Runtime.InteropServices.PreserveSig()> Function SetImageCount(ByVal uNewCount As Integer) As Integer
            <Runtime.InteropServices.PreserveSig()> Function SetBkColor(ByVal uNewCount As Integer, ByRef pclr As Integer) As Integer
            <Runtime.InteropServices.PreserveSig()> Function GetBkColor(ByRef pclr As Integer) As Integer
            <Runtime.InteropServices.PreserveSig()> Function BeginDrag(ByVal iTrack As Integer, ByVal dxHotspot As Integer, ByVal dyHotspot As Integer) As Integer
            <Runtime.InteropServices.PreserveSig()> Function EndDrag() As Integer
            <Runtime.InteropServices.PreserveSig()> Function DragEnter(hwndLock As IntPtr, ByVal x As Integer, ByVal y As Integer) As Integer
            <Runtime.InteropServices.PreserveSig()> Function DragLeave(hwndLock As IntPtr) As Integer
            <Runtime.InteropServices.PreserveSig()> Function DragMove(ByVal x As Integer, ByVal y As Integer) As Integer
            <Runtime.InteropServices.PreserveSig()> Function SetDragCursorImage(ByRef punkx As IImageList, ByVal iDrag As Integer, ByVal dxHotspot As Integer, ByVal dyHotspot As Integer) As Integer
            <Runtime.InteropServices.PreserveSig()> Function DragShowNolock(ByVal fShow As Integer) As Integer
            <Runtime.InteropServices.PreserveSig()> Function GetDragImage(ByRef ppt As Point, ByRef pptHotspot As Point, ByRef riid As Guid, ByRef ppv As IntPtr) As Integer
            <Runtime.InteropServices.PreserveSig()> Function GetItemFlags(ByVal i As Integer, ByRef dwFlags As Integer) As Integer
            <Runtime.InteropServices.PreserveSig()> Function GetOverlayImage(ByVal iOverlay As Integer, ByRef piIndex As Integer) As Integer
        End Interface


        Private Const MAX_PATH As Integer = 260


        ''' <summary>
        ''' Yields a PIDL in ppidl that is allocated by the shell and must be released with
        ''' CoTaskMemFree once used, for example as the IntPtr path for SHGetFileInfoIntPath.
        ''' </summary>
        Private Declare Function SHGetSpecialFolderLocation Lib "shell32.dll" (ByVal hwndOwner As Integer, ByVal nFolder As Integer, ByRef ppidl As IntPtr) As Integer
        Private Declare Function CoTaskMemFree Lib "ole32.dll" (ByVal pv As IntPtr) As Integer
        Private Declare Function GetShellFolderPath Lib "NSDFFG.dll" (ByVal lFolder As Integer, ByRef sFolder As SPFOLDERNAME) As Integer
        ''' <summary>
        ''' With LOAD_LIBRARY_AS_DATAFILE the module is mapped only so its resources can be read,
        ''' without running its code; the handle must be returned with FreeLibrary.
        ''' </summary>
        Private Declare Function LoadLibraryEx Lib "kernel32.dll" Alias "LoadLibraryExA" (ByVal lpLibFileName As String, ByVal hFile As IntPtr, ByVal dwFlags As Integer) As IntPtr
        Private Declare Function FreeLibrary Lib "kernel32.dll" (ByVal hModule As IntPtr) As Boolean
        ''' <summary>
        ''' Calls lpEnumFunc once per resource name of type lpszType until the callback returns
        ''' False; lpszType is passed as an IntPtr so a CYRIBEX_RT value can be given as an integer
        ''' resource type.
        ''' </summary>
        Private Declare Function EnumResourceNames Lib "kernel32.dll" Alias "EnumResourceNamesA" (ByVal hModule As IntPtr, lpszType As IntPtr, ByVal lpEnumFunc As EnumResNameProc, ByVal lParam As IntPtr) As Boolean
        ''' <summary>
        ''' Overload for resources identified by an integer ID passed as a pointer value, matching
        ''' CYRIBEX_ExtractIconData.IsID = True.
        ''' </summary>
        Private Declare Function FindResource Lib "kernel32.dll" Alias "FindResourceA" (ByVal hModule As IntPtr, ByVal lpName As IntPtr, ByVal lpType As IntPtr) As IntPtr
        ''' <summary>
        ''' Overload for resources identified by a string name, matching
        ''' CYRIBEX_ExtractIconData.Name.
        ''' </summary>
        Private Declare Function FindResource Lib "kernel32.dll" Alias "FindResourceA" (ByVal hModule As IntPtr, ByVal lpName As System.String, ByVal lpType As IntPtr) As IntPtr
        ''' <summary>
        ''' LoadResource, LockResource and SizeofResource are used in that order: load by the
        ''' FindResource handle, lock to get a pointer to the bytes, and size to know how many bytes
        ''' are valid.
        ''' </summary>
        Private Declare Function LoadResource Lib "kernel32.dll" (ByVal hModule As IntPtr, ByVal hResInfo As IntPtr) As IntPtr
        Private Declare Function LockResource Lib "kernel32.dll" (ByVal hResData As IntPtr) As IntPtr
        Private Declare Function SizeofResource Lib "kernel32.dll" Alias "SizeofResource" (ByVal hModule As IntPtr, ByVal hResInfo As IntPtr) As Integer
        ''' <summary>
        ''' Given a locked group-icon directory, returns the resource ID of the entry that best fits
        ''' cxDesired by cyDesired; Flags takes LR_ values such as LR_DEFAULTCOLOR.
        ''' </summary>
        Private Declare Function LookupIconIdFromDirectoryEx Lib "user32.dll" (ByVal pResBits As IntPtr, ByVal fIcon As Integer, ByVal cxDesired As Integer, ByVal cyDesired As Integer, ByVal Flags As Integer) As Integer
        ''' <summary>
        ''' Builds an icon handle from the bytes of one icon image; the returned handle needs
        ''' DestroyIcon when no longer used.
        ''' </summary>
        Private Declare Function CreateIconFromResource Lib "user32.dll" (ByVal pResBits As IntPtr, ByVal dwResSize As Integer, ByVal fIcon As Integer, ByVal dwVer As Integer) As IntPtr

        ''' <summary>
        ''' Flag values for the dwFlags argument of LoadLibraryEx; they may be combined with Or.
        ''' </summary>
        Private Const DONT_RESOLVE_DLL_REFERENCES As Integer = 1
        Private Const LOAD_LIBRARY_AS_DATAFILE As Integer = 2
        Private Const LOAD_WITH_ALTERED_SEARCH_PATH As Integer = 8
        Private Const LOAD_IGNORE_CODE_AUTHZ_LEVEL As Integer = 16

        Private Const LR_DEFAULTCOLOR As Integer = 0
        Private Const LR_MONOCHROME As Integer = 1

        ''' <summary>
        ''' Structure fields are laid out sequentially in declaration order, so the placeholder
        ''' Unused fields must stay to keep rcImage at its native offset.
        ''' </summary>
        Private Structure IMAGEINFO
            Dim hbmImage As IntPtr
            Dim hbmMask As IntPtr
            Dim Unused1 As Integer
            Dim Unused2 As Integer
            Dim rcImage As Rect
        End Structure

        ''' <summary>
        ''' cbSize must be set to the marshaled size of this structure before it is passed to
        ''' IImageList.Draw.
        ''' </summary>
        Private Structure IMAGELISTDRAWPARAMS
            Dim cbSize As Integer
            Dim himl As IntPtr
            Dim i As Integer
            Dim hdcDst As IntPtr
            Dim x As Integer
            Dim y As Integer
            Dim cx As Integer
            Dim cy As Integer
            Dim xBitmap As Integer
            Dim yBitmap As Integer
            Dim rgbBk As Integer
            Dim rgbFg As Integer
            Dim fStyle As UInt32
            Dim dwRop As Integer
            Dim fState As Integer
            Dim Frame As Integer
            Dim crEffect As Integer
        End Structure

        ''' <summary>
        ''' Fixed in-line buffer of FullPathLength (260) characters, sized to match the native
        ''' structure it is marshaled into.
        ''' </summary>
        Private Structure SPFOLDERNAME
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=CYRIBEX_MAX_PATH.FullPathLength)>
            Public szFolderName As String
        End Structure

        ''' <summary>
        ''' Shared state between a resource-enumeration caller and MyEnumResNameProc: Index is the
        ''' zero-based position wanted, and NowPos counts names already passed. On a match Found is
        ''' set, and IsID decides whether ID or Name holds the result.
        ''' </summary>
        Public Class CYRIBEX_ExtractIconData
            Public Index As Integer = 0
            Public NowPos As Integer = 0
            Public Found As Boolean = False
            Public IsID As Boolean = False
            Public ID As UInt32 = 0
            Public Name As String = Nothing
        End Class

        ''' <summary>
        ''' The two strings are marshaled as fixed in-line buffers of 260 and 80 characters, so this
        ''' layout must match the native SHFILEINFO exactly; shell output longer than a buffer is
        ''' truncated to it.
        ''' </summary>
        Private Structure SHFILEINFO
            Public hIcon As IntPtr  ' : the handle to the icon that represents the file
            Public iIcon As Integer  ' : the index of the icon image within the system image list
            Public dwAttributes As Integer ' : SFGAO_ flags
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=CYRIBEX_MAX_PATH.FullPathLength)>
            Public szDisplayName As String
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=80)>
            Public szTypeName As String
        End Structure

        Private Structure Rect
            Dim left As Integer
            Dim top As Integer
            Dim right As Integer
            Dim bottom As Integer
        End Structure

        ''' <summary>
        ''' Mirrors the shell's file-info flags and is combined with Or for uFlags; LARGEICON is 0,
        ''' so a large icon is what comes back whenever SMALLICON is not included.
        ''' </summary>
        Public Enum CYRIBEX_SHGFI As Integer
            ICON = &H100
            LARGEICON = 0
            SMALLICON = &H1
            OPENICON = &H2
            SHELLICONSIZE = &H4
            PIDL = &H8
            USEFILEATTRIBUTES = &H10
            TYPENAME = &H400
            DISPLAYNAME = &H200
            ATTRIBUTES = &H800
            ICONLOCATION = &H1000
            EXETYPE = &H2000
            SYSICONINDEX = &H4000
            LINKOVERLAY = &H8000
            SELECTED = &H10000
        End Enum

        ''' <summary>
        ''' Draw and icon flags for the image list; SELECTED and FOCUS share the value 4, so they
        ''' are the same bit and cannot be told apart once combined.
        ''' </summary>
        Public Enum CYRIBEX_ILD As Integer
            NORMAL = &H0
            TRANSPARENT = &H1
            IMAGE = &H20
            BLEND25 = &H2
            SELECTED = &H4
            MASK = &H10

            ROP = &H40
            OVERLAYMASK = &HF00
            FOCUS = &H4
        End Enum

        ''' <summary>
        ''' Special-folder IDs for the nFolder argument of SHGetSpecialFolderLocation; values are
        ''' not contiguous (for example 15 and 35 are absent), so do not iterate over a numeric
        ''' range.
        ''' </summary>
        Public Enum CYRIBEX_CSIDL As Integer
            DESKTOP = 0
            INTERNET = 1
            PROGRAMS = 2
            CONTROLS = 3
            PRINTERS = 4
            PERSONAL = 5
            FAVORITES = 6
            STARTUP = 7
            RECENT = 8
            SENDTO = 9
            BITBUCKET = 10
            STARTMENU = 11
            MYDOCUMENTS = 12
            MYMUSIC = 13
            MYVIDEO = 14
            DESKTOPDIRECTORY = 16
            DRIVES = 17
            NETWORK = 18
            NETHOOD = 19
            FONTS = 20
            TEMPLATES = 21
            COMMON_STARTMENU = 22
            COMMON_PROGRAMS = 23
            COMMON_STARTUP = 24
            COMMON_DESKTOPDIRECTORY = 25
            APPDATA = 26
            PRINTHOOD = 27
            LOCAL_APPDATA = 28
            ALTSTARTUP = 29
            COMMON_ALTSTARTUP = 30
            COMMON_FAVORITES = 31
            INTERNET_CACHE = 32
            COOKIES = 33
            HISTORY = 34
            WINDOWS = 36
            SYSTEM = 37
            PROGRAM_FILES = 38
            MYPICTURES = 39
            PROFILE = 40
            ADMINTOOLS = 48
            CONNECTIONS = 49
        End Enum

        ''' <summary>
        ''' Resource type IDs passed as integer pointers to EnumResourceNames and FindResource; a
        ''' RT_GROUP_ICON entry is the directory from which LookupIconIdFromDirectoryEx picks an
        ''' individual RT_ICON.
        ''' </summary>
        Public Enum CYRIBEX_RT As Integer
            RT_CURSOR = 1
            RT_BITMAP = 2
            RT_ICON = 3
            RT_MENU = 4
            RT_DIALOG = 5
            RT_STRING = 6
            RT_FONTDIR = 7
            RT_FONT = 8
            RT_ACCELERATOR = 9
            RT_RCDATA = 10
            RT_MESSAGETABLE = 11
            RT_GROUP_CURSOR = 12
            RT_GROUP_ICON = 14
            RT_VERSION = 16
            RT_DLGINCLUDE = 17
            RT_PLUGPLAY = 19
            RT_VXD = 20
            RT_ANICURSOR = 21
            RT_ANIICON = 22
            RT_HTML = 23
            RT_MANIFEST = 24
        End Enum

        ''' <summary>
        ''' The signature must match the native enumeration callback; the delegate instance must
        ''' remain referenced until EnumResourceNames returns, or it may be collected while native
        ''' code still calls it.
        ''' </summary>
        Private Delegate Function EnumResNameProc(hInst As IntPtr, lpszType As IntPtr, lpszName As IntPtr, lParam As IntPtr) As Boolean

        ''' <summary>
        ''' Only this Icon is released by Dispose_Icon; the strings are merely cleared in Dispose.
        ''' </summary>
        Private Cls_myIcon As System.Drawing.Icon = Nothing
        Private StrCls_myTypeName As String = Nothing
        Private StrCls_myDisplayName As String = Nothing
        Private IntCls_MyhIcon As IntPtr = IntPtr.Zero

        Public Sub New()
        End Sub
        ''' <summary>
        ''' Every failure is swallowed so Dispose never throws, and repeat calls are harmless
        ''' because Dispose_Icon sets the Icon to Nothing after disposing it.
        ''' </summary>
        Public Overridable Sub Dispose() Implements IDisposable.Dispose
            Try
                Me.Dispose_Icon()
                StrCls_myDisplayName = Nothing
                StrCls_myTypeName = Nothing
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Setting the field to Nothing after Dispose makes a second call skip the Icon rather than
        ''' dispose it again.
        ''' </summary>
        Private Sub Dispose_Icon()
            Try
                If (Me.Cls_myIcon Is Nothing) = False Then
                    Me.Cls_myIcon.Dispose()
                    Me.Cls_myIcon = Nothing
                End If
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Returns the stored handle as is; it is IntPtr.Zero until the field is assigned.
        ''' </summary>
        Public ReadOnly Property GethIcon As IntPtr
            Get
                Return Me.IntCls_MyhIcon
            End Get
        End Property
        Public ReadOnly Property GetDisplayName As String
            Get
                Return Me.StrCls_myDisplayName
            End Get
        End Property
        Public ReadOnly Property GetTypeName As String
            Get
                Return Me.StrCls_myTypeName
            End Get
        End Property

        ''' <summary>
        ''' Returning True continues the enumeration and False stops it. If the target is at Index
        ''' 2, the calls at NowPos 0 and 1 increment the counter and return True, and the third call
        ''' matches and returns False. Any exception is swallowed and the enumeration continues.
        ''' </summary>
        Private Function MyEnumResNameProc(hInst As IntPtr, lpszType As IntPtr, lpszName As IntPtr, lParam As IntPtr) As Boolean
            Dim sName As String = Nothing
            Try
                ' lParam must be a GCHandle to a CYRIBEX_ExtractIconData, and the caller must
                ' keep it allocated until EnumResourceNames returns.
                Dim hEnumData As Runtime.InteropServices.GCHandle = runtime.interopservices.GCHandle.FromIntPtr(lParam)
                Dim EnumData As CYRIBEX_ExtractIconData = Nothing
                EnumData = CType(hEnumData.Target, CYRIBEX_ExtractIconData)

                ' Comparing before incrementing makes Index zero-based: Index 0 matches on the
                ' very first callback.
                If EnumData.NowPos = EnumData.Index Then
                    EnumData.Found = True
                    ' A resource name whose value has no bits above the low 16 is an integer ID
                    ' rather than a string pointer; for example, a value of 123 gives 123 And Not
                    ' &HFFFF = 0, so IsID is True and ID becomes 123.
                    EnumData.IsID = (lpszName.ToInt32 And Not &HFFFF) = 0
                    If EnumData.IsID = False Then
                        ' The name pointer is only valid during the callback, so the text is
                        ' copied into a managed string here rather than the pointer being kept.
                        sName = Runtime.InteropServices.Marshal.PtrToStringAnsi(lpszName)
                        EnumData.Name = sName
                    Else
                        EnumData.ID = CType(lpszName.ToInt32 And &HFFFF, UInt32)
                    End If
                    ' Stopping here leaves NowPos equal to Index, so after the enumeration the
                    ' counter still shows where the match was found.
                    Return False
                End If
                EnumData.NowPos += 1
            Catch ex As Exception
            End Try
            ' Reached both after a non-matching name and after a caught exception, so enumeration
            ' continues in either case; Found stays False when no name reached Index.
            Return True
        End Function

    End Class

    Public Delegate Sub FileComparerEventHandler(ByVal sender As Object, ByVal e As CYRIBEXFileComparerEventArgs)
    Public Delegate Sub FileFolderCountEventHandler(ByVal sender As Object, ByVal e As CYRIBEXFileFolderCountEventArgs)
    Public Delegate Sub FileListEventHandler(ByVal sender As Object, ByVal e As CYRIBEXFileFolderListEventArgs)
    ''' <summary>
    ''' GetFileListAll and GetFolderListAll share one signature, taking a FILE_GET_INFO and a path
    ''' and returning a Boolean.
    ''' </summary>
    Public Delegate Function GetFileListAll(ByVal ClsVal_FileGetInfo As FILE_GET_INFO, ByVal StrVal_Path As String) As Boolean
    Public Delegate Function GetFolderListAll(ByVal ClsVal_FileGetInfo As FILE_GET_INFO, ByVal StrVal_Path As String) As Boolean

    ''' <summary>
    ''' Four distinct BOM modes numbered 0 to 3.
    ''' </summary>
    Public Enum CYRIBEX_BOM_Style As Integer
        Set_BOM = 0
        NotSet_BOM = 1
        CheckAndSet_BOM = 2
        CheckAndNewSet_BOM = 3
    End Enum

    Public Enum CYRIBEX_DISPCONTROL_COUNT_INFO_STYLE As Integer
        FileCountBeforeName = 1
    End Enum

    ''' <summary>
    ''' Numbered 0 to 3 with no gaps.
    ''' </summary>
    Public Enum CYRIBEX_DISPCONTROL_FILECOUNT_STYLE As Integer
        CopyFileCount = 0
        ErrFileCount = 1
        SkipFileCount = 2
        AllFileCount = 3
    End Enum

    ''' <summary>
    ''' Values 0 to 6 follow the Windows drive-type codes in the same order, so a native drive-type
    ''' result can be cast straight to this enum.
    ''' </summary>
    Public Enum CYRIBEX_DRIVE_TYPE As Integer
        Unknown = 0
        NoRootDirectory = 1
        Removable = 2
        Fixed = 3
        Network = 4
        CDRom = 5
        Ram = 6
    End Enum

    Public Enum CYRIBEX_DispControl_ControlKind As Integer
        NotSelect = 0
        SelectCopyFile = 1
        SelectCopyFolder = 2
        Label = 3
        TextBox = 4
        ProgressBar = 5
        SplitProgressBar = 6
        ProgressControl = 7
        CopyFolderChack = 8
        CYRIBEXForm_FileCopy_Label = 9
        CYRIBEXForm_FileCopy_Progress = 10
    End Enum

    Public Enum CYRIBEX_DispControl_Style As Integer
        ProgressBar = 0
        ChangeText = 1
        NotControl = 2
    End Enum

    ''' <summary>
    ''' Base styles fall in separate bands (1–4, 31–34, 61–65), all below 1000. Adding Plus_Kanma
    ''' and/or Plus_UnitChange therefore gives distinct sums, for example 34 + 1000 + 10000 = 11034,
    ''' from which the base 34 can still be recovered.
    ''' </summary>
    Public Enum CYRIBEX_DispControl_TextStyle As Integer
        CopyFile_NotText = 0
        CopyFile_SourceSizeAndCopySize = 1
        CopyFile_SourceSize = 2
        CopyFile_CopySize = 3
        CopyFile_Parsent = 4
        FolderSize_FileCount = 31
        FolderSize_FolderCount = 32
        FolderSize_FolderSize = 33
        FolderSize_FileCountAndFolderCount = 34
        CopyFolder_FileCountAndAllFileCount = 61
        CopyFolder_FileCount = 62
        CopyFolder_AllFileCount = 63
        CopyFolder_Parsent = 64
        CopyFolder_SelectFileCount = 65
        Plus_Kanma = 1000
        Plus_UnitChange = 10000
    End Enum

    ''' <summary>
    ''' STYLE_NOERROR is -1, so a test for "no error" must compare with that value and not with 0,
    ''' which is STYLE_COPYSTART.
    ''' </summary>
    Public Enum CYRIBEX_FILECOPY_ERROR_STYLE As Integer
        STYLE_NOERROR = -1
        STYLE_COPYSTART = 0
        STYLE_NOTCOPY = 1
    End Enum

    ''' <summary>
    ''' UnKnown and NotSort are both 0, so they are the same value and a comparison cannot
    ''' distinguish them.
    ''' </summary>
    Public Enum CYRIBEX_FileList_Sort_Style As Integer
        UnKnown = 0
        NotSort = 0
        SortOn = 1
        LastSort = 2
    End Enum

    Public Enum CYRIBEX_File_Folder_Style As Integer
        Style_UnKnown = 0
        Style_File = 1
        Style_Folder = 2
    End Enum

    Public Enum CYRIBEX_File_Run_Style As Integer
        NotRunning = 0
        Running = 1
        [Stop] = 2
    End Enum

    ''' <summary>FILE_GET_INFO.Int_SearchPatternStyle (0:指定なし 1:指定1つ 2:指定複数)</summary>
    Public Enum CYRIBEX_FILE_SEARCH_PATTERN_STYLE As Integer
        UnKnown = 0
        Wc_Or = 2
    End Enum

    ''' <summary>NSDFILE_GET_INFO_2.Int_SearchPatternStyle (0:指定なし 1:指定1つ 2:指定複数)</summary>
    Public Enum CYRIBEX_FILE_GET_INFO_SEARCH_PATTERN_STYLE As Integer
        SimpleHitiAster = 0
        WildCard = 2
    End Enum

    ''' <summary>抽出区分(ファイルサイズ) [1:指定ファイルサイズ以下 4:指定ファイルサイズ以上]</summary>
    Public Enum CYRIBEX_FILE_INFO_SELECT_STYLE As Integer
        NOT_INSIDE = 1
        NOT_OVER = 4
    End Enum

    ''' <summary>詳細取得(ファイル日付) [1:更新日付 2:作成日付]</summary>
    Public Enum FILE_INFO_GET_DATE_KIND As Integer
        LastWriteTime = 1
        CreationTime = 2
    End Enum

    ''' <summary>検索(ファイル日付) [2:ｎ月前まで 3:ｎ日前まで 11:FROM~TO]</summary>
    Public Enum FILE_INFO_GET_DATE_SELECT_STYLE As Integer
        MonthBefore = 2
        DayBefore = 3
        DayBefore_DayEnd = 11
    End Enum

    ''' <summary>
    ''' As with the file-list sort style, UnKnown and NotSort share the value 0.
    ''' </summary>
    Public Enum CYRIBEX_FolderList_Sort_Style As Integer
        UnKnown = 0
        NotSort = 0
        SortOn = 1
        LastSort = 2
    End Enum

    ''' <summary>
    ''' FullPathLength (260) equals MAX_PATH and sizes the fixed string buffers in SHFILEINFO and
    ''' SPFOLDERNAME; changing it changes those marshaled layouts.
    ''' </summary>
    Public Enum CYRIBEX_MAX_PATH As Integer
        FullPathLength = 260
        FolderPathLength = 248
    End Enum

    Public Delegate Sub SetControlGetFolderSizeHandler()
End Class
