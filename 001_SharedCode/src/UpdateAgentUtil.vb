' Compares the installed version against a patch list from the update server and keeps
' installation details in the registry. isPatchAvailable fetches the list through getPatchList,
' which downloads the application's .txt file with getFile and splits it into lines with
' getCollection. It returns True at the first line whose number from calculateLong is greater than
' the installed one. The register and getInstallation methods keep Version and Directory values in
' one Installation key per application under HKEY_LOCAL_MACHINE.
Imports System.IO

Public Class UpdateAgentUtil

    ''' <summary>
    ''' Shared across all callers, so changing WebConnTimeOut affects every later download.
    ''' </summary>
    Private Shared _webConnTimeOut As Integer = 30000 '30 second default on web connection.
    Public Shared Property WebConnTimeOut() As Integer
        Get
            Return _webConnTimeOut
        End Get
        Set(ByVal value As Integer)
            _webConnTimeOut = value
        End Set
    End Property

    Public Shared Function isPatchAvailable(ByVal appTitle As String, ByVal installedVersion As String, ByVal serverURI As String) As Boolean
        Dim patch As Object
        Dim patchList As Collection

        'get patch version list from the server.
        patchList = getPatchList(appTitle, serverURI)

        'see if any patches are needed for the current version.
        For Each patch In patchList
            ' Unlike isPatchNeeded, this makes no major-version check, so a 2.0.0 line counts as a
            ' patch for installed 1.9.9.
            If UpdateAgentUtil.calculateLong(installedVersion) < UpdateAgentUtil.calculateLong(patch) Then
                'A patch is needed.
                Return True
            End If
        Next

        'no patches are needed.
        Return False

    End Function

    Public Shared Function getPatchList(ByRef appTitle As String, ByVal serverURI As String) As Collection
        Return UpdateAgentUtil.getCollection(New MemoryStream(UpdateAgentUtil.getFile(appTitle & ".txt", serverURI)))
    End Function

    Public Shared Function getFile(ByVal filename As String, ByVal serverURI As String) As Byte()
        ' serverURI is prefixed as given, so it needs its trailing slash before cluster.jsp.
        Return FileUtil.GetFileFromWeb(serverURI & "cluster.jsp?appComponent=updateAgent&file=" & filename, _webConnTimeOut)
    End Function

    Public Shared Function getCollection(ByVal stream As Stream) As Collection
        Dim theStream As StreamReader
        Dim theCollection As Collection
        theCollection = New Collection
        Dim line As String
        theStream = New StreamReader(stream, System.Text.Encoding.ASCII)
        ' Rewinding lets a stream that was already read be split from its start. Lines are decoded
        ' as ASCII and kept in order, blank ones included.
        theStream.BaseStream.Seek(0, SeekOrigin.Begin)
        While theStream.Peek() > -1
            line = theStream.ReadLine()
            theCollection.Add(line)
        End While
        theStream.Close()
        Return theCollection
    End Function

    Public Shared Function getArrayList(ByVal stream As Stream) As ArrayList
        Dim theStream As StreamReader
        Dim theArray As ArrayList
        theArray = New ArrayList
        Dim line As String
        theStream = New StreamReader(stream, System.Text.Encoding.ASCII)
        theStream.BaseStream.Seek(0, SeekOrigin.Begin)
        While theStream.Peek() > -1
            line = theStream.ReadLine()
            theArray.Add(line)
        End While
        theStream.Close()
        Return theArray
    End Function

    Public Shared Sub registerVersion(ByVal applicationName As String, ByVal applicationVersion As String)
        RegistryUtil.SetValue("SOFTWARE\IxneLia\" & applicationName & "\Installation", "Version", applicationVersion)
    End Sub

    Public Shared Sub registerApplication(ByVal applicationName As String, ByVal applicationVersion As String)
        Dim assemblyPath As String
        Dim appInstallDirectory As String
        UpdateAgentUtil.registerVersion(applicationName, applicationVersion)

        'Using that extract the path.
        assemblyPath = System.Reflection.Assembly.GetExecutingAssembly.Location
        ' GetExecutingAssembly is the assembly holding this code, so the folder recorded is the
        ' one this shared library was loaded from.
        appInstallDirectory = Path.GetDirectoryName(assemblyPath)

        RegistryUtil.SetValue("SOFTWARE\IxneLia\" & applicationName & "\Installation", "Directory", appInstallDirectory)
    End Sub

    Public Shared Function getInstallationVersion(ByVal appTitle As String) As String
        ' Through the two-argument GetValue, a missing key or value gives an empty string.
        Return RegistryUtil.GetValue("SOFTWARE\IxneLia\" & appTitle & "\Installation", "Version")
    End Function

    Public Shared Function getInstallationDirectory(ByVal appTitle As String) As String
        Return RegistryUtil.GetValue("SOFTWARE\IxneLia\" & appTitle & "\Installation", "Directory")
    End Function

    Public Shared Function isPatchNeeded(ByRef installedVersion As String, ByRef patchversion As String) As Boolean
        Dim installedMajorVersion, patchMajorVersion As String
        'First see if they are the same major version (i.e. v_2.X.X vs v_1.X.X)  Do not patch accross major versions
        installedMajorVersion = installedVersion.Substring(0, installedVersion.IndexOf("."))
        patchMajorVersion = patchversion.Substring(0, patchversion.IndexOf("."))

        If Not installedMajorVersion.Equals(patchMajorVersion) Then
            Return False
        Else
            Return UpdateAgentUtil.calculateLong(installedVersion) < UpdateAgentUtil.calculateLong(patchversion)
        End If

    End Function

    Public Shared Function calculateLong(ByRef versionString As Object) As Integer
        Dim placement As Short
        Dim tempVersionString As Object
        tempVersionString = versionString
        placement = InStr(tempVersionString, ".")
        Dim calculatedLong As Integer
        ' InStr is 1-based, so Left takes the text before the dot and Mid takes the rest. "1.2.3"
        ' becomes 1000000 * 1 + 1000 * 2 + 3 = 1002003. Middle and last parts above 999 spill into
        ' the next place, so 1.0.1000 equals 1.1.0.
        calculatedLong = 1000000 * CDbl(Left(tempVersionString, placement - 1))
        tempVersionString = Mid(tempVersionString, placement + 1)
        placement = InStr(tempVersionString, ".")
        calculatedLong = calculatedLong + (1000 * CDbl(Left(tempVersionString, placement - 1)))
        tempVersionString = Mid(tempVersionString, placement + 1)
        calculatedLong = calculatedLong + CDbl(tempVersionString)
        Return calculatedLong
    End Function

End Class
