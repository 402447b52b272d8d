Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl

Namespace POSInventoryPOROModule

    ' A purchase or receive document; the stock card page only creates one.
    Public Class Document_Data
    End Class

    ' The document module of one staff member in one inventory.
    Public Class POSInventoryPOROModule
        Private objDB As CDBUtil
        Private objCnn As MySqlConnection
        Private staffID As Integer
        Private invID As Integer
        Private langID As Integer

        Public Sub New(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffID As Integer, ByVal invID As Integer, ByVal langID As Integer)
            Me.objDB = objDB
            Me.objCnn = objCnn
            Me.staffID = staffID
            Me.invID = invID
            Me.langID = langID
        End Sub
    End Class

End Namespace
