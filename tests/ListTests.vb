Imports System.Text.RegularExpressions
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The page's lists: materials, inventories and the texts of its language.
Public Class ListTests
    Implements IDisposable
    ''' <summary>
    ''' xUnit makes a new instance of the class for each test, so each test gets its own TestData,
    ''' disposed by Dispose afterwards.
    ''' </summary>
    Private ReadOnly data As New TestData

    Public Sub Dispose() Implements IDisposable.Dispose
        data.Dispose()
    End Sub

    ''' <summary>
    ''' Keeps only each option's text, since Options returns (value, text) pairs.
    ''' </summary>
    Private Shared Function Texts(ByVal options As List(Of KeyValuePair(Of String, String))) As List(Of String)
        Return options.Select(Function(o) o.Value).ToList()
    End Function

    <Fact>
    Public Sub OpenPageListsMaterials()
        ' LangID 2 renders English, as the theory rows below show, for role 9001.
        Dim page As New PageClient(2, 9001)
        Dim groups = Texts(page.Options("ddlMaterialGroup"))
        Assert.Equal("-- All --", groups(0))
        Assert.Contains("TMG Dry", groups)
        Assert.Contains("TMG Fresh", groups)
        Assert.DoesNotContain("TMG Gone", groups)
        Dim depts = Texts(page.Options("ddlMaterialDept"))
        Assert.Equal("-- All --", depts(0))
        Assert.Contains("TMD Rice", depts)
        Assert.Contains("TMD Meat", depts)
        Assert.DoesNotContain("TMD Gone", depts)
        Dim materials = page.Options("ddlMaterial")
        ' The first option is a placeholder, not a material.
        Assert.Equal("-- Please Select Material --", materials(0).Value)
        Assert.Contains(New KeyValuePair(Of String, String)("TM-RICE", "Test Rice"), materials)
        Assert.Contains(New KeyValuePair(Of String, String)("TM-PORK", "Test Pork"), materials)
        Assert.DoesNotContain("Test Old Rice", Texts(materials))
        Assert.Contains("<th nowrap=""nowrap"" style=""width:15%;"">Material code</th>", page.Text("responseText"))
        ' Before any search the table has headers but an empty body.
        Assert.Contains("<tbody></tbody>", page.Text("responseText"))
    End Sub

    <Fact>
    Public Sub NarrowMaterialsByGroupThenDept()
        Dim page As New PageClient(2, 9001)
        ' Choosing group 9121 narrows both the dept list and the material list to that group.
        page.PostBack("ddlMaterialGroup", New Dictionary(Of String, String) From {{"ddlMaterialGroup", "9121"}})
        Assert.Equal({"-- All --", "TMD Rice", "TMD Flour"}, Texts(page.Options("ddlMaterialDept")))
        Assert.Equal({"-- Please Select Material --", "Test Rice", "Test Flour"}, Texts(page.Options("ddlMaterial")))

        ' Choosing dept 9132 then narrows materials to that dept alone.
        page.PostBack("ddlMaterialDept", New Dictionary(Of String, String) From {{"ddlMaterialDept", "9132"}})
        Assert.Equal({"-- Please Select Material --", "Test Flour"}, Texts(page.Options("ddlMaterial")))
    End Sub

    <Theory>
    <InlineData(2, "Search", "Inventory group", "Material code", "December")>
    <InlineData(1, "ค้นหา", "กลุ่มคลัง", "รหัสวัตถุดิบ", "ธันวาคม")>
    Public Sub OpenPageInLanguageListsRoleInventories(ByVal langID As Integer, ByVal search As String, ByVal inventoryGroup As String, ByVal materialCode As String, ByVal december As String)
        Dim page As New PageClient(langID, 9001)
        Assert.Equal(search, page.Text("btnSearch"))
        Assert.Equal(inventoryGroup, page.Text("lblInventoryGroup"))
        Assert.Equal(materialCode, page.Text("lh1"))
        Assert.Equal(december, page.Options("RdoDocs_DdlMonth")(11).Value)
        ' The document range defaults to the first of this month, and the due range defaults to
        ' today.
        Assert.Equal({"1", CStr(Now.Month), CStr(Now.Year)}, {page.Selected("RdoDocs_DdlDay"), page.Selected("RdoDocs_DdlMonth"), page.Selected("RdoDocs_DdlYear")})
        Assert.Equal({CStr(Now.Day), CStr(Now.Month), CStr(Now.Year)}, {page.Selected("RdoDues_DdlDay"), page.Selected("RdoDues_DdlMonth"), page.Selected("RdoDues_DdlYear")})
        ' Assert.Equal on sequences compares order, so the lists must follow ID order.
        Assert.Equal({"TG Kitchen", "TG Bar"}, page.Boxes("chkbInventoryGroup").Keys)
        Assert.Equal({"TInv A", "TInv B", "TInv C"}, page.Boxes("chkbInventory").Keys)
        ' No inventory is checked when the page first opens.
        Assert.DoesNotContain(True, page.Boxes("chkbInventory").Values)
    End Sub

    <Fact>
    Public Sub NarrowInventoriesByGroup()
        Dim page As New PageClient(2, 9001)
        ' Checking Kitchen while A, B and C are checked is expected to keep only A and B, the
        ' inventories shown for that group.
        page.PostBack(page.BoxName("chkbInventoryGroup", "TG Kitchen"), New Dictionary(Of String, String) From {
            {page.BoxName("chkbInventoryGroup", "TG Kitchen"), "on"}, {page.BoxName("chkbInventory", "TInv A"), "on"},
            {page.BoxName("chkbInventory", "TInv B"), "on"}, {page.BoxName("chkbInventory", "TInv C"), "on"}})
        Assert.Equal(New Dictionary(Of String, Boolean) From {{"TInv A", True}, {"TInv B", True}}, page.Boxes("chkbInventory"))
        ' The select-all box is checked when every listed inventory is checked.
        Assert.Contains("checked=""checked""", Regex.Match(page.Html, "<input id=""chkSelectAllInventory""[^>]*>").Value)

        ' Adding Bar brings C back unchecked, so select-all is cleared.
        page.PostBack(page.BoxName("chkbInventoryGroup", "TG Bar"), New Dictionary(Of String, String) From {{page.BoxName("chkbInventoryGroup", "TG Bar"), "on"}})
        Assert.Equal(New Dictionary(Of String, Boolean) From {{"TInv A", True}, {"TInv B", True}, {"TInv C", False}}, page.Boxes("chkbInventory"))
        Assert.DoesNotContain("checked=""checked""", Regex.Match(page.Html, "<input id=""chkSelectAllInventory""[^>]*>").Value)

        ' Nothing leaves a box out of the post, so both groups are unchecked and the inventory
        ' list is expected to disappear.
        page.PostBack(page.BoxName("chkbInventoryGroup", "TG Bar"), New Dictionary(Of String, String) From {
            {page.BoxName("chkbInventoryGroup", "TG Kitchen"), Nothing}, {page.BoxName("chkbInventoryGroup", "TG Bar"), Nothing}})
        Assert.Empty(page.Boxes("chkbInventory"))
        Assert.DoesNotContain("id=""chkbInventory""", page.Html)
    End Sub
End Class
