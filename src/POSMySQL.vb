Imports System.Configuration
Imports System.Globalization
Imports MySql.Data.MySqlClient

Namespace POSMySQL.POSControl

    ' Database access of the pages: the connection named "POSMySQL" in Web.config.
    Public Class CDBUtil

        Public Function EstablishConnection() As MySqlConnection
            Dim conn As New MySqlConnection(ConfigurationManager.ConnectionStrings("POSMySQL").ConnectionString)
            conn.Open()
            Return conn
        End Function

        Public Function List(ByVal sql As String, ByVal conn As MySqlConnection) As DataTable
            Using cmd As New MySqlCommand(sql, conn)
                Return Fill(cmd)
            End Using
        End Function

        ' Adds the IDs of a list such as "1, 3" to the command as parameters; returns their names for an IN (...).
        Friend Shared Function IdParameters(ByVal cmd As MySqlCommand, ByVal prefix As String, ByVal ids As String) As String
            Dim names As New List(Of String)
            For Each id As String In ids.Split(","c)
                names.Add("@" & prefix & names.Count)
                cmd.Parameters.AddWithValue(names.Last(), CInt(id.Trim()))
            Next
            Return String.Join(", ", names)
        End Function

        ' The rows of a command, whose values are parameters.
        Friend Shared Function Fill(ByVal cmd As MySqlCommand) As DataTable
            Dim dt As New DataTable
            Using adapter As New MySqlDataAdapter(cmd)
                adapter.Fill(dt)
            End Using
            Return dt
        End Function

    End Class

End Namespace

Namespace POSMySQL.GlobalFunctions

    ' The culture in which a page shows dates and numbers.
    Public Class FormatClass
        Public Property Culture As CultureInfo = New CultureInfo("en-US")
    End Class

    Public Class UtilityFunction
        ' Mono's th-TH culture has no month names.
        Private Shared ReadOnly ThaiMonths As String() = {"มกราคม", "กุมภาพันธ์", "มีนาคม", "เมษายน", "พฤษภาคม", "มิถุนายน",
                                                          "กรกฎาคม", "สิงหาคม", "กันยายน", "ตุลาคม", "พฤศจิกายน", "ธันวาคม", ""}

        ' th-TH (its calendar counts in the Buddhist era) for LangID 1, en-US otherwise.
        Public Sub FormatParam(ByVal formatObject As FormatClass, ByVal langID As Integer, ByVal objCnn As MySqlConnection)
            If langID = 1 Then
                Dim thai As New CultureInfo("th-TH")
                thai.DateTimeFormat.MonthNames = ThaiMonths
                thai.DateTimeFormat.MonthGenitiveNames = ThaiMonths
                formatObject.Culture = thai
            Else
                formatObject.Culture = New CultureInfo("en-US")
            End If
        End Sub

    End Class

    Public Class MyDateTime

        Public Function FormatDateTime(ByVal dateValue As Date, ByVal format As String, ByVal langId As Integer, ByVal objCnn As MySqlConnection) As String
            Dim formatObject As New FormatClass
            Dim utility As New UtilityFunction
            utility.FormatParam(formatObject, langId, objCnn)
            Return dateValue.ToString(format, formatObject.Culture)
        End Function

    End Class

End Namespace
