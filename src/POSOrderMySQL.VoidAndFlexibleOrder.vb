' Deletes, voids and reads the rows that hang off order lines in the front order tables, all keyed
' by transaction ID and computer ID, by building SQL text and running it through the CDBUtil
' helper on the caller's connection. Most write methods take the caller's MySqlTransaction, so
' several calls can be grouped and committed or rolled back together. Array overloads join order
' IDs into a "5, 7" list and pass it to a string overload that puts it inside an IN clause.
' Voiding a product set goes from link IDs to order detail IDs, then to order status, comment
' links and kitchen process rows. Flexible-product editing reads set members by OrderLinkID, and
' SetOrderLinkInProductSetLink gives rows still marked -1 their real link ID.
Option Explicit On
Imports System.Data
Imports MySql.Data.MySqlClient
Imports pRoMiSeUtil
Imports POSAuthorizeAndMessageModule
Imports FrontUtil
Partial Friend Class POSOrderMySQL
    ''' <summary>
    ''' Removes prepaid top-up rows for the listed order lines; groupOfOrderID must already be a
    ''' comma-separated ID list such as "5, 7", because it is placed inside the IN parentheses as it
    ''' is.
    ''' </summary>
    Public Shared Function DeleteOrderPrepaidTopupInfo(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal groupOfOrderID As String, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Dim sqlString As String = "Delete From OrderPrepaidTopupInfoFront Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND OrderDetailID IN (" & groupOfOrderID & ") "
        dbUtil.sqlExecute(sqlString, objCnn, objTrans)
    End Function
    ''' <summary>
    ''' Callers must pass at least one ID. With an empty array the joined string is empty, Len - 2
    ''' is negative and Mid raises an exception.
    ''' </summary>
    Public Shared Function DeleteOrderDetailOrderAPI(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal orderID() As Integer, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Dim groupOfOrderID As String = ""
        For i As Int16 = 0 To orderID.Length - 1
            groupOfOrderID &= orderID(i) & ", "
        Next

        ' Drops the trailing ", " from the joined list: IDs {5, 7} give "5, 7, " (length 6), and
        ' Mid(…, 1, 4) keeps "5, 7" for the string overload.
        Call DeleteOrderDetailOrderAPI(dbUtil, objCnn, objTrans, Mid(groupOfOrderID, 1, Len(groupOfOrderID) - 2), transID, transComID)
    End Function

    ''' <summary>
    ''' The string overload does the delete. The list text goes straight into IN (…), so it must be
    ''' non-empty and comma-separated.
    ''' </summary>
    Public Shared Function DeleteOrderDetailOrderAPI(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal groupOfOrderID As String, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Dim sqlString As String = "Delete From OrderDetailOrderAPIFront Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND OrderDetailID IN (" & groupOfOrderID & ") "
        dbUtil.sqlExecute(sqlString, objCnn, objTrans)
    End Function
    ''' <summary>
    ''' Returns the OrderDetailIDs of top-up rows for one transaction and system type as a "5, 7"
    ''' string, or "" when there are none, so the result can be fed back into the IN-list methods.
    ''' </summary>
    Public Shared Function GetOrderIDFromPrepaidTopupInfoForDelete(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal groupOfOrderID As String, ByVal forSystemType As Integer) As String
        Dim sqlString As String = "Select * From OrderPrepaidTopupInfoFront Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND ForSystemType = " & forSystemType
        ' An empty groupOfOrderID means no order filter, so every top-up row of the transaction
        ' with that ForSystemType is returned.
        If groupOfOrderID <> "" Then
            sqlString &= " AND OrderDetailID IN (" & groupOfOrderID & ") "
        End If
        Dim dt As DataTable = dbUtil.List(sqlString, objCnn)
        Dim orderString As String = ""
        For i As Integer = 0 To dt.Rows.Count - 1
            orderString &= dt.Rows(i)("OrderDetailID") & ", "
        Next
        If orderString <> "" Then
            ' Trims the final ", " added after the last ID.
            Return Mid(orderString, 1, Len(orderString) - 2)
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Records components that were left out of an order line. dataType 1 stores one material row
    ''' as given. dataType 2 expands materialID as a product into its own components. Any other
    ''' dataType runs no SQL.
    ''' </summary>
    Public Shared Function InsertUnSelectComponent(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal orderID As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal saleDate As Date, ByVal saleMode As Integer, ByVal materialID As Integer, ByVal materialAmount As Double, ByVal dataType As Integer) As Integer
        Dim sqlString As String
        If dataType = 1 Then 'Mean insert data directly from OrderMaterial
            sqlString = "Insert Into OrderUnSelectComponent(OrderDetailID, TransactionID, ComputerID, MaterialID, MaterialAmount) Values(" & orderID & "," & transID & "," & transComID & "," & materialID & ", " & materialAmount & ") "
            Return dbUtil.sqlExecute(sqlString, objCnn, objTrans)
        ElseIf dataType = 2 Then 'Mean Insert data from ProductComponent, OrderMaterial of Parent Product
            ' A component group counts as active when StartDate <= sale date and either EndDate >=
            ' sale date or EndDate is null; both queries below use this same window.
            Dim saleDateString As String = FormatDateForMySQL(saleDate)
            Dim newSaleMode As Integer
            ' Sale mode 1 is used as is; other modes fall back to 1 when the product has no active
            ' component group defined for that mode.
            If saleMode = 1 Then
                newSaleMode = saleMode
            Else
                Dim sqlStr As String = "Select pcg.* From PComponentGroup pcg, ProductComponent pc Where ((pcg.StartDate <= " & saleDateString & " And pcg.EndDate >= " & saleDateString & ") Or " & " (pcg.StartDate <= " & saleDateString & " And pcg.EndDate Is Null)) AND " & " pcg.ProductID = " & materialID & " And pcg.SaleMode = " & saleMode & " AND pcg.PGroupID = pc.PGroupID AND " & " pcg.ProductID = pc.ProductID AND pcg.SaleMode = pc.SaleMode "
                Dim dtCheck As DataTable = dbUtil.List(sqlStr, objCnn, objTrans)
                If dtCheck.Rows.Count = 0 Then
                    ' No matching group for the requested sale mode, so the insert reads the sale
                    ' mode 1 definition instead.
                    newSaleMode = 1
                Else
                    newSaleMode = saleMode
                End If
            End If
            sqlString = "Insert Into OrderUnSelectComponent(OrderDetailID, TransactionID, ComputerID, MaterialID, MaterialAmount) "
            ' Inserts one row per component material, with the component amount scaled by
            ' materialAmount and summed per MaterialID. For example, materialAmount 2 with two
            ' rows for material 10 at 0.5 and 1.5 inserts 10 with amount 4.
            sqlString &= "Select " & orderID & ", " & transID & ", " & transComID & ", pc.MaterialID,  " & " Sum(pc.MaterialAmount * " & materialAmount & ") From PComponentGroup pcg, ProductComponent pc Where ((pcg.StartDate <= " & saleDateString & " And pcg.EndDate >= " & saleDateString & ") Or " & " (pcg.StartDate <= " & saleDateString & " And pcg.EndDate Is Null)) AND " & " pcg.ProductID = " & materialID & " And pcg.SaleMode = " & newSaleMode & " AND pcg.PGroupID = pc.PGroupID AND " & " pcg.ProductID = pc.ProductID AND pcg.SaleMode = pc.SaleMode " & "Group by pc.MaterialID "
            Return dbUtil.sqlExecute(sqlString, objCnn, objTrans)
        End If
    End Function
    ''' <summary>
    ''' Deletes the unselected-component rows of the given order lines. An empty array is skipped,
    ''' so no statement with an empty IN list is built.
    ''' </summary>
    Public Shared Function DeleteUnselectComponent(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal orderID() As Integer, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Dim groupOfOrderID As String = ""
        For i As Integer = 0 To orderID.Length - 1
            groupOfOrderID &= orderID(i) & ", "
        Next
        If groupOfOrderID <> "" Then
            groupOfOrderID = "(" & Mid(groupOfOrderID, 1, Len(groupOfOrderID) - 2) & ")"
            Dim sqlString As String = "Delete From OrderUnSelectComponent Where OrderDetailID IN " & groupOfOrderID & " AND  TransactionID = " & transID & " AND ComputerID = " & transComID
            dbUtil.sqlExecute(sqlString, objCnn, objTrans)
        End If
    End Function
    ''' <summary>
    ''' Returns every order line of the transaction whose ProductSetType is below zero, read without
    ''' the transaction object.
    ''' </summary>
    Public Shared Function GetProductInFlexibleOrderDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal isFrontTable As Boolean) As DataTable
        Dim strSql As String = "Select * From OrderDetailFront Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND ProductSetType < 0 "
        Return dbUtil.List(strSql, objCnn)
    End Function
    ''' <summary>
    ''' The string overload expects a ready "5, 7" list for the IN clause.
    ''' </summary>
    Public Shared Function DeleteOrderStaffDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal transID As Integer, ByVal comID As Integer, ByVal orderID As String) As Integer
        Dim strSql As String = "Delete From OrderStaffDetailFront Where TransactionID = " & transID & " AND ComputerID = " & comID & " AND  OrderDetailID IN (" & orderID & ") "
        Return dbUtil.sqlExecute(strSql, objCnn, objTrans)
    End Function
    ''' <summary>
    ''' Joins the IDs and calls the string overload. An empty array becomes "-1", so the IN list is
    ''' never empty and no exception comes from Mid.
    ''' </summary>
    Public Shared Function DeleteOrderStaffDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal transID As Integer, ByVal comID As Integer, ByVal orderID() As Integer) As Integer
        Dim strGroupOfOrderID As String = ""
        For i As Integer = 0 To orderID.Length - 1
            strGroupOfOrderID &= orderID(i) & ", "
        Next

        If strGroupOfOrderID = "" Then
            strGroupOfOrderID = "-1"
        Else
            strGroupOfOrderID = Mid(strGroupOfOrderID, 1, Len(strGroupOfOrderID) - 2)
        End If
        Return DeleteOrderStaffDetail(dbUtil, objCnn, objTrans, transID, comID, strGroupOfOrderID)
    End Function
    ''' <summary>
    ''' Returns the member lines of one flexible set, identified by orderLinkID, with product
    ''' details, set-group data and commission prices, sorted by SetGroupNo and then OrderDetailID.
    ''' </summary>
    Public Shared Function GetOrderForEditFlexibleProduct(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderLinkID As Integer, ByVal langIDForProductName As Integer, ByVal dtProductSetLinkField As DataTable) As DataTable
        Dim sqlString As String
        Select Case langIDForProductName
            ' Language 0 reads the base ProductName column.
            Case 0
                sqlString = "p.ProductName"
            Case Else
                ' Other languages read a numbered column, e.g. language 2 gives p.ProductName2,
                ' and fall back to p.ProductName when that value is empty or null.
                Dim strProductName As String = "p.ProductName" & langIDForProductName
                sqlString = "If ((" & strProductName & " = '' OR " & strProductName & " IS NULL), p.ProductName, " & strProductName & ") "
        End Select
        Dim amountFlexiblePerUnitString As String
        ' When the link table has no AmountInFlexiblePerUnit column, a constant 1 is selected
        ' under the same name, so callers always find that column.
        If HasFieldInDataTable(dtProductSetLinkField, "AmountInFlexiblePerUnit") Then
            amountFlexiblePerUnitString = ", ol.AmountInFlexiblePerUnit "
        Else
            amountFlexiblePerUnitString = ", 1 as AmountInFlexiblePerUnit "
        End If
        sqlString = "Select od.OrderDetailID, od.ProductID, od.SaleMode, p.ProductCode, " & sqlString & " ProductName, od.Amount,  od.ProductSetType, od.VATType, od.OrderStatusID, p.PrinterID, od.Price, od.RetailPrice, ol.PGroupID, ol.SetGroupNo,  od.MinimumPrice, od.DiscountAllow, od.PromotionPriceID, od.PromotionNPriceID, od.HasServiceCharge,  ol.CommissionPrice, ol.CommissionPriceVAT, od.Comment " & amountFlexiblePerUnitString & "From OrderDetailFront od, Products p, OrderProductSetLinkDetailFront ol Where p.ProductID = od.ProductID AND od.TransactionID = " & transID & " AND   od.ComputerID = " & transComID & " AND ol.OrderLinkID = " & orderLinkID & " AND   od.TransactionID = ol.TransactionID AND od.ComputerID = ol.ComputerID AND   od.OrderDetailID = ol.OrderDetailID  Order by ol.SetGroupNo, OrderDetailID "
        Return dbUtil.List(sqlString, objCnn)
    End Function

    ''' <summary>
    ''' Sets a new status and void staff on the given order lines and on any comment lines linked to
    ''' them. orderID must not be empty, because the trim on the joined string needs at least one
    ''' entry.
    ''' </summary>
    Public Shared Function VoidOrderStatus(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal orderID() As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderStatus As Integer, ByVal staffID As Integer) As Integer
        Dim groupOfOrderID As String = ""
        For i As Integer = 0 To orderID.Length - 1
            groupOfOrderID &= orderID(i) & ", "
        Next
        groupOfOrderID = Mid(groupOfOrderID, 1, Len(groupOfOrderID) - 2)

        ' Finds comment lines attached to the orders, so a voided order does not leave its
        ' comments active.
        Dim sqlString As String = "Select OrderDetailID From OrderCommentLinkFront  Where CommentForOrderID IN (" & groupOfOrderID & ") AND TransactionID = " & transID & " AND  ComputerID = " & transComID
        Dim dt As DataTable = dbUtil.List(sqlString, objCnn, objTrans)
        If dt.Rows.Count <> 0 Then
            ' Adds the comment line IDs to the list: orders 5, 7 with linked comment 9 give "5, 7,
            ' 9", which becomes "(5, 7, 9)" below.
            groupOfOrderID &= ", "
            For i As Integer = 0 To dt.Rows.Count - 1
                groupOfOrderID &= dt.Rows(i)("OrderDetailID") & ", "
            Next
            groupOfOrderID = Mid(groupOfOrderID, 1, Len(groupOfOrderID) - 2)
        End If
        groupOfOrderID = "(" & groupOfOrderID & ")"
        sqlString = "Update OrderDetailFront Set OrderStatusID = " & orderStatus & " "
        sqlString &= ", VoidStaffID = " & staffID
        sqlString &= " Where OrderDetailID IN " & groupOfOrderID & " AND TransactionID = " & transID & " AND ComputerID = " & transComID
        dbUtil.sqlExecute(sqlString, objCnn, objTrans)
    End Function

    ''' <summary>
    ''' Array overload. It joins the order IDs and passes them on, and does nothing for an empty
    ''' array.
    ''' </summary>
    Public Shared Function VoidOrderProcessDetailFromOrderDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal productLevelID As Integer, ByVal orderID() As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal voidStatus As Integer, ByVal updateStaffID As Integer, ByVal updateDateTime As String) As Integer
        Dim groupOfOrderID As String = ""
        For i As Integer = 0 To orderID.Length - 1
            groupOfOrderID &= orderID(i) & ", "
        Next

        If groupOfOrderID <> "" Then
            groupOfOrderID = Mid(groupOfOrderID, 1, Len(groupOfOrderID) - 2)
            Call VoidOrderProcessDetailFromOrderDetail(dbUtil, objCnn, objTrans, productLevelID, groupOfOrderID, transID, transComID, voidStatus, updateStaffID, updateDateTime)
        End If
    End Function

    ''' <summary>
    ''' Maps order lines to their kitchen process IDs and marks those process rows with the given
    ''' status, finish staff and finish time for one product level.
    ''' </summary>
    Public Shared Function VoidOrderProcessDetailFromOrderDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal productLevelID As Integer, ByVal strOrderID As String, ByVal transID As Integer, ByVal transComID As Integer, ByVal processStatus As Integer, ByVal updateStaffID As Integer, ByVal updateDateTime As String) As Integer
        ' ProcessID 0 is excluded, so order lines without a process row are not touched.
        Dim sqlString As String = "Select ProcessID From OrderDetailFront Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND  OrderDetailID IN (" & strOrderID & ") AND ProcessID <> 0 "
        'Create String Process ID To Update
        Dim dt As DataTable = dbUtil.List(sqlString, objCnn, objTrans)
        Dim groupOfProcessID As String = ""
        For i As Int16 = 0 To dt.Rows.Count - 1
            groupOfProcessID &= dt.Rows(i)("ProcessID") & ", "
        Next
        If groupOfProcessID <> "" Then
            groupOfProcessID = Mid(groupOfProcessID, 1, Len(groupOfProcessID) - 2)
            ' updateDateTime is pasted into the SQL as it is, so the caller must pass text that is
            ' already a valid MySQL date-time expression or literal.
            sqlString = "Update OrderProcessDetailFront Set ProcessStatus = " & processStatus & ", FinishStaffID = " & updateStaffID & ", FinishDateTime = " & updateDateTime & " Where ProductLevelID = " & productLevelID & " AND ProcessID IN (" & groupOfProcessID & ") "
            dbUtil.sqlExecute(sqlString, objCnn, objTrans)
        End If
    End Function

    ''' <summary>
    ''' Voids every order line that belongs to the given product-set link IDs. It resolves link IDs
    ''' to order lines, optionally moves staff queues back, updates status, removes comment links,
    ''' and then updates process rows according to the checker system in use.
    ''' </summary>
    Public Shared Function VoidProductInProductSet(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal orderLinkID() As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal transSaleDate As Date, ByVal orderStatus As Integer, ByVal staffID As Integer, ByVal bolSetStaffInQueue As Boolean, ByVal hasCheckerSystem As Integer, ByVal productLevelID As Integer, ByVal updateDate As String) As Integer
        Dim groupOfLinkID As String = ""
        For i As Integer = 0 To orderLinkID.Length - 1
            groupOfLinkID &= orderLinkID(i) & ", "
        Next

        ' An empty link array skips all steps.
        If groupOfLinkID <> "" Then
            groupOfLinkID = Mid(groupOfLinkID, 1, Len(groupOfLinkID) - 2)
            Dim strSqlGetOrderDetailID As String = "Select OrderDetailID From OrderProductSetLinkDetailFront Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND  OrderLinkID IN (" & groupOfLinkID & ") "
            Dim dt As DataTable = dbUtil.List(strSqlGetOrderDetailID, objCnn, objTrans)
            Dim groupOfOrderID As String = ""
            Dim i As Integer
            For i = 0 To dt.Rows.Count - 1
                groupOfOrderID &= dt.Rows(i)("OrderDetailID") & ", "

                ' The staff working queue is moved to its previous state for each order line as it
                ' is read, before the status update below.
                If bolSetStaffInQueue = True Then
                    'Set Working Queue to Previous
                    Call pRoMiSeStaffQueue.clsStaffQueue.SetCurrentStaffWorkingQueueToPrevious(dbUtil, objCnn, objTrans, transID, transComID, dt.Rows(i)("OrderDetailID"), clsUtilData.POSShopID, transSaleDate)
                End If
            Next

            ' Link IDs with no member rows leave groupOfOrderID empty, so no update or delete is
            ' run.
            If groupOfOrderID <> "" Then
                groupOfOrderID = Mid(groupOfOrderID, 1, Len(groupOfOrderID) - 2)

                'Update VoidStaffID
                Dim sqlString As String = "Update OrderDetailFront Set VoidStaffID = " & staffID & ", OrderStatusID = " & orderStatus & " Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND  OrderDetailID IN (" & groupOfOrderID & ") "
                dbUtil.sqlExecute(sqlString, objCnn, objTrans)

                'Delete comment of order in OrderCommentLinkFront when we void the main order
                Call DeleteCommentOrderInCommentLinkFront(dbUtil, objCnn, objTrans, "(" & groupOfOrderID & ")", transID, transComID)

                ' Process rows are only updated when a checker or kitchen system is configured.
                If hasCheckerSystem <> ePOSStaffCheckerWorkingSystemType.NONE Then
                    Dim processStatus As Integer
                    ' Shop option VoidBillProduceProductOption = 2 selects process status 98, and
                    ' any other value selects 99.
                    If clsUtilData.POSShopProperty("VoidBillProduceProductOption") = 2 Then
                        processStatus = 98
                    Else
                        processStatus = 99
                    End If

                    Select Case hasCheckerSystem
                        ' Desk and cashier checker setups update OrderProcessDetailFront through
                        ' the string overload above. Other configured types besides KDS get no
                        ' process update.
                        Case ePOSStaffCheckerWorkingSystemType.DESK_WITH_CHECKER, ePOSStaffCheckerWorkingSystemType.CASHIER_WITH_CHECKER
                            VoidOrderProcessDetailFromOrderDetail(dbUtil, objCnn, objTrans, productLevelID, groupOfOrderID, transID, transComID, processStatus, staffID, updateDate)

                        Case ePOSStaffCheckerWorkingSystemType.KDS
                            ' KDS setups pass the same order list and status to the KDS process
                            ' routine in the order-process module.
                            Call POSOrderProcessSQL.POSOrderProcessSQL.KDS_VoidOrderProcessDetailFromOrderDetail(dbUtil, objCnn, objTrans, groupOfOrderID, transID, transComID, processStatus, staffID, updateDate)
                    End Select
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Reads one order line of the transaction by its OrderDetailID, without the transaction
    ''' object.
    ''' </summary>
    Public Shared Function GetSingleOrderDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderDetailID As Integer) As DataTable
        Dim strSql As String = "Select * From OrderDetailFront Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND  OrderDetailID = " & orderDetailID
        Return dbUtil.List(strSql, objCnn)
    End Function
    ''' <summary>
    ''' Writes the given print status and order status to the single flexible-product line, so it
    ''' can be handled again after its contents change.
    ''' </summary>
    Public Shared Function ResetPrintStatusAndOrderStatusForUpdateFlexProduct(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal transID As Integer, ByVal transComID As Integer, ByVal flexOrderDetailID As Integer, ByVal orderStatus As Integer, ByVal printStatus As Integer) As Integer
        Dim sqlString As String = "Update OrderDetailFront Set PrintStatus = " & printStatus & ", OrderStatusID = " & orderStatus & " Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND  OrderDetailID = " & flexOrderDetailID & " "
        dbUtil.sqlExecute(sqlString, objCnn, objTrans)
    End Function
    ''' <summary>
    ''' Gives every set-link row of the transaction still marked OrderLinkID -1 the real
    ''' orderLinkID. It must run before other -1 rows are added in the same transaction, or those
    ''' rows would take the same link ID. It returns the sqlExecute result.
    ''' </summary>
    Public Shared Function SetOrderLinkInProductSetLink(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal orderLinkID As Integer, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Dim strGroupOfOrderLink As String = " Update OrderProductSetLinkDetailFront  Set OrderLinkID = " & orderLinkID & " Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND OrderLinkID = -1 "
        Return dbUtil.sqlExecute(strGroupOfOrderLink, objCnn, objTrans)
    End Function

End Class
