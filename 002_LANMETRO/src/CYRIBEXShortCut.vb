' Opens, reads and creates Windows shortcut files through the Wscript.Shell COM object, and
' resolves Windows Installer advertised shortcuts through msi.dll. Setting File loads an existing
' shortcut into ObjCls_Link, which FullPath, TargetFullPath and IconLocation then read; Name comes
' from the stored path once a shell object exists. CreateShortCut writes a new shortcut through
' ObjCls_ShortCut. Dispose releases the shell, link and shortcut COM references; the getters,
' CreateShortCut and Dispose swallow exceptions and report failure as Nothing or False.
Partial Public Class CYRIBEXFile
    Public Class CYRIBEXShortCut
        Implements System.IDisposable

        ''' <summary>
        ''' Buffer sizes for the msi.dll calls. 38 characters holds a GUID in braces, and one more
        ''' character is added where each buffer is created, to leave room for the terminating null.
        ''' </summary>
        Private Const IntCst_MaxFeatureLength As Integer = 38
        Private Const IntCst_MaxGuidLength As Integer = 38
        Private Const IntCst_MaxPathLength As Integer = 1024

        Private StrCls_File As String = Nothing
        Private ObjCls_Shell As Object = Nothing
        Private ObjCls_ShortCut As Object = Nothing
        Private ObjCls_Link As Object = Nothing
        Private Enum CYRIBEX_InstallStates As Integer
            INSTALLSTATE_NOTUSED = -7  ' component disabled
            INSTALLSTATE_BADCONFIG = -6  ' configuration data corrupt
            INSTALLSTATE_INCOMPLETE = -5  ' installation suspended or in progress
            INSTALLSTATE_SOURCEABSENT = -4  ' unable to resolve source absent
            INSTALLSTATE_MOREDATA = -3  'ret_value buffer is too small
            INSTALLSTATE_INVALIDARG = -2  ' invalid function argument
            INSTALLSTATE_UNKNOWN = -1  ' unrecognized component, product, or property
            INSTALLSTATE_BROKEN = 0  ' broken
            INSTALLSTATE_ADVERTISED = 1  ' advertised feature
            INSTALLSTATE_ABSENT = 2  ' uninstalled
            INSTALLSTATE_LOCAL = 3  ' installed on local drive
            INSTALLSTATE_SOURCE = 4  ' run from source
            INSTALLSTATE_DEFAULT = 5  ' use default, local cached or source
        End Enum
        ''' <summary>
        ''' Returns 0 when the file is an Installer advertised shortcut. The three buffers then
        ''' receive its product code, feature id and component code.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("msi.dll", EntryPoint:="MsiGetShortcutTarget", CharSet:=System.Runtime.InteropServices.CharSet.Auto)>
        Public Shared Function MsiGetShortcutTarget(ByVal targetFile As String, ByVal productCode As System.Text.StringBuilder, ByVal featureID As System.Text.StringBuilder, ByVal componentCode As System.Text.StringBuilder) As Integer
        End Function
        ''' <summary>
        ''' pcchBuf is in/out: the buffer size in characters on entry and the path length on return.
        ''' The return value is one of CYRIBEX_InstallStates.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("msi.dll", EntryPoint:="MsiGetComponentPath", CharSet:=System.Runtime.InteropServices.CharSet.Auto)>
        Public Shared Function MsiGetComponentPath(ByVal szProduct As String, ByVal szComponent As String, <System.Runtime.InteropServices.Out()> ByVal lpPathBuf As System.Text.StringBuilder, ByRef pcchBuf As UInt32) As Integer
        End Function

        Public Sub New()

        End Sub
        ''' <summary>
        ''' Each reference is fully released and its field set to Nothing. Passing True also forces
        ''' a garbage collection after each release.
        ''' </summary>
        Public Overridable Sub Dispose() Implements IDisposable.Dispose
            Try
                Me.Dispose_Com(Me.ObjCls_Shell, True)
                Me.Dispose_Com(Me.ObjCls_Link, True)
                Me.Dispose_Com(Me.ObjCls_ShortCut, True)
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' FinalReleaseComObject drops all runtime references to the COM object at once. Because
        ''' ObjRef_Obj is ByRef, the caller's field itself is cleared, so calling Dispose a second
        ''' time does nothing.
        ''' </summary>
        Private Sub Dispose_Com(ByRef ObjRef_Obj As Object, ByVal BlnVal_GC_Run As Boolean)
            Try
                If ObjRef_Obj IsNot Nothing Then
                    If System.Runtime.InteropServices.Marshal.IsComObject(ObjRef_Obj) Then
                        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(ObjRef_Obj)
                    End If
                    ObjRef_Obj = Nothing
                    If BlnVal_GC_Run = True Then
                        GC.Collect()
                    End If
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Setting a path that exists creates a new shell object and loads that shortcut into
        ''' ObjCls_Link. Setting a path that does not exist stores Nothing and leaves any earlier
        ''' shell and link objects as they were.
        ''' </summary>
        Public Property File() As String
            Set(value As String)
                Me.StrCls_File = value
                If System.IO.File.Exists(Me.StrCls_File) Then
                    Me.ObjCls_Shell = CreateObject("Wscript.Shell")
                    Me.ObjCls_Link = Me.ObjCls_Shell.CreateShortcut(Me.StrCls_File)
                Else
                    Me.StrCls_File = Nothing
                End If
            End Set
            Get
                Return Me.StrCls_File
            End Get
        End Property
        Public ReadOnly Property Name As String
            Get
                Dim StrRet_Name As String = Nothing
                Try
                    ' The name depends on the shell object, so it stays Nothing until File has
                    ' been set to an existing path or CreateShortCut has run.
                    If Me.ObjCls_Shell IsNot Nothing Then
                        StrRet_Name = System.IO.Path.GetFileNameWithoutExtension(Me.StrCls_File)
                    End If
                Catch ex As Exception

                End Try
                Return StrRet_Name
            End Get
        End Property
        Public ReadOnly Property FullPath As String
            Get
                Dim StrRet_FullPath As String = Nothing
                Try
                    If Me.ObjCls_Link IsNot Nothing Then
                        StrRet_FullPath = Me.ObjCls_Link.TargetPath
                    End If
                Catch ex As Exception

                End Try
                Return StrRet_FullPath
            End Get
        End Property
        Public ReadOnly Property TargetFullPath As String
            Get
                Dim StrRet_FullPath As String = Nothing
                Try
                    If Me.ObjCls_Link IsNot Nothing Then
                        ' Starts from the link's TargetPath, and replaces it only when the file is
                        ' an advertised shortcut whose component path can be resolved.
                        StrRet_FullPath = Me.ObjCls_Link.TargetPath

                        Try
                            Dim StbTmp_ProductCode As New System.Text.StringBuilder(IntCst_MaxGuidLength + 1)
                            Dim StbTmp_FeatureId As New System.Text.StringBuilder(IntCst_MaxFeatureLength + 1)
                            Dim StbTmp_ComponentCode As New System.Text.StringBuilder(IntCst_MaxGuidLength + 1)
                            ' A non-zero result means the file is not an advertised shortcut, so
                            ' the TargetPath value is kept.
                            If MsiGetShortcutTarget(Me.StrCls_File, StbTmp_ProductCode, StbTmp_FeatureId, StbTmp_ComponentCode) = 0 Then
                                Dim StbTmp_Path As New System.Text.StringBuilder(IntCst_MaxPathLength + 1)
                                ' On entry, pcchBuf carries the buffer size in characters: 1025,
                                ' which is 1024 path characters plus the null.
                                Dim UIntTmp_PathLength As UInt32 = IntCst_MaxPathLength + 1
                                ' Only states above 2 give a usable path: LOCAL (3), SOURCE (4)
                                ' and DEFAULT (5). Broken, advertised, absent and error states
                                ' keep the TargetPath value.
                                If 2 < MsiGetComponentPath(StbTmp_ProductCode.ToString(), StbTmp_ComponentCode.ToString(), StbTmp_Path, UIntTmp_PathLength) Then
                                    StrRet_FullPath = StbTmp_Path.ToString()
                                End If
                            End If
                        Catch ex2 As Exception

                        End Try
                    End If
                Catch ex As Exception

                End Try
                Return StrRet_FullPath
            End Get
        End Property
        Public ReadOnly Property IconLocation As String
            Get
                Dim StrRet_FullPath As String = Nothing
                Try
                    If Me.ObjCls_Link IsNot Nothing Then
                        StrRet_FullPath = Me.ObjCls_Link.IconLocation
                    End If
                Catch ex As Exception

                End Try
                Return StrRet_FullPath
            End Get
        End Property

        ''' <summary>
        ''' Writes a shortcut file at StrVal_Path with the given target and description, replacing
        ''' any earlier ObjCls_ShortCut reference. Returns True only after save() completes; a shell
        ''' object is created first if none exists.
        ''' </summary>
        Public Function CreateShortCut(ByVal StrVal_Path As String, Optional ByVal StrVal_TargetPath As String = "", Optional ByVal StrVal_Description As String = "") As Boolean
            Dim BlnRet_Result As Boolean = False
            Try
                If Me.ObjCls_Shell Is Nothing Then
                    Me.ObjCls_Shell = CreateObject("Wscript.Shell")
                End If
                If Me.ObjCls_ShortCut IsNot Nothing Then
                    Me.ObjCls_ShortCut = Nothing
                End If
                Me.ObjCls_ShortCut = Me.ObjCls_Shell.createShortcut(StrVal_Path)
                Me.ObjCls_ShortCut.Description = StrVal_Description
                Me.ObjCls_ShortCut.TargetPath = StrVal_TargetPath
                Me.ObjCls_ShortCut.save()
                BlnRet_Result = True
            Catch ex As Exception

            End Try
            Return BlnRet_Result
        End Function
    End Class
End Class
