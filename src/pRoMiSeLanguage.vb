Imports System.Xml

Namespace pRoMiSeLanguage

    Public Class Language_Data
        Public Property Lang As String = ""
    End Class

    Public Class pRoMiSeLanguage

        ' The texts of one page and section in one language, read from the XML file at langPath:
        ' <Page ID><Section ID><Text ID><Lang ID>text</Lang>. A text's ID is its position in the list;
        ' textID -1 gives all texts of the section, any other ID only that text, at its position.
        Public Shared Function ListLangInfo(ByVal pageID As Integer, ByVal sectionID As Integer, ByVal textID As Integer, ByVal langID As Integer, ByVal langPath As String) As List(Of Language_Data)
            Dim result As New List(Of Language_Data)
            Dim doc As New XmlDocument
            doc.Load(langPath)
            For Each textNode As XmlElement In doc.SelectNodes("/Languages/Page[@ID='" & pageID & "']/Section[@ID='" & sectionID & "']/Text")
                Dim id As Integer = CInt(textNode.GetAttribute("ID"))
                If textID = -1 OrElse id = textID Then
                    While result.Count <= id
                        result.Add(New Language_Data)
                    End While
                    Dim langNode As XmlNode = textNode.SelectSingleNode("Lang[@ID='" & langID & "']")
                    If langNode IsNot Nothing Then result(id).Lang = langNode.InnerText
                End If
            Next
            Return result
        End Function

    End Class

End Namespace
