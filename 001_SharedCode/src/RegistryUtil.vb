' Stores and reads string values in the registry. SetValue always writes under HKEY_LOCAL_MACHINE,
' creating the key when it cannot be opened. GetValue reads from LocalMachine or CurrentUser and
' falls back to a default.
Imports Microsoft.Win32

Public Class RegistryUtil
    Public Shared Function SetValue(ByVal key As String, ByVal name As String, ByVal value As String) As String
        Dim theKey As RegistryKey
        theKey = Registry.LocalMachine.OpenSubKey(key, True)
        ' OpenSubKey returns Nothing for a missing key, which is then created and reopened with
        ' write access.
        If theKey Is Nothing Then
            Registry.LocalMachine.CreateSubKey(key).Close()
            theKey = Registry.LocalMachine.OpenSubKey(key, True)
        End If
        theKey.SetValue(name, value)
        theKey.Close()

    End Function

    Public Shared Function GetValue(ByVal key As String, ByVal name As String) As String
        Return GetValue(key, name, Nothing, AccessType.LocalMachine)
    End Function

    Public Shared Function GetValue(ByVal key As String, ByVal name As String, ByVal defaultValue As String, ByVal type As AccessType) As String
        Dim theKey As RegistryKey
        Dim returnValue As String
        Select Case type
            Case AccessType.LocalMachine : theKey = Registry.LocalMachine.OpenSubKey(key, True)
            Case AccessType.CurrentUser : theKey = Registry.CurrentUser.OpenSubKey(key, True)
        End Select
        If theKey Is Nothing Then
            Return TextUtil.NothingToBlank(defaultValue)
        End If

        returnValue = theKey.GetValue(name)
        theKey.Close()
        If returnValue Is Nothing Then
            Return TextUtil.NothingToBlank(defaultValue)
        Else
            ' A present but empty value is replaced by defaultValue as given, not blanked. Through
            ' the two-argument overload, an empty value therefore gives Nothing while a missing
            ' one gives an empty string.
            If returnValue.Length < 1 Then
                returnValue = defaultValue
            End If
        End If
        Return returnValue

    End Function

#Region "Registry Access"
    Public Enum AccessType
        [CurrentUser]
        [LocalMachine]
    End Enum
#End Region


End Class
