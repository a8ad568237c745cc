Imports System.Web.Services.Protocols
Imports System.Xml

''' <summary>
''' Each test starts the stand-in server (stubs/TransServer) and points an IniFile's [Cluster]
''' TransClusterURL at it, as the program does with program.ini.
''' </summary>
Public Class TransWrapperTests
    Implements IDisposable

    Private ReadOnly server As TransServer.StubServer
    Private ReadOnly wrapper As New TransWrapper

    Public Sub New()
        Dim data As String = Path.Combine(Path.GetTempPath(), "trans" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(data)
        ' These files give the stub one user with its password and one configured interface, 81.
        ' The tests below rely on 82 being absent.
        File.WriteAllText(Path.Combine(data, "users.txt"), "sample.user password" & vbLf)
        File.WriteAllText(Path.Combine(data, "interfaces.txt"), "81" & vbLf)
        server = TransServer.StubServer.StartOnFreePort(data)
        wrapper.IniFile = IniPointingAt(server.ClusterURL & "cluster.jsp?current.service=transcription-1.2")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Stop()
    End Sub

    Private Function IniPointingAt(ByVal url As String) As IniFile
        Dim ini As New IniFile(Path.Combine(server.DataFolder, "program.ini"))
        ini.writeIniParameter("Cluster", "TransClusterURL", url)
        Return ini
    End Function

    <Fact>
    Public Sub InitConnectionTakesTheServerFromTheLocator()
        ' InitConnection reads the locator URL from the IniFile and sets ServerURL from the
        ' service.url header that the locator returns. A service the locator does not know gives
        ' NoTransServerFound.
        wrapper.InitConnection()
        Assert.Equal("http://localhost:" & New Uri(server.ClusterURL).Port & "/transcription-1.2/hello", wrapper.ServerURL)

        wrapper.IniFile = IniPointingAt(server.ClusterURL & "cluster.jsp?current.service=none")
        Assert.Throws(Of NoTransServerFound)(Sub() wrapper.InitConnection())
    End Sub

    <Fact>
    Public Sub SignsInTalksAndSubmits()
        wrapper.InitConnection()
        ' A wrong password returns False instead of throwing.
        Assert.False(wrapper.authenticateSync("sample.user", "wrong", ""))
        Assert.True(wrapper.authenticateSync("sample.user", "password", ""))
        Assert.True(wrapper.canWeTalk())
        ' The payload includes 0 and 255, so the stored file must match byte for byte.
        Dim adt As Byte() = {77, 83, 72, 124, 0, 255, 13, 10}
        wrapper.submitADTSync(81, adt)
        Dim received As String() = Directory.GetFiles(server.ReceivedFolder)
        ' The received file's name is a four-digit sequence number followed by the interface
        ' number.
        Assert.Equal("0001_81.adt", Path.GetFileName(received(0)))
        Assert.Equal(adt, File.ReadAllBytes(received(0)))

        ' An interface the server does not know comes back as InterfaceException carrying the
        ' server's message.
        Dim ex As InterfaceException = Assert.Throws(Of InterfaceException)(Sub() wrapper.submitADTSync(82, adt))
        Assert.Equal("Interface 82 is not configured.", ex.Message)
    End Sub

    <Fact>
    Public Sub SubmitWithoutSessionIsSessionTimedOut()
        wrapper.InitConnection()
        ' Without a prior authenticateSync there is no session, and the refusal arrives as
        ' SessionTimedOut.
        Assert.Throws(Of SessionTimedOut)(Sub() wrapper.submitADTSync(81, New Byte() {1}))
    End Sub
End Class

Public Class ExceptionUtilTests
    ''' <summary>
    ''' Builds a SOAP fault whose detail holds a CodedException with a code and a description.
    ''' </summary>
    Private Shared Function Fault(ByVal code As String, ByVal description As String) As SoapException
        Dim doc As New XmlDocument
        Dim detail As XmlNode = doc.CreateElement("detail")
        detail.InnerXml = "<CodedException><code>" & code & "</code><description>" & description & "</description></CodedException>"
        Return New SoapException("fault", SoapException.ServerFaultCode, "", detail)
    End Function

    Private Shared Function Translated(ByVal code As String, Optional ByVal description As String = "") As Exception
        ' ThrowsAny accepts derived exception types, so each test can then check the exact type.
        Return Assert.ThrowsAny(Of Exception)(Sub() ExceptionUtil.translateSoapException(Fault(code, description)))
    End Function

    <Fact>
    Public Sub EachCodeBecomesItsException()
        Assert.IsType(Of ServerDisabled)(Translated("0"))
        Assert.IsType(Of ServerOffline)(Translated("1"))
        Assert.IsType(Of SessionTimedOut)(Translated("301"))
        Assert.IsType(Of IdAlreadyExist)(Translated("201"))
        Assert.IsType(Of NotEnoughInformation)(Translated("202"))
        Assert.Equal("bad interface", Assert.IsType(Of InterfaceException)(Translated("203", "bad interface")).Message)
    End Sub

    <Fact>
    Public Sub IdDoesNotExistTakesTheServersDescriptionWhenThereIsOne()
        ' Code 200 uses a fixed message when the description is empty, and the server's
        ' description otherwise.
        Assert.Equal("The ID sent to the server does not exist.", Assert.IsType(Of IdDoesNotExist)(Translated("200")).Message)
        Assert.Equal("no id 7", Assert.IsType(Of IdDoesNotExist)(Translated("200", "no id 7")).Message)
    End Sub

    <Fact>
    Public Sub AnOtherCodeKeepsTheFault()
        ' An unknown code, and a fault with no detail at all, both become a plain Exception with
        ' the original SoapException as InnerException. Assert.Same checks that the same instance
        ' is kept.
        Dim ex As Exception = Translated("999")
        Assert.IsType(Of Exception)(ex)
        Assert.IsType(Of SoapException)(ex.InnerException)
        Dim bare As New SoapException("fault", SoapException.ServerFaultCode)
        Assert.Same(bare, Assert.ThrowsAny(Of Exception)(Sub() ExceptionUtil.translateSoapException(bare)).InnerException)
    End Sub
End Class
