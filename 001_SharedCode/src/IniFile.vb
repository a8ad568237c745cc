' Reads, writes and deletes values in a Windows INI file through the kernel32 profile-string
' functions, always against the one path held in fileLoc. The constructor or the filePath property
' sets that path, and every call hands it straight to the API, so it has to name the target file
' before any read or write. writeIniParameter goes through setIniParameter, which chooses between
' writing a value and deleting the key.
Imports System.Runtime.InteropServices 
Imports System.Text

Public Class IniFile

#Region "Declares for DLL calls"
    ''' <summary>
    ''' The Ansi alias marshals every string in the system code page, so characters outside that
    ''' code page do not survive a round trip.
    ''' </summary>
    Private Declare Ansi Function GetPrivateProfileString Lib "KERNEL32.DLL" Alias "GetPrivateProfileStringA" ( _
            ByVal lpAppName As String, _
            ByVal lpKeyName As String, _
            ByVal lpDefault As String, _
            ByVal lpReturnedString As StringBuilder, _
            ByVal nSize As Integer, _
            ByVal lpFileName As String) As Integer
    Private Declare Ansi Function WritePrivateProfileString Lib "KERNEL32.DLL" Alias "WritePrivateProfileStringA" ( _
            ByVal lpAppName As String, _
            ByVal lpKeyName As String, _
            ByVal lpString As String, _
            ByVal lpFileName As String) As Boolean
    ''' <summary>
    ''' Mono copies a Declare's String arguments back after the call and fails on Nothing, so a
    ''' deletion passes its null value through this plain import instead.
    ''' </summary>
    <DllImport("KERNEL32.DLL", EntryPoint:="WritePrivateProfileStringA", CharSet:=CharSet.Ansi)> _
    Private Shared Function DeletePrivateProfileString(ByVal lpAppName As String, ByVal lpKeyName As String, _
            ByVal lpString As IntPtr, ByVal lpFileName As String) As Boolean
    End Function
#End Region

#Region "Variables"
    Dim fileLoc As String
#End Region

#Region "Constructor and Properties"
    Public Sub New(ByVal filePath As String) 'basic consructor
        fileLoc = filePath
    End Sub
    Public Sub New() 'creator/config compatibility overload.
        fileLoc = ""
    End Sub 
    Public Property filePath() As String
        Get
            Return fileLoc
        End Get
        Set(ByVal value As String)
            fileLoc = value
        End Set
    End Property
#End Region

    Public Function getIniParameter(ByVal section As String, ByVal parameter As String) As String
        ' The API copies at most Capacity minus one characters plus a terminator, so values longer
        ' than 255 characters come back cut short.
        Dim returnBuffer As New StringBuilder(256)
        Dim returnValue As Integer
        Dim defaultString As String = ""
        returnValue = GetPrivateProfileString(section, parameter, defaultString, returnBuffer, returnBuffer.Capacity, fileLoc)
        ' The result is the count of characters copied. It is zero both for a missing key and for
        ' an empty value, so either case yields Nothing.
        If returnValue Then
            Return returnBuffer.ToString
        Else : Return Nothing
        End If
    End Function

    Public Function setIniParameter(ByVal section As String, ByVal parameter As String, ByVal newValue As String) As Boolean
        ' A null lpString makes the API remove the key. A Nothing parameter, on this path or the
        ' write path, removes the whole section instead.
        If newValue Is Nothing Then Return DeletePrivateProfileString(section, parameter, IntPtr.Zero, fileLoc)
        Return WritePrivateProfileString(section, parameter, newValue, fileLoc)
    End Function

    Public Sub writeIniParameter(ByVal section As String, ByVal parameter As String, ByVal newValue As String)
        If setIniParameter(section, parameter, newValue) Then
        End If
    End Sub

End Class
