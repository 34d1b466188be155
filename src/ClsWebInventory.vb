Namespace ClsWebInventory

    ''' <summary>
    ''' Holds one inventory as AddShops copies it from a query row: the productlevel key and its
    ''' name.
    ''' </summary>
    Public Class Shop_Data
        Public ProductLevelID As Integer
        Public ProductLevelName As String
    End Class

    ''' <summary>
    ''' Text is what a list shows and Value is the number it posts back; Documents.Status and the
    ''' date lists fill both.
    ''' </summary>
    Public Class ListItem_Data
        Public Text As String
        Public Value As Integer
    End Class

    ''' <summary>
    ''' Adds no members; it gives the date lists their own element type.
    ''' </summary>
    Public Class DropDownListDate_Data
        Inherits ListItem_Data
    End Class

    Public Class Shops

        ' The inventories that a staff role works with, for any document type.
        Public Shared Function InventoryDefault(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffRoleID As Integer, ByVal shopData As List(Of Shop_Data), ByRef errMsg As String) As Boolean
            ' Errors from the query or from converting a row are returned as False with the
            ' message in errMsg instead of being raised; rows already appended to the caller's
            ' shopData before a failing row are not removed.
            Try
                ' DISTINCT folds together rows that differ only in document type, so each
                ' inventory of the role appears once, in ProductLevelID order.
                AddShops(objDB.List("SELECT DISTINCT p.ProductLevelID, p.ProductLevelName FROM staffroleinventory s INNER JOIN productlevel p ON p.ProductLevelID = s.ProductLevelID WHERE s.StaffRoleID = @StaffRoleID ORDER BY p.ProductLevelID", objCnn, New MySqlParameter("@StaffRoleID", staffRoleID)), shopData)
                Return True
            Catch ex As Exception
                errMsg = ex.Message
                Return False
            End Try
        End Function

        ' One inventory by its ID.
        Public Shared Function GetInventoryView(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal inventoryID As Integer, ByVal staffRoleID As Integer) As List(Of Shop_Data)
            ' Unlike InventoryDefault, errors are not caught here, so a failing query raises to
            ' the caller; an ID with no productlevel row gives an empty list.
            Dim shopData As New List(Of Shop_Data)
            AddShops(objDB.List("SELECT ProductLevelID, ProductLevelName FROM productlevel WHERE ProductLevelID = @ProductLevelID", objCnn, New MySqlParameter("@ProductLevelID", inventoryID)), shopData)
            Return shopData
        End Function

        Private Shared Sub AddShops(ByVal dt As DataTable, ByVal shopData As List(Of Shop_Data))
            For Each row As DataRow In dt.Rows
                ' The DataRow values are Object and are converted by late binding, which needs
                ' Option Strict off; a NULL name or a non-numeric ID throws here.
                shopData.Add(New Shop_Data With {.ProductLevelID = row("ProductLevelID"), .ProductLevelName = row("ProductLevelName")})
            Next
        End Sub

        Public Class DropDownListDate

            ' The last count years and this one.
            Public Shared Function Year(ByVal langID As Integer, ByVal count As Integer) As List(Of DropDownListDate_Data)
                ' Gives count + 1 entries, oldest first: in year Y, count 5 gives Y-5 through Y,
                ' six entries, each with its number as Text. A negative count gives an empty list
                ' because the loop never runs.
                Return Numbers(Now.Year - count, Now.Year, Nothing)
            End Function

            ' The twelve months, named in the language (1 Thai, else English).
            Public Shared Function Month(ByVal langID As Integer) As List(Of DropDownListDate_Data)
                ' Month i takes names(i - 1), so each array needs at least twelve entries.
                ' InvariantCulture's MonthNames has thirteen, the last one empty, and the 1 to 12
                ' loop never reaches it.
                Return Numbers(1, 12, If(langID = 1, {"มกราคม", "กุมภาพันธ์", "มีนาคม", "เมษายน", "พฤษภาคม", "มิถุนายน", "กรกฎาคม", "สิงหาคม", "กันยายน", "ตุลาคม", "พฤศจิกายน", "ธันวาคม"},
                                                System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat.MonthNames))
            End Function

            Public Shared Function Day(ByVal langID As Integer) As List(Of DropDownListDate_Data)
                ' Always returns 31 entries whatever month is chosen, so a day past the end of a
                ' short month can be picked.
                Return Numbers(1, 31, Nothing)
            End Function

            ' The numbers first to last, with their names where names() is given.
            Private Shared Function Numbers(ByVal first As Integer, ByVal last As Integer, ByVal names() As String) As List(Of DropDownListDate_Data)
                Dim objData As New List(Of DropDownListDate_Data)
                For i As Integer = first To last
                    ' names(i - 1) pairs Value i with the i-th name, so names only lines up when
                    ' first is 1; Year passes Nothing and gets the number itself as Text.
                    objData.Add(New DropDownListDate_Data With {.Text = If(names Is Nothing, CStr(i), names(i - 1)), .Value = i})
                Next
                Return objData
            End Function

        End Class

    End Class

    Public Class Documents

        ''' <summary>
        ''' SearchDocumentForCreateROPO narrows Status to approved documents; SearchDocumentNormal
        ''' keeps every status.
        ''' </summary>
        Enum ActionForm
            SearchDocumentForCreateROPO = 1
            SearchDocumentNormal = 2
        End Enum

        ''' <summary>
        ''' The values run 1 to 3 in order, and Status indexes its name arrays by value minus one,
        ''' so a new status needs a name at the matching place in both arrays.
        ''' </summary>
        Enum DocumentStatus
            Working = 1
            Approved = 2
            Completed = 3
        End Enum

        ' The document statuses in the language (1 Thai, else English); for creating a document, only those it can be made from.
        Public Shared Function Status(ByVal langID As Integer, Optional ByVal action As ActionForm = ActionForm.SearchDocumentNormal) As List(Of ListItem_Data)
            Dim names() As String = If(langID = 1, {"กำลังดำเนินการ", "อนุมัติแล้ว", "เสร็จสมบูรณ์"}, {"Working", "Approved", "Completed"})
            Dim objData As New List(Of ListItem_Data)
            For Each statusID As DocumentStatus In [Enum].GetValues(GetType(DocumentStatus))
                ' With SearchDocumentNormal every status passes; with SearchDocumentForCreateROPO
                ' only Approved (2) does, giving a single item whose Text is names(1).
                If action = ActionForm.SearchDocumentNormal Or statusID = DocumentStatus.Approved Then
                    objData.Add(New ListItem_Data With {.Text = names(statusID - 1), .Value = statusID})
                End If
            Next
            Return objData
        End Function

    End Class

End Namespace
