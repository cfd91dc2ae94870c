Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports System.Text.RegularExpressions
Imports Xunit

' Tries each job of the data report page over HTTP, against the site that host/start serves with
' tests/ReportData.sql.
Public Class DataReportTests
    ''' <summary>
    ''' Each test loads the report with a GET, then replays postbacks built from the HTML it got
    ''' back, so each later request carries the ViewState of the page it came from. Results are read
    ''' by pulling the two-digit user numbers out of table cells. The client never follows
    ''' redirects, so a test sees a 302 itself. SITE_PORT picks the port, 8080 when unset, and the
    ''' report id is appended to the query.
    ''' </summary>
    Private Shared ReadOnly Url As String = "http://127.0.0.1:" & If(Environment.GetEnvironmentVariable("SITE_PORT"), "8080") & "/admin/passwordresetportal/reporting/datareport.aspx?id="
    Private Shared ReadOnly Client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False})

    Private Shared Function Open(id As String) As String
        ' Result blocks until the body arrives, and a status other than success makes the call
        ' throw.
        Return Client.GetStringAsync(Url & id).Result
    End Function

    ' Posts the page back as a browser does, with its hidden fields and filter boxes.
    Private Shared Function PostBack(page As String, id As String, target As String, Optional argument As String = "", Optional filter As String = Nothing, Optional value As String = Nothing) As HttpResponseMessage
        Dim form As New Dictionary(Of String, String)
        ' The pattern needs type before name and name before value in each tag, and takes only
        ' hidden and text inputs, so buttons and select boxes are posted only when set below.
        For Each field As Match In Regex.Matches(page, "<input type=""(?:hidden|text)"" name=""([^""]+)""[^>]*? value=""([^""]*)""")
            form(field.Groups(1).Value) = WebUtility.HtmlDecode(field.Groups(2).Value)
        Next
        form("__EVENTTARGET") = target
        form("__EVENTARGUMENT") = argument
        If filter IsNot Nothing Then
            ' This name matches the form name the grid writes for each filter box when its
            ' UniqueID is RadGrid1. Setting FilterButton makes the post look like a press of the
            ' Filter button.
            form("RadGrid1$Filter$" & filter) = value
            form("RadGrid1$FilterButton") = "Filter"
        End If
        Return Client.PostAsync(Url & id, New FormUrlEncodedContent(form)).Result
    End Function

    Private Shared Function Text(response As HttpResponseMessage) As String
        Assert.Equal(HttpStatusCode.OK, response.StatusCode)
        Return response.Content.ReadAsStringAsync().Result
    End Function

    ' The user names in the grid's rows, in their order.
    Private Shared Function Users(page As String) As String
        ' Only cells holding exactly user plus two digits count, so a page whose rows are user01
        ' and user02 gives "01 02".
        Return String.Join(" ", Regex.Matches(page, "<td>user(\d\d)</td>").Cast(Of Match).Select(Function(m) m.Groups(1).Value))
    End Function

    <Fact>
    Sub OpensAReportWithItsFirstTenRows()
        Dim page As String = Open("1")
        Assert.Contains("Password Reset Portal Reporting", page)
        Assert.Contains("function onRequestStart(", page)
        Assert.Contains(">Return to Reports</a>", page)
        Assert.Contains(">Export to Excel</a>", page)
        Assert.Contains(">Export to Excel (97 - 2003)</a>", page)
        Assert.Contains("<span id=""ReportName"">Reset Attempts</span>", page)
        Assert.Contains("<span id=""ReportDescription"">Attempts per user</span>", page)
        Assert.Equal("01 02 03 04 05 06 07 08 09 10", Users(page))
    End Sub

    <Fact>
    Sub ShowsEachReportWithItsOwnColumns()
        Dim page As String = Open("2")
        Assert.Contains("Sort$Email", page)
        Assert.Contains("<td>bob@example.com</td><td>1</td>", page)
        Assert.DoesNotContain("UserName", page)
    End Sub

    <Theory>
    <InlineData("99")>
    <InlineData("abc")>
    Sub ShowsAnEmptyReportForAnUnknownId(id As String)
        Dim page As String = Open(id)
        Assert.Contains("<span id=""ReportName""></span>", page)
        Assert.Contains("No records to display.", page)
    End Sub

    <Fact>
    Sub PagesSortsAndFiltersTheGrid()
        Dim page As String = Open("1")
        ' With ten rows to a page, Page$2 shows the two that are left, 11 and 12.
        Assert.Equal("11 12", Users(Text(PostBack(page, "1", "RadGrid1", "Page$2"))))
        Dim sorted As String = Text(PostBack(page, "1", "RadGrid1", "Sort$Attempts"))
        Assert.Equal("01 02 03 04 05 06 07 08 09 10", Users(sorted))
        ' This post is built from the sorted page, whose ViewState already holds the ascending
        ' sort, so the same click turns it descending. Posting from the first page would sort
        ' ascending again.
        Assert.Equal("12 11 10 09 08 07 06 05 04 03", Users(Text(PostBack(sorted, "1", "RadGrid1", "Sort$Attempts"))))
        ' Posted from page 2, the new filter changes the row filter, so the grid goes back to its
        ' first page. r1 is matched by containment, so user10 to user12 pass and user01 does not.
        Dim filtered As String = Text(PostBack(Text(PostBack(page, "1", "RadGrid1", "Page$2")), "1", "", filter:="UserName", value:="r1"))
        Assert.Equal("10 11 12", Users(filtered))
        ' Attempts is not a text column, so its filter is an equality test, which the test expects
        ' only user01 to pass.
        Assert.Equal("01", Users(Text(PostBack(page, "1", "", filter:="Attempts", value:="1"))))
    End Sub

    <Fact>
    Sub ExportsEveryRowToExcel()
        Dim response As HttpResponseMessage = PostBack(Open("1"), "1", "ExportButton")
        Assert.Equal("application/vnd.ms-excel", response.Content.Headers.ContentType.MediaType)
        Assert.Equal("attachment", response.Content.Headers.ContentDisposition.DispositionType)
        Dim file As String = Text(response)
        Assert.Equal("01 02 03 04 05 06 07 08 09 10 11 12", Users(file))
        ' The export holds only data, so none of the grid's filter boxes may appear in it.
        Assert.DoesNotContain("<input", file)
    End Sub

    <Fact>
    Sub ExportsAnExcel97Workbook()
        Dim response As HttpResponseMessage = PostBack(Open("1"), "1", "ExportButton2")
        Assert.Equal("attachment", response.Content.Headers.ContentDisposition.DispositionType)
        Dim file As Byte() = response.Content.ReadAsByteArrayAsync().Result
        ' This checks the file's leading signature, so a text reply such as the HTML export would
        ' fail here.
        Assert.Equal(New Byte() {&HD0, &HCF, &H11, &HE0, &HA1, &HB1, &H1A, &HE1}, file.Take(8))
        ' Strings stored at one byte per character show up as plain text in this decode.
        Dim text As String = Encoding.ASCII.GetString(file)
        Assert.Contains("UserName", text)
        Assert.Contains("user12", text)
    End Sub

    <Fact>
    Sub ReturnsToTheReports()
        Dim response As HttpResponseMessage = PostBack(Open("1"), "1", "ReturnButton")
        ' Found is status 302, seen here because the client does not follow redirects.
        Assert.Equal(HttpStatusCode.Found, response.StatusCode)
        Assert.EndsWith("index.aspx?tab=1", response.Headers.Location.OriginalString)
    End Sub
End Class
