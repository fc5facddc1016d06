Option Strict Off
Option Explicit On 
Imports System.Web.HttpContext 'used for describing the web object...
Imports MaxMinFrontEndNornenia.localhost  'to be changed for your web service...
Imports System.Net
Imports System.Web.Services

Public Class WebForm1
    Inherits System.Web.UI.Page

    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents cmdExecute As System.Web.UI.WebControls.Button
    Protected WithEvents lstPicYear As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
    End Sub

    ''' <summary>
    ''' Runs the report for the chosen year and sends its HTML as the whole response. On failure it
    ''' sends an error page instead.
    ''' </summary>
    Private Sub cmdExecute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExecute.Click
        Dim rsExec As New ReportExecutionService  'change to match your web reference name...
        Dim rsCreds As New Net.NetworkCredential
        'adjust these appSettings to be your reporting services server
        rsCreds.UserName = WebConfigurationManager.AppSettings("ReportUserName")
        rsCreds.Password = WebConfigurationManager.AppSettings("ReportPassword")
        rsCreds.Domain = WebConfigurationManager.AppSettings("ReportDomain")

        rsExec.Credentials = rsCreds
        ' Sends the credentials with each call up front rather than waiting for a challenge,
        ' across the three SOAP calls below.
        rsExec.PreAuthenticate = True
        Dim RSurl As String = "/MaxMinReports/BIStudioDeploy/Manufacturing By Machine Report"
        Dim reportFormat As String = "HTML4.0"
        Dim deviceinfo As String
        deviceinfo = "<DeviceInfo><Toolbar>False</Toolbar><Parameters>False</Parameters><DocMap>True</DocMap><Zoom>100</Zoom></DeviceInfo>"

        ' Year is the only parameter sent. Its name must match the report's parameter name.
        Dim rptParams(0) As ParameterValue
        Dim rptParam As New ParameterValue
        rptParam.Name = "Year"
        rptParam.Value = Me.lstPicYear.SelectedValue
        rptParams(0) = rptParam
        Dim historyID As String = Nothing
        Dim encoding As String
        Dim warnings() As [Warning] = Nothing
        Dim streamIDs() As String = Nothing
        Dim RenderedBytes As Byte() = Nothing

        ' The header must be attached before LoadReport. It carries the execution ID, which ties
        ' SetExecutionParameters and Render to the same loaded report.
        rsExec.ExecutionHeaderValue = New ExecutionHeader
        ' These two calls sit outside the Try, so their failures skip the error page below.
        rsExec.LoadReport(RSurl, historyID)
        rsExec.SetExecutionParameters(rptParams, "en-us")

        Try
            RenderedBytes = rsExec.Render(reportFormat, deviceinfo, _
            "", encoding, "", _
            warnings, streamIDs)
            ' Clears the buffered page output so only the rendered report bytes are sent.
            Response.Clear()
            Current.Response.ClearHeaders()
            Current.Response.ClearContent()

            Current.Response.ContentType = "text/html"
            Current.Response.AppendHeader("Content-Disposition", "filename=""ManufacturingByMachineReport.HTM""")
            Current.Response.BinaryWrite(RenderedBytes)
            Current.Response.End()

        Catch ex As System.Exception
            ' Response.End aborts the thread, and that exception reaches this Catch. Matching its
            ' type keeps the error page from replacing a report already sent; it is thrown again,
            ' as Mono does not always go on with the abort by itself.
            If Not TypeOf ex Is Threading.ThreadAbortException Then
                Current.Response.ClearHeaders()
                Current.Response.ClearContent()
                Current.Response.ContentType = "text/html"
                Current.Response.Write("<HTML><BODY><H1>Error</H1><br><br>" & ex.Message & "</BODY></HTML>")
                Current.Response.End()
            Else
                Throw
            End If
        End Try
    End Sub


End Class
