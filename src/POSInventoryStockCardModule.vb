Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl

Namespace POSInventoryStockCardModule

    ' A product that uses a material, and how much of it one product takes.
    Public Class ProductComponentDetail_Data
        Public Property ProductCode As String = ""
        Public Property ProductName As String = ""
        Public Property MaterialAmount As Decimal
        Public Property UnitName As String = ""
    End Class

    Public Class StockCardModule

        ' The columns of the stock card, in ColumnID order.
        Public Shared Function StockCardViewColumn(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection) As DataTable
            ' ORDER BY ColumnID sets both the order of the movement columns in the stock card
            ' table and the order in which a day's amounts are added to the balance.
            Return objDB.List("SELECT ColumnID, ColumnName, ColumnGroupName, GroupHeader, DocumentTypeID, MovementInStock FROM StockCardViewColumn ORDER BY ColumnID", objCnn)
        End Function

        ' The stock card of each material, day by day over the inventories of groupOfInvId ("1, 3"):
        ' a row for each group and dept, a row for each day and a summary row (DocumentDay 99) for each material.
        ' BeginStock is the balance before the day, EndStock the balance after it; a movement column holds the
        ' amounts of its DocumentTypeID that day, counted into the balance times its MovementInStock.
        ' option1 to option4, sessionId and optionDisplay are not used.
        Public Shared Function StockcardViewDetailDisplayEachDayPerMaterial(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal dtColList As DataTable, ByVal groupOfInvId As String,
                ByVal dateFrom As Date, ByVal dateTo As Date, ByVal materialGroupId As Integer, ByVal materialDeptId As Integer, ByVal materialCode As String,
                ByVal option1 As Integer, ByVal option2 As Integer, ByVal option3 As Integer, ByVal option4 As Integer, ByVal sessionId As String, ByVal optionDisplay As Integer,
                ByRef groupOfInvName As String, ByRef msgResult As String) As DataTable
            Dim result As New DataTable
            ' Fixed columns come first. Names ending in "ID" or starting with "Document" become
            ' Integer, so "MaterialGroupID" and "DocumentYear" are Integer while "UnitName" is
            ' String.
            For Each name As String In {"MaterialGroupID", "MaterialGroupName", "MaterialDeptID", "MaterialDeptName", "MaterialID", "MaterialCode", "MaterialName", "UnitName", "DocumentDay", "DocumentMonth", "DocumentYear"}
                result.Columns.Add(name, If(name.EndsWith("ID") OrElse name.StartsWith("Document"), GetType(Integer), GetType(String)))
            Next
            ' One Decimal column for each view column, named by ColumnName. These names must be
            ' unique and must not match a fixed column, or Columns.Add throws before the Try and
            ' msgResult is not set.
            For Each col As DataRow In dtColList.Rows
                result.Columns.Add(CStr(col("ColumnName")), GetType(Decimal))
            Next

            ' Any failure from here on puts its message in msgResult and returns the rows added so
            ' far.
            Try
                Using cmd As New MySqlCommand("", objCnn)
                    cmd.CommandText = "SELECT ProductLevelName FROM ProductLevel WHERE ProductLevelID IN (" & CDBUtil.IdParameters(cmd, "inv", groupOfInvId) & ") ORDER BY ProductLevelID"
                    ' The inventory names are joined in ProductLevelID order with ", ", for the
                    ' page's heading.
                    groupOfInvName = String.Join(", ", CDBUtil.Fill(cmd).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
                End Using

                ' The same filter text is used for the material list and for the movement
                ' subquery, so both cover the same materials.
                Dim materialFilter As String = " FROM Materials m JOIN MaterialDept md ON md.MaterialDeptID = m.MaterialDeptID " &
                                               "JOIN MaterialGroup mg ON mg.MaterialGroupID = md.MaterialGroupID WHERE m.Deleted = 0"
                ' A material code overrides the group and dept filters. A group or dept of -1, or
                ' below, leaves that filter out.
                If materialCode <> "" Then
                    materialFilter &= " AND m.MaterialCode = @code"
                Else
                    If materialGroupId > -1 Then materialFilter &= " AND md.MaterialGroupID = @group"
                    If materialDeptId > -1 Then materialFilter &= " AND m.MaterialDeptID = @dept"
                End If

                Dim materials As DataTable
                Using cmd As New MySqlCommand("SELECT mg.MaterialGroupID, mg.MaterialGroupName, md.MaterialDeptID, md.MaterialDeptName, m.MaterialID, m.MaterialCode, m.MaterialName, m.UnitName" &
                                              materialFilter & " ORDER BY md.MaterialGroupID, md.MaterialDeptID, m.MaterialName", objCnn)
                    ' AddMaterialFilter adds all three parameters, whichever placeholders the text
                    ' actually uses.
                    AddMaterialFilter(cmd, materialCode, materialGroupId, materialDeptId)
                    materials = CDBUtil.Fill(cmd)
                End Using

                ' The amounts of each material, document type and day up to dateTo.
                Dim movements As DataTable
                Using cmd As New MySqlCommand("", objCnn)
                    ' Sums the amounts for each material, document type and calendar day. There is
                    ' no lower date bound because the rows before dateFrom build the opening
                    ' balance.
                    cmd.CommandText = "SELECT dd.MaterialID, d.DocumentTypeID, DATE(d.DocumentDate) AS DocDay, SUM(dd.MaterialAmount) AS Amount" &
                                      " FROM Document d JOIN DocDetail dd ON dd.DocumentID = d.DocumentID" &
                                      " WHERE d.ProductLevelID IN (" & CDBUtil.IdParameters(cmd, "inv", groupOfInvId) & ") AND d.DocumentDate < @dayAfterTo" &
                                      " AND dd.MaterialID IN (SELECT m.MaterialID" & materialFilter & ")" &
                                      " GROUP BY dd.MaterialID, d.DocumentTypeID, DATE(d.DocumentDate)"
                    AddMaterialFilter(cmd, materialCode, materialGroupId, materialDeptId)
                    ' The bound is the start of the day after dateTo, used with <, so a document
                    ' at any time on dateTo is still counted.
                    cmd.Parameters.AddWithValue("@dayAfterTo", dateTo.Date.AddDays(1))
                    movements = CDBUtil.Fill(cmd)
                End Using

                ' A lookup returns an empty sequence for a material with no movements, so such a
                ' material still gets its day rows with zero amounts.
                Dim movementsOfMaterial As ILookup(Of Integer, DataRow) = movements.Rows.Cast(Of DataRow)().ToLookup(Function(r) CInt(r("MaterialID")))
                ' Materials arrive ordered by group and then dept, so a changed ID marks a new
                ' section. Resetting lastDept at a new group makes the dept header repeat under
                ' each group.
                Dim lastGroup As Integer = -1
                Dim lastDept As Integer = -1
                For Each material As DataRow In materials.Rows
                    If CInt(material("MaterialGroupID")) <> lastGroup Then
                        lastGroup = CInt(material("MaterialGroupID"))
                        lastDept = -1
                        ' Group header row: dept -1, material -1, day 0, and every amount 0.
                        AddRow(result, dtColList, material, -1, -1, 0, Nothing)
                    End If
                    If CInt(material("MaterialDeptID")) <> lastDept Then
                        lastDept = CInt(material("MaterialDeptID"))
                        AddRow(result, dtColList, material, lastDept, -1, 0, Nothing)
                    End If
                    ' Dates are cut to .Date so a time part cannot shift the day loop or the
                    ' opening-balance split.
                    AddMaterialDays(result, dtColList, material, movementsOfMaterial(CInt(material("MaterialID"))), dateFrom.Date, dateTo.Date)
                Next
            Catch ex As Exception
                msgResult = ex.Message
            End Try
            Return result
        End Function

        ' The not-deleted products whose components use the material of materialCode, by product code.
        Public Shared Sub ListProductDataUseSelectedMaterial(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal groupOfInvId As String, ByVal materialCode As String,
                ByVal dateFrom As Date, ByVal dateTo As Date, ByVal sessionId As String, ByVal optionDisplay As Integer, ByVal productList As List(Of ProductComponentDetail_Data), ByRef msgResult As String)
            ' An empty code returns at once, leaving productList and msgResult as they were.
            If materialCode = "" Then Exit Sub
            Try
                ' The rows depend only on materialCode. They come from every not-deleted product
                ' whose components include that material, whatever the inventories or dates.
                Using cmd As New MySqlCommand("SELECT p.ProductCode, p.ProductName, pc.MaterialAmount, m.UnitName FROM ProductComponent pc" &
                                              " JOIN Products p ON p.ProductID = pc.ProductID JOIN Materials m ON m.MaterialID = pc.MaterialID" &
                                              " WHERE p.Deleted = 0 AND m.MaterialCode = @code ORDER BY p.ProductCode", objCnn)
                    cmd.Parameters.AddWithValue("@code", materialCode)
                    For Each row As DataRow In CDBUtil.Fill(cmd).Rows
                        ' Appends to the caller's list without clearing it, so earlier items stay.
                        productList.Add(New ProductComponentDetail_Data With {.ProductCode = CStr(row("ProductCode")), .ProductName = CStr(row("ProductName")),
                                                                              .MaterialAmount = CDec(row("MaterialAmount")), .UnitName = CStr(row("UnitName"))})
                    Next
                End Using
            Catch ex As Exception
                msgResult = ex.Message
            End Try
        End Sub

        ' One row a day from dateFrom to dateTo, then the summary row of the period.
        Private Shared Sub AddMaterialDays(ByVal result As DataTable, ByVal dtColList As DataTable, ByVal material As DataRow, ByVal movements As IEnumerable(Of DataRow), ByVal dateFrom As Date, ByVal dateTo As Date)
            Dim materialID As Integer = CInt(material("MaterialID"))
            ' The balance brought forward from before dateFrom, and the amount of each later day and document type.
            Dim balance As Decimal = 0
            Dim byDayAndType As New Dictionary(Of (Date, Integer), Decimal)
            For Each movement As DataRow In movements
                ' Movements before dateFrom are folded into the opening balance through Sign. For
                ' example, amount 5 of a type whose MovementInStock is -1 lowers the balance by 5.
                If CDate(movement("DocDay")) < dateFrom Then
                    balance += CDec(movement("Amount")) * Sign(dtColList, movement("DocumentTypeID"))
                Else
                    ' The query groups by material, type and day, so each (day, type) key occurs
                    ' once here.
                    byDayAndType((CDate(movement("DocDay")), CInt(movement("DocumentTypeID")))) = CDec(movement("Amount"))
                End If
            Next
            ' The summary starts with the period's opening balance, gathers each movement column's
            ' total, and finally gets the closing balance.
            Dim summary As New Dictionary(Of String, Decimal) From {{"BeginStock", balance}}

            Dim day As Date = dateFrom
            While day <= dateTo
                Dim amounts As New Dictionary(Of String, Decimal) From {{"BeginStock", balance}}
                For Each col As DataRow In dtColList.Rows
                    ' A column with no DocumentTypeID holds no movement. It is filled only by the
                    ' BeginStock and EndStock keys set here, matched by ColumnName.
                    If IsDBNull(col("DocumentTypeID")) Then Continue For
                    Dim name As String = CStr(col("ColumnName"))
                    Dim amount As Decimal = 0
                    ' A day with no document of this type leaves amount at 0.
                    byDayAndType.TryGetValue((day, CInt(col("DocumentTypeID"))), amount)
                    Dim total As Decimal = 0
                    summary.TryGetValue(name, total)
                    summary(name) = total + amount
                    amounts(name) = amount
                    ' Example: balance 10, then 4 in a column with MovementInStock 1 and 3 in one
                    ' with -1, gives an EndStock of 11. If two columns shared a DocumentTypeID,
                    ' the amount would be applied twice.
                    balance += amount * CDec(col("MovementInStock"))
                Next
                amounts("EndStock") = balance
                ' Day rows carry the day, month and year. Header and summary rows keep month and
                ' year at 0.
                AddRow(result, dtColList, material, CInt(material("MaterialDeptID")), materialID, day.Day, amounts, day.Month, day.Year)
                day = day.AddDays(1)
            End While

            summary("EndStock") = balance
            ' The summary row is marked by DocumentDay 99. Its BeginStock is the opening balance
            ' and its EndStock the balance after dateTo.
            AddRow(result, dtColList, material, CInt(material("MaterialDeptID")), materialID, 99, summary)
        End Sub

        ' The MovementInStock of the column of a document type, 0 for a type that has no column.
        Private Shared Function Sign(ByVal dtColList As DataTable, ByVal documentTypeID As Object) As Decimal
            For Each col As DataRow In dtColList.Rows
                ' The first column with a matching type decides the factor.
                If Not IsDBNull(col("DocumentTypeID")) AndAlso CInt(col("DocumentTypeID")) = CInt(documentTypeID) Then Return CDec(col("MovementInStock"))
            Next
            ' A type with no column adds nothing to the opening balance, just as the day loop
            ' never reads it.
            Return 0
        End Function

        ''' <summary>
        ''' An ID of -1 blanks the names below it, for header rows. amounts Nothing writes 0 into
        ''' every view column.
        ''' </summary>
        Private Shared Sub AddRow(ByVal result As DataTable, ByVal dtColList As DataTable, ByVal material As DataRow, ByVal deptID As Integer, ByVal materialID As Integer,
                                  ByVal documentDay As Integer, ByVal amounts As Dictionary(Of String, Decimal), Optional ByVal documentMonth As Integer = 0, Optional ByVal documentYear As Integer = 0)
            Dim row As DataRow = result.NewRow()
            row("MaterialGroupID") = material("MaterialGroupID")
            row("MaterialGroupName") = material("MaterialGroupName")
            row("MaterialDeptID") = deptID
            row("MaterialDeptName") = If(deptID = -1, "", material("MaterialDeptName"))
            row("MaterialID") = materialID
            row("MaterialCode") = If(materialID = -1, "", material("MaterialCode"))
            row("MaterialName") = If(materialID = -1, "", material("MaterialName"))
            row("UnitName") = If(materialID = -1, "", material("UnitName"))
            row("DocumentDay") = documentDay
            row("DocumentMonth") = documentMonth
            row("DocumentYear") = documentYear
            For Each col As DataRow In dtColList.Rows
                Dim amount As Decimal = 0
                ' Keys that match no ColumnName are ignored, and columns with no key get 0.
                If amounts IsNot Nothing Then amounts.TryGetValue(CStr(col("ColumnName")), amount)
                row(CStr(col("ColumnName"))) = amount
            Next
            result.Rows.Add(row)
        End Sub

        Private Shared Sub AddMaterialFilter(ByVal cmd As MySqlCommand, ByVal materialCode As String, ByVal materialGroupId As Integer, ByVal materialDeptId As Integer)
            ' Adds all three parameters even when the filter names only some of them or none.
            cmd.Parameters.AddWithValue("@code", materialCode)
            cmd.Parameters.AddWithValue("@group", materialGroupId)
            cmd.Parameters.AddWithValue("@dept", materialDeptId)
        End Sub

    End Class

End Namespace
