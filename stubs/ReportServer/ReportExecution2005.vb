''' <summary>
''' A stand-in for the report server, which cannot be had here. It keeps its executions in memory by
''' ID and renders a report as a plain HTML page of its path and parameter values.
''' </summary>
<WebService(Namespace:=ReportExecutionService.Ns)>
Public Class ReportExecution2005
    Inherits WebService

    Private Class Execution
        Public ReportPath As String
        Public Parameters() As ParameterValue = {}
    End Class

    Private Shared ReadOnly Executions As New ConcurrentDictionary(Of String, Execution)

    Public ExecutionHeaderValue As ExecutionHeader

    <WebMethod(), SoapHeader("ExecutionHeaderValue", Direction:=SoapHeaderDirection.InOut)>
    Public Function LoadReport(ByVal Report As String, ByVal HistoryID As String) As <XmlElement("executionInfo")> ExecutionInfo
        ExecutionHeaderValue = New ExecutionHeader With {.ExecutionID = Guid.NewGuid().ToString("N")}
        Executions(ExecutionHeaderValue.ExecutionID) = New Execution With {.ReportPath = Report}
        Return New ExecutionInfo
    End Function

    <WebMethod(), SoapHeader("ExecutionHeaderValue", Direction:=SoapHeaderDirection.InOut)>
    Public Function SetExecutionParameters(ByVal Parameters() As ParameterValue, ByVal ParameterLanguage As String) As <XmlElement("executionInfo")> ExecutionInfo
        ' Parameters are stored as given, with no check against the report's defined parameters,
        ' and ParameterLanguage is ignored; the report server itself rejects unknown parameter
        ' names.
        Find().Parameters = Parameters
        Return New ExecutionInfo
    End Function

    <WebMethod(), SoapHeader("ExecutionHeaderValue", Direction:=SoapHeaderDirection.InOut)>
    Public Function Render(ByVal Format As String, ByVal DeviceInfo As String, <Out()> ByRef Extension As String, <Out()> ByRef MimeType As String, <Out()> ByRef Encoding As String, <Out()> ByRef Warnings() As Warning, <Out()> ByRef StreamIds() As String) As <XmlElement("Result", DataType:="base64Binary")> Byte()
        Dim run As Execution = Find()
        ' Only HTML4.0 renders here; the report server also renders other formats such as PDF and
        ' Excel.
        If Format <> "HTML4.0" Then Throw New ArgumentException("The format " & Format & " is not rendered.")
        Dim html As New Text.StringBuilder("<HTML><BODY><H1>" & HttpUtility.HtmlEncode(run.ReportPath) & "</H1>")
        For Each parameter As ParameterValue In run.Parameters
            html.Append("<P>" & HttpUtility.HtmlEncode(parameter.Name & ": " & parameter.Value) & "</P>")
        Next
        Extension = "htm"
        MimeType = "text/html"
        Encoding = "utf-8"
        Warnings = {}
        StreamIds = {}
        Return Text.Encoding.UTF8.GetBytes(html.Append("</BODY></HTML>").ToString())
    End Function

    ''' <summary>The execution that the header names; a fault when there is none.</summary>
    Private Function Find() As Execution
        Dim run As Execution = Nothing
        Dim id As String = If(ExecutionHeaderValue?.ExecutionID, "")
        If Not Executions.TryGetValue(id, run) Then Throw New ArgumentException("No execution " & id & " is loaded.")
        Return run
    End Function

End Class
