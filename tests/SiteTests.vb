''' <summary>Runs against the site that serve.sh starts on http://127.0.0.1:8391/.</summary>
Public Class SiteTests

    Private Shared ReadOnly Client As New HttpClient With {.BaseAddress = New Uri("http://127.0.0.1:8391/")}

    <Fact>
    Public Sub PageShowsTheYearsAndExecute()
        ' Blocking on .Result keeps the test synchronous.
        Dim page As String = Client.GetStringAsync("WebForm1.aspx").Result
        Assert.Contains("<select name=""lstPicYear""", page)
        Assert.Contains(">2003</option>", page)
        Assert.Contains("<input type=""submit"" name=""cmdExecute"" value=""Execute""", page)
    End Sub

    ' Mono went on with the page after Response.End in some requests, so each year is asked several times.
    <Fact>
    Public Sub ExecuteSendsTheReportForTheYearAlone()
        Dim page As String = Client.GetStringAsync("WebForm1.aspx").Result
        Dim form As New Dictionary(Of String, String) From {{"cmdExecute", "Execute"}}
        For Each field As String In {"__VIEWSTATE", "__EVENTVALIDATION"}
            ' The hidden state fields from the first GET are posted back so the page accepts the
            ' post as a click on cmdExecute; if a field is absent, Groups(1).Value is an empty
            ' string.
            form(field) = Regex.Match(page, "id=""" & field & """ value=""([^""]*)""").Groups(1).Value
        Next
        For attempt As Integer = 0 To 39
            ' Mod binds tighter than +, so attempts 0, 1, 2, 3 give 2003, 2004, 2005, 2003; over
            ' 40 attempts, 2003 is sent 14 times and the other years 13 each.
            Dim year As String = (2003 + attempt Mod 3).ToString()
            form("lstPicYear") = year
            Dim answer As HttpResponseMessage = Client.PostAsync("WebForm1.aspx", New FormUrlEncodedContent(form)).Result
            Assert.Equal("filename=""ManufacturingByMachineReport.HTM""", String.Join(",", answer.Content.Headers.GetValues("Content-Disposition")))
            Assert.Equal("text/html", answer.Content.Headers.ContentType.MediaType)
            ' The expected body is exactly the stub's rendering for the single parameter Year, so
            ' any page markup written after the report makes the equality fail.
            Assert.Equal("<HTML><BODY><H1>/MaxMinReports/BIStudioDeploy/Manufacturing By Machine Report</H1><P>Year: " & year & "</P></BODY></HTML>",
                         answer.Content.ReadAsStringAsync().Result)
        Next
    End Sub

End Class
