Imports System.Data
Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl

Namespace POSInventoryPOROModule

    ''' <summary>
    ''' These values are what DocumentBatch.BatchStatus stores; the working-batch search hard-codes
    ''' 0, 1 and 2 for New, Save and WaitingStoreItem, and Documents.Status lists others by name, so
    ''' renumbering a member changes which batches those searches match.
    ''' </summary>
    Public Enum DocumentBatchStatus
        [New] = 0
        Save = 1
        WaitingStoreItem = 2
        Pause = 3
        Approve = 4
        Void = 99
        PO = 5
    End Enum

    Public Class DocumentBatch_Data
        Public DocumentBatchID As Integer
        Public DocumentShopID As Integer
        Public BatchStatus As Integer
    End Class

    Public Class SearchDocumentBatchResult_Data
        Inherits DocumentBatch_Data
        Public BatchNumber As String
        Public BatchDate As Date
        Public BatchDeliveryDate As Date
        Public BatchNote As String
    End Class

    Public Class RequestAndPrepareBatch_Data
        Public RequestBatchData As New DocumentBatch_Data
    End Class

    Public Class ListInventory_Data
    End Class

    Public Class Material_Data
        Public MaterialCode As String
        Public MaterialName As String
        Public UnitLargeName As String
    End Class

    Public Class MaterialDisplay_Data
        Public MaterialData As Material_Data
        Public TotalDisplayAmount As Decimal
    End Class

    Public Class SummaryMaterialInDocumentMatrixForm_Data
        Public MaterialGroupID As Integer
        Public MaterialGroupName As String
        Public MaterialDeptID As Integer
        Public MaterialDeptName As String
        Public MaterialDisplayData As MaterialDisplay_Data
    End Class

    Public Class PrefinishStandardMaterial_Data
        Public MaterialData As Material_Data
        Public StandardDisplayAmount As Decimal
    End Class

    Public Class POSInventoryPOROModule

        ''' <summary>
        ''' These are set once by the constructor and shared by every query: staffID drives the
        ''' role-right checks and the onlyThisStaff filter, and inventoryID drives the working-batch
        ''' search.
        ''' </summary>
        Dim objDB As CDBUtil
        Dim objCnn As MySqlConnection
        Dim staffID As Integer
        Dim inventoryID As Integer

        ' The requested materials (r) of the batches whose "DocumentBatchID-DocumentShopID" stands in the list @p0.
        Const SelectedBatches As String = " WHERE FIND_IN_SET(CONCAT(r.DocumentBatchID, '-', r.DocumentShopID), @p0)"

        Public Sub New(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffID As Integer, ByVal inventoryID As Integer, ByVal langID As Integer)
            Me.objDB = objDB
            Me.objCnn = objCnn
            Me.staffID = staffID
            Me.inventoryID = inventoryID
        End Sub

        Public ReadOnly Property DocumentHasPreFinishFeature As Boolean
            Get
                ' Queried anew on each read, it takes the first ProgramSetting row's first column
                ' as a Boolean, so the table must hold a row or this throws.
                Return objDB.List("SELECT HasPrefinishFeature FROM ProgramSetting", objCnn).Rows(0)(0)
            End Get
        End Property

        Public ReadOnly Property StaffCanPODocument As Boolean
            Get
                Return StaffRoleRight("CanPO")
            End Get
        End Property

        Public ReadOnly Property StaffCanApproveDocument As Boolean
            Get
                Return StaffRoleRight("CanApprove")
            End Get
        End Property

        Public ReadOnly Property StaffCanCancelDocument As Boolean
            Get
                Return StaffRoleRight("CanCancel")
            End Get
        End Property

        Private Function StaffRoleRight(ByVal rightColumn As String) As Boolean
            ' The column name is spliced into the query text, so rightColumn must be one of the
            ' fixed names the three properties pass; a staff ID with no matching row gives False.
            Dim dtRight As DataTable = objDB.List("SELECT r." & rightColumn & " FROM Staffs s INNER JOIN StaffRole r ON r.StaffRoleID = s.StaffRoleID WHERE s.StaffID = @p0", objCnn, staffID)
            Return dtRight.Rows.Count > 0 AndAlso dtRight.Rows(0)(0)
        End Function

        Private Function SearchBatch(ByVal condition As String, ByVal ParamArray values() As Object) As List(Of SearchDocumentBatchResult_Data)
            Dim listBatch As New List(Of SearchDocumentBatchResult_Data)
            ' condition is spliced after WHERE and its @p placeholders are bound from values by
            ' position through CDBUtil.List; rows come oldest first by date, then by number, which
            ' the working-batch search relies on.
            For Each row As DataRow In objDB.List("SELECT * FROM DocumentBatch WHERE " & condition & " ORDER BY BatchDate, BatchNumber", objCnn, values).Rows
                ' A NULL delivery date becomes Nothing, i.e. Date.MinValue, and a NULL note
                ' becomes empty text through DBNull.ToString.
                listBatch.Add(New SearchDocumentBatchResult_Data With {.DocumentBatchID = row("DocumentBatchID"), .DocumentShopID = row("DocumentShopID"),
                    .BatchNumber = row("BatchNumber"), .BatchDate = row("BatchDate"), .BatchStatus = row("BatchStatus"),
                    .BatchDeliveryDate = If(IsDBNull(row("BatchDeliveryDate")), Nothing, row("BatchDeliveryDate")), .BatchNote = row("BatchNote").ToString()})
            Next
            Return listBatch
        End Function

        ' Batches of the document type and inventory whose status stands in statusList ("1,2,3"), by date and number.
        Public Function Batch_SearchRequestBatch(ByVal documentTypeID As Integer, ByVal statusList As String, ByVal startDate As Date, ByVal endDate As Date, ByVal inventoryID As Integer, ByVal onlyThisStaff As Boolean, ByVal inDateRange As Boolean) As List(Of SearchDocumentBatchResult_Data)
            Dim condition As String = "DocumentTypeID = @p0 AND InventoryID = @p1 AND FIND_IN_SET(BatchStatus, @p2)"
            If onlyThisStaff Then condition &= " AND StaffID = @p5"
            If inDateRange Then condition &= " AND BatchDate BETWEEN @p3 AND @p4"
            ' All six values are always passed so each placeholder keeps a fixed position (@p3 and
            ' @p4 the dates, @p5 the staff) whether or not its clause is added; a value whose
            ' placeholder is absent is bound but not referenced. A statusList of "1,3" matches
            ' Save and Pause through FIND_IN_SET.
            Return SearchBatch(condition, documentTypeID, inventoryID, statusList, startDate.Date, endDate.Date, staffID)
        End Function

        ' The newest batch of the type that the staff still works on (New, Save or WaitingStoreItem) in this inventory.
        Public Function Batch_SearchWorkingBatchForThisStaff(ByVal staffID As Integer, ByVal documentTypeID As Integer, ByRef found As Boolean, ByRef batchData As DocumentBatch_Data, ByRef resultText As String) As Boolean
            ' batchData starts as an empty object, so a not-found or failed search never hands
            ' back the caller's old batch.
            batchData = New DocumentBatch_Data
            Try
                ' The search uses the staffID argument rather than the stored one, but it uses the
                ' stored inventoryID.
                Dim listBatch As List(Of SearchDocumentBatchResult_Data) = SearchBatch("StaffID = @p0 AND DocumentTypeID = @p1 AND InventoryID = @p2 AND BatchStatus IN (0, 1, 2)", staffID, documentTypeID, inventoryID)
                found = listBatch.Count > 0
                ' The result is True whenever the query ran, found or not; found tells the two
                ' cases apart, and the last row is the newest by BatchDate and BatchNumber.
                If found Then batchData = listBatch(listBatch.Count - 1)
                Return True
            Catch ex As Exception
                resultText = ex.Message
                Return False
            End Try
        End Function

        Public Function RequestPrepareBatch_LoadDocumentBatchDetail(ByVal docID As Integer, ByVal shopID As Integer, ByVal oldDocID As Integer, ByVal oldShopID As Integer, ByVal batchData As RequestAndPrepareBatch_Data, ByRef resultText As String) As Boolean
            ' Reset before the query, so when the batch is missing or the query fails,
            ' RequestBatchData is an empty batch rather than the one loaded before.
            batchData.RequestBatchData = New DocumentBatch_Data
            Try
                Dim listBatch As List(Of SearchDocumentBatchResult_Data) = SearchBatch("DocumentBatchID = @p0 AND DocumentShopID = @p1", docID, shopID)
                If listBatch.Count = 0 Then
                    resultText = "Document " & docID & "-" & shopID & " not found"
                    Return False
                End If
                batchData.RequestBatchData = listBatch(0)
                Return True
            Catch ex As Exception
                resultText = ex.Message
                Return False
            End Try
        End Function

        Private Shared Function BatchKeys(ByVal batchIDs() As Integer, ByVal batchShopIDs() As Integer) As String
            ' Pairs each batch ID with the shop ID at the same index, e.g. {1, 2} and {1, 1} give
            ' "1-1,2-1", the format SelectedBatches matches; a batchShopIDs array shorter than
            ' batchIDs throws, and empty arrays give an empty list that matches no batch.
            Return String.Join(",", batchIDs.Select(Function(id, i) id & "-" & batchShopIDs(i)))
        End Function

        Private Shared Function NewMaterial(ByVal row As DataRow) As Material_Data
            ' Both summary queries select these three columns under these names, so renaming one
            ' in either query breaks this.
            Return New Material_Data With {.MaterialCode = row("MaterialCode"), .MaterialName = row("MaterialName"), .UnitLargeName = row("UnitLargeName")}
        End Function

        ' The requested materials of the batches summed per material, by group, dept and material code.
        Public Function SummaryMaterialReport_PrepareFromSelectRequestPrepareBatchReportMatrixForm(ByVal batchIDs() As Integer, ByVal batchShopIDs() As Integer, ByVal listInventory As List(Of ListInventory_Data), ByVal listSummary As List(Of SummaryMaterialInDocumentMatrixForm_Data), ByRef resultText As String) As Boolean
            Try
                ' Cleared first so the list holds only this call's rows; rows added before a
                ' failure stay in it.
                listSummary.Clear()
                ' Amounts are summed per material over all selected batches, e.g. 1 and 2 of the
                ' same material in batches 1-1 and 2-1 give one row of 3; ordering by group and
                ' dept keeps each group's and dept's rows together for the page's header rows.
                For Each row As DataRow In objDB.List("SELECT g.MaterialGroupID, g.MaterialGroupName, d.MaterialDeptID, d.MaterialDeptName, m.MaterialCode, m.MaterialName, m.UnitLargeName, SUM(r.Amount) AS Amount" &
                        " FROM BatchMaterial r INNER JOIN Materials m ON m.MaterialID = r.MaterialID INNER JOIN MaterialDept d ON d.MaterialDeptID = m.MaterialDeptID" &
                        " INNER JOIN MaterialGroup g ON g.MaterialGroupID = d.MaterialGroupID" & SelectedBatches & " GROUP BY m.MaterialID ORDER BY g.MaterialGroupID, d.MaterialDeptID, m.MaterialCode", objCnn, BatchKeys(batchIDs, batchShopIDs)).Rows
                    listSummary.Add(New SummaryMaterialInDocumentMatrixForm_Data With {.MaterialGroupID = row("MaterialGroupID"), .MaterialGroupName = row("MaterialGroupName"),
                        .MaterialDeptID = row("MaterialDeptID"), .MaterialDeptName = row("MaterialDeptName"),
                        .MaterialDisplayData = New MaterialDisplay_Data With {.MaterialData = NewMaterial(row), .TotalDisplayAmount = row("Amount")}})
                Next
                Return True
            Catch ex As Exception
                resultText = ex.Message
                Return False
            End Try
        End Function

        ' The raw materials that the batches' requested prefinish materials need by their standard recipes, summed per raw material.
        Public Function PrefinishDocument_StandardMaterialFromMultipleDocumentBatch(ByVal batchIDs() As Integer, ByVal batchShopIDs() As Integer, ByVal separateByBatch As Boolean, ByVal orderByMaterialCode As Boolean, ByVal includeZeroAmount As Boolean, ByVal listStandard As List(Of PrefinishStandardMaterial_Data), ByRef resultText As String) As Boolean
            ' Each requested prefinish amount is multiplied by each recipe line's raw amount, e.g.
            ' 2 prefinish units needing 0.75 of a raw material each give 1.5; requested materials
            ' with no recipe rows drop out through the inner join.
            Dim strSQL As String = "SELECT m.MaterialCode, m.MaterialName, m.UnitLargeName, SUM(r.Amount * p.Amount) AS Amount" &
                " FROM BatchMaterial r INNER JOIN PrefinishRecipe p ON p.PrefinishMaterialID = r.MaterialID INNER JOIN Materials m ON m.MaterialID = p.MaterialID" & SelectedBatches & " GROUP BY m.MaterialID"
            ' Adding the batch keys to GROUP BY gives one row per raw material and batch instead
            ' of one per raw material.
            If separateByBatch Then strSQL &= ", r.DocumentBatchID, r.DocumentShopID"
            ' HAVING refers to the SUM alias, dropping raw materials whose total comes to 0.
            If Not includeZeroAmount Then strSQL &= " HAVING Amount <> 0"
            strSQL &= If(orderByMaterialCode, " ORDER BY m.MaterialCode", " ORDER BY m.MaterialName")
            Try
                listStandard.Clear()
                For Each row As DataRow In objDB.List(strSQL, objCnn, BatchKeys(batchIDs, batchShopIDs)).Rows
                    listStandard.Add(New PrefinishStandardMaterial_Data With {.MaterialData = NewMaterial(row), .StandardDisplayAmount = row("Amount")})
                Next
                Return True
            Catch ex As Exception
                resultText = ex.Message
                Return False
            End Try
        End Function

    End Class

End Namespace
