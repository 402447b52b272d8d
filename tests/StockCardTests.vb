Imports MySql.Data.MySqlClient
Imports POSInventoryStockCardModule
Imports POSMySQL.POSControl
Imports Xunit

' The stock card: search, export and the page-number listing through the page, and the module's rules.
Public Class StockCardTests
    Implements IDisposable
    ''' <summary>
    ''' xUnit creates a new instance of this class for each test, so every test starts from freshly
    ''' seeded rows, and Dispose deletes them when that test ends.
    ''' </summary>
    Private ReadOnly data As New TestData

    Public Sub Dispose() Implements IDisposable.Dispose
        data.Dispose()
    End Sub

    ' Inventories A and B checked, C not; the search from fromDay to 4 March of last year.
    Private Function Search(ByVal material As KeyValuePair(Of String, String), ByVal fromDay As String, ByVal fromMonth As String) As PageClient
        ' 9001 matches the StaffRoleInventory role that TestData links to inventories 9111 to 9114
        ' and 9116.
        Dim page As New PageClient(2, 9001)
        ' The material comes in as one key and value, so a test can use either the dropdown or the
        ' typed code box. The end date is fixed at 4 March, and the start day and month vary per
        ' test.
        page.PostBack("btnSearch", New Dictionary(Of String, String) From {
            {page.BoxName("chkbInventory", "TInv A"), "on"}, {page.BoxName("chkbInventory", "TInv B"), "on"}, {material.Key, material.Value},
            {"RdoDocs_DdlDay", fromDay}, {"RdoDocs_DdlMonth", fromMonth}, {"RdoDocs_DdlYear", CStr(data.LastYear)},
            {"RdoDues_DdlDay", "4"}, {"RdoDues_DdlMonth", "3"}, {"RdoDues_DdlYear", CStr(data.LastYear)}})
        Return page
    End Function

    Private Shared Function Amounts(ByVal cells As List(Of String)) As Decimal()
        ' Only the first six cells are parsed. The invariant culture keeps the decimal point
        ' independent of the machine's locale.
        Return cells.Take(6).Select(Function(c) Decimal.Parse(c, Globalization.CultureInfo.InvariantCulture)).ToArray()
    End Function

    <Fact>
    Public Sub SearchShowsProductsAndDailyBalances()
        Dim page As PageClient = Search(New KeyValuePair(Of String, String)("ddlMaterial", "TM-RICE"), "2", "3")
        Assert.Equal("", page.Text("msgResponse"))
        ' Fried rice uses 0.25 of TM-RICE and is live. Old dish also uses rice but is flagged
        ' deleted, and Bread uses flour, so neither is expected.
        Assert.Contains("<td style=""text-align:left;"">TP-1</td><td style=""text-align:left;"">Fried rice</td><td style=""text-align:center;"">0.25</td>", page.Html)
        Assert.DoesNotContain("Old dish", page.Html)
        Assert.DoesNotContain("Bread", page.Html)
        Assert.Contains("<b>TM-RICE : Test Rice</b>", page.Html)
        ' BeginStock, Receive, TransferOut, Sale, Waste, EndStock
        Assert.Equal({6D, 5D, 0D, 0D, 0D, 11D}, Amounts(page.RowAfter($"02 March {data.LastYear}")))
        ' On 3 March A sells 2 and B wastes 1, so 11 − 3 = 8. The 100 received into C that day
        ' stays out because C is unchecked.
        Assert.Equal({11D, 0D, 0D, 2D, 1D, 8D}, Amounts(page.RowAfter($"03 March {data.LastYear}")))
        Assert.Equal({8D, 0D, 0D, 0D, 0D, 8D}, Amounts(page.RowAfter($"04 March {data.LastYear}")))
        ' The expected total row takes the first day's begin and the last day's end, with the
        ' movements summed between them.
        Assert.Equal({6D, 5D, 0D, 2D, 1D, 8D}, Amounts(page.RowAfter("Total")))
        Assert.Equal($"<b>Stock card of TM-RICE : Test Rice from 02 March {data.LastYear} to 04 March {data.LastYear} inventory TInv A, TInv B</b>", page.Text("ResultSearchText"))
        ' Only the prefix up to today's date is checked, so whatever follows it in the label does
        ' not affect the test.
        Assert.StartsWith("Report created " & Now.ToString("dd/MM/yyyy"), page.Text("lblCreateReportDate"))
    End Sub

    <Fact>
    Public Sub SearchByTypedCodeWithImpossibleDateShowsError()
        ' 31 February cannot exist. With the material typed as a code, the test expects an error
        ' in msgResponse and no table in responseText.
        Dim page As PageClient = Search(New KeyValuePair(Of String, String)("txtMaterialCode", "TM-RICE"), "31", "2")
        Assert.NotEqual("", page.Text("msgResponse"))
        Assert.Equal("", page.Text("responseText"))
    End Sub

    <Fact>
    Public Sub ExportAfterSearchSendsTheTablesAsAttachment()
        Dim page As PageClient = Search(New KeyValuePair(Of String, String)("txtMaterialCode", "TM-RICE"), "2", "3")
        ' No fields are posted, so the export depends on the search done just before on the same
        ' PageClient.
        page.PostBack("btnExportExcel", New Dictionary(Of String, String))
        Assert.Matches("^attachment; filename=StockCardMaterialPerDay_\d{12}\.xls$", page.Headers("Content-Disposition"))
        Assert.StartsWith("<table><tr><td align=""center""><b>Stock card of TM-RICE : Test Rice", page.Html)
        Assert.Contains("Report created ", page.Html)
        Assert.Contains("Fried rice", page.Html)
        Assert.Equal({6D, 5D, 0D, 2D, 1D, 8D}, Amounts(page.RowAfter("Total")))
    End Sub

    <Fact>
    Public Sub PageNumberListsEveryMaterialOfTheGroup()
        Dim page As New PageClient(2, 9001)
        ' Group 9121 (TMG Dry) is chosen in its own postback first. The page-number request then
        ' names inventories A and B as a comma-separated ID list.
        page.PostBack("ddlMaterialGroup", New Dictionary(Of String, String) From {{"ddlMaterialGroup", "9121"}})
        page.PostBack("", New Dictionary(Of String, String) From {{"ddlDisplay", "1"}, {"selInventoryID", "9111, 9112"}})
        Dim table As String = page.Text("responseText")
        ' Departments must appear in the order Rice then Flour, each followed by its material
        ' heading. Test Old Rice is flagged deleted, and Test Pork belongs to the other group.
        Assert.Matches("Group :TMG Dry.*Dept :TMD Rice.*<b>TM-RICE : Test Rice</b>.*Dept :TMD Flour.*<b>TM-FLOUR : Test Flour</b>", table)
        Assert.DoesNotContain("Test Old Rice", table)
        Assert.DoesNotContain("Test Pork", table)
    End Sub

    <Fact>
    Public Sub ModuleCountsOnlyTheChosenInventoriesAndLiveMaterials()
        Dim objDB As New CDBUtil
        Using objCnn As New MySqlConnection(TestData.ConnectionString)
            objCnn.Open()
            Dim columns As DataTable = StockCardModule.StockCardViewColumn(objDB, objCnn)
            Dim names As String = "", msg As String = ""
            ' Only inventory C and group 9121 are requested over 1 to 5 March. names and msg are
            ' filled in by the call, since they are asserted afterwards and reused by the later
            ' calls.
            Dim rows As DataTable = StockCardModule.StockcardViewDetailDisplayEachDayPerMaterial(objDB, objCnn, columns, "9113", New Date(data.LastYear, 3, 1), New Date(data.LastYear, 3, 5),
                                                                                                9121, -1, "", 0, 0, 0, 0, "", 2, names, msg)
            Assert.Equal("", msg)
            Assert.Equal("TInv C", names)
            ' Rows with DocumentDay 99 are the per-material summaries. C's only movement is the
            ' 100 rice received on 3 March, and flour has none there, so its end stock is 0.
            Dim summary = rows.Select("DocumentDay = 99")
            Assert.Equal({"TM-RICE", "TM-FLOUR"}, summary.Select(Function(r) CStr(r("MaterialCode"))))
            Assert.Equal({0D, 100D, 100D}, {summary(0)("BeginStock"), summary(0)("Receive"), summary(0)("EndStock")})
            Assert.Equal(0D, summary(1)("EndStock"))

            ' With only inventory A from 4 March, begin stock is 10 − 4 − 2 = 4. Row 2 is 4 March,
            ' with no sale. Row 3 is 5 March, where 3 moves out and leaves 1.
            rows = StockCardModule.StockcardViewDetailDisplayEachDayPerMaterial(objDB, objCnn, columns, "9111", New Date(data.LastYear, 3, 4), New Date(data.LastYear, 3, 5),
                                                                                -1, -1, "TM-RICE", 0, 0, 0, 0, "", 2, names, msg)
            Assert.Equal({4D, 0D, 4D}, {rows.Rows(2)("BeginStock"), rows.Rows(2)("Sale"), rows.Rows(2)("EndStock")})
            Assert.Equal({4D, 3D, 1D}, {rows.Rows(3)("BeginStock"), rows.Rows(3)("TransferOut"), rows.Rows(3)("EndStock")})

            ' An inventory list of "x" is expected to set msg rather than throw.
            StockCardModule.StockcardViewDetailDisplayEachDayPerMaterial(objDB, objCnn, columns, "x", Now, Now, -1, -1, "", 0, 0, 0, 0, "", 2, names, msg)
            Assert.NotEqual("", msg)
        End Using
    End Sub
End Class
