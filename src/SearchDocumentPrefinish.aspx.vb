Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.HtmlControls
Imports System.Xml.XPath
Imports System.Xml
Imports System.Collections.Generic
Imports System.Configuration.ConfigurationManager
Imports POSMySQL.POSControl
Imports MySql.Data.MySqlClient
Imports pRoMiSeLanguage.pRoMiSeLanguage
Imports ClsWebInventory
Imports POSInventoryPOROModule.POSInventoryPOROModule
Imports System.Globalization
Imports System.Text

Partial Class Inventory_SearchDocumentPrefinish
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Supplies the MySQL connection that Page_Load opens on each request; the inventory module and
    ''' the Shops helpers are handed this same object.
    ''' </summary>
    Private objDB As New POSMySQL.POSControl.CDBUtil
    ''' <summary>
    ''' Replaced on every request by the connection that EstablishConnection returns in Page_Load,
    ''' and closed again in Page_Unload, so it is open only for the life of one request.
    ''' </summary>
    Private objCnn As New MySql.Data.MySqlClient.MySqlConnection
    ''' <summary>
    ''' Filled only through LoadNewDocument, which passes it to
    ''' PrefinishDocument_LoadPrefinishDocument.
    ''' </summary>
    Private docData As POSInventoryPOROModule.PrefinishDocument_Data
    ''' <summary>
    ''' Built in Page_Load from the staff, inventory and language values of the query string;
    ''' ShopInfo, SearchDocument and LoadNewDocument all depend on it, so it must exist before they
    ''' run.
    ''' </summary>
    Private objInv As POSInventoryPOROModule.POSInventoryPOROModule
    Private ListLangData As New List(Of pRoMiSeLanguage.Language_Data)
    Dim InvId As Integer
    ''' <summary>
    ''' langID, staffID and staffRoleID default to 2 when the query string leaves them out; pms_url
    ''' forwards whichever values are in effect to every page this one links to.
    ''' </summary>
    Private langID As Integer = 2
    Private staffID As Integer = 2
    Private staffRoleID As Integer = 2
    ''' <summary>
    ''' Bounds for the year combos, read in Page_Init and passed to DropDownListDate.Year; a missing
    ''' or non-numeric setting falls back to 5.
    ''' </summary>
    Private startYearInCombo As Integer
    Private endYearInCombo As Integer
    Private documentID As Integer
    Private documentShopID As Integer
    ''' <summary>
    ''' Base name, without ".aspx", of the page that result links and the Back button navigate to;
    ''' it is URL-encoded wherever it is placed in a link.
    ''' </summary>
    Private requestFormID As String
    Private documentTypeID As Integer
    ''' <summary>
    ''' Compared with ActionSearchForm values: 1 switches the status list and the first label to the
    ''' ROPO variant; it stays 0 when the query string omits it.
    ''' </summary>
    Private ROPOAction As Integer
    Private pms_url As String = ""
    ''' <summary>
    ''' Column header texts filled from group 3 of the language file; ShowReport places lh1, lh3,
    ''' lh4 and lh6 in its header row.
    ''' </summary>
    Private lh1 As String = ""
    Private lh2 As String = ""
    Private lh3 As String = ""
    Private lh4 As String = ""
    Private lh5 As String = ""
    Private lh6 As String = ""
    ''' <summary>
    ''' Sent as the Action parameter to the requestFormID page: result links use LoadNewDocument and
    ''' the Back button uses LoadOldDocument.
    ''' </summary>
    Enum ActionForm
        LoadOldDocument = 1
        LoadNewDocument = 2
        LoadNewUpdateDocument = 3
        LoadForCreateDocument = 4
    End Enum
    ''' <summary>
    ''' Chooses which status list Documents.Status returns, for both the status combo and
    ''' ShowStatusName.
    ''' </summary>
    Enum ActionSearchForm
        SearchDocumentForCreateROPO = 1
        SearchDocumentNormal = 2
    End Enum
    ''' <summary>
    ''' Init runs before Load, so the year range is already set when ShowYear and ShowDueYear build
    ''' their combos on the first request.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Init
        If IsNumeric(System.Configuration.ConfigurationManager.AppSettings("StartYearInCombo")) Then
            startYearInCombo = Global.System.Configuration.ConfigurationManager.AppSettings("StartYearInCombo")
        Else
            startYearInCombo = 5
        End If
        If IsNumeric(System.Configuration.ConfigurationManager.AppSettings("EndYearInCombo")) Then
            endYearInCombo = Global.System.Configuration.ConfigurationManager.AppSettings("EndYearInCombo")
        Else
            endYearInCombo = 5
        End If
    End Sub
    ''' <summary>
    ''' Order matters here: the connection is opened first, then query values are read, then objInv
    ''' is built from staffID, InvId and langID, and SetLanguage runs before any report so the
    ''' header texts exist. The first request fills the filters and searches; a later post that
    ''' carries a numeric ddlDisplay searches again for the chosen page.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        objCnn = objDB.EstablishConnection
        If Request.QueryString("LangID") IsNot Nothing Then
            ' The query string value is converted implicitly to Integer, unlike StaffID and
            ' StaffRoleID, which go through CInt.
            langID = Request.QueryString("LangID")
        End If
        If Request.QueryString("StaffID") IsNot Nothing Then
            staffID = CInt(Request.QueryString("StaffID"))
        End If
        If Request.QueryString("StaffRoleID") IsNot Nothing Then
            staffRoleID = CInt(Request.QueryString("StaffRoleID"))
        End If
        requestFormID = Request.QueryString("requestFormID")
        If IsNumeric(Request.QueryString("documentTypeID")) Then
            documentTypeID = CInt(Request.QueryString("documentTypeID"))
        End If
        If Request.QueryString("ROPOAction") IsNot Nothing Then
            ROPOAction = Request.QueryString("ROPOAction")
        End If
        ' Carries language, staff, role, ROPO mode and inventory to every link and to the Back
        ' redirect; only InvenID is URL-encoded, because the other values are already integers.
        pms_url = "&LangID=" & langID & "&StaffID=" & staffID & "&StaffRoleID=" & staffRoleID & "&ROPOAction=" & ROPOAction & "&InvenID=" & HttpUtility.UrlEncode(Request.QueryString("InvenID"))
        Dim ErrorText As String = ""
        Dim listShop As New List(Of ClsWebInventory.Shop_Data)
        ClsWebInventory.Shops.InventoryDefault(objDB, objCnn, staffRoleID, listShop, ErrorText)
        InvId = CInt(Request.QueryString("InvenID"))
        docData = New POSInventoryPOROModule.PrefinishDocument_Data
        ' Must come before ShopInfo and SearchDocument below, since both call into objInv.
        objInv = New POSInventoryPOROModule.POSInventoryPOROModule(objDB, objCnn, staffID, InvId, langID)
        ' Runs on every request, including postbacks, because lh1..lh6 are plain fields that are
        ' not kept between requests.
        SetLanguage()
        ' On postbacks the combos keep their items and selections through view state, so they are
        ' rebuilt only on the first request.
        If Not Page.IsPostBack Then
            ShowYear()
            ' Default range: the start date is day 1 of the current month and the end date is
            ' today. On the 15th of a month, for example, the search covers days 1 to 15 of that
            ' month.
            RdoDocs_DdlYear.SelectedValue = Now.Year
            ShowDueYear()
            RdoDoce_DdlYear.SelectedValue = Now.Year
            ShowMonth()
            RdoDocs_DdlMonth.SelectedValue = Now.Month
            ShowDueMonth()
            RdoDoce_DdlMonth.SelectedValue = Now.Month
            ShowDay()
            RdoDocs_DdlDay.SelectedValue = 1
            ShowDueDay()
            RdoDoce_DdlDay.SelectedValue = Now.Day
            ShopInfo()
            ' With no ROPOAction in the query string, the normal status list is used.
            If Request.QueryString("ROPOAction") IsNot Nothing Then
                If ROPOAction = ActionSearchForm.SearchDocumentForCreateROPO Then
                    ShowDocumentStatus(ActionSearchForm.SearchDocumentForCreateROPO)
                Else
                    ShowDocumentStatus(ActionSearchForm.SearchDocumentNormal)
                End If
            Else
                ShowDocumentStatus(ActionSearchForm.SearchDocumentNormal)
            End If
            ddlDocumentStatus.SelectedValue = 1
            ' No clamping is needed here, because day 1 and today's day always exist in the
            ' current month.
            Dim tempDueDateStart As DateTime = New DateTime(CInt(RdoDocs_DdlYear.SelectedValue), CInt(RdoDocs_DdlMonth.SelectedValue), CInt(RdoDocs_DdlDay.SelectedValue))
            Dim tempDueDateEnd As DateTime = New DateTime(CInt(RdoDoce_DdlYear.SelectedValue), CInt(RdoDoce_DdlMonth.SelectedValue), CInt(RdoDoce_DdlDay.SelectedValue))
            SearchDocument(documentTypeID, CInt(ddlDocumentStatus.SelectedValue), CInt(ddlInv.SelectedValue), tempDueDateStart, tempDueDateEnd, InvId)
        End If
        ' ddlDisplay is the page selector that ShowReport renders; changing it submits the form,
        ' and the search is rerun with the current filters so the chosen page can be shown. The
        ' search button also posts ddlDisplay, so a click searches here and again in its handler,
        ' and the handler's table is written last.
        If Request.Form("ddlDisplay") IsNot Nothing Then
            If IsNumeric(Request.Form("ddlDisplay")) Then
                ' The day is clamped to the length of the chosen month: day 31 with February of a
                ' non-leap year gives Math.Min(31, 28) = 28, so the DateTime constructor receives
                ' a valid day.
                Dim tempDueDateStart As DateTime = New DateTime(CInt(RdoDocs_DdlYear.SelectedValue), CInt(RdoDocs_DdlMonth.SelectedValue), Math.Min(CInt(RdoDocs_DdlDay.SelectedValue), DateTime.DaysInMonth(CInt(RdoDocs_DdlYear.SelectedValue), CInt(RdoDocs_DdlMonth.SelectedValue))))
                Dim tempDueDateEnd As DateTime = New DateTime(CInt(RdoDoce_DdlYear.SelectedValue), CInt(RdoDoce_DdlMonth.SelectedValue), Math.Min(CInt(RdoDoce_DdlDay.SelectedValue), DateTime.DaysInMonth(CInt(RdoDoce_DdlYear.SelectedValue), CInt(RdoDoce_DdlMonth.SelectedValue))))
                SearchDocument(documentTypeID, CInt(ddlDocumentStatus.SelectedValue), CInt(ddlInv.SelectedValue), tempDueDateStart, tempDueDateEnd, InvId)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reads Resources\Language02.xml under the application root, taking groups 1 to 3 of form
    ''' 10008 by fixed index. Any exception is swallowed, so a missing file or a short list leaves
    ''' the remaining controls and headers as they were.
    ''' </summary>
    Sub SetLanguage()
        Try
            Dim LangFile As String = "Language02.xml"
            Dim xmlPath As String = Request.PhysicalApplicationPath
            xmlPath = xmlPath & "\Resources\"
            xmlPath = xmlPath & LangFile
            ListLangData = pRoMiSeLanguage.ListLangInfo(10008, 1, -1, langID, xmlPath)
            btnBack.InnerText = ListLangData(0).Lang
            btnSearchDocument.InnerText = ListLangData(1).Lang
            ListLangData = pRoMiSeLanguage.ListLangInfo(10008, 2, -1, langID, xmlPath)
            ' In ROPO mode the first label takes entry 7 of group 2 instead of entry 0.
            If ROPOAction = ActionSearchForm.SearchDocumentForCreateROPO Then
                lb1.Text = ListLangData(7).Lang
            Else
                lb1.Text = ListLangData(0).Lang
            End If
            lb2.Text = ListLangData(1).Lang
            lb3.Text = ListLangData(2).Lang
            lb4.Text = ListLangData(3).Lang
            lb5.Text = ListLangData(4).Lang

            ListLangData = pRoMiSeLanguage.ListLangInfo(10008, 3, -1, langID, xmlPath)
            lh1 = ListLangData(0).Lang
            lh2 = ListLangData(1).Lang
            lh3 = ListLangData(2).Lang
            lh4 = ListLangData(3).Lang
            lh5 = ListLangData(4).Lang
            lh6 = ListLangData(5).Lang
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Renders the results as an HTML table, 50 rows per page, into responseText. With 120 results
    ''' totalPage = Ceiling(120/50) = 3: page 2 shows rows 50 to 99, page 3 shows rows 100 to 119,
    ''' and a request for page 5 is lowered to page 3.
    ''' </summary>
    Sub ShowReport(ByVal objData As List(Of POSInventoryPOROModule.SearchDocumentResult_Data))
        Dim namePageCurrent As String = ""
        Dim ddlDisplaySelect As Integer
        ' The posted selector has priority; the query string is read only when a posted value
        ' exists but is not numeric.
        If Request.Form("ddlDisplay") Is Nothing Then
            ddlDisplaySelect = 1
        ElseIf IsNumeric(Request.Form("ddlDisplay")) Then
            ddlDisplaySelect = CInt(Request.Form("ddlDisplay"))
        ElseIf IsNumeric(Request.QueryString("ddlDisplay")) Then
            ddlDisplaySelect = CInt(Request.QueryString("ddlDisplay"))
        End If
        Dim itemDisplay As Double = 50
        Dim totalItem As Double = 0
        Dim totalPage As Double = 0
        Dim start As Integer = 0
        Dim ends As Integer = 0
        ' Each result link opens the requestFormID page with Action=LoadNewDocument plus the
        ' shared pms_url parameters.
        namePageCurrent = HttpUtility.UrlEncode(requestFormID) & ".aspx?Action=" & ActionForm.LoadNewDocument & pms_url
        Dim Number As Integer = 0
        Dim strResult As New StringBuilder
        strResult.Append("<table class=""adminlist"" cellspacing""1"">")
        strResult.Append("<thead>")
        strResult.Append("<tr style=""height:30px;"">")
        strResult.Append("<th style=""width:2%;"">#</th>")
        strResult.Append("<th nowrap=""nowrap"" style=""width:15%;"">" & lh1 & "</th>")
        strResult.Append(" <th nowrap=""nowrap"" style=""width:15%;"">" & lh3 & "</th>")
        strResult.Append("<th nowrap=""nowrap"" style=""width:20%;"">" & lh4 & "</th>")
        strResult.Append("<th nowrap=""nowrap"">" & lh6 & "</th>")
        strResult.Append("</tr>")
        strResult.Append("<thead>")
        strResult.Append("<tbody>")
        ' With no results the table keeps its header and footer, and the page selector is empty
        ' because totalPage stays 0.
        If objData.Count > 0 Then
            totalItem = objData.Count
            totalPage = Math.Ceiling(totalItem / itemDisplay)
            If ddlDisplaySelect > totalPage Then
                ddlDisplaySelect = System.Math.Round(totalPage)
                start = Math.Round((totalPage - 1) * Convert.ToInt32(itemDisplay))
            Else
                start = (ddlDisplaySelect - 1) * Convert.ToInt32(itemDisplay)
            End If
            ' The last page ends at the final item, so a partial page such as 20 rows is not read
            ' past the end of the list.
            If ddlDisplaySelect = totalPage Then
                ends = Convert.ToInt32(totalItem) - 1
            Else
                ends = start + (Convert.ToInt32(itemDisplay) - 1)
            End If
            For iRow As Integer = start To ends
                ' Number alternates between 0 and 1 so that rows take the row1 and row0 classes in
                ' turn.
                If Number = 0 Then
                    strResult.Append("<tr class=""row1"" >")
                    Number = 1
                Else
                    strResult.Append("<tr class=""row0"" >")
                    Number = 0
                End If
                ' iRow + 1 is the item's position in the whole result list, not its position on
                ' the current page.
                strResult.Append("<td style=""text-align:center;"">" & iRow + 1 & "</td>")
                ' Besides the chosen document's ID, shop and status, the link passes this page's
                ' own DocumentID and DocumentShopID as OldDocumentID and OldDocumentShopID.
                Dim docUrl As String = namePageCurrent & "&DocumentID=" & objData(iRow).DocumentID & "&DocumentShopID=" & objData(iRow).DocumentShopID & "&OldDocumentID=" & HttpUtility.UrlEncode(Request.QueryString("DocumentID")) & "&OldDocumentShopID=" & HttpUtility.UrlEncode(Request.QueryString("DocumentShopID")) & "&DocumentStatus=" & objData(iRow).DocumentStatus
                ' The click sets the location of the window that opened this one and then closes
                ' this window. The URL is JavaScript-string encoded and then attribute encoded for
                ' the onclick, and the document number is HTML-encoded.
                strResult.Append("<td><a href=""#"" onclick=""avascript:window.parent.opener.document.location.href='" & HttpUtility.HtmlAttributeEncode(HttpUtility.JavaScriptStringEncode(docUrl)) & "';window.close();"">" & HttpUtility.HtmlEncode(objData(iRow).DocumentNumber) & "</a></td>")
                strResult.Append("<td>" & objData(iRow).DocumentDate & "</td>")
                ' Status names always come from the normal status list, even in ROPO mode.
                strResult.Append("<td>" & ShowStatusName(objData(iRow).DocumentStatus, ActionSearchForm.SearchDocumentNormal) & "</td>")
                strResult.Append("<td>" & HttpUtility.HtmlEncode(objData(iRow).DocumentNote) & "</td>")
                strResult.Append("</tr>")
            Next
        End If
        strResult.Append("</tbody>")
        strResult.Append("<tfoot>")
        strResult.Append("<tr>")
        strResult.Append("<td colspan=""6"">")
        strResult.Append("<div class=""pagination"">")
        ' onchange submits the form, so Page_Load and the ddlDisplay check at the top of this
        ' method pick up the new page number.
        strResult.Append("<select name=""ddlDisplay"" id=""ddlDisplay"" style=""width:50px;"" onchange=""submit()"">")
        ' One option per page; the current page, after any lowering above, is marked selected.
        For i As Integer = 1 To System.Math.Round(totalPage)
            If i = ddlDisplaySelect Then
                strResult.Append("<option value=""" & i & """ selected=""selected"">" & i & "</option>")
            Else
                strResult.Append("<option value=""" & i & """>" & i & "</option>")
            End If
        Next
        strResult.Append("</select>")
        strResult.Append("</div>")
        strResult.Append("</td>")
        strResult.Append("</tr>")
        strResult.Append("</tfoot>")
        strResult.Append("</table>")
        responseText.InnerHtml = strResult.ToString
    End Sub
    ''' <summary>
    ''' Fills the start-date year combo (RdoDocs_); ShowDueYear fills the end-date one (RdoDoce_)
    ''' from an identical list.
    ''' </summary>
    Sub ShowYear()
        RdoDocs_DdlYear.Items.Clear()
        Dim listLabels As List(Of ClsWebInventory.DropDownListDate_Data) = ClsWebInventory.Shops.DropDownListDate.Year(langID, startYearInCombo, endYearInCombo)
        If listLabels.Count > 0 Then
            For i As Integer = 0 To listLabels.Count - 1
                Dim ddlValues As New ListItem
                ddlValues.Text = listLabels(i).Text
                ddlValues.Value = listLabels(i).Value
                RdoDocs_DdlYear.Items.Add(ddlValues)
            Next
        End If
    End Sub
    Sub ShowDueYear()
        RdoDoce_DdlYear.Items.Clear()
        Dim listLabels As List(Of ClsWebInventory.DropDownListDate_Data) = ClsWebInventory.Shops.DropDownListDate.Year(langID, startYearInCombo, endYearInCombo)
        If listLabels.Count > 0 Then
            For i As Integer = 0 To listLabels.Count - 1
                Dim ddlValues As New ListItem
                ddlValues.Text = listLabels(i).Text
                ddlValues.Value = listLabels(i).Value
                RdoDoce_DdlYear.Items.Add(ddlValues)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Month items for the start date; ShowDueMonth builds the same list for the end date.
    ''' </summary>
    Sub ShowMonth()
        RdoDocs_DdlMonth.Items.Clear()
        Dim listLabels As List(Of ClsWebInventory.DropDownListDate_Data) = ClsWebInventory.Shops.DropDownListDate.Month(langID)
        If listLabels.Count > 0 Then
            For i As Integer = 0 To listLabels.Count - 1
                Dim ddlValues As New ListItem
                ddlValues.Text = listLabels(i).Text
                ddlValues.Value = listLabels(i).Value
                RdoDocs_DdlMonth.Items.Add(ddlValues)
            Next
        End If
    End Sub
    Sub ShowDueMonth()
        RdoDoce_DdlMonth.Items.Clear()
        Dim listLabels As List(Of ClsWebInventory.DropDownListDate_Data) = ClsWebInventory.Shops.DropDownListDate.Month(langID)
        If listLabels.Count > 0 Then
            For i As Integer = 0 To listLabels.Count - 1
                Dim ddlValues As New ListItem
                ddlValues.Text = listLabels(i).Text
                ddlValues.Value = listLabels(i).Value
                RdoDoce_DdlMonth.Items.Add(ddlValues)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Day items for the start date; ShowDueDay builds the same list for the end date. The day
    ''' chosen here may exceed the month's length, which is why later callers clamp it.
    ''' </summary>
    Sub ShowDay()
        RdoDocs_DdlDay.Items.Clear()
        Dim listLabels As List(Of ClsWebInventory.DropDownListDate_Data) = ClsWebInventory.Shops.DropDownListDate.Day(langID)
        If listLabels.Count > 0 Then
            For i As Integer = 0 To listLabels.Count - 1
                Dim ddlValues As New ListItem
                ddlValues.Text = listLabels(i).Text
                ddlValues.Value = listLabels(i).Value
                RdoDocs_DdlDay.Items.Add(ddlValues)
            Next
        End If
    End Sub
    Sub ShowDueDay()
        RdoDoce_DdlDay.Items.Clear()
        Dim listLabels As List(Of ClsWebInventory.DropDownListDate_Data) = ClsWebInventory.Shops.DropDownListDate.Day(langID)
        If listLabels.Count > 0 Then
            For i As Integer = 0 To listLabels.Count - 1
                Dim ddlValues As New ListItem
                ddlValues.Text = listLabels(i).Text
                ddlValues.Value = listLabels(i).Value
                RdoDoce_DdlDay.Items.Add(ddlValues)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the status combo from the list that matches the search mode; Page_Load then
    ''' preselects value 1.
    ''' </summary>
    Sub ShowDocumentStatus(ByVal action As ActionSearchForm)
        Dim listLabels As List(Of ClsWebInventory.ListItem_Data)
        Select Case action
            Case ActionSearchForm.SearchDocumentForCreateROPO
                listLabels = ClsWebInventory.Documents.Status(langID, Documents.ActionForm.SearchDocument)
            Case ActionSearchForm.SearchDocumentNormal
                listLabels = ClsWebInventory.Documents.Status(langID)
        End Select
        ddlDocumentStatus.Items.Clear()
        If listLabels.Count > 0 Then
            Dim ddlValues As ListItem
            For i As Integer = 0 To listLabels.Count - 1
                ddlValues = New ListItem
                ddlValues.Text = listLabels(i).Text
                ddlValues.Value = listLabels(i).Value
                ddlDocumentStatus.Items.Add(ddlValues)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Fills the inventory combo from the inventories listed for this document type and role; only
    ''' when that list is empty does it fall back to Shops.GetInventoryView, using ProductLevelName
    ''' and ProductLevelID. The entry matching InvenID is then preselected.
    ''' </summary>
    Sub ShopInfo()
        Dim listShop As List(Of Shop_Data) = New List(Of Shop_Data)
        Dim errorMessage As String = ""
        Dim listInventoryData As New List(Of POSInventoryPOROModule.ListInventory_Data)
        objInv.ListInventoryName(staffRoleID, documentTypeID, listInventoryData, errorMessage)
        If listInventoryData.Count > 0 Then
            ddlInv.Items.Clear()
            Dim j As Int32
            ' Always true right after Clear, so the loop runs whenever the list has items.
            If ddlInv.Items.Count = 0 Then
                For j = 0 To listInventoryData.Count - 1
                    ddlInv.Items.Insert(j, listInventoryData(j).InventoryName)
                    ddlInv.Items(j).Value = listInventoryData(j).InventoryID
                Next
            End If
        Else
            listShop = Shops.GetInventoryView(objDB, objCnn, InvId, staffRoleID)
            ddlInv.Items.Clear()
            Dim k As Int32
            If ddlInv.Items.Count = 0 Then
                For k = 0 To listShop.Count - 1
                    ddlInv.Items.Insert(k, listShop(k).ProductLevelName)
                    ddlInv.Items(k).Value = listShop(k).ProductLevelID
                Next
            End If
        End If
        If ddlInv.Items.Count > 0 Then
            ddlInv.SelectedValue = Request.QueryString("InvenID")
        End If
    End Sub
    ''' <summary>
    ''' Builds the inventory and status filters and hands the search result to ShowReport. An
    ''' inventory of -1 stands for all inventories that ListInventoryName returns for
    ''' PrefinishDocumentTypeID, joined with commas: inventories 3, 7 and 9 give "3,7,9". Any other
    ''' ID is sent alone.
    ''' </summary>
    Sub SearchDocument(ByVal documentTypeID As Integer, ByVal docStatus As Integer, ByVal docInvID As Integer, ByVal startDate As Date, ByVal endDate As Date, ByVal vendorShopID As Integer)
        Dim errMsg As String = ""
        Dim listInv As New List(Of POSInventoryPOROModule.ListInventory_Data)
        ' The list is fetched for PrefinishDocumentTypeID rather than the documentTypeID argument.
        objInv.ListInventoryName(staffRoleID, PrefinishDocumentTypeID, listInv, errMsg)
        Dim strInvQuery As String = ""
        If docInvID = -1 Then
            If listInv.Count > 0 Then
                For u As Integer = 0 To listInv.Count - 1
                    If strInvQuery = "" Then
                        strInvQuery = listInv(u).InventoryID
                    Else
                        strInvQuery = strInvQuery & "," & listInv(u).InventoryID
                    End If
                Next
            End If
        Else
            strInvQuery = docInvID
        End If
        Dim strStatusQuery As String = ""
        ' Both branches store the number as text, so a status of -1 reaches the search unchanged.
        If docStatus = -1 Then
            strStatusQuery = -1
        Else
            strStatusQuery = docStatus
        End If

        ShowReport(objInv.PrefinishDocument_SearchDocument(strStatusQuery, startDate, endDate, strInvQuery))
    End Sub
    ''' <summary>
    ''' Loads the chosen document, plus the one it came from, into docData; returns False when the
    ''' module call fails, and resultText holds whatever text that call returns.
    ''' </summary>
    Function LoadNewDocument(ByVal ShopID As Integer, ByVal DocID As Integer, ByVal oldShopID As Integer, ByVal oldDocID As Integer, ByRef resultText As String) As Boolean
        If (objInv.PrefinishDocument_LoadPrefinishDocument(DocID, ShopID, oldDocID, oldShopID, docData, resultText)) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Looks up a status name by ID in the list that matches the search mode. If several entries
    ''' match, the last one wins; if none matches, an empty string is returned.
    ''' </summary>
    Function ShowStatusName(ByVal statusID As Integer, ByVal action As ActionSearchForm) As String
        Dim listLabels As List(Of ClsWebInventory.ListItem_Data)
        Dim resultText As String = ""
        Select Case action
            Case ActionSearchForm.SearchDocumentForCreateROPO
                listLabels = ClsWebInventory.Documents.Status(langID, Documents.ActionForm.SearchDocument)
            Case ActionSearchForm.SearchDocumentNormal
                listLabels = ClsWebInventory.Documents.Status(langID)
        End Select
        If listLabels.Count > 0 Then
            For i As Integer = 0 To listLabels.Count - 1
                If listLabels(i).Value = statusID Then
                    resultText = listLabels(i).Text
                End If
            Next
        End If
        Return resultText
    End Function
    ''' <summary>
    ''' Closes the connection opened in Page_Load, once per request.
    ''' </summary>
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Unload
        objCnn.Close()
    End Sub

    ''' <summary>
    ''' Searches only when all six date combos have a value above -1, and clamps each day to its
    ''' month as Page_Load does for paging.
    ''' </summary>
    Protected Sub btnSearchDocument_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearchDocument.ServerClick
        If (RdoDocs_DdlYear.SelectedValue > -1 And RdoDocs_DdlMonth.SelectedValue > -1 And RdoDocs_DdlDay.SelectedValue > -1 And _
            RdoDoce_DdlYear.SelectedValue > -1 And RdoDoce_DdlMonth.SelectedValue > -1 And RdoDoce_DdlDay.SelectedValue > -1) Then
            Dim tempDueDateStart As DateTime = New DateTime(CInt(RdoDocs_DdlYear.SelectedValue), CInt(RdoDocs_DdlMonth.SelectedValue), Math.Min(CInt(RdoDocs_DdlDay.SelectedValue), DateTime.DaysInMonth(CInt(RdoDocs_DdlYear.SelectedValue), CInt(RdoDocs_DdlMonth.SelectedValue))))
            Dim tempDueDateEnd As DateTime = New DateTime(CInt(RdoDoce_DdlYear.SelectedValue), CInt(RdoDoce_DdlMonth.SelectedValue), Math.Min(CInt(RdoDoce_DdlDay.SelectedValue), DateTime.DaysInMonth(CInt(RdoDoce_DdlYear.SelectedValue), CInt(RdoDoce_DdlMonth.SelectedValue))))
            SearchDocument(documentTypeID, CInt(ddlDocumentStatus.SelectedValue), CInt(ddlInv.SelectedValue), tempDueDateStart, tempDueDateEnd, InvId)
        End If
    End Sub

    ''' <summary>
    ''' Returns to the requestFormID page with Action=LoadOldDocument, passing back the DocumentID
    ''' and DocumentShopID this page received.
    ''' </summary>
    Protected Sub btnBack_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBack.ServerClick
        Dim namePageForm As String = HttpUtility.UrlEncode(requestFormID) & ".aspx?Action=" & ActionForm.LoadOldDocument & pms_url
        Response.Redirect(namePageForm & "&DocumentID=" & Request.QueryString("DocumentID") & "&DocumentShopID=" & Request.QueryString("DocumentShopID"))
    End Sub
End Class
