Imports MySql.Data.MySqlClient
Imports POSMySQL.GlobalFunctions
Imports POSMySQL.POSControl

Namespace ClsWebInventory

    ' An inventory (ProductLevel), or an inventory group in the same two fields.
    Public Class Shop_Data
        Public Property ProductLevelID As Integer
        Public Property ProductLevelName As String = ""
    End Class

    ''' <summary>
    ''' StaffInfo fills this in place: it writes both names into the instance the caller passes and
    ''' never replaces it.
    ''' </summary>
    Public Class Staff_Data
        Public Property StaffFirstName As String = ""
        Public Property StaffLastName As String = ""
    End Class

    ''' <summary>
    ''' One option of a date picker. Value is the number the list posts back, and Text is the label
    ''' shown for it.
    ''' </summary>
    Public Class DropDownListDate_Data
        Public Property Text As String = ""
        Public Property Value As Integer
    End Class

    ' The shop's settings; the stock card page keeps them and reads none.
    Public Class PropertyValue_Data
    End Class

    Public Class Shops

        ' The inventory groups holding at least one not-deleted inventory that the role may use.
        Public Shared Function GetInventoryGroupFromMasterShopForStock(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffRoleID As Integer) As List(Of Shop_Data)
            ' DISTINCT is needed because the joins yield one row for each usable inventory of a
            ' group. A group with two inventories granted to the role would otherwise be listed
            ' twice. The ID must stay the first column and the name the second, because ListShops
            ' reads them by position.
            Using cmd As New MySqlCommand("SELECT DISTINCT g.InventoryGroupID, g.InventoryGroupName FROM InventoryGroup g " &
                                          "JOIN ProductLevel p ON p.InventoryGroupID = g.InventoryGroupID " &
                                          "JOIN StaffRoleInventory r ON r.ProductLevelID = p.ProductLevelID " &
                                          "WHERE p.Deleted = 0 AND r.StaffRoleID = @role ORDER BY g.InventoryGroupID", objCnn)
                ' ListShops adds @role and runs the reader, so the group's ID ends up in
                ' ProductLevelID.
                Return ListShops(cmd, staffRoleID)
            End Using
        End Function

        ' The role's not-deleted inventories in the groups of selInvGroupID ("1, 3"; "-1" matches none).
        Public Shared Function GetInventoryFromMasterShopForStock(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffRoleID As Integer, ByVal selInvGroupID As String) As List(Of Shop_Data)
            ' IdParameters turns each comma-separated entry of selInvGroupID into its own
            ' parameter. An entry that CInt cannot convert, such as an empty string, throws here,
            ' and nothing in this chain catches it.
            Return ListInventories(objCnn, staffRoleID, selInvGroupID)
        End Function

        ' All the role's inventories, and the first one's ID ("" when there is none).
        Public Shared Sub InventoryDefault(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffRoleID As Integer, ByRef listData As List(Of Shop_Data), ByRef shopId As String)
            ' Passing Nothing drops the group clause entirely, so every not-deleted inventory
            ' granted to the role is returned.
            listData = ListInventories(objCnn, staffRoleID, Nothing)
            ' ListInventories orders by ProductLevelID, so the default is the lowest ID. For
            ' example, inventories 7 and 4 give "4".
            shopId = If(listData.Count > 0, CStr(listData(0).ProductLevelID), "")
        End Sub

        Public Shared Function GetPropertyValue(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection) As PropertyValue_Data
            ' Runs no query and returns a new empty instance on each call.
            Return New PropertyValue_Data
        End Function

        ' The role's not-deleted inventories, in the groups of groupIDs unless it is Nothing.
        Private Shared Function ListInventories(ByVal objCnn As MySqlConnection, ByVal staffRoleID As Integer, ByVal groupIDs As String) As List(Of Shop_Data)
            ' The command is created with empty text first because IdParameters must add its
            ' parameters to this same command while the text is being built.
            Using cmd As New MySqlCommand("", objCnn)
                ' For example, groupIDs "1, 3" appends " AND p.InventoryGroupID IN (@g0, @g1)"
                ' before the ORDER BY.
                cmd.CommandText = "SELECT p.ProductLevelID, p.ProductLevelName FROM ProductLevel p " &
                                  "JOIN StaffRoleInventory r ON r.ProductLevelID = p.ProductLevelID WHERE p.Deleted = 0 AND r.StaffRoleID = @role" &
                                  If(groupIDs Is Nothing, "", " AND p.InventoryGroupID IN (" & CDBUtil.IdParameters(cmd, "g", groupIDs) & ")") &
                                  " ORDER BY p.ProductLevelID"
                ' The text already names @role, and ListShops binds it before executing.
                Return ListShops(cmd, staffRoleID)
            End Using
        End Function

        Private Shared Function ListShops(ByVal cmd As MySqlCommand, ByVal staffRoleID As Integer) As List(Of Shop_Data)
            Dim result As New List(Of Shop_Data)
            cmd.Parameters.AddWithValue("@role", staffRoleID)
            Using reader As MySqlDataReader = cmd.ExecuteReader()
                While reader.Read()
                    ' Columns are read by ordinal 0 and 1, not by name, which is why the group
                    ' query can reuse this.
                    result.Add(New Shop_Data With {.ProductLevelID = reader.GetInt32(0), .ProductLevelName = reader.GetString(1)})
                End While
            End Using
            Return result
        End Function

        ' The lists of the date pickers: Value is the Gregorian number, Text is Thai for LangID 1, else English.
        Public Class DropDownListDate

            ' This year and the yearsBack years before it; Thai texts count in the Buddhist era.
            Public Shared Function Year(ByVal langID As Integer, ByVal yearsBack As Integer) As List(Of DropDownListDate_Data)
                Dim result As New List(Of DropDownListDate_Data)
                ' Counts down so the current year is first. yearsBack 2 gives three entries, and a
                ' negative yearsBack gives an empty list. For LangID 1, year y is shown as y + 543
                ' while Value stays y.
                For y As Integer = Now.Year To Now.Year - yearsBack Step -1
                    result.Add(New DropDownListDate_Data With {.Value = y, .Text = CStr(If(langID = 1, y + 543, y))})
                Next
                Return result
            End Function

            Public Shared Function Month(ByVal langID As Integer) As List(Of DropDownListDate_Data)
                Dim result As New List(Of DropDownListDate_Data)
                Dim formatObject As New FormatClass
                Dim utility As New UtilityFunction
                ' FormatParam sets th-TH with its own Thai month names for LangID 1 and en-US
                ' otherwise. That culture decides the Text below.
                utility.FormatParam(formatObject, langID, Nothing)
                For m As Integer = 1 To 12
                    ' GetMonthName takes 1 to 12, so Value 12 carries the twelfth month's name,
                    ' e.g. "December" in English.
                    result.Add(New DropDownListDate_Data With {.Value = m, .Text = formatObject.Culture.DateTimeFormat.GetMonthName(m)})
                Next
                Return result
            End Function

            Public Shared Function Day(ByVal langID As Integer) As List(Of DropDownListDate_Data)
                Dim result As New List(Of DropDownListDate_Data)
                ' Always 31 entries, whatever the month, so a day such as 31 can be offered for a
                ' shorter month. Text is the plain number in every language.
                For d As Integer = 1 To 31
                    result.Add(New DropDownListDate_Data With {.Value = d, .Text = CStr(d)})
                Next
                Return result
            End Function

        End Class

    End Class

    Public Class Staffs

        Public Shared Function StaffInfo(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffId As Integer, ByRef dataStaff As Staff_Data, ByRef errMsg As String) As Boolean
            ' Reads the first matching row only, so the StaffID is expected to be unique.
            Using cmd As New MySqlCommand("SELECT StaffFirstName, StaffLastName FROM Staffs WHERE StaffID = @staff", objCnn)
                cmd.Parameters.AddWithValue("@staff", staffId)
                Using reader As MySqlDataReader = cmd.ExecuteReader()
                    If Not reader.Read() Then
                        ' On a missing staff member, returns False and leaves dataStaff untouched.
                        errMsg = "Staff " & staffId & " not found"
                        Return False
                    End If
                    dataStaff.StaffFirstName = reader.GetString(0)
                    dataStaff.StaffLastName = reader.GetString(1)
                End Using
            End Using
            Return True
        End Function

    End Class

    Public Class InventoryUtil

        ''' <summary>
        ''' Falls back to defaultText for a Nothing list, an index out of range, or an empty text.
        ''' ListLangInfo pads missing positions with empty entries, so a gap also gives the default.
        ''' For example, a list of three with index 5 returns defaultText.
        ''' </summary>
        Public Shared Function GetLangText(ByVal listLangData As List(Of pRoMiSeLanguage.Language_Data), ByVal index As Integer, ByVal defaultText As String) As String
            If listLangData Is Nothing OrElse index < 0 OrElse index >= listLangData.Count OrElse listLangData(index).Lang = "" Then
                Return defaultText
            End If
            Return listLangData(index).Lang
        End Function

    End Class

End Namespace
