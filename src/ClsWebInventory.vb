Namespace ClsWebInventory
    ''' <summary>
    ''' Holds a display text and an integer value for one list entry; Text is filled with converted
    ''' numbers as well as names.
    ''' </summary>
    Public Class ListItem_Data
        Public Text As String
        Public Value As Integer
    End Class
    Public Class DropDownListDate_Data
        Inherits ListItem_Data
    End Class
    Public Class Shop_Data
        Public ProductLevelID As Integer
        Public ProductLevelName As String
    End Class
    ''' <summary>
    ''' Shops builds inventory lists and date pickers, with langID 1 selecting Thai texts and other
    ''' values selecting the invariant culture.
    ''' </summary>
    Public Class Shops
        ''' <summary>
        ''' GetInventoryView builds its own list before AddRange runs, so listShop is left unchanged
        ''' when the query fails. Passing 0 as invID means only the role's linked inventories, plus
        ''' any inventory with ID 0, are listed.
        ''' </summary>
        Public Shared Sub InventoryDefault(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffRoleID As Integer, ByVal listShop As List(Of Shop_Data), ByRef errorText As String)
            Try
                listShop.AddRange(GetInventoryView(objDB, objCnn, 0, staffRoleID))
            Catch ex As Exception
                errorText = ex.Message
            End Try
        End Sub
        Public Shared Function GetInventoryView(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal invID As Integer, ByVal staffRoleID As Integer) As List(Of Shop_Data)
            Dim listShop As New List(Of Shop_Data)
            ' An inventory is listed if it is the one asked for by ID or if the staff role is
            ' linked to it in any document type. The IN subquery returns each inventory once even
            ' when it has several links.
            Dim strSQL As String = "SELECT InventoryID, InventoryName FROM Inventory WHERE InventoryID = @p0 OR InventoryID IN (SELECT InventoryID FROM StaffRoleInventory WHERE StaffRoleID = @p1) ORDER BY InventoryID"
            For Each dr As DataRow In objDB.List(strSQL, objCnn, invID, staffRoleID).Rows
                listShop.Add(New Shop_Data With {.ProductLevelID = dr("InventoryID"), .ProductLevelName = dr("InventoryName")})
            Next
            Return listShop
        End Function
        Public Class DropDownListDate
            Public Shared Function Year(ByVal langID As Integer, ByVal startYear As Integer, ByVal endYear As Integer) As List(Of DropDownListDate_Data)
                Dim listYear As New List(Of DropDownListDate_Data)
                ' Years run from startYear years back to endYear years ahead, inclusive. With
                ' startYear 2 and endYear 1 that gives four entries.
                For i As Integer = Now.Year - startYear To Now.Year + endYear
                    ' Thai text shows the Buddhist era year, which is the Gregorian year plus 543,
                    ' while Value stays Gregorian. So the year Y is stored as Y and shown as Y +
                    ' 543.
                    listYear.Add(New DropDownListDate_Data With {.Value = i, .Text = If(langID = 1, i + 543, i)})
                Next
                Return listYear
            End Function
            Public Shared Function Month(ByVal langID As Integer) As List(Of DropDownListDate_Data)
                Dim listMonth As New List(Of DropDownListDate_Data)
                ' The invariant MonthNames array has 13 entries with an empty last one; the loop
                ' below reads only indexes 0 to 11.
                Dim monthNames() As String = If(langID = 1, {"มกราคม", "กุมภาพันธ์", "มีนาคม", "เมษายน", "พฤษภาคม", "มิถุนายน", "กรกฎาคม", "สิงหาคม", "กันยายน", "ตุลาคม", "พฤศจิกายน", "ธันวาคม"}, CultureInfo.InvariantCulture.DateTimeFormat.MonthNames)
                For i As Integer = 1 To 12
                    listMonth.Add(New DropDownListDate_Data With {.Value = i, .Text = monthNames(i - 1)})
                Next
                Return listMonth
            End Function
            Public Shared Function Day(ByVal langID As Integer) As List(Of DropDownListDate_Data)
                Dim listDay As New List(Of DropDownListDate_Data)
                ' Every list offers days 1 to 31 whatever the month, so checking that a date
                ' really exists is left to the caller.
                For i As Integer = 1 To 31
                    listDay.Add(New DropDownListDate_Data With {.Value = i, .Text = i})
                Next
                Return listDay
            End Function
        End Class
    End Class
    Public Class Documents
        Public Enum ActionForm
            SearchDocument = 1
        End Enum
        ''' <summary>
        ''' Values are 1-based positions in statusNames: 1 Approved, 2 Working, 3 Cancelled.
        ''' </summary>
        Public Shared Function Status(ByVal langID As Integer, Optional ByVal action As ActionForm = 0) As List(Of ListItem_Data)
            Dim statusNames() As String = If(langID = 1, {"อนุมัติ", "รออนุมัติ", "ยกเลิก"}, {"Approved", "Working", "Cancelled"})
            Dim listStatus As New List(Of ListItem_Data)
            ' The search form limits the list to its first entry, Approved. The default action of
            ' 0 lists all three.
            For i As Integer = 1 To If(action = ActionForm.SearchDocument, 1, statusNames.Length)
                listStatus.Add(New ListItem_Data With {.Value = i, .Text = statusNames(i - 1)})
            Next
            Return listStatus
        End Function
    End Class
End Namespace
