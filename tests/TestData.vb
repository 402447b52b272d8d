Imports MySql.Data.MySqlClient

' Puts a test's rows into the page's database and removes them after. All IDs are 9000 and up.
Public Class TestData
    Implements IDisposable
    Public Const ConnectionString As String = "Server=127.0.0.1;Port=3306;Database=stockcard;Uid=stockcard;Pwd=stockcard;CharSet=utf8mb4;SslMode=None"
    ''' <summary>
    ''' Tables and Keys are parallel arrays that Dispose pairs by index, so an entry must be added
    ''' to both together. ProductComponent and DocDetail are cleared by their parent IDs.
    ''' </summary>
    Private Shared ReadOnly Tables As String() = {"MaterialGroup", "MaterialDept", "Materials", "InventoryGroup", "ProductLevel", "StaffRoleInventory", "Products", "ProductComponent", "Document", "DocDetail"}
    Private Shared ReadOnly Keys As String() = {"MaterialGroupID", "MaterialDeptID", "MaterialID", "InventoryGroupID", "ProductLevelID", "StaffRoleID", "ProductID", "ProductID", "DocumentID", "DocumentID"}
    ''' <summary>
    ''' This value is fixed once per instance and is shared by the seeded document dates and the
    ''' tests' expected dates, so both always name the same year.
    ''' </summary>
    Public ReadOnly LastYear As Integer = Now.Year - 1

    Public Sub New()
        ' Deleting first clears rows left by a run that ended before Dispose, so the inserts below
        ' do not meet duplicate keys.
        Dispose()
        ' A last column of 1 marks rows the tests expect to stay hidden. The expected figures in
        ' StockCardTests read Document's third column as 1 receive, 2 transfer out, 3 sale and 4
        ' waste. Document 9168 lies before every search start, so it only lowers begin stock.
        Execute("INSERT INTO MaterialGroup VALUES (9121, 'TMG Dry', 0), (9122, 'TMG Fresh', 0), (9123, 'TMG Gone', 1);" &
                "INSERT INTO MaterialDept VALUES (9131, 9121, 'TMD Rice', 0), (9132, 9121, 'TMD Flour', 0), (9133, 9122, 'TMD Meat', 0), (9134, 9122, 'TMD Gone', 1);" &
                "INSERT INTO Materials VALUES (9141, 9131, 'TM-RICE', 'Test Rice', 'kg', 0), (9142, 9132, 'TM-FLOUR', 'Test Flour', 'bag', 0)," &
                " (9143, 9133, 'TM-PORK', 'Test Pork', 'kg', 0), (9144, 9131, 'TM-OLD', 'Test Old Rice', 'kg', 1);" &
                "INSERT INTO InventoryGroup VALUES (9101, 'TG Kitchen'), (9102, 'TG Bar'), (9103, 'TG Cellar');" &
                "INSERT INTO ProductLevel VALUES (9111, 'TInv A', 9101, 0), (9112, 'TInv B', 9101, 0), (9113, 'TInv C', 9102, 0), (9114, 'TInv Gone', 9102, 1)," &
                " (9115, 'TInv Other', 9103, 0), (9116, 'TInv Gone Too', 9103, 1);" &
                "INSERT INTO StaffRoleInventory VALUES (9001, 9111), (9001, 9112), (9001, 9113), (9001, 9114), (9001, 9116), (9002, 9111), (9002, 9115);" &
                "INSERT INTO Products VALUES (9151, 'TP-1', 'Fried rice', 0), (9152, 'TP-2', 'Old dish', 1), (9153, 'TP-3', 'Bread', 0);" &
                "INSERT INTO ProductComponent VALUES (9151, 9141, 0.25), (9152, 9141, 1), (9153, 9142, 0.5);" &
                "INSERT INTO Document VALUES" &
                $" (9161, 9111, 1, '{LastYear}-03-01 09:00'), (9162, 9112, 1, '{LastYear}-03-02 10:00'), (9163, 9111, 3, '{LastYear}-03-03 11:00')," &
                $" (9164, 9112, 4, '{LastYear}-03-03 12:00'), (9165, 9113, 1, '{LastYear}-03-03 13:00'), (9166, 9111, 1, '{LastYear}-03-03 14:00')," &
                $" (9167, 9111, 2, '{LastYear}-03-05 15:00'), (9168, 9111, 2, '{LastYear}-02-20 15:00');" &
                "INSERT INTO DocDetail VALUES (9161, 9141, 10), (9162, 9141, 5), (9163, 9141, 2), (9164, 9141, 1), (9165, 9141, 100), (9166, 9142, 50)," &
                " (9167, 9141, 3), (9168, 9141, 4), (9161, 9144, 7);")
    End Sub

    ''' <summary>
    ''' Each call opens and closes its own connection and sends the whole semicolon-joined text as
    ''' one command.
    ''' </summary>
    Public Shared Sub Execute(ByVal sql As String)
        Using conn As New MySqlConnection(ConnectionString)
            conn.Open()
            Using cmd As New MySqlCommand(sql, conn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Every seeded ID, including staff roles 9001 and 9002, is 9000 or above, so rows below
        ' that are never deleted.
        Execute(String.Join(";", Tables.Select(Function(t, i) $"DELETE FROM {t} WHERE {Keys(i)} >= 9000")))
    End Sub
End Class
