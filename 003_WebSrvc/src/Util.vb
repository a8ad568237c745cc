' Supplies fixed cluster addresses and asks the transcription cluster page which server to use.
' GetTranscriptionServer requests TransClusterURL and takes the server address from the page's
' service.url header, failing when no address comes back.
Imports System
Imports System.Web
Imports SharedCode
Imports WebSrvc.Exceptions

Public Class Util

  Public Shared ReadOnly Property TransClusterURL() As String
    Get
      Dim sURL As String
      ' The local starts as Nothing on each call, so the property always falls through to the
      ' fixed address.
      If sURL Is Nothing Then sURL = ""
      If (sURL = "") Then
        sURL = "http://cluster.example/cluster/cluster.jsp?current.service=transcription-1.2"
      End If
      Debug.WriteLine("TransClusterURL: " + sURL)
      Return sURL
    End Get
  End Property

  Public Shared ReadOnly Property JezebelClusterURL() As String
    Get
      Dim sURL As String
      If sURL Is Nothing Then sURL = ""
      If (sURL = "") Then
        sURL = "http://cluster.example/cluster/"
      End If
      Return sURL
    End Get
  End Property

  Public Shared Function GetTranscriptionServer() As String
    Debug.WriteLine("in transclient.getTranscriptionServer()")
    Dim sServer As String = WebUtil.GetHTTPHeader(TransClusterURL, "service.url", 15000)
    ' A missing header and an empty one are treated alike, so both end in NoTransServerFound.
    If sServer Is Nothing Then sServer = ""
    If (sServer = "") Then Throw New NoTransServerFound("No web server was found.", Nothing)
    Debug.WriteLine("end of transclient.getTranscriptionServer()")
    Return sServer
  End Function

End Class
