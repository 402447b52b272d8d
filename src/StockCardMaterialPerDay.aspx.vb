Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Collections
Imports System.Collections.Generic
Imports System.Data.DataRow
Imports System.Web.UI.WebControls
Imports POSMySQL.POSControl
Imports POSInventoryPOROModule
Imports System.Globalization
Imports MySql
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports pRoMiSeLanguage.pRoMiSeLanguage
Imports System.Text
Imports ClsWebInventory
Imports ClsWebInventory.Shops

Imports POSInventoryStockCardModule
Imports POSMySQL.GlobalFunctions

''' <summary>
''' Code-behind for a per-day stock card report on one material, shown as HTML tables and offered as
''' a download. Page_Load sets up state, the dropdown and checkbox handlers narrow the filters, and
''' btnSearch_ServerClick calls StockCardDataAndProductList. That method calls the StockCardModule
''' queries and then PrepareColumns, which renders the output and caches it in Session for
''' ExportData.
''' </summary>
Public Class Inventory_Stock
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Shared data-access helper and connection. Page_Load opens the connection on every request
    ''' and Page_Unload closes it, so every method here may use objCnn only between those two
    ''' events.
    ''' </summary>
    Private objDB As New CDBUtil
    Private objCnn As New MySqlConnection
    Private docData As Document_Data
    Private xUtilsFunc As New UtilityFunction
    Private formatObject As New FormatClass()
    Private Zero As Decimal = 0
    Private objInv As POSInventoryPOROModule.POSInventoryPOROModule
    Private InvC As CultureInfo
    Private InvId As Integer = 1
    Private toInvID As Integer = 0
    Private langID As Integer = 2
    ''' <summary>
    ''' Defaults that stay in effect when the matching query-string value is missing or not numeric.
    ''' </summary>
    Private staffID As Integer = 2
    Private staffRoleID As Integer = 2
    Private ListLangData As New Generic.List(Of pRoMiSeLanguage.Language_Data)
    ''' <summary>
    ''' Query-string suffix rebuilt on every request; PrepareColumns appends it to the detail popup
    ''' link so the child page gets the same language, staff, role and inventory values.
    ''' </summary>
    Private pms_url As String = ""
    Private msgSave As String = ""
    Private msgApprove As String = ""
    Private msgCancel As String = ""
    Private msgDelete As String = ""
    Private DocumentTypeID As Integer = 0
    Private headHQOrBranch As Integer = 0

    Private checkConHQ As Boolean = True
    Private objDBHQ As New CDBUtil
    Private objCnnHQ As New MySqlConnection
    Private ReceiveSetting As New ClsWebInventory.PropertyValue_Data

    Private IPServer As String = ""
    Private DBName As String = ""

    Enum FocusControl
        Initail = -1
        Code = 0
        Amount = 1
        Price = 2
        Unit = 3
        Discount = 4
        isDiscount = 5
        VAT = 6
    End Enum

    ''' <summary>
    ''' Runs before any control event handler, so on a search postback the report can be rendered
    ''' here and then again by btnSearch_ServerClick. The connection, language data and format
    ''' settings must be set up first, because every later step reads them.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        objCnn = objDB.EstablishConnection()

        ' Output areas are cleared on each request, so a postback that renders no report shows no
        ' stale result.
        responseText.InnerHtml = ""
        ResultSearchText.InnerHtml = ""
        lblCreateReportDate.Text = ""

        '*** Language
        If Not Request.QueryString("LangID") Is Nothing And IsNumeric(Request.QueryString("LangID")) Then
            langID = CInt(Request.QueryString("LangID"))
        End If

        '*** Staff ID
        If Not Request.QueryString("StaffID") Is Nothing And IsNumeric(Request.QueryString("StaffID")) Then
            staffID = CInt(Request.QueryString("StaffID"))
        End If

        '*** Staff Role ID
        If Not Request.QueryString("StaffRoleID") Is Nothing And IsNumeric(Request.QueryString("StaffRoleID")) Then
            staffRoleID = CInt(Request.QueryString("StaffRoleID"))
        End If

        pms_url = "&LangID=" & langID & "&StaffID=" & staffID & "&StaffRoleID=" & staffRoleID & "&InvenID=" & Request.QueryString("InvenID")

        Dim shopId As String = ""
        Dim listData As New List(Of Shop_Data)
        Shops.InventoryDefault(objDB, objCnn, staffRoleID, listData, shopId)

        '*** Inventory ID
        InvId = CInt(Request.QueryString("InvenID"))

        ' The string query value is converted for the numeric comparison: InvenID 1 gives 0, and
        ' any other value gives 1.
        If Request.QueryString("InvenID") = 1 Then
            headHQOrBranch = 0
        Else
            headHQOrBranch = 1
        End If

        docData = New POSInventoryPOROModule.Document_Data

        ' Inventory module object bound to the current staff, inventory and language.
        objInv = New POSInventoryPOROModule.POSInventoryPOROModule(objDB, objCnn, staffID, InvId, langID)

        ReceiveSetting = Shops.GetPropertyValue(objDB, objCnn)

        ' Must run before any report rendering, because PrepareColumns and PrepareDefaultColumns
        ' read label texts that SetLanguage assigns.
        SetLanguage()

        '*** Set Format
        xUtilsFunc.FormatParam(formatObject, langID, objCnn)

        '*** Inventory culture
        InvC = New CultureInfo("en-US")
        ' First load only: the start date defaults to day 1 of the current month and the end date
        ' to today. Setting SelectedValue requires the filled list to contain that value, so each
        ' Show call must come before its assignment.
        If Not Page.IsPostBack Then

            ShowYear(0)
            RdoDocs_DdlYear.SelectedValue = Now.Year()
            ShowDueYear()
            RdoDues_DdlYear.SelectedValue = Now.Year()

            ShowMonth(0)
            RdoDocs_DdlMonth.SelectedValue = Now.Month()

            ShowDueMonth()
            RdoDues_DdlMonth.SelectedValue = Now.Month()

            ShowDay(0)
            RdoDocs_DdlDay.SelectedValue = 1

            ShowDueDay()
            RdoDues_DdlDay.SelectedValue = Now.Day()

            ' The order matters. ListMaterialDept reads the group selection and ListMaterial reads
            ' both the group and dept selections, so the lists must bind in that sequence.
            LoadInventoryGroup()
            ListMaterialGroup()
            ListMaterialDept()
            ListMaterial()
            PrepareDefaultColumns()
        End If

        '--- List Data ---
        If (Not Request.Form("ddlDisplay") Is Nothing AndAlso IsNumeric(Request.Form("ddlDisplay"))) Then
            Dim selInvID As String = ""
            selInvID = Request.Form("selInventoryID")

            If selInvID <> "" Then
                StockCardDataAndProductList(selInvID, RdoDocs_DdlDay.SelectedValue, RdoDocs_DdlMonth.SelectedValue, RdoDocs_DdlYear.SelectedValue, RdoDues_DdlDay.SelectedValue, RdoDues_DdlMonth.SelectedValue, RdoDues_DdlYear.SelectedValue, ddlMaterialGroup.SelectedValue, ddlMaterialDept.SelectedValue, txtMaterialCode.Text, langID)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads label texts from Resources\Language02.xml for screen 10012 in three sections: 1 holds
    ''' button captions, 2 holds filter and column labels, and 3 holds table headers. Each section
    ''' is read by fixed index. A missing file or a section with too few entries raises an error
    ''' that the empty Catch swallows, so labels set before the failure keep their new text and the
    ''' rest keep their markup text.
    ''' </summary>
    Sub SetLanguage()
        Try
            Dim selLang As Integer = 0
            Dim langFileName As String = "Language02.xml"
            Dim langPath As String = Request.PhysicalApplicationPath
            langPath &= "\Resources\"
            langPath &= langFileName

            ListLangData = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10012, 1, -1, langID, langPath) '//StockCardMaterialPerDay
            btnSearch.InnerText = ListLangData(0).Lang
            btnExportExcel.InnerText = ListLangData(1).Lang

            ListLangData = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10012, 2, -1, langID, langPath) '//StockCardMaterialPerDay
            lb1.Text = ListLangData(0).Lang
            lb2.Text = ListLangData(1).Lang

            ' Index 2 of section 2 is not assigned to any control here.
            lb4.Text = ListLangData(3).Lang
            lb5.Text = ListLangData(4).Lang
            lb6.Text = ListLangData(5).Lang
            lb7.Text = ListLangData(6).Lang
            lb8.Text = ListLangData(7).Lang
            lblMaterial.Text = ListLangData(14).Lang
            lblSearchBy.Text = ListLangData(15).Lang
            lblProductCode.Text = ListLangData(19).Lang
            lblProductName.Text = ListLangData(16).Lang
            lblUseAmount.Text = ListLangData(17).Lang
            lblProductUseMaterial.Text = ListLangData(18).Lang

            ' Unlike the direct indexing above, GetLangText takes index 28 plus a fallback text,
            ' for when that entry cannot be supplied.
            lblInventoryGroup.Text = InventoryUtil.GetLangText(ListLangData, 28, "กลุ่มคลัง") 'RECEIVED_INV_GRP

            ListLangData = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10012, 3, -1, langID, langPath) '//StockCardMaterialPerDay
            lh1.Text = ListLangData(0).Lang
            lh2.Text = ListLangData(1).Lang
            lh3.Text = ListLangData(2).Lang

            ' PrepareColumns uses lblDocDate as the date column header and lblSummary as the label
            ' of summary rows (DocumentDay 99).
            lblDocDate.Text = ListLangData(3).Lang
            lblSummary.Text = ListLangData(7).Lang
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' With selYear 0 every year from Shops.DropDownListDate.Year is listed. With any other value
    ''' only the matching entry is added; if none matches, the list is left empty.
    ''' </summary>
    Sub ShowYear(ByVal selYear As Integer)
        RdoDocs_DdlYear.Items.Clear()
        Dim datas As Generic.List(Of DropDownListDate_Data)

        datas = Shops.DropDownListDate.Year(langID, 3)
        If datas.Count > 0 Then
            Dim i, j, selIndex As Integer
            Dim rdoDate_Item As ListItem
            If selYear = 0 Then
                For j = 0 To datas.Count - 1
                    rdoDate_Item = New ListItem
                    rdoDate_Item.Text = datas(j).Text
                    rdoDate_Item.Value = datas(j).Value()
                    RdoDocs_DdlYear.Items.Add(rdoDate_Item)
                Next
            Else
                For i = 0 To datas.Count - 1
                    If selYear = datas(i).Value Then
                        rdoDate_Item = New ListItem
                        rdoDate_Item.Text = datas(i).Text
                        rdoDate_Item.Value = datas(i).Value()
                        RdoDocs_DdlYear.Items.Add(rdoDate_Item)
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Always lists every year. Unlike ShowYear, there is no single-year mode.
    ''' </summary>
    Sub ShowDueYear()
        RdoDues_DdlYear.Items.Clear()
        Dim datas As Generic.List(Of DropDownListDate_Data)

        datas = Shops.DropDownListDate.Year(langID, 3)
        If datas.Count > 0 Then
            Dim i, j, selIndex As Integer
            Dim rdoDate_Item As ListItem
            For j = 0 To datas.Count - 1
                rdoDate_Item = New ListItem
                rdoDate_Item.Text = datas(j).Text
                rdoDate_Item.Value = datas(j).Value()
                RdoDues_DdlYear.Items.Add(rdoDate_Item)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as ShowYear: 0 lists all months, any other value lists only the matching month
    ''' or nothing.
    ''' </summary>
    Sub ShowMonth(ByVal selMonth As Integer)
        RdoDocs_DdlMonth.Items.Clear()
        Dim datas As Generic.List(Of DropDownListDate_Data)

        datas = Shops.DropDownListDate.Month(langID)
        If datas.Count > 0 Then
            Dim i, j, selIndex As Integer
            Dim rdoDate_Item As ListItem
            If selMonth = 0 Then
                For j = 0 To datas.Count - 1
                    rdoDate_Item = New ListItem
                    rdoDate_Item.Text = datas(j).Text
                    rdoDate_Item.Value = datas(j).Value()
                    RdoDocs_DdlMonth.Items.Add(rdoDate_Item)
                Next
            Else
                For i = 0 To datas.Count - 1
                    If selMonth = datas(i).Value Then
                        rdoDate_Item = New ListItem
                        rdoDate_Item.Text = datas(i).Text
                        rdoDate_Item.Value = datas(i).Value()
                        RdoDocs_DdlMonth.Items.Add(rdoDate_Item)
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Always lists every month for the end date.
    ''' </summary>
    Sub ShowDueMonth()
        RdoDues_DdlMonth.Items.Clear()
        Dim datas As Generic.List(Of DropDownListDate_Data)

        datas = Shops.DropDownListDate.Month(langID)
        If datas.Count > 0 Then
            Dim i, j, selIndex As Integer
            Dim rdoDate_Item As ListItem

            For j = 0 To datas.Count - 1
                rdoDate_Item = New ListItem
                rdoDate_Item.Text = datas(j).Text
                rdoDate_Item.Value = datas(j).Value()
                RdoDues_DdlMonth.Items.Add(rdoDate_Item)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as ShowYear: 0 lists all days, any other value lists only the matching day or
    ''' nothing.
    ''' </summary>
    Sub ShowDay(ByVal selDay As Integer)
        RdoDocs_DdlDay.Items.Clear()
        Dim datas As Generic.List(Of DropDownListDate_Data)

        datas = Shops.DropDownListDate.Day(langID)
        If datas.Count > 0 Then
            Dim i, j, selIndex As Integer
            Dim rdoDate_Item As ListItem

            If selDay = 0 Then
                For j = 0 To datas.Count - 1
                    rdoDate_Item = New ListItem
                    rdoDate_Item.Text = datas(j).Text
                    rdoDate_Item.Value = datas(j).Value()
                    RdoDocs_DdlDay.Items.Add(rdoDate_Item)
                Next
            Else
                For i = 0 To datas.Count - 1
                    If selDay = datas(i).Value Then
                        rdoDate_Item = New ListItem
                        rdoDate_Item.Text = datas(i).Text
                        rdoDate_Item.Value = datas(i).Value()
                        RdoDocs_DdlDay.Items.Add(rdoDate_Item)
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Always lists every day for the end date. No check ties the day to the chosen month; a day
    ''' the month lacks fails later when the Date is built.
    ''' </summary>
    Sub ShowDueDay()
        RdoDues_DdlDay.Items.Clear()
        Dim datas As Generic.List(Of DropDownListDate_Data)

        datas = Shops.DropDownListDate.Day(langID)
        If datas.Count > 0 Then
            Dim i, j, selIndex As Integer
            Dim rdoDate_Item As ListItem

            For j = 0 To datas.Count - 1
                rdoDate_Item = New ListItem
                rdoDate_Item.Text = datas(j).Text
                rdoDate_Item.Value = datas(j).Value()
                RdoDues_DdlDay.Items.Add(rdoDate_Item)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns first name, two spaces and last name when the staff lookup succeeds, and an empty
    ''' string otherwise.
    ''' </summary>
    Function StaffInfo(ByVal staffId As Integer) As String
        Dim dataStaff As New Staff_Data
        Dim errMsg As String = ""
        StaffInfo = ""
        If (ClsWebInventory.Staffs.StaffInfo(objDB, objCnn, staffId, dataStaff, errMsg) = True) Then
            StaffInfo = dataStaff.StaffFirstName & "  " & dataStaff.StaffLastName
        Else
            StaffInfo = ""
        End If
    End Function

    ''' <summary>
    ''' Closes the connection opened in Page_Load, once the page has finished rendering.
    ''' </summary>
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        objCnn.Close()
    End Sub

    ''' <summary>
    ''' Item 0, "-- All --", gets value -1. ListMaterialDept and ListMaterial treat -1 as "no group
    ''' filter".
    ''' </summary>
    Private Sub ListMaterialGroup()
        Dim dt As New DataTable
        dt = objDB.List("SELECT MaterialGroupID,MaterialGroupName FROM MaterialGroup WHERE Deleted=0", objCnn)
        ddlMaterialGroup.DataTextField = "MaterialGroupName"
        ddlMaterialGroup.DataValueField = "MaterialGroupID"
        ddlMaterialGroup.DataSource = dt
        ddlMaterialGroup.DataBind()
        ddlMaterialGroup.Items.Insert(0, "-- All --")
        ddlMaterialGroup.Items(0).Value = -1
    End Sub

    ''' <summary>
    ''' On first load the group list has just been bound with item 0 selected, so the value is -1
    ''' and every non-deleted dept is listed.
    ''' </summary>
    Private Sub ListMaterialDept()
        Dim dt As DataTable
        Dim cSql As String = ""
        cSql = "SELECT MaterialDeptID,MaterialDeptName FROM MaterialDept  WHERE Deleted=0"

        ' The dropdown's string value is converted for the comparison; only a real group ID (above
        ' -1) adds the filter.
        If ddlMaterialGroup.SelectedValue > -1 Then
            cSql = cSql & " AND MaterialGroupID=" & CInt(ddlMaterialGroup.SelectedValue)
        End If

        dt = objDB.List(cSql, objCnn)
        ddlMaterialDept.DataTextField = "MaterialDeptName"
        ddlMaterialDept.DataValueField = "MaterialDeptID"
        ddlMaterialDept.DataSource = dt
        ddlMaterialDept.DataBind()
        ddlMaterialDept.Items.Insert(0, "-- All --")
        ddlMaterialDept.Items(0).Value = -1
    End Sub

    ''' <summary>
    ''' A chosen dept takes priority over a chosen group. For example, dept 5 under group 2 filters
    ''' only on dept 5, while group 2 with dept "All" filters on the dept's group.
    ''' </summary>
    Private Sub ListMaterial()
        Dim dt As DataTable
        Dim cSql As String = "SELECT m.MaterialID, m.MaterialCode, m.MaterialName FROM MaterialDept md, Materials m WHERE m.Deleted=0 AND m.MaterialDeptID = md.MaterialDeptID "

        If ddlMaterialDept.SelectedValue > -1 Then
            cSql &= " AND m.MaterialDeptID=" & CInt(ddlMaterialDept.SelectedValue) & " "
        ElseIf ddlMaterialGroup.SelectedValue > -1 Then
            cSql &= " AND md.MaterialGroupID = " & CInt(ddlMaterialGroup.SelectedValue) & " "
        End If

        cSql &= " Order by md.MaterialGroupID, md.MaterialDeptID, m.MaterialName "

        dt = objDB.List(cSql, objCnn)
        ddlMaterial.DataTextField = "MaterialName"
        ' The value stored is MaterialCode, not MaterialID, because the report queries take a
        ' material code.
        ddlMaterial.DataValueField = "MaterialCode"
        ddlMaterial.DataSource = dt
        ddlMaterial.DataBind()
        ddlMaterial.Items.Insert(0, "-- Please Select Material --")
        ' An empty value means no material is picked. btnSearch_ServerClick then runs no search
        ' unless a code was typed in txtMaterialCode.
        ddlMaterial.Items(0).Value = ""

        ' Resets the result area to the empty table, so changing any material filter clears a
        ' previously shown report.
        PrepareDefaultColumns()
    End Sub

    ''' <summary>
    ''' Builds two HTML tables. The first lists the products that use the material; the second holds
    ''' the stock rows, with one column per row of dtStockColumns ("ColumnName" selects the data
    ''' field and headerField gives the caption). Rows are paged at 15000 per page. It writes
    ''' responseText, the heading and the creation time, then stores the wrapped HTML in Session and
    ''' resultData for export.
    ''' </summary>
    Private Sub PrepareColumns(ByVal productList As Generic.List(Of ProductComponentDetail_Data), ByVal dtStockColumns As DataTable, ByVal dtStockData As DataTable, _
                               ByVal langId As Integer, ByVal groupOfInvID As String, ByVal groupOfInvName As String, ByVal dateFrom As Date, ByVal dateTo As Date,
                               ByVal materialGroupId As Integer, materialDeptId As Integer, ByVal materialCode As String, ByRef resultData As String, ByVal optionGenData As Integer)
        Dim c, i, j As Integer
        Dim CountDay As Integer = 0
        Dim gotoPage As Integer

        ' The page number comes from the form, then the query string. If the form value exists but
        ' is not numeric and the query value is not numeric either, gotoPage stays 0 and is
        ' treated as page 1 further down.
        If Request.Form("ddlDisplay") Is Nothing Then
            gotoPage = 1
        ElseIf IsNumeric(Request.Form("ddlDisplay")) Then
            gotoPage = Request.Form("ddlDisplay")
        ElseIf IsNumeric(Request.QueryString("ddlDisplay")) Then
            gotoPage = Request.QueryString("ddlDisplay")
        End If

        Dim columnHeader As String = ""
        Dim stopCount As Integer = 15000
        Dim dataMaterialProduct As ProductComponentDetail_Data
        Dim sb As StringBuilder
        Dim displayText As String
        Dim DocDate As Date

        Dim rowTotalItem As Integer = 0
        Dim rowPage As Integer = 0
        Dim startPage As Integer = 0
        Dim stopPage As Integer = 0
        Dim defaultRowPage As String = ""
        Dim headerField As String = ""
        Dim linkForPopupOrder As String = ""
        Dim PageMasterDetail As Boolean = False
        sb = New StringBuilder

        ' Language 1 takes captions from ColumnGroupName; any other language uses GroupHeader.
        If langId = 1 Then
            headerField = "ColumnGroupName"
        Else
            headerField = "GroupHeader"
        End If

        If Not PageMasterDetail = True Then
            If materialCode <> "" Then
                For i = 0 To dtStockData.Rows.Count - 1
                    If i = dtStockData.Rows.Count() Then
                        Exit For
                    End If
                    If dtStockData.Rows(i)("DocumentDay") = 0 Then
                        Continue For
                    End If
                Next
            End If
        End If

        ' Column count of the product table, used for its colspans.
        j = 5
        sb.Append("<table class=""adminlist"" cellspacing""1"" style=""width:50%;"">")
        sb.Append("<thead>")
        sb.Append("<tr style=""height:20px;"">")
        sb.Append("<th colspan=""" & j & """ style=""text-align:center;"">" & lblProductUseMaterial.Text & "</th>")
        sb.Append("</tr>")
        sb.Append("<tr style=""height:20px;"">")
        sb.Append("<th style=""width:2%;"">No.</th>")
        sb.Append("<th nowrap=""nowrap"" style=""width:20%;"">" & lblProductCode.Text & "</th>")
        sb.Append("<th nowrap=""nowrap"" style=""width:30%;"">" & lblProductName.Text & "</th>")
        sb.Append("<th nowrap=""nowrap"" style=""width:5%;"">" & lblUseAmount.Text & "</th>")
        sb.Append("<th nowrap=""nowrap"" style=""width:10%;"">" & lh3.Text & "</th>")
        sb.Append("</tr>")
        sb.Append("</thead>")
        sb.Append("<tbody>")

        For i = 0 To productList.Count - 1
            dataMaterialProduct = productList.Item(i)
            sb.Append("<tr class=""row1"" >")
            sb.Append("<td style=""text-align:center;"">" & i + 1 & ".</td>")
            sb.Append("<td style=""text-align:left;"">" & dataMaterialProduct.ProductCode & "</td>")
            sb.Append("<td style=""text-align:left;"">" & dataMaterialProduct.ProductName & "</td>")
            ' "0.##" drops trailing zeros and keeps at most two decimals: 3 shows as "3", 2.5 as
            ' "2.5" and 1.256 as "1.26".
            sb.Append("<td style=""text-align:center;"">" & Format(dataMaterialProduct.MaterialAmount, "0.##") & "</td>")
            sb.Append("<td style=""text-align:left;"">" & dataMaterialProduct.UnitName & "</td>")
            sb.Append("</tr>")
        Next

        sb.Append("</tbody>")
        sb.Append("<tfoot>")
        sb.Append("<tr style=""height:25px;"">")
        sb.Append("<td colspan=""" & j & """>")
        sb.Append("</td>")
        sb.Append("</tr>")
        sb.Append("</tfoot>")
        sb.Append("</table>")

        sb.Append("<br><br>")

        sb.Append("<table class=""adminlist"" cellspacing""1"">")
        sb.Append("<thead>")
        sb.Append("<tr style=""height:20px;"">")

        ' PageMasterDetail is set False above, so this layout starts with a single date column;
        ' the other branch would start with number, code and name columns.
        If PageMasterDetail = True Then
            sb.Append("<th style=""width:2%;"">No.</th>")
            sb.Append("<th nowrap=""nowrap"" style=""width:5%;"">" & lh1.Text & "</th>")
            sb.Append("<th nowrap=""nowrap"" style=""width:15%;"">" & lh2.Text & "</th>")
        Else
            sb.Append("<th nowrap=""nowrap"" style=""width:20%;"">" & lblDocDate.Text & "</th>")
        End If

        ' c counts the dynamic stock columns (it starts at 0). The colspans below derive from it:
        ' c+3 for group and dept header rows, c+2 for the material title row and c+4 for the
        ' footer.
        For i = 0 To dtStockColumns.Rows.Count - 1
            sb.Append("<th style=""width:5%;"">" & dtStockColumns.Rows(i)(headerField) & "</th>")
            c = c + 1
        Next

        sb.Append("<th  style=""width:8%;"">" & lh3.Text & "</th>")
        sb.Append("</tr>")
        sb.Append("</thead>")

        sb.Append("<tbody>")

        rowTotalItem = dtStockData.Rows.Count

        ' Example: 32000 rows give Ceiling(32000/15000) = 3 pages. Page 2 covers rows 15000 to
        ' 29999, and page 3 covers rows 30000 to 31999.
        rowPage = Math.Ceiling(rowTotalItem / stopCount)

        ' A page beyond the last is clamped to the last page. With no rows, rowPage is 0, which
        ' gives a negative start, but the row loop below is skipped by the Rows.Count check.
        If gotoPage > rowPage Then
            gotoPage = rowPage
            startPage = (rowPage - 1) * stopCount
        Else
            startPage = (gotoPage - 1) * stopCount
        End If

        ' Only the last page stops at the final row; other pages stop a full 15000 rows after
        ' their start.
        If gotoPage = rowPage Then
            stopPage = rowTotalItem - 1
        Else
            stopPage = startPage + (stopCount - 1)
        End If
        Dim iRowNumber As Integer = 0
        Dim lastMaterialID As Integer = -1
        Dim materialTitle As String = ""

        If dtStockData.Rows.Count > 0 Then
            For i = startPage To stopPage
#Region "Render Row"
                ' Alternates the row1 and row0 CSS classes for striping.
                If (CountDay = 0) Then
                    sb.Append("<tr class=""row1"" >")
                    CountDay = 1
                Else
                    sb.Append("<tr class=""row0"" >")
                    CountDay = 0
                End If

                If PageMasterDetail = True Then

                    ' Rows with both MaterialDeptID and MaterialID at -1 are group headers. Rows
                    ' with only MaterialID at -1 are dept headers. Both reset the running row
                    ' number.
                    If dtStockData.Rows(i)("MaterialDeptID") = -1 And dtStockData.Rows(i)("MaterialID") = -1 Then
                        iRowNumber = 0
                        sb.Append("<td style=""text-align:left;""  colspan=""" & c + 3 & """><b>Group :" & dtStockData.Rows(i)("MaterialGroupName") & "</b></td>")
                    ElseIf dtStockData.Rows(i)("MaterialDeptID") <> -1 And dtStockData.Rows(i)("MaterialID") = -1 Then
                        iRowNumber = 0
                        sb.Append("<td style=""text-align:left;"" colspan=""" & c + 3 & """><b>Dept :" & dtStockData.Rows(i)("MaterialDeptName") & "</b></td>")
                    Else

                        ' The popup opens StockCardDetail with the material, the selected date
                        ' range, the "chk" form value, the code and name, and the pms_url suffix.
                        linkForPopupOrder = "onclick=""JavaScript: newWindow = window.open( '../Inventory/StockCardDetail.aspx?MaterialID=" & dtStockData.Rows(i)("MaterialID") & _
                                                    "&MaterialDeptID=" & dtStockData.Rows(i)("MaterialDeptID") & _
                                                    "&fromDay=" & RdoDocs_DdlDay.SelectedValue & "&fromMonth=" & RdoDocs_DdlMonth.SelectedValue & "&fromYear=" & RdoDocs_DdlYear.SelectedValue & _
                                                    "&toDay=" & RdoDues_DdlDay.SelectedValue & "&toMonth=" & RdoDues_DdlMonth.SelectedValue & "&toYear=" & RdoDues_DdlYear.SelectedValue & _
                                                    "&groupInvID=" & Request.Form("chk") & "&MaterialCode=" & dtStockData.Rows(i)("MaterialCode") & "&MaterialName=" & dtStockData.Rows(i)("MaterialName") & pms_url & _
                                                    "', '', 'width=800,height=600,toolbar=0,location=0,directories=0,status=0,menuBar=0,scrollBars=1,resizable=1' ); newWindow.focus()" & """"
                        sb.Append("<td style=""text-align:center;"">" & iRowNumber & ".</td>")
                        ' Only optionGenData 1 (the on-screen report) makes the code a popup link;
                        ' export passes 0, so the file gets plain text.
                        If optionGenData = 1 Then
                            sb.Append("<td style=""text-align:left;""><a href=""#"" " & linkForPopupOrder & " >" & dtStockData.Rows(i)("MaterialCode") & "</a></td>")
                        Else
                            sb.Append("<td style=""text-align:left;"">" & dtStockData.Rows(i)("MaterialCode") & "</td>")
                        End If
                        ' Double quotes are stripped from the name before it is written into the
                        ' cell.
                        sb.Append("<td style=""text-align:left;"">" & dtStockData.Rows(i)("MaterialName").ToString().Replace("""", "") & "</td>")
                        For colIdx As Integer = 0 To dtStockColumns.Rows.Count - 1
                            sb.Append("<td style=""text-align:center;"" title=""" & dtStockColumns.Rows(colIdx)(headerField) & """>" & dtStockData.Rows(i)(dtStockColumns.Rows(colIdx)("ColumnName")) & "</td>")
                        Next
                    End If

                Else
                    If dtStockData.Rows(i)("MaterialDeptID") = -1 And dtStockData.Rows(i)("MaterialID") = -1 Then
                        iRowNumber = 0
                        sb.Append("<td style=""text-align:left;""  colspan=""" & c + 3 & """><b>Group :" & dtStockData.Rows(i)("MaterialGroupName") & "</b></td>")
                    ElseIf dtStockData.Rows(i)("MaterialDeptID") <> -1 And dtStockData.Rows(i)("MaterialID") = -1 Then
                        iRowNumber = 0
                        sb.Append("<td style=""text-align:left;"" colspan=""" & c + 3 & """><b>Dept :" & dtStockData.Rows(i)("MaterialDeptName") & "</b></td>")
                    Else
                        ' DocumentDay selects the row type. 0 renders no date or value cells, only
                        ' the unit cell added below. 99 is a summary row labelled with lblSummary.
                        ' Any other value is a daily row.
                        Select Case dtStockData.Rows(i)("DocumentDay")
                            Case 0

                            Case 99
                                displayText = lblSummary.Text
                                sb.Append("<td style=""text-align:center;"">" & displayText & "</td>")

                                For colIdx As Integer = 0 To dtStockColumns.Rows.Count - 1
                                    sb.Append("<td style=""text-align:center;"" title=""" & dtStockColumns.Rows(colIdx)(headerField) & """>" & dtStockData.Rows(i)(dtStockColumns.Rows(colIdx)("ColumnName")) & "</td>")
                                Next
                            Case Else
                                ' When the material changes, a bold "code : name" row is written
                                ' first. It closes its own tr and opens a new one for the daily
                                ' row, so the title row itself gets no unit cell.
                                If lastMaterialID <> dtStockData.Rows(i)("MaterialID") Then
                                    displayText = dtStockData.Rows(i)("MaterialCode") & " : " & dtStockData.Rows(i)("MaterialName")
                                    '--- Summary ---
                                    sb.Append("<td style=""text-align:left;"" colspan=""" & c + 2 & """><b>" & displayText & "</b></td></tr>")
                                    sb.Append("<tr>")
                                    lastMaterialID = dtStockData.Rows(i)("MaterialID")
                                    ' Remembered for the heading. After the loop it holds the
                                    ' title of the last material rendered on this page.
                                    materialTitle = displayText
                                End If

                                Try
                                    ' The date is built from the row's year, month and day. An
                                    ' impossible combination, such as day 31 in a 30-day month,
                                    ' leaves the date cell empty instead of failing the report.
                                    DocDate = New Date(dtStockData.Rows(i)("DocumentYear"), dtStockData.Rows(i)("DocumentMonth"), dtStockData.Rows(i)("DocumentDay"))
                                    displayText = Format(DocDate, "dd MMMM yyyy")
                                Catch ex As Exception
                                    displayText = ""
                                End Try
                                '--- Detail ---
                                sb.Append("<td style=""text-align:center;"">" & displayText & "</td>")

                                For colIdx As Integer = 0 To dtStockColumns.Rows.Count - 1
                                    sb.Append("<td style=""text-align:center;"" title=""" & dtStockColumns.Rows(colIdx)(headerField) & """>" & dtStockData.Rows(i)(dtStockColumns.Rows(colIdx)("ColumnName")) & "</td>")
                                Next
                        End Select

                    End If
                End If
                ' Every rendered row ends with a unit cell, including group, dept and summary
                ' rows.
                sb.Append("<td style=""text-align:left;"">" & dtStockData.Rows(i)("UnitName") & "</td>")
                sb.Append("</tr>")
                iRowNumber = iRowNumber + 1
#End Region
            Next

        End If

        sb.Append("</tbody>")
        sb.Append("<tfoot>")
        sb.Append("<tr style=""height:25px;"">")
        sb.Append("<td colspan=""" & c + 4 & """>")
        sb.Append("<div class=""pagination"">")
        sb.Append("</div>")
        sb.Append("</td>")
        sb.Append("</tr>")
        sb.Append("</tfoot>")
        sb.Append("</table>")

        responseText.InnerHtml = sb.ToString()

        Dim fm As New POSMySQL.GlobalFunctions.MyDateTime
        Dim langFileName As String = "Language02.xml"
        Dim langPath As String = Request.PhysicalApplicationPath & "\Resources\" & langFileName
        ' Reloads section 2 of the language file, replacing ListLangData, because indices 21 to 25
        ' hold the words of the heading and the creation-time label.
        ListLangData = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10012, 2, -1, langId, langPath)

        displayText = ListLangData(21).Lang & " " & materialTitle & " " & ListLangData(22).Lang & " " & fm.FormatDateTime(dateFrom, "dd MMMM yyyy", langId, objCnn) _
                         & " " & ListLangData(23).Lang & " " & fm.FormatDateTime(dateTo, "dd MMMM yyyy", langId, objCnn) & " " & ListLangData(24).Lang & " " & groupOfInvName

        ResultSearchText.InnerHtml = "<b>" & displayText & "</b>"

        lblCreateReportDate.Text = ListLangData(25).Lang & " " & Format(Now, "dd/MM/yyyy HH:mm:ss")

        '*** Put In Session
        Session("StockCardResult") = "<table><tr><td align=""center"">" & ResultSearchText.InnerHtml & "</td></tr><tr><td align=""right"">" & lblCreateReportDate.Text & _
                        "</td></tr><tr><td>" & sb.ToString() & "</td></tr></table>"
        resultData = "<table><tr><td align=""center"">" & ResultSearchText.InnerHtml & "</td></tr><tr><td align=""right"">" & lblCreateReportDate.Text & _
                        "</td></tr><tr><td>" & sb.ToString() & "</td></tr></table>"
    End Sub

    ''' <summary>
    ''' Placeholder table with four headers and no rows, shown before any search and after filter
    ''' changes.
    ''' </summary>
    Private Sub PrepareDefaultColumns()
        Dim sb As New StringBuilder

        sb.Append("<table class=""adminlist"" cellspacing""1"">")
        sb.Append("<thead>")
        sb.Append("<tr style=""height:30px;"">")
        sb.Append("<th style=""width:2%;"">No.</th>")
        sb.Append("<th nowrap=""nowrap"" style=""width:15%;"">" & lh1.Text & "</th>")
        sb.Append("<th nowrap=""nowrap"" style=""width:15%;"">" & lh2.Text & "</th>")
        sb.Append("<th nowrap=""nowrap"" style=""width:15%;"">" & lh3.Text & "</th>")
        sb.Append("</tr>")
        sb.Append("</thead>")
        sb.Append("<tbody>")
        sb.Append("</tbody>")
        sb.Append("<tfoot>")
        sb.Append("<tr style=""height:25px;"">")
        sb.Append("<td colspan=""4"">")
        sb.Append("<div class=""pagination"">")
        sb.Append("</div>")
        sb.Append("</td>")
        sb.Append("</tr>")
        sb.Append("</tfoot>")
        sb.Append("</table>")

        responseText.InnerHtml = sb.ToString()
    End Sub

    ''' <summary>
    ''' Builds both dates first; an invalid day for the month throws, and the message shows in
    ''' msgResponse. It then gets the column definitions, the per-day detail and the product list,
    ''' passing the session ID and 2. A non-empty msgResult after these calls is shown instead of
    ''' the report. Otherwise PrepareColumns renders with optionGenData 1, which makes material
    ''' codes links.
    ''' </summary>
    Private Sub StockCardDataAndProductList(ByVal groupOfInvId As String, ByVal dayFrom As Integer, ByVal monthFrom As Integer, ByVal yearFrom As Integer, ByVal dayTo As Integer, ByVal monthTo As Integer, ByVal yearTo As Integer, _
                                            ByVal materialGroupId As Integer, ByVal materialDeptId As Integer, ByVal materialCode As String, ByVal langId As Integer)
        Dim dtColList As New DataTable
        Dim dtDetail As New DataTable
        Dim i As Integer

        Dim sessionId As String = Session.SessionID

        Dim groupOfInvName As String
        Dim msgResult As String = ""

        Try
            msgResponse.Text = ""
            Dim dateFrom As New Date(yearFrom, monthFrom, dayFrom)
            Dim dateTo As New Date(yearTo, monthTo, dayTo)

            '*** Get Column List
            groupOfInvName = ""

            dtColList = StockCardModule.StockCardViewColumn(objDB, objCnn)
            ' The detail query receives dtColList, so the data columns it returns line up with the
            ' ColumnName values PrepareColumns reads.
            dtDetail = StockCardModule.StockcardViewDetailDisplayEachDayPerMaterial(objDB, objCnn, dtColList, groupOfInvId, dateFrom, dateTo, materialGroupId, materialDeptId, materialCode, 0, 0, 0, 0, sessionId, 2, groupOfInvName, msgResult)

            Dim productList As New List(Of ProductComponentDetail_Data)
            StockCardModule.ListProductDataUseSelectedMaterial(objDB, objCnn, groupOfInvId, materialCode, dateFrom, dateTo, sessionId, 2, productList, msgResult)

            If msgResult <> "" Then
                msgResponse.Text = msgResult
            Else
                PrepareColumns(productList, dtColList, dtDetail, langId, groupOfInvId, groupOfInvName, dateFrom, dateTo, materialGroupId, materialDeptId, materialCode, msgResult, 1)
            End If

        Catch ex As Exception
            msgResponse.Text = ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' Sends the cached report from Session when one exists. Otherwise it rebuilds it with the same
    ''' queries and optionGenData 0 (no links). The HTML is then written as an .xls attachment and
    ''' the response is ended.
    ''' </summary>
    Public Sub ExportData(ByVal groupOfInvId As String, ByVal dayFrom As Integer, ByVal monthFrom As Integer, ByVal yearFrom As Integer, ByVal dayTo As Integer, ByVal monthTo As Integer, ByVal yearTo As Integer, _
                                            ByVal materialGroupId As Integer, ByVal materialDeptId As Integer, ByVal materialCode As String, ByVal langId As Integer)
        Dim dtColList As New DataTable
        Dim dtDetail As New DataTable
        Dim i As Integer

        Dim sessionId As String = Session.SessionID

        Dim groupOfInvName As String

        Dim sesData_StockCardResult As String = ""

        ' A session item that was never set is Nothing, not DBNull, so it passes this check. The
        ' string then holds Nothing, which VB compares equal to "", so the rebuild branch below
        ' still runs.
        If (Not IsDBNull(Session.Item("StockCardResult"))) Then
            sesData_StockCardResult = Session("StockCardResult")
        Else
            sesData_StockCardResult = ""
        End If

        If sesData_StockCardResult = "" Then
            Try
                Dim dateFrom As New Date(yearFrom, monthFrom, dayFrom)
                Dim dateTo As New Date(yearTo, monthTo, dayTo)

                '*** Get Column List
                groupOfInvName = ""

                dtColList = StockCardModule.StockCardViewColumn(objDB, objCnn)
                dtDetail = StockCardModule.StockcardViewDetailDisplayEachDayPerMaterial(objDB, objCnn, dtColList, groupOfInvId, dateFrom, dateTo, materialGroupId, materialDeptId, materialCode, 0, 0, 0, 0, sessionId, 2, groupOfInvName, sesData_StockCardResult)

                Dim productList As New List(Of ProductComponentDetail_Data)
                StockCardModule.ListProductDataUseSelectedMaterial(objDB, objCnn, groupOfInvId, materialCode, dateFrom, dateTo, sessionId, 2, productList, sesData_StockCardResult)
                ' A message left by either query is turned into an exception so the Catch shows it
                ' and leaves before any file is sent.
                If sesData_StockCardResult <> "" Then Throw New Exception(sesData_StockCardResult)

                ' resultData is ByRef, so PrepareColumns replaces the message variable with the
                ' report HTML that is written out below.
                PrepareColumns(productList, dtColList, dtDetail, langId, groupOfInvId, groupOfInvName, dateFrom, dateTo, materialGroupId, materialDeptId, materialCode, sesData_StockCardResult, 0)

            Catch ex As Exception
                msgResponse.Text = ex.Message
                Exit Sub
            End Try
        End If

        ' The file name gets a 12-digit timestamp in day, month, two-digit year, hour, minute,
        ' second order.
        Dim fileName As String = "StockCardMaterialPerDay_" & DateTime.Now.ToString("ddMMyyHHmmss")
        Dim context As HttpContext = HttpContext.Current
        context.Response.ContentType = "text/csv"
        context.Response.Charset = "utf-8"
        context.Response.ContentEncoding = Encoding.GetEncoding("utf-8")
        context.Response.AppendHeader("Content-Disposition", "attachment; filename=" & fileName & ".xls")
        context.Response.Write(sesData_StockCardResult)
        ' Response.End stops page processing, so no page markup is added after the file content.
        context.Response.End()

    End Sub

    ''' <summary>
    ''' Joins the checked inventory values as "value, " and then trims the last two characters; for
    ''' example, 3 and 7 become "3, 7". The result is stored in the hidden selInventoryID, which
    ''' paging in Page_Load and export both read later.
    ''' </summary>
    Protected Sub btnSearch_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.ServerClick
        Dim selInvID As String = ""
        Dim i As Integer
        Dim materialCode As String

        For i = 0 To chkbInventory.Items.Count - 1
            If chkbInventory.Items(i).Selected Then
                selInvID = selInvID & chkbInventory.Items(i).Value & ", "
            End If
        Next
        If selInvID <> "" Then
            selInvID = Mid(selInvID, 1, Len(selInvID) - 2)
        End If

        selInventoryID.Value = selInvID

        If selInvID <> "" Then
            ' A typed material code takes priority over the dropdown; with neither, no search
            ' runs.
            If txtMaterialCode.Text <> "" Then
                materialCode = Trim(txtMaterialCode.Text)
            Else
                materialCode = ddlMaterial.SelectedValue
            End If

            If materialCode <> "" Then
                StockCardDataAndProductList(selInvID, RdoDocs_DdlDay.SelectedValue, RdoDocs_DdlMonth.SelectedValue, RdoDocs_DdlYear.SelectedValue, RdoDues_DdlDay.SelectedValue, RdoDues_DdlMonth.SelectedValue, RdoDues_DdlYear.SelectedValue, ddlMaterialGroup.SelectedValue, ddlMaterialDept.SelectedValue, materialCode, langID)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the hidden selInventoryID saved by the last search rather than the current checkbox
    ''' state. The language passed to ExportData is always 2.
    ''' </summary>
    Protected Sub btnExportExcel_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExportExcel.ServerClick
        Dim selInvID As String = ""
        Dim i As Integer
        Dim materialCode As String

        selInvID = Request.Form("selInventoryID")

        If selInvID <> "" Then
            If txtMaterialCode.Text <> "" Then
                materialCode = Trim(txtMaterialCode.Text)
            Else
                materialCode = ddlMaterial.SelectedValue
            End If

            ExportData(selInvID, RdoDocs_DdlDay.SelectedValue, RdoDocs_DdlMonth.SelectedValue, RdoDocs_DdlYear.SelectedValue, RdoDues_DdlDay.SelectedValue, RdoDues_DdlMonth.SelectedValue, RdoDues_DdlYear.SelectedValue, ddlMaterialGroup.SelectedValue, ddlMaterialDept.SelectedValue, materialCode, 2)
        End If
    End Sub

    ''' <summary>
    ''' A new group changes which depts and materials are valid, so both lists are rebuilt. The
    ''' rebuilt dept list selects "All", so ListMaterial then filters by group.
    ''' </summary>
    Protected Sub ddlMaterialGroup_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlMaterialGroup.SelectedIndexChanged
        ListMaterialDept()
        ListMaterial()
    End Sub

    ''' <summary>
    ''' Only the material list depends on the dept, so only it is rebuilt.
    ''' </summary>
    Protected Sub ddlMaterialDept_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlMaterialDept.SelectedIndexChanged
        ListMaterial()
    End Sub

    ''' <summary>
    ''' Lists the inventory groups available to the staff role as checkboxes. It then loads the
    ''' inventories of all those groups together, by joining every group ID into one comma-separated
    ''' string.
    ''' </summary>
    Private Sub LoadInventoryGroup()
        Dim dataList As New Generic.List(Of Shop_Data)
        Dim selData_InventoryCode As String = ""
        Dim selData_InventoryName As String = ""
        Dim selInvGroupID As String = ""
        Dim i As Integer

        dataList = ClsWebInventory.Shops.GetInventoryGroupFromMasterShopForStock(objDB, objCnn, staffRoleID)


        If dataList.Count = 0 Then
            chkbInventoryGroup.Visible = False
        Else
            chkbInventoryGroup.Visible = True
            selInvGroupID = ""

            For i = 0 To dataList.Count - 1
                Dim inventory_Group_Item As New ListItem
                inventory_Group_Item.Text = dataList.Item(i).ProductLevelName
                inventory_Group_Item.Value = dataList.Item(i).ProductLevelID

                chkbInventoryGroup.Items.Add(inventory_Group_Item)
                selInvGroupID = selInvGroupID & dataList.Item(i).ProductLevelID & ", "
            Next

            If selInvGroupID <> "" Then
                selInvGroupID = Mid(selInvGroupID, 1, Len(selInvGroupID) - 2)
            Else
                selInvGroupID = "-1 "
            End If

            '*** Load Inventory in Group(That Login)
            LoadInventoryIntoCombo(selInvGroupID)
        End If
    End Sub

    ''' <summary>
    ''' Records which inventories are checked before clearing the list, then reloads the inventories
    ''' for the given group IDs and re-checks those whose ID is still present. The select-all box is
    ''' set only when every listed inventory ends up checked.
    ''' </summary>
    Private Sub LoadInventoryIntoCombo(ByVal selInvGroupID As String)
        Dim dataList As New Generic.List(Of Shop_Data)
        Dim invSelected As Boolean
        Dim i As Integer
        Dim j, totalLenInv, totalCheckedInv As Integer
        Dim selectedINVId_Array(-1) As Integer

        dataList = ClsWebInventory.Shops.GetInventoryFromMasterShopForStock(objDB, objCnn, staffRoleID, selInvGroupID)

        For i = 0 To chkbInventory.Items.Count - 1

            If chkbInventory.Items(i).Selected = True Then
                ' The array grows by one for each checked item, keeping earlier entries.
                ReDim Preserve selectedINVId_Array(selectedINVId_Array.Length)
                selectedINVId_Array(selectedINVId_Array.Length - 1) = chkbInventory.Items(i).Value
            End If
        Next
        chkbInventory.Items.Clear()
        If dataList.Count = 0 Then

            chkbInventory.Visible = False

        Else
            totalCheckedInv = 0
            chkbInventory.Visible = True

            For i = 0 To dataList.Count - 1
                Dim inventory_Item As New ListItem
                inventory_Item.Text = dataList.Item(i).ProductLevelName
                inventory_Item.Value = dataList.Item(i).ProductLevelID
                invSelected = False
                For j = 0 To selectedINVId_Array.Length - 1
                    If dataList.Item(i).ProductLevelID = selectedINVId_Array(j) Then
                        invSelected = True
                        totalCheckedInv += 1
                        Exit For
                    End If
                Next

                inventory_Item.Selected = invSelected
                chkbInventory.Items.Add(inventory_Item)
            Next

            ' Example: four inventories listed and all four re-checked sets select-all; three of
            ' four clears it.
            If totalCheckedInv = dataList.Count Then
                chkSelectAllInventory.Checked = True
            Else
                chkSelectAllInventory.Checked = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Collects the checked group IDs the same way as the inventory search. With no group checked
    ''' it passes "-1", so the inventory list is reloaded for that value.
    ''' </summary>
    Protected Sub chkbInventoryGroup_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkbInventoryGroup.SelectedIndexChanged
        Dim selInvGroupID As String = ""
        Dim i As Integer

        For i = 0 To chkbInventoryGroup.Items.Count - 1
            If chkbInventoryGroup.Items(i).Selected Then
                selInvGroupID = selInvGroupID & chkbInventoryGroup.Items(i).Value & ", "
            End If
        Next

        If selInvGroupID <> "" Then
            selInvGroupID = Mid(selInvGroupID, 1, Len(selInvGroupID) - 2)
        Else
            selInvGroupID = "-1"
        End If

        '*** Load Inventory(That Login) in Group
        LoadInventoryIntoCombo(selInvGroupID)

    End Sub

End Class
