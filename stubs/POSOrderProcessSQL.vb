' Small working replacement for the maker's POSOrderProcessSQL library, which is not to be had: the SQL of
' the kitchen process rows of order lines, for the checker systems (OrderProcessDetailFront) and for the
' kitchen display system (KDS_OrderProcessDetailFront). Values are bound as MySqlParameters and the SQL runs
' on the caller's MySqlConnection and MySqlTransaction.
Imports MySql.Data.MySqlClient
Imports POSMySQL
Imports POSMySQL.POSControl
Imports POSTypeClass

Namespace POSOrderProcessSQL

    ''' <summary>
    ''' Kitchen process rows of order lines: amounts, comments, seats, moves, voids and the KDS list.
    ''' </summary>
    Public Class POSOrderProcessSQL

#Region "Checker systems (OrderProcessDetailFront)"
        ''' <summary>Sets the amount of the process row of an order line in a shop.</summary>
        Public Shared Sub UpdateAmountInOrderProcess(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, _
                                                     ByVal orderID As Integer, ByVal shopID As Integer, ByVal amount As Decimal, ByVal saleDate As Date)
            Dim args As New SqlArgs
            SqlRun.Execute(objCnn, Nothing, "Update OrderProcessDetailFront Set ProductAmount = " & args.Add(amount) & " Where ProductLevelID = " & args.Add(shopID) & _
                           " AND TransactionID = " & args.Add(transID) & " AND ComputerID = " & args.Add(transComID) & " AND OrderDetailID = " & args.Add(orderID), args)
        End Sub

        ''' <summary>
        ''' Gives the moved amount of an order line its own process row, linked to the new order line of the
        ''' target transaction; the process row of the source line keeps the rest.
        ''' </summary>
        Public Shared Sub MoveOrderProcessDetailToNewOrderProcessDetailFront(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                                             ByVal fromTransID As Integer, ByVal fromComID As Integer, ByVal fromOrderID As Integer, ByVal fromTableID As Integer, _
                                                                             ByVal toTransID As Integer, ByVal toComID As Integer, ByVal toOrderID As Integer, ByVal toTableID As Integer, _
                                                                             ByVal shopID As Integer, ByVal moveAmount As Decimal, ByVal saleDate As Date)
            Dim args As New SqlArgs
            Dim source As DataTable = SqlRun.Query(objCnn, Nothing, "Select * From OrderProcessDetailFront Where ProductLevelID = " & args.Add(shopID) & " AND TransactionID = " & _
                                                   args.Add(fromTransID) & " AND ComputerID = " & args.Add(fromComID) & " AND OrderDetailID = " & args.Add(fromOrderID), args)
            If source.Rows.Count = 0 Then Exit Sub
            args = New SqlArgs
            Dim newProcessID As Integer = CInt(SqlRun.Scalar(objCnn, Nothing, "Select IfNull(Max(ProcessID), 0) + 1 From OrderProcessDetailFront Where ProductLevelID = " & args.Add(shopID), args))
            args = New SqlArgs
            SqlRun.Execute(objCnn, Nothing, "Drop Temporary Table If Exists MoveOrderProcessTemp", Nothing)
            SqlRun.Execute(objCnn, Nothing, "Create Temporary Table MoveOrderProcessTemp Select * From OrderProcessDetailFront Where ProductLevelID = " & args.Add(shopID) & _
                           " AND ProcessID = " & args.Add(source.Rows(0)("ProcessID")), args)
            args = New SqlArgs
            SqlRun.Execute(objCnn, Nothing, "Update MoveOrderProcessTemp Set ProcessID = " & args.Add(newProcessID) & ", TransactionID = " & args.Add(toTransID) & _
                           ", ComputerID = " & args.Add(toComID) & ", OrderDetailID = " & args.Add(toOrderID) & ", TableID = " & args.Add(toTableID) & _
                           ", ProductAmount = " & args.Add(moveAmount), args)
            SqlRun.Execute(objCnn, Nothing, "Insert INTO OrderProcessDetailFront Select * From MoveOrderProcessTemp", Nothing)
            SqlRun.Execute(objCnn, Nothing, "Drop Temporary Table If Exists MoveOrderProcessTemp", Nothing)
            args = New SqlArgs
            SqlRun.Execute(objCnn, Nothing, "Update OrderProcessDetailFront Set ProductAmount = ProductAmount - " & args.Add(moveAmount) & " Where ProductLevelID = " & args.Add(shopID) & _
                           " AND ProcessID = " & args.Add(source.Rows(0)("ProcessID")), args)
            args = New SqlArgs
            SqlRun.Execute(objCnn, Nothing, "Update OrderDetailFront Set ProcessID = " & args.Add(newProcessID) & " Where TransactionID = " & args.Add(toTransID) & _
                           " AND ComputerID = " & args.Add(toComID) & " AND OrderDetailID = " & args.Add(toOrderID), args)
        End Sub
#End Region

#Region "Kitchen display system (KDS_OrderProcessDetailFront)"
        Private Shared Function JoinIDs(ByVal ids() As Integer) As String
            If ids Is Nothing Then Return ""
            Return String.Join(", ", ids)
        End Function

        ''' <summary>
        ''' Gives the KDS rows of order lines a status, the staff and the time (SQL text); with isDeleteRow they
        ''' are deleted instead. refreshText returns the KDS displays that showed them ("1, 3").
        ''' </summary>
        Public Shared Sub KDS_DeleteKDSOrderProcessDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal transID As Integer, _
                                                          ByVal transComID As Integer, ByVal groupOfOrderID As String, ByVal isDeleteRow As Boolean, ByVal processStatus As Integer, _
                                                          ByVal updateStaffID As Integer, ByVal updateDateTime As String, Optional ByRef refreshText As String = "")
            refreshText = KDSDisplayList(objCnn, objTrans, transID, transComID, groupOfOrderID)
            Dim args As New SqlArgs
            Dim where As String = " Where TransactionID = " & args.Add(transID) & " AND ComputerID = " & args.Add(transComID) & " AND OrderDetailID IN " & args.AddList(groupOfOrderID)
            If isDeleteRow Then
                SqlRun.Execute(objCnn, objTrans, "Delete From KDS_OrderProcessDetailFront" & where, args)
            Else
                SqlRun.Execute(objCnn, objTrans, "Update KDS_OrderProcessDetailFront Set ProcessStatus = " & args.Add(processStatus) & ", FinishStaffID = " & args.Add(updateStaffID) & _
                               ", FinishDateTime = " & args.Add(SqlRun.DateValue(updateDateTime)) & where, args)
            End If
        End Sub

        ''' <summary>Same as the comma-separated overload, for an array of order IDs.</summary>
        Public Shared Sub KDS_DeleteKDSOrderProcessDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal transID As Integer, _
                                                          ByVal transComID As Integer, ByVal orderID() As Integer, ByVal isDeleteRow As Boolean, ByVal processStatus As Integer, _
                                                          ByVal updateStaffID As Integer, ByVal updateDateTime As String, Optional ByRef refreshText As String = "")
            KDS_DeleteKDSOrderProcessDetail(dbUtil, objCnn, objTrans, transID, transComID, JoinIDs(orderID), isDeleteRow, processStatus, updateStaffID, updateDateTime, refreshText)
        End Sub

        ''' <summary>Marks the KDS rows of voided order lines with the void status, the staff and the time; refreshText returns their displays.</summary>
        Public Shared Sub KDS_VoidOrderProcessDetailFromOrderDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal groupOfOrderID As String, _
                                                                    ByVal transID As Integer, ByVal transComID As Integer, ByVal processStatus As Integer, ByVal updateStaffID As Integer, _
                                                                    ByVal updateDateTime As String, Optional ByRef refreshText As String = "")
            KDS_DeleteKDSOrderProcessDetail(dbUtil, objCnn, objTrans, transID, transComID, groupOfOrderID, False, processStatus, updateStaffID, updateDateTime, refreshText)
        End Sub

        ''' <summary>Same as the comma-separated overload, for an array of order IDs.</summary>
        Public Shared Sub KDS_VoidOrderProcessDetailFromOrderDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal orderID() As Integer, _
                                                                    ByVal transID As Integer, ByVal transComID As Integer, ByVal processStatus As Integer, ByVal updateStaffID As Integer, _
                                                                    ByVal updateDateTime As String, Optional ByRef refreshText As String = "")
            KDS_DeleteKDSOrderProcessDetail(dbUtil, objCnn, objTrans, transID, transComID, JoinIDs(orderID), False, processStatus, updateStaffID, updateDateTime, refreshText)
        End Sub

        Private Shared Function KDSDisplayList(ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal transID As Integer, ByVal transComID As Integer, ByVal groupOfOrderID As String) As String
            Dim args As New SqlArgs
            Dim dt As DataTable = SqlRun.Query(objCnn, objTrans, "Select Distinct KDSDisplayID From KDS_OrderProcessDetailFront Where TransactionID = " & args.Add(transID) & _
                                               " AND ComputerID = " & args.Add(transComID) & " AND OrderDetailID IN " & args.AddList(groupOfOrderID) & " AND KDSDisplayID <> 0 Order By KDSDisplayID", args)
            Dim ids As New List(Of String)
            For Each r As DataRow In dt.Rows
                ids.Add(CStr(r("KDSDisplayID")))
            Next
            Return String.Join(", ", ids)
        End Function

        ''' <summary>Sets the amount of the KDS row of an order line.</summary>
        Public Shared Sub KDS_UpdateAmountInKDSOrderProcess(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, _
                                                           ByVal orderID As Integer, ByVal amount As Decimal, ByVal saleDate As Date)
            Dim args As New SqlArgs
            SqlRun.Execute(objCnn, Nothing, "Update KDS_OrderProcessDetailFront Set Amount = " & args.Add(amount) & " Where TransactionID = " & args.Add(transID) & _
                           " AND ComputerID = " & args.Add(transComID) & " AND OrderDetailID = " & args.Add(orderID), args)
        End Sub

        ''' <summary>Sets the comment shown in the kitchen for an order line (the comments joined by ", ").</summary>
        Public Shared Sub KDS_UpdateOrderCommentInKDSOrderProcessDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, _
                                                                        ByVal orderID As Integer, ByVal comments() As String)
            Dim text As String = ""
            If comments IsNot Nothing Then text = String.Join(", ", comments)
            Dim args As New SqlArgs
            SqlRun.Execute(objCnn, Nothing, "Update KDS_OrderProcessDetailFront Set OrderComment = " & args.Add(text) & " Where TransactionID = " & args.Add(transID) & _
                           " AND ComputerID = " & args.Add(transComID) & " AND OrderDetailID = " & args.Add(orderID), args)
        End Sub

        ''' <summary>Sets the seat of the KDS rows of order lines (comma-separated IDs).</summary>
        Public Shared Sub KDS_UpdateSeatIDInOrderProcessDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal transID As Integer, _
                                                               ByVal transComID As Integer, ByVal groupOfOrderID As String, ByVal seatID As Integer, ByVal seatName As String)
            Dim args As New SqlArgs
            SqlRun.Execute(objCnn, objTrans, "Update KDS_OrderProcessDetailFront Set SeatID = " & args.Add(seatID) & ", SeatName = " & args.Add(seatName) & " Where TransactionID = " & _
                           args.Add(transID) & " AND ComputerID = " & args.Add(transComID) & " AND OrderDetailID IN " & args.AddList(groupOfOrderID), args)
        End Sub

        ''' <summary>Puts the KDS rows of an order line before every other row of the shop's sale date.</summary>
        Public Shared Sub KDS_SetDisplayOrderInKDSToFirst(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal transID As Integer, _
                                                          ByVal transComID As Integer, ByVal orderID As Integer, ByVal shopID As Integer, ByVal saleDate As String)
            Dim args As New SqlArgs
            Dim first As Object = SqlRun.Scalar(objCnn, objTrans, "Select Min(k.DisplayOrdering) From KDS_OrderProcessDetailFront k, OrderTransactionFront ot Where k.TransactionID = ot.TransactionID " & _
                                                " AND k.ComputerID = ot.ComputerID AND ot.ShopID = " & args.Add(shopID) & " AND ot.SaleDate = " & args.Add(SqlRun.DateValue(saleDate)), args)
            Dim newOrdering As Integer = 0
            If first IsNot Nothing Then newOrdering = CInt(first) - 1
            args = New SqlArgs
            SqlRun.Execute(objCnn, objTrans, "Update KDS_OrderProcessDetailFront Set DisplayOrdering = " & args.Add(newOrdering) & " Where TransactionID = " & args.Add(transID) & _
                           " AND ComputerID = " & args.Add(transComID) & " AND OrderDetailID = " & args.Add(orderID), args)
        End Sub

        ''' <summary>
        ''' Gives the moved amount of an order line its own KDS row, linked to the new order line of the target
        ''' transaction (its table and split name); the source row keeps the rest.
        ''' </summary>
        Public Shared Sub KDS_MoveKDSOrderProcessDetailToNewKDSOrderProcessDetailFront(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                                                       ByVal fromTransID As Integer, ByVal fromComID As Integer, ByVal fromOrderID As Integer, ByVal fromTableID As Integer, _
                                                                                       ByVal toTransID As Integer, ByVal toComID As Integer, ByVal toOrderID As Integer, ByVal toTableID As Integer, _
                                                                                       ByVal moveAmount As Decimal, ByVal saleDate As Date, ByVal isForSplitTransaction As Boolean, _
                                                                                       ByVal fromSplitName As String, ByVal toSplitName As String)
            Dim args As New SqlArgs
            Dim key As String = " Where TransactionID = " & args.Add(fromTransID) & " AND ComputerID = " & args.Add(fromComID) & " AND OrderDetailID = " & args.Add(fromOrderID)
            If SqlRun.Query(objCnn, Nothing, "Select OrderDetailID From KDS_OrderProcessDetailFront" & key, args).Rows.Count = 0 Then Exit Sub
            SqlRun.Execute(objCnn, Nothing, "Drop Temporary Table If Exists MoveKDSProcessTemp", Nothing)
            SqlRun.Execute(objCnn, Nothing, "Create Temporary Table MoveKDSProcessTemp Select * From KDS_OrderProcessDetailFront" & key, args)
            Dim copyArgs As New SqlArgs
            Dim sql As String = "Update MoveKDSProcessTemp Set TransactionID = " & copyArgs.Add(toTransID) & ", ComputerID = " & copyArgs.Add(toComID) & ", OrderDetailID = " & copyArgs.Add(toOrderID) & _
                                ", TableID = " & copyArgs.Add(toTableID) & ", Amount = " & copyArgs.Add(moveAmount)
            If isForSplitTransaction Then sql &= ", SplitName = " & copyArgs.Add(toSplitName)
            SqlRun.Execute(objCnn, Nothing, sql, copyArgs)
            SqlRun.Execute(objCnn, Nothing, "Insert INTO KDS_OrderProcessDetailFront Select * From MoveKDSProcessTemp", Nothing)
            SqlRun.Execute(objCnn, Nothing, "Drop Temporary Table If Exists MoveKDSProcessTemp", Nothing)
            Dim sourceArgs As New SqlArgs
            sql = "Update KDS_OrderProcessDetailFront Set Amount = Amount - " & sourceArgs.Add(moveAmount)
            If isForSplitTransaction Then sql &= ", SplitName = " & sourceArgs.Add(fromSplitName)
            SqlRun.Execute(objCnn, Nothing, sql & " Where TransactionID = " & sourceArgs.Add(fromTransID) & " AND ComputerID = " & sourceArgs.Add(fromComID) & " AND OrderDetailID = " & sourceArgs.Add(fromOrderID), sourceArgs)
            SqlRun.Execute(objCnn, Nothing, "Delete From KDS_OrderProcessDetailFront" & key & " AND Amount <= 0", args)
        End Sub

        ''' <summary>
        ''' Fills kdsDisplayList with the KDS ticket of a transaction: the header (ticket status and submit time)
        ''' and its lines in display order. Returns False with errMsg when the rows cannot be read.
        ''' </summary>
        Public Shared Function KDS_GetKDSDisplayListForTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal shopID As Integer, ByVal saleDate As Date, _
                                                                   ByVal transID As Integer, ByVal transComID As Integer, ByVal displayType As Data_KDSDisplay.DisplayType, _
                                                                   ByVal orderingType As Data_KDSDisplay.OrderingType, ByRef kdsDisplayList As List(Of Data_KDSDisplay), _
                                                                   ByRef errMsg As String) As Boolean
            kdsDisplayList = New List(Of Data_KDSDisplay)
            Dim dt As DataTable
            Try
                Dim args As New SqlArgs
                dt = SqlRun.Query(objCnn, Nothing, "Select k.*, IfNull(p.ProductName, od.OtherFoodName) as ProductName, IfNull(od.ProductSetType, 0) as ProductSetType, " & _
                                  " IfNull(t.TableName, '') as TableName From KDS_OrderProcessDetailFront k " & _
                                  " LEFT OUTER JOIN OrderDetailFront od ON od.TransactionID = k.TransactionID AND od.ComputerID = k.ComputerID AND od.OrderDetailID = k.OrderDetailID " & _
                                  " LEFT OUTER JOIN Products p ON p.ProductID = k.ProductID LEFT OUTER JOIN TableNo t ON t.TableID = k.TableID " & _
                                  "Where k.TransactionID = " & args.Add(transID) & " AND k.ComputerID = " & args.Add(transComID) & _
                                  " Order By k.DisplayOrdering, k.SubmitOrderDateTime, k.OrderDetailID", args)
            Catch ex As Exception
                errMsg = ex.Message
                Return False
            End Try
            If dt.Rows.Count > 0 Then
                Dim display As New Data_KDSDisplay
                display.KDSHeader.KDSStatus = CInt(dt.Rows(0)("KDSDisplayStatus"))
                display.KDSHeader.SubmitOrderDateTime = If(IsDBNull(dt.Rows(0)("SubmitOrderDateTime")), Date.MinValue, CDate(dt.Rows(0)("SubmitOrderDateTime")))
                For Each r As DataRow In dt.Rows
                    Dim detail As New Data_KDSDetail
                    detail.OrderDetailID = CInt(r("OrderDetailID"))
                    detail.ProductID = CInt(r("ProductID"))
                    detail.ProductName = If(IsDBNull(r("ProductName")), "", CStr(r("ProductName")))
                    detail.ProductHeaderName = CStr(r("ProductHeaderName"))
                    detail.ProductSetType = CInt(r("ProductSetType"))
                    detail.ProductAmount = CDec(r("Amount"))
                    detail.TableID = CInt(r("TableID"))
                    detail.DisplayTableName = CStr(r("TableName"))
                    detail.KDSOrderNo = CInt(r("KDSOrderNo"))
                    detail.KDSStatus = CInt(r("ProcessStatus"))
                    detail.KDSStep = CInt(r("KDSStep"))
                    display.KDSDetailList.Add(detail)
                Next
                kdsDisplayList.Add(display)
            End If
            errMsg = ""
            Return True
        End Function
#End Region

    End Class

End Namespace
