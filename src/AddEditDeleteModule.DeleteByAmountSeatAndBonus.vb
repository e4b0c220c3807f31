' Handles partial-quantity deletes, moving orders to a seat or group, buffet customer counts, and
' converting promotion orders to and from bonus products for one open transaction. Each routine
' keeps the database and the in-memory transDetail.OrderList in step: it either writes and then
' mirrors the change in memory, or edits the rows and then reloads the list through
' RefreshOrderList. Failures come back as resultID 99 with resultText. A partial delete splits the
' deleted quantity into a copied order and deletes that copy through
' DeleteOrderInTransactionProcess, undoing the split if a later step fails.
Imports MySql.Data
Imports POSTypeClass
Imports FrontUtil
Imports FrontUtil.POSLanguageFunction
Imports POSDBSQLFront.POSManageTransaction
Imports POSDBSQLFront.POSOrderMySQL
Imports POSDBSQLFront.POSDiscountMySQL
Imports POSDBSQLFront.POSUtilSQL

Imports pRoMiSeUtil.pRoMiSeUtil

Partial Module AddEditDeleteModule
    ''' <summary>
    ''' Joins the IDs of the orders being deleted into a comma list and passes it to the voucher
    ''' module, returning that call's result. For IDs 5 and 8 the loop builds "5, 8, " and Mid trims
    ''' the last two characters to "5, 8". An empty list exits early and returns the Boolean
    ''' default, False.
    ''' </summary>
    Private Function EVoucher_DeletePurchaseEVoucher(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal deleteOrderList As List(Of Data_OrderDetail), ByRef resultText As String) As Boolean
        Dim i As Data_OrderDetail
        Dim str As String = ""
        For Each i In deleteOrderList
            str = str & i.iOrderID & ", "
        Next
        If str = "" Then Exit Function
        str = Mid(str, 1, Len(str) - 2)

        Dim dtSoldEVoucher_Temp As String = ""
        Return POSEVoucherModule.POSEVoucherModule.PurchaseEVoucher_ReSetStatusAndDeletePurchaseInfoWhenDeletePurchaseVoucherByOrderID(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail, str, dtSoldEVoucher_Temp)
    End Function

    ''' <summary>
    ''' Removes deleteAmount units from one order. A request that covers the whole amount, for
    ''' example amount 3 minus 3 giving 0, becomes a full delete. Otherwise the order's amount is
    ''' reduced directly when no delete reason is needed. When a reason is needed, the units to
    ''' remove are copied into a new order, the original is reduced, and the copy is fully deleted
    ''' so the normal reason and authorization path applies. Returns True with resultID 0 on success
    ''' or when there is nothing to delete.
    ''' </summary>
    Friend Function DeleteOrderWithAmountInTransactionProcess(ByVal clsVariable As ClassGlobalVariable, ByVal deleteOrderID As Integer, ByVal deleteAmount As Decimal, ByRef transDetail As Data_TransactionDetail, _
                                                             ByVal defaultAuthorizeStaffID As Integer, ByVal fromWebDeleteReason As Data_POSAuthorize, ByRef resultID As Integer, ByRef resultText As String) As Boolean
        Dim deleteOrderList As New List(Of Data_OrderDetail)
        resultText = ""
        Dim tempOrderID As Integer() = {deleteOrderID}
        If CheckAndGetDeleteOrderList(clsVariable, tempOrderID, False, transDetail, deleteOrderList, resultID, resultText) = False Then
            Return False
        End If
        ' CheckAndGetDeleteOrderList may succeed yet return no order, so an empty list counts as
        ' success and nothing is changed.
        If deleteOrderList.Count = 0 Then resultID = 0 : Return True

        Dim order As Data_OrderDetail = deleteOrderList.Item(0)
        ' A negative result, such as deleting 5 from an amount of 3, is also treated as a full
        ' delete.
        Dim newAmount As Decimal = order.fAmount - deleteAmount
        If newAmount <= 0 Then
            Return DeleteOrderInTransactionProcess(clsVariable, tempOrderID, transDetail, defaultAuthorizeStaffID, fromWebDeleteReason, resultID, resultText)
        End If

        ' A purchased e-voucher may only be deleted as a whole order, so a partial delete of one
        ' is refused with resultID 99.
        If clsUtilData.POSEVoucherSetting.HasEVoucherFeature = True AndAlso IsEVoucherProduct(clsVariable.POSDBUtil, clsVariable.POSConn, order.iProductID) = True Then
            resultID = 99
            resultText = GetLanguageText(5, 53, "รายการที่ต้องการยกเลิกเป็นรายการที่ซื้อ voucher โปรแกรมไม่อนุญาตให้มีการยกเลิกแค่บางจำนวน")
            Return False
        End If

        Dim allowDeleteOrderWithoutDeleteReason As Boolean = True
        ' Status 2 never needs a reason. Statuses 1 and 5 need one depending on the interface and
        ' shop settings. Any other status is reduced directly.
        Select Case order.iOrderStatus
            Case 2
                allowDeleteOrderWithoutDeleteReason = True
            Case 1, 5
                Select Case clsUtilData.POSCurrentInterface
                    ' In the fastfood interface, FastFoodVoidOrder = 1 or PrintToKitchen = 1
                    ' forces the reason path. In other interfaces, FastFoodVoidOrder = 2 keeps the
                    ' direct path, and otherwise PrintToKitchen = 1 forces the reason path.
                    Case ShopType.fastfood
                        If clsUtilData.POSShopProperty("FastFoodVoidOrder") = 1 Then
                            allowDeleteOrderWithoutDeleteReason = False
                        ElseIf clsUtilData.POSComputerProperty("PrintToKitchen") = 1 Then
                            allowDeleteOrderWithoutDeleteReason = False
                        End If
                    Case Else
                        If clsUtilData.POSShopProperty("FastFoodVoidOrder") = 2 Then
                            allowDeleteOrderWithoutDeleteReason = True
                        ElseIf clsUtilData.POSComputerProperty("PrintToKitchen") = 1 Then
                            allowDeleteOrderWithoutDeleteReason = False
                        End If
                End Select
                ' With checker system 3, an order whose sale mode has a row flagged
                ' InsertKDSWhenAddOrder = 1 also needs the reason path, even if the settings above
                ' allowed a direct reduction.
                If clsUtilData.POSShopProperty("HasCheckerSystem") = 3 Then
                    For i As Integer = 0 To clsUtilData.POSKDSSaleModeProperty.Rows.Count - 1
                        If order.iSaleMode = clsUtilData.POSKDSSaleModeProperty.Rows(i)("SaleMode") And clsUtilData.POSKDSSaleModeProperty.Rows(i)("InsertKDSWhenAddOrder") = 1 Then
                            allowDeleteOrderWithoutDeleteReason = False : Exit For
                        End If
                    Next
                End If
            Case Else
                allowDeleteOrderWithoutDeleteReason = True
        End Select

        If allowDeleteOrderWithoutDeleteReason = True Then 'อนุญาตให้ยกเลิกได้โดยไม่ต้องดำเนิน ยกเลิกการลบ แล้วลบใหม่
            ' Passes a negative amount so the order shrinks by deleteAmount. For example, amount 5
            ' with deleteAmount 2 leaves 3.
            If EditOrderAmountAndPrice(clsVariable, order.iOrderID, -deleteAmount, -1, False, transDetail, resultText) = False Then resultID = 99 : Return False
            resultID = 0 : Return True
        End If

        'กรณีห้ามลบโดยไม่ระบุสาเหตุ และเป็นรายการที่ส่งเข้าครัวแล้ว ให้ดำเนิน ยกเลิกการลบ แล้วลบใหม่ 
        Dim dtCurrentTime As DateTime = GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        ' Receives the new order ID or IDs from the copy as text. The copy is made with amount
        ' deleteAmount and the same transaction, computer and table as the source.
        Dim newOrderID As String = ""
        'ให้เรียกฟังก์ชัน Copy Order Function เพื่อสร้าง new order ที่เป็น order จำนวน deleteAmount ออกมา
        If CopyOrderDetailToNewOrderDetailFront(clsVariable, transDetail.TransactionID, transDetail.ComputerID, order.iOrderID, transDetail.TableID, transDetail.TransactionID, transDetail.ComputerID, transDetail.TableID, _
                            order.iProductID, order.iProductSetType, deleteAmount, clsUtilData.POSStaffData.iStaffID, clsUtilData.POSComputerID, dtCurrentTime, transDetail.SaleDate, _
                            True, 2, "", False, "", "", newOrderID, resultText) = False Then
            resultID = 99
            Return False
        End If

        'เพิ่ม Order ใหม่เข้าไปใน Order List
        Dim dtOrder As DataTable = GetCurrentOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, newOrderID, clsUtilData.POSComputerID, clsUtilData.POSDisplayOrderAtEndOfList, _
                                  clsUtilData.GetCurrentLangIDForProductName, clsUtilData.POSLangIDForProductNameIn2dScreen, clsUtilData.dtProductField)

        ' Adds the copied rows to transDetail.OrderList so the in-memory list matches the
        ' database. The failure branches below remove them again by ID.
        InsertOrderIntoOrderList(clsVariable, transDetail.TransactionDiscountDetail.CalculateDiscountFrom, transDetail.TransactionID, transDetail.ComputerID, dtOrder, True, False, transDetail.OrderList)

        ' Parses newOrderID into integers and skips any non-numeric piece. "12,13" gives {12, 13}.
        ' ReDim Preserve grows the array by one slot for each ID.
        Dim newOrderArr() As String = Split(newOrderID, ",")
        Dim newOrderIntArr() As Integer = {}
        For i As Integer = 0 To newOrderArr.Length - 1
            If IsNumeric(newOrderArr(i)) = True Then
                ReDim Preserve newOrderIntArr(newOrderIntArr.Length)
                newOrderIntArr(newOrderIntArr.Length - 1) = newOrderArr(i)
            End If
        Next

        ' The source is shrunk only after the copy exists. If shrinking fails, the copied rows are
        ' deleted in their own serializable transaction, and their entries are removed from
        ' OrderList, leaving the source amount as it was.
        If EditOrderAmountAndPrice(clsVariable, deleteOrderID, -deleteAmount, -1, True, transDetail, resultText) = False Then
            Dim tempMySQLTrans As MySqlClient.MySqlTransaction = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
            Try
                POSOrderMySQL.DeleteOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, tempMySQLTrans, newOrderID, transDetail.TransactionID, transDetail.ComputerID)
                tempMySQLTrans.Commit()
            Catch ex As Exception
                ' A failed cleanup delete is rolled back and the exception is not rethrown, so the
                ' method still reaches the in-memory removal and returns 99.
                tempMySQLTrans.Rollback()
            End Try
            ' Exit For after RemoveAt stops the scan at the first match, so the shifted indexes
            ' after the removed item are never read.
            For i As Integer = 0 To newOrderIntArr.Length - 1
                For j As Integer = 0 To transDetail.OrderList.Count - 1
                    If transDetail.OrderList(j).iOrderID = newOrderIntArr(i) Then
                        transDetail.OrderList.RemoveAt(j) : Exit For
                    End If
                Next
            Next
            resultID = 99 : Return False
        End If

        ' The copy now carries the deleted units. If deleting it fails, the source is given
        ' deleteAmount back with a positive edit, and the copy is removed from the database and
        ' from OrderList, restoring the state before the split.
        If DeleteOrderInTransactionProcess(clsVariable, newOrderIntArr, transDetail, defaultAuthorizeStaffID, fromWebDeleteReason, resultID, resultText) = False Then
            EditOrderAmountAndPrice(clsVariable, deleteOrderID, deleteAmount, -1, True, transDetail, resultText)
            Dim tempMySQLTrans As MySqlClient.MySqlTransaction = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
            Try
                POSOrderMySQL.DeleteOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, tempMySQLTrans, newOrderID, transDetail.TransactionID, transDetail.ComputerID)
                tempMySQLTrans.Commit()
            Catch ex As Exception
                tempMySQLTrans.Rollback()
            End Try
            For i As Integer = 0 To newOrderIntArr.Length - 1
                For j As Integer = 0 To transDetail.OrderList.Count - 1
                    If transDetail.OrderList(j).iOrderID = newOrderIntArr(i) Then
                        transDetail.OrderList.RemoveAt(j) : Exit For
                    End If
                Next
            Next
            resultID = 99 : Return False
        End If

        resultText = "" : resultID = 0 : Return True
    End Function

    ''' <summary>
    ''' Sets a seat, a group number, or both on the given orders and on every order linked to them.
    ''' Passing -1 for seatID or groupNo leaves that field unchanged. Both writes share one
    ''' serializable transaction, and the in-memory orders are updated only after the commit.
    ''' </summary>
    Friend Function SetSeatIDOrGroupNoInOrder(ByVal clsVariable As ClassGlobalVariable, ByVal seatID As Integer, ByVal groupNo As Integer, ByVal orderID As Integer(), _
                                              ByRef transDetail As Data_TransactionDetail, ByRef resultID As Integer, ByRef resultText As String) As Boolean
        ' Appends each requested order's iOrderLinkID to the array. The For bound is fixed when
        ' the loop starts, so appended IDs are not expanded again. Because the array is passed
        ' ByVal, ReDim replaces only the local reference.
        For i As Integer = 0 To orderID.Length - 1
            For Each order As Data_OrderDetail In transDetail.OrderList
                If order.iOrderID = orderID(i) AndAlso order.iOrderLinkID <> 0 Then
                    ReDim Preserve orderID(orderID.Length) : orderID(orderID.Length - 1) = order.iOrderLinkID : Exit For
                End If
            Next
        Next
        Dim OrderIDForUpdateStr As String = ""
        ' Collects every order whose own ID or link ID is in the expanded array, which pulls in
        ' orders that point to a requested order. The same ID can be added more than once.
        For i As Integer = 0 To orderID.Length - 1
            For Each order As Data_OrderDetail In transDetail.OrderList
                If order.iOrderID = orderID(i) Or order.iOrderLinkID = orderID(i) Then
                    OrderIDForUpdateStr = OrderIDForUpdateStr & order.iOrderID & ", "
                End If
            Next
        Next
        ' When no order in the list matches, nothing is written and the call reports success.
        If OrderIDForUpdateStr = "" Then
            resultID = 0 : resultText = "" : Return True
        End If
        Dim seatNo As String = ""
        ' The seat name is looked up only for a positive seatID. A seatID of 0 is still written,
        ' with an empty seat name.
        If seatID > 0 Then
            Dim dt As DataTable = GetSeatName(clsVariable.POSDBUtil, clsVariable.POSConn, seatID)
            If dt.Rows.Count > 0 AndAlso IsDBNull(dt.Rows(0)("SeatName")) = False Then
                seatNo = dt.Rows(0)("SeatName")
            End If
        End If
        Dim groupNoShortName As String = "", groupNoName As String = ""
        ' A positive group number is dropped to -1, meaning skip, when the order detail table has
        ' no OrderGroupID column, so no group update is attempted.
        If groupNo > 0 AndAlso HasFieldInDataTable(clsUtilData.dtOrderDetailField, "OrderGroupID") = False Then groupNo = -1
        If groupNo > 0 Then
            Dim dt As DataTable = POSOrderMySQL.GetOrderGroupNoMapping(clsVariable.POSDBUtil, clsVariable.POSConn, groupNo)
            If dt.Rows.Count > 0 Then
                If IsDBNull(dt.Rows(0)("GroupNoName")) = False Then groupNoName = dt.Rows(0)("GroupNoName")
                If IsDBNull(dt.Rows(0)("GroupNoShortName")) = False Then groupNoShortName = dt.Rows(0)("GroupNoShortName")
            End If
        End If
        ' Removes the trailing ", " from the ID list. This is safe because the empty case has
        ' already returned.
        OrderIDForUpdateStr = Mid(OrderIDForUpdateStr, 1, Len(OrderIDForUpdateStr) - 2)
        Dim tempMySQLTrans As MySqlClient.MySqlTransaction = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
        Try
            If seatID <> -1 Then
                UpdateSeatIDInOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, tempMySQLTrans, OrderIDForUpdateStr, transDetail.TransactionID, transDetail.ComputerID, seatID)
                ' With checker system 3, the seat change is also written to the kitchen display
                ' process rows in the same transaction.
                If clsUtilData.POSShopProperty("HasCheckerSystem") = 3 Then
                    POSOrderProcessSQL.POSOrderProcessSQL.KDS_UpdateSeatIDInOrderProcessDetail(clsVariable.POSDBUtil, clsVariable.POSConn, tempMySQLTrans, transDetail.TransactionID, transDetail.ComputerID, OrderIDForUpdateStr, seatID, seatNo)
                End If
            End If
            If groupNo <> -1 Then UpdateGroupNoInOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, tempMySQLTrans, OrderIDForUpdateStr, transDetail.TransactionID, transDetail.ComputerID, groupNo)
            tempMySQLTrans.Commit()
        Catch ex As Exception
            tempMySQLTrans.Rollback()
            ' On any database error both updates are rolled back, the in-memory orders stay
            ' untouched, and the full exception text is returned.
            resultText = ex.ToString : resultID = 99
            Return False
        End Try
        ' Mirrors the committed values onto the same matching orders in OrderList, including the
        ' looked-up seat and group names.
        For i As Integer = 0 To orderID.Length - 1
            For Each order As Data_OrderDetail In transDetail.OrderList
                If order.iOrderID = orderID(i) Or order.iOrderLinkID = orderID(i) Then
                    If seatID <> -1 Then
                        order.iSeatID = seatID : order.szSeatNo = seatNo
                    End If
                    If groupNo <> -1 Then
                        order.iGroupNo = groupNo : order.szGroupNoShortName = groupNoShortName : order.szGroupNoName = groupNoName
                    End If
                End If
            Next
        Next

        resultText = "" : resultID = 0
        Return True
    End Function

    'ตรวจสอบว่าเป็น buffet shop หรือไม่ 
    Friend Sub SetNoCustomerByBuffetProductForBuffetShop(clsVariable As ClassGlobalVariable, ByRef transDetail As Data_TransactionDetail)
        ' Runs only when the buffet feature and the save-by-buffet-product setting are both
        ' non-zero. NoCustomer becomes the buffet product amount for product types 1, 5, 2 and 7.
        ' NoCustomerWhenOpen is filled only while it is still 0.
        If clsUtilData.POSShopProperty("HasBuffetFeature") <> 0 AndAlso clsUtilData.POSBuffet_SaveNoCustomerByBuffetProductType <> 0 Then 'บันทึกจำนวนลูกค้าให้เท่ากับจำนวน ordertype = อาหาร
            Dim strProductTypeID = 1 & ", " & 5 & ", " & 2 & ", " & 7
            transDetail.NoCustomer = GetAllBuffetProductAmountInOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, strProductTypeID)
            If transDetail.NoCustomerWhenOpen = 0 Then transDetail.NoCustomerWhenOpen = transDetail.NoCustomer
            UpdateNumberOfCustomerInOrderTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, transDetail.NoCustomer, transDetail.NoCustomerWhenOpen)
        End If
    End Sub
    ''' <summary>
    ''' Does the same as the overload above for a transaction that is not loaded. It reads the
    ''' transaction row, uses it to hold the new counts, and writes them back. It does nothing if
    ''' the row is missing.
    ''' </summary>
    Friend Sub SetNoCustomerByBuffetProductForBuffetShop(clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer)
        If clsUtilData.POSShopProperty("HasBuffetFeature") <> 0 AndAlso clsUtilData.POSBuffet_SaveNoCustomerByBuffetProductType <> 0 Then 'บันทึกจำนวนลูกค้าให้เท่ากับจำนวน ordertype = อาหาร
            Dim dtTempTrans As DataTable = GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, True)
            If dtTempTrans.Rows.Count = 0 Then Exit Sub
            Dim strProductTypeID = 1 & ", " & 5 & ", " & 2 & ", " & 7
            dtTempTrans.Rows(0)("NoCustomer") = GetAllBuffetProductAmountInOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, strProductTypeID)
            If dtTempTrans.Rows(0)("NoCustomerWhenOpen") = 0 Then dtTempTrans.Rows(0)("NoCustomerWhenOpen") = dtTempTrans.Rows(0)("NoCustomer")
            UpdateNumberOfCustomerInOrderTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, dtTempTrans.Rows(0)("NoCustomer"), dtTempTrans.Rows(0)("NoCustomerWhenOpen"))
        End If
    End Sub

    ''' <summary>
    ''' Turns promotion-priced orders into bonus product orders. For each row from
    ''' GetOrderNPromoConvertToBonusProductForCalculateSummary that matches an order with
    ''' PromoAmount &gt; 0, any amount above PromoAmount is split into a new order tagged with the
    ''' row's price group. The promoted part is then repriced as a bonus order. A second pass runs
    ''' only when the first pass split something and another promotion still applies, after a
    ''' refresh with the third flag True. The method ends with a refresh that returns the result.
    ''' </summary>
    Friend Function NPromoToBonus_ConvertNPromotionOrderToBonusProduct(clsVariable As ClassGlobalVariable, ByRef transDetail As Data_TransactionDetail) As Boolean
        Dim tempFlagCallRefreshTrans As Boolean = False
        Dim tempConvertOnce As Boolean = False
        Dim tempPriceGroupIDInBonusProductForDeleteStr As String = ""
        For x As Integer = 0 To 1 'loop ได้สูงสุด2รอบเพื่อให้Converถูกต้อง
            tempFlagCallRefreshTrans = False
            Dim dtOrderNPromoConvertToBonusProduct As DataTable = GetOrderNPromoConvertToBonusProductForCalculateSummary(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)
            ' Cleared on each pass, so after the loop only the price groups from the last pass are
            ' used for the discount delete below.
            tempPriceGroupIDInBonusProductForDeleteStr = ""
            tempConvertOnce = False
            For i As Integer = 0 To dtOrderNPromoConvertToBonusProduct.Rows.Count - 1
                For Each order As Data_OrderDetail In transDetail.OrderList
                    If dtOrderNPromoConvertToBonusProduct.Rows(i)("OrderDetailID") = order.iOrderID And dtOrderNPromoConvertToBonusProduct.Rows(i)("PromoAmount") > 0 Then
                        ' For amount 5 and PromoAmount 2, 3 units are copied out as a separate
                        ' order. The original keeps its row, and the conversion below uses
                        ' PromoAmount 2.
                        If order.fAmount > dtOrderNPromoConvertToBonusProduct.Rows(i)("PromoAmount") Then
                            'เอาเฉพาะที่เกิน มาคำนวนลดราคา
                            Dim deleteAmount As Decimal = order.fAmount - dtOrderNPromoConvertToBonusProduct.Rows(i)("PromoAmount")
                            Dim currentTime As DateTime
                            ' The copy takes the submit time of the promoted order when it has
                            ' one, otherwise the server time.
                            If IsDBNull(dtOrderNPromoConvertToBonusProduct.Rows(i)("SubmitOrderDateTime")) = False Then
                                currentTime = dtOrderNPromoConvertToBonusProduct.Rows(i)("SubmitOrderDateTime")
                            Else
                                currentTime = GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
                            End If
                            Dim newOrderID As String = ""
                            Dim newOrderIDDeleteOrWaitPrint As String = ""
                            If CopyOrderDetailToNewOrderDetailFront(clsVariable, transDetail.TransactionID, transDetail.ComputerID, order.iOrderID, transDetail.TableID, transDetail.TransactionID, transDetail.ComputerID, transDetail.TableID, _
                                                            order.iProductID, order.iProductSetType, deleteAmount, clsUtilData.POSStaffData.iStaffID, clsUtilData.POSComputerID, currentTime, transDetail.SaleDate, _
                                                            True, 0, "", False, "", "", newOrderID, newOrderIDDeleteOrWaitPrint) = False Then
                                ' A failed copy leaves the inner loop for this row, skipping its
                                ' conversion, but the row's price group is still added to the
                                ' delete list.
                                Exit For
                            End If
                            SetNPromotionIDForOrderToBonusProduct(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, newOrderID, dtOrderNPromoConvertToBonusProduct.Rows(i)("PriceGroupID"))
                            tempConvertOnce = True
                        End If

                        'คำนวณยอดเงินใน BonusProduct 1 ราคา คำนวณส่วนนี้ใหม่ทุกรอบ (ถ้ายังไม่ผ่านเงื่อนไขถัดไปไม่ลบ BonusProduct ออก)
                        Dim bonusTotalPriceForThisPriceGroup As Decimal = (dtOrderNPromoConvertToBonusProduct.Rows(i)("Price") * dtOrderNPromoConvertToBonusProduct.Rows(i)("PromoAmount")) - dtOrderNPromoConvertToBonusProduct.Rows(i)("DiscountPrice")
                        ' With Price 100, PromoAmount 2 and DiscountPrice 50, the total is 150 and
                        ' the unit price is 75. With RetailPrice 120, the retail total is 240. The
                        ' PromoAmount > 0 check above prevents division by zero.
                        Dim productPrice As Decimal = bonusTotalPriceForThisPriceGroup / dtOrderNPromoConvertToBonusProduct.Rows(i)("PromoAmount")
                        Dim retailPriceTotalForThisPriceGroup As Decimal = dtOrderNPromoConvertToBonusProduct.Rows(i)("RetailPrice") * dtOrderNPromoConvertToBonusProduct.Rows(i)("PromoAmount")

                        ConvertNPromotionToBonusOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, order.iOrderID, dtOrderNPromoConvertToBonusProduct.Rows(i)("PromoAmount"), productPrice, _
                                           retailPriceTotalForThisPriceGroup, bonusTotalPriceForThisPriceGroup, dtOrderNPromoConvertToBonusProduct.Rows(i)("DiscountPrice"), bonusTotalPriceForThisPriceGroup, dtOrderNPromoConvertToBonusProduct.Rows(i)("PriceGroupID"))
                    End If
                Next
                tempPriceGroupIDInBonusProductForDeleteStr &= dtOrderNPromoConvertToBonusProduct.Rows(i)("PriceGroupID") & ", "
            Next

            ' Only the first pass can request a second one, so the outer loop runs at most twice.
            If tempConvertOnce = True And x = 0 AndAlso CheckOrderNPromoConvertToBonusProductHasOtherPromotion(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID) = True Then
                'ถ้ามี npromotion ที่ทำให้ราคา bonus product ลดลงอีก และ มี discount ให้ทำให้ loop อีกที
                RefreshOrderList(clsVariable, False, True, transDetail)
                tempFlagCallRefreshTrans = True
            End If
            If tempFlagCallRefreshTrans = False Then Exit For
        Next
        ' Clears promotion discounts for the price groups now carried by bonus products. It is
        ' skipped when the last pass returned no rows.
        If tempPriceGroupIDInBonusProductForDeleteStr <> "" Then
            tempPriceGroupIDInBonusProductForDeleteStr = Mid(tempPriceGroupIDInBonusProductForDeleteStr, 1, Len(tempPriceGroupIDInBonusProductForDeleteStr) - 2)
            DeleteOrderPromotionDiscountForNPromoConvertToBonusProduct(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, tempPriceGroupIDInBonusProductForDeleteStr)
        End If

        Return RefreshTransactionModule.RefreshOrderList(clsVariable, False, False, transDetail)
    End Function
    ''' <summary>
    ''' Reverses the conversion for bonus orders under the promotion IDs in
    ''' POSConvertNPromoToBonusProduct.ConvertNPromotionID. Each order is converted back at its
    ''' RetailPrice, and the order list is then reloaded with isCalculateDiscount passed through.
    ''' With no configured IDs it returns True without querying or refreshing.
    ''' </summary>
    Friend Function NPromoToBonus_ConvertBonusProductBackToNPromotion(clsVariable As ClassGlobalVariable, ByRef transDetail As Data_TransactionDetail, ByVal isCalculateDiscount As Boolean) As Boolean
        Dim strConvertNPromoID As String = ""
        For i As Integer = 0 To clsUtilData.POSConvertNPromoToBonusProduct.ConvertNPromotionID.Length - 1
            strConvertNPromoID = strConvertNPromoID & clsUtilData.POSConvertNPromoToBonusProduct.ConvertNPromotionID(i) & ", "
        Next
        If strConvertNPromoID = "" Then Return True
        ' Removes the trailing ", " so the IDs form a clean comma list, for example "4, 9".
        strConvertNPromoID = Mid(strConvertNPromoID, 1, Len(strConvertNPromoID) - 2)

        Dim dtBonusOrderNeedToConvert As DataTable = GetBonusOrderForConvertToNormalOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, strConvertNPromoID)

        For i As Integer = 0 To dtBonusOrderNeedToConvert.Rows.Count - 1
            ConverBonusProductBackToNormalOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, dtBonusOrderNeedToConvert.Rows(i)("OrderDetailID"), dtBonusOrderNeedToConvert.Rows(i)("RetailPrice"))
        Next

        Return RefreshTransactionModule.RefreshOrderList(clsVariable, False, isCalculateDiscount, transDetail)
    End Function
End Module
