' Stand-in for Telerik UI for ASP.NET AJAX (Telerik.Web.UI), which no registry serves: only the members
' that the data report page calls. There is no client-side AJAX: the AJAX controls render their children
' and every link posts back in full. RadGrid is the framework's GridView, bound through NeedDataSource on
' every request, with a filter row and the export to Excel.
Imports System.Data
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace Telerik.Web
    ''' <summary>
    ''' The settings classes only store what the page sets: no code reads AsyncPostBackTimeout,
    ''' ClientSettings, FilterMenu or ExportOnlyData. So, unlike Telerik, there are no timeouts on
    ''' requests, no reordering or resizing of columns in the browser, no filter menus and no
    ''' animations.
    ''' </summary>
    Public Class SkinRegistrar
        Public Shared Function GetWebResourceUrl(page As Page, type As Type, name As String) As String
            Return page.ClientScript.GetWebResourceUrl(type, name)
        End Function
    End Class
End Namespace

Namespace Telerik.Web.UI
    Public Class RadScriptManager
        Inherits Control

        Public Property AsyncPostBackTimeout As Integer
    End Class

    Public Class RadAjaxManager
        Inherits WebControl

        Public ReadOnly Property ClientEvents As New AjaxClientEvents
        Public ReadOnly Property AjaxSettings As New AjaxSettingsCollection

        ' Nothing to render: the settings only matter to the browser side.
        Protected Overrides Sub Render(writer As HtmlTextWriter)
        End Sub
    End Class

    Public Class AjaxClientEvents
        Public Property OnRequestStart As String
    End Class

    Public Class AjaxSetting
        Public Property AjaxControlID As String
        Public ReadOnly Property UpdatedControls As New AjaxUpdatedControlsCollection
    End Class

    Public Class AjaxSettingsCollection
        Inherits List(Of AjaxSetting)
    End Class

    Public Class AjaxUpdatedControl
        Public Property ControlID As String
    End Class

    Public Class AjaxUpdatedControlsCollection
        Inherits List(Of AjaxUpdatedControl)
    End Class

    Public Class RadAjaxPanel
        Inherits Panel
    End Class

    Public Class RadCodeBlock
        Inherits Control
    End Class

    Public Class GridClientSettings
        Public Enum GridColumnsReorderMethod
            Swap
            Reorder
        End Enum

        Public Property AllowColumnsReorder As Boolean
        Public Property ReorderColumnsOnClient As Boolean
        Public Property ColumnsReorderMethod As GridColumnsReorderMethod
        Public Property EnableRowHoverStyle As Boolean
        Public ReadOnly Property Selecting As New GridSelecting
        Public ReadOnly Property Resizing As New GridResizing
    End Class

    Public Class GridSelecting
        Public Property AllowRowSelect As Boolean
    End Class

    Public Class GridResizing
        Public Property AllowResizeToFit As Boolean
        Public Property AllowColumnResize As Boolean
        Public Property AllowRowResize As Boolean
        Public Property ResizeGridOnColumnResize As Boolean
        Public Property ClipCellContentOnResize As Boolean
        Public Property EnableRealTimeResize As Boolean
    End Class

    Public Enum AnimationType
        None
        OutQuint
    End Enum

    Public Class AnimationSettings
        Public Property Type As AnimationType
        Public Property Duration As Integer
    End Class

    Public Class GridFilterMenu
        Public Property Skin As String
        Public Property EnableTheming As Boolean
        Public ReadOnly Property CollapseAnimation As New AnimationSettings
    End Class

    Public Class GridExportSettings
        Public Property OpenInNewWindow As Boolean
        Public Property ExportOnlyData As Boolean
    End Class

    Public Class GridColumn
        Public Property DataType As Type
    End Class

    Public Class GridColumnCreatedEventArgs
        Inherits EventArgs

        Public Property Column As GridColumn
    End Class

    Public Class GridNeedDataSourceEventArgs
        Inherits EventArgs
    End Class

    ' The filter row: a text box for each column, under the header.
    Public Class GridFilteringItem
        Inherits GridViewRow

        Public Sub New()
            MyBase.New(-1, -1, DataControlRowType.Separator, DataControlRowState.Normal)
        End Sub
    End Class

    Public Class RadGrid
        Inherits GridView

        Public Event NeedDataSource As EventHandler(Of GridNeedDataSourceEventArgs)
        Public Event ColumnCreated As EventHandler(Of GridColumnCreatedEventArgs)

        Public Property AllowFilteringByColumn As Boolean
        Public Property EnableLinqExpressions As Boolean = True
        Public Property ShowStatusBar As Boolean
        Public Property Skin As String
        Public ReadOnly Property ClientSettings As New GridClientSettings
        Public ReadOnly Property FilterMenu As New GridFilterMenu
        Public ReadOnly Property ExportSettings As New GridExportSettings
        Public ReadOnly Property MasterTableView As GridTableView

        Private DataColumns As DataColumnCollection

        Public Sub New()
            MasterTableView = New GridTableView(Me)
            ShowHeaderWhenEmpty = True
            EmptyDataText = "No records to display."
        End Sub

        ' Raises NeedDataSource and returns its rows, filtered by the filter row and sorted by the
        ' header last clicked.
        Friend Function GetGridData() As DataView
            RaiseEvent NeedDataSource(Me, New GridNeedDataSourceEventArgs)
            Dim view As New DataView(CType(DataSource, DataTable))
            Dim filters As New List(Of String)
            DataColumns = view.Table.Columns
            For Each column As DataColumn In DataColumns
                RaiseEvent ColumnCreated(Me, New GridColumnCreatedEventArgs With {.Column = New GridColumn With {.DataType = column.DataType}})
                Dim value As String = FilterValue(column.ColumnName)
                If value = "" Then Continue For
                ' Text columns keep the rows that contain the value, the others those equal to it.
                value = value.Replace("'", "''")
                If column.DataType Is GetType(String) Then
                    ' Telerik lets the user pick another filter function from each column's filter
                    ' menu. Here there is no menu, so contains for text and equals for other types
                    ' are the only two.
                    filters.Add("[" & column.ColumnName & "] LIKE '%" & Regex.Replace(value, "[\[\]*%]", "[$0]") & "%'")
                Else
                    filters.Add("[" & column.ColumnName & "] = '" & value & "'")
                End If
            Next
            view.RowFilter = String.Join(" AND ", filters)
            If view.RowFilter <> CStr(ViewState("Filter")) Then PageIndex = 0
            ViewState("Filter") = view.RowFilter
            view.Sort = CStr(ViewState("Sort"))
            Return view
        End Function

        Private Function FilterValue(name As String) As String
            Return Page.Request.Form(UniqueID & "$Filter$" & name)
        End Function

        Protected Overrides Sub OnPreRender(e As EventArgs)
            DataSource = GetGridData()
            DataBind()
            MyBase.OnPreRender(e)
        End Sub

        Protected Overrides Function CreateChildControls(dataSource As IEnumerable, dataBinding As Boolean) As Integer
            Dim count As Integer = MyBase.CreateChildControls(dataSource, dataBinding)
            If dataBinding AndAlso AllowFilteringByColumn AndAlso HeaderRow IsNot Nothing AndAlso DataColumns.Count > 0 Then
                Dim filterRow As New GridFilteringItem
                For Each column As DataColumn In DataColumns
                    Dim cell As New TableCell
                    cell.Text = String.Format("<input type=""text"" name=""{0}"" value=""{1}"" />", HttpUtility.HtmlAttributeEncode(UniqueID & "$Filter$" & column.ColumnName), HttpUtility.HtmlAttributeEncode(FilterValue(column.ColumnName)))
                    filterRow.Cells.Add(cell)
                Next
                filterRow.Cells(filterRow.Cells.Count - 1).Text &= "<input type=""submit"" name=""" & UniqueID & "$FilterButton"" value=""Filter"" />"
                Dim table As Table = CType(HeaderRow.Parent, Table)
                table.Rows.AddAt(table.Rows.GetRowIndex(HeaderRow) + 1, filterRow)
            End If
            Return count
        End Function

        ' A header click sorts by that column, a second click on it the other way.
        Protected Overrides Sub OnSorting(e As GridViewSortEventArgs)
            Dim sort As String = "[" & e.SortExpression & "]"
            ' Clicks alternate between ascending and descending only, whereas Telerik's RadGrid by
            ' default goes back to unsorted on a third click.
            ViewState("Sort") = If(CStr(ViewState("Sort")) = sort, sort & " DESC", sort)
        End Sub

        Protected Overrides Sub OnPageIndexChanging(e As GridViewPageEventArgs)
            PageIndex = e.NewPageIndex
        End Sub
    End Class

    Public Class GridTableView
        Private ReadOnly Owner As RadGrid

        Friend Sub New(owner As RadGrid)
            Me.Owner = owner
        End Sub

        ' Replaces the response with the grid's rows, all pages and only the data, as an HTML table
        ' served as an Excel file, and ends it.
        Public Sub ExportToExcel()
            Dim view As DataView = Owner.GetGridData()
            Dim html As New StringBuilder("<html><body><table border=""1""><tr>")
            For Each column As DataColumn In view.Table.Columns
                html.Append("<th>" & HttpUtility.HtmlEncode(column.ColumnName) & "</th>")
            Next
            For Each row As DataRowView In view
                html.Append("</tr><tr>")
                For Each value As Object In row.Row.ItemArray
                    html.Append("<td>" & HttpUtility.HtmlEncode(Convert.ToString(value)) & "</td>")
                Next
            Next
            html.Append("</tr></table></body></html>")
            Dim response As HttpResponse = HttpContext.Current.Response
            response.Clear()
            response.ContentType = "application/vnd.ms-excel"
            response.AddHeader("Content-Disposition", If(Owner.ExportSettings.OpenInNewWindow, "attachment", "inline") & "; filename=" & Owner.ID & ".xls")
            response.Write(html.ToString())
            response.End()
        End Sub
    End Class
End Namespace
