' Reads and removes order data of a point-of-sale transaction in MySQL, keyed everywhere by the
' pair TransactionID and ComputerID. The read helpers fill DataTables for cloning, printing and
' process lookups. The delete helpers funnel into DeleteGroupOfOrderDetail, which clears one set
' of order detail IDs from every per-order table and then follows comment links. Array overloads
' join IDs into a comma list and hand it to the matching string overload. Writes run on the
' caller's MySqlTransaction, so the caller decides whether the combined deletes commit or roll
' back together.
Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl
Imports POSOrderProcessSQL.POSOrderProcessSQL

Partial Friend Class POSOrderMySQL

    ''' <summary>
    ''' Merges product-set link rows from two tables into one DataTable for cloning a transaction.
    ''' dtProductSetLinkField is only used to check whether the AmountInFlexiblePerUnit column
    ''' exists.
    ''' </summary>
    Public Shared Function GetProductLinkDetailForCloneTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, _
                                                                    ByVal dtProductSetLinkField As DataTable) As DataTable
        Dim AmountInFlexiblePerUnitField As String
        ' When the column is missing, a constant 1 is selected under the same name, so both UNION
        ' branches and all callers always see an AmountInFlexiblePerUnit column.
        If pRoMiSeUtil.pRoMiSeUtil.HasFieldInDataTable(dtProductSetLinkField, "AmountInFlexiblePerUnit") Then
            AmountInFlexiblePerUnitField = ", AmountInFlexiblePerUnit "
        Else
            AmountInFlexiblePerUnitField = ", 1 as AmountInFlexiblePerUnit "
        End If

        ' IsFromProductLinkDetail marks the source table: 0 for OrderSpaProductSetLinkDetail, 1
        ' for OrderProductLinkDetail, whose commission columns are filled with 0. Because that
        ' flag differs, UNION's removal of duplicate rows never merges a row from one table with a
        ' row from the other.
        Dim strSQL As String = "Select TransactionID, ComputerID, OrderDetailID, ProductID, OrderLinkID, CommissionPrice, CommissionPriceVAT,  " _
            & "PGroupID, SetGroupNo, 0 as IsFromProductLinkDetail " & AmountInFlexiblePerUnitField & "From OrderSpaProductSetLinkDetail " _
            & "Where TransactionID = " & transID & " AND ComputerID = " & transComID _
            & " UNION Select TransactionID, ComputerID, OrderDetailID, ProductID, OrderLinkID, 0, 0, PGroupID, SetGroupNo, " _
            & " 1 as IsFromProductLinkDetail " & AmountInFlexiblePerUnitField & "From OrderProductLinkDetail " _
            & "Where TransactionID = " & transID & " AND ComputerID = " & transComID
        Return dbUtil.List(strSQL, objCnn)
    End Function

    Public Shared Function GetCommentWithPriceDetailForCloneTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As DataTable

        ' The join to Products adds ProductCode to each comment-with-price row, and it drops any
        ' row whose ProductID has no product.
        Dim strSQL As String = "Select op.*, p.ProductCode From OrderCommentWithPriceDetail op, Products p Where op.TransactionID = " & transID _
            & " AND op.ComputerID = " & transComID & " AND op.ProductID = p.ProductID "
        Return dbUtil.List(strSQL, objCnn)
    End Function

    Public Shared Function UpdateOrderDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                                        ByVal orderID As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderAmount As Double, ByVal orderComment As String) As Integer
        Dim strSQL As String
        ' Only the comment text is passed through ReplaceSuitableStringForSQL; amount and IDs are
        ' concatenated as numbers. Price is left unchanged by this overload.
        strSQL = "Update OrderDetailFront Set Amount = " & orderAmount & ", Comment = '" & pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(orderComment) & "' " _
            & " Where OrderDetailID = " & orderID & " AND TransactionID = " & transID & " AND ComputerID = " & transComID
        UpdateOrderDetail = dbUtil.sqlExecute(strSQL, objCnn, objTrans)
    End Function

    '---------------------------------------------
    '- Modify to update Price
    '---------------------------------------------
    Public Shared Function UpdateOrderDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                                        ByVal orderID As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderAmount As Double, ByVal orderComment As String, ByVal pricePerUnit As Decimal) As Integer
        Dim strSQL As String
        ' Same update as the overload above, but it also overwrites Price with pricePerUnit.
        strSQL = "Update OrderDetailFront Set Amount = " & orderAmount & ", Comment = '" & pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(orderComment) & "', " _
            & "Price = " & pricePerUnit & " Where OrderDetailID = " & orderID & " AND TransactionID = " & transID & " AND ComputerID = " & transComID
        Return dbUtil.sqlExecute(strSQL, objCnn, objTrans)
    End Function

    Public Shared Function DeleteOrderTransactionFront(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                                    ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Dim strSQL As String
        ' The question rows are removed before the transaction header, and both deletes use the
        ' same objTrans. The returned value is what sqlExecute reports for the header delete.
        strSQL = "Delete From QuestionDefineDetail Where TransactionID = " & transID & " AND ComputerID = " & transComID
        dbUtil.sqlExecute(strSQL, objCnn, objTrans)
        strSQL = "Delete From OrderTransactionFront Where TransactionID = " & transID & " AND ComputerID = " & transComID
        Return dbUtil.sqlExecute(strSQL, objCnn, objTrans)
    End Function

    Public Shared Function DeleteOrderDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                                    ByVal orderID As Integer, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        ' Every DeleteOrderDetail overload passes True, so comment orders linked to the deleted
        ' details are removed as well.
        DeleteGroupOfOrderDetail(dbUtil, objCnn, objTrans, CStr(orderID), transID, transComID, True)
    End Function

    Public Shared Function DeleteOrderDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                                           ByVal strOrderID As String, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        DeleteGroupOfOrderDetail(dbUtil, objCnn, objTrans, strOrderID, transID, transComID, True)
    End Function

    Public Shared Function DeleteOrderDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                                    ByVal orderID() As Integer, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        ' Builds "5, 8, 12, " from {5, 8, 12}; Mid then drops the trailing ", " to give "5, 8,
        ' 12".
        Dim strOrder As String = ""
        For i As Short = 0 To orderID.Length - 1
            strOrder &= orderID(i) & ", "
        Next
        DeleteGroupOfOrderDetail(dbUtil, objCnn, objTrans, Mid(strOrder, 1, Len(strOrder) - 2), transID, transComID, True)
    End Function

    ''' <summary>
    ''' orderID is a comma-separated list without parentheses, for example "5, 8". It is wrapped as
    ''' "(5, 8)" and used in an IN clause on every per-order table. bolDeleteIncludeComment is False
    ''' only when called from DeleteCommentOrderInCommentLinkFront, so comment orders are removed
    ''' once and comment links are not followed again from them.
    ''' </summary>
    Private Shared Function DeleteGroupOfOrderDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                                        ByVal orderID As String, ByVal transID As Integer, ByVal transComID As Integer, ByVal bolDeleteIncludeComment As Boolean) As Integer
        Dim strListOrderID As String = "(" & orderID & ")"
        Dim strSQL As String

        strSQL = "Delete From OrderDetailFront Where OrderDetailID IN " & strListOrderID _
            & " AND TransactionID = " & transID & " AND ComputerID = " & transComID
        dbUtil.sqlExecute(strSQL, objCnn, objTrans)
        strSQL = "Delete From OrderBookRecordFront Where OrderDetailID IN " & strListOrderID _
            & " AND TransactionID = " & transID & " AND ComputerID = " & transComID
        dbUtil.sqlExecute(strSQL, objCnn, objTrans)
        strSQL = "Delete From OrderStaffDetailFront Where OrderDetailID IN " & strListOrderID _
            & " AND TransactionID = " & transID & " AND ComputerID = " & transComID
        dbUtil.sqlExecute(strSQL, objCnn, objTrans)
        strSQL = "Delete From OrderUnSelectComponent Where OrderDetailID IN " & strListOrderID _
            & " AND TransactionID = " & transID & " AND ComputerID = " & transComID
        dbUtil.sqlExecute(strSQL, objCnn, objTrans)
        strSQL = "Delete From OrderDiscountDetailFront Where OrderDetailID IN " & strListOrderID _
            & " AND TransactionID = " & transID & " AND ComputerID = " & transComID
        dbUtil.sqlExecute(strSQL, objCnn, objTrans)
        ' OrderDetailPriceCalculateTemp keys the detail by its OrderID column instead of
        ' OrderDetailID, but it receives the same list.
        strSQL = "Delete From OrderDetailPriceCalculateTemp Where OrderID IN " & strListOrderID _
            & " AND TransactionID = " & transID & " AND ComputerID = " & transComID
        dbUtil.sqlExecute(strSQL, objCnn, objTrans)
        strSQL = "Delete From OrderDetailPriceOtherDiscountTemp Where OrderDetailID IN " & strListOrderID _
            & " AND TransactionID = " & transID & " AND ComputerID = " & transComID
        dbUtil.sqlExecute(strSQL, objCnn, objTrans)
        strSQL = "Delete From OrderProcessDetailFront Where OrderDetailID IN " & strListOrderID _
            & " AND TransactionID = " & transID & " AND ComputerID = " & transComID
        dbUtil.sqlExecute(strSQL, objCnn, objTrans)
        strSQL = "Delete From OrderPromotionDiscountDetailFront Where OrderDetailID IN " & strListOrderID _
            & " AND TransactionID = " & transID & " AND ComputerID = " & transComID
        dbUtil.sqlExecute(strSQL, objCnn, objTrans)
        strSQL = "Delete From OrderProductSetLinkDetailFront Where TransactionID = " & transID _
            & " AND ComputerID = " & transComID & " AND OrderDetailID IN " & strListOrderID
        dbUtil.sqlExecute(strSQL, objCnn, objTrans)
        If bolDeleteIncludeComment Then
            ' The list is passed already in parentheses, which is the form
            ' DeleteCommentOrderInCommentLinkFront expects for groupOfLinkID.
            DeleteCommentOrderInCommentLinkFront(dbUtil, objCnn, objTrans, strListOrderID, transID, transComID)
        End If
    End Function

    Public Shared Function GetNoPrintBillDetailInOrderTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                                  ByVal transID As Integer, ByVal transComID As Integer, ByVal isFrontTable As Boolean) As Integer
        Dim strSQL As String
        Dim dt As DataTable

        ' isFrontTable chooses between the front table and OrderTransaction; both are filtered by
        ' the same keys.
        strSQL = "Select NoPrintBillDetail From "
        If Not isFrontTable Then
            strSQL &= "OrderTransaction "
        Else
            strSQL &= "OrderTransactionFront "
        End If
        strSQL &= " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        dt = dbUtil.List(strSQL, objCnn)
        ' A transaction with no row reads as 0 instead of raising an error.
        If dt.Rows.Count = 0 Then
            Return 0
        End If
        Return CInt(dt.Rows(0)("NoPrintBillDetail"))
    End Function

    ''' <summary>
    ''' Removes every order detail that belongs to the given product-set links (orderLinkID is a
    ''' comma list such as "3, 4"). It collects the detail IDs, clears staff queues and time slots,
    ''' and marks kitchen process rows. It then deletes the details and their comments, and last the
    ''' set-link records.
    ''' </summary>
    Public Shared Function DeleteProductInProductSet(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                                               ByVal orderLinkID As String, ByVal transID As Integer, ByVal transComID As Integer, _
                                               ByVal transSaleDate As Date, ByVal bolSetStaffInQueue As Boolean, ByVal rangeInHour As Integer, ByVal minuteInRange As Integer, _
                                               ByVal hasCheckerSystem As Integer, ByVal productLevelID As Integer, ByVal delStaffID As Integer, ByVal updateDate As String) As Integer
        Dim dt As DataTable
        Dim i As Integer
        Dim strListOrderID As String
        ' The array starts empty with upper bound -1 and grows by one slot per row through ReDim
        ' Preserve, in step with the string list.
        Dim arrListOrderID(-1) As Integer
        Dim strSQL As String

        strSQL = "Select OrderDetailID From OrderProductSetLinkDetailFront Where TransactionID = " & transID _
            & " AND ComputerID = " & transComID & " AND  OrderLinkID In (" & orderLinkID & ") "
        dt = dbUtil.List(strSQL, objCnn, objTrans)
        strListOrderID = ""
        For i = 0 To dt.Rows.Count - 1
            strListOrderID &= dt.Rows(i)("OrderDetailID") & ", "
            ReDim Preserve arrListOrderID(i)
            arrListOrderID(i) = CInt(dt.Rows(i)("OrderDetailID"))
            ' When bolSetStaffInQueue is True, each detail's staff queue entry is moved back to
            ' its previous state before the detail disappears.
            If bolSetStaffInQueue = True Then
                pRoMiSeStaffQueue.clsStaffQueue.SetCurrentStaffWorkingQueueToPrevious(dbUtil, objCnn, objTrans, transID, transComID, CInt(dt.Rows(i)("OrderDetailID")), FrontUtil.clsUtilData.POSShopID, transSaleDate)
            End If
        Next
        ' No linked detail was found, so nothing else is touched and 0 is returned.
        If strListOrderID = "" Then
            Return 0
        End If

        '=== Delete Staff-SubRoomProductTimeSlot Detail ====
        POSBitSlot.BitSlotControl.DeleteStaffSubRoomProductTimeSlot(dbUtil, objCnn, objTrans, transID, transComID, arrListOrderID, rangeInHour, minuteInRange)
        strListOrderID = Mid(strListOrderID, 1, Len(strListOrderID) - 2)
        '======================================================================
        If hasCheckerSystem <> 0 Then
            Dim processType As Integer
            ' processType is the status written to the process rows: 98 when the shop option
            ' VoidBillProduceProductOption is 2, otherwise 99.
            If FrontUtil.clsUtilData.POSShopProperty("VoidBillProduceProductOption") = 2 Then
                processType = 98
            Else
                processType = 99
            End If
            'Delete Order
            Select Case hasCheckerSystem
                ' Checker modes 1 and 2 update OrderProcessDetailFront through
                ' DeleteGroupOfOrderProcessDetail, and mode 3 goes through the KDS routine. Any
                ' other non-zero value leaves the process rows unchanged.
                Case 1, 2
                    DeleteGroupOfOrderProcessDetail(dbUtil, objCnn, objTrans, productLevelID, strListOrderID, transID, transComID, processType, delStaffID, updateDate)
                Case 3
                    KDS_DeleteKDSOrderProcessDetail(dbUtil, objCnn, objTrans, transID, transComID, strListOrderID, False, processType, delStaffID, updateDate)
            End Select
        End If

        ' The process rows are marked first because DeleteGroupOfOrderProcessDetail looks up
        ' ProcessID in OrderDetailFront, which this call then clears.
        DeleteGroupOfOrderDetail(dbUtil, objCnn, objTrans, strListOrderID, transID, transComID, True)
        Call DeleteOrderInProductSetLink(dbUtil, objCnn, objTrans, transID, transComID, strListOrderID)
    End Function

    Public Shared Function GetPrintJobOrderDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, _
                                                   ByVal groupOfOrderID As String, ByVal isFrontTable As Boolean) As DataTable
        ' An empty groupOfOrderID means no filter on OrderDetailID, so every non-summary print job
        ' row of the transaction is returned.
        Dim strSQL, strCon As String
        Dim tableName As String
        If isFrontTable Then
            tableName = " PrintJobOrderDetailFront "
        Else
            tableName = " PrintJobOrderDetail "
        End If
        If groupOfOrderID = "" Then
            strCon = " "
        Else
            strCon = " AND OrderDetailID IN (" & groupOfOrderID & ") "
        End If
        strSQL = "Select * From " & tableName & " Where TransactionID = " & transID & " AND ComputerID = " & transComID _
            & " AND  IsPrintSummary = 0 " & strCon
        Return dbUtil.List(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' OrderDetailID is returned as OrderID and StaffID as SeatID. shopID is matched against
    ''' ProductLevelID of the process rows.
    ''' </summary>
    Public Shared Function GetOrderProcessDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                   ByVal transID As Integer, ByVal transComID As Integer, ByVal shopID As Integer, ByVal isFrontTable As Boolean) As DataTable
        Dim dt As DataTable
        Dim strSQL As String
        Dim tableName As String
        If isFrontTable Then
            tableName = " OrderDetailFront "
        Else
            tableName = " OrderDetail "
        End If

        strSQL = "Select od.OrderDetailID as OrderID, od.StaffID as SeatID, op.* From " & tableName & " od, OrderProcessDetailFront op Where od.TransactionID = " & transID _
            & " AND od.ComputerID = " & transComID & " AND  op.ProductLevelID = " & shopID & " AND op.ProcessID = od.ProcessID "
        dt = dbUtil.List(strSQL, objCnn)
        ' When the front process table has no matching rows, the same join is retried against
        ' OrderProcessDetail, and that second result is returned even if it is also empty.
        If dt.Rows.Count = 0 Then
            strSQL = "Select od.OrderDetailID as OrderID, od.StaffID as SeatID, op.* From " & tableName & " od, OrderProcessDetail op Where od.TransactionID = " & transID _
                & " AND od.ComputerID = " & transComID & " AND  op.ProductLevelID = " & shopID & " AND op.ProcessID = od.ProcessID "
            dt = dbUtil.List(strSQL, objCnn)
        End If
        Return dt
    End Function

    Public Shared Function DeleteProductInProductSet(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                                               ByVal orderLinkID() As Integer, ByVal transID As Integer, ByVal transComID As Integer, _
                                               ByVal transSaleDate As Date, ByVal bolSetStaffInQueue As Boolean, ByVal rangeInHour As Integer, ByVal minuteInRange As Integer, _
                                               ByVal hasCheckerSystem As Integer, ByVal productLevelID As Integer, ByVal delStaffID As Integer, ByVal updateDate As String) As Integer
        Dim i As Integer
        Dim strLink As String = ""
        For i = 0 To orderLinkID.Length - 1
            strLink = strLink & orderLinkID(i) & ", "
        Next
        ' An empty array gives an empty string, so the call returns 0 before trimming.
        If strLink = "" Then
            Return 0
        End If
        strLink = Mid(strLink, 1, Len(strLink) - 2)
        DeleteProductInProductSet(dbUtil, objCnn, objTrans, strLink, transID, transComID, transSaleDate, bolSetStaffInQueue, rangeInHour, minuteInRange, _
                                 hasCheckerSystem, productLevelID, delStaffID, updateDate)
    End Function

    Public Shared Function DeleteOrderProcessDetailFromOrderDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                                               ByVal productLevelID As Integer, ByVal orderID() As Integer, ByVal transID As Integer, ByVal transComID As Integer, _
                                               ByVal processStatus As Integer, ByVal updateStaffID As Integer, ByVal updateDateTime As String) As Integer
        ' The empty-array check comes before the loop, so the trim below always has at least "n, "
        ' to work on.
        If orderID.Length = 0 Then
            Return 0
        End If

        Dim i As Short
        Dim strOrderID As String = ""
        For i = 0 To orderID.Length - 1
            strOrderID &= orderID(i) & ", "
        Next
        DeleteGroupOfOrderProcessDetail(dbUtil, objCnn, objTrans, productLevelID, Mid(strOrderID, 1, Len(strOrderID) - 2), transID, transComID, processStatus, updateStaffID, updateDateTime)

    End Function

    ''' <summary>
    ''' Does not delete process rows. It sets ProcessStatus, FinishStaffID and FinishDateTime on the
    ''' OrderProcessDetailFront rows tied to the given details within productLevelID. Details with
    ''' ProcessID 0 are skipped.
    ''' </summary>
    Public Shared Function DeleteGroupOfOrderProcessDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                                               ByVal productLevelID As Integer, ByVal strOrderID As String, ByVal transID As Integer, ByVal transComID As Integer, _
                                               ByVal processStatus As Integer, ByVal updateStaffID As Integer, ByVal updateDateTime As String) As Integer
        Dim dt As DataTable
        Dim i As Integer
        Dim strListProcessID As String
        Dim strSQL As String

        strSQL = "Select ProcessID From OrderDetailFront Where TransactionID = " & transID _
            & " AND ComputerID = " & transComID & " AND  OrderDetailID IN (" & strOrderID & ") AND ProcessID <> 0 "
        dt = dbUtil.List(strSQL, objCnn, objTrans)
        strListProcessID = ""
        For i = 0 To dt.Rows.Count - 1
            strListProcessID &= dt.Rows(i)("ProcessID") & ", "
        Next
        If strListProcessID <> "" Then
            strListProcessID = Mid(strListProcessID, 1, Len(strListProcessID) - 2)
            ' updateDateTime is inserted without quotes, so the caller must pass it as a ready SQL
            ' expression or a quoted literal.
            strSQL = "Update OrderProcessDetailFront Set ProcessStatus = " & processStatus & ", FinishStaffID = " & updateStaffID & ", " _
                    & "FinishDateTime = " & updateDateTime & " Where ProductLevelID = " & productLevelID & " AND ProcessID IN (" & strListProcessID & ") "
            dbUtil.sqlExecute(strSQL, objCnn, objTrans)
        End If
    End Function

    ''' <summary>
    ''' Removes the product-set link rows and linked comment orders of the given details, but it
    ''' leaves the OrderDetailFront rows themselves in place.
    ''' </summary>
    Public Shared Function DeleteOrderInOrderLinkForFlexibleProduct(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                                               ByVal orderID() As Integer, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Dim strSQL As String
        Dim i As Short
        Dim listOrderID As String = ""
        For i = 0 To orderID.Length - 1
            listOrderID &= orderID(i) & ", "
        Next
        ' For {7, 9} this gives "(7, 9)", the parenthesized form that
        ' DeleteCommentOrderInCommentLinkFront needs.
        listOrderID = "(" & Mid(listOrderID, 1, Len(listOrderID) - 2) & ")"
        strSQL = "Delete From OrderProductSetLinkDetailFront Where OrderDetailID IN " & listOrderID _
                & " AND TransactionID = " & transID & " AND ComputerID = " & transComID
        dbUtil.sqlExecute(strSQL, objCnn, objTrans)
        DeleteCommentOrderInCommentLinkFront(dbUtil, objCnn, objTrans, listOrderID, transID, transComID)
    End Function

    ''' <summary>
    ''' groupOfLinkID must already include the parentheses, for example "(7, 9)". It holds the IDs
    ''' of the orders the comments belong to. The comment orders found are deleted with
    ''' bolDeleteIncludeComment False, and then the link rows themselves are removed.
    ''' </summary>
    Public Shared Function DeleteCommentOrderInCommentLinkFront(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                                              ByVal groupOfLinkID As String, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Dim strSQL As String
        Dim i As Integer
        Dim dt As DataTable
        Dim listOrderID As String = ""

        strSQL = "Select OrderDetailID From OrderCommentLinkFront  Where CommentForOrderID IN " & groupOfLinkID _
                & " AND TransactionID = " & transID & " AND  ComputerID = " & transComID
        dt = dbUtil.List(strSQL, objCnn, objTrans)
        ' No comment is linked, so neither the comment orders nor the link table are touched.
        If dt.Rows.Count = 0 Then
            Return 0
        End If
        For i = 0 To dt.Rows.Count - 1
            listOrderID &= dt.Rows(i)("OrderDetailID") & ", "
        Next
        ' The comment orders' own IDs, not the parent IDs, are passed here, and they are given
        ' without parentheses.
        DeleteGroupOfOrderDetail(dbUtil, objCnn, objTrans, Mid(listOrderID, 1, Len(listOrderID) - 2), transID, transComID, False)
        strSQL = "Delete From OrderCommentLinkFront  Where CommentForOrderID IN " & groupOfLinkID _
                & " AND TransactionID = " & transID & " AND  ComputerID = " & transComID
        dbUtil.sqlExecute(strSQL, objCnn, objTrans)
    End Function

    Public Shared Function DeleteOrderPrepaidTopupInfo(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                                               ByVal orderID() As Integer, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Dim i As Short
        Dim listOrderID As String = ""
        For i = 0 To orderID.Length - 1
            listOrderID &= orderID(i) & ", "
        Next
        ' The joined list, for example "2, 6", is passed without parentheses to the string
        ' overload of DeleteOrderPrepaidTopupInfo.
        DeleteOrderPrepaidTopupInfo(dbUtil, objCnn, objTrans, Mid(listOrderID, 1, Len(listOrderID) - 2), transID, transComID)
    End Function

End Class
