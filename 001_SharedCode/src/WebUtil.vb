' Thin wrappers over System.Net that fetch a page body or a single response header, plus a helper
' that cuts a URL down to the part before its path. Both fetchers use the given timeout in
' milliseconds, 15000 by default. Both rewrap any WebException with a prefixed message and close
' the response in Finally.
Imports System.Net
Imports System.IO

Public Class WebUtil

    Public Shared Function GetHTTPPage(ByVal url As String, Optional ByVal timeout As Integer = 15000) As String
        Dim oHttpRequest As HttpWebRequest
        Dim oHttpResponse As HttpWebResponse
        Dim oReader As StreamReader
        Try
            oHttpRequest = HttpWebRequest.Create(url)
            oHttpRequest.Timeout = timeout

            oHttpResponse = oHttpRequest.GetResponse()
            ' The body is decoded as ASCII, whatever charset the server sends.
            oReader = New StreamReader(oHttpResponse.GetResponseStream(), System.Text.Encoding.ASCII)

            Return oReader.ReadToEnd()
        Catch ex As WebException
            Throw New WebException("Unexpected Web Error while getting web page from the server. " & ex.Message, ex)
        Finally
            If Not oReader Is Nothing Then
                oReader.Close()
            End If
            If Not oHttpResponse Is Nothing Then
                oHttpResponse.Close()
            End If
        End Try
    End Function

    Public Shared Function ExtractServerFromURL(ByVal URL As String) As String
        Dim extractedPortion As String
        Dim location As Integer
        location = URL.IndexOf("/")
        If location > 0 Then
            extractedPortion = Mid(URL, location + 2, 1)
            If extractedPortion = "/" Then
                location = URL.IndexOf("/", location + 2)
            End If
            If location < 0 Then
                Return URL
            End If
            Return URL.Substring(0, location)
        Else
            Return URL
        End If
    End Function

    Public Shared Function GetHTTPHeader(ByVal url As String, ByVal header As String, Optional ByVal timeout As Integer = 15000) As String
        Dim oHttpRequest As WebRequest
        Dim oHttpResponse As WebResponse
        ' A malformed url raises the Uri constructor's exception here, outside the Try.
        Dim u As Uri = New Uri(url)

        Try
            oHttpRequest = WebRequest.Create(u)
            oHttpRequest.Timeout = timeout

            oHttpResponse = oHttpRequest.GetResponse()

            Return oHttpResponse.Headers.Get(header)
        Catch ex As WebException
            Throw New WebException("Unexpected Web Error while getting http header from server. " & ex.Message, ex)
        Finally
            If Not oHttpResponse Is Nothing Then
                oHttpResponse.Close()
            End If
        End Try

    End Function

End Class
