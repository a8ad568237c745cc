''' <summary>
''' Turns Environment.OSVersion into a Windows name and asks Windows to trim this process's working
''' set. OS_Version branches on the platform and then on the version numbers. Win32Windows minors 0,
''' 10 and 90 give 95, one of the 98 names and Me. Win32NT majors 3 and 4 give the NT names, and
''' major 5 splits on minors 0, 1 and 2 into 2000, XP and Server 2003, with any other NT 5 minor
''' giving the unknown-version text. Every other combination, such as NT major 6 or a non-Windows
''' platform, leaves the result unassigned, so Nothing is returned. SaveMemory calls
''' SetProcessWorkingSetSize with -1 for both limits, which asks Windows to remove as many pages as
''' it can, and returns the API's result, nonzero on success.
''' </summary>
Public Class Misc
    'DLL call to SetProcessWorkingSetSize method
    Private Declare Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal hProcess As IntPtr, ByVal dwMinimumWorkingSetSize As Integer, ByVal dwMaximumWorkingSetSize As Integer) As Integer

    Public Shared Function OS_Version() As String
        Dim strOSVersion As String
        Dim OS As OperatingSystem = Environment.OSVersion
        Dim intRevision As Integer
        Dim intMinor As Integer
        With OS
            Select Case .Platform
                Case PlatformID.Win32Windows 'Windows 95, 98, or Millenium Edition (Me) 
                    intMinor = .Version.Minor
                    If intMinor = 0 Then
                        strOSVersion = "Windows 95"
                    Else
                        If intMinor = 10 Then
                            intRevision = .Version.Revision
                            If intRevision.ToString = "2222A" Then
                                strOSVersion = "Windows 98 Second Edition"
                            Else
                                strOSVersion = "Windows 98"
                            End If
                        Else
                            If intMinor = 90 Then
                                strOSVersion = "Windows Me"
                            End If
                        End If
                    End If
                Case PlatformID.Win32NT 'Windows NT 3.51, NT 4.0, Windows 2000, XP, or 2003
                    Select Case .Version.Major
                        Case 3 ' Windows NT 3.51
                            strOSVersion = "Windows NT 3.51"
                        Case 4 ' Windows NT 4.0
                            strOSVersion = "Windows NT 4.0"
                        Case 5 'Windows NT 5.x
                            If .Version.Minor = 0 Then 'Windows 2000
                                strOSVersion = "Windows 2000"
                            ElseIf .Version.Minor = 1 Then 'Windows XP
                                strOSVersion = "Windows XP"
                            ElseIf .Version.Minor = 2 Then 'Windows 2003
                                strOSVersion = "Windows Server 2003"
                            Else
                                strOSVersion = "Unknown Windows Version"
                            End If
                    End Select
            End Select
        End With
        Return strOSVersion
    End Function

    Public Shared Function SaveMemory() As Integer
        Return SetProcessWorkingSetSize(Process.GetCurrentProcess().Handle, -1, -1)
    End Function


End Class
