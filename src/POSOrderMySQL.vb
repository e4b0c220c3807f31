' Shared helpers that build MySQL statements as concatenated text against the order tables of one
' sale, always keyed by TransactionID plus ComputerID, and run them through CDBUtil's sqlExecute
' (writes) or List (reads). Adding an order flows from one of the wide AddNewOrderDetail overloads
' into GenerateStringForAddOrder, which renders a parenthesised value tuple, and then into the
' overload that wraps that tuple in an INSERT whose column list must line up with it position by
' position. Return handling copies an existing order row into a new one with the requested amount
' through CopyOrderDetailToNewOrderDetailFront, then rewrites MinimumPrice and SubRoomID on the
' copies. Methods that take a MySqlTransaction run inside the caller's transaction, while the
' others use only the connection, so the caller controls commit order.
Imports POSMySQL.POSControl
Imports POSTypeClass
Imports pRoMiSeStaffQueue

Partial Friend Class POSOrderMySQL

#Region "Update status of order"

    ''' <summary>
    ''' All three keys must match, so an OrderDetailID reused by another transaction or computer is
    ''' left alone; the result is whatever sqlExecute reports.
    ''' </summary>
    Public Shared Function UpdateOrderStatus(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal orderID As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderStatus As Integer) As Integer
        Dim strSQLExecute As String = "Update OrderDetailFront Set OrderStatusID = " & orderStatus & " Where OrderDetailID = " & orderID & " AND TransactionID = " & transID & " AND ComputerID = " & transComID
        Return dbUtil.sqlExecute(strSQLExecute, objCnn)
    End Function

    ''' <summary>
    ''' Builds one IN list so every listed order is updated in a single statement inside objTrans;
    ''' an empty array returns 0 without executing, which also keeps the Len - 2 trim below from
    ''' running on an empty string.
    ''' </summary>
    Public Shared Function UpdateOrderStatus(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal orderID() As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderStatus As Integer) As Integer
        If orderID.Length > 0 Then
            Dim ind As Short
            Dim strOrder As String = ""
            For ind = 0 To orderID.Length - 1
                ' Example: orderID {3, 7} builds "3, 7, " here, and the Mid call below trims the
                ' trailing ", " to give " (3, 7) ".
                strOrder = strOrder & orderID(ind) & ", "
            Next
            strOrder = " (" & Mid(strOrder, 1, Len(strOrder) - 2) & ") "
            Dim strSQLExecute As String = "Update OrderDetailFront Set OrderStatusID = " & orderStatus & "  Where OrderDetailID IN " & strOrder & " AND TransactionID = " & transID & " AND ComputerID = " & transComID
            Return dbUtil.sqlExecute(strSQLExecute, objCnn, objTrans)
        Else
            Return 0
        End If
    End Function

#End Region

#Region "CheckHasOrderComment"
    ''' <summary>
    ''' True when at least one comment link row names orderID as its CommentForOrderID in this
    ''' transaction; the query runs without a transaction object.
    ''' </summary>
    Public Shared Function HasOrderComment(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID As Integer) As Boolean
        Dim strSQL As String = "Select CommentForOrderID From OrderCommentLinkFront  Where CommentForOrderID = " & orderID & " AND TransactionID = " & transID & " AND  ComputerID = " & transComID
        Dim dtbCommentID As DataTable = dbUtil.List(strSQL, objCnn)
        If dtbCommentID.Rows.Count = 0 Then Return False Else Return True
    End Function
#End Region
#Region "Add order"

    ''' <summary>
    ''' Overload for ordinary products: passes retail, sale and minimum price, both promotion IDs
    ''' and the product set type through, while fixing OtherFoodName to an empty string and
    ''' OtherProductGroupID, PrinterID and PrintGroup to 0.
    ''' </summary>
    Public Shared Function AddNewOrderDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal newOrderID As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal productID As Integer, ByVal amount As Double, ByVal retailPrice As Decimal, ByVal price As Decimal, ByVal minimumPrice As Decimal, ByVal discountAllow As Integer, ByVal comment As String, ByVal productVATType As Integer, ByVal promoID As Integer, ByVal promoNID As Integer, ByVal productSet As Integer, ByVal orderStatus As Integer, ByVal saleMode As Integer, ByVal hasServiceCharge As Integer, ByVal printStatus As Integer, ByVal orderStaffID As Integer, ByVal orderComID As Integer, ByVal orderTableID As Integer, ByVal orderSeatID As Integer, ByVal orderGroupID As Integer, ByVal orderTime As String, ByVal totalPriceRoundingType As Integer, ByVal dtOrderDetailField As DataTable) As Integer

        Dim strGroupOfOrder As String = GenerateStringForAddOrder(newOrderID, transID, transComID, productID, amount, retailPrice, price, minimumPrice, discountAllow, productVATType, productSet, comment, promoID, promoNID, "", 0, 0, 0, orderStatus, saleMode, hasServiceCharge, printStatus, orderStaffID, orderComID, orderTableID, orderSeatID, orderGroupID, orderTime, totalPriceRoundingType, dtOrderDetailField)
        Return AddNewOrderDetail(dbUtil, objCnn, objTrans, strGroupOfOrder, dtOrderDetailField)

    End Function

    ''' <summary>
    ''' Overload for lines not tied to a product set or promotion: price fills both RetailPrice and
    ''' Price, MinimumPrice, ProductSetType and both promotion IDs are 0, and printerID is handed on
    ''' to a String parameter, so it is written as a quoted value.
    ''' </summary>
    Public Shared Function AddNewOrderDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal newOrderID As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal productID As Integer, ByVal amount As Double, ByVal price As Decimal, ByVal discountAllow As Integer, ByVal productVATType As Integer, ByVal comment As String, ByVal otherFoodName As String, ByVal otherProductGroupID As Integer, ByVal printerID As Integer, ByVal printGroup As Integer, ByVal orderStatus As Integer, ByVal saleMode As Integer, ByVal hasServiceCharge As Integer, ByVal printStatus As Integer, ByVal orderStaffID As Integer, ByVal orderComID As Integer, ByVal orderTableID As Integer, ByVal orderSeatID As Integer, ByVal orderGroupID As Integer, ByVal orderTime As String, ByVal totalPriceRoudingType As Integer, ByVal dtOrderDetailField As DataTable) As Integer
        Dim strGroupOfOrder As String = GenerateStringForAddOrder(newOrderID, transID, transComID, productID, amount, price, price, 0, discountAllow, productVATType, 0, comment, 0, 0, otherFoodName, otherProductGroupID, printerID, printGroup, orderStatus, saleMode, hasServiceCharge, printStatus, orderStaffID, orderComID, orderTableID, orderSeatID, orderGroupID, orderTime, totalPriceRoudingType, dtOrderDetailField)
        Return AddNewOrderDetail(dbUtil, objCnn, objTrans, strGroupOfOrder, dtOrderDetailField)

    End Function

    ''' <summary>
    ''' The OrderGroupID column is added only when dtOrderDetailField has that field, and
    ''' GenerateStringForAddOrder applies the same test to add the value, so both must receive the
    ''' same DataTable or the column and value counts differ. Because groupOfOrder is placed after
    ''' Values as given, several tuples joined by commas insert several rows in one MySQL statement.
    ''' </summary>
    Public Shared Function AddNewOrderDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal groupOfOrder As String, ByVal dtOrderDetailField As DataTable) As Integer
        Dim strAddField As String = ""
        If pRoMiSeUtil.pRoMiSeUtil.HasFieldInDataTable(dtOrderDetailField, "OrderGroupID") Then
            strAddField = strAddField & ", OrderGroupID"
        End If
        ' The column order here is the contract with GenerateStringForAddOrder: seatID lands in
        ' StaffID, orderTime in SubmitOrderDateTime and the rounding type in
        ' ProductTotalPriceRoundingType, so adding a column means changing both places in the same
        ' position.
        Dim strSQLExecute As String = "Insert INTO OrderDetailFront(TransactionID, ComputerID ,OrderDetailID, ProductID, Amount, RetailPrice, Price, MinimumPrice, Comment, PromotionPriceID, PromotionNPriceID, VATType, DiscountAllow, OrderStatusID, SaleMode, OtherFoodName, OtherProductGroupID, PrinterID, PrintGroup, ProductSetType, HasServiceCharge, PrintStatus, OrderStaffID, OrderComputerID, OrderTableID, StaffID, SubmitOrderDateTime, ProductTotalPriceRoundingType" & strAddField & ") Values" & groupOfOrder & "; "
        Return dbUtil.sqlExecute(strSQLExecute, objCnn, objTrans)
    End Function

    ''' <summary>
    ''' Returns only the value tuple, not a statement, so callers can join several tuples before
    ''' passing them to the four-argument AddNewOrderDetail.
    ''' </summary>
    Public Shared Function GenerateStringForAddOrder(ByVal newOrderID As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal productID As Integer, ByVal amount As Double, ByVal retailPrice As Decimal, ByVal price As Decimal, ByVal minimumPrice As Decimal, ByVal discountAllow As Integer, ByVal productVATType As Integer, ByVal productSetType As Integer, ByVal comment As String, ByVal promoID As Integer, ByVal promoNID As Integer, ByVal otherFoodName As String, ByVal otherProductGroupID As Integer, ByVal printerID As String, ByVal printGroup As Integer, ByVal orderStatus As Integer, ByVal saleMode As Integer, ByVal hasServiceCharge As Integer, ByVal printStatus As Integer, ByVal orderStaffID As Integer, ByVal orderComID As Integer, ByVal orderTableID As Integer, ByVal seatID As Integer, ByVal orderGroupID As Integer, ByVal orderTime As String, ByVal totalPriceRoudingType As Integer, ByVal dtOrderDetailField As DataTable) As String
        Dim strAddField As String = ""
        If pRoMiSeUtil.pRoMiSeUtil.HasFieldInDataTable(dtOrderDetailField, "OrderGroupID") Then
            strAddField = strAddField & ", " & orderGroupID
        End If

        ' Only comment, otherFoodName and printerID are passed through ReplaceSuitableStringForSQL
        ' and wrapped in quotes; orderTime is placed unquoted, so the caller must supply it
        ' already as a valid SQL expression or quoted literal.
        Dim strSQLExecute As String = "(" & transID & ", " & transComID & ", " & newOrderID & " , " & productID & ", " & amount & ", " & retailPrice & ", " & price & ", " & minimumPrice & ", '" & pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(comment) & "', " & promoID & ", " & promoNID & ", " & productVATType & ", " & discountAllow & ", " & orderStatus & ", " & saleMode & ", '" & pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(otherFoodName) & "', " & otherProductGroupID & ", '" & pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(printerID) & "', " & printGroup & ", " & productSetType & ", " & hasServiceCharge & ", " & printStatus & ", " & orderStaffID & ", " & orderComID & ", " & orderTableID & ", " & seatID & ", " & orderTime & ", " & totalPriceRoudingType & strAddField & ")"
        Return strSQLExecute

    End Function

#End Region

#Region "Pack order set"

    ''' <summary>
    ''' Returns the OrderLinkID rows that tie one order to product set links; an order outside any
    ''' set gives an empty table.
    ''' </summary>
    Public Shared Function GetOrderLinkIDFromOrderLink(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID As Integer) As DataTable
        Dim strSQL As String = "Select OrderLinkID From OrderProductSetLinkDetailFront Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND OrderDetailID = " & orderID
        Dim result As DataTable = dbUtil.List(strSQL, objCnn)
        Return result

    End Function


#End Region

#Region "Manage return, refund,..."
    ''' <summary>
    ''' groupOfOrderID is placed verbatim inside IN (...), so it must be a non-empty comma-separated
    ''' list of IDs; returnType is stored in the SubRoomID column.
    ''' </summary>
    Public Shared Function SetReturnOrderTypeInOrderDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal transID As Integer, ByVal transComID As Integer, ByVal groupOfOrderID As String, ByVal returnType As Integer) As Integer
        Dim strSQLExecute As String = "Update OrderDetailFront Set SubRoomID = " & returnType & " Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND OrderDetailID IN (" & groupOfOrderID & ") "
        Return dbUtil.sqlExecute(strSQLExecute, objCnn, objTrans)
    End Function

    ''' <summary>
    ''' Finds a source line for the returned item, copies it as a new order row carrying
    ''' returnAmount, and marks the copy; returns the new OrderDetailID, or -1 when no source line
    ''' exists.
    ''' </summary>
    Public Shared Function AddNewReturnProduct(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal transID As Integer, ByVal transComID As Integer, ByVal returnProductID As Integer, ByVal returnProductName As String, ByVal returnAmount As Decimal, ByVal orderStaffID As Integer, ByVal orderComID As Integer, ByVal orderTime As String) As Integer

        Dim strSQL As String
        ' Yields the literal list "0, 1", so only source rows with ProductSetType 0 or 1 are
        ' eligible.
        Dim productSetType As String = CStr(0) & ", " & CStr(1)
        ' A nonzero product ID matches by ProductID; with 0 the line is matched by OtherFoodName
        ' among rows whose ProductID is 0. Either way only rows with a positive Amount count.
        If returnProductID <> 0 Then
            strSQL = "Select Price, OrderDetailID From OrderDetailFront Where ProductID = " & returnProductID & " AND Amount > 0 AND  ProductSetType IN (" & productSetType & ") AND TransactionID = " & transID & " AND  ComputerID = " & transComID
        Else
            strSQL = "Select Price, OrderDetailID From OrderDetailFront Where ProductID = 0 AND OtherFoodName = '" & pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(returnProductName) & "' AND Amount > 0 AND  ProductSetType IN (" & productSetType & ") AND TransactionID = " & transID & " AND  ComputerID = " & transComID
        End If
        Dim dtbResult As DataTable = dbUtil.List(strSQL, objCnn, objTrans)
        If dtbResult.Rows.Count = 0 Then Return -1
        Dim newOrderDetailID As Integer
        ' Only the first returned row is used, and the query has no Order By, so when several
        ' lines match, which one is copied is left to the database.
        newOrderDetailID = POSDBSQLFront.POSManageTransaction.CopyOrderDetailToNewOrderDetailFront(dbUtil, objCnn, objTrans, transID, transComID, dtbResult.Rows(0).Item("OrderDetailID"), transID, transComID, returnAmount, orderStaffID, orderComID, orderTime)
        ' Marks the new copy by setting its MinimumPrice to its own Price and SubRoomID to 1, the
        ' same marking AddNewReturnCommentWithPriceProduct applies to its copies.
        strSQL = "Update OrderDetailFront Set MinimumPrice = Price, SubRoomID = " & 1 & " Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND  OrderDetailID = " & newOrderDetailID
        dbUtil.sqlExecute(strSQL, objCnn, objTrans)
        Return newOrderDetailID
    End Function

    ''' <summary>
    ''' Copies every priced comment line (link ProductSetType 15) attached to commentFromOrderID as
    ''' a return line, capping each copy's amount by that line's own Amount; returns -1 when no such
    ''' comment line exists.
    ''' </summary>
    Public Shared Function AddNewReturnCommentWithPriceProduct(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal transID As Integer, ByVal transComID As Integer, ByVal returnOrderID As Integer, ByVal commentFromOrderID As Integer, ByVal returnAmount As Decimal, ByVal orderStaffID As Integer, ByVal orderComID As Integer, ByVal orderTime As String) As Integer

        Dim productSetType As String = CStr(15)
        ' The join needs TransactionID, ComputerID and OrderDetailID to agree so each link row
        ' pairs with its own detail row and price.
        Dim strSQL As String = "Select od.Price, od.OrderDetailID, od.Amount From OrderDetailFront od, OrderCommentLinkFront oc Where od.TransactionID = oc.TransactionID AND od.ComputerID = oc.ComputerID AND  od.OrderDetailID = oc.OrderDetailID AND oc.ProductSetType IN (" & productSetType & ") AND  od.TransactionID = " & transID & " AND  od.ComputerID = " & transComID & " AND oc.CommentForOrderID = " & commentFromOrderID
        Dim dtbResult As DataTable = dbUtil.List(strSQL, objCnn, objTrans)
        If dtbResult.Rows.Count = 0 Then Return -1

        Dim newOrderDetailID, newOrderCommentLinkID As Integer
        Dim strGroupOfNewNoPriceProduct As String = ""

        For count As Integer = 0 To dtbResult.Rows.Count - 1
            Dim returnAmountOfNoPriceProduct As Decimal
            ' The stored Amount is compared with the magnitude of returnAmount. Example: Amount 5
            ' and returnAmount -3 gives -3, while Amount 2 and returnAmount -3 gives -2, so a copy
            ' never returns more than its source line held.
            If dtbResult.Rows(count).Item("Amount") >= Math.Abs(returnAmount) Then
                returnAmountOfNoPriceProduct = returnAmount
            Else
                returnAmountOfNoPriceProduct = -dtbResult.Rows(count).Item("Amount")
            End If
            newOrderDetailID = POSDBSQLFront.POSManageTransaction.CopyOrderDetailToNewOrderDetailFront(dbUtil, objCnn, objTrans, transID, transComID, dtbResult.Rows(count).Item("OrderDetailID"), transID, transComID, returnAmountOfNoPriceProduct, orderStaffID, orderComID, orderTime)
            ' Hands CopyOrderCommentLink the source line ID, the new copy's ID, the capped amount
            ' and returnOrderID, so the copy also gets its own comment link row.
            CopyOrderCommentLink(dbUtil, objCnn, objTrans, transID, transComID, dtbResult.Rows(count).Item("OrderDetailID"), transID, transComID, newOrderDetailID, returnAmountOfNoPriceProduct, returnOrderID)
            strGroupOfNewNoPriceProduct &= newOrderDetailID & ", "
        Next

        If strGroupOfNewNoPriceProduct = "" Then Return newOrderCommentLinkID
        ' Trims the trailing ", " so all copies are marked in one UPDATE, with the same
        ' MinimumPrice and SubRoomID values used in AddNewReturnProduct.
        strGroupOfNewNoPriceProduct = Mid(strGroupOfNewNoPriceProduct, 1, Len(strGroupOfNewNoPriceProduct) - 2)
        strSQL = "Update OrderDetailFront Set MinimumPrice = Price, SubRoomID = " & 1 & " Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND  OrderDetailID IN (" & strGroupOfNewNoPriceProduct & ") "
        dbUtil.sqlExecute(strSQL, objCnn, objTrans)
        Return newOrderCommentLinkID
    End Function

    ''' <summary>
    ''' Records one pairing of a return line (orderID) with the line it returns (returnFromOrderID)
    ''' in the temporary link table, inside objTrans.
    ''' </summary>
    Public Shared Function InsertOrderReturnProductLinkTemp(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID As Integer, ByVal returnFromOrderID As Integer) As Integer
        Dim strSQLExecute As String = "Insert INTO OrderReturnProductLinkTemp(TransactionID, ComputerID, OrderDetailID, ReturnFromOrderDetailID) VALUES(" & transID & ", " & transComID & ", " & orderID & ", " & returnFromOrderID & ") "
        Return dbUtil.sqlExecute(strSQLExecute, objCnn, objTrans)
    End Function

    ''' <summary>
    ''' Runs on the connection alone, outside any transaction; the overload below builds the same
    ''' statement inside objTrans, so a change to one should be made to both.
    ''' </summary>
    Public Shared Function DeleteOrderReturnProductLinkTemp(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID As Integer) As Integer
        ' orderID = -1 : delete all
        Dim strSQLExecute As String = "Delete From OrderReturnProductLinkTemp Where TransactionID = " & transID & " AND ComputerID = " & transComID
        If orderID <> -1 Then
            strSQLExecute = strSQLExecute & " AND OrderDetailID = " & orderID
        End If
        Return dbUtil.sqlExecute(strSQLExecute, objCnn)
    End Function

    Public Shared Function DeleteOrderReturnProductLinkTemp(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID As Integer) As Integer
        ' orderID = -1 : delete all
        Dim strSQLExecute As String = "Delete From OrderReturnProductLinkTemp Where TransactionID = " & transID & " AND ComputerID = " & transComID
        If orderID <> -1 Then
            strSQLExecute = strSQLExecute & " AND OrderDetailID = " & orderID
        End If
        Return dbUtil.sqlExecute(strSQLExecute, objCnn, objTrans)
    End Function

    ''' <summary>
    ''' For every comment line on commentForOrderID, looks for a comment line on returnFromOrderID
    ''' with the same ProductID and caps newOrderAmount by that line's Amount, then writes the
    ''' result to both the link row and the detail row.
    ''' </summary>
    Public Shared Function UpdateAmountInOrderCommentDetailForReturnProduct(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal commentForOrderID As Integer, ByVal returnFromOrderID As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal newOrderAmount As Decimal) As Integer

        Dim strSQL As String
        Dim newAmount As Decimal

        strSQL = "Select OrderDetailID, ProductID, Amount From OrderCommentLinkFront Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND  CommentForOrderID = " & returnFromOrderID
        Dim dtbOrderCommentLink As DataTable = dbUtil.List(strSQL, objCnn, objTrans)
        strSQL = "Select OrderDetailID, ProductID, Amount From OrderCommentLinkFront Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND  CommentForOrderID = " & commentForOrderID
        Dim dtbNewOrderCommentLink As DataTable = dbUtil.List(strSQL, objCnn, objTrans)

        For count As Integer = 0 To dtbNewOrderCommentLink.Rows.Count - 1
            ' If returnFromOrderID has no comment lines the inner loop never runs, so newAmount
            ' stays 0 and is written as 0.
            newAmount = 0
            For count2 As Integer = 0 To dtbOrderCommentLink.Rows.Count - 1
                ' Reset on every pass, so when no ProductID matches newAmount ends as
                ' newOrderAmount unchanged.
                newAmount = newOrderAmount
                If dtbOrderCommentLink.Rows(count2).Item("ProductID") = dtbNewOrderCommentLink.Rows(count).Item("ProductID") Then
                    ' Example: source Amount 4 and newOrderAmount -6 gives -4; source Amount 10
                    ' with the same -6 keeps -6.
                    If dtbOrderCommentLink.Rows(count2).Item("Amount") >= Math.Abs(newOrderAmount) Then
                        newAmount = newOrderAmount
                    Else
                        newAmount = -dtbOrderCommentLink.Rows(count2).Item("Amount")
                    End If
                    Exit For
                End If
            Next
            ' The same amount goes into OrderCommentLinkFront and OrderDetailFront so the link row
            ' and its detail row stay equal.
            strSQL = "Update OrderCommentLinkFront Set Amount = " & newAmount & " Where OrderDetailID = " & dtbNewOrderCommentLink.Rows(count).Item("OrderDetailID") & " AND " & " TransactionID = " & transID & " AND ComputerID = " & transComID
            dbUtil.sqlExecute(strSQL, objCnn, objTrans)
            strSQL = "Update OrderDetailFront Set Amount = " & newAmount & " Where OrderDetailID = " & dtbNewOrderCommentLink.Rows(count).Item("OrderDetailID") & " AND " & " TransactionID = " & transID & " AND ComputerID = " & transComID
            dbUtil.sqlExecute(strSQL, objCnn, objTrans)
        Next

    End Function
#End Region

#Region "Total price rounding type"
    ''' <summary>
    ''' Returns 0 when the type has no row or when anything throws, including a DBNull value that
    ''' cannot convert to Integer, so a failed lookup cannot be told apart from a stored 0.
    ''' </summary>
    Public Shared Function GetTotalPriceRoundingTypeByProductType(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal productType As Integer) As Integer
        ' ProductType = -1 : get setting for other product
        Try
            Dim strSQL As String = "Select ProductTotalPriceRoundingType From ProductType Where ProductTypeID = " & productType
            Dim dtbResult As DataTable = dbUtil.List(strSQL, objCnn)
            If dtbResult.Rows.Count = 0 Then Return 0
            Return dtbResult.Rows(0).Item("ProductTotalPriceRoundingType")
        Catch ex As Exception
            Return 0
        End Try
    End Function
#End Region

#Region "OrderPartial"

    ''' <summary>
    ''' Next order ID for the KDS process table is the current maximum plus 1 within this
    ''' transaction and computer. Example: a maximum of 12 gives 13.
    ''' </summary>
    Public Shared Function GetNewOrderIDFromKDSOrderProcessDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Dim strSQL As String = "Select Max(OrderDetailID) as NewOrderID From KDS_OrderProcessDetailFront  Where ComputerID = " & transComID & " AND TransactionID = " & transID
        Dim dtbResult As DataTable = dbUtil.List(strSQL, objCnn, objTrans)
        ' MAX over no matching rows returns one row holding NULL, so the DBNull check below is
        ' what gives 1 for a transaction with no KDS rows yet.
        If dtbResult.Rows.Count = 0 Then Return 1
        If IsDBNull(dtbResult.Rows(0).Item("NewOrderID")) Then Return 1
        Return dtbResult.Rows(0).Item("NewOrderID") + 1
    End Function

#End Region

#Region "Clone table"

    ''' <summary>
    ''' Reads OrderDetail rather than OrderDetailFront, sorted by OrderDetailID; the LEFT OUTER JOIN
    ''' keeps lines with no matching product, whose ProductCode and name come back NULL.
    ''' </summary>
    Public Shared Function GetOrderDetailForCloneTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal langIDForProductName As Integer) As DataTable
        Dim strPName As String
        Select Case langIDForProductName
            Case 0
                strPName = "p.ProductName"
            Case Else
                ' Example: language 2 reads p.ProductName2, so that column must exist in Products
                ' for the query to run.
                Dim strPNamePlus As String = "p.ProductName" & langIDForProductName
                ' MySQL IF falls back to the base ProductName whenever the localized name is empty
                ' or NULL.
                strPName = "If ((" & strPNamePlus & " = '' OR " & strPNamePlus & " IS NULL), p.ProductName, " & strPNamePlus & ") "
        End Select

        Dim strSQL As String = "Select od.*, p.ProductCode, " & strPName & " as ProductName From OrderDetail od LEFT OUTER JOIN Products p ON  od.ProductID = p.ProductID Where od.TransactionID = " & transID & " AND od.ComputerID = " & transComID & " Order By OrderDetailID "
        Return dbUtil.List(strSQL, objCnn)

    End Function

#End Region


End Class
