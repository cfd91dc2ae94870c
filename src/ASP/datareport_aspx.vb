' Builds the full control tree of the password reset portal's data report page and plugs it into
' the ASP.NET page pipeline. The first instance loads the shared string resource and the page's
' file dependencies, and later instances reuse them. FrameworkInitialize points the page at that
' resource and then calls __BuildControlTree. That method nests the head, form, AJAX managers,
' panel, grid and link buttons by calling one builder per control. Each builder stores its control
' in the matching field of the inherited class, so the handlers there can reach it. Children
' render in the order they are added, with literal HTML fragments filling the gaps between them.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    ''' <summary>
    ''' Page class whose instances serve the requests. It derives from the code-behind class, so the
    ''' controls built here fill that class's fields and its Handles clauses take effect.
    ''' </summary>
    Public Class admin_passwordresetportal_reporting_datareport_aspx
        Inherits Global.admin_passwordresetportal_reporting_datareport

        ''' <summary>
        ''' Stays False until the first constructor finishes. Until then, each new instance reads
        ''' the resource and dependency list; afterwards every instance shares the stored objects.
        ''' </summary>
        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            ' Set on every instance, unlike the shared fields, because it is per-object state that
            ' ~/ URLs on this page are resolved against.
            Me.AppRelativeVirtualPath = "~/admin/passwordresetportal/reporting/datareport.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' New String(1) gives two slots (upper bound 1): one for the markup file and one
                ' for its code file.
                Dim dependencies As String() = New String(1) {}
                dependencies(0) = "~/admin/passwordresetportal/reporting/datareport.aspx"
                dependencies(1) = "~/admin/passwordresetportal/reporting/datareport.aspx.vb"
                ' Wrapped once here; FrameworkInitialize attaches this same object on each
                ' request.
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
        End Sub

        ''' <summary>
        ''' False turns off wiring page event methods by name. The code-behind therefore depends on
        ''' its Handles clauses, and dropping one silently removes that handler.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode()>
        Private Function __BuildControlStylesheetLink() As HtmlLink
            Dim link As New HtmlLink()
            ' The ~/ prefix is resolved against the application root when the link renders, so the
            ' path works from this nested folder.
            link.Href = "~/App_Themes/stylesheet-8000.css"
            ' HtmlLink has no typed properties for rel and type, so they are written as raw
            ' attributes.
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlMenuLink() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "~/App_Themes/Menu.Metro.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlTitle() As HtmlTitle
            Return New HtmlTitle()
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllitHead() As Literal
            Dim literalControl As New Literal()
            ' Kept in the litHead field so server code can set the literal's text before the page
            ' renders.
            litHead = literalControl
            literalControl.ID = "litHead"
            Return literalControl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlCodeBlock() As Telerik.Web.UI.RadCodeBlock
            Dim codeBlock As New Telerik.Web.UI.RadCodeBlock()
            ' Rendered through a delegate rather than child controls, so its output is produced at
            ' render time and can include a URL computed then.
            codeBlock.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderCodeBlock))
            Return codeBlock
        End Function

        Private Sub __RenderCodeBlock(writer As HtmlTextWriter, parameterContainer As Control)
            ' Writes the resource slice at offset 0 with length 349, then the sprite URL, then the
            ' slice at offset 349 with length 440. The URL lands exactly between two contiguous
            ' slices.
            Me.WriteUTF8ResourceString(writer, 0, 349, True)
            ' Resolves a URL for the named image embedded in the grid's assembly, so the sprite is
            ' served from that assembly rather than from a file on disk.
            writer.Write(Telerik.Web.SkinRegistrar.GetWebResourceUrl(Me.Page, GetType(Telerik.Web.UI.RadGrid), "Telerik.Web.UI.Skins.Metro.Common.radActionsSprite.png"))
            Me.WriteUTF8ResourceString(writer, 349, 440, True)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlHead1() As HtmlHead
            Dim head As New HtmlHead("head")
            Head1 = head
            head.ID = "Head1"
            Dim stylesheetLink As HtmlLink = __BuildControlStylesheetLink()
            Dim menuLink As HtmlLink
            Dim title As HtmlTitle
            Dim headLiteral As Literal
            Dim codeBlock As Telerik.Web.UI.RadCodeBlock
            ' Children are appended in render order: both stylesheets, the two script tags, the
            ' title, litHead, the code block, then one more resource slice.
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(stylesheetLink)
            menuLink = __BuildControlMenuLink()
            parser.AddParsedSubObject(menuLink)
            ' Root-relative script tags; the library file is listed after jQuery, so the browser
            ' loads it second.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<script type=""text/javascript"" src=""/App_JScript/jquery-1.9.1.min.js""></script>" & vbCrLf & "<script type=""text/javascript"" src=""/App_JScript/cs_library-8136.min.js""></script>" & vbCrLf))
            title = __BuildControlTitle()
            parser.AddParsedSubObject(title)
            headLiteral = __BuildControllitHead()
            parser.AddParsedSubObject(headLiteral)
            codeBlock = __BuildControlCodeBlock()
            parser.AddParsedSubObject(codeBlock)
            ' Slice starting at offset 789 with length 535. It begins where the code block's
            ' slices end (349 + 440 = 789).
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(789, 535, True))
            Return head
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlRadScriptManager1() As Telerik.Web.UI.RadScriptManager
            Dim scriptManager As New Telerik.Web.UI.RadScriptManager()
            RadScriptManager1 = scriptManager
            scriptManager.ID = "RadScriptManager1"
            ' 3600 seconds, so an async postback may run for up to one hour before it times out.
            scriptManager.AsyncPostBackTimeout = 3600
            Return scriptManager
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlClientEvents(clientEvents As Telerik.Web.UI.AjaxClientEvents)
            ' Names a client-side JavaScript function that runs before each AJAX request the
            ' manager sends. A function with that name must exist in the page's scripts.
            clientEvents.OnRequestStart = "onRequestStart"
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlExportUpdatedControl() As Telerik.Web.UI.AjaxUpdatedControl
            Dim updatedControl As New Telerik.Web.UI.AjaxUpdatedControl()
            updatedControl.ControlID = "RadGrid1"
            Return updatedControl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlExportUpdatedControls(updatedControls As Telerik.Web.UI.AjaxUpdatedControlsCollection)
            updatedControls.Add(__BuildControlExportUpdatedControl())
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlExportAjaxSetting() As Telerik.Web.UI.AjaxSetting
            Dim setting As New Telerik.Web.UI.AjaxSetting()
            ' Makes clicks on ExportButton go out as AJAX requests whose response refreshes
            ' RadGrid1.
            setting.AjaxControlID = "ExportButton"
            __BuildControlExportUpdatedControls(setting.UpdatedControls)
            Return setting
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlExport2UpdatedControl() As Telerik.Web.UI.AjaxUpdatedControl
            Dim updatedControl As New Telerik.Web.UI.AjaxUpdatedControl()
            updatedControl.ControlID = "RadGrid1"
            Return updatedControl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlExport2UpdatedControls(updatedControls As Telerik.Web.UI.AjaxUpdatedControlsCollection)
            updatedControls.Add(__BuildControlExport2UpdatedControl())
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlExport2AjaxSetting() As Telerik.Web.UI.AjaxSetting
            Dim setting As New Telerik.Web.UI.AjaxSetting()
            ' Same wiring for ExportButton2; both settings update RadGrid1 and nothing else.
            setting.AjaxControlID = "ExportButton2"
            __BuildControlExport2UpdatedControls(setting.UpdatedControls)
            Return setting
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlAjaxSettings(ajaxSettings As Telerik.Web.UI.AjaxSettingsCollection)
            ' These two buttons are the only initiators registered with the manager.
            ajaxSettings.Add(__BuildControlExportAjaxSetting())
            ajaxSettings.Add(__BuildControlExport2AjaxSetting())
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlRadAjaxManager1() As Telerik.Web.UI.RadAjaxManager
            Dim ajaxManager As New Telerik.Web.UI.RadAjaxManager()
            RadAjaxManager1 = ajaxManager
            ' Applies the theme's stylesheet skin first, so the explicit settings that follow
            ' override any skin values. The other builders follow the same order.
            ajaxManager.ApplyStyleSheetSkin(Me)
            ajaxManager.ID = "RadAjaxManager1"
            ' Set as a raw string attribute, not through a typed property like the script
            ' manager's integer timeout.
            CType(ajaxManager, IAttributeAccessor).SetAttribute("AsyncPostBackTimeout", "3600")
            __BuildControlClientEvents(ajaxManager.ClientEvents)
            __BuildControlAjaxSettings(ajaxManager.AjaxSettings)
            Return ajaxManager
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlImage1() As Image
            Dim img As New Image()
            Image1 = img
            img.ApplyStyleSheetSkin(Me)
            img.ID = "Image1"
            ' Resolved against the application root, like the stylesheet links.
            img.ImageUrl = "~/images/black-reporting-16.png"
            img.ImageAlign = ImageAlign.Baseline
            Return img
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlReportName() As Label
            Dim lbl As New Label()
            ReportName = lbl
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "ReportName"
            Return lbl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlReportDescription() As Label
            Dim lbl As New Label()
            ReportDescription = lbl
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "ReportDescription"
            Return lbl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlSelecting(selecting As Telerik.Web.UI.GridSelecting)
            ' Rows cannot be selected on the client.
            selecting.AllowRowSelect = False
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlResizing(resizing As Telerik.Web.UI.GridResizing)
            ' Columns can be resized, including auto-fit, but rows cannot. The grid keeps its
            ' overall width when a column changes, and widths apply only when the drag ends.
            resizing.AllowResizeToFit = True
            resizing.AllowColumnResize = True
            resizing.AllowRowResize = False
            resizing.ResizeGridOnColumnResize = False
            resizing.ClipCellContentOnResize = False
            resizing.EnableRealTimeResize = False
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlClientSettings(clientSettings As Telerik.Web.UI.GridClientSettings)
            ' Columns can be dragged to new positions, but with ReorderColumnsOnClient False each
            ' reorder makes a server round trip. Reorder shifts the other columns rather than
            ' swapping two of them.
            clientSettings.AllowColumnsReorder = True
            clientSettings.ReorderColumnsOnClient = False
            clientSettings.ColumnsReorderMethod = Telerik.Web.UI.GridClientSettings.GridColumnsReorderMethod.Reorder
            clientSettings.EnableRowHoverStyle = True
            __BuildControlSelecting(clientSettings.Selecting)
            __BuildControlResizing(clientSettings.Resizing)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlCollapseAnimation(animation As Telerik.Web.UI.AnimationSettings)
            ' The filter menu closes with OutQuint easing over 200 milliseconds.
            animation.Type = Telerik.Web.UI.AnimationType.OutQuint
            animation.Duration = 200
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlFilterMenu(filterMenu As Telerik.Web.UI.GridFilterMenu)
            filterMenu.Skin = "Metro"
            filterMenu.EnableTheming = True
            __BuildControlCollapseAnimation(filterMenu.CollapseAnimation)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlRadGrid1() As Telerik.Web.UI.RadGrid
            Dim grid As New Telerik.Web.UI.RadGrid()
            RadGrid1 = grid
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "RadGrid1"
            grid.AllowPaging = True
            grid.AllowSorting = True
            grid.AllowFilteringByColumn = True
            grid.ShowStatusBar = True
            grid.Skin = "Metro"
            ' One column is created per column of the bound data, and ColumnCreated fires for each
            ' of them.
            grid.AutoGenerateColumns = True
            ' A raw attribute set alongside the typed AllowColumnResize in the client settings.
            CType(grid, IAttributeAccessor).SetAttribute("AllowColumnResize", "True")
            ' With 25 rows, the pager shows 3 pages holding 10, 10 and 5 rows.
            grid.PageSize = 10
            grid.EnableLinqExpressions = False
            __BuildControlClientSettings(grid.ClientSettings)
            __BuildControlFilterMenu(grid.FilterMenu)
            ' Wires the code-behind's ColumnCreated handler to this grid instance.
            AddHandler grid.ColumnCreated, AddressOf RadGrid1_ColumnCreated
            Return grid
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlReturnButton() As LinkButton
            Dim button As New LinkButton()
            ReturnButton = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "ReturnButton"
            button.CssClass = "stLink"
            ' A click posts back without running validators; the two export links below do the
            ' same.
            button.CausesValidation = False
            Dim parser As IParserAccessor = button
            ' The link text is a literal child, rendered inside the anchor.
            parser.AddParsedSubObject(New LiteralControl("Return to Reports"))
            Return button
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlExportButton() As LinkButton
            Dim button As New LinkButton()
            ExportButton = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "ExportButton"
            button.CssClass = "stLink"
            button.CausesValidation = False
            Dim parser As IParserAccessor = button
            parser.AddParsedSubObject(New LiteralControl("Export to Excel"))
            Return button
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlExportButton2() As LinkButton
            Dim button As New LinkButton()
            ExportButton2 = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "ExportButton2"
            button.CssClass = "stLink"
            button.CausesValidation = False
            Dim parser As IParserAccessor = button
            parser.AddParsedSubObject(New LiteralControl("Export to Excel (97 - 2003)"))
            Return button
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlMainPanel() As Telerik.Web.UI.RadAjaxPanel
            Dim panel As New Telerik.Web.UI.RadAjaxPanel()
            MainPanel = panel
            panel.ApplyStyleSheetSkin(Me)
            panel.ID = "MainPanel"
            Dim img As Image
            Dim nameLabel As Label
            Dim descriptionLabel As Label
            Dim grid As Telerik.Web.UI.RadGrid
            Dim returnLink As LinkButton
            Dim exportLink As LinkButton
            Dim export2Link As LinkButton
            Dim parser As IParserAccessor
            ' The panel fills its container in both directions; the inner div it wraps scrolls
            ' through overflow:auto.
            panel.Width = New Unit(100.0, UnitType.Percentage)
            panel.Height = New Unit(100.0, UnitType.Percentage)
            panel.CssClass = "mainPanel"
            parser = panel
            ' The three divs opened here are closed by the final literal of this method. Any
            ' control added between the two calls therefore renders inside them.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                <div id=""innerPageContainer"" class=""innerPageContainer"" style=""overflow: auto; height: 100%;"">" & vbCrLf & "                    <div id=""paddingContainer"" class=""paddingContainer"">" & vbCrLf & "                        <div class=""title"">"))
            img = __BuildControlImage1()
            parser.AddParsedSubObject(img)
            parser.AddParsedSubObject(New LiteralControl("&nbsp;Password Reset Portal Reporting</div> " & vbCrLf & "                        <div class=""line"" style=""width: 265px;""></div>   " & vbCrLf & "                            <strong>Report Name: </strong>"))
            nameLabel = __BuildControlReportName()
            parser.AddParsedSubObject(nameLabel)
            parser.AddParsedSubObject(New LiteralControl("<br />" & vbCrLf & "                            <strong>Report Description: </strong>"))
            descriptionLabel = __BuildControlReportDescription()
            parser.AddParsedSubObject(descriptionLabel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            <br />" & vbCrLf & "                            <br />" & vbCrLf & "                                                   " & vbCrLf & "                            "))
            grid = __BuildControlRadGrid1()
            parser.AddParsedSubObject(grid)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            <div style=""margin-top: 8px;"">" & vbCrLf & "                                "))
            returnLink = __BuildControlReturnButton()
            parser.AddParsedSubObject(returnLink)
            ' Separator text between the three links.
            parser.AddParsedSubObject(New LiteralControl("&nbsp;|&nbsp;" & vbCrLf & "                                "))
            exportLink = __BuildControlExportButton()
            parser.AddParsedSubObject(exportLink)
            parser.AddParsedSubObject(New LiteralControl("&nbsp;|&nbsp;" & vbCrLf & "                                "))
            export2Link = __BuildControlExportButton2()
            parser.AddParsedSubObject(export2Link)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            </div>" & vbCrLf & "                        </div>" & vbCrLf & "                    </div>" & vbCrLf & "            "))
            Return panel
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlform1() As HtmlForm
            Dim form As New HtmlForm()
            form1 = form
            form.ID = "form1"
            Dim scriptManager As Telerik.Web.UI.RadScriptManager
            Dim ajaxManager As Telerik.Web.UI.RadAjaxManager
            Dim panel As Telerik.Web.UI.RadAjaxPanel
            Dim parser As IParserAccessor = form
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            ' The script manager is the first control in the form, ahead of the AJAX manager and
            ' panel that depend on it.
            scriptManager = __BuildControlRadScriptManager1()
            parser.AddParsedSubObject(scriptManager)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            ajaxManager = __BuildControlRadAjaxManager1()
            parser.AddParsedSubObject(ajaxManager)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <div id=""outerPageContainer"" class=""outerPageContainer"">" & vbCrLf & "            "))
            panel = __BuildControlMainPanel()
            parser.AddParsedSubObject(panel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        </div>" & vbCrLf & "        " & vbCrLf & "    "))
            Return form
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(target As admin_passwordresetportal_reporting_datareport_aspx)
            ' View state is always encrypted, whether or not any control requests it.
            target.ViewStateEncryptionMode = ViewStateEncryptionMode.Always
            ' Sets the culture before any child control is created.
            InitializeCulture()
            Dim head As HtmlHead
            Dim form As HtmlForm
            Dim parser As IParserAccessor = target
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            head = __BuildControlHead1()
            parser.AddParsedSubObject(head)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            form = __BuildControlform1()
            parser.AddParsedSubObject(form)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf & vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' Must run before the tree is built, because the head's code block and resource
            ' literal read their slices from this resource.
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            ' Attaches the two file dependencies loaded in the constructor to the current request.
            AddWrappedFileDependencies(__fileDependencies)
            ' Turns on request validation, so form, query string and cookie values are checked
            ' when first read. This includes the id read in Page_Load.
            Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' A fixed value per page type, which the framework uses when handling this page's view
            ' state.
            Return 1284790146
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(context As HttpContext)
            ' Only forwards to the base page, which runs the full page lifecycle.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace

Namespace __ASP
    ''' <summary>
    ''' The private constructor means only the shared factory method below is used.
    ''' </summary>
    Friend Class FastObjectFactory_app_web_datareport_aspx_356bd5ea
        Private Sub New()
        End Sub

        Public Shared Function Create_ASP_admin_passwordresetportal_reporting_datareport_aspx() As Object
            ' Returns a new page instance on each call, typed as Object.
            Return New ASP.admin_passwordresetportal_reporting_datareport_aspx()
        End Function
    End Class
End Namespace
