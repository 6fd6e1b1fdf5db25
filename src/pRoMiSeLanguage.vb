Namespace pRoMiSeLanguage
    Public Class Language_Data
        Public Lang As String
    End Class
    Public Module pRoMiSeLanguage
        Public Function ListLangInfo(ByVal pageID As Integer, ByVal groupID As Integer, ByVal textID As Integer, ByVal langID As Integer, ByVal xmlPath As String) As List(Of Language_Data)
            Dim listLang As New List(Of Language_Data)
            ' The expression selects Text nodes for one page, group and language, for example
            ' /Language/Text[@PageID=3 and @GroupID=1 and @LangID=2].
            Dim strXPath As String = "/Language/Text[@PageID=" & pageID & " and @GroupID=" & groupID & " and @LangID=" & langID & "]"
            ' A textID of -1 keeps every text in the group; any other value adds a filter down to
            ' one TextID.
            If textID <> -1 Then
                strXPath = strXPath & "[@TextID=" & textID & "]"
            End If
            ' The XML file is loaded again on each call. Results keep document order, and each
            ' node's string value becomes one entry.
            For Each objNode As XPathNavigator In New XPathDocument(xmlPath).CreateNavigator().Select(strXPath)
                listLang.Add(New Language_Data With {.Lang = objNode.Value})
            Next
            Return listLang
        End Function
    End Module
End Namespace
