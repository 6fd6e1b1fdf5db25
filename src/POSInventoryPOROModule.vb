Namespace POSInventoryPOROModule
    Public Class ListInventory_Data
        Public InventoryID As Integer
        Public InventoryName As String
    End Class
    Public Class SearchDocumentResult_Data
        Public DocumentID As Integer
        Public DocumentShopID As Integer
        Public DocumentStatus As Integer
        Public DocumentNumber As String
        Public DocumentDate As String
        Public DocumentNote As String
    End Class
    Public Class PrefinishDocument_Data
        Inherits SearchDocumentResult_Data
    End Class
    Public Class POSInventoryPOROModule
        Public Const PrefinishDocumentTypeID As Integer = 12
        Private Const PrefinishDocumentQuery As String = "SELECT DocumentID, ShopID, DocumentStatus, DocumentNumber, DATE_FORMAT(DocumentDate, '%d/%m/%Y') AS DocumentDate, DocumentNote FROM Document WHERE DocumentTypeID = @p0 AND "
        Private objDB As CDBUtil
        Private objCnn As MySqlConnection
        ''' <summary>
        ''' Only the database helper and the connection are kept; every query in this class runs on
        ''' that one connection.
        ''' </summary>
        Public Sub New(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffID As Integer, ByVal invID As Integer, ByVal langID As Integer)
            Me.objDB = objDB
            Me.objCnn = objCnn
        End Sub
        Public Sub ListInventoryName(ByVal staffRoleID As Integer, ByVal documentTypeID As Integer, ByVal listInventory As List(Of ListInventory_Data), ByRef errorMessage As String)
            ' The inner join keeps only inventories linked to the role for this document type. An
            ' inventory with no such link is left out, unlike in Shops.GetInventoryView.
            Dim strSQL As String = "SELECT i.InventoryID, i.InventoryName FROM Inventory i INNER JOIN StaffRoleInventory r ON r.InventoryID = i.InventoryID WHERE r.StaffRoleID = @p0 AND r.DocumentTypeID = @p1 ORDER BY i.InventoryID"
            Try
                For Each dr As DataRow In objDB.List(strSQL, objCnn, staffRoleID, documentTypeID).Rows
                    listInventory.Add(New ListInventory_Data With {.InventoryID = dr("InventoryID"), .InventoryName = dr("InventoryName")})
                Next
            Catch ex As Exception
                errorMessage = ex.Message
            End Try
        End Sub
        Public Function PrefinishDocument_SearchDocument(ByVal status As String, ByVal startDate As Date, ByVal endDate As Date, ByVal inventoryIDs As String) As List(Of SearchDocumentResult_Data)
            Dim listResult As New List(Of SearchDocumentResult_Data)
            ' FIND_IN_SET matches InventoryID against a comma-separated list, so inventoryIDs
            ' "1,3" selects both inventories. A status of -1 turns off the status filter. BETWEEN
            ' includes both end dates.
            Dim strSQL As String = PrefinishDocumentQuery & "FIND_IN_SET(InventoryID, @p1) AND (@p2 = -1 OR DocumentStatus = @p2) AND DocumentDate BETWEEN @p3 AND @p4 ORDER BY DocumentDate, DocumentNumber"
            ' The values bind in order to @p0 through @p4. Passing .Date drops any time part, so a
            ' document on endDate itself still matches.
            For Each dr As DataRow In objDB.List(strSQL, objCnn, PrefinishDocumentTypeID, inventoryIDs, status, startDate.Date, endDate.Date).Rows
                listResult.Add(FillDocument(dr, New SearchDocumentResult_Data))
            Next
            Return listResult
        End Function
        Public Function PrefinishDocument_LoadPrefinishDocument(ByVal docID As Integer, ByVal shopID As Integer, ByVal oldDocID As Integer, ByVal oldShopID As Integer, ByVal docData As PrefinishDocument_Data, ByRef resultText As String) As Boolean
            ' The document is matched by ID and shop together. If several rows match, only the
            ' first is used.
            Dim dtDocument As DataTable = objDB.List(PrefinishDocumentQuery & "DocumentID = @p1 AND ShopID = @p2", objCnn, PrefinishDocumentTypeID, docID, shopID)
            If dtDocument.Rows.Count = 0 Then
                resultText = "Document " & docID & " of shop " & shopID & " not found"
                Return False
            End If
            ' The caller's docData is filled in place, and the Boolean return tells whether that
            ' happened.
            FillDocument(dtDocument.Rows(0), docData)
            Return True
        End Function
        ''' <summary>
        ''' The same object is returned so that a newly created record can be filled and added in
        ''' one expression. A null column value makes the assignment fail.
        ''' </summary>
        Private Function FillDocument(ByVal dr As DataRow, ByVal docData As SearchDocumentResult_Data) As SearchDocumentResult_Data
            docData.DocumentID = dr("DocumentID")
            ' The query's ShopID column is stored as DocumentShopID.
            docData.DocumentShopID = dr("ShopID")
            docData.DocumentStatus = dr("DocumentStatus")
            docData.DocumentNumber = dr("DocumentNumber")
            docData.DocumentDate = dr("DocumentDate")
            docData.DocumentNote = dr("DocumentNote")
            Return docData
        End Function
    End Class
End Namespace
