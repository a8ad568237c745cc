' Plain data classes that carry the transcription service's records over SOAP, with no logic of
' their own. Each class is a set of public fields that the XML serializer reads and writes
' directly. Larger records nest the smaller ones: Report holds an Order, a Voice, a Patient, a
' Worktype, a Transcriptionist and two Physician references; Order and Voice each hold a Patient
' and a Physician; Voice holds a VoiceWorktype. Dates and most identifiers travel as strings, and
' this code never parses or checks them.
Imports System.Xml.Serialization
''' <summary>
''' SoapTypeAttribute fixes the XML type name and namespace used in SOAP-encoded messages, so both
''' strings must match what the service expects. Renaming a class leaves the wire name unchanged,
''' but renaming a field changes the element it maps to.
''' </summary>
<SoapType("Order", "http://com.test/types/TranscriptionEndpoint")> _
Public Class Order
        ''' <summary>
        ''' Every field is left at its default until a caller or the serializer fills it: Nothing
        ''' for strings and nested records, 0 for integers, False for booleans.
        ''' </summary>
        Public accountNumber As String
        Public admitDate As String
        Public assignedBed As String
        Public assignedBuilding As String
        Public assignedFloor As String
        Public assignedLocDesc As String
        Public assignedPoc As String
        Public assignedRoom As String
        Public creationDate As String
        Public dateOfService As String
        Public description As String
        Public dischargeDate As String
        Public encounterId As String
        Public enteredBy As String
        Public enteringOrganization As String
        Public entryLocation As String
        Public id As String
        ''' <summary>
        ''' Nested records are separate objects, so an Order built by hand has no Physician or
        ''' Patient until one is assigned.
        ''' </summary>
        Public orderingPhysician As Physician
        Public patient As Patient
        ''' <summary>
        ''' The service's integer codes are stored as they arrive, and no enum or range check
        ''' applies to them here.
        ''' </summary>
        Public resultStatus As Integer
        ''' <summary>
        ''' These two strings sit beside the record data in the same type, so a single Order
        ''' instance can also carry a date range.
        ''' </summary>
        Public searchDOSFrom As String
        Public searchDOSTo As String
        Public tag As String
    End Class

<SoapType("Physician", "http://com.test/types/TranscriptionEndpoint")> _
Public Class Physician
        Public faxEnabled As Boolean
        Public faxNumber As String
        Public firstName As String
        Public id As String
        Public lastName As String
        Public middleName As String
        Public physicianType As Integer
        Public title As String
    End Class


   <SoapType("RoutingSlip", "http://com.test/types/TranscriptionEndpoint")> _
  Public Class RoutingSlip
        ''' <summary>
        ''' The physician type is stored here and also inside Physician itself, and nothing in this
        ''' code keeps the two values in step.
        ''' </summary>
        Public physician As Physician
        Public physicianType As Integer
    End Class

<SoapType("Worktype", "http://com.test/types/TranscriptionEndpoint")> _
Public Class Worktype
        Public description As String
        Public name As String
    End Class


  <SoapType("VoiceWorktype", "http://com.test/types/TranscriptionEndpoint")> _
  Public Class VoiceWorktype
        Public description As String
        Public id As String
    End Class


  <SoapType("Voice", "http://com.test/types/TranscriptionEndpoint")> _
  Public Class Voice
        Public creationDate As String
        Public dictatingPhysician As Physician
        Public duration As String
        ''' <summary>
        ''' Square brackets are needed because Error is a reserved word in Visual Basic; the field
        ''' is still serialized under the name error.
        ''' </summary>
        Public [error] As String
        Public extSystem As String
        Public filename As String
        Public filesize As String
        Public filetype As String
        Public installId As String
        Public mrn As String
        Public patient As Patient
        Public priority As String
        Public sourceDevice As String
        Public status As Integer
        Public transAccount As String
        Public transId As String
        Public voiceId As String
        ''' <summary>
        ''' Voice uses VoiceWorktype (description and id), while Report uses the separate Worktype
        ''' class (description and name).
        ''' </summary>
        Public worktype As VoiceWorktype
    End Class

<SoapType("Patient", "http://com.test/types/TranscriptionEndpoint")> _
Public Class Patient
        Public dob As String
        Public externalId As String
        Public firstName As String
        Public gender As String
        Public lastName As String
        Public middleName As String
        Public mothersId As String
        Public mothersMaidenName As String
        Public mrn As String
        Public nationality As String
        Public religion As String
        Public ssn As String
    End Class

<SoapType("Transcriptionist", "http://com.test/types/TranscriptionEndpoint")> _
Public Class Transcriptionist
        Public firstName As String
        Public id As String
        Public lastName As String
    End Class

<SoapType("Report", "http://com.test/types/TranscriptionEndpoint")> _
Public Class Report
        ''' <summary>
        ''' Two fields share the Physician type, and Report also reaches a third physician through
        ''' order.orderingPhysician.
        ''' </summary>
        Public dictating As Physician
        Public displayId As String
        Public documentType As String
        Public firstReportInTrans As String
        Public id As String
        Public lastModifiedDate As String
        Public order As Order
        Public patient As Patient
        Public referring As Physician
        Public reportCreationDate As String
        ''' <summary>
        ''' The searchBegin and searchEnd pairs, along with the integer search fields below, are
        ''' declared on the same type as the report data itself.
        ''' </summary>
        Public searchBeginCreationDate As String
        Public searchBeginDateOfService As String
        Public searchBeginLastModifiedDate As String
        Public searchEndCreationDate As String
        Public searchEndDateOfService As String
        Public searchEndLastModifiedDate As String
        Public searchIncomplete As Integer
        Public searchRejected As Integer
        Public searchSigned As Integer
        Public searchUnsigned As Integer
        Public signDate As String
        Public signoffPhysicianId As String
        Public status As String
        Public tag As String
        Public templateName As String
        Public transId As String
        Public transcriptionist As Transcriptionist
        Public voice As Voice
        Public voiceId As String
        Public worktype As Worktype
    End Class




  <SoapType("Bookmark", "http://com.test/types/TranscriptionEndpoint")> _
  Public Class Bookmark
        Public name As String
        Public valid As Boolean
        Public value As String
    End Class

   <SoapType("CodedException", "http://com.test/types/TranscriptionEndpoint")> _
   Public Class CodedException
        ''' <summary>
        ''' The fields code and description have the same names as the elements
        ''' ExceptionUtil.translateSoapException looks up in a fault's detail.
        ''' </summary>
        Public code As Integer
        Public description As String
        Public shortDescription As String
        Public message As String
    End Class

    <SoapType("ResultsetHolder", "http://com.test/types/TranscriptionEndpoint")> _
    Public Class ResultsetHolder
        Public chunkSize As Integer
        ''' <summary>
        ''' The contents are typed as Object, so their element type cannot be read from this
        ''' declaration, and the serializer has to resolve each item's type when it reads or writes
        ''' the array.
        ''' </summary>
        Public contents() As Object
        Public currentRecord As Integer
        Public totalRecords As Integer
    End Class
