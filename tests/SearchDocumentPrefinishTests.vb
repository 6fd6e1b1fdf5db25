''' <summary>
''' Runs the SearchDocumentPrefinish page over HTTP on a live site, at SITE_URL or a local default,
''' and checks its HTML against seeded documents such as PF-0061 to RO-0065. The helpers imitate a
''' form postback in layers. GetPage fetches the HTML. PostBack copies the hidden fields and each
''' list's selected option, then applies the given overrides. Search adds the search button as the
''' event target. Assertions read the markup with regular expressions, so they depend on exact
''' attribute order and spacing.
''' </summary>
Public Class SearchDocumentPrefinishTests
    Private Const StartPage As String = "SearchDocumentPrefinish.aspx?LangID=2&StaffID=1&StaffRoleID=1&requestFormID=PrefinishDocument&documentTypeID=12&InvenID=1"
    ''' <summary>
    ''' Redirects are not followed, so a test can inspect the 302 status and its Location header
    ''' directly.
    ''' </summary>
    Private Shared ReadOnly client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False}) With {.BaseAddress = New Uri(If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8080/"))}

    Private Shared Function GetPage(ByVal query As String) As String
        Return client.GetStringAsync(query).Result
    End Function

    Private Shared Function SelectList(ByVal html As String, ByVal name As String) As String
        ' The lazy match stops at the first closing tag, so it captures exactly one list. It
        ' returns an empty string when no list has that name.
        Return Regex.Match(html, "<select name=""" & name & """[\s\S]*?</select>").Value
    End Function

    Private Shared Function SelectedValue(ByVal html As String, ByVal name As String) As String
        ' Returns an empty string when no option carries selected="selected".
        Dim selectedOption As String = Regex.Match(SelectList(html, name), "<option[^>]*selected=""selected""[^>]*>").Value
        Return Regex.Match(selectedOption, "value=""([^""]*)""").Groups(1).Value
    End Function

    Private Shared Function PostBack(ByVal query As String, ByVal html As String, ByVal ParamArray fields() As String) As HttpResponseMessage
        Dim formFields As New Dictionary(Of String, String)
        ' This pattern expects the attributes in type, name, id, value order. Values are
        ' HTML-decoded because the page encodes them inside attributes.
        For Each m As Match In Regex.Matches(html, "<input type=""hidden"" name=""(\w+)"" id=""\w+"" value=""([^""]*)""")
            formFields(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        For Each m As Match In Regex.Matches(html, "<select name=""(\w+)""")
            Dim value As String = SelectedValue(html, m.Groups(1).Value)
            ' A list with no selected option is left out of the post.
            If value <> "" Then formFields(m.Groups(1).Value) = value
        Next
        ' fields holds name and value pairs and must have an even count. Later pairs overwrite
        ' values copied from the page.
        For i As Integer = 0 To fields.Length - 1 Step 2
            formFields(fields(i)) = fields(i + 1)
        Next
        Return client.PostAsync(query, New FormUrlEncodedContent(formFields)).Result
    End Function

    Private Shared Function PostBackStartPage(ByVal ParamArray fields() As String) As String
        Return PostBack(StartPage, GetPage(StartPage), fields).Content.ReadAsStringAsync().Result
    End Function

    Private Shared Function Search(ByVal ParamArray fields() As String) As String
        Return PostBackStartPage(fields.Concat({"__EVENTTARGET", "btnSearchDocument"}).ToArray())
    End Function

    Private Shared Function DocumentNumbers(ByVal html As String) As List(Of String)
        ' Document numbers are read from link text of the form PF-digits or RO-digits.
        Return Regex.Matches(html, ">(PF-\d+|RO-\d+)</a>").Select(Function(m) m.Groups(1).Value).ToList()
    End Function

    Private Shared Function RowNumbers(ByVal html As String) As List(Of Integer)
        ' Row numbers are the centred cells, so a page shown from row 51 yields 51 upward.
        Return Regex.Matches(html, "<td style=""text-align:center;"">(\d+)</td>").Select(Function(m) CInt(m.Groups(1).Value)).ToList()
    End Function

    <Fact>
    Public Sub OpenShowsLabelsListsAndThisMonthsDocuments()
        Dim html As String = GetPage(StartPage)
        Assert.Contains("<span id=""lb1"">Search Prefinish Document</span>", html)
        Assert.Contains(">Search</button>", html)
        Assert.Contains("<th nowrap=""nowrap"">Note</th>", html)
        Assert.Equal("1", SelectedValue(html, "ddlInv"))
        Assert.Equal("1", SelectedValue(html, "ddlDocumentStatus"))
        Assert.Equal("1", SelectedValue(html, "RdoDocs_DdlDay"))
        ' By default the range runs from day 1 of the current month to today.
        Assert.Equal(Now.Day.ToString(), SelectedValue(html, "RdoDoce_DdlDay"))
        Assert.Equal(Now.Month.ToString(), SelectedValue(html, "RdoDoce_DdlMonth"))
        Assert.Contains(">December</option>", SelectList(html, "RdoDocs_DdlMonth"))
        Dim numbers As List(Of String) = DocumentNumbers(html)
        ' The first page shows 50 documents. The listed numbers fall outside the default
        ' inventory, status or date range.
        Assert.Equal(50, numbers.Count)
        Assert.DoesNotContain("PF-0061", numbers)
        Assert.DoesNotContain("PF-0063", numbers)
        Assert.DoesNotContain("PF-0064", numbers)
        Assert.DoesNotContain("RO-0065", numbers)
    End Sub

    <Fact>
    Public Sub SearchListsOnlyTheMatchingDocuments()
        Dim html As String = Search("ddlInv", "2")
        Assert.Equal({"PF-0063"}, DocumentNumbers(html))
        ' A note containing <, > and & must come out HTML-encoded.
        Assert.Contains("<td>Kitchen &lt;prep&gt; &amp; sauce</td>", html)
        Assert.Equal({"PF-0061"}, DocumentNumbers(Search("ddlDocumentStatus", "2")))
    End Sub

    <Fact>
    Public Sub SearchIncludesBothEndsOfTheDateRange()
        ' This is the first of the current month minus one day, so the last day of last month. For
        ' example, 1 March becomes the last day of February.
        Dim lastMonth As Date = New Date(Now.Year, Now.Month, 1).AddDays(-1)
        Dim html As String = Search("RdoDocs_DdlYear", lastMonth.Year, "RdoDocs_DdlMonth", lastMonth.Month, "RdoDocs_DdlDay", lastMonth.Day,
                                    "RdoDoce_DdlYear", lastMonth.Year, "RdoDoce_DdlMonth", lastMonth.Month, "RdoDoce_DdlDay", lastMonth.Day)
        Assert.Equal({"PF-0064"}, DocumentNumbers(html))
        ' The range includes days that do not exist, 30 February and 31 April, yet the search must
        ' still return PF-0063.
        html = Search("ddlInv", "2", "RdoDocs_DdlYear", Now.Year - 1, "RdoDocs_DdlMonth", "2", "RdoDocs_DdlDay", "30",
                      "RdoDoce_DdlYear", Now.Year + 1, "RdoDoce_DdlMonth", "4", "RdoDoce_DdlDay", "31")
        Assert.Equal({"PF-0063"}, DocumentNumbers(html))
    End Sub

    <Fact>
    Public Sub SearchWithNoMatchShowsAnEmptyTableAndNoPages()
        Dim html As String = Search("ddlInv", "2", "ddlDocumentStatus", "3")
        Assert.Contains("<tbody></tbody>", html)
        ' The pager list renders with no options.
        Assert.Contains("onchange=""submit()""></select>", html)
    End Sub

    <Theory>
    <InlineData("2")>
    <InlineData("9")>
    Public Sub PageTwoOrOnePastTheLastShowsRowsFrom51(ByVal page As String)
        Dim html As String = PostBackStartPage("ddlDisplay", page)
        ' Page 2 is the last page, so asking for page 9 is clamped to it. Either way rows 51 to 60
        ' are shown and 2 is selected.
        Assert.Equal(Enumerable.Range(51, 10), RowNumbers(html))
        Assert.Equal("2", SelectedValue(html, "ddlDisplay"))
    End Sub

    <Fact>
    Public Sub PickSendsTheOpenerToTheDocument()
        ' Decoding first lets the pattern match plain ampersands. Picking a document opens it with
        ' Action=2 and passes the incoming IDs as OldDocumentID and OldDocumentShopID.
        Dim html As String = WebUtility.HtmlDecode(GetPage(StartPage & "&DocumentID=7&DocumentShopID=1"))
        Assert.Matches("onclick=""avascript:window.parent.opener.document.location.href='PrefinishDocument.aspx\?Action=2&LangID=2&StaffID=1&StaffRoleID=1&ROPOAction=0&InvenID=1" &
                       "&DocumentID=\d+&DocumentShopID=1&OldDocumentID=7&OldDocumentShopID=1&DocumentStatus=1';window.close\(\);"">PF-\d+</a>", html)
    End Sub

    <Fact>
    Public Sub BackRedirectsToTheOpenerForm()
        Dim query As String = StartPage & "&DocumentID=7&DocumentShopID=1"
        Dim response As HttpResponseMessage = PostBack(query, GetPage(query), "__EVENTTARGET", "btnBack")
        Assert.Equal(HttpStatusCode.Found, response.StatusCode)
        ' The Back button returns to the form named by requestFormID with Action=1 and the
        ' incoming document IDs.
        Assert.EndsWith("/PrefinishDocument.aspx?Action=1&LangID=2&StaffID=1&StaffRoleID=1&ROPOAction=0&InvenID=1&DocumentID=7&DocumentShopID=1", response.Headers.Location.ToString())
        Dim offSite As String = query.Replace("requestFormID=PrefinishDocument", "requestFormID=http://example.org/PrefinishDocument")
        response = PostBack(offSite, GetPage(offSite), "__EVENTTARGET", "btnBack")
        ' When requestFormID holds an absolute URL, the Location header, resolved against the
        ' site, must still point to the same host and port.
        Assert.Equal(client.BaseAddress.Authority, New Uri(client.BaseAddress, response.Headers.Location).Authority)
    End Sub

    <Fact>
    Public Sub SearchForRoPoListsOnlyApprovedStatus()
        Dim html As String = GetPage(StartPage & "&ROPOAction=1")
        Assert.Contains("<span id=""lb1"">Search Prefinish Document for RO/PO</span>", html)
        ' In RO/PO mode, Documents.Status is limited to the Approved entry.
        Assert.Equal(1, Regex.Matches(SelectList(html, "ddlDocumentStatus"), "<option").Count)
        Assert.Contains("&amp;ROPOAction=1&amp;", html)
    End Sub

    <Fact>
    Public Sub ThaiLanguageShowsThaiTexts()
        Dim html As String = GetPage(StartPage.Replace("LangID=2", "LangID=1"))
        Assert.Contains("<span id=""lb2"">คลังสินค้า</span>", html)
        Assert.Contains(">ค้นหา</button>", html)
        Assert.Contains(">มกราคม</option>", html)
        ' The year after the current one has value Y+1 and shows Y+1+543, that is Y+544.
        Assert.Contains("<option value=""" & (Now.Year + 1) & """>" & (Now.Year + 544) & "</option>", html)
        Assert.Contains("<td>อนุมัติ</td>", html)
    End Sub

    <Fact>
    Public Sub StaffRoleWithoutInventoryForTheTypeGetsTheInventoryView()
        Dim html As String = GetPage(StartPage.Replace("StaffRoleID=1", "StaffRoleID=2"))
        ' Role 2 has no inventory linked for type 12, so the list falls back to the inventory
        ' view: ID 1 plus the role's own inventories, here 1 and 3.
        Assert.Matches("<option selected=""selected"" value=""1"">Main Warehouse</option>\s*<option value=""3"">Bar</option>\s*</select>", SelectList(html, "ddlInv"))
    End Sub
End Class
