Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web

' Drives the served page as a browser does: GET it, then post the form back with its fields and the
' chosen values, keeping the session cookie.
Public Class PageClient
    Public Const Url As String = "http://127.0.0.1:8080/StockCardMaterialPerDay.aspx"
    Private ReadOnly cookies As New CookieContainer
    Private ReadOnly query As String
    Public Property Html As String = ""
    Public Property Headers As WebHeaderCollection

    Public Sub New(ByVal langID As Integer, ByVal staffRoleID As Integer)
        query = "?LangID=" & langID & "&StaffID=1&StaffRoleID=" & staffRoleID & "&InvenID=1"
        Send(Nothing)
    End Sub

    ' Posts the form as it stands, with the changes: "on" checks a box, Nothing leaves the field out (an unchecked box).
    Public Sub PostBack(ByVal eventTarget As String, ByVal changes As Dictionary(Of String, String))
        Dim fields As Dictionary(Of String, String) = FormFields()
        fields("__EVENTTARGET") = eventTarget
        For Each change In changes
            If change.Value Is Nothing Then fields.Remove(change.Key) Else fields(change.Key) = If(change.Value = "on", BoxValue(change.Key), change.Value)
        Next
        Send(String.Join("&", fields.Select(Function(f) HttpUtility.UrlEncode(f.Key) & "=" & HttpUtility.UrlEncode(f.Value))))
    End Sub

    Private Sub Send(ByVal body As String)
        Dim request As HttpWebRequest = CType(WebRequest.Create(Url & query), HttpWebRequest)
        request.CookieContainer = cookies
        If body IsNot Nothing Then
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(body)
            request.GetRequestStream().Write(bytes, 0, bytes.Length)
        End If
        Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
            Headers = response.Headers
            Using reader As New StreamReader(response.GetResponseStream(), Encoding.UTF8)
                Html = reader.ReadToEnd()
            End Using
        End Using
    End Sub

    ' The fields a browser posts: hidden and text inputs, checked boxes and each list's selected option.
    Private Function FormFields() As Dictionary(Of String, String)
        Dim fields As New Dictionary(Of String, String)
        For Each input As Match In Regex.Matches(Html, "<input ([^>]*)>")
            Dim name As String = Attr(input.Value, "name")
            Select Case Attr(input.Value, "type")
                Case "hidden", "text" : fields(name) = HttpUtility.HtmlDecode(Attr(input.Value, "value"))
                Case "checkbox" : If input.Value.Contains("checked=""checked""") Then fields(name) = BoxValue(name)
            End Select
        Next
        For Each list As Match In Regex.Matches(Html, "<select name=""([^""]+)""(.*?)</select>", RegexOptions.Singleline)
            Dim selected As Match = Regex.Match(list.Value, "<option selected=""selected"" value=""([^""]*)""")
            If Not selected.Success Then selected = Regex.Match(list.Value, "<option [^>]*value=""([^""]*)""")
            If selected.Success Then fields(list.Groups(1).Value) = HttpUtility.HtmlDecode(selected.Groups(1).Value)
        Next
        Return fields
    End Function

    Private Function BoxValue(ByVal name As String) As String
        Dim value As String = Attr(Regex.Match(Html, "<input [^>]*name=""" & Regex.Escape(name) & """[^>]*>").Value, "value")
        Return If(value = "", "on", value)
    End Function

    Private Shared Function Attr(ByVal tag As String, ByVal name As String) As String
        Return Regex.Match(tag, " " & name & "=""([^""]*)""").Groups(1).Value
    End Function

    ' The post name of the box labelled text in a CheckBoxList.
    Public Function BoxName(ByVal listID As String, ByVal text As String) As String
        Return Regex.Match(Html, "<input id=""" & listID & "_\d+""[^>]* name=""([^""]+)""[^>]*/><label for=""[^""]+"">" & Regex.Escape(text) & "</label>").Groups(1).Value
    End Function

    ' The labels of a CheckBoxList's boxes, with whether each is checked.
    Public Function Boxes(ByVal listID As String) As Dictionary(Of String, Boolean)
        Return Regex.Matches(Html, "<input id=""" & listID & "_\d+""([^>]*)/><label for=""[^""]+"">([^<]*)</label>").Cast(Of Match)() _
            .ToDictionary(Function(m) m.Groups(2).Value, Function(m) m.Groups(1).Value.Contains("checked=""checked"""))
    End Function

    ' The options of a DropDownList as (value, text), and its selected value.
    Public Function Options(ByVal listID As String) As List(Of KeyValuePair(Of String, String))
        Dim list As String = Regex.Match(Html, "<select name=""" & listID & """.*?</select>", RegexOptions.Singleline).Value
        Return Regex.Matches(list, "<option [^>]*value=""([^""]*)"">([^<]*)</option>").Cast(Of Match)() _
            .Select(Function(m) New KeyValuePair(Of String, String)(m.Groups(1).Value, HttpUtility.HtmlDecode(m.Groups(2).Value))).ToList()
    End Function

    Public Function Selected(ByVal listID As String) As String
        Dim list As String = Regex.Match(Html, "<select name=""" & listID & """.*?</select>", RegexOptions.Singleline).Value
        Return Regex.Match(list, "<option selected=""selected"" value=""([^""]*)""").Groups(1).Value
    End Function

    ' The inner text of the element with that id.
    Public Function Text(ByVal id As String) As String
        Return HttpUtility.HtmlDecode(Regex.Match(Html, "id=""" & id & """[^>]*>(.*?)</(span|button|div)>", RegexOptions.Singleline).Groups(1).Value)
    End Function

    ' The cells after the cell holding firstCell, up to the end of its row.
    Public Function RowAfter(ByVal firstCell As String) As List(Of String)
        Dim row As String = Regex.Match(Html, ">" & Regex.Escape(firstCell) & "</td>(.*?)</tr>").Groups(1).Value
        Return Regex.Matches(row, "<td[^>]*>(.*?)</td>").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToList()
    End Function
End Class
