Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.IO
Imports Microsoft.Win32
''' <summary>
''' Gets icons in three ways: from the shell by file name, from resources embedded in this assembly,
''' or by index from a file's icon resources.
''' </summary>
Public Class ExtractIcon
    ' Declare the structure for the icon file info 
    Private Structure SHFILEINFO
        ''' <summary>
        ''' The fields follow the order of the structure the shell fills in, so they must not be
        ''' reordered. Only hIcon is read.
        ''' </summary>
        Public hIcon As IntPtr
        Public iIcon As Integer
        Public dwAttributes As Integer
        <MarshalAs(UnmanagedType.LPStr)> Public szDisplayName As String
        <MarshalAs(UnmanagedType.LPStr)> Public szTypeName As String
        ''' <summary>
        ''' VB structures cannot declare a parameterless constructor, so this one takes a Boolean it
        ''' ignores.
        ''' </summary>
        Public Sub New(ByVal B As Boolean)
            hIcon = IntPtr.Zero
            iIcon = Nothing
            dwAttributes = Nothing
            szDisplayName = Nothing
            szTypeName = Nothing
        End Sub
    End Structure

    ' Include the declarations for the extract icon info and extract 
    ' icon explorer functions 
    Private Declare Auto Function SHGetFileInfo Lib "shell32" Alias "SHGetFileInfo" (ByVal _
        pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Integer, ByVal uFlagsn As SHGFI) As Integer

    ' Declare enumerations for SHGetFileInfo 
    <Flags()> Private Enum SHGFI As Integer
        ''' <summary>
        ''' These are the shell's SHGFI_ flag bits. LargeIcon is zero because large is what the
        ''' shell returns when the small bit is absent.
        ''' </summary>
        SmallIcon = &H1
        LargeIcon = &H0
        Icon = &H100
        DisplayName = &H200
        Typename = &H400
        SysIconIndex = &H4000
        UseFileAttributes = &H10
    End Enum
    ''' <summary>
    ''' This public choice is separate from SHGFI. GetIcon maps it onto the shell flags.
    ''' </summary>
    Public Enum IconType As Integer
        SmallIcon = -&H1
        LargeIcon = &H0
    End Enum

    ' Declare the Extract Icon Info function 
    Private Declare Auto Function ExtractIconEx Lib "shell32.dll" Alias _
    "ExtractIconEx" (ByVal lpszFile As String, ByVal nIconIndex As Integer, ByVal _
    phiconLarge() As IntPtr, ByVal phiconSmall() As IntPtr, ByVal nIcons As Integer) As Integer

    ' Releases an icon handle that the shell created.
    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

    ''' <summary>
    ''' With UseFileAttributes the file need not exist, so the icon follows from the name alone.
    ''' Icon.FromHandle does not take ownership of the returned handle, so the icon is copied and
    ''' the handle destroyed.
    ''' </summary>
    Public Shared Function GetIcon(ByVal Path As String, Optional ByVal Ico As IconType = IconType.SmallIcon) As Icon
        ' Declare new instance of the FILEINFO Structure 
        Dim SHFI As New SHFILEINFO(True)
        Dim uFlags As SHGFI
        ' Get the size of the info structure to use in the 
        ' Get file info function 
        Dim Shsize As Integer = Marshal.SizeOf(SHFI)
        ' Set the flags to be passed to the extract icon info 
        ' function.  These flags can also be a combination
        ' of the following. 
        '                                Flag	        Meaning 
        '                               SHGFI_ATTRIBUTES 	    Retrieve the item attributes. 
        '                               SHGFI_DISPLAYNAME	    Retrieve the display name. 
        '                               SHGFI_EXETYPE	        Retrieve the type of executable. 
        '                               SHGFI_SYSICONINDEX	    Retrieve the index of a system image list icon. 
        '                       Return Value: An image list index if successful; otherwise, it is -1. 
        '                               SHGFI_ICONLOCATION	    Retrieve the name of the file that contains 
        '                                                       the icon and return the icon index. 
        '                               SHGFI_LINKOVERLAY	    Modify the icon to include the 
        '                                                       Windows shortcut overlay. 
        '                               SHGFI_SHELLICONSIZE	    Retrieve the shell-sized icon. This corresponds 
        '                                                       to folder setting on the view menu. 
        '                               SHGFI_SMALLICON	        Retrieve the small icon. The return value 
        '                                                       is the handle of the icon image. 
        '                               SHGFI_TYPENAME	        Retrieve the string that describes the file's type. 
        '                               SHGFI_USEFILEATTRIBUTES	Indicate that the function should not attempt 
        '                                                       to access the file specified by the path. The 
        '                                                       function just combines the file attributes and 
        '                                                       flags specified by dwFileAttributes. 
        uFlags = SHGFI.Icon Or SHGFI.UseFileAttributes

        ' If the small icon is specified then add the SHGFI_SMALLICON flag 
        ' to the flags variable, otherwise add the SHGFI_LARGEICON flag 
        If Ico = IconType.SmallIcon Then
            ' Adding matches Or here because SmallIcon's bit is not yet set.
            uFlags = uFlags + SHGFI.SmallIcon
        Else
            ' Adds zero, which leaves the shell's default large size.
            uFlags = uFlags + SHGFI.LargeIcon
        End If
        ' Get the icon for the passed file 
        SHGetFileInfo(Path, 256, SHFI, Shsize, uFlags)
        ' Store the icon in a bitmap object for easy work (or output) 
        GetIcon = Icon.FromHandle(SHFI.hIcon).Clone()
        DestroyIcon(SHFI.hIcon)
    End Function

    Public Shared Function GetEmbeddedIcon(ByVal strName As String) As Icon
        ' strName must be the full manifest name as listed by GetListOfEmbeddedResources. An
        ' unknown name yields a null stream, and the Icon constructor then fails.
        Return New Icon(Assembly.GetExecutingAssembly.GetManifestResourceStream(strName))
    End Function

    ' This method returns an array containing the ManifestResource names.
    Public Shared Function GetListOfEmbeddedResources() As String()
        ' Lists resources of this library's assembly, not the calling application's.
        Return Assembly.GetExecutingAssembly.GetManifestResourceNames
    End Function

    Public Shared Function ShellIcon(ByVal index As Integer, Optional ByVal Large As Boolean = False) As Icon
        ' The index refers to icons inside shell32.dll.
        Return ShellIcon("shell32.dll", index, Large)
    End Function

    Public Shared Function ShellIcon(ByVal executable As String, ByVal index As Integer, Optional ByVal Large As Boolean = False) As Icon
        ' Prepare and declare necessary elements... 
        Dim ptrOfLargeIcons(0) As IntPtr
        ' One slot for each size, because ExtractIconEx is asked for exactly one icon.
        Dim ptrOfSmallIcons(0) As IntPtr
        Dim oIcon As Icon
        ' This section contains routines that are in the registry. 
        '(The following lines are not necessary. They are simply here for reference) 
        Const RegPath As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\ShellIcons()"
        Dim ShellIconsKeyHKLM As RegistryKey
        ShellIconsKeyHKLM = Registry.LocalMachine.OpenSubKey(RegPath)
        ' Extract the icon at the given index from the specific shell object passed to the 
        ' function (executable) 
        ExtractIconEx(executable, index, ptrOfLargeIcons, ptrOfSmallIcons, 1)
        If Large Then
            ' Retreive the icon into the memory of Large icons 
            oIcon = Icon.FromHandle(ptrOfLargeIcons(0)).Clone()
        Else
            ' Retreive the small icon into icon format in my memory 
            oIcon = Icon.FromHandle(ptrOfSmallIcons(0)).Clone()
        End If
        DestroyIcon(ptrOfLargeIcons(0))
        DestroyIcon(ptrOfSmallIcons(0))
        ptrOfLargeIcons(0) = IntPtr.Zero
        ptrOfSmallIcons(0) = IntPtr.Zero
        Return oIcon
    End Function
End Class
