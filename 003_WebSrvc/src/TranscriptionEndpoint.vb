' Proxy that turns ordinary method calls into SOAP RPC requests against the service at Url and
' turns the responses back into typed values. Every remote operation appears as three members: a
' blocking call that packs its arguments into an object array for Invoke and casts the first
' returned element, plus a Begin/End pair that does the same work through BeginInvoke and
' EndInvoke. The only state is inherited from SoapHttpClientProtocol, chiefly Url, which the
' constructor sets from application configuration or a built-in default. Callers construct the
' proxy, optionally reassign Url, then call operations; each End method must receive the
' IAsyncResult its Begin counterpart returned.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' The attributes keep the debugger from stepping into these wrappers, make designers open the
''' class as code, tie the proxy to the named binding and namespace, and add RoutingSlip,
''' CodedException and Bookmark to the SOAP serializer's type mapping so encoded values of those
''' types can be written and read.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="TranscriptionWebServiceBinding", [Namespace]:="http://com.test/wsdl/TranscriptionEndpoint"),  _
 System.Xml.Serialization.SoapIncludeAttribute(GetType(RoutingSlip)),  _
 System.Xml.Serialization.SoapIncludeAttribute(GetType(CodedException)),  _
 System.Xml.Serialization.SoapIncludeAttribute(GetType(Bookmark))>  _
Public Class TranscriptionEndpoint
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Sets only the endpoint address; every other protocol setting keeps the inherited defaults.
    ''' </summary>
    Public Sub New()
        MyBase.New
        ' The setting is read once, here, so a later change to the configuration does not move an
        ' existing proxy; AppSettings returns Nothing when the serverurl key is absent.
        Dim urlSetting As String = System.Configuration.ConfigurationSettings.AppSettings("serverurl")
        ' Comparison operators bind tighter than Not in VB, so this reads as Not (urlSetting Is
        ' Nothing): the configured value wins whenever the key exists.
        If (Not (urlSetting) Is Nothing) Then
            Me.Url = urlSetting
        Else
            ' Fallback used only when the key is missing; callers can still assign Url afterwards,
            ' because each Invoke builds its request from the Url current at call time.
            Me.Url = "http://transcription-host.example:8080/transcription-1.2/hello"
        End If
    End Sub
    
    ''' <summary>
    ''' Sends the three strings as the RPC parameters in declared order and returns the Boolean
    ''' result element. In RPC style the parameter names String_1 to String_3 become the element
    ''' names on the wire, and Invoke finds this method's metadata by the string "authenticate", so
    ''' renaming either the method or its parameters changes or breaks the request.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace:="http://com.test/wsdl/TranscriptionEndpoint")>  _
    Public Function authenticate(ByVal String_1 As String, ByVal String_2 As String, ByVal String_3 As String) As <System.Xml.Serialization.SoapElementAttribute("result")> Boolean
        ' The array must list the arguments in the same order as the parameters, because Invoke
        ' matches elements to parameters by position, not by name.
        Dim results() As Object = Me.Invoke("authenticate", New Object() {String_1, String_2, String_3})
        ' Invoke returns the return value at index 0 followed by any ByRef values; there are none
        ' here, so only element 0 is read. A SOAP fault surfaces as a SoapException from Invoke
        ' before this cast runs.
        Return CType(results(0),Boolean)
    End Function
    
    ''' <summary>
    ''' Starts the same request without blocking; callback, if given, runs when the response
    ''' arrives, and asyncState rides along on the returned IAsyncResult for the caller's own use.
    ''' </summary>
    Public Function Beginauthenticate(ByVal String_1 As String, ByVal String_2 As String, ByVal String_3 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("authenticate", New Object() {String_1, String_2, String_3}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Takes the IAsyncResult from Beginauthenticate; EndInvoke waits if the response is not yet
    ''' complete and rethrows any transport error or SOAP fault here.
    ''' </summary>
    Public Function Endauthenticate(ByVal asyncResult As System.IAsyncResult) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Boolean)
    End Function
    
    ''' <summary>
    ''' Operation with no parameters; the request body carries only the element named after the
    ''' operation.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace:="http://com.test/wsdl/TranscriptionEndpoint")>  _
    Public Function canWeTalk() As <System.Xml.Serialization.SoapElementAttribute("result")> Boolean
        ' New Object(-1) {} declares an array whose upper bound is -1, that is, zero elements,
        ' matching the parameterless signature.
        Dim results() As Object = Me.Invoke("canWeTalk", New Object(-1) {})
        Return CType(results(0),Boolean)
    End Function
    
    ''' <summary>
    ''' Uses the same empty argument array as canWeTalk, so both paths send identical requests.
    ''' </summary>
    Public Function BegincanWeTalk(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("canWeTalk", New Object(-1) {}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Unboxes the Boolean from the first result element, exactly as the blocking call does.
    ''' </summary>
    Public Function EndcanWeTalk(ByVal asyncResult As System.IAsyncResult) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Boolean)
    End Function
    
    ''' <summary>
    ''' The Order is serialized with SOAP encoding, and the Order returned is built by deserializing
    ''' the response rather than being the instance passed in, so any values the service fills in
    ''' appear only on the return value.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace:="http://com.test/wsdl/TranscriptionEndpoint")>  _
    Public Function createOrder(ByVal Order_1 As Order) As <System.Xml.Serialization.SoapElementAttribute("result")> Order
        Dim results() As Object = Me.Invoke("createOrder", New Object() {Order_1})
        Return CType(results(0),Order)
    End Function
    
    ''' <summary>
    ''' Same request as createOrder; the result object is obtained only through EndcreateOrder.
    ''' </summary>
    Public Function BegincreateOrder(ByVal Order_1 As Order, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("createOrder", New Object() {Order_1}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' A fault in the create call is rethrown here, not from BegincreateOrder.
    ''' </summary>
    Public Function EndcreateOrder(ByVal asyncResult As System.IAsyncResult) As Order
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Order)
    End Function
    
    ''' <summary>
    ''' Sends a Patient followed by a Boolean; the returned Patient is a new object deserialized
    ''' from the response.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace:="http://com.test/wsdl/TranscriptionEndpoint")>  _
    Public Function createPatient(ByVal Patient_1 As Patient, ByVal boolean_2 As Boolean) As <System.Xml.Serialization.SoapElementAttribute("result")> Patient
        ' The Boolean is boxed into the argument array, and its place after Patient_1 must match
        ' the parameter list, since Invoke pairs elements with parameters by position.
        Dim results() As Object = Me.Invoke("createPatient", New Object() {Patient_1, boolean_2})
        Return CType(results(0),Patient)
    End Function
    
    Public Function BegincreatePatient(ByVal Patient_1 As Patient, ByVal boolean_2 As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("createPatient", New Object() {Patient_1, boolean_2}, callback, asyncState)
    End Function
    
    Public Function EndcreatePatient(ByVal asyncResult As System.IAsyncResult) As Patient
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Patient)
    End Function
    
    ''' <summary>
    ''' The result is declared base64Binary, so the bytes travel as base64 text in which every 3
    ''' bytes become 4 characters; a 300-byte result arrives as 400 characters and is decoded back
    ''' to 300 bytes before the cast.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace:="http://com.test/wsdl/TranscriptionEndpoint")>  _
    Public Function getBytes(ByVal int_1 As Integer) As <System.Xml.Serialization.SoapElementAttribute("result", DataType:="base64Binary")> Byte()
        Dim results() As Object = Me.Invoke("getBytes", New Object() {int_1})
        ' A cast to an array type is a reference conversion, so a Nothing result comes back as
        ' Nothing rather than as an empty array.
        Return CType(results(0),Byte())
    End Function
    
    ''' <summary>
    ''' The asynchronous form is serialized from the blocking method's metadata, so the same base64
    ''' encoding applies to its result.
    ''' </summary>
    Public Function BegingetBytes(ByVal int_1 As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("getBytes", New Object() {int_1}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Returns the decoded byte array once the response has arrived.
    ''' </summary>
    Public Function EndgetBytes(ByVal asyncResult As System.IAsyncResult) As Byte()
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Byte())
    End Function
    
    ''' <summary>
    ''' Two Integer arguments in declared order; like getBytes, the result is base64 text decoded
    ''' into a byte array.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace:="http://com.test/wsdl/TranscriptionEndpoint")>  _
    Public Function getReport(ByVal int_1 As Integer, ByVal int_2 As Integer) As <System.Xml.Serialization.SoapElementAttribute("result", DataType:="base64Binary")> Byte()
        Dim results() As Object = Me.Invoke("getReport", New Object() {int_1, int_2})
        Return CType(results(0),Byte())
    End Function
    
    ''' <summary>
    ''' Argument order int_1, int_2 must match the blocking method's parameters, whose metadata
    ''' BeginInvoke uses.
    ''' </summary>
    Public Function BegingetReport(ByVal int_1 As Integer, ByVal int_2 As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("getReport", New Object() {int_1, int_2}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Decoding from base64 has already happened by the time EndInvoke hands back the array.
    ''' </summary>
    Public Function EndgetReport(ByVal asyncResult As System.IAsyncResult) As Byte()
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Byte())
    End Function
    
    ''' <summary>
    ''' Returns a ResultsetHolder deserialized from the response; the same return type and cast
    ''' pattern recur across the search methods below.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace:="http://com.test/wsdl/TranscriptionEndpoint")>  _
    Public Function getUserAccounts(ByVal int_1 As Integer) As <System.Xml.Serialization.SoapElementAttribute("result")> ResultsetHolder
        ' The single Integer is the only RPC parameter, sent under the element name int_1.
        Dim results() As Object = Me.Invoke("getUserAccounts", New Object() {int_1})
        Return CType(results(0),ResultsetHolder)
    End Function
    
    Public Function BegingetUserAccounts(ByVal int_1 As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("getUserAccounts", New Object() {int_1}, callback, asyncState)
    End Function
    
    Public Function EndgetUserAccounts(ByVal asyncResult As System.IAsyncResult) As ResultsetHolder
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),ResultsetHolder)
    End Function
    
    ''' <summary>
    ''' One string in, one Integer out.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace:="http://com.test/wsdl/TranscriptionEndpoint")>  _
    Public Function getUserId(ByVal String_1 As String) As <System.Xml.Serialization.SoapElementAttribute("result")> Integer
        Dim results() As Object = Me.Invoke("getUserId", New Object() {String_1})
        ' CType unboxes the Integer; if the result element deserialized to Nothing, VB's
        ' conversion of Nothing to Integer would yield 0 rather than throw.
        Return CType(results(0),Integer)
    End Function
    
    Public Function BegingetUserId(ByVal String_1 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("getUserId", New Object() {String_1}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Same unboxing as getUserId, applied after the asynchronous response completes.
    ''' </summary>
    Public Function EndgetUserId(ByVal asyncResult As System.IAsyncResult) As Integer
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Integer)
    End Function
    
    ''' <summary>
    ''' Sends a Bookmark array and a Report; the array goes as a SOAP-encoded array whose element
    ''' type is among those registered by the class-level SoapInclude attributes. The returned
    ''' Bookmark array is a new array built from the response.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace:="http://com.test/wsdl/TranscriptionEndpoint")>  _
    Public Function loadBookmarks(ByVal arrayOfBookmark_1() As Bookmark, ByVal Report_2 As Report) As <System.Xml.Serialization.SoapElementAttribute("result")> Bookmark()
        ' The whole array is one element of the argument array, so it counts as a single RPC
        ' parameter.
        Dim results() As Object = Me.Invoke("loadBookmarks", New Object() {arrayOfBookmark_1, Report_2})
        Return CType(results(0),Bookmark())
    End Function
    
    ''' <summary>
    ''' Passes the caller's Bookmark array into the request.
    ''' </summary>
    Public Function BeginloadBookmarks(ByVal arrayOfBookmark_1() As Bookmark, ByVal Report_2 As Report, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("loadBookmarks", New Object() {arrayOfBookmark_1, Report_2}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Casts the first result element to Bookmark(); a Nothing result passes through unchanged.
    ''' </summary>
    Public Function EndloadBookmarks(ByVal asyncResult As System.IAsyncResult) As Bookmark()
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Bookmark())
    End Function
    
    ''' <summary>
    ''' Operation with no return value; success means only that Invoke returned without throwing.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace:="http://com.test/wsdl/TranscriptionEndpoint")>  _
    Public Sub raiseException(ByVal int_1 As Integer)
        ' The result array is discarded because the response carries no return element; a SOAP
        ' fault still raises SoapException here.
        Me.Invoke("raiseException", New Object() {int_1})
    End Sub
    
    ''' <summary>
    ''' Starts the void call asynchronously; completion is signalled through callback or the
    ''' returned IAsyncResult.
    ''' </summary>
    Public Function BeginraiseException(ByVal int_1 As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("raiseException", New Object() {int_1}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Must still be called even though nothing is returned, because this is where a failure of the
    ''' asynchronous call is rethrown.
    ''' </summary>
    Public Sub EndraiseException(ByVal asyncResult As System.IAsyncResult)
        Me.EndInvoke(asyncResult)
    End Sub
    
    ''' <summary>
    ''' Sends an Order example followed by two Integers; their order on the wire follows this
    ''' parameter list.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace:="http://com.test/wsdl/TranscriptionEndpoint")>  _
    Public Function searchOrder(ByVal Order_1 As Order, ByVal int_2 As Integer, ByVal int_3 As Integer) As <System.Xml.Serialization.SoapElementAttribute("result")> ResultsetHolder
        ' The three arguments are boxed in declared order; swapping int_2 and int_3 here would
        ' silently swap them for the service.
        Dim results() As Object = Me.Invoke("searchOrder", New Object() {Order_1, int_2, int_3})
        Return CType(results(0),ResultsetHolder)
    End Function
    
    Public Function BeginsearchOrder(ByVal Order_1 As Order, ByVal int_2 As Integer, ByVal int_3 As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("searchOrder", New Object() {Order_1, int_2, int_3}, callback, asyncState)
    End Function
    
    Public Function EndsearchOrder(ByVal asyncResult As System.IAsyncResult) As ResultsetHolder
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),ResultsetHolder)
    End Function
    
    ''' <summary>
    ''' Single Order argument, returning a ResultsetHolder through the same result-index-0 cast as
    ''' the other searches.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace:="http://com.test/wsdl/TranscriptionEndpoint")>  _
    Public Function searchOrderRoutingSlip(ByVal Order_1 As Order) As <System.Xml.Serialization.SoapElementAttribute("result")> ResultsetHolder
        Dim results() As Object = Me.Invoke("searchOrderRoutingSlip", New Object() {Order_1})
        Return CType(results(0),ResultsetHolder)
    End Function
    
    Public Function BeginsearchOrderRoutingSlip(ByVal Order_1 As Order, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("searchOrderRoutingSlip", New Object() {Order_1}, callback, asyncState)
    End Function
    
    Public Function EndsearchOrderRoutingSlip(ByVal asyncResult As System.IAsyncResult) As ResultsetHolder
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),ResultsetHolder)
    End Function
    
    ''' <summary>
    ''' Four arguments, Patient, two Integers and a Boolean, each sent under its parameter name.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace:="http://com.test/wsdl/TranscriptionEndpoint")>  _
    Public Function searchPatient(ByVal Patient_1 As Patient, ByVal int_2 As Integer, ByVal int_3 As Integer, ByVal boolean_4 As Boolean) As <System.Xml.Serialization.SoapElementAttribute("result")> ResultsetHolder
        ' Argument positions mirror the signature; Invoke maps position 3 to boolean_4.
        Dim results() As Object = Me.Invoke("searchPatient", New Object() {Patient_1, int_2, int_3, boolean_4})
        Return CType(results(0),ResultsetHolder)
    End Function
    
    Public Function BeginsearchPatient(ByVal Patient_1 As Patient, ByVal int_2 As Integer, ByVal int_3 As Integer, ByVal boolean_4 As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("searchPatient", New Object() {Patient_1, int_2, int_3, boolean_4}, callback, asyncState)
    End Function
    
    Public Function EndsearchPatient(ByVal asyncResult As System.IAsyncResult) As ResultsetHolder
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),ResultsetHolder)
    End Function
    
    ''' <summary>
    ''' Same arguments as searchPatient plus a fifth Integer. Invoke blocks until the response
    ''' arrives or the inherited Timeout, 100000 ms unless changed, runs out, which raises a
    ''' WebException.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace:="http://com.test/wsdl/TranscriptionEndpoint")>  _
    Public Function searchPatientWaitTest(ByVal Patient_1 As Patient, ByVal int_2 As Integer, ByVal int_3 As Integer, ByVal boolean_4 As Boolean, ByVal int_5 As Integer) As <System.Xml.Serialization.SoapElementAttribute("result")> ResultsetHolder
        Dim results() As Object = Me.Invoke("searchPatientWaitTest", New Object() {Patient_1, int_2, int_3, boolean_4, int_5})
        Return CType(results(0),ResultsetHolder)
    End Function
    
    ''' <summary>
    ''' Lets a long-running call proceed without blocking the caller; Timeout still applies to the
    ''' underlying request.
    ''' </summary>
    Public Function BeginsearchPatientWaitTest(ByVal Patient_1 As Patient, ByVal int_2 As Integer, ByVal int_3 As Integer, ByVal boolean_4 As Boolean, ByVal int_5 As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("searchPatientWaitTest", New Object() {Patient_1, int_2, int_3, boolean_4, int_5}, callback, asyncState)
    End Function
    
    Public Function EndsearchPatientWaitTest(ByVal asyncResult As System.IAsyncResult) As ResultsetHolder
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),ResultsetHolder)
    End Function
    
    ''' <summary>
    ''' Five arguments: Physician, a Boolean, then three Integers, in that order.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace:="http://com.test/wsdl/TranscriptionEndpoint")>  _
    Public Function searchPhysician(ByVal Physician_1 As Physician, ByVal boolean_2 As Boolean, ByVal int_3 As Integer, ByVal int_4 As Integer, ByVal int_5 As Integer) As <System.Xml.Serialization.SoapElementAttribute("result")> ResultsetHolder
        Dim results() As Object = Me.Invoke("searchPhysician", New Object() {Physician_1, boolean_2, int_3, int_4, int_5})
        Return CType(results(0),ResultsetHolder)
    End Function
    
    Public Function BeginsearchPhysician(ByVal Physician_1 As Physician, ByVal boolean_2 As Boolean, ByVal int_3 As Integer, ByVal int_4 As Integer, ByVal int_5 As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("searchPhysician", New Object() {Physician_1, boolean_2, int_3, int_4, int_5}, callback, asyncState)
    End Function
    
    Public Function EndsearchPhysician(ByVal asyncResult As System.IAsyncResult) As ResultsetHolder
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),ResultsetHolder)
    End Function
    
    ''' <summary>
    ''' Report example plus two Integers.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace:="http://com.test/wsdl/TranscriptionEndpoint")>  _
    Public Function searchReport(ByVal Report_1 As Report, ByVal int_2 As Integer, ByVal int_3 As Integer) As <System.Xml.Serialization.SoapElementAttribute("result")> ResultsetHolder
        Dim results() As Object = Me.Invoke("searchReport", New Object() {Report_1, int_2, int_3})
        Return CType(results(0),ResultsetHolder)
    End Function
    
    Public Function BeginsearchReport(ByVal Report_1 As Report, ByVal int_2 As Integer, ByVal int_3 As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("searchReport", New Object() {Report_1, int_2, int_3}, callback, asyncState)
    End Function
    
    Public Function EndsearchReport(ByVal asyncResult As System.IAsyncResult) As ResultsetHolder
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),ResultsetHolder)
    End Function
    
    ''' <summary>
    ''' Single Report argument; returns a ResultsetHolder.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace:="http://com.test/wsdl/TranscriptionEndpoint")>  _
    Public Function searchRoutingSlip(ByVal Report_1 As Report) As <System.Xml.Serialization.SoapElementAttribute("result")> ResultsetHolder
        Dim results() As Object = Me.Invoke("searchRoutingSlip", New Object() {Report_1})
        Return CType(results(0),ResultsetHolder)
    End Function
    
    Public Function BeginsearchRoutingSlip(ByVal Report_1 As Report, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("searchRoutingSlip", New Object() {Report_1}, callback, asyncState)
    End Function
    
    Public Function EndsearchRoutingSlip(ByVal asyncResult As System.IAsyncResult) As ResultsetHolder
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),ResultsetHolder)
    End Function
    
    ''' <summary>
    ''' Transcriptionist, a Boolean and two Integers, sent in declared order.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace:="http://com.test/wsdl/TranscriptionEndpoint")>  _
    Public Function searchTranscriptionist(ByVal Transcriptionist_1 As Transcriptionist, ByVal boolean_2 As Boolean, ByVal int_3 As Integer, ByVal int_4 As Integer) As <System.Xml.Serialization.SoapElementAttribute("result")> ResultsetHolder
        Dim results() As Object = Me.Invoke("searchTranscriptionist", New Object() {Transcriptionist_1, boolean_2, int_3, int_4})
        Return CType(results(0),ResultsetHolder)
    End Function
    
    Public Function BeginsearchTranscriptionist(ByVal Transcriptionist_1 As Transcriptionist, ByVal boolean_2 As Boolean, ByVal int_3 As Integer, ByVal int_4 As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("searchTranscriptionist", New Object() {Transcriptionist_1, boolean_2, int_3, int_4}, callback, asyncState)
    End Function
    
    Public Function EndsearchTranscriptionist(ByVal asyncResult As System.IAsyncResult) As ResultsetHolder
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),ResultsetHolder)
    End Function
    
    ''' <summary>
    ''' Voice example plus two Integers.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace:="http://com.test/wsdl/TranscriptionEndpoint")>  _
    Public Function searchVoice(ByVal Voice_1 As Voice, ByVal int_2 As Integer, ByVal int_3 As Integer) As <System.Xml.Serialization.SoapElementAttribute("result")> ResultsetHolder
        Dim results() As Object = Me.Invoke("searchVoice", New Object() {Voice_1, int_2, int_3})
        Return CType(results(0),ResultsetHolder)
    End Function
    
    Public Function BeginsearchVoice(ByVal Voice_1 As Voice, ByVal int_2 As Integer, ByVal int_3 As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("searchVoice", New Object() {Voice_1, int_2, int_3}, callback, asyncState)
    End Function
    
    Public Function EndsearchVoice(ByVal asyncResult As System.IAsyncResult) As ResultsetHolder
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),ResultsetHolder)
    End Function
    
    ''' <summary>
    ''' Worktype, a Boolean and two Integers, matching the argument shape of searchTranscriptionist.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace:="http://com.test/wsdl/TranscriptionEndpoint")>  _
    Public Function searchWorktype(ByVal Worktype_1 As Worktype, ByVal boolean_2 As Boolean, ByVal int_3 As Integer, ByVal int_4 As Integer) As <System.Xml.Serialization.SoapElementAttribute("result")> ResultsetHolder
        Dim results() As Object = Me.Invoke("searchWorktype", New Object() {Worktype_1, boolean_2, int_3, int_4})
        Return CType(results(0),ResultsetHolder)
    End Function
    
    Public Function BeginsearchWorktype(ByVal Worktype_1 As Worktype, ByVal boolean_2 As Boolean, ByVal int_3 As Integer, ByVal int_4 As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("searchWorktype", New Object() {Worktype_1, boolean_2, int_3, int_4}, callback, asyncState)
    End Function
    
    Public Function EndsearchWorktype(ByVal asyncResult As System.IAsyncResult) As ResultsetHolder
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),ResultsetHolder)
    End Function
    
    ''' <summary>
    ''' The SoapElement attribute on the parameter sends the bytes as base64 text, 4 characters per
    ''' 3 bytes; nothing is returned.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace:="http://com.test/wsdl/TranscriptionEndpoint")>  _
    Public Sub sendBytes(<System.Xml.Serialization.SoapElementAttribute(DataType:="base64Binary")> ByVal arrayOfbyte_1() As Byte)
        Me.Invoke("sendBytes", New Object() {arrayOfbyte_1})
    End Sub
    
    ''' <summary>
    ''' Carries no SoapElement attribute, yet serializes the bytes exactly as sendBytes does,
    ''' because BeginInvoke uses the metadata of the method named "sendBytes".
    ''' </summary>
    Public Function BeginsendBytes(ByVal arrayOfbyte_1() As Byte, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("sendBytes", New Object() {arrayOfbyte_1}, callback, asyncState)
    End Function
    
    Public Sub EndsendBytes(ByVal asyncResult As System.IAsyncResult)
        Me.EndInvoke(asyncResult)
    End Sub
    
    ''' <summary>
    ''' One string argument and no result; a SOAP fault raises SoapException from Invoke.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace:="http://com.test/wsdl/TranscriptionEndpoint")>  _
    Public Sub setCurrentAccount(ByVal String_1 As String)
        Me.Invoke("setCurrentAccount", New Object() {String_1})
    End Sub
    
    Public Function BeginsetCurrentAccount(ByVal String_1 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("setCurrentAccount", New Object() {String_1}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Completes the call and rethrows any fault; there is no value to return.
    ''' </summary>
    Public Sub EndsetCurrentAccount(ByVal asyncResult As System.IAsyncResult)
        Me.EndInvoke(asyncResult)
    End Sub
    
    ''' <summary>
    ''' An Integer followed by a byte array sent as base64; only the array parameter carries the
    ''' base64 attribute.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace:="http://com.test/wsdl/TranscriptionEndpoint")>  _
    Public Sub submitADT(ByVal int_1 As Integer, <System.Xml.Serialization.SoapElementAttribute(DataType:="base64Binary")> ByVal arrayOfbyte_2() As Byte)
        Me.Invoke("submitADT", New Object() {int_1, arrayOfbyte_2})
    End Sub
    
    ''' <summary>
    ''' Same argument order as submitADT; encoding again follows the blocking method's attributes.
    ''' </summary>
    Public Function BeginsubmitADT(ByVal int_1 As Integer, ByVal arrayOfbyte_2() As Byte, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("submitADT", New Object() {int_1, arrayOfbyte_2}, callback, asyncState)
    End Function
    
    Public Sub EndsubmitADT(ByVal asyncResult As System.IAsyncResult)
        Me.EndInvoke(asyncResult)
    End Sub
    
    ''' <summary>
    ''' Sends a Report, a RoutingSlip array, a Boolean and a base64 byte array, and returns an
    ''' Integer. RoutingSlip is one of the types registered by the class-level SoapInclude
    ''' attributes.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace:="http://com.test/wsdl/TranscriptionEndpoint")>  _
    Public Function submitReport(ByVal Report_1 As Report, ByVal arrayOfRoutingSlip_2() As RoutingSlip, ByVal boolean_3 As Boolean, <System.Xml.Serialization.SoapElementAttribute(DataType:="base64Binary")> ByVal arrayOfbyte_4() As Byte) As <System.Xml.Serialization.SoapElementAttribute("result")> Integer
        ' All four arguments go in one array, in signature order; the RoutingSlip array occupies a
        ' single position.
        Dim results() As Object = Me.Invoke("submitReport", New Object() {Report_1, arrayOfRoutingSlip_2, boolean_3, arrayOfbyte_4})
        Return CType(results(0),Integer)
    End Function
    
    Public Function BeginsubmitReport(ByVal Report_1 As Report, ByVal arrayOfRoutingSlip_2() As RoutingSlip, ByVal boolean_3 As Boolean, ByVal arrayOfbyte_4() As Byte, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("submitReport", New Object() {Report_1, arrayOfRoutingSlip_2, boolean_3, arrayOfbyte_4}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Unboxes the Integer result after the asynchronous submit completes.
    ''' </summary>
    Public Function EndsubmitReport(ByVal asyncResult As System.IAsyncResult) As Integer
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Integer)
    End Function
    
    ''' <summary>
    ''' Takes seven arguments: base64 bytes, a string, a VoiceWorktype, a Physician and three more
    ''' strings; returns a Voice deserialized from the response.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace:="http://com.test/wsdl/TranscriptionEndpoint")>  _
    Public Function submitVoice(<System.Xml.Serialization.SoapElementAttribute(DataType:="base64Binary")> ByVal arrayOfbyte_1() As Byte, ByVal String_2 As String, ByVal VoiceWorktype_3 As VoiceWorktype, ByVal Physician_4 As Physician, ByVal String_5 As String, ByVal String_6 As String, ByVal String_7 As String) As <System.Xml.Serialization.SoapElementAttribute("result")> Voice
        ' The seven positions must line up with the parameter list, since three of them are plain
        ' strings that the serializer cannot tell apart by type.
        Dim results() As Object = Me.Invoke("submitVoice", New Object() {arrayOfbyte_1, String_2, VoiceWorktype_3, Physician_4, String_5, String_6, String_7})
        Return CType(results(0),Voice)
    End Function
    
    ''' <summary>
    ''' Passes the same seven arguments; callback and asyncState are not sent to the service.
    ''' </summary>
    Public Function BeginsubmitVoice(ByVal arrayOfbyte_1() As Byte, ByVal String_2 As String, ByVal VoiceWorktype_3 As VoiceWorktype, ByVal Physician_4 As Physician, ByVal String_5 As String, ByVal String_6 As String, ByVal String_7 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("submitVoice", New Object() {arrayOfbyte_1, String_2, VoiceWorktype_3, Physician_4, String_5, String_6, String_7}, callback, asyncState)
    End Function
    
    Public Function EndsubmitVoice(ByVal asyncResult As System.IAsyncResult) As Voice
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Voice)
    End Function
    
    ''' <summary>
    ''' Sends an Order and returns an Integer result element.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace:="http://com.test/wsdl/TranscriptionEndpoint")>  _
    Public Function updateOrder(ByVal Order_1 As Order) As <System.Xml.Serialization.SoapElementAttribute("result")> Integer
        Dim results() As Object = Me.Invoke("updateOrder", New Object() {Order_1})
        ' Unboxes the Integer from the first result element, as the other Integer-returning calls
        ' do.
        Return CType(results(0),Integer)
    End Function
    
    Public Function BeginupdateOrder(ByVal Order_1 As Order, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("updateOrder", New Object() {Order_1}, callback, asyncState)
    End Function
    
    Public Function EndupdateOrder(ByVal asyncResult As System.IAsyncResult) As Integer
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Integer)
    End Function
    
    ''' <summary>
    ''' Sends a Patient and returns an Integer; the Patient passed in is not updated from the
    ''' response.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace:="http://com.test/wsdl/TranscriptionEndpoint")>  _
    Public Function updatePatient(ByVal Patient_1 As Patient) As <System.Xml.Serialization.SoapElementAttribute("result")> Integer
        Dim results() As Object = Me.Invoke("updatePatient", New Object() {Patient_1})
        Return CType(results(0),Integer)
    End Function
    
    Public Function BeginupdatePatient(ByVal Patient_1 As Patient, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("updatePatient", New Object() {Patient_1}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Must receive the IAsyncResult from BeginupdatePatient; waits if needed, then unboxes the
    ''' Integer result.
    ''' </summary>
    Public Function EndupdatePatient(ByVal asyncResult As System.IAsyncResult) As Integer
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Integer)
    End Function
End Class
