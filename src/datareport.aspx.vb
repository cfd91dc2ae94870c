' Looks up one report's name, description and stored SQL query by the query string's id on every
' load. The grid, the Excel export and the 97-2003 export all run that query for their rows. Load
' runs before the grid's data request and any click handler, so ReportQuery is set by then.
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI.WebControls
Imports C1.C1Excel
Imports Telerik.Web.UI

Partial Class admin_passwordresetportal_reporting_datareport

    Inherits System.Web.UI.Page

    Dim UserEmail As String = ""
    Dim ReportQuery As String = ""
    ''' <summary>
    ''' Read when the page instance is created; a missing PasswordResetPortal entry fails here
    ''' before any handler runs.
    ''' </summary>
    Dim ConnectionString As String = ConfigurationManager.ConnectionStrings("PasswordResetPortal").ConnectionString

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load

        UserEmail = HttpContext.Current.User.Identity.Name

        ' The report is the one whose ReportID is the query string's id. An unknown or missing id
        ' leaves the report empty.
        Dim id As Integer
        ' When parsing fails, id stays 0 and is looked up like any other value.
        Integer.TryParse(Request.QueryString("id"), id)
        Using conn As New SqlConnection(ConnectionString)
            Dim cmd As New SqlCommand("SELECT ReportName, ReportDescription, ReportQuery FROM Reports WHERE ReportID = @id", conn)
            cmd.Parameters.AddWithValue("@id", id)
            conn.Open()
            Using reader As SqlDataReader = cmd.ExecuteReader()
                If reader.Read() Then
                    ReportName.Text = reader("ReportName").ToString
                    ReportDescription.Text = reader("ReportDescription").ToString
                    ReportQuery = reader("ReportQuery").ToString
                End If
            End Using
        End Using

    End Sub

    ' The rows of the report's own query; none for an empty report.
    Private Function GetReportData() As DataTable
        Dim table As New DataTable
        If ReportQuery <> "" Then
            Using adapter As New SqlDataAdapter(ReportQuery, ConnectionString)
                ' Fill opens and closes the connection itself. The table takes its columns from
                ' the query's result.
                adapter.Fill(table)
            End Using
        End If
        Return table
    End Function

    Protected Sub RadGrid1_NeedDataSource(sender As Object, e As GridNeedDataSourceEventArgs) Handles RadGrid1.NeedDataSource
        ' Called whenever the grid needs rows, such as on first render, paging, sorting or
        ' filtering; the query runs again each time.
        RadGrid1.DataSource = GetReportData()
    End Sub


    Protected Sub ExportButton_Click(sender As Object, e As EventArgs) Handles ExportButton.Click
        RadGrid1.ExportSettings.OpenInNewWindow = True
        RadGrid1.ExportSettings.ExportOnlyData = True
        ' Exports only the grid's data, without its styling.
        RadGrid1.MasterTableView.ExportToExcel()

    End Sub

    Protected Sub RadGrid1_ColumnCreated(sender As Object, e As Telerik.Web.UI.GridColumnCreatedEventArgs) Handles RadGrid1.ColumnCreated
        If e.Column.DataType.Name = "String" Then
            Dim filterItem As New GridFilteringItem
            Dim typeName As String = filterItem.GetType.ToString
        End If
    End Sub

    Protected Sub ReturnButton_Click(sender As Object, e As EventArgs) Handles ReturnButton.Click
        ' The path is relative to this page's folder, and Redirect ends the current response.
        Response.Redirect("index.aspx?tab=1")
    End Sub


    Protected Sub ExportButton2_Click(sender As Object, e As EventArgs) Handles ExportButton2.Click
        ' The same data as an Excel 97-2003 workbook: a header row of column names, then the rows.
        Dim table As DataTable = GetReportData()
        Dim book As New C1XLBook
        Dim sheet As XLSheet = book.Sheets(0)
        ' Fills cells column by column. For 2 columns and 3 rows, column 0 gets its header in row
        ' 0 and values in rows 1 to 3, then column 1 does the same.
        For c As Integer = 0 To table.Columns.Count - 1
            sheet(0, c).Value = table.Columns(c).ColumnName
            For r As Integer = 0 To table.Rows.Count - 1
                sheet(r + 1, c).Value = table.Rows(r)(c)
            Next
        Next
        Response.Clear()
        Response.ContentType = "application/vnd.ms-excel"
        ' The file name comes from the grid ID, giving RadGrid1.xls.
        Response.AddHeader("Content-Disposition", "attachment; filename=" & RadGrid1.ID & ".xls")
        book.Save(Response.OutputStream)
        ' Ends the response so no page markup follows the workbook bytes.
        Response.End()
    End Sub
End Class
