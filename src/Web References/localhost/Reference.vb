Namespace localhost

    ''' <summary>
    ''' The web reference to the report server's execution service. Its address is the appSettings
    ''' key MaxMinFrontEndNornenia.localhost.ReportExecutionService of Web.config.
    ''' </summary>
    <WebServiceBinding(Namespace:=ReportExecutionService.Ns)>
    Public Class ReportExecutionService
        Inherits SoapHttpClientProtocol

        ''' <summary>
        ''' Serves both as the binding namespace and as the prefix of each SOAP action, so the
        ''' Render action is Ns &amp; "/Render"; the stub's WebService attribute reads this same
        ''' constant, so client and stub agree on the namespace.
        ''' </summary>
        Public Const Ns As String = "http://schemas.microsoft.com/sqlserver/2005/06/30/reporting/reportingservices"

        ''' <summary>
        ''' Because every method's header is InOut, the header the server returns replaces this
        ''' field after each call. The execution ID set by LoadReport is then sent by later
        ''' SetExecutionParameters and Render calls, so these must run in that order on the same
        ''' instance.
        ''' </summary>
        Public ExecutionHeaderValue As ExecutionHeader

        Public Sub New()
            ' The URL is read once, at construction; if the appSettings key is absent, Url gets
            ' Nothing.
            Url = WebConfigurationManager.AppSettings("MaxMinFrontEndNornenia.localhost.ReportExecutionService")
        End Sub

        <SoapHeader("ExecutionHeaderValue", Direction:=SoapHeaderDirection.InOut)>
        <SoapDocumentMethod(Ns & "/LoadReport")>
        Public Function LoadReport(ByVal Report As String, ByVal HistoryID As String) As <XmlElement("executionInfo")> ExecutionInfo
            ' Invoke returns the response values as an object array whose element 0 is the
            ' method's return value.
            Return Invoke("LoadReport", New Object() {Report, HistoryID})(0)
        End Function

        <SoapHeader("ExecutionHeaderValue", Direction:=SoapHeaderDirection.InOut)>
        <SoapDocumentMethod(Ns & "/SetExecutionParameters")>
        Public Function SetExecutionParameters(ByVal Parameters() As ParameterValue, ByVal ParameterLanguage As String) As <XmlElement("executionInfo")> ExecutionInfo
            Return Invoke("SetExecutionParameters", New Object() {Parameters, ParameterLanguage})(0)
        End Function

        <SoapHeader("ExecutionHeaderValue", Direction:=SoapHeaderDirection.InOut)>
        <SoapDocumentMethod(Ns & "/Render")>
        Public Function Render(ByVal Format As String, ByVal DeviceInfo As String, <Out()> ByRef Extension As String, <Out()> ByRef MimeType As String, <Out()> ByRef Encoding As String, <Out()> ByRef Warnings() As Warning, <Out()> ByRef StreamIds() As String) As <XmlElement("Result", DataType:="base64Binary")> Byte()
            ' Element 0 holds the rendered bytes, and elements 1 to 5 hold the ByRef results in
            ' the order they are declared.
            Dim results() As Object = Invoke("Render", New Object() {Format, DeviceInfo})
            Extension = results(1)
            MimeType = results(2)
            Encoding = results(3)
            Warnings = results(4)
            StreamIds = results(5)
            Return results(0)
        End Function
    End Class

    ''' <summary>
    ''' Name and Value travel as plain strings, so a number such as a year is sent as its text.
    ''' </summary>
    Public Class ParameterValue
        Public Name As String
        Public Value As String
    End Class

    ''' <summary>The SOAP header that carries the execution ID, tying the calls to one loaded report.</summary>
    Public Class ExecutionHeader
        Inherits SoapHeader
        Public ExecutionID As String
    End Class

    Public Class ExecutionInfo
    End Class

    Public Class Warning
    End Class

End Namespace
