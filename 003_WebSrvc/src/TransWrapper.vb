' Wraps the generated TranscriptionEndpoint proxy so the rest of the program makes service calls
' through one object. InitConnection must run first: it reads the cluster URL from the INI file or
' falls back to a built-in default, asks the cluster for the service URL, and points the proxy at
' it. After that, canWeTalk polls an asynchronous status call that can be cancelled through
' StateOfRequest, while authenticateSync and submitADTSync call the service directly. SOAP faults
' from any of these are rethrown as the typed exceptions from ExceptionUtil.
Imports SharedCode

Public Class TransWrapper
    Property LogFile As LogFile

    Private _iniFile As IniFile
    Property IniFile As IniFile
        Get
            Return _iniFile
        End Get
        Set(ByVal Value As IniFile)
            _iniFile = Value
            If Not Value Is Nothing Then
                Console.WriteLine("INI File in TransWrapper set to " + Value.filePath)

            End If
        End Set
    End Property

    ReadOnly Property TransClusterURL() As String
        Get

            Dim retrieveURL As String
            ' If there is no INI file, retrieveURL stays Nothing. Visual Basic treats Nothing = ""
            ' as True, so the built-in default is used in that case as well as when the key is
            ' missing or empty.
            If (Not IniFile Is Nothing) Then
                retrieveURL = IniFile.getIniParameter("Cluster", "TransClusterURL")
                If retrieveURL Is Nothing Then retrieveURL = ""
            End If
            If retrieveURL = "" Then
                retrieveURL = "http://cluster.transcription.example/cluster/cluster.jsp?current.service=transcription-1.2"
            End If
            Console.WriteLine("TransClusterURL = " + retrieveURL)
            Return retrieveURL
        End Get
    End Property

    ''' <summary>
    ''' This limit is in milliseconds and is used only by the polling loop in canWeTalk, so it
    ''' allows 120 seconds.
    ''' </summary>
    Private _serverConnTimeout As Integer = 120000
    Private _timeout As Integer = -1

#Region "State of Request"

#Region "State Variable and Associated Get / Set Methods"

    Public Enum RequestState
        Available = 0
        Working = 1
        Canceled = 2
    End Enum

    Private _requestState As RequestState = RequestState.Available
    Private _requestStateLockObject As New Object

    ''' <summary>
    ''' The lock allows another thread to set Canceled while canWeTalk is polling. Nothing in this
    ''' class resets the state to Available afterwards.
    ''' </summary>
    Property StateOfRequest() As RequestState
        Get
            SyncLock (_requestStateLockObject)
                Return _requestState
            End SyncLock
        End Get
        Set(ByVal Value As RequestState)
            SyncLock (_requestStateLockObject)
                _requestState = Value
            End SyncLock
        End Set
    End Property

#End Region

#End Region

    Private mywebref As New TranscriptionEndpoint
    Private cookies As System.Net.CookieContainer

    Public Sub New()
        ' One cookie container is kept for the life of the proxy, so cookies the server sets
        ' during authenticateSync are sent again on later calls.
        mywebref.CookieContainer = New System.Net.CookieContainer
    End Sub
    Public Sub InitConnection()

        Dim newURL As String = GetTranscriptionServer()
        If newURL Is Nothing OrElse newURL = "" Then
            Throw New Exceptions.NoTransServerFound(Nothing)
        End If
        mywebref.Url = newURL
        Console.WriteLine("mywebref.Url = " + newURL)
    End Sub


    Private Function GetTranscriptionServer() As String
        ' The value read from the cluster URL under the name service.url becomes the proxy's
        ' endpoint. If it is empty or Nothing, the method throws instead of returning.
        Dim retrieveURL As String = SharedCode.WebUtil.GetHTTPHeader(TransClusterURL, "service.url", 15000)
        If retrieveURL Is Nothing Then retrieveURL = ""
        If retrieveURL = "" Then
            Throw New Exceptions.NoTransServerFound("No web server was found.", Nothing)
        End If
        Return retrieveURL
    End Function

    ReadOnly Property ServerURL() As String
        Get
            Return mywebref.Url
        End Get
    End Property

    Public Function canWeTalk() As Boolean
        Dim startTime As DateTime

        ' A WebException is swallowed, so the function ends without a Return value and gives
        ' False. A ServerConnTimedOut thrown inside the loop is not caught here and reaches the
        ' caller.
        Try
            startTime = Now
            Dim rqst As IAsyncResult = mywebref.BegincanWeTalk(Nothing, Nothing)
            ' The loop checks elapsed time and cancellation, then waits up to 100 ms on the
            ' handle, so about 1,200 waits fit in the 120,000 ms limit. Both early exits abort the
            ' outstanding request before leaving.
            Do Until rqst.IsCompleted
                Dim tSpan As TimeSpan = Now.Subtract(startTime)
                If (tSpan.TotalMilliseconds > _serverConnTimeout) Then
                    mywebref.Abort()
                    Throw New Exceptions.ServerConnTimedOut("Server connection has timed out while checking server status.", Nothing)
                End If
                If StateOfRequest = TransWrapper.RequestState.Canceled Then
                    mywebref.Abort()
                    Return False
                End If
                Debug.WriteLine("waiting for result on request in canWeTalk().....")
                rqst.AsyncWaitHandle.WaitOne(100, False)
            Loop
            Return mywebref.EndcanWeTalk(rqst)
        Catch wexc As Net.WebException
        Catch ex As System.Web.Services.Protocols.SoapException
            Exceptions.ExceptionUtil.translateSoapException(ex)
        End Try
    End Function

    Public Function authenticateSync(ByVal username As String, ByVal password As String, ByVal locale As String) As Boolean
        Try
            ' This call blocks with no timeout or cancellation check of its own, unlike canWeTalk.
            ' A fault becomes a typed exception, and because the translator always throws, the
            ' Boolean default is never returned.
            Return mywebref.authenticate(username, password, locale)
        Catch ex As System.Web.Services.Protocols.SoapException
            Exceptions.ExceptionUtil.translateSoapException(ex)
        End Try
    End Function


    Public Sub submitADTSync(ByVal interfaceID As Integer, ByVal bytes() As Byte)
        Try
            mywebref.submitADT(interfaceID, bytes)
        Catch ex As System.Web.Services.Protocols.SoapException
            Exceptions.ExceptionUtil.translateSoapException(ex)
        End Try
    End Sub

End Class
