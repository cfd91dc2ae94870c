Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI.WebControls
Imports C1.C1Excel
Imports Telerik.Web.UI

Partial Class admin_passwordresetportal_reporting_datareport

    Inherits System.Web.UI.Page

    Dim UserEmail As String = ""

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load

        UserEmail = HttpContext.Current.User.Identity.Name

    End Sub


    Protected Sub ExportButton_Click(sender As Object, e As EventArgs) Handles ExportButton.Click
        ' The export opens in a separate window and holds only the data rows, without pager or
        ' filter row. ExportToExcel then replaces this response with the file.
        RadGrid1.ExportSettings.OpenInNewWindow = True
        RadGrid1.ExportSettings.ExportOnlyData = True
        RadGrid1.MasterTableView.ExportToExcel()

    End Sub

    Protected Sub RadGrid1_ColumnCreated(sender As Object, e As Telerik.Web.UI.GridColumnCreatedEventArgs) Handles RadGrid1.ColumnCreated
        If e.Column.DataType.Name = "String" Then
            Dim f As New GridFilteringItem
            Dim x As String
            x = f.GetType.ToString
        End If
    End Sub

    Protected Sub ReturnButton_Click(sender As Object, e As EventArgs) Handles ReturnButton.Click
        ' Redirect ends the response here, so nothing after this line runs.
        Response.Redirect("index.aspx?tab=1")
    End Sub


    Protected Sub ExportButton2_Click(sender As Object, e As EventArgs) Handles ExportButton2.Click

    End Sub
End Class
