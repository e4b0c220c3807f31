' Edits flexible (product-set) order lines and adds or edits free-typed "other" products in an
' open POS transaction. EditFlexibleProduct finds the order in transDetail.OrderList and follows
' an entourage link to its main order. It then either changes the amount through a stock check and
' UpdateAmountOfFlexibleProduct, or hands off to the detail editor. UpdateAmountOfFlexibleProduct
' rescales the parent row and its child rows in one serializable MySQL transaction.
' AddOtherProduct merges into a matching product-ID-0 line or inserts a new one, retrying the
' database work, then refreshes promotions, totals and the customer display.
' EditOrderDetailForOtherProduct rewrites such a line, and each function returns False with a
' message in resultText on failure.
Imports System.Data.SqlClient
Imports pRoMiSeUtil.pRoMiSeUtil
Imports MySql.Data.MySqlClient
Imports FrontUtil
Imports FrontUtil.POSLanguageFunction
Imports POSTypeClass.Data_TransactionDetail
Imports POSTypeClass.Data_OrderDetail
Imports POSDBSQLFront
Imports POSOrderMySQL
Imports pRoMiSeProgramProperty.ProgramPropertyFunction
Imports POSOrderProcessSQL.POSOrderProcessSQL

Partial Module AddEditDeleteModule

#Region "Edit Flexible Order Detail"

    ''' <summary>
    ''' Returns True when the user cancels or nothing changes as well as after a successful edit. It
    ''' returns False only when the order cannot be found or edited, or when the stock check or the
    ''' update fails.
    ''' </summary>
    Friend Function EditFlexibleProduct(ByVal clsVariable As ClassGlobalVariable, _
                                        ByVal editOrderID As Integer, _
                                        ByRef transDetail As POSTypeClass.Data_TransactionDetail, _
                                        ByRef resultText As String) As Boolean
        'False, resultText
        Dim isFoundMatchProduct As Boolean = False
        ' Starts as an empty placeholder; isFoundMatchProduct, not this object, records whether
        ' the loop matched an order.
        Dim editOrder As New POSTypeClass.Data_OrderDetail
        For Each orderData As POSTypeClass.Data_OrderDetail In transDetail.OrderList
            If editOrderID = orderData.iOrderID Then
                editOrder = orderData
                isFoundMatchProduct = True
                Exit For
            End If
        Next
        If isFoundMatchProduct = False Then
            resultText = GetLanguageText(5, 32, "ไม่พบ OrderID =") & " " & editOrderID
            Return False
        End If
        ' Product set types 6 and 7 are edited in place. An entourage-link line is redirected to
        ' the order named by its iOrderLinkID, so the edit applies to the main line. Every other
        ' type is refused.
        Select Case editOrder.iProductSetType
            Case 6, 7
            Case POSTypeClass.ProductSetType.EntourageLink
                ' If the linked main order is missing from the in-memory list, the function fails
                ' with the same "not found" text, naming the main order ID.
                Dim mainOrderID As Integer = editOrder.iOrderLinkID
                isFoundMatchProduct = False
                For Each orderData As POSTypeClass.Data_OrderDetail In transDetail.OrderList
                    If orderData.iOrderID = mainOrderID Then
                        editOrder = orderData
                        isFoundMatchProduct = True
                        Exit For
                    End If
                Next
                If isFoundMatchProduct = False Then
                    resultText = GetLanguageText(5, 32, "ไม่พบ OrderID =") & " " & mainOrderID
                    Return False
                End If
            Case Else
                'No Split Product or Order Is Main MultiSplit Product
                resultText = GetLanguageText(5, 33, "ไม่สามารถให้แก้ไขรายการนี้ได้เนื่องจากไม่ใช่สินค้าที่สามารถเลือกได้")
                Return False
        End Select

        Dim editForm As New frmEditFlexibleProductOption
        Dim selectEditOption As frmEditFlexibleProductOption.EditFlexible_Option
        ' In SearchProduct amount-entry mode the option dialog is skipped and detail editing is
        ' forced. Otherwise the user's choice drives the branch below.
        If clsUtilData.POSAmountWhenAddOrderType <> clsUtilData.AddAmountOrderType.SearchProduct Then
            editForm.ShowDialog()
            selectEditOption = editForm.SelectEditOption
        Else
            selectEditOption = frmEditFlexibleProductOption.EditFlexible_Option.EditDetail
        End If
        Dim isRefreshOrderList As Boolean = False
        Select Case selectEditOption
            Case frmEditFlexibleProductOption.EditFlexible_Option.Cancel
                isRefreshOrderList = False
            Case frmEditFlexibleProductOption.EditFlexible_Option.EditAmount
                Dim editAmountForm As New frmChangeProductAmount(clsVariable, editOrder.szProductName, False, editOrder.fAmount)
                editAmountForm.ShowDialog()
                If editAmountForm.ClickCancel = True Then
                    Exit Select
                End If
                ' An unchanged amount exits without touching the database or refreshing the list.
                If editAmountForm.ChangeValue = editOrder.fAmount Then
                    Exit Select
                End If
                Dim dt_AllProductStock As New DataTable
                Dim outOfStockProductID() As Integer = {}
                Dim outOfStockAmount() As Decimal = {}
                ' The stock check receives only the difference, so changing 2 to 5 passes +3. It
                ' fills dt_AllProductStock and the parallel out-of-stock arrays that
                ' UpdateAmountOfFlexibleProduct later writes inside its transaction.
                If CheckOutOfStockProductForCountDownStockEditAmount(clsVariable, transDetail, editOrder, editAmountForm.ChangeValue - editOrder.fAmount, dt_AllProductStock, outOfStockProductID, outOfStockAmount, resultText) = False Then
                    Return False
                End If

                ' Both flags are True here, so kitchen checker queues and change history are
                ' updated along with the order rows.
                If UpdateAmountOfFlexibleProduct(clsVariable, _
                                                transDetail.TransactionID, _
                                                transDetail.ComputerID, _
                                                editOrder, _
                                                transDetail.TableID, _
                                                transDetail.SaleDate, _
                                                editAmountForm.ChangeValue, _
                                                clsUtilData.POSStaffData.iStaffID, True, True, _
                                                dt_AllProductStock, outOfStockProductID, outOfStockAmount, resultText) = False Then
                    Return False
                End If

                ' The in-memory amount is changed only after the database update.
                ' UpdateAmountOfFlexibleProduct uses the old fAmount as the divisor for scaling
                ' child rows and records it as the previous amount in history.
                editOrder.fAmount = editAmountForm.ChangeValue

                isRefreshOrderList = True
                Exit Select
            Case frmEditFlexibleProductOption.EditFlexible_Option.EditDetail
                ' The detail editor sets isRefreshOrderList itself; a False return aborts with its
                ' resultText.
                If EditOrderDetailForFlexibleProduct(clsVariable, editOrder, transDetail, isRefreshOrderList, resultText) = False Then
                    Return False
                End If
            Case Else
                isRefreshOrderList = False
        End Select

        ' The order list is redrawn only when something was actually saved.
        If isRefreshOrderList = True Then
            RefreshOrderList(clsVariable, False, True, transDetail)
        End If
        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Rewrites the amount of a set's main order and scales every child row by newAmount / old
    ''' amount, all in one serializable transaction. Nothing is written when the product set is
    ''' refused before the transaction starts.
    ''' </summary>
    Friend Function UpdateAmountOfFlexibleProduct(ByVal clsVariable As ClassGlobalVariable, _
                                                  ByVal transID As Integer, _
                                                  ByVal transComID As Integer, _
                                                  ByVal editOrderData As POSTypeClass.Data_OrderDetail, _
                                                  ByVal tableID As Integer, _
                                                  ByVal saleDate As Date, _
                                                  ByVal newAmount As Decimal, _
                                                  ByVal editStaffID As Integer, _
                                                  ByVal isUpdateInChecker As Boolean, ByVal isSaveToHistory As Boolean, _
                                                  ByVal dtCurrentStock As DataTable, _
                                                  ByVal outOfStockProductID() As Integer, ByVal outOfStockAmount() As Decimal, _
                                                  ByRef resultText As String) As Boolean
        'False, result Text

        Dim mySqlTrans As MySqlTransaction
        Dim updateOrderDT As DataTable
        ' Picks which child rows get rescaled. An empty table means only the main row and its
        ' checker entry change.
        Select Case editOrderData.iProductSetType
            Case 6, 7
                ' For types 6 and 7 the flexible add type decides. NormalFlexible and any unlisted
                ' type load the children, and a buffet product changes only the main row.
                ' NotAddFlexibleAsCopyOfAddAmount is refused before any database work.
                Select Case GetFlexibleAddProductType(clsVariable, editOrderData.iProductID)
                    Case FlexibleAddProductType.NormalFlexible
                        updateOrderDT = GetOrderForEditFlexibleProduct(clsVariable.POSDBUtil, _
                                                                    clsVariable.POSConn, _
                                                                    transID, transComID, editOrderData.iOrderID, _
                                                                    clsUtilData.GetCurrentLangIDForProductName(), _
                                                                    clsUtilData.dtOrderProductSetLinkField)
                    Case FlexibleAddProductType.BuffetProduct
                        updateOrderDT = New DataTable
                    Case FlexibleAddProductType.NotAddFlexibleAsCopyOfAddAmount
                        resultText = GetLanguageText(5, 43, "ไม่สามารถให้แก้ไขจำนวนได้ เพราะไม่ใช่ชุดสินค้าที่เพิ่มเป็นชุด ๆ")
                        Return False
                    Case Else
                        updateOrderDT = GetOrderForEditFlexibleProduct(clsVariable.POSDBUtil, _
                                                                    clsVariable.POSConn, _
                                                                    transID, transComID, editOrderData.iOrderID, _
                                                                    clsUtilData.GetCurrentLangIDForProductName(), _
                                                                    clsUtilData.dtOrderProductSetLinkField)
                End Select

            ' A main split product always loads its children. Any other set type gets an empty
            ' table.
            Case POSTypeClass.ProductSetType.MainSplitProduct
                updateOrderDT = GetOrderForEditFlexibleProduct(clsVariable.POSDBUtil, _
                                                               clsVariable.POSConn, _
                                                               transID, transComID, editOrderData.iOrderID, _
                                                               clsUtilData.GetCurrentLangIDForProductName(), _
                                                               clsUtilData.dtOrderProductSetLinkField)
            Case Else
                updateOrderDT = New DataTable
        End Select

        Dim updateCount, updateDTCount As Integer

        Dim newOrderAmount As Decimal
        Dim commissionPrice, commissionPriceVAT As Decimal

        ' Server time is read once before the transaction and reused for the history row and the
        ' stock updates, so they share one timestamp.
        Dim saveDate As Date = GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        Dim saveDateText As String = FormatDateTimeForMySQL(saveDate)

        ' Begun outside the Try; every failure inside the Try rolls back all row, commission,
        ' history and stock writes made with this transaction.
        mySqlTrans = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
        Try
            ' The main row receives the new amount directly and keeps its existing comment.
            UpdateOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTrans, editOrderData.iOrderID, _
                              transID, transComID, newAmount, editOrderData.szOrderComment)
            '*****  สำหรับกลุ่มสินค้านี้จะต้องเหมือนกัน ***
            'fParentAmount <- fChildAmount
            'fChildNormalPrice <- fParentNormalPrice
            If isUpdateInChecker = True Then
                ' The checker or KDS queue is updated only when the shop has a checker system, the
                ' amount really changed, and the order is not already in BillOrder status. Common
                ' and Pattern1 use the order-process table, and Pattern2 uses the KDS table.
                If clsUtilData.POSShopProperty("HasCheckerSystem") <> POSTypeClass.BillCheckerType.None And _
                    editOrderData.fAmount <> newAmount And _
                    editOrderData.iOrderStatus <> POSTypeClass.OrderStatus.BillOrder Then
                    Select Case clsUtilData.POSShopProperty("HasCheckerSystem")
                        Case POSTypeClass.BillCheckerType.Common, POSTypeClass.BillCheckerType.Pattern1
                            UpdateAmountInOrderProcess(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, editOrderData.iOrderID, clsUtilData.POSShopID, newAmount, saleDate)
                        Case POSTypeClass.BillCheckerType.Pattern2
                            KDS_UpdateAmountInKDSOrderProcess(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, editOrderData.iOrderID, newAmount, saleDate)
                    End Select
                End If
            End If

            ' An empty table gives -1, so the loop body never runs.
            updateDTCount = updateOrderDT.Rows.Count - 1
            For updateCount = 0 To updateDTCount
                ' Child amounts keep their ratio to the main amount: main 2 changed to 3 with a
                ' child row of 4 gives 3 * 4 / 2 = 6.
                newOrderAmount = (newAmount * updateOrderDT.Rows(updateCount)("Amount")) / editOrderData.fAmount
                UpdateOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTrans, updateOrderDT.Rows(updateCount)("OrderDetailID"), _
                                  transID, transComID, newOrderAmount, "")

                '*****  สำหรับกลุ่มสินค้านี้จะต้องเหมือนกัน ***
                'fParentAmount <- fChildAmount
                'fChildNormalPrice <- fParentNormalPrice
                commissionPrice = (newAmount * updateOrderDT.Rows(updateCount)("CommissionPrice")) / editOrderData.fAmount
                commissionPriceVAT = (newAmount * updateOrderDT.Rows(updateCount)("CommissionPriceVAT")) / editOrderData.fAmount
                UpdateCommissionInProductSetLink(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTrans, updateOrderDT.Rows(updateCount)("OrderDetailID"), _
                           transID, transComID, commissionPrice, commissionPriceVAT)

                ' Child checker entries use the same three conditions as the main row. This block
                ' is not gated by isUpdateInChecker.
                If clsUtilData.POSShopProperty("HasCheckerSystem") <> POSTypeClass.BillCheckerType.None And _
                    editOrderData.fAmount <> newAmount And _
                    editOrderData.iOrderStatus <> POSTypeClass.OrderStatus.BillOrder Then
                    Select Case clsUtilData.POSShopProperty("HasCheckerSystem")
                        Case POSTypeClass.BillCheckerType.Common, POSTypeClass.BillCheckerType.Pattern1
                            UpdateAmountInOrderProcess(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, updateOrderDT.Rows(updateCount)("OrderDetailID"), clsUtilData.POSShopID, newOrderAmount, saleDate)
                        Case POSTypeClass.BillCheckerType.Pattern2
                            KDS_UpdateAmountInKDSOrderProcess(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, updateOrderDT.Rows(updateCount)("OrderDetailID"), newOrderAmount, saleDate)
                    End Select
                End If
            Next

            ' History stores the old price per unit and old amount beside the new amount, stamped
            ' with the shared save date.
            If isSaveToHistory = True Then
                InsertChangeOrderHistory(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTrans, clsUtilData.dtHistoryOfChangeDetailField, transID, transComID, _
                                                    editOrderData.iProductID, editOrderData.szProductName, _
                                                    editOrderData.fPricePerUnit, editOrderData.fAmount, _
                                                    newAmount, editStaffID, clsUtilData.POSComputerID, tableID, _
                                                    editOrderData.dPrintOrder_InsertDate, saveDate, _
                                                    POSTypeClass.HistoryType.ChangeOrder, "")
            End If

            ' The two arrays are parallel: entry i pairs a product ID with its amount. Empty
            ' arrays, as initialised by the caller, skip the loop.
            For updateCount = 0 To outOfStockProductID.Length - 1
                UpdateOutOfStockForCountdownStockWhenAddOrder(clsVariable, mySqlTrans, dtCurrentStock, outOfStockProductID(updateCount), outOfStockAmount(updateCount), New DataTable, editStaffID, saveDateText)
            Next

            ' Committing only after every step keeps the main row, children, commissions, history
            ' and stock consistent.
            mySqlTrans.Commit()

        Catch ex As Exception
            ' The full exception text, including the stack trace, is returned in resultText rather
            ' than a translated message.
            mySqlTrans.Rollback()
            resultText = ex.ToString
            Return False
        End Try
        resultText = ""
        Return True
    End Function

#End Region

#Region "Add Other Product"

    ''' <summary>
    ''' Cancelling the entry dialog counts as success with no change. Database failures are retried
    ''' up to three times before returning False.
    ''' </summary>
    Friend Function AddOtherProduct(ByVal clsVariable As ClassGlobalVariable, _
                                    ByVal currentSplitNo As Integer, _
                                    ByVal seatID As Integer, _
                                    ByVal orderGroupNo As Integer, _
                                    ByVal saleMode As Integer, _
                                    ByRef transDetail As POSTypeClass.Data_TransactionDetail, _
                                    ByRef resultText As String) As Boolean
        'False, resultText
        Dim isSameOrder As Boolean
        Dim printStatus As Integer
        ' Opened with -1 as the order ID, while the edit path passes an existing order's ID.
        Dim addOtherProductForm As New frmAddOtherProduct(clsVariable, transDetail, -1)
        addOtherProductForm.ShowDialog()
        If addOtherProductForm.ClickCancel = True Then
            resultText = ""
            Return True
        End If

        Dim otherProductOrderDetail As POSTypeClass.Data_OrderDetail
        Dim currentCheck As Integer

        Dim isNotPrintToKitchen As Integer
        Dim seatName As String = ""
        Dim newOrderID As Integer
        Dim newOtherProductAmount As Decimal
        Dim isSaveComplete As Boolean

        Dim mySqlTrans As MySqlTransaction
        Dim toGoOrderType As Integer

        Dim saleDate As String
        Dim groupNoShortName As String = ""
        Dim groupNoName As String = ""

        Dim errTextStr As String = ""

        ' Prepares the order group before matching, supplying the group names that are used only
        ' for a newly listed line.
        CheckAndSetOrderGroupNoWhenAddOrder(clsVariable, orderGroupNo, groupNoName, groupNoShortName)

        ' Looks for an existing line to merge into. It must have product ID 0 and the same name,
        ' comment, sale mode, unit price, split number, seat and group as the new entry.
        For orderIDIndex As Integer = 0 To transDetail.OrderList.Count - 1
            otherProductOrderDetail = transDetail.OrderList(orderIDIndex)
            isSameOrder = False
            'สำหรับ Split Product Link ต้อง Check สิ่นค้าแม่ และลูก แยกจากกัน โดย แม่=1 , ลูก=2
            If otherProductOrderDetail.szProductName = addOtherProductForm.OtherProductName And _
                otherProductOrderDetail.iProductID = 0 And _
                otherProductOrderDetail.szOrderComment = addOtherProductForm.OtherProductComment And _
                otherProductOrderDetail.iSaleMode = saleMode And _
                otherProductOrderDetail.fPricePerUnit = addOtherProductForm.OtherProductPrice And _
                otherProductOrderDetail.iSplitNo = currentSplitNo And _
                otherProductOrderDetail.iSeatID = seatID And _
                otherProductOrderDetail.iGroupNo = orderGroupNo Then

                ' Interface 2 merges when the line is billed with PrintToKitchen = 1, or whenever
                ' PrintToKitchen is not 1. Interfaces 1 and 3 accept only PrintToKitchen = 0 in
                ' the second case, so other values block merging there. Other interfaces never
                ' merge.
                Select Case clsUtilData.POSCurrentInterface
                    Case 2
                        If (otherProductOrderDetail.iOrderStatus = POSTypeClass.OrderStatus.BillOrder And clsUtilData.POSComputerProperty("PrintToKitchen") = 1) Or _
                            (clsUtilData.POSComputerProperty("PrintToKitchen") <> 1) Then
                            isSameOrder = True
                        End If
                    Case 1, 3
                        If (otherProductOrderDetail.iOrderStatus = POSTypeClass.OrderStatus.BillOrder And clsUtilData.POSComputerProperty("PrintToKitchen") = 1) Or _
                        (clsUtilData.POSComputerProperty("PrintToKitchen") = 0) Then
                            isSameOrder = True
                        End If
                End Select

            End If

            If isSameOrder = True Then
                ' The merged amount is the old plus the added quantity: 2 existing plus 3 added
                ' gives 5.
                newOtherProductAmount = otherProductOrderDetail.fAmount + addOtherProductForm.OtherProductAmount
                currentCheck = 0
                isSaveComplete = False
                ' Each failed attempt is rolled back and logged with its retry count. The third
                ' failure returns False with the translated message plus the exception text.
                While isSaveComplete = False
                    mySqlTrans = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
                    Try
                        UpdateOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTrans, otherProductOrderDetail.iOrderID, _
                                    transDetail.TransactionID, transDetail.ComputerID, newOtherProductAmount, otherProductOrderDetail.szOrderComment)
                        ' The price-calculation temp row receives only the added quantity and its
                        ' value, not the new total: adding 3 at 40 passes 3 and 120.
                        POSDiscountMySQL.UpdatePriceAndAmountInOrderDetailPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTrans, otherProductOrderDetail.iOrderID, _
                                    transDetail.TransactionID, transDetail.ComputerID, addOtherProductForm.OtherProductAmount, addOtherProductForm.OtherProductAmount * otherProductOrderDetail.fPricePerUnit, addOtherProductForm.OtherProductAmount * otherProductOrderDetail.fRetailPricePerUnit)
                        mySqlTrans.Commit()
                        isSaveComplete = True
                    Catch ex As Exception
                        currentCheck = currentCheck + 1
                        mySqlTrans.Rollback()

                        errTextStr = "Error At UpdateOtherProduct For TransactionID = " & transDetail.TransactionID & _
                                            ", ComputerID = " & transDetail.ComputerID & " #Retry " & currentCheck & ControlChars.Lf & ex.ToString
                        InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, errTextStr)
                        If currentCheck > 2 Then
                            resultText = GetLanguageText(5, 25, "ไม่สามารถเพิ่มสินค้าได้ กรุณาลองใหม่อีกครั้ง") & ControlChars.Lf & ex.Message
                            Return False
                        End If
                    End Try

                End While

                ' The list entry changes only after the commit, and its total is recomputed from
                ' the merged amount: 5 * 40 = 200.
                otherProductOrderDetail.fAmount = newOtherProductAmount
                otherProductOrderDetail.fTotalPrice = otherProductOrderDetail.fAmount * otherProductOrderDetail.fPricePerUnit

                ' Promotions and automatic coupons are recalculated only when PrintToKitchen is
                ' not 1; the transaction summary is always refreshed.
                If clsUtilData.POSComputerProperty("PrintToKitchen") <> 1 Then
                    CalculateNPromotionPriceDiscountAndAutoCouponForPriceDiscount(clsVariable, True, True, transDetail)
                End If

                transDetail.TransactionSummary = CalculateAndDisplayTransactionSummaryForTransaction(clsVariable, transDetail, True)
                Call FrontDisplayDevice.FrontDisplayDevice.DisplayAddProductToDisplayDevice("", otherProductOrderDetail.szProductName, _
                                                                                    otherProductOrderDetail.fAmount, _
                                                                                    otherProductOrderDetail.fPricePerUnit, _
                                                                                    transDetail.TransactionSummary.fGrandTotalPrice, _
                                                                                    otherProductOrderDetail.iVATType)
                ' Stops at the first merged line, so no new order row is inserted.
                Return True

            End If
        Next

        ' Print status depends on the printer chosen in the dialog and the computer's
        ' kitchen-printing setting.
        printStatus = GetPrintStatus(addOtherProductForm.OtherProductPrinterID, clsUtilData.POSComputerProperty("PrintToKitchen"))
        ' Both branches give the same result: PrintToKitchen = 1 means ToGoOrder, otherwise
        ' ShopTakeAwayOrderForPrint. For any other interface value, toGoOrderType keeps its
        ' Integer default of 0.
        Select Case clsUtilData.POSCurrentInterface
            Case 2
                If clsUtilData.POSComputerProperty("PrintToKitchen") = 1 Then
                    toGoOrderType = POSTypeClass.ToGoOrderType.ToGoOrder
                Else
                    toGoOrderType = POSTypeClass.ToGoOrderType.ShopTakeAwayOrderForPrint
                End If
            Case 1, 3
                If clsUtilData.POSComputerProperty("PrintToKitchen") = 1 Then
                    toGoOrderType = POSTypeClass.ToGoOrderType.ToGoOrder
                Else
                    toGoOrderType = POSTypeClass.ToGoOrderType.ShopTakeAwayOrderForPrint
                End If
        End Select

        ' The list entry is flagged as not printed to the kitchen exactly when the order type is
        ' ShopTakeAwayOrderForPrint.
        If toGoOrderType = POSTypeClass.ToGoOrderType.ShopTakeAwayOrderForPrint Then
            isNotPrintToKitchen = POSTypeClass.SelectType.Selected
        Else
            isNotPrintToKitchen = POSTypeClass.SelectType.NotSelect
        End If

        ' The seat name is looked up only for a real seat. A missing row or a DBNull name leaves
        ' it empty.
        If seatID <> 0 Then
            Dim postGetSeatNameDT As DataTable = GetSeatName(clsVariable.POSDBUtil, clsVariable.POSConn, seatID)
            If postGetSeatNameDT.Rows.Count > 0 Then
                If Not IsDBNull(postGetSeatNameDT.Rows(0)("SeatName")) Then
                    seatName = postGetSeatNameDT.Rows(0)("SeatName")
                End If
            End If
        End If

        saleDate = FormatDateTimeForMySQL(GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))
        currentCheck = 0
        isSaveComplete = False
        ' GetNewOrderID runs inside each attempt's transaction, so a retry fetches a fresh ID
        ' instead of reusing one from a rolled-back attempt.
        While isSaveComplete = False
            mySqlTrans = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
            Try
                newOrderID = GetNewOrderID(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTrans, transDetail.TransactionID, transDetail.ComputerID)
                ' Product ID 0 marks the row as an other product, which is what the merge search
                ' and EditOrderDetailForOtherProduct test for.
                POSOrderMySQL.AddNewOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTrans, newOrderID, _
                                        transDetail.TransactionID, transDetail.ComputerID, 0, addOtherProductForm.OtherProductAmount, _
                                        addOtherProductForm.OtherProductPrice, addOtherProductForm.OtherProductDiscountAllow, _
                                        addOtherProductForm.OtherProductVATType, addOtherProductForm.OtherProductComment, _
                                        addOtherProductForm.OtherProductName, addOtherProductForm.OtherProductGroupID, addOtherProductForm.OtherProductPrinterID, _
                                        addOtherProductForm.OtherProductPrintGroup, toGoOrderType, saleMode, _
                                        addOtherProductForm.OtherProductHasServiceCharge, printStatus, clsUtilData.POSStaffData.iStaffID, _
                                        clsUtilData.POSComputerID, transDetail.TableID, seatID, orderGroupNo, saleDate, 0, clsUtilData.dtOrderDetailField)
                mySqlTrans.Commit()
                isSaveComplete = True
            Catch ex As Exception
                currentCheck = currentCheck + 1
                mySqlTrans.Rollback()
                errTextStr = "Error At AddOtherProduct For TransactionID = " & transDetail.TransactionID & _
                           ", ComputerID = " & transDetail.ComputerID & " #Retry " & currentCheck & ControlChars.Lf & ex.ToString
                InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, errTextStr)
                If currentCheck > 2 Then
                    resultText = GetLanguageText(5, 25, "ไม่สามารถเพิ่มสินค้าได้ กรุณาลองใหม่อีกครั้ง") & ControlChars.Lf & ex.Message
                    Return False
                End If
            End Try
        End While

        ' Added to the in-memory list only after the commit, as a non-split line whose name fields
        ' all hold the typed name. Its total is amount times price, so 2 at 50 gives 100.
        AddOrderDetailDataIntoList(transDetail.OrderList, newOrderID, currentSplitNo, POSTypeClass.ProductSetType.NoSplitProduct, _
                                   "", addOtherProductForm.OtherProductName, addOtherProductForm.OtherProductName, _
                                   addOtherProductForm.OtherProductName, addOtherProductForm.OtherProductName, _
                                   addOtherProductForm.OtherProductName, _
                                   addOtherProductForm.OtherProductAmount, _
                                   addOtherProductForm.OtherProductAmount * addOtherProductForm.OtherProductPrice, _
                                   addOtherProductForm.OtherProductPrice, _
                                   addOtherProductForm.OtherProductPrice, _
                                   addOtherProductForm.OtherProductComment, _
                                   toGoOrderType, addOtherProductForm.OtherProductVATType, 0, 0, False, _
                                   addOtherProductForm.OtherProductHasServiceCharge, 0, POSTypeClass.SplitLinkIDType.NoSplit, 0, 0, 0, 0, 0, 0, _
                                   saleMode, seatID, seatName, orderGroupNo, groupNoShortName, groupNoName, _
                                   isNotPrintToKitchen, System.DateTime.MinValue, 0, POSTypeClass.RoundType.NoRound, _
                                   Not clsUtilData.POSDisplayOrderAtEndOfList)

        If clsUtilData.POSComputerProperty("PrintToKitchen") <> 1 Then
            CalculateNPromotionPriceDiscountAndAutoCouponForPriceDiscount(clsVariable, True, True, transDetail)
        End If

        transDetail.TransactionSummary = CalculateAndDisplayTransactionSummaryForTransaction(clsVariable, transDetail, True)
        Call FrontDisplayDevice.FrontDisplayDevice.DisplayAddProductToDisplayDevice("", addOtherProductForm.OtherProductName, _
                                                                                addOtherProductForm.OtherProductAmount, _
                                                                                addOtherProductForm.OtherProductPrice, _
                                                                                transDetail.TransactionSummary.fGrandTotalPrice, _
                                                                                addOtherProductForm.OtherProductVATType)
        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Returns False with an empty message when either input dialog is cancelled, so the caller can
    ''' tell a cancel from an error only by the empty text.
    ''' </summary>
    Friend Function GetProductAmountForAmountedProductType(ByVal clsVariable As ClassGlobalVariable, _
                                                           ByVal productID As Integer, _
                                                           ByVal productCode As String, _
                                                           ByVal productName As String, _
                                                           ByRef addAmount As Decimal, _
                                                           ByRef resultText As String) As Boolean
        'False, resultText
        If GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, POSTypeClass.ProgramPropertyType.DigitalScale, 0) = 1 Then
            Dim digitalWeightForm As New FrontHardwareLib.FormDigitalScale
            If digitalWeightForm.ShowDialog() = DialogResult.OK Then
                addAmount = digitalWeightForm.fOutValue
                Dim strKilogram As String = GetProgramPropertyTextValue(FrontUtil.clsUtilData.POSProgramPropertyList, POSTypeClass.ProgramPropertyType.DigitalScale, "")
                If IsNumeric(strKilogram) Then
                    addAmount = addAmount * CDec(strKilogram)
                End If

            Else
                resultText = ""
                Return False
            End If
        Else
            ' Without a scale, the quantity comes from the amount-entry dialog.
            Dim addSubAmountPayForm As New frmAddProductAmount(clsVariable, productName, productID)
            addSubAmountPayForm.ShowDialog()
            If addSubAmountPayForm.ClickCancel = True Then
                resultText = ""
                Return False
            End If
            addAmount = addSubAmountPayForm.ProductAmount
        End If
        resultText = ""
        Return True

    End Function

    Friend Function CheckUpdateOutOfStockProductForCountdownStockInDBWhenAddOrder(ByVal clsVariable As ClassGlobalVariable) As Boolean
        Return False
    End Function

#End Region

#Region "Edit Other Product"

    ''' <summary>
    ''' Only lines with product ID 0 can be edited here. Cancelling the dialog returns True with
    ''' nothing changed.
    ''' </summary>
    Private Function EditOrderDetailForOtherProduct(ByVal clsVariable As ClassGlobalVariable, ByRef editOrderData As POSTypeClass.Data_OrderDetail, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
        If editOrderData.iProductID <> 0 Then
            resultText = GetLanguageText(5, 34, "ไม่สามารถแก้ไขรายการได้เนื่องจากรายการนี้ไม่ใช่สินค้านอกรายการ")
            Return False
        End If

        Dim editOtherProductForm As New frmAddOtherProduct(clsVariable, transDetail, editOrderData.iOrderID)
        editOtherProductForm.ShowDialog()
        If editOtherProductForm.ClickCancel = True Then
            resultText = ""
            Return True
        End If

        Dim mySqlTrans As MySqlTransaction
        ' The print status is recomputed from the newly chosen printer so kitchen routing follows
        ' the edit. A failure is rolled back, logged and returned as False.
        mySqlTrans = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
        Try
            UpdateOtherProductDetail(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTrans, editOrderData.iOrderID, transDetail.TransactionID, transDetail.ComputerID, _
                                        editOtherProductForm.OtherProductName, editOtherProductForm.OtherProductAmount, editOtherProductForm.OtherProductPrice, _
                                        editOtherProductForm.OtherProductDiscountAllow, editOtherProductForm.OtherProductVATType, editOtherProductForm.OtherProductComment, _
                                        editOtherProductForm.OtherProductGroupID, editOtherProductForm.OtherProductPrinterID, _
                                        editOtherProductForm.OtherProductPrintGroup, editOtherProductForm.OtherProductHasServiceCharge, _
                                        GetPrintStatus(editOtherProductForm.OtherProductPrinterID, clsUtilData.POSComputerProperty("PrintToKitchen")))
            mySqlTrans.Commit()
        Catch ex As Exception
            mySqlTrans.Rollback()
            resultText = "Error At Update Other Product " & ControlChars.Lf & ex.ToString
            InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, resultText)
            Return False
        End Try

        ' The in-memory line changes only after the commit. The retail price is set equal to the
        ' entered price, and the total is recomputed, for example 3 * 25 = 75.
        editOrderData.szProductName = editOtherProductForm.OtherProductName
        editOrderData.fAmount = editOtherProductForm.OtherProductAmount
        editOrderData.fPricePerUnit = editOtherProductForm.OtherProductPrice
        editOrderData.fRetailPricePerUnit = editOtherProductForm.OtherProductPrice
        editOrderData.fTotalPrice = editOrderData.fAmount * editOrderData.fPricePerUnit
        editOrderData.iVATType = editOtherProductForm.OtherProductVATType
        editOrderData.szOrderComment = editOtherProductForm.OtherProductComment
        ' Any nonzero service-charge value from the form counts as having a service charge.
        editOrderData.bHasServiceCharge = (editOtherProductForm.OtherProductHasServiceCharge <> 0)

        resultText = ""
        Return True

    End Function

#End Region

End Module
