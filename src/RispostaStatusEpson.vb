' Class tree shaped like the JSON that Json.NET produces from an XML SOAP status reply. Root holds
' the XML declaration and the envelope, the envelope holds the body, and the body holds a Response
' whose attributes and AddInfo child elements are all read as strings.
Imports Newtonsoft.Json

Public Class RispostaStatusEpson


    Public Class AddInfo

        Property elementList As String
        Property lastCommand As String
        Property cpuRel As String
        Property mfRel As String
        Property mfStatus As String
        Property fpStatus As String
    End Class

    Public Class Response
        ''' <summary>
        ''' Json.NET's XML conversion prefixes attribute names with @, so success, code and status
        ''' come from attributes of the response element.
        ''' </summary>
        <JsonProperty("@success")>
        Property success As String

        <JsonProperty("@code")>
        Property code As String

        <JsonProperty("@status")>
        Property status As String
        Property addInfo As AddInfo
    End Class

    Public Class Root
        ''' <summary>
        ''' Json.NET gives the XML declaration the key "?xml".
        ''' </summary>
        <JsonProperty("?xml")>
        Property xml As Xml

        <JsonProperty("soapenv:Envelope")>
        Property soapenvEnvelope As SoapenvEnvelope
    End Class

    Public Class SoapenvBody
        Property response As Response
    End Class

    Public Class SoapenvEnvelope
        <JsonProperty("@xmlns:soapenv")>
        Property xmlnssoapenv As String

        <JsonProperty("soapenv:Body")>
        Property soapenvBody As SoapenvBody
    End Class

    Public Class Xml
        <JsonProperty("@version")>
        Property version As String

        <JsonProperty("@encoding")>
        Property encoding As String
    End Class


End Class
