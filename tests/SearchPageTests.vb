' The page's jobs, run against the page that start.sh serves, on the rows of data.sql.
Public Class SearchPageTests

    ''' <summary>
    ''' The PORT variable overrides the default port. The query already names staff 1 and the old
    ''' document 5 of shop 1, and it ends with &amp;, so each test appends its own pairs.
    ''' </summary>
    Shared ReadOnly PageUrl As String = "http://127.0.0.1:" & If(Environment.GetEnvironmentVariable("PORT"), "8080") & "/SearchDocumentForPrintBarcode.aspx?StaffID=1&DocumentID=5&DocumentShopID=1&"
    ''' <summary>
    ''' Redirects are not followed, so Back_RedirectsToTheRequestingForm can read the 302 and its
    ''' Location header itself.
    ''' </summary>
    Shared ReadOnly Client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False})
    ''' <summary>
    ''' Worked out once at start-up, so the searched months follow the year in which the tests run.
    ''' </summary>
    Shared ReadOnly LastYear As Integer = Today.Year - 1

    Private Shared Function GetPage(ByVal query As String) As String
        ' .Result blocks on the asynchronous call. Every caller expects 200, so a redirect or an
        ' error page fails at this point.
        Dim response As HttpResponseMessage = Client.GetAsync(PageUrl & query).Result
        Assert.Equal(Net.HttpStatusCode.OK, response.StatusCode)
        Return response.Content.ReadAsStringAsync().Result
    End Function

    ' Opens the page, then posts it back with its view state and the given fields.
    Private Shared Function PostBack(ByVal query As String, ByVal fields As Dictionary(Of String, String)) As HttpResponseMessage
        Dim html As String = GetPage(query)
        For Each name As String In {"__VIEWSTATE", "__EVENTVALIDATION"}
            ' A postback needs the view state and event validation that the page rendered, so both
            ' hidden inputs are copied from a fresh GET. The pattern takes the value attribute
            ' right after the id, and HtmlDecode undoes entity escapes before
            ' FormUrlEncodedContent encodes the value again.
            fields(name) = Net.WebUtility.HtmlDecode(Regex.Match(html, "id=""" & name & """ value=""([^""]*)""").Groups(1).Value)
        Next
        Return Client.PostAsync(PageUrl & query, New FormUrlEncodedContent(fields)).Result
    End Function

    ' Posts the search form for a document type, an inventory and the days from and to of a month.
    Private Shared Function Search(ByVal query As String, ByVal documentType As Integer, ByVal inventoryID As Integer, ByVal month As Date, ByVal fromDay As Integer, ByVal toDay As Integer, Optional ByVal page As Integer = 0) As String
        ' Status 2 is posted because the page offers only that status, as the Open tests check.
        ' The From and To dates fall in the same month, and the Integer values are converted to
        ' String implicitly.
        Dim fields As New Dictionary(Of String, String) From {
            {"ddlDocumentType", documentType}, {"ddlInv", inventoryID}, {"ddlDocumentStatus", "2"},
            {"RdoDocs_DdlDay", fromDay}, {"RdoDocs_DdlMonth", month.Month}, {"RdoDocs_DdlYear", month.Year},
            {"RdoDoce_DdlDay", toDay}, {"RdoDoce_DdlMonth", month.Month}, {"RdoDoce_DdlYear", month.Year}}
        ' Page 0 presses Search through __EVENTTARGET. Any other value posts a new ddlDisplay
        ' choice with no event target, so the postback carries only the page change.
        If page = 0 Then fields("__EVENTTARGET") = "btnSearchDocument" Else fields("ddlDisplay") = page
        Dim response As HttpResponseMessage = PostBack(query, fields)
        Assert.Equal(Net.HttpStatusCode.OK, response.StatusCode)
        Return response.Content.ReadAsStringAsync().Result
    End Function

    ' The document numbers of the result table, in order.
    Private Shared Function Listed(ByVal html As String) As String()
        ' Matches link text made of capital letters, a dash and digits that closes a table cell:
        ' ">PF-101</a></td>" gives PF-101, and other links do not match.
        Return Regex.Matches(html, ">([A-Z]+-\d+)</a></td>").Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

    Private Shared Function Options(ByVal html As String, ByVal listID As String) As String()
        ' The non-greedy .*? with Singleline stops at the first closing select tag, so only the
        ' named list's options are read.
        Dim list As String = Regex.Match(html, "<select name=""" & listID & """.*?</select>", RegexOptions.Singleline).Value
        ' Each option becomes its value, a space, then its text, such as "2 Approved". An option
        ' whose value holds non-word characters is skipped.
        Return Regex.Matches(list, "value=""(\w+)"">([^<]*)<").Cast(Of Match).Select(Function(m) m.Groups(1).Value & " " & m.Groups(2).Value).ToArray()
    End Function

    Private Shared Function Selected(ByVal html As String, ByVal listID As String) As String
        Dim list As String = Regex.Match(html, "<select name=""" & listID & """.*?</select>", RegexOptions.Singleline).Value
        ' Relies on the selected attribute being written before value; the result is an empty
        ' string when no option is marked selected.
        Return Regex.Match(list, "selected=""selected"" value=""(\w+)""").Groups(1).Value
    End Function

    <Fact>
    Public Sub Open_ShowsEnglishTextsDatesAndThisMonthsPrefinishDocumentsOfTheInventoryWithStatus2()
        Dim html As String = GetPage("LangID=2&StaffRoleID=1&InvenID=1&documentTypeID=12")

        Assert.Contains("<span id=""lb1"">Inventory</span>", html)
        Assert.Contains(">Search</button>", html)
        Assert.Contains(">Document Number</th>", html)
        ' The From date defaults to day 1 of the current month and the To date to today.
        Assert.Equal({"1", CStr(Today.Month), CStr(Today.Year)}, {Selected(html, "RdoDocs_DdlDay"), Selected(html, "RdoDocs_DdlMonth"), Selected(html, "RdoDocs_DdlYear")})
        Assert.Equal({CStr(Today.Day), CStr(Today.Month), CStr(Today.Year)}, {Selected(html, "RdoDoce_DdlDay"), Selected(html, "RdoDoce_DdlMonth"), Selected(html, "RdoDoce_DdlYear")})
        Assert.Equal({"2 Approved"}, Options(html, "ddlDocumentStatus"))
        Assert.Equal("1", Selected(html, "ddlInv"))
        ' PF-103 is of inventory 2, PF-104 has status 1, PF-105 is dated last month
        Assert.Equal({"PF-101", "PF-102"}, Listed(html))
        ' The date cell is written as dd/MM/yyyy and is followed by the lot number and note cells.
        Assert.Contains("<td>" & New Date(Today.Year, Today.Month, 1).ToString("dd/MM/yyyy") & "</td><td>LOT-A</td><td>first of month</td>", html)
    End Sub

    <Fact>
    Public Sub Search_ListsDocumentsReceivedFromACompletedPurchaseOrderInTheDates()
        ' Searches document type 2 in inventory 1 over the whole of March of last year.
        Dim html As String = Search("LangID=2&StaffRoleID=1&InvenID=1&documentTypeID=2", 2, 1, New Date(LastYear, 3, 1), 1, 31)

        ' PF-106 of that day is a prefinish document; RO-302's purchase order is not completed
        Assert.Equal({"RO-301"}, Listed(html))
        Assert.Contains("<td>10/03/" & LastYear & "</td><td>LOT-R</td><td>received</td>", html)
    End Sub

    <Fact>
    Public Sub Search_WithNoDocumentsInTheDates_ShowsAnEmptyTable()
        ' the 31st of February is taken as its last day
        Dim html As String = Search("LangID=2&StaffRoleID=1&InvenID=1&documentTypeID=12", 12, 1, New Date(LastYear, 2, 1), 1, 31)

        Assert.Empty(Listed(html))
        ' The table body is still rendered, only with no rows in it.
        Assert.Contains("<tbody></tbody>", html)
    End Sub

    <Fact>
    Public Sub Paging_ShowsTheChosenPageOf2000Rows()
        ' Asks for page 2 of inventory 3's January results. The checks expect a single row there,
        ' BAR-2001, numbered 2001, so the first page ends at row 2000.
        Dim html As String = Search("LangID=2&StaffRoleID=1&InvenID=3&documentTypeID=12", 12, 3, New Date(LastYear, 1, 1), 1, 31, 2)

        Assert.Equal({"BAR-2001"}, Listed(html))
        Assert.Contains("<td style=""text-align:center;"">2001</td>", html)
        Assert.Contains("<option value=""2"" selected=""selected"">2</option>", html)
    End Sub

    <Fact>
    Public Sub DocumentLink_SendsTheOpenerToPrintBarcodeAndClosesThePopup()
        Dim html As String = GetPage("LangID=2&StaffRoleID=1&InvenID=1&documentTypeID=12")

        ' The handler is HTML-escaped in the markup, so it is decoded before comparing. It carries
        ' the page address's document 5 of shop 1 as OldDocumentID and OldDocumentShopID.
        Dim onclick As String = Net.WebUtility.HtmlDecode(Regex.Match(html, "onclick=""([^""]*)"">PF-101</a>").Groups(1).Value)
        Assert.Equal("javascript:window.parent.opener.document.location.href='PrintBarcode.aspx?Action=2&LangID=2&StaffID=1&StaffRoleID=1&ROPOAction=0&InvenID=1" &
                     "&DocumentID=101&DocumentShopID=1&OldDocumentID=5&OldDocumentShopID=1&DocumentStatus=2&DocumentNumber=PF-101&LotNumber=LOT-A&PB=1';window.close();", onclick)
    End Sub

    <Fact>
    Public Sub Back_RedirectsToTheRequestingForm()
        ' Back is posted with btnBack as the event target and no search fields.
        Dim response As HttpResponseMessage = PostBack("LangID=2&StaffRoleID=1&InvenID=1&documentTypeID=12&requestFormID=RequestOrder", New Dictionary(Of String, String) From {{"__EVENTTARGET", "btnBack"}})

        Assert.Equal(Net.HttpStatusCode.Found, response.StatusCode)
        Assert.Equal("/RequestOrder.aspx?Action=1&LangID=2&StaffID=1&StaffRoleID=1&ROPOAction=0&InvenID=1&DocumentID=5&DocumentShopID=1", response.Headers.Location.OriginalString)
        ' a form named by a full address stays a form of this site
        response = PostBack("LangID=2&StaffRoleID=1&InvenID=1&documentTypeID=12&requestFormID=http://example.com/RequestOrder", New Dictionary(Of String, String) From {{"__EVENTTARGET", "btnBack"}})
        ' The colon and slashes come back percent-encoded in a path under the root, with .aspx and
        ' the same query appended.
        Assert.StartsWith("/http%3a%2f%2fexample.com%2fRequestOrder.aspx?Action=1&", response.Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub Open_InThai_ShowsThaiTexts()
        Dim html As String = GetPage("LangID=1&StaffRoleID=1&InvenID=1&documentTypeID=12&ROPOAction=1")

        ' LangID 1 switches the labels, buttons, table headers, month names and status name to
        ' Thai.
        Assert.Contains("<span id=""lb1"">จากคลังสินค้า</span>", html)
        Assert.Contains("<span id=""lb2"">ประเภทเอกสาร</span>", html)
        Assert.Contains(">ค้นหา</button>", html)
        Assert.Contains(">เลขที่เอกสาร</th>", html)
        Assert.Contains("1 มกราคม", Options(html, "RdoDocs_DdlMonth"))
        Assert.Equal({"2 อนุมัติแล้ว"}, Options(html, "ddlDocumentStatus"))
    End Sub

    <Fact>
    Public Sub Inventories_FollowTheStaffRoleAndDocumentType_ElseTheInventoryView()
        ' The same role gets different lists for document types 12 and 2, and role 2 gets only its
        ' own inventory; no LangID is given in these requests.
        Assert.Equal({"1 Main Store", "3 Bar"}, Options(GetPage("StaffRoleID=1&InvenID=1&documentTypeID=12"), "ddlInv"))
        Assert.Equal({"1 Main Store", "2 Kitchen"}, Options(GetPage("StaffRoleID=1&InvenID=1&documentTypeID=2"), "ddlInv"))
        Assert.Equal({"2 Kitchen"}, Options(GetPage("StaffRoleID=2&InvenID=2&documentTypeID=12"), "ddlInv"))
    End Sub

    <Fact>
    Public Sub Helpers_LoadAPrefinishDocumentAndNameAStatus()
        ' The page is built directly, without a request, and the fields it needs are set by
        ' reflection.
        Dim page As New Inventory_SearchDocumentForPrintBarcode
        Dim cnn As New MySqlConnection("Server=127.0.0.1;Database=inventory;Uid=inventory;Pwd=inventory;SslMode=None")
        cnn.Open()
        Dim docData As New POSInventoryPOROModule.PrefinishDocument_Data
        ' what Page_Load sets
        GetType(Inventory_SearchDocumentForPrintBarcode).GetField("objInv", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(page, New POSInventoryPOROModule.POSInventoryPOROModule(New POSMySQL.POSControl.CDBUtil, cnn, 1, 1, 2))
        GetType(Inventory_SearchDocumentForPrintBarcode).GetField("docData", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(page, docData)
        Dim resultText As String = ""

        ' Document 101 of shop 1 is PF-101, as DocumentID=101 and DocumentNumber=PF-101 in the
        ' link test show.
        Assert.True(page.LoadNewDocument(1, 101, 0, 0, resultText))
        Assert.Equal("PF-101", docData.DocumentNumber)
        ' RO-301 is no prefinish document
        Assert.False(page.LoadNewDocument(1, 301, 0, 0, resultText))
        Assert.NotEmpty(resultText)
        ' Status 2 under the normal search gives its English name because the module was built
        ' with language 2.
        Assert.Equal("Approved", page.ShowStatusName(2, Inventory_SearchDocumentForPrintBarcode.ActionSearchForm.SearchDocumentNormal))
        ' a document is made only from an approved one
        Assert.Equal("", page.ShowStatusName(3, Inventory_SearchDocumentForPrintBarcode.ActionSearchForm.SearchDocumentForCreateROPO))
        cnn.Close()
    End Sub

End Class
