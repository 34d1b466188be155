Namespace POSInventoryPOROModule

    ''' <summary>
    ''' InventoryID and InventoryName carry ProductLevelID and ProductLevelName from the
    ''' productlevel table.
    ''' </summary>
    Public Class ListInventory_Data
        Public InventoryID As Integer
        Public InventoryName As String
    End Class

    ''' <summary>
    ''' One document row. DocumentShopID holds its ShopID, and DocumentID and ShopID are used
    ''' together as the key, as the load query and the purchase-order join show.
    ''' </summary>
    Public Class SearchDocumentResult_Data
        Public DocumentID As Integer
        Public DocumentShopID As Integer
        Public DocumentStatus As Integer
        Public DocumentNumber As String
        Public DocumentDate As Date
        Public DocumentNote As String
    End Class

    ''' <summary>
    ''' Adds no members; it is the object that PrefinishDocument_LoadPrefinishDocument fills in
    ''' place.
    ''' </summary>
    Public Class PrefinishDocument_Data
        Inherits SearchDocumentResult_Data
    End Class

    Public Class POSInventoryPOROModule

        ''' <summary>
        ''' Values of the document table's DocumentTypeID column that the two searches and the
        ''' loader filter on.
        ''' </summary>
        Const PREFINISHDOCUMENT As Integer = 12
        Const RECIEVEDOCUMENTFROMPO As Integer = 2

        ' {0}: joined tables, {1}: further conditions.
        Const SearchSQL As String = "SELECT d.DocumentID, d.ShopID, d.DocumentStatus, d.DocumentNumber, d.DocumentDate, d.DocumentNote FROM document d {0} " &
            "WHERE d.DocumentTypeID = @DocumentTypeID AND FIND_IN_SET(d.ProductLevelID, @InventoryIDs) > 0 AND (@Status = -1 OR d.DocumentStatus = @Status) " &
            "AND d.DocumentDate BETWEEN @StartDate AND @EndDate {1} ORDER BY d.DocumentDate, d.DocumentID"

        ''' <summary>
        ''' Both are set once by the constructor and shared by every query of the instance.
        ''' </summary>
        Dim objDB As POSMySQL.POSControl.CDBUtil
        Dim objCnn As MySqlConnection

        Public Sub New(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffID As Integer, ByVal inventoryID As Integer, ByVal langID As Integer)
            Me.objDB = objDB
            Me.objCnn = objCnn
        End Sub

        ' The inventories that a staff role works with for a document type.
        Public Function ListInventoryName(ByVal staffRoleID As Integer, ByVal documentTypeID As Integer, ByVal objList As List(Of ListInventory_Data), ByRef errMsg As String) As Boolean
            ' Failures are returned as False with the message in errMsg. Unlike InventoryDefault,
            ' rows are filtered by document type as well as by role, and they are not made
            ' distinct.
            Try
                Dim dt As DataTable = objDB.List("SELECT p.ProductLevelID, p.ProductLevelName FROM staffroleinventory s INNER JOIN productlevel p ON p.ProductLevelID = s.ProductLevelID " &
                    "WHERE s.StaffRoleID = @StaffRoleID AND s.DocumentTypeID = @DocumentTypeID ORDER BY p.ProductLevelID", objCnn,
                    New MySqlParameter("@StaffRoleID", staffRoleID), New MySqlParameter("@DocumentTypeID", documentTypeID))
                For Each row As DataRow In dt.Rows
                    objList.Add(New ListInventory_Data With {.InventoryID = row("ProductLevelID"), .InventoryName = row("ProductLevelName")})
                Next
                Return True
            Catch ex As Exception
                errMsg = ex.Message
                Return False
            End Try
        End Function

        ' Prefinish documents of the comma list of inventories, dated startDate to endDate; status -1 takes any.
        Public Function PrefinishDocument_SearchDocument(ByVal status As Integer, ByVal startDate As Date, ByVal endDate As Date, ByVal inventoryIDs As String) As List(Of SearchDocumentResult_Data)
            ' Passes no joins and no extra conditions, so only the common filters of SearchSQL
            ' apply.
            Return SearchDocument(PREFINISHDOCUMENT, "", "", status, startDate, endDate, inventoryIDs)
        End Function

        ' Documents received from a purchase order, as above, narrowed by their purchase order's status and keys and their vendor shop; -1 takes any.
        Public Function SearchROFromPODocument(ByVal poStatus As Integer, ByVal status As Integer, ByVal startDate As Date, ByVal endDate As Date, ByVal inventoryIDs As String, ByVal poDocumentID As Integer, ByVal poShopID As Integer, ByVal vendorShopID As Integer) As List(Of SearchDocumentResult_Data)
            ' The inner join pairs each received document with its purchase order through
            ' DocumentIDRef and DocIDRefShopID, so a document whose reference matches no row is
            ' dropped whatever the filters say. Each extra condition has an "= -1" escape:
            ' poStatus 3 with the other three at -1 keeps only documents whose order has status 3.
            Return SearchDocument(RECIEVEDOCUMENTFROMPO, "INNER JOIN document po ON po.DocumentID = d.DocumentIDRef AND po.ShopID = d.DocIDRefShopID",
                "AND (@POStatus = -1 OR po.DocumentStatus = @POStatus) AND (@PODocumentID = -1 OR po.DocumentID = @PODocumentID) " &
                "AND (@POShopID = -1 OR po.ShopID = @POShopID) AND (@VendorShopID = -1 OR d.VendorShopID = @VendorShopID)",
                status, startDate, endDate, inventoryIDs, New MySqlParameter("@POStatus", poStatus), New MySqlParameter("@PODocumentID", poDocumentID),
                New MySqlParameter("@POShopID", poShopID), New MySqlParameter("@VendorShopID", vendorShopID))
        End Function

        ' Loads a prefinish document into docData; False, with the reason in resultText, where there is none.
        Public Function PrefinishDocument_LoadPrefinishDocument(ByVal documentID As Integer, ByVal shopID As Integer, ByVal oldDocumentID As Integer, ByVal oldShopID As Integer, ByVal docData As PrefinishDocument_Data, ByRef resultText As String) As Boolean
            ' The type filter treats an existing document of another type as missing; for example,
            ' a received document gives False here.
            Dim dt As DataTable = objDB.List("SELECT DocumentID, ShopID, DocumentStatus, DocumentNumber, DocumentDate, DocumentNote FROM document " &
                "WHERE DocumentID = @DocumentID AND ShopID = @ShopID AND DocumentTypeID = @DocumentTypeID", objCnn,
                New MySqlParameter("@DocumentID", documentID), New MySqlParameter("@ShopID", shopID), New MySqlParameter("@DocumentTypeID", PREFINISHDOCUMENT))
            If dt.Rows.Count = 0 Then
                resultText = "No prefinish document " & documentID & " of shop " & shopID
                Return False
            End If
            ' docData is filled in place so the caller keeps its own object. When False is
            ' returned, nothing is written to it, so it keeps any earlier values.
            FillDocument(dt.Rows(0), docData)
            Return True
        End Function

        ''' <summary>
        ''' SearchSQL takes the joins in {0} and the extra conditions in {1}, both as fixed text
        ''' from this class. Values from callers go in only as parameters. FIND_IN_SET matches
        ''' ProductLevelID against the comma list: "1,3" takes inventories 1 and 3, "1, 3" stops 3
        ''' from matching because of the space, and an empty list matches nothing.
        ''' </summary>
        Private Function SearchDocument(ByVal documentTypeID As Integer, ByVal joins As String, ByVal conditions As String, ByVal status As Integer, ByVal startDate As Date, ByVal endDate As Date, ByVal inventoryIDs As String, ByVal ParamArray parameters() As MySqlParameter) As List(Of SearchDocumentResult_Data)
            ' The caller's parameters come first and the common ones after; the names differ, so
            ' their order does not matter. .Date drops the time part, so BETWEEN covers whole days
            ' only where DocumentDate carries no time.
            Dim dt As DataTable = objDB.List(String.Format(SearchSQL, joins, conditions), objCnn,
                parameters.Concat({New MySqlParameter("@DocumentTypeID", documentTypeID), New MySqlParameter("@InventoryIDs", inventoryIDs), New MySqlParameter("@Status", status),
                                   New MySqlParameter("@StartDate", startDate.Date), New MySqlParameter("@EndDate", endDate.Date)}).ToArray())
            Dim objData As New List(Of SearchDocumentResult_Data)
            For Each row As DataRow In dt.Rows
                Dim docData As New SearchDocumentResult_Data
                FillDocument(row, docData)
                objData.Add(docData)
            Next
            Return objData
        End Function

        Private Sub FillDocument(ByVal row As DataRow, ByVal docData As SearchDocumentResult_Data)
            docData.DocumentID = row("DocumentID")
            docData.DocumentShopID = row("ShopID")
            docData.DocumentStatus = row("DocumentStatus")
            docData.DocumentNumber = row("DocumentNumber")
            docData.DocumentDate = row("DocumentDate")
            ' Only DocumentNote is checked for NULL and turned into an empty string; a NULL in any
            ' other column throws on conversion.
            docData.DocumentNote = If(IsDBNull(row("DocumentNote")), "", row("DocumentNote"))
        End Sub

    End Class

End Namespace
