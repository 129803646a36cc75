Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Text

Friend Module Win32

#Region "Security Interop"
    ''' <summary>
    ''' Attribute value that marks a privilege as enabled in a LUID_AND_ATTRIBUTES entry.
    ''' </summary>
    Private Const SE_PRIVILEGE_ENABLED As Integer = 2
    ''' <summary>
    ''' Access-right bits for OpenProcessToken; TOKEN_ADJUST_PRIVILEGES Or TOKEN_QUERY gives 32 Or 8
    ''' = 40.
    ''' </summary>
    Private Const TOKEN_QUERY As Integer = 8
    Private Const TOKEN_ADJUST_PRIVILEGES As Integer = 32
    ''' <summary>
    ''' Privilege name in the form LookupPrivilegeValue takes to return the matching LUID.
    ''' </summary>
    Private Const SE_SHUTDOWN_NAME As String = "SeShutdownPrivilege"

    ' <summary>Gets the access token for the current process</summary>
    <DllImport("kernel32.dll", ExactSpelling:=True)>
    Private Function GetCurrentProcess() As IntPtr
    End Function

    <DllImport("kernel32.dll", SetLastError:=True)>
    Private Function CloseHandle(ByVal hObject As IntPtr) As Boolean
    End Function

    ' <summary>Retreives the access token associated with the specified process</summary>
    ' <param name="phtok">The access token returned by the `OpenProcessToken` function</param>
    ' <remarks>Found here: http://msdn.microsoft.com/en-us/library/ms724228(VS.85).aspx</remarks>
    <DllImport("advapi32.dll", SetLastError:=True)>
    Private Function OpenProcessToken(ByVal h As IntPtr, ByVal acc As Integer, ByRef phtok As IntPtr) As Boolean
    End Function

    ' <summary>Retrieves the locally unique identifier (LUID) used on a specified system to locally represent the specified privilege name</summary>
    ' <return>If the function succeeds, the function returns nonzero. If the function fails, it returns zero. To get extended error information, call `GetLastError`.</return>
    ' <remarks>If the local system is part of a network, `LookupPrivilegeValue` only uses the Domain Controller if the privilege value on the local system does not exist.</remarks>
    <DllImport("advapi32.dll", SetLastError:=True)>
    Private Function LookupPrivilegeValue(ByVal host As String, ByVal name As String, ByRef pluid As Long) As Boolean
    End Function

    ' <summary>
    ' Enables or disables privileges in a specified access token.
    ' Enabling or disabling privileges in an access token requires TOKEN_ADJUST_PRIVILEGES access.
    ' </summary>
    ' <param name="htok">A handle to the access token that contains the privileges to be modified</param>
    ' <param name="disall">
    ' Specifies whether the function disables all of the token's privileges. 
    ' Disabling all privileges can be done by specifying `True` for this parameter.
    ' </param>
    ' <param name="newst">
    ' A sequence of ``LUID_AND_ATTRIBUTES`` structures, 
    ' each of which contains the identifier of a privilege and the attributes for that privilege. 
    ' If `disall` is False, the function enables, disables, or removes these privileges for the token. 
    ' </param>
    ' <param name="len">
    ' Specifies the size, in bytes, of the buffer pointed to by the NewState parameter. 
    ' If the PreviousState parameter is NULL, this parameter can be zero.
    ' </param>
    ' <param name="prev">
    ' A pointer to a buffer that the function fills with a sequence of ``LUID_AND_ATTRIBUTES`` structures that represent 
    ' the privileges that were changed by the function. If the NewState parameter is NULL, this parameter can be NULL.
    ' </param>
    ' <param name="relen">
    ' A pointer to a variable that receives the required size, in bytes, of the buffer pointed to by the PreviousState parameter. 
    ' This parameter can be NULL if PreviousState is NULL.
    ' </param>
    ' <remarks>
    ' The AdjustTokenPrivileges function fails to change a privilege if it is not present in the token. 
    ' Therefore, to remove a privilege from one user and add the privilege to another user, 
    ' use AdjustTokenPrivileges to remove the privilege from the first user, 
    ' and then use LsaAddAccountRights to add the privilege to the second user.
    ' 
    ' Windows XP:  To enable or disable a privilege, enable or disable all types. 
    ' An error occurs if the privilege was not granted as a the type You attempt to enable or disable.
    ' 
    ' To determine whether the token has a privilege, use the PrivilegeCheck function. 
    ' To retrieve a token's privileges, use the GetTokenInformation function.
    ' </remarks>
    <DllImport("advapi32.dll", ExactSpelling:=True, SetLastError:=True)>
    Private Function AdjustTokenPrivileges(ByVal htok As IntPtr, ByVal disall As Boolean, ByRef newst As LUID, ByVal len As Integer, ByVal prev As IntPtr, ByVal relen As IntPtr) As Boolean
    End Function

    ' <summary>
    ' Retrieves a specified type of information about an access token. 
    ' The calling process must have appropriate access rights to obtain the information.
    ' </summary>
    ' <param name="TokenHandle">A handle to an access token from which information is retrieved.</param>
    ' <param name="TOKEN_INFORMATION_CLASS">Specifies a value from the TOKEN_INFORMATION_CLASS enumerated type to identify the type of information the function retrieves.</param>
    ' <param name="TokenInformation">
    ' A pointer to a buffer the function fills with the requested information. 
    ' The structure put into this buffer depends upon the type of information specified by the TOKEN_INFORMATION_CLASS parameter.
    ' </param>
    ' <param name="TokenInformationLength">
    ' Bytes, the length of the buffer pointed to by TokenInformation. 
    ' If TokenInformation is NULL, this parameter must be zero.
    ' </param>
    ' <param name="ReturnLength">
    ' A pointer to a variable that receives the number of bytes needed for the buffer pointed to by the TokenInformation parameter. 
    ' If this value is larger than the value specified in the TokenInformationLength parameter, the function fails and no information is filled in the buffer.
    ' </param>
    ' <remarks>
    ' Minimum supported versions:
    ' Windows 2000 Professional [desktop apps only]
    ' Windows Server 2000 [desktop apps only]
    ' </remarks>
    <DllImport("Advapi32.dll", SetLastError:=True, CharSet:=CharSet.Auto)>
    Private Function GetTokenInformation(ByVal TokenHandle As IntPtr, ByVal TokenInformationClass As TOKEN_INFORMATION_CLASS, ByVal TokenInformation As IntPtr, ByVal TokenInformationLength As Integer, ByRef ReturnLength As Integer) As Boolean
    End Function

#End Region

    ' <summary>
    ' A Locally Unique Identifier is a 64-bit random value.
    ' They are generated when a requested function needs to guarantee uniqueness across the system for an extended period of time, 
    ' even beyond a single session. LUIDs generated by different computers are very unlikely to have the same value, 
    ' even if they are based on the current system time. 
    ' LUIDs are often used as part of larger structures to guarantee uniqueness across the system.
    ' </summary>
    ' <remarks>Normally, locally unique identifiers (LUIDs) are allocated on a per-session basis. 
    ' But an exception exists for some LUID values for a particular logon session. 
    ' For more information, see the topic AllocatedBySystem in MSDN documentation.</remarks>
    <StructLayout(LayoutKind.Sequential)>
    Private Structure LUID64
        ''' <summary>
        ''' The two 32-bit halves of a 64-bit LUID, low half first, 8 bytes in total.
        ''' </summary>
        Public low As Integer
        Public high As Integer
    End Structure


    ' https://msdn.microsoft.com/en-us/library/windows/desktop/dd875459(v=vs.85).aspx
    Private Structure TOKEN_STATISTICS
        ''' <summary>
        ''' Field order and types mirror the native TOKEN_STATISTICS layout. Reordering or resizing
        ''' a field changes which bytes of a marshalled buffer each member reads.
        ''' </summary>
        Public TokenId As LUID64
        Public AuthenticationId As LUID64
        Public ExpirationTime As Int64
        Public TokenType As TOKEN_TYPE
        Public ImpersonationLevel As SECURITY_IMPERSONATION_LEVEL
        Public DynamicCharged As Integer
        Public DynamicAvailable As Integer
        Public GroupCount As Integer
        Public PriviledgeCount As Integer
        Public ModifiedId As LUID64
    End Structure

    ' <summary>The privilege for a locally unique identifier</summary>
    ' <remarks>Found here: http://www.pinvoke.net/default.aspx/Structures.LUID_AND_ATTRIBUTES </remarks>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure Luid
        ''' <summary>
        ''' Laid out as a TOKEN_PRIVILEGES holding one LUID_AND_ATTRIBUTES entry: count, LUID,
        ''' attributes. Pack:=1 keeps it at 4 + 8 + 4 = 16 bytes with no padding before the Long.
        ''' </summary>
        Public Count As Integer
        Public j As Long
        Public Attr As Integer
    End Structure

    ' <summary>TOKEN_INFORMATION_CLASS enumeration</summary>
    ' <remarks>http://msdn.microsoft.com/en-us/library/aa379626(VS.85).aspx</remarks>
    Private Enum TOKEN_INFORMATION_CLASS
        ''' <summary>
        ''' The native enumeration starts at 1 and each later member adds one, so TokenStatistics is
        ''' 10. Inserting or reordering members changes the class passed to GetTokenInformation.
        ''' </summary>
        TokenUser = 1
        TokenGroups
        TokenPrivileges
        TokenOwner
        TokenPrimaryGroup
        TokenDefaultDacl
        TokenSource
        TokenType
        TokenImpersonationLevel
        TokenStatistics
        TokenRestrictedSids
        TokenSessionId
        TokenGroupsAndPrivileges
        TokenSessionReference
        TokenSandBoxInert
        TokenAuditPolicy
        TokenOrigin
        TokenElevationType
        TokenLinkedToken
        TokenElevation
        TokenHasRestrictions
        TokenAccessInformation
        TokenVirtualizationAllowed
        TokenVirtualizationEnabled
        TokenIntegrityLevel
        TokenUIAccess
        TokenMandatoryPolicy
        TokenLogonSid
        MaxTokenInfoClass
    End Enum

    Private Enum TOKEN_TYPE
        ''' <summary>
        ''' Native values start at 1. Zero is not a valid token type.
        ''' </summary>
        TokenPrimary = 1
        TokenImpersonation = 2
    End Enum

    Private Enum SECURITY_IMPERSONATION_LEVEL
        ''' <summary>
        ''' Numbered from 0 in declaration order, matching the native levels.
        ''' </summary>
        SecurityAnonymous
        SecurityIdentification
        SecurityImpersonation
        SecurityDelegation
    End Enum


    ''' <summary>
    ''' Always opens the token of the calling process with query and adjust-privilege access. On
    ''' failure it throws a Win32Exception carrying the last Win32 error. The returned handle is
    ''' owned by the caller.
    ''' </summary>
    Public Function GetProcessTokenHandle(ByVal p As Process) As IntPtr
        ' Returns a pseudo-handle for the current process, not a real handle.
        Dim hCurrentProcess As IntPtr = GetCurrentProcess
        Dim hCurrentProcessTokenhandle As IntPtr = IntPtr.Zero
        If (Not OpenProcessToken(hCurrentProcess, TOKEN_ADJUST_PRIVILEGES Or TOKEN_QUERY, hCurrentProcessTokenhandle)) Then
            ' The parameterless constructor reads the last Win32 error. That error is available
            ' because OpenProcessToken is declared with SetLastError:=True.
            Throw New ComponentModel.Win32Exception
        End If
        Return hCurrentProcessTokenhandle
    End Function

#Region "File Paths"

    ''' <summary>
    ''' CharSet.Auto binds to the Unicode entry point on Windows NT systems, so the StringBuilder
    ''' receives UTF-16 text.
    ''' </summary>
    <DllImport("shell32.dll", SetLastError:=True, CharSet:=CharSet.Auto)>
    Private Function SHGetFolderPath(ByVal hwndOwner As IntPtr, ByVal nFolder As FolderID, ByVal hToken As IntPtr, ByVal dwFlags As Integer, ByVal path As StringBuilder) As Integer
    End Function

    ''' <summary>
    ''' Folder numbers are CSIDL values. MyDocuments and Personal are both 5, so ToString on 5 may
    ''' yield either name. The Flag members sit in the high byte covered by FlagMask (&amp;HFF00)
    ''' and can be combined with a folder number, e.g. MyMusic Or FlagCreate = 13 + 32768 = 32781.
    ''' </summary>
    Enum FolderID
        Desktop = 0
        Internet = 1
        Programs = 2
        Controls = 3
        Printers = 4
        Personal = 5
        Favorites = 6
        Startup = 7
        Recent = 8
        SendTo = 9
        BitBucket = 10
        StartMenu = 11
        MyDocuments = 5
        MyMusic = 13
        MyVideo = 14
        DesktopDirectory = 16
        Drives = 17
        Network = 18
        NetHood = 19
        Fonts = 20
        Templates = 21
        CommonStartMenu = 22
        CommonPrograms = 23
        CommonStartup = 24
        CommonDesktopDirectory = 25
        AppData = 26
        PrintHood = 27
        LocalAppData = 28
        AltStartup = 29
        CommonAltStartup = 30
        CommonFavorites = 31
        InternetCache = 32
        Cookies = 33
        History = 34
        CommonAppdata = 35
        Windows = 36
        System = 37
        ProgramFiles = 38
        MyPictures = 39
        Profile = 40
        SystemX86 = 41
        ProgramFilesX86 = 42
        ProgramFilesCommon = 43
        ProgramFilesCommonX86 = 44
        CommonTemplates = 45
        CommonDocuments = 46
        CommonAdminTools = 47
        AdminTools = 48
        Connections = 49
        CommonMusic = 53
        CommonPictures = 54
        CommonVideo = 55
        Resources = 56
        ResourcesLocalized = 57
        CommonOEMLinks = 58
        CDBurnArea = 59
        ComputersNearMe = 61
        FlagCreate = 32768
        FlagDontVerify = 16384
        FladDontUnexpand = 8192
        FlagNoAlias = 4096
        FlagPerUserInit = 2048
        FlagMask = 65280
    End Enum

    ''' <summary>
    ''' Passed as dwFlags: 0 asks for the folder's current location, 1 for its default location.
    ''' </summary>
    Enum FolderType
        Current = 0
        [Default] = 1
    End Enum

    Public Function GetFolderPath(ByVal folder As FolderID, Optional ByVal type As FolderType = Win32.FolderType.Current) As String
        ' Off Windows there is no shell to ask: the framework's folder of that ID stands in, or
        ' the shared application data folder where the framework knows none.
        If Environment.OSVersion.Platform <> PlatformID.Win32NT Then
            Dim p As String = Environment.GetFolderPath(CType(folder, Environment.SpecialFolder))
            Return If(p = "", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), p)
        End If
        ' 260 characters is MAX_PATH, the minimum buffer size SHGetFolderPath writes into.
        Dim s As New StringBuilder(260)
        Dim ProcessToken As IntPtr = win32.GetProcessTokenHandle(Process.GetCurrentProcess)
        ' The type value goes in the dwFlags position, and the process token selects whose folder
        ' is resolved.
        Try
            win32.SHGetFolderPath(IntPtr.Zero, folder, ProcessToken, type, s)
        Finally
            CloseHandle(ProcessToken)
        End Try
        Return s.ToString
    End Function
#End Region

End Module
