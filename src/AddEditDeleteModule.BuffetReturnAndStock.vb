' Holds buffet order-link maintenance, kitchen reprint of voided orders, the product-return
' dialog, count-down stock checks, sale-mode product naming and top-up order deletion for the
' front POS. Most functions report through a Boolean result plus a ByRef resultText, which is
' empty on success and holds a message or the exception text on failure. The database-writing
' functions read their input rows first, then do all their writes on one serializable MySQL
' transaction over clsVariable.POSConn, committing at the end or rolling back on any exception.
' For stock, the public check functions gather product IDs and amounts and load current
' out-of-stock rows in a single query. They then pass each product to the private per-product
' check, which compares the requested amount with the stock left.
Imports MySql.Data
Imports FrontUtil
Imports POSTypeClass
Imports pRoMiSeUtil.pRoMiSeUtil

Partial Module AddEditDeleteModule

    ''' <summary>
    ''' Links the transaction's unlinked orders to its buffet order. The buffet order ID and
    ''' candidate orders are read before the transaction. Inside it, old links for those order
    ''' detail IDs are deleted, one new link per order is added pointing at the buffet order, and
    ''' the orders are flagged with product-set type -6.
    ''' </summary>
    Friend Function Buffet_InsertOrderLinkForOrderAfterPaidTransaction(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByRef resultText As String) As Boolean
        Dim tmpBuffetOrderID As Integer = 0

        tmpBuffetOrderID = POSOrderMySQL.GetBuffetOrderIDForPaidTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, True)
        Dim dtOrder As DataTable = POSOrderMySQL.GetOrderForAddLinkToBuffetOrdeForPaidTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID)

        Dim tran As MySqlClient.MySqlTransaction
        ' The delete, the inserts and the flag update below share this transaction, so either all
        ' of them commit or none do.
        tran = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
        Try
            Dim i As Integer
            Dim orderString As String

            orderString = ""
            ' Builds a comma list of order detail IDs; rows 11 and 12 give "11, 12, ", and the Mid
            ' call then trims it to "11, 12".
            For i = 0 To dtOrder.Rows.Count - 1
                orderString &= dtOrder.Rows(i).Item("OrderDetailID") & ", "
            Next
            ' With no rows the list becomes "-1", so the SQL helpers never receive an empty
            ' string.
            If orderString = "" Then
                orderString = "-1"
            Else
                orderString = Mid(orderString, 1, Len(orderString) - 2)
            End If

            ' The delete comes before the inserts, so the links added in the next loop are the
            ' only ones left for these orders.
            POSOrderMySQL.DeleteOrderInProductSetLink(clsVariable.POSDBUtil, clsVariable.POSConn, tran, transID, transComID, orderString)

            For i = 0 To dtOrder.Rows.Count - 1
                ' The last fixed arguments pass tmpBuffetOrderID and True; the end-of-day routine
                ' makes the same call with False.
                POSOrderMySQL.AddNewProductSetLink(clsVariable.POSDBUtil, clsVariable.POSConn, tran, dtOrder.Rows(i).Item("OrderDetailID"), transID, transComID, dtOrder.Rows(i).Item("ProductID"), 0, 0, 1, 1, tmpBuffetOrderID, 0, True, clsUtilData.dtOrderProductSetLinkField)
            Next

            POSOrderMySQL.SetProductSetTypeForAddLinkToBuffetOrderForPaidTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, tran, transID, transComID, orderString, -6) 'Set Flag for reset link of these order.
            tran.Commit()
        Catch ex As Exception
            ' Rollback discards any partial delete or insert; the caller gets the full exception
            ' text.
            tran.Rollback()
            resultText = ex.ToString
            Return False
        End Try

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Undoes the buffet linking. It finds the orders currently linked to this transaction's buffet
    ''' order and deletes their links in one transaction. Their product-set type is then set back to
    ''' 0, and no new links are added.
    ''' </summary>
    Friend Function Buffet_SetOrderLinkForOrderAfterPaidTransactionToNormalOrder(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByRef resultText As String) As Boolean
        Dim tmpBuffetOrderID As Integer = 0

        tmpBuffetOrderID = POSOrderMySQL.GetBuffetOrderIDForPaidTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, True)
        ' Unlike the add path, this query takes tmpBuffetOrderID, so it returns only orders tied
        ' to that buffet order.
        Dim dtOrder As DataTable = POSOrderMySQL.GetOrderForResetLinkBuffetOrderForPaidTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, tmpBuffetOrderID)

        Dim tran As MySqlClient.MySqlTransaction
        tran = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
        Try
            Dim i As Integer
            Dim orderString As String

            orderString = ""
            For i = 0 To dtOrder.Rows.Count - 1
                orderString &= dtOrder.Rows(i).Item("OrderDetailID") & ", "
            Next
            If orderString = "" Then
                orderString = "-1"
            Else
                orderString = Mid(orderString, 1, Len(orderString) - 2)
            End If

            POSOrderMySQL.DeleteOrderInProductSetLink(clsVariable.POSDBUtil, clsVariable.POSConn, tran, transID, transComID, orderString)

            POSOrderMySQL.SetProductSetTypeForAddLinkToBuffetOrderForPaidTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, tran, transID, transComID, orderString, 0) 'Set Flag for set normal order back to this order.
            tran.Commit()
        Catch ex As Exception
            tran.Rollback()
            resultText = ex.ToString
            Return False
        End Try

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' End-of-day repair for the current business date and shop. Rows from the listing query are
    ''' processed in runs sharing TransactionID and ComputerID. A link is added for each row whose
    ''' OrderLinkID is null, and when a run ends its orders are flagged with product-set type -6 and
    ''' status 1. Missing order discount details are then inserted, all within one transaction.
    ''' </summary>
    Friend Function Buffet_CheckOrderLinkAndOrderDiscountDetailForOrderAfterPaidTransactionAtEndDay(ByVal clsVariable As ClassGlobalVariable, ByRef resultText As String) As Boolean
        Dim isNewTransactionGroup As Boolean
        Dim tmpBuffetOrderID As Integer = 0
        Dim currentBuffetTransactionID As Integer = -1
        Dim currentComputerID As Integer = -1
        Dim listOfOrder As String
        Dim BusinessDate As String
        Dim dtAllProductLink As DataTable
        Dim tran As MySqlClient.MySqlTransaction

        ' The same formatted date feeds both the listing query and the discount insert at the end.
        BusinessDate = FormatDateForMySQL(clsUtilData.POSCurrentDate)
        dtAllProductLink = POSOrderMySQL.ListMissingBuffetLinkOrNotSubmitOrderAtEndDay(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID, BusinessDate)

        tran = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
        Try
            ' With no rows the grouping is skipped, but the discount insert below still runs.
            If dtAllProductLink.Rows.Count > 0 Then
                Dim i As Integer
                currentBuffetTransactionID = -1
                currentComputerID = -1
                tmpBuffetOrderID = -1
                listOfOrder = ""
                ' The loop runs to Rows.Count, one past the last row, so the final run is flushed.
                ' For rows (T1,C1),(T1,C1),(T2,C1): i=2 flushes T1's two orders, i=3 flushes T2's
                ' order and then exits at the check below.
                For i = 0 To dtAllProductLink.Rows.Count
                    ' At i=0 there is no earlier run to flush; the current IDs are still -1 and
                    ' the list is empty.
                    If i = 0 Then
                        isNewTransactionGroup = False
                    ElseIf i = dtAllProductLink.Rows.Count Then
                        isNewTransactionGroup = True
                    Else
                        ' The current IDs still hold the previous row's values here, because they
                        ' are overwritten only after the flush.
                        If currentBuffetTransactionID <> dtAllProductLink.Rows(i).Item("TransactionID") _
                        Or currentComputerID <> dtAllProductLink.Rows(i).Item("ComputerID") Then
                            isNewTransactionGroup = True
                        Else
                            isNewTransactionGroup = False
                        End If
                    End If

                    ' The flush uses the previous run's transaction and computer IDs and trims the
                    ' trailing ", " from the list.
                    If isNewTransactionGroup = True AndAlso listOfOrder <> "" Then
                        listOfOrder = Mid(listOfOrder, 1, Len(listOfOrder) - 2)
                        POSOrderMySQL.SetProductSetTypeAndOrderStatusForAddLinkToBuffetOrder(clsVariable.POSDBUtil, clsVariable.POSConn, tran, currentBuffetTransactionID, currentComputerID, listOfOrder, -6, 1)
                        listOfOrder = ""
                    End If

                    If i = dtAllProductLink.Rows.Count Then
                        Exit For
                    End If

                    ' The buffet order ID is looked up once per run, on its first row, and is
                    ' reused for every link added in that run.
                    If currentBuffetTransactionID <> dtAllProductLink.Rows(i).Item("TransactionID") _
                    Or currentComputerID <> dtAllProductLink.Rows(i).Item("ComputerID") Then
                        tmpBuffetOrderID = POSOrderMySQL.GetBuffetOrderIDForPaidTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, dtAllProductLink.Rows(i).Item("TransactionID"), dtAllProductLink.Rows(i).Item("ComputerID"), False)
                    End If

                    currentBuffetTransactionID = dtAllProductLink.Rows(i).Item("TransactionID")
                    currentComputerID = dtAllProductLink.Rows(i).Item("ComputerID")

                    ' Every row joins the run's list and gets flagged, but only rows without an
                    ' existing link get a new one.
                    listOfOrder &= dtAllProductLink.Rows(i).Item("OrderDetailID") & ", "

                    If IsDBNull(dtAllProductLink.Rows(i).Item("OrderLinkID")) Then
                        POSOrderMySQL.AddNewProductSetLink(clsVariable.POSDBUtil, clsVariable.POSConn, tran, dtAllProductLink.Rows(i).Item("OrderDetailID"), currentBuffetTransactionID, currentComputerID, dtAllProductLink.Rows(i).Item("ProductID"), 0, 0, 1, 1, tmpBuffetOrderID, 0, False, clsUtilData.dtOrderProductSetLinkField)
                    End If
                Next
            End If

            'Insert ลดซ้ำ หากข้างต้นไม่ทำงาน
            POSOrderMySQL.InsertMissingOrderDiscountDetailForBuffetOrderAtEndDay(clsVariable.POSDBUtil, clsVariable.POSConn, tran, clsUtilData.POSShopID, BusinessDate)
            tran.Commit()
        Catch ex As Exception
            tran.Rollback()
            resultText = ex.ToString
            Return False
        End Try

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Reprints the deleted orders to the kitchen as a void job. Only orders with status 1 or 5
    ''' qualify, and only when the computer's PrintToKitchen property is 1. Returns False when
    ''' nothing qualifies; otherwise returns the print call's result.
    ''' </summary>
    Friend Function PrintVoidOrder(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal deleteOrderList As List(Of Data_OrderDetail), ByVal voidStaffID As Integer, ByVal voidStaffCode As String, ByVal voidStaffFirstName As String, ByVal voidStaffLastName As String, ByVal voidReason As String, ByRef resultText As String) As Boolean
        Dim orderList() As Integer = {}
        For Each eachOrder As Data_OrderDetail In deleteOrderList
            ' When PrintToKitchen is not 1, orderList stays empty and the function returns False
            ' at the length check.
            If clsUtilData.POSComputerProperty("PrintToKitchen") = 1 Then
                Select Case eachOrder.iOrderStatus
                    Case 1, 5
                        ' Grows the array by one: with Length n, ReDim to upper bound n gives n+1
                        ' slots, and the new ID goes in the last one.
                        ReDim Preserve orderList(orderList.Length)
                        orderList(orderList.Length - 1) = eachOrder.iOrderID
                End Select
            End If
        Next
        If orderList.Length = 0 Then
            Return False
        End If

        Dim listOfOrder As String
        listOfOrder = ""
        Dim i As Integer
        For i = 0 To orderList.Length - 1
            listOfOrder &= orderList(i) & ", "
        Next
        Dim printComplimentMessage As Boolean = True
        ' Trimming is safe here because the length check above guarantees at least one ID.
        listOfOrder = Mid(listOfOrder, 1, Len(listOfOrder) - 2)
        Dim tableName As String
        Dim tranName As String
        Dim dt As DataTable

        ' i is reused as the customer count passed to the print call. Restaurant mode reads
        ' NoCustomer from the first row, or 0 if there is none; other modes use 0. Only Restaurant
        ' fills the table name, and only FastFood and Hotel fill the transaction name.
        Select Case clsUtilData.POSCurrentInterface
            Case ShopType.Restaurant
                tableName = POSDBSQLFront.POSManageTransaction.GetTableName(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TableID)
                tranName = ""
                dt = POSDBSQLFront.POSManageTransaction.GetNameAndNumberOfCustomer(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)
                If dt.Rows.Count <> 0 Then
                    i = dt.Rows(0).Item("NoCustomer")
                Else
                    i = 0
                End If
            Case ShopType.FastFood, ShopType.Hotel
                tableName = ""
                tranName = POSDBSQLFront.POSManageTransaction.GetTransactionName(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)
                i = 0
            Case Else
                tableName = ""
                tranName = ""
                i = 0
        End Select

        ' The print call fills resultText itself, and its Boolean is returned unchanged.
        Return clsVariable.clsPrintJobOrder.RePrintJobOrderFromFront(transDetail.TransactionID, transDetail.ComputerID, listOfOrder, transDetail.SaleMode, transDetail.TableID, tableName, i, tranName, printComplimentMessage, voidStaffID, voidStaffCode, voidStaffFirstName, voidStaffLastName, transDetail.SaleDate, clsUtilData.POSComputerID, 17, "", voidReason, transDetail.IsSplitTransaction, True, resultText)

    End Function

    ''' <summary>
    ''' Uses the logged-in staff record when the IDs match and otherwise loads the staff from the
    ''' database. It then shows the return form modally and refreshes the order list only if the
    ''' form set RefreshData.
    ''' </summary>
    Friend Function ReturnProductProcess(ByVal clsVariable As ClassGlobalVariable, ByRef transDetail As Data_TransactionDetail, ByVal returnOrderStaffID As Integer, ByRef resultText As String) As Boolean
        Dim returnStaffData As Data_StaffDetail
        If returnOrderStaffID = clsUtilData.POSStaffData.iStaffID Then
            returnStaffData = clsUtilData.POSStaffData
        Else
            returnStaffData = clsUtilData.RetrieveStaffDetail(clsVariable.POSDBUtil, clsVariable.POSConn, returnOrderStaffID)
        End If

        Try
            Dim returnOrderForm As New frmReturnOrder(clsVariable, transDetail, returnStaffData)
            returnOrderForm.ShowDialog()
            If returnOrderForm.RefreshData = True Then
                RefreshTransactionModule.RefreshOrderList(clsVariable, False, True, transDetail)
            End If
            returnOrderForm.Dispose()
        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try
        resultText = ""

        Return True
    End Function

#Region "Check Out of Stock Product For Count-Down Stock"

    ''' <summary>
    ''' Applies only in count-down mode; any other mode passes at once. Amounts are totalled per
    ''' product across the transaction's rows. Product sets (type 1) add their components, each
    ''' scaled by the set's amount. Current stock is then loaded once, and each total is checked.
    ''' </summary>
    Friend Function CheckOutOfStockProductForCountDownStockBeforeSubmitOrder(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        If clsUtilData.POSOutOfStockType <> OutOfStockProduct.CountDown Then
            resultText = ""
            Return True
        End If

        Dim dtProduct As DataTable
        Dim dtProductInProductSet As DataTable
        Dim dtCurrentOutOfStock As DataTable
        Dim i, j, k As Integer
        Dim productList As String = ""
        Dim haveEachProduct As Boolean

        dtProduct = POSOrderMySQL.GetProductForCheckOutOfStockProductBeforeSubmitOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)
        Dim checkOutOfStockProductID(-1) As Integer
        Dim checkOutOfStockAmount(-1) As Decimal
        For i = 0 To dtProduct.Rows.Count - 1
            ' Rows with ProductSetType -1 are neither counted nor expanded.
            If Not dtProduct.Rows(i).Item("ProductSetType") = -1 Then
                productList &= dtProduct.Rows(i).Item("ProductID") & ", "

                ' A null TotalAmount is written back to the row as 0 before it is summed.
                If IsDBNull(dtProduct.Rows(i).Item("TotalAmount")) Then
                    dtProduct.Rows(i).Item("TotalAmount") = 0
                End If
                haveEachProduct = False
                ' Linear search merges repeated products; product 5 on two rows with amounts 2 and
                ' 3 becomes one entry of 5.
                For k = 0 To checkOutOfStockProductID.Length - 1
                    If dtProduct.Rows(i).Item("ProductID") = checkOutOfStockProductID(k) Then
                        checkOutOfStockAmount(k) += dtProduct.Rows(i).Item("TotalAmount")
                        haveEachProduct = True
                    End If
                Next
                If haveEachProduct = False Then
                    ReDim Preserve checkOutOfStockProductID(checkOutOfStockProductID.Length)
                    checkOutOfStockProductID(checkOutOfStockProductID.Length - 1) = dtProduct.Rows(i).Item("ProductID")
                    ReDim Preserve checkOutOfStockAmount(checkOutOfStockAmount.Length)
                    checkOutOfStockAmount(checkOutOfStockAmount.Length - 1) = dtProduct.Rows(i).Item("TotalAmount")
                End If

                ' The set row itself was already counted under its own ID above; here each
                ' component also gains TotalAmount times ProductAmount, for example a set amount
                ' of 2 with component amount 3 adds 6.
                If dtProduct.Rows(i).Item("ProductSetType") = 1 Then
                    'Product Set
                    dtProductInProductSet = POSDBSQLFront.POSProductSQL.GetProductInProductSet(clsVariable.POSDBUtil, clsVariable.POSConn, dtProduct.Rows(i).Item("ProductID"), clsUtilData.POSCurrentDate, dtProduct.Rows(i).Item("SaleMode"))
                    For j = 0 To dtProductInProductSet.Rows.Count - 1
                        haveEachProduct = False
                        For k = 0 To checkOutOfStockProductID.Length - 1
                            If dtProductInProductSet.Rows(j).Item("ProductID") = checkOutOfStockProductID(k) Then
                                checkOutOfStockAmount(k) += dtProduct.Rows(i).Item("TotalAmount") * dtProductInProductSet.Rows(j).Item("ProductAmount")
                                haveEachProduct = True
                            End If
                        Next
                        If haveEachProduct = False Then
                            ReDim Preserve checkOutOfStockProductID(checkOutOfStockProductID.Length)
                            checkOutOfStockProductID(checkOutOfStockProductID.Length - 1) = dtProductInProductSet.Rows(j).Item("ProductID")
                            ReDim Preserve checkOutOfStockAmount(checkOutOfStockAmount.Length)
                            checkOutOfStockAmount(checkOutOfStockAmount.Length - 1) = dtProduct.Rows(i).Item("TotalAmount") * dtProductInProductSet.Rows(j).Item("ProductAmount")
                            ' Component IDs join the query list only when first seen; top-level
                            ' IDs are appended on every row, so the list can repeat an ID.
                            productList &= dtProductInProductSet.Rows(j).Item("ProductID") & ", "
                        End If
                    Next
                End If
            End If
        Next

        If productList = "" Then
            productList = "-1"
        Else
            productList = Mid(productList, 1, Len(productList) - 2)
        End If

        dtCurrentOutOfStock = POSDBSQLFront.POSProductSQL.GetCurrentOutOfStockProduct(clsVariable.POSDBUtil, clsVariable.POSConn, productList, clsUtilData.POSShopID)

        ' Stops at the first product that fails, leaving its message in resultText.
        For i = 0 To checkOutOfStockProductID.Length - 1
            If CheckOutOfStockProductForCountDownStock(clsVariable, dtCurrentOutOfStock, checkOutOfStockProductID(i), checkOutOfStockAmount(i), resultText) = False Then
                Return False
            End If
        Next

        resultText = ""
        Return True

    End Function

    ''' <summary>
    ''' A product with no row in dtCurrentOutOfStock passes. Otherwise the balance is CurrentStock
    ''' minus addAmount, and a negative balance fails. For example, stock 3 and amount 5 give -2,
    ''' and the message reports 3 left; with stock 0 the shorter sold-out text is used instead.
    ''' </summary>
    Private Function CheckOutOfStockProductForCountDownStock(ByVal clsVariable As ClassGlobalVariable, ByVal dtCurrentOutOfStock As DataTable, ByVal productID As Integer, ByVal addAmount As Decimal, ByRef resultText As String) As Boolean
        If clsUtilData.POSOutOfStockType <> OutOfStockProduct.CountDown Then
            resultText = ""
            Return True
        End If

        ' An empty table means none of the products is stock-limited, so every amount passes.
        If dtCurrentOutOfStock.Rows.Count = 0 Then
            resultText = ""
            Return True
        End If

        Dim dRowOutOfStock As DataRow()
        Dim bal As Decimal
        dRowOutOfStock = dtCurrentOutOfStock.Select("ProductID = " & productID)
        If dRowOutOfStock.Length > 0 Then
            ' A null stock is written as 0 into the shared table, so later checks on the same
            ' table also see 0.
            If IsDBNull(dRowOutOfStock(0).Item("CurrentStock")) Then
                dRowOutOfStock(0).Item("CurrentStock") = 0
            End If
            bal = dRowOutOfStock(0).Item("CurrentStock") - addAmount

            If bal < 0 Then
                If dRowOutOfStock(0).Item("CurrentStock") = 0 Then
                    resultText = FrontUtil.POSLanguageFunction.GetLanguageText(5, 45, "ไม่อนุญาตให้เพิ่มสินค้า") & " " & dRowOutOfStock(0).Item("ProductName") & " " & FrontUtil.POSLanguageFunction.GetLanguageText(5, 46, "เนื่องจากสินค้าหมดแล้ว")
                Else
                    resultText = FrontUtil.POSLanguageFunction.GetLanguageText(5, 45, "ไม่อนุญาตให้เพิ่มสินค้า") & " " & dRowOutOfStock(0).Item("ProductName") & " " & FrontUtil.POSLanguageFunction.GetLanguageText(5, 47, "เนื่องจากมีจำนวนที่สามารถสั่งได้เหลือเพียง") & " " & Format(dRowOutOfStock(0).Item("CurrentStock"), clsUtilData.StringFormat_Amount) & " " & FrontUtil.POSLanguageFunction.GetLanguageText(5, 48, "ชิ้น")
                End If
                Return False
            End If
        End If

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Wraps one product and amount into one-element arrays. dtCurrentOutOfStock comes back ByRef,
    ''' so the caller can reuse the loaded rows.
    ''' </summary>
    Friend Function CheckOutOfStockProductForCountDownStockForProduct(ByVal clsVariable As ClassGlobalVariable, ByVal productID As Integer, ByVal amount As Decimal, ByRef dtCurrentOutOfStock As DataTable, ByRef resultText As String) As Boolean
        Dim checkOutOfStockProductID(0) As Integer
        checkOutOfStockProductID(0) = productID
        Dim checkOutOfStockAmount(0) As Decimal
        checkOutOfStockAmount(0) = amount

        Return CheckOutOfStockProductForCountDownStockForGroupOfProduct(clsVariable, checkOutOfStockProductID, checkOutOfStockAmount, dtCurrentOutOfStock, resultText)

    End Function

    ''' <summary>
    ''' productID and amount are parallel arrays indexed together. Outside count-down mode the
    ''' caller gets an empty table. Stock for all IDs is loaded in one query, and only amounts above
    ''' 0 are checked, so zero or negative amounts always pass.
    ''' </summary>
    Friend Function CheckOutOfStockProductForCountDownStockForGroupOfProduct(ByVal clsVariable As ClassGlobalVariable, ByVal productID() As Integer, ByVal amount() As Decimal, ByRef dtCurrentOutOfStock As DataTable, ByRef resultText As String) As Boolean
        If clsUtilData.POSOutOfStockType <> OutOfStockProduct.CountDown Then
            dtCurrentOutOfStock = New DataTable
            resultText = ""
            Return True
        End If

        Dim i As Integer
        Dim productList As String = ""

        For i = 0 To productID.Length - 1
            productList &= productID(i) & ", "
        Next
        ' An empty ID array turns into "-1" so the stock query still gets a list.
        If productList = "" Then
            productList = "-1"
        Else
            productList = Mid(productList, 1, Len(productList) - 2)
        End If

        dtCurrentOutOfStock = POSDBSQLFront.POSProductSQL.GetCurrentOutOfStockProduct(clsVariable.POSDBUtil, clsVariable.POSConn, productList, clsUtilData.POSShopID)

        For i = 0 To productID.Length - 1
            If amount(i) > 0 Then
                If CheckOutOfStockProductForCountDownStock(clsVariable, dtCurrentOutOfStock, productID(i), amount(i), resultText) = False Then
                    Return False
                End If
            End If
        Next

        resultText = ""
        Return True
    End Function

#End Region

#Region "Set Product Name by Sale Mode for Add Product Normal, Product Size and Flexible Size"

    ''' <summary>
    ''' Saves each name into a new ProductOriginalName column; the column is added unconditionally,
    ''' so the table must not already have it. If the sale mode has a property row, PrefixText is
    ''' put before the name when PositionPrefix is 0 and after it otherwise. With PrefixText "(TA)"
    ''' and PositionPrefix 0, "Tea" becomes "(TA)Tea".
    ''' </summary>
    Friend Sub SetProductNameBySaleModeForAddProductSizeAndFlexible(ByRef dtProduct As DataTable, ByVal saleMode As Integer)
        dtProduct.Columns.Add("ProductOriginalName", System.Type.GetType("System.String"))
        Dim i As Integer
        Dim dRows() As DataRow = clsUtilData.POSShopSaleModeProperty.Select("SaleModeID = " & saleMode)
        ' An unknown sale mode leaves names unchanged and only copies them into the new column.
        If dRows.Length = 0 Then
            For i = 0 To dtProduct.Rows.Count - 1
                If Not IsDBNull(dtProduct.Rows(i).Item("ProductName")) Then
                    dtProduct.Rows(i).Item("ProductOriginalName") = dtProduct.Rows(i).Item("ProductName")

                Else
                    dtProduct.Rows(i).Item("ProductOriginalName") = ""
                End If
            Next
        Else
            For i = 0 To dtProduct.Rows.Count - 1
                ' Null names get an empty original name and are left null rather than prefixed.
                If Not IsDBNull(dtProduct.Rows(i).Item("ProductName")) Then
                    dtProduct.Rows(i).Item("ProductOriginalName") = dtProduct.Rows(i).Item("ProductName")
                    If dRows(0).Item("PositionPrefix") = 0 Then
                        dtProduct.Rows(i).Item("ProductName") = dRows(0).Item("PrefixText") & dtProduct.Rows(i).Item("ProductName")
                    Else
                        dtProduct.Rows(i).Item("ProductName") = dtProduct.Rows(i).Item("ProductName") & dRows(0).Item("PrefixText")
                    End If
                Else
                    dtProduct.Rows(i).Item("ProductOriginalName") = ""
                End If
            Next
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Does nothing unless HasValueDesignCashCardFeature is set. It finds which of groupOfOrderID
    ''' are top-up orders, succeeds when there are none, and otherwise passes them to
    ''' ValueDesign_DeleteTopupOrder. resultText is cleared first so the early returns report an
    ''' empty message.
    ''' </summary>
    Friend Function DeleteTopupOrderForValueDesign(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal groupOfOrderID As String, ByRef resultText As String) As Boolean
        resultText = ""
        If clsUtilData.POSLink2OtherSystem.HasValueDesignCashCardFeature = False Then
            Return True
        End If
        Dim topupOrderID As String

        topupOrderID = POSOrderMySQL.GetOrderIDFromPrepaidTopupInfoForDelete(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, groupOfOrderID, 1)

        If topupOrderID = "" Then
            Return True
        End If

        If clsUtilData.POSLink2OtherSystem.ValueDesign_DeleteTopupOrder(transDetail.TransactionID, transDetail.ComputerID, topupOrderID, resultText) = False Then
            Return False
        End If

        Return True
    End Function

End Module
