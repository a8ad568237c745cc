' Turns SOAP faults from the transcription service into typed .NET exceptions so callers can catch
' specific conditions. There are two base classes, ServiceException for server and connection
' states and DataException for problems with the data sent. Every concrete class has two
' constructors: one that takes a caller-supplied message, and one that takes only an inner
' exception and fills in a fixed message. ExceptionUtil.translateSoapException reads the numeric
' code and description from a fault's detail XML, picks one of these classes, and throws it.
Imports System.Xml

Namespace Exceptions
''' <summary>
''' The two bases add nothing beyond Exception, but they let a caller catch every server-state fault
''' or every data fault with a single Catch clause.
''' </summary>
Public Class ServiceException : Inherits Exception
    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
End Class

Public Class DataException : Inherits Exception
    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
End Class

'****************************************************************************'
'***************** Service Exceptions ***************************************'
'****************************************************************************'
Public Class ServerConnTimedOut : Inherits ServiceException
    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
    ''' <summary>
    ''' This overload supplies a fixed message. The translator passes Nothing as the inner
    ''' exception, so the original fault is not attached.
    ''' </summary>
    Public Sub New(ByVal innerException As Exception)
        MyBase.New("This connection to the server timed out.", innerException)
    End Sub
End Class

Public Class NoTransServerFound : Inherits ServiceException
    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
    Public Sub New(ByVal innerException As Exception)
        MyBase.New("No Transcription Server was Found.", innerException)
    End Sub
End Class
Public Class ServerDisabled : Inherits ServiceException
    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
    Public Sub New(ByVal innerException As Exception)
        MyBase.New("The Transcription Server is currently disabled.", innerException)
    End Sub
End Class
Public Class ServerOffline : Inherits ServiceException
    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
    Public Sub New(ByVal innerException As Exception)
        MyBase.New("The Transcription Server is currently offline.", innerException)
    End Sub
End Class
Public Class SessionTimedOut : Inherits ServiceException
    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
    Public Sub New(ByVal innerException As Exception)
        MyBase.New("The Session has timed out.", innerException)
    End Sub
End Class

'****************************************************************************'
'***************** Data Exceptions ******************************************'
'****************************************************************************'

Public Class IdDoesNotExist : Inherits DataException
    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
    Public Sub New(ByVal innerException As Exception)
        MyBase.New("The ID sent to the server does not exist.", innerException)
    End Sub
End Class

Public Class IdAlreadyExist : Inherits DataException
    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
    Public Sub New(ByVal innerException As Exception)
        MyBase.New("The ID sent to the server already exists.", innerException)
    End Sub
End Class
Public Class NotEnoughInformation : Inherits DataException
    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
    Public Sub New(ByVal innerException As Exception)
        MyBase.New("Not enought information was sent to the server.", innerException)
    End Sub
End Class
Public Class InterfaceException : Inherits DataException
    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
    Public Sub New(ByVal innerException As Exception)
        MyBase.New("The handler is not configured properly.", innerException)
    End Sub
End Class

Public Class ExceptionUtil
    ''' <summary>
    ''' This method always throws, because every Select branch, Case Else included, ends in Throw.
    ''' Callers can therefore put it as the last statement of a Catch block and never reach the end
    ''' of their own function.
    ''' </summary>
    Public Shared Sub translateSoapException(ByVal exc As System.Web.Services.Protocols.SoapException)
        Dim exceptionCode As String
        Dim exceptionDesc As String
        Dim doc As XmlDocument = New XmlDocument
        ' When Detail is Nothing the document stays empty, so neither loop finds anything,
        ' exceptionCode remains Nothing, and control reaches Case Else.
        If Not exc.Detail Is Nothing Then doc.LoadXml(exc.Detail.InnerXml)
        Dim list As XmlNodeList = doc.GetElementsByTagName("code")
        Dim node As XmlNode
        ' GetElementsByTagName matches elements at any depth, and because the loop overwrites the
        ' variable each time, the last matching element's text is the one used.
        For Each node In list
            exceptionCode = node.InnerText
        Next
        list = doc.GetElementsByTagName("description")
        For Each node In list
            exceptionDesc = node.InnerText
        Next
        Debug.WriteLine("exceptionCode = " & exceptionCode & ", exceptionDesc = " & exceptionDesc)
        ' Codes are compared as strings. For example, a detail holding code 200 and description
        ' "Order missing" throws IdDoesNotExist whose message is "Order missing".
        Select Case exceptionCode
            Case "0" 'Server is disabled
                Throw New Exceptions.ServerDisabled(Nothing)
            Case "1" 'Server is offline
                Throw New Exceptions.ServerOffline(Nothing)
            Case "301" 'Session has timedout
                Throw New Exceptions.SessionTimedOut(Nothing)
            Case "200" 'ID does not exist
                ' A Nothing description also compares equal to "" in Visual Basic, so a fault with
                ' no description element gets the fixed message.
                If exceptionDesc = "" Then
                    Throw New Exceptions.IdDoesNotExist(Nothing)
                Else
                    Throw New Exceptions.IdDoesNotExist(exceptionDesc, Nothing)
                End If
            Case "201" 'ID already exists
                Throw New Exceptions.IdAlreadyExist(Nothing)
            Case "202" 'Not enough information
                Throw New Exceptions.NotEnoughInformation(Nothing)
            Case "203" 'Interface is not configured properly
                ' The description is passed through even when it is Nothing, in which case
                ' Exception supplies its default message in place of the configured text.
                Throw New Exceptions.InterfaceException(exceptionDesc, Nothing)
            Case Else
                ' This is the only branch that keeps the SoapException as the inner exception; the
                ' typed exceptions above drop it.
                Throw New Exception("An unexpected error occurred while talking to the server. Please try the request again. ", exc)

        End Select


    End Sub

End Class

End Namespace
