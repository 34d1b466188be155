#Region "Region Class Import"

Imports System.Linq
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports POSMySQL.POSControl.CDBUtil
Imports MySql.Data.MySqlClient
Imports POSInventoryPOROModule.POSInventoryPOROModule
Imports POSInventoryPOROModule.PrefinishDocument_Data
Imports POSInventoryPOROModule.PrefinishDocument_Document
Imports POSInventoryPOROModule.PrefinishDocument_ShowDocumentItem
Imports System.Web.Security
Imports System.Web.Profile
Imports System.Web.HttpContext
Imports System.Web.HttpApplication

#End Region

Partial Class Inventory_SearchDocumentForPrintBarcode
    Inherits System.Web.UI.Page

#Region "Region Declare Variable"

    ''' <summary>
    ''' Database helper used by every query on the page. Page_Load opens objCnn through it at the
    ''' start of each request, and Page_Unload closes that connection at the end.
    ''' </summary>
    Dim objDB As New POSMySQL.POSControl.CDBUtil
    Dim objCnn As New MySqlConnection

    ''' <summary>
    ''' Starts empty on every request and is filled only when LoadNewDocument passes it to the
    ''' inventory module.
    ''' </summary>
    Dim docData As POSInventoryPOROModule.PrefinishDocument_Data
    ''' <summary>
    ''' Built in Page_Load from the open connection, staff id, inventory id and language. ShopInfo,
    ''' SearchDocument and LoadNewDocument all depend on it, so it must exist before any of them
    ''' runs.
    ''' </summary>
    Dim objInv As POSInventoryPOROModule.POSInventoryPOROModule
    Dim InvC As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture

    ''' <summary>
    ''' Holds whichever label group SetLanguage fetched last. Each group replaces the previous one
    ''' and is read by position.
    ''' </summary>
    Dim ListLangData As New List(Of pRoMiSeLanguage.Language_Data)

    ''' <summary>
    ''' Parsed from the InvenID query value. It is passed to the module constructor and used as the
    ''' vendor shop id in every search.
    ''' </summary>
    Dim InvId As Integer

    ''' <summary>
    ''' Default language, staff and role ids. Page_Load replaces each one only when the matching
    ''' query value is present.
    ''' </summary>
    Dim langID As Integer = 2
    Dim staffID As Integer = 2
    Dim staffRoleID As Integer = 2

    Dim documentID As Integer
    Dim documentShopID As Integer
    ''' <summary>
    ''' Name of the page the back button returns to; btnBack_ServerClick builds
    ''' "&lt;requestFormID&gt;.aspx" from it.
    ''' </summary>
    Dim requestFormID As String

    ''' <summary>
    ''' Set only when the documentTypeID query value is numeric, otherwise it stays 0. ShopInfo uses
    ''' it to list inventories, and pager postbacks use it to choose the search type.
    ''' </summary>
    Dim documentTypeID As Integer
    ''' <summary>
    ''' Compared with ActionForm.LoadOldDocument in SetLanguage to choose the first label. It is
    ''' also carried forward to other pages inside pms_url.
    ''' </summary>
    Dim ROPOAction As Integer

    ''' <summary>
    ''' Query-string tail shared by the print-barcode links and the back redirect, so language,
    ''' staff, role, action and inventory travel with the user. It begins with "&amp;" because it is
    ''' always appended after an existing "?Action=" part.
    ''' </summary>
    Dim pms_url As String = ""

    ''' <summary>
    ''' Table header texts filled by SetLanguage from label group 3. They stay empty if loading the
    ''' language file fails, because SetLanguage swallows errors.
    ''' </summary>
    Dim lh1 As String = ""
    Dim lh2 As String = ""
    Dim lh3 As String = ""
    Dim lh4 As String = ""
    Dim lh5 As String = ""
    Dim lh6 As String = ""

#End Region

#Region "Region Enum For State"

    ''' <summary>
    ''' Values sent in the Action query parameter: print-barcode links carry LoadNewDocument and the
    ''' back redirect carries LoadOldDocument.
    ''' </summary>
    Enum ActionForm
        LoadOldDocument = 1
        LoadNewDocument = 2
        LoadNewUpdateDocument = 3
        LoadForCreateDocument = 4
    End Enum

    ''' <summary>
    ''' The two document types SearchDocument handles. Any other value leaves the result list empty,
    ''' so an empty table is rendered.
    ''' </summary>
    Enum DOCUMENTTYPE
        RECIEVEDOCUMENTFROMPO = 2
        PREFINISHDOCUMENT = 12
    End Enum

    ''' <summary>
    ''' Chooses which status list ClsWebInventory.Documents.Status returns, in both
    ''' ShowDocumentStatus and ShowStatusName.
    ''' </summary>
    Enum ActionSearchForm
        SearchDocumentForCreateROPO = 1
        SearchDocumentNormal = 2
    End Enum

#End Region

#Region "Region Page Event"

    ''' <summary>
    ''' Every request opens the connection, reads the query values, builds pms_url, creates the
    ''' module and sets the labels. The first load also fills the date, inventory and status lists
    ''' and runs one search. Any post carrying a numeric ddlDisplay reruns the search for the chosen
    ''' page.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Must come before objInv is created below, because the module is handed this connection.
        objCnn = objDB.EstablishConnection()

        If Not Request.QueryString("LangID") Is Nothing Then
            Me.langID = CInt(Request.QueryString("LangID"))
        End If

        If Not Request.QueryString("StaffID") Is Nothing Then
            Me.staffID = CInt(Request.QueryString("StaffID"))
        End If

        If Not Request.QueryString("StaffRoleID") Is Nothing Then
            Me.staffRoleID = CInt(Request.QueryString("StaffRoleID"))
        End If

        requestFormID = Request.QueryString("requestFormID")

        ' IsNumeric is used instead of a null check, so a non-numeric documentTypeID leaves the
        ' field at 0 rather than failing in CInt.
        If IsNumeric(Request.QueryString("documentTypeID")) Then
            Me.documentTypeID = CInt(Request.QueryString("documentTypeID"))
        End If

        If Not Request.QueryString("ROPOAction") Is Nothing Then
            Me.ROPOAction = CInt(Request.QueryString("ROPOAction"))
        End If

        ' Only InvenID is url-encoded here; the other values are integers already. Example: LangID
        ' 1, StaffID 5, role 3, ROPOAction 0 and InvenID 7 give
        ' "&LangID=1&StaffID=5&StaffRoleID=3&ROPOAction=0&InvenID=7".
        Me.pms_url = "&LangID=" & Me.langID & "&StaffID=" & Me.staffID & "&StaffRoleID=" & Me.staffRoleID & "&ROPOAction=" & Me.ROPOAction & "&InvenID=" & HttpUtility.UrlEncode(Request.QueryString("InvenID"))

        '================================ Get Shop Data
        Dim errMsg As String = ""
        Dim shopData As New List(Of ClsWebInventory.Shop_Data)
        ClsWebInventory.Shops.InventoryDefault(objDB, objCnn, Me.staffRoleID, shopData, errMsg)

        '================================ Get Request Data
        ' Load Search Result Document 

        Me.InvId = CInt(Request.QueryString("InvenID"))
        ' A fresh empty document object on each request; only LoadNewDocument fills it.
        Me.docData = New POSInventoryPOROModule.PrefinishDocument_Data
        '================================ Create Product Data Object
        Me.objInv = New POSInventoryPOROModule.POSInventoryPOROModule(Me.objDB, Me.objCnn, Me.staffID, Me.InvId, Me.langID)

        '================================ Set Default Language
        SetLanguage()

        ' ================================= ddlInv  ============================
        '    showing year/ month/ day for search dialog
        '    showing document Status for searching document

        If Not Me.Page.IsPostBack Then
            ' The start-date lists default to the first of the current month and the end-date
            ' lists to today, so the first search covers the month to date.
            Me.ShowYear()
            RdoDocs_DdlYear.SelectedValue = Now.Year
            Me.ShowDueYear()
            RdoDoce_DdlYear.SelectedValue = Now.Year
            Me.ShowMonth()
            RdoDocs_DdlMonth.SelectedValue = Now.Month
            Me.ShowDueMonth()
            RdoDoce_DdlMonth.SelectedValue = Now.Month
            Me.ShowDay()
            RdoDocs_DdlDay.SelectedValue = 1
            Me.ShowDueDay()
            RdoDoce_DdlDay.SelectedValue = Now.Day
            Me.ShopInfo()
            Me.ShowDocumentStatus(ActionSearchForm.SearchDocumentNormal)

            ' No day clamping is needed here, since day 1 and today's day always exist in the
            ' current month.
            Dim DateFrom, DateTo As Date

            DateFrom = New Date(CInt(RdoDocs_DdlYear.SelectedValue), CInt(RdoDocs_DdlMonth.SelectedValue), CInt(RdoDocs_DdlDay.SelectedValue))
            DateTo = New Date(CInt(RdoDoce_DdlYear.SelectedValue), CInt(RdoDoce_DdlMonth.SelectedValue), CInt(RdoDoce_DdlDay.SelectedValue))

            ' On the first load the search type comes from ddlDocumentType. The pager path below
            ' takes it from the documentTypeID query value instead.
            Me.SearchDocument(CType(ddlDocumentType.SelectedValue, Inventory_SearchDocumentForPrintBarcode.DOCUMENTTYPE), ddlDocumentStatus.SelectedValue, ddlInv.SelectedValue, DateFrom, DateTo, Me.InvId)

        End If

        ' ShowReport renders the ddlDisplay select inside the posted form with onchange submit, so
        ' a numeric value here means a page choice. Because the select is posted with every form,
        ' this branch also runs on a search-button post. The click handler then runs its own
        ' search, and its table replaces this one.
        If Request.Form("ddlDisplay") IsNot Nothing Then
            If IsNumeric(Request.Form("ddlDisplay")) = True Then

                Dim DateFrom, DateTo As Date

                ' The day is clamped to the month's length. Example: day 31 with month 2 of 2023
                ' becomes 28 instead of making the Date constructor throw.
                DateFrom = New Date(CInt(RdoDocs_DdlYear.SelectedValue), CInt(RdoDocs_DdlMonth.SelectedValue), Math.Min(CInt(RdoDocs_DdlDay.SelectedValue), Date.DaysInMonth(CInt(RdoDocs_DdlYear.SelectedValue), CInt(RdoDocs_DdlMonth.SelectedValue))))
                DateTo = New Date(CInt(RdoDoce_DdlYear.SelectedValue), CInt(RdoDoce_DdlMonth.SelectedValue), Math.Min(CInt(RdoDoce_DdlDay.SelectedValue), Date.DaysInMonth(CInt(RdoDoce_DdlYear.SelectedValue), CInt(RdoDoce_DdlMonth.SelectedValue))))

                Me.SearchDocument(CType(Me.documentTypeID, Inventory_SearchDocumentForPrintBarcode.DOCUMENTTYPE), ddlDocumentStatus.SelectedValue, ddlInv.SelectedValue, DateFrom, DateTo, Me.InvId)

            End If
        End If

    End Sub

#End Region

#Region "Region Set Language Label"

    ''' <summary>
    ''' Loads labels for form 10008 from Resources\Language02.xml under the application root, in
    ''' three groups. Each group is read by fixed index, so the order of entries in the XML decides
    ''' which text lands on which control. Any exception, including a group shorter than expected,
    ''' is caught and ignored, leaving the remaining labels unset.
    ''' </summary>
    Sub SetLanguage()

        Try
            Dim ls As Integer = 0
            '============================================ Set the layout
            Dim Filename As String = "Language02.xml"

            Dim strFile As String
            strFile = Request.PhysicalApplicationPath
            strFile = strFile & "\Resources\"
            strFile = strFile & Filename
            ' Label
            Me.ListLangData = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10008, 1, -1, Me.langID, strFile)
            btnBack.InnerText = Me.ListLangData(0).Lang
            btnSearchDocument.InnerText = Me.ListLangData(1).Lang

            Me.ListLangData = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10008, 2, -1, Me.langID, strFile)
            ' When the page was opened with ROPOAction equal to LoadOldDocument, the first label
            ' takes entry 7 of group 2 instead of entry 0.
            If ROPOAction = ActionForm.LoadOldDocument Then
                lb1.Text = Me.ListLangData(7).Lang
            Else
                lb1.Text = Me.ListLangData(0).Lang
            End If
            lb2.Text = Me.ListLangData(1).Lang
            lb3.Text = Me.ListLangData(2).Lang
            lb4.Text = Me.ListLangData(3).Lang
            lb5.Text = Me.ListLangData(4).Lang

            ' Group 3 supplies the column headers that ShowReport writes into the result table.
            Me.ListLangData = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10008, 3, -1, Me.langID, strFile)

            lh1 = Me.ListLangData(0).Lang
            lh2 = Me.ListLangData(1).Lang
            lh3 = Me.ListLangData(2).Lang
            lh4 = Me.ListLangData(3).Lang
            lh5 = Me.ListLangData(4).Lang
            lh6 = Me.ListLangData(5).Lang

        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "Region Show Document "

    ''' <summary>
    ''' Renders the results as an HTML table into responseText, 2000 rows per page. Each shown row
    ''' needs one extra query to fetch its lot number. The footer holds a page select that submits
    ''' the form when changed.
    ''' </summary>
    Sub ShowReport(ByVal objData As List(Of POSInventoryPOROModule.SearchDocumentResult_Data))

        Dim strLinkPrintBarcode As String

        Dim i As Integer

        Dim displayPageNo As Integer

        ' The page number comes from the posted ddlDisplay, then from the query string. If the
        ' form value exists but neither value is numeric, it stays 0.
        If Request.Form("ddlDisplay") Is Nothing Then
            displayPageNo = 1
        Else
            If IsNumeric(Request.Form("ddlDisplay")) Then
                displayPageNo = CInt(Request.Form("ddlDisplay"))
            ElseIf IsNumeric(Request.QueryString("ddlDisplay")) Then
                displayPageNo = CInt(Request.QueryString("ddlDisplay"))
            End If
        End If

        ' Held as a Double so the division below keeps its fraction for Ceiling. Example: 4500
        ' results / 2000 = 2.25, and Ceiling gives 3 pages.
        Dim perPage As Double = 2000.0

        Dim searchPageNo As Double = 0.0
        Dim display As Double = 0.0
        Dim startRowDES As Integer = 0
        Dim endRowDES As Integer = 0

        Dim dtDocument As DataTable
        Dim strsqlDocument As String

        strLinkPrintBarcode = "PrintBarcode.aspx?Action=" & ActionForm.LoadNewDocument & pms_url

        Dim iRowStyle As Integer = 0
        Dim mySB As New System.Text.StringBuilder

        mySB.Append("<table class=""adminlist"" cellspacing=""1"">")
        mySB.Append("<thead>")
        mySB.Append("<tr style=""height:30px;"">")
        mySB.Append("<th style=""width:2%;"">#</th>")
        mySB.Append("<th nowrap=""nowrap"" style=""width:15%;"">" & lh1 & "</th>")
        mySB.Append(" <th nowrap=""nowrap"" style=""width:15%;"">" & lh2 & "</th>")
        mySB.Append("<th nowrap=""nowrap"" style=""width:20%;"">หมายเลข LOT</th>")
        mySB.Append("<th nowrap=""nowrap"">" & lh6 & "</th>")
        mySB.Append("</tr>")
        mySB.Append("</thead>")
        mySB.Append("<tbody>")

        If objData.Count > 0 Then

            searchPageNo = objData.Count
            display = Math.Ceiling(searchPageNo / perPage)

            ' A requested page past the last one is pulled back to the last page. Example: with
            ' 4500 rows and page 5 requested, display is 3 and the start row becomes 4000.
            If displayPageNo > display Then
                displayPageNo = display
                startRowDES = (display - 1) * Convert.ToInt32(perPage)
            Else
                startRowDES = (displayPageNo - 1) * Convert.ToInt32(perPage)
            End If

            ' The last page ends at the final row; every other page ends 1999 rows after its
            ' start. Example: with 4500 rows, page 3 covers rows 4000 to 4499 and page 1 covers
            ' rows 0 to 1999.
            If displayPageNo = display Then
                endRowDES = Convert.ToInt32(searchPageNo) - 1
            Else
                endRowDES = startRowDES + (Convert.ToInt32(perPage) - 1)
            End If

            For i = startRowDES To endRowDES

                ' Alternates the row1 and row0 classes, starting with row1.
                If iRowStyle = 0 Then
                    mySB.Append("<tr class=""row1"" >")
                    iRowStyle = 1
                Else
                    mySB.Append("<tr class=""row0"" >")
                    iRowStyle = 0
                End If

                Dim str_Lot_Number As String

                ' Fetches the document row by id and shop. Rows(0) is read directly, so every
                ' result must have a matching row in the document table.
                strsqlDocument = "SELECT * FROM document WHERE documentid=" & objData(i).DocumentID & " AND shopid=" & objData(i).DocumentShopID
                dtDocument = objDB.List(strsqlDocument, objCnn)

                str_Lot_Number = ""

                ' ExtraText1 is shown as the lot number and passed in the link; a null value gives
                ' an empty string.
                If Not IsDBNull(dtDocument.Rows(0)("ExtraText1")) Then
                    str_Lot_Number = dtDocument.Rows(0)("ExtraText1")
                Else
                    str_Lot_Number = ""
                End If

                ' The row number is the absolute index plus one, so page 2 starts at 2001.
                mySB.Append("<td style=""text-align:center;"">" & i + 1 & "</td>")
                ' The link carries the chosen document's id, shop, status, number and lot, plus
                ' PB=1. It also carries this page's own DocumentID and DocumentShopID as
                ' OldDocumentID and OldDocumentShopID. Each value is url-encoded separately.
                Dim strDocumentLink As String = strLinkPrintBarcode & "&DocumentID=" & HttpUtility.UrlEncode(CStr(objData(i).DocumentID)) & "&DocumentShopID=" & HttpUtility.UrlEncode(CStr(objData(i).DocumentShopID)) & "&OldDocumentID=" & HttpUtility.UrlEncode(Request.QueryString("DocumentID")) & "&OldDocumentShopID=" & HttpUtility.UrlEncode(Request.QueryString("DocumentShopID")) & "&DocumentStatus=" & HttpUtility.UrlEncode(CStr(objData(i).DocumentStatus)) & "&DocumentNumber=" & HttpUtility.UrlEncode(objData(i).DocumentNumber) & "&LotNumber=" & HttpUtility.UrlEncode(str_Lot_Number) & "&PB=1"
                ' Clicking sends the window that opened the parent frame (window.parent.opener) to
                ' the print page, then closes this window, so the page expects to be shown as a
                ' popup. The link is JavaScript-string encoded here, and the whole handler is
                ' attribute-encoded on the next line, one layer for each context.
                Dim strOnClick As String = "javascript:window.parent.opener.document.location.href='" & HttpUtility.JavaScriptStringEncode(strDocumentLink) & "';window.close();"

                mySB.Append("<td><a href=""#"" onclick=""" & HttpUtility.HtmlAttributeEncode(strOnClick) & """>" & HttpUtility.HtmlEncode(objData(i).DocumentNumber) & "</a></td>")
                ' Dates are shown day first, for example 05/03/2024.
                mySB.Append("<td>" & Format(objData(i).DocumentDate, "dd/MM/yyyy") & "</td>")
                mySB.Append("<td>" & HttpUtility.HtmlEncode(str_Lot_Number) & "</td>")
                mySB.Append("<td>" & HttpUtility.HtmlEncode(objData(i).DocumentNote) & "</td>")


                mySB.Append("</tr>")
            Next

        End If

        mySB.Append("</tbody>")
        mySB.Append("<tfoot>")
        mySB.Append("<tr>")
        mySB.Append("<td colspan=""6"">")
        mySB.Append("<div class=""pagination"">")

        ' One option per page, with the current page selected. With no results, display stays 0
        ' and the select has no options.
        mySB.Append("<select name=""ddlDisplay"" id=""ddlDisplay"" style=""width:50px;"" onchange=""submit()"">")
        For i = 1 To display
            If i = displayPageNo Then
                mySB.Append("<option value=""" & i & """ selected=""selected"">" & i & "</option>")
            Else
                mySB.Append("<option value=""" & i & """>" & i & "</option>")
            End If
        Next
        mySB.Append("</select>")

        mySB.Append("</div>")
        mySB.Append("</td>")
        mySB.Append("</tr>")
        mySB.Append("</tfoot>")
        mySB.Append("</table>")

        ' The whole table, including the pager, is replaced on every search.
        Me.responseText.InnerHtml = mySB.ToString

    End Sub

#End Region

#Region "Region Show Year"

    ''' <summary>
    ''' Fills the start-year list from the shared year list, called with argument 3 and the current
    ''' language. Page_Load then selects the current year, so that year must be in the list, or
    ''' setting SelectedValue throws.
    ''' </summary>
    Sub ShowYear()

        RdoDocs_DdlYear.Items.Clear()

        Dim objData As List(Of ClsWebInventory.DropDownListDate_Data)
        objData = ClsWebInventory.Shops.DropDownListDate.Year(Me.langID, 3)

        If objData.Count > 0 Then
            For Index As Integer = 0 To objData.Count - 1
                Dim li As New ListItem

                li.Text = objData(Index).Text
                li.Value = objData(Index).Value

                RdoDocs_DdlYear.Items.Add(li)
            Next
        End If


    End Sub

    ''' <summary>
    ''' Same list as ShowYear, for the end-date year select.
    ''' </summary>
    Sub ShowDueYear()

        RdoDoce_DdlYear.Items.Clear()

        Dim objData As List(Of ClsWebInventory.DropDownListDate_Data)
        objData = ClsWebInventory.Shops.DropDownListDate.Year(Me.langID, 3)

        If objData.Count > 0 Then
            For Index As Integer = 0 To objData.Count - 1
                Dim li As New ListItem

                li.Text = objData(Index).Text
                li.Value = objData(Index).Value

                RdoDoce_DdlYear.Items.Add(li)
            Next
        End If
    End Sub

#End Region

#Region "Region Show Month"

    ''' <summary>
    ''' Fills the start-month list in the current language. Page_Load selects the current month
    ''' number in it.
    ''' </summary>
    Sub ShowMonth()

        RdoDocs_DdlMonth.Items.Clear()

        Dim objData As List(Of ClsWebInventory.DropDownListDate_Data)
        objData = ClsWebInventory.Shops.DropDownListDate.Month(Me.langID)

        If objData.Count > 0 Then
            For Index As Integer = 0 To objData.Count - 1
                Dim li As New ListItem

                li.Text = objData(Index).Text
                li.Value = objData(Index).Value

                RdoDocs_DdlMonth.Items.Add(li)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Same list as ShowMonth, for the end-date month select.
    ''' </summary>
    Sub ShowDueMonth()

        RdoDoce_DdlMonth.Items.Clear()

        Dim objData As List(Of ClsWebInventory.DropDownListDate_Data)
        objData = ClsWebInventory.Shops.DropDownListDate.Month(Me.langID)

        If objData.Count > 0 Then
            For Index As Integer = 0 To objData.Count - 1
                Dim li As New ListItem

                li.Text = objData(Index).Text
                li.Value = objData(Index).Value

                RdoDoce_DdlMonth.Items.Add(li)
            Next
        End If
    End Sub

#End Region

#Region "Region Show Day"

    ''' <summary>
    ''' Fills the start-day list. Page_Load selects day 1 in it on first load.
    ''' </summary>
    Sub ShowDay()

        RdoDocs_DdlDay.Items.Clear()

        Dim objData As List(Of ClsWebInventory.DropDownListDate_Data)
        objData = ClsWebInventory.Shops.DropDownListDate.Day(Me.langID)

        If objData.Count > 0 Then
            For Index As Integer = 0 To objData.Count - 1
                Dim li As New ListItem

                li.Text = objData(Index).Text
                li.Value = objData(Index).Value

                RdoDocs_DdlDay.Items.Add(li)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Same list as ShowDay, for the end-date day select, where Page_Load selects today.
    ''' </summary>
    Sub ShowDueDay()

        RdoDoce_DdlDay.Items.Clear()

        Dim objData As List(Of ClsWebInventory.DropDownListDate_Data)
        objData = ClsWebInventory.Shops.DropDownListDate.Day(Me.langID)

        If objData.Count > 0 Then
            For Index As Integer = 0 To objData.Count - 1
                Dim li As New ListItem

                li.Text = objData(Index).Text
                li.Value = objData(Index).Value

                RdoDoce_DdlDay.Items.Add(li)
            Next
        End If

    End Sub

#End Region

#Region "Region Show Document Status"

    ''' <summary>
    ''' Rebuilds the status select, keeping only the Approved entry from the list chosen by action.
    ''' Searches on this page therefore filter on that status. If the list has no Approved entry,
    ''' the select is left empty.
    ''' </summary>
    Sub ShowDocumentStatus(ByVal action As ActionSearchForm)

        Dim objListItem As ListItem
        Dim objData As List(Of ClsWebInventory.ListItem_Data)

        Select Case action
            Case Inventory_SearchDocumentForPrintBarcode.ActionSearchForm.SearchDocumentForCreateROPO
                objData = ClsWebInventory.Documents.Status(Me.langID, ClsWebInventory.Documents.ActionForm.SearchDocumentForCreateROPO)
            Case Inventory_SearchDocumentForPrintBarcode.ActionSearchForm.SearchDocumentNormal
                objData = ClsWebInventory.Documents.Status(Me.langID)
        End Select

        ddlDocumentStatus.Items.Clear()
        If objData.Count > 0 Then
            For Index As Integer = 0 To objData.Count - 1

                If objData(Index).Value = ClsWebInventory.Documents.DocumentStatus.Approved Then
                    objListItem = New ListItem

                    objListItem.Text = objData(Index).Text
                    objListItem.Value = objData(Index).Value

                    ddlDocumentStatus.Items.Add(objListItem)
                End If

            Next
        End If


    End Sub

#End Region

#Region "Region Shop Information"

    ''' <summary>
    ''' Fills ddlInv with the inventories the module lists for the staff role and document type. If
    ''' there are none, it falls back to GetInventoryView, using product level names and ids. It
    ''' finally selects the InvenID query value, which must match one of the listed ids.
    ''' </summary>
    Sub ShopInfo()

        Dim shopInfo As New List(Of ClsWebInventory.Shop_Data)
        Dim objTmpGroup As New List(Of POSInventoryPOROModule.ListInventory_Data)
        Dim Index As Integer

        objInv.ListInventoryName(Me.staffRoleID, Me.documentTypeID, objTmpGroup, "")

        If objTmpGroup.Count > 0 Then
            ddlInv.Items.Clear()
            ' The list was just cleared, so this check always passes.
            If ddlInv.Items.Count = 0 Then
                For Index = 0 To objTmpGroup.Count - 1
                    ddlInv.Items.Insert(Index, objTmpGroup(Index).InventoryName)
                    ddlInv.Items(Index).Value = objTmpGroup(Index).InventoryID
                Next
            End If
        Else
            shopInfo = ClsWebInventory.Shops.GetInventoryView(Me.objDB, Me.objCnn, Me.InvId, Me.staffRoleID)
            ddlInv.Items.Clear()
            ' Same as above: the list was just cleared, so it is filled from the fallback data.
            If ddlInv.Items.Count = 0 Then
                For Index = 0 To shopInfo.Count - 1
                    ddlInv.Items.Insert(Index, shopInfo(Index).ProductLevelName)
                    ddlInv.Items(Index).Value = shopInfo(Index).ProductLevelID
                Next
            End If
        End If

        If ddlInv.Items.Count > 0 Then
            ddlInv.SelectedValue = Request.QueryString("InvenID")
        End If

    End Sub

#End Region

#Region "Search Document "

    ''' <summary>
    ''' Builds the status and inventory filters, runs the search for the given document type, and
    ''' hands the result list to ShowReport. The documentTypeID parameter shadows the field of the
    ''' same name.
    ''' </summary>
    Sub SearchDocument(ByVal documentTypeID As DOCUMENTTYPE, ByVal docStatus As Integer, ByVal docInvID As Integer, ByVal startDate As Date, ByVal endDate As Date, ByVal vendorShopID As Integer)

        Dim err As String = ""
        Dim objData As List(Of POSInventoryPOROModule.SearchDocumentResult_Data)

        ' Checking Document 's Status
        Dim docStatusTmp As String = ""
        ' Turns the status into the string form the prefinish search takes; -1 becomes "-1".
        If docStatus = -1 Then
            docStatusTmp = -1
        Else
            docStatusTmp = docStatus
        End If

        ' Checking Document 's Inventory
        Dim objTmpInv As New List(Of POSInventoryPOROModule.ListInventory_Data)
        objInv.ListInventoryName(Me.staffRoleID, documentTypeID, objTmpInv, err)

        Dim docInventoryID As String = ""
        ' An inventory id of -1 means all inventories. It becomes a comma list of the ids returned
        ' by ListInventoryName; for example, ids 3, 5 and 9 give "3,5,9". An empty list leaves "".
        If docInvID = -1 Then
            If objTmpInv.Count > 0 Then
                For Index As Integer = 0 To objTmpInv.Count - 1
                    If docInventoryID = "" Then
                        docInventoryID = objTmpInv(Index).InventoryID
                    Else
                        docInventoryID = docInventoryID & "," & objTmpInv(Index).InventoryID
                    End If
                Next
            End If
        Else
            docInventoryID = docInvID
        End If

        objData = New List(Of POSInventoryPOROModule.SearchDocumentResult_Data)
        ' The prefinish search uses the status string and the dates. The received-from-PO search
        ' takes Completed as its first status, then the raw status, the dates, the inventory
        ' filter, -1, -1 and the vendor shop id.
        Select Case documentTypeID
            Case Inventory_SearchDocumentForPrintBarcode.DOCUMENTTYPE.PREFINISHDOCUMENT
                objData = objInv.PrefinishDocument_SearchDocument(docStatusTmp, startDate, endDate, docInventoryID)
            Case Inventory_SearchDocumentForPrintBarcode.DOCUMENTTYPE.RECIEVEDOCUMENTFROMPO
                objData = objInv.SearchROFromPODocument(ClsWebInventory.Documents.DocumentStatus.Completed, docStatus, startDate, endDate, docInventoryID, -1, -1, vendorShopID)
        End Select

        ShowReport(objData)

    End Sub

#End Region

#Region "Region Load newDocument"

    ''' <summary>
    ''' Returns the module's success flag; on success docData holds the loaded document. resultText
    ''' is passed ByRef, so whatever message the module writes reaches the caller.
    ''' </summary>
    Function LoadNewDocument(ByVal ShopID As Integer, ByVal DocID As Integer, ByVal oldShopID As Integer, ByVal oldDocID As Integer, ByRef resultText As String) As Boolean

        If Me.objInv.PrefinishDocument_LoadPrefinishDocument(DocID, ShopID, oldDocID, oldShopID, docData, resultText) = True Then
            Return True
        End If

        Return False

    End Function

#End Region

#Region "Region Show Document Status Name "

    ''' <summary>
    ''' Scans the whole status list, so if several entries share the id the last one wins. Returns
    ''' "" when no entry matches.
    ''' </summary>
    Function ShowStatusName(ByVal statusID As Integer, ByVal action As ActionSearchForm) As String

        Dim statusName As String = ""

        Dim objData As List(Of ClsWebInventory.ListItem_Data)
        Select Case action
            Case Inventory_SearchDocumentForPrintBarcode.ActionSearchForm.SearchDocumentForCreateROPO
                objData = ClsWebInventory.Documents.Status(Me.langID, ClsWebInventory.Documents.ActionForm.SearchDocumentForCreateROPO)
            Case Inventory_SearchDocumentForPrintBarcode.ActionSearchForm.SearchDocumentNormal
                objData = ClsWebInventory.Documents.Status(Me.langID)
        End Select

        If objData.Count > 0 Then
            For Index As Integer = 0 To objData.Count - 1
                If objData(Index).Value = statusID Then
                    statusName = objData(Index).Text
                End If
            Next
        End If

        Return statusName

    End Function


#End Region

#Region "Region Page Unload"

    ''' <summary>
    ''' Closes the connection opened in Page_Load, once per request.
    ''' </summary>
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        objCnn.Close()
    End Sub

#End Region

#Region "Region Button Search Event"

    ''' <summary>
    ''' Searches only when all six date selects have values above -1. Days are clamped to the month
    ''' length, as in the pager path.
    ''' </summary>
    Protected Sub btnSearchDocument_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearchDocument.ServerClick

        Dim DateFrom, DateTo As Date

        ' And, not AndAlso, so all six comparisons are evaluated. Each SelectedValue string is
        ' converted to a number before it is compared with -1.
        If RdoDocs_DdlYear.SelectedValue > -1 And RdoDocs_DdlMonth.SelectedValue > -1 And RdoDocs_DdlDay.SelectedValue > -1 And RdoDoce_DdlYear.SelectedValue > -1 And RdoDoce_DdlMonth.SelectedValue > -1 And RdoDoce_DdlDay.SelectedValue > -1 Then

            DateFrom = New Date(CInt(RdoDocs_DdlYear.SelectedValue), CInt(RdoDocs_DdlMonth.SelectedValue), Math.Min(CInt(RdoDocs_DdlDay.SelectedValue), Date.DaysInMonth(CInt(RdoDocs_DdlYear.SelectedValue), CInt(RdoDocs_DdlMonth.SelectedValue))))
            DateTo = New Date(CInt(RdoDoce_DdlYear.SelectedValue), CInt(RdoDoce_DdlMonth.SelectedValue), Math.Min(CInt(RdoDoce_DdlDay.SelectedValue), Date.DaysInMonth(CInt(RdoDoce_DdlYear.SelectedValue), CInt(RdoDoce_DdlMonth.SelectedValue))))

            Me.SearchDocument(CType(ddlDocumentType.SelectedValue, Inventory_SearchDocumentForPrintBarcode.DOCUMENTTYPE), ddlDocumentStatus.SelectedValue, ddlInv.SelectedValue, DateFrom, DateTo, Me.InvId)

        End If


    End Sub

#End Region

#Region "Region Button Back to Data Request And Order"

    ''' <summary>
    ''' Redirects to the page named by requestFormID with Action=LoadOldDocument and pms_url. It
    ''' passes on this page's DocumentID and DocumentShopID so the calling form can reopen the same
    ''' document.
    ''' </summary>
    Protected Sub btnBack_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBack.ServerClick

        Dim URL As String = ""

        URL = HttpUtility.UrlEncode(Me.requestFormID) & ".aspx?Action=" & ActionForm.LoadOldDocument & Me.pms_url
        Response.Redirect(URL & "&DocumentID=" & HttpUtility.UrlEncode(Request.QueryString("DocumentID")) & "&DocumentShopID=" & HttpUtility.UrlEncode(Request.QueryString("DocumentShopID")))

    End Sub

#End Region


End Class
