' Adds or edits a flexible product order, one main order row plus its chosen child rows, for the
' current transaction. AddOrUpdateFlexibleProduct does its interactive and read-only work first:
' it loads the comment rows to replace, checks whether KDS auto-insert applies, asks for void
' authorization and print choices, resolves the main price and prints voids. It then opens one
' serializable database transaction to delete rows, to insert or update the main and child rows,
' and to set order links. Depending on the shop's add-amount setting, it writes either one scaled
' main row or one main row per unit. After commit it submits new orders to KDS and refreshes order
' process amounts and comments.
Imports MySql.Data.MySqlClient
Imports FrontUtil
Imports POSTypeClass

Partial Module AddEditDeleteModule

    ''' <summary>
    ''' Add or Edit Flexible Product (and its Flexible Product Set)
    ''' -------------------------------------------------------------
    ''' - Add or Update flexible order item in table order detail and set up order link
    ''' - Delete flexible order item in table order detail and set up order link
    ''' - Print void order if delete order item
    ''' - If update, update amount of flexible order list in order process (checker system or KDS)
    ''' </summary>
    ''' <param name="clsVariable">POS Global Variable</param>
    ''' <param name="currentSplitNo">Current Split No</param>
    ''' <param name="addSeatID">Seat ID to assign to order detail</param>
    ''' <param name="addGroupNo">Order Main Group No to assign to order detail</param>
    ''' <param name="addSaleMode">Sale Mode of flexible product that will be add</param>
    ''' <param name="deleteFlexibleList">List of Flexible Product in order detail that need to be delete</param>
    ''' <param name="addFlexibleProductList">List of Flexible Producrt in order detail that need to be update or add</param>
    ''' <param name="addFlexibleProductID">Product ID of Main Product Flexible that will be add</param>
    ''' <param name="addFlexibleProductCode">Product Code of Main Product Flexible that will be add</param>
    ''' <param name="addFlexibleProductName">Product Name of Main Product Flexible that will be add</param>
    ''' <param name="addFlexProductType">Type of Flexible Product that will be add (normal flexible, Buffet, or copy of add amount type)</param>
    ''' <param name="flexibleVATType">VAT Type of Main Flexible Product that will be add</param>
    ''' <param name="addFlexibleAmount">Quantity of Flexible Product that will be add</param>
    ''' <param name="flexibleProductSet">Product Set of Flexible Product</param>
    ''' <param name="flexibleProductHasServiceCharge">Has servicecharge of flexible product (0 for no service charge or 1 for have service charge)</param>
    ''' <param name="flexiblePrinterID">Printer ID of main flexible product</param>
    ''' <param name="flexibleNote">Note or comment text for in Main flexible order</param>
    ''' <param name="orderDetailID">Order Detail ID of Main Product Flexible (-1 means add,Other value means update)</param>
    ''' <param name="transDetail">Transaction Detail</param>
    ''' <param name="flexibleProductTotalPrice">Total price of flexible product and parent product</param>
    ''' <param name="resultText">Error Message when fail process</param>
    ''' <returns>True = Can add or update order flexible item , False = Cannot add or update order flexible item</returns>
    Friend Function AddOrUpdateFlexibleProduct(ByVal clsVariable As ClassGlobalVariable, ByVal currentSplitNo As Integer, ByVal addSeatID As Integer, ByVal addGroupNo As Integer, ByVal addSaleMode As Integer,
                                             ByVal deleteFlexibleList As List(Of DeleteFlexibleOrder_Data), ByVal addFlexibleProductList As List(Of FlexibleOrder_Data),
                                             ByVal addFlexibleProductID As Integer, ByVal addFlexibleProductCode As String, ByVal addFlexibleProductName As String,
                                             ByVal addFlexProductType As FlexibleAddProductType, ByVal flexibleVATType As Integer, ByVal addFlexibleAmount As Decimal, ByVal flexibleProductSet As Integer, ByVal flexibleProductHasServiceCharge As Integer, ByVal flexiblePrinterID As String, ByVal flexibleNote As String, ByVal orderDetailID As Integer, _
                                             ByRef transDetail As Data_TransactionDetail, ByRef flexibleProductTotalPrice As Decimal, ByRef resultText As String) As Boolean
        ' Collects the IDs of every child row inserted in this call as "id, " text. Below, it is
        ' only tested for being non-empty, which marks that new children were added under the main
        ' order.
        Dim strNewOrderIDList As String = ""
        Dim i As Integer
        ' Holds the main product's prices and promotion IDs. It is filled only on the add path
        ' (orderDetailID = -1) and is read when main rows are inserted.
        Dim flexibleProductPrice As New ProductPriceAndPromotion_Data
        ' Stays a fresh Data_POSAuthorize unless a void needs authorization. Its staff ID, reason
        ' IDs and reason text feed the void printout, the delete history and the reason records.
        Dim authorizeFunctionData As New Data_POSAuthorize
        ' Highest order detail ID queued for deletion, or -1 when nothing is deleted. New child
        ' IDs are pushed above it, so each new child ID ends above every ID removed in this call.
        Dim maxInOrderDetailDBID As Integer = -1
        Dim flexibleDiscountAllow As Integer
        Dim amountForAddThisOrder As Decimal
        Dim newOrderStatus As Integer
        Dim printStatus As Integer
        Dim newOrderDetailID As Integer
        Dim AddOrderDetailSpecial As Boolean

        '--------------------------------------------------
        Dim dtCommentForDeleteOrder As DataTable

        ' orderDetailID = -1 means a new main flexible order. Any other value is the existing main
        ' row being edited, whose children may carry comment rows that have to be rebuilt.
        If orderDetailID = -1 Then
            'Add order, no comment for delete order
            dtCommentForDeleteOrder = New DataTable
        Else
            'Update order, so delete comment for delete order
            Dim strOrderIDString As String = ""
            ' Only children that already exist and are flagged UpdateComment have old comment rows
            ' to remove. Their IDs are joined as text, e.g. 12 and 15 give "12, 15, ", and Mid
            ' with length minus 2 strips the trailing separator so "12, 15" is passed.
            For Each flexItem As FlexibleOrder_Data In addFlexibleProductList
                If Not flexItem.OrderDetailID = -1 And flexItem.UpdateComment = True Then
                    strOrderIDString = strOrderIDString & flexItem.OrderDetailID & ", "
                End If
            Next
            ' The comment table is read before the transaction opens and is later filtered per
            ' child by its CommentForOrderID column to find the comment rows to replace. An empty
            ' table makes the filter step skip.
            If strOrderIDString = "" Then
                'No any parent that need to update comment for order, so no free comment for delete order
                dtCommentForDeleteOrder = New DataTable
            Else
                'Need to update comment for order, so free comment for delete order
                dtCommentForDeleteOrder = POSOrderMySQL.GetCommentForGroupOfOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn,
                                                                                        transDetail.TransactionID, transDetail.ComputerID, _
                                                                                        Mid(strOrderIDString, 1, Len(strOrderIDString) - 2))
            End If
        End If
        '--------------------------------------------------

        '------------------Check KDS mode from sale mode and order table condition--------------
        'For new order KDS status
        Dim isHaveKDSMode As Boolean
        ' New orders are submitted to KDS after commit only when all three hold: the shop's
        ' checker system is 3, PrintToKitchen is not 1, and the transaction's sale mode has a KDS
        ' row with InsertKDSWhenAddOrder = 1. The scan stops at the first matching row; otherwise
        ' the flag stays False.
        If (clsUtilData.POSShopProperty("HasCheckerSystem") = 3) _
            And (clsUtilData.POSComputerProperty("PrintToKitchen") <> 1) Then 'Not disable print kitchen
            For searchKDSSaleMode As Integer = 0 To clsUtilData.POSKDSSaleModeProperty.Rows.Count - 1
                If (transDetail.SaleMode = clsUtilData.POSKDSSaleModeProperty.Rows(searchKDSSaleMode)("SaleMode")) _
                    And (clsUtilData.POSKDSSaleModeProperty.Rows(searchKDSSaleMode)("InsertKDSWhenAddOrder") = 1) Then
                    'Found sale mode that can print auto when add order in KDS, so have KDS
                    isHaveKDSMode = True
                    Exit For
                End If
            Next
        End If
        '--------------------------------------------------------------------------------------------

        flexibleProductTotalPrice = 0

        ' Deleted rows are split into two lists. sDeleteOrderProcessDetailID takes status-1 rows
        ' when printing to kitchen without multi-queue voids, and sDeleteOrderDetailID takes
        ' everything else. Both lists go through the same delete steps inside the transaction, but
        ' void printing reads only one of them.
        Dim sDeleteOrderDetailID() As Integer = {}
        Dim sDeleteOrderProcessDetailID() As Integer = {}
        Dim sAddOrderDetailID() As Integer = {}
        ' True when voided items should still produce stock: VoidBillProduceProductOption 2, or
        ' Yes to the prompt under option 0. It decides which delete list is printed as void and
        ' keeps status-1 rows out of the process list.
        Dim multiOrderPrintVoidQueue As Boolean
        ' Becomes True only when a void printout is wanted. If the later PrintVoidOrder call
        ' fails, the method returns before any database change.
        Dim resetPrintVoidOrder As Boolean = False

        'Add or update flexible product
        If deleteFlexibleList.Count > 0 Then
            Dim stillContainOrderDetail As Boolean = False
            For Each deleteFlexItem As DeleteFlexibleOrder_Data In deleteFlexibleList
                ' Status 2 rows need no authorization and are passed over, as are rows of statuses
                ' not listed. The first row with status 1 or 5 ends the scan. It needs
                ' authorization when FastFoodVoidOrder is 1 or PrintToKitchen is 1; otherwise the
                ' loop stops with no authorization needed.
                Select Case deleteFlexItem.OrderStatus
                    Case 2 'No check for this order status
                    Case 1, 5 'Normal order
                        If clsUtilData.POSShopProperty("FastFoodVoidOrder") = 1 Then
                            stillContainOrderDetail = True
                            Exit For
                        ElseIf clsUtilData.POSComputerProperty("PrintToKitchen") = 1 Then
                            stillContainOrderDetail = True
                            Exit For
                        Else
                            Exit For
                        End If
                End Select
            Next

            'Found order that need to void, so require authorized user
            If stillContainOrderDetail = True Then
                'Get authorized user
                Dim requireNoteForVoid As Boolean
                ' RequiredNoteForVoidOrder = 1 makes the authorization call ask for a void note as
                ' well as the staff right.
                If clsUtilData.POSShopProperty("RequiredNoteForVoidOrder") = 1 Then
                    requireNoteForVoid = True
                Else
                    requireNoteForVoid = False
                End If

                ' The staff member is checked for the Void_Order_Item right. A returned
                ' AuthorizeStaffID of -1 means no authorization was given, and the method ends
                ' before any printing or database work.
                authorizeFunctionData = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.StaffAutorizeThisFunction(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSStaffData.iStaffID, "Void_Order_Item", POSLanguageFunction.GetLanguageText(5, 27, "ไม่สามารถทำการยกเลิกได้"), POSLanguageFunction.GetLanguageText(5, 28, "ไม่สามารถยกเลิกรายการได้เพราะท่านไม่มีอำนาจในการยกเลิกรายการ"), True, True, requireNoteForVoid, 2)
                If authorizeFunctionData.AuthorizeStaffID = -1 Then
                    Return False
                End If

                'Set is print void order
                Select Case clsUtilData.POSShopProperty("VoidBillProduceProductOption")
                    Case 0 'Prompt for selection
                        ' Under option 0 the user chooses whether voided items still produce
                        ' stock. Options 1 and 2 fix the answer without asking, and other values
                        ' leave the flag False.
                        If POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.ConfirmDialog(POSLanguageFunction.GetLanguageText(5, 13, "รายการที่ต้องการยกเลิก ต้องการตัดสต๊อกด้วยหรือไม่"), POSLanguageFunction.GetLanguageText(5, 14, "ยกเลิกรายการ")) = Windows.Forms.DialogResult.Yes Then
                            multiOrderPrintVoidQueue = True
                        Else
                            multiOrderPrintVoidQueue = False
                        End If
                    Case 1 'No produce product
                        multiOrderPrintVoidQueue = False
                    Case 2 'Produce product
                        multiOrderPrintVoidQueue = True
                End Select

                'Set reset print void
                If clsUtilData.POSComputerProperty("PrintToKitchen") = 1 Then
                    ' PrintVoidOrderOption 0 asks the user, except when the call comes through the
                    ' web service, where void printing is turned on without asking. With
                    ' PrintToKitchen off, void printing is always off whatever this option says.
                    Select Case clsUtilData.POSComputerProperty("PrintVoidOrderOption")
                        Case 0 'Prompt for selection
                            If clsVariable.FromWebService = False Then
                                If POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.ConfirmDialog(POSLanguageFunction.GetLanguageText(5, 15, "รายการที่ต้องการยกเลิก ต้องการให้พิมพ์ยกเลิกรายการด้วยหรือไม่"), POSLanguageFunction.GetLanguageText(5, 16, "พิมพ์ยกเลิกรายการ")) = Windows.Forms.DialogResult.Yes Then
                                    resetPrintVoidOrder = True
                                Else
                                    resetPrintVoidOrder = False
                                End If
                            Else
                                resetPrintVoidOrder = True
                            End If
                        Case 1 'Print void order
                            resetPrintVoidOrder = True
                        Case 2 'Do not print void order
                            resetPrintVoidOrder = False
                    End Select
                Else
                    'Disable print kitchen, so never print void order
                    resetPrintVoidOrder = False
                End If
            End If

            'Check that need to delete order detail set list?
            For Each deleteFlexItem As DeleteFlexibleOrder_Data In deleteFlexibleList
                ' A status-1 row goes to the process list only when kitchen printing is on and
                ' voids do not produce stock. Every other row goes to the plain order detail list.
                ' Each list grows by one slot at a time: ReDim (0) makes the first slot, then
                ' ReDim Preserve (Length) adds one, so a length of 2 becomes 3 and the new ID
                ' lands at index 2.
                If deleteFlexItem.OrderStatus = 1 _
                    And clsUtilData.POSComputerProperty("PrintToKitchen") = 1 _
                    And Not multiOrderPrintVoidQueue Then
                    'Order in print kitchen mode and not multi print void queue, so collect in order process delete list
                    If sDeleteOrderProcessDetailID.Length = 0 Then
                        ReDim sDeleteOrderProcessDetailID(0)
                    Else
                        ReDim Preserve sDeleteOrderProcessDetailID(sDeleteOrderProcessDetailID.Length)
                    End If
                    sDeleteOrderProcessDetailID(sDeleteOrderProcessDetailID.Length - 1) = deleteFlexItem.OrderDetailID
                Else
                    'Other, collect in order detail delete list
                    If sDeleteOrderDetailID.Length = 0 Then
                        ReDim sDeleteOrderDetailID(0)
                    Else
                        ReDim Preserve sDeleteOrderDetailID(sDeleteOrderDetailID.Length)
                    End If
                    sDeleteOrderDetailID(sDeleteOrderDetailID.Length - 1) = deleteFlexItem.OrderDetailID
                End If

                ' Tracks the largest ID across both delete lists, e.g. deleting 7 and 9 leaves 9.
                If maxInOrderDetailDBID < deleteFlexItem.OrderDetailID Then maxInOrderDetailDBID = deleteFlexItem.OrderDetailID
            Next
        End If

        Dim updateCommentTable As DataTable
        Dim orderPrintStatus As Integer

        ' On edit, the existing main row supplies its print status, used later to decide whether
        ' the kitchen order is reset, and its DiscountAllow, used for the children. Rows(0) is
        ' read directly, so the main row must exist.
        If orderDetailID <> -1 Then 'Update order
            updateCommentTable = POSOrderMySQL.GetSingleOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, orderDetailID)
            orderPrintStatus = updateCommentTable.Rows(0)("PrintStatus")
            flexibleDiscountAllow = updateCommentTable.Rows(0)("DiscountAllow")
        Else 'Add order
            ' On add, the price is looked up by product, sale mode and the sale date formatted for
            ' MySQL. For any sale mode other than 1, an empty result falls back to the sale mode 1
            ' price.
            Dim strSearchDate As String = pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(transDetail.SaleDate)
            updateCommentTable = POSDBSQLFront.POSProductSQL.GetProductMainPrice(clsVariable.POSDBUtil, clsVariable.POSConn, addFlexibleProductID, addSaleMode, strSearchDate)
            Select Case addSaleMode
                Case 1

                Case Else
                    If updateCommentTable.Rows.Count = 0 Then
                        updateCommentTable = POSDBSQLFront.POSProductSQL.GetProductMainPrice(clsVariable.POSDBUtil, clsVariable.POSConn, addFlexibleProductID, 1, strSearchDate)
                    End If
            End Select
            ' With no price found, the user types one in frmInsertProductPrice. A returned -1
            ' cancels the whole add before anything is written.
            If updateCommentTable.Rows.Count = 0 Then
                Dim frmInsertPrice As New frmInsertProductPrice(clsVariable, frmInsertProductPrice.DisplayInsertFor.ForProductPrice, "", 0)
                frmInsertPrice.ShowDialog()

                flexibleProductPrice.RetailPrice = frmInsertPrice.ProductPrice
                frmInsertPrice.Dispose()

                If flexibleProductPrice.RetailPrice = -1 Then
                    Return False
                End If
            Else
                flexibleProductPrice.RetailPrice = updateCommentTable.Rows(0)("ProductPrice")
            End If
            ' The retail price, open time and rounding type are turned into the full price and
            ' promotion data, replacing the earlier object. Its DiscountAllow becomes the rule
            ' that new children follow.
            flexibleProductPrice = CalculateProductPriceAndPromotionWhenAddNewProduct(clsVariable, addFlexibleProductID, addSaleMode, flexibleProductPrice.RetailPrice, transDetail.OpenTime, clsUtilData.POSProductPriceRoundType, False)
            flexibleDiscountAllow = flexibleProductPrice.DiscountAllow
        End If

        ' The service charge flag is first passed through the sale mode check. The resulting value
        ' is copied to every child, so all rows of the set carry the same flag.
        flexibleProductHasServiceCharge = SaleModeHasServiceCharge(addSaleMode, flexibleProductHasServiceCharge)
        For Each flexibleItem As FlexibleOrder_Data In addFlexibleProductList
            flexibleItem.HasServiceCharge = flexibleProductHasServiceCharge
        Next

        Dim addVoidStatus As Integer
        ' Order process rows of deleted items get void status 98 when the shop setting is 2
        ' (produce product) and 99 otherwise. This follows the shop setting alone, not the answer
        ' given to the option 0 prompt.
        If clsUtilData.POSShopProperty("VoidBillProduceProductOption") = 2 Then 'Produce product
            addVoidStatus = 98
        Else
            addVoidStatus = 99
        End If

        Dim strCurTime As String
        Dim strGroupNoName As String = ""
        Dim strGroupNoDescription As String = ""
        CheckAndSetOrderGroupNoWhenAddOrder(clsVariable, addGroupNo, strGroupNoName, strGroupNoDescription)

        ' Void printing runs before the transaction, so a print failure stops the method with no
        ' rows removed. Without multi-queue voids only the process list is printed; with it, the
        ' plain order detail list is used. CheckAndGetDeleteOrderList fills allOrderForVoid and
        ' can itself end the method with resultText set.
        If resetPrintVoidOrder = True Then
            Dim allOrderForVoid As New List(Of Data_OrderDetail)
            Dim deleteOrderCount As Integer
            If multiOrderPrintVoidQueue = False Then
                If CheckAndGetDeleteOrderList(clsVariable, sDeleteOrderProcessDetailID, True, _
                                              transDetail, allOrderForVoid, deleteOrderCount, resultText) = False Then
                    Return False
                End If
            Else
                If CheckAndGetDeleteOrderList(clsVariable, sDeleteOrderDetailID, True, _
                                              transDetail, allOrderForVoid, deleteOrderCount, resultText) = False Then
                    Return False
                End If
            End If
            resetPrintVoidOrder = PrintVoidOrder(clsVariable, transDetail, allOrderForVoid, _
                                        authorizeFunctionData.AuthorizeStaffID, authorizeFunctionData.AuthorizeStaffCode, authorizeFunctionData.AuthorizeStaffFirstName, _
                                        authorizeFunctionData.AuthorizeStaffLastName, authorizeFunctionData.AllReasonText, resultText)
            If resetPrintVoidOrder = False Then
                Return False
            End If
        End If

        'Start add or edit flexible product
        Dim dtCurrentDateTime As Date

        ' One server time is taken and reused: as a Date for history and reason records, and as
        ' MySQL text for new rows and voids. Every record written in this call therefore carries
        ' the same timestamp.
        dtCurrentDateTime = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        strCurTime = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(dtCurrentDateTime)

        Dim totalPriceRoundingType As Integer
        Dim totalFlexiblePriceRoundingType As Integer
        ' Rounding for the main row depends on its product set type. Children always use the
        ' rounding type of product set -6, the set type every child row is inserted with.
        totalPriceRoundingType = POSOrderMySQL.GetTotalPriceRoundingTypeByProductType(clsVariable.POSDBUtil, clsVariable.POSConn, flexibleProductSet)
        totalFlexiblePriceRoundingType = POSOrderMySQL.GetTotalPriceRoundingTypeByProductType(clsVariable.POSDBUtil, clsVariable.POSConn, -6)

        Dim updateTrans As MySqlTransaction
        ' Every delete, insert and update below shares this serializable transaction. Any
        ' exception rolls all of them back, shows the message and returns False.
        updateTrans = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
        Try
            'delete flexible item
            If deleteFlexibleList.Count > 0 Then
                ' Each non-empty delete list is handled in the same order: write the delete
                ' history, void the rows in the checker (1 or 2) or KDS (3) order process with
                ' addVoidStatus, then remove the order detail rows and their flexible order links.
                ' With no checker system, only the history and the last two steps run.
                If sDeleteOrderDetailID.Length > 0 Then
                    POSDBSQLFront.POSManageTransactionHistory.InsertDeleteOrderHistory(clsVariable.POSDBUtil, clsVariable.POSConn, updateTrans, clsUtilData.dtHistoryOfChangeDetailField, transDetail.TransactionID, transDetail.ComputerID, sDeleteOrderDetailID, authorizeFunctionData.AuthorizeStaffID, clsUtilData.POSComputerID, transDetail.TableID, dtCurrentDateTime, 1, authorizeFunctionData.AllReasonText)
                    Select Case clsUtilData.POSShopProperty("HasCheckerSystem")
                        Case 1, 2
                            POSOrderMySQL.DeleteOrderProcessDetailFromOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, updateTrans, clsUtilData.POSShopID, sDeleteOrderDetailID,
                                               transDetail.TransactionID, transDetail.ComputerID, addVoidStatus, authorizeFunctionData.AuthorizeStaffID, strCurTime)
                        Case 3
                            POSOrderProcessSQL.POSOrderProcessSQL.KDS_DeleteKDSOrderProcessDetail(clsVariable.POSDBUtil, clsVariable.POSConn, updateTrans, transDetail.TransactionID,
                                    transDetail.ComputerID, sDeleteOrderDetailID, False, addVoidStatus, authorizeFunctionData.AuthorizeStaffID, strCurTime)
                    End Select
                    POSOrderMySQL.DeleteOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, updateTrans, sDeleteOrderDetailID, transDetail.TransactionID, transDetail.ComputerID)
                    POSOrderMySQL.DeleteOrderInOrderLinkForFlexibleProduct(clsVariable.POSDBUtil, clsVariable.POSConn, updateTrans, sDeleteOrderDetailID,
                                                                           transDetail.TransactionID, transDetail.ComputerID)
                End If

                ' The process list repeats exactly the same steps on its own IDs, so a row lands
                ' in only one of the two passes.
                If sDeleteOrderProcessDetailID.Length > 0 Then
                    POSDBSQLFront.POSManageTransactionHistory.InsertDeleteOrderHistory(clsVariable.POSDBUtil, clsVariable.POSConn, updateTrans, clsUtilData.dtHistoryOfChangeDetailField, transDetail.TransactionID, transDetail.ComputerID, sDeleteOrderProcessDetailID, authorizeFunctionData.AuthorizeStaffID, clsUtilData.POSComputerID, transDetail.TableID, dtCurrentDateTime, 1, authorizeFunctionData.AllReasonText)
                    Select Case clsUtilData.POSShopProperty("HasCheckerSystem")
                        Case 1, 2
                            POSOrderMySQL.DeleteOrderProcessDetailFromOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, updateTrans, clsUtilData.POSShopID, sDeleteOrderProcessDetailID,
                                               transDetail.TransactionID, transDetail.ComputerID, addVoidStatus, authorizeFunctionData.AuthorizeStaffID, strCurTime)
                        Case 3
                            POSOrderProcessSQL.POSOrderProcessSQL.KDS_DeleteKDSOrderProcessDetail(clsVariable.POSDBUtil, clsVariable.POSConn, updateTrans, transDetail.TransactionID,
                                    transDetail.ComputerID, sDeleteOrderProcessDetailID, False, addVoidStatus, authorizeFunctionData.AuthorizeStaffID, strCurTime)
                    End Select
                    POSOrderMySQL.DeleteOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, updateTrans, sDeleteOrderProcessDetailID, transDetail.TransactionID, transDetail.ComputerID)
                    POSOrderMySQL.DeleteOrderInOrderLinkForFlexibleProduct(clsVariable.POSDBUtil, clsVariable.POSConn, updateTrans, sDeleteOrderProcessDetailID,
                                                                           transDetail.TransactionID, transDetail.ComputerID)
                End If


                ' Reason records are written once for the whole call, and only when the
                ' authorization returned at least one reason ID.
                If authorizeFunctionData.ReasonID.Length > 0 Then
                    POSDBSQLFront.POSManageTransactionHistory.InsertReasonOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn,
                                                                                      updateTrans, transDetail.TransactionID, transDetail.ComputerID, authorizeFunctionData.AuthorizeStaffID,
                                                                                      authorizeFunctionData.ReasonID, 1, dtCurrentDateTime)
                End If
            End If

            'add or update new item
            If clsUtilData.POSAmountWhenAddOrderType <> clsUtilData.AddAmountOrderType.AddOrder Then
                ' Unless the shop adds orders as separate copies per unit, one main row carries
                ' the full amount and the child amounts are scaled to it. This branch and the copy
                ' branch below are the only two ways rows get written.
                If orderDetailID = -1 Then 'Add order new order
                    '------------------------ Add new order ---------------------------------------------------------------
                    newOrderDetailID = POSDBSQLFront.POSManageTransaction.GetNewOrderID(clsVariable.POSDBUtil, clsVariable.POSConn, updateTrans, transDetail.TransactionID, transDetail.ComputerID)
                    ' New main orders get status 2 when kitchen printing is on and 1 otherwise,
                    ' the same rule for FastFood, Restaurant and KTVRestaurant. Other interfaces
                    ' leave newOrderStatus at its previous value.
                    Select Case clsUtilData.POSCurrentInterface
                        Case ShopType.FastFood
                            'Impossible for add order, but for prevent error
                            If clsUtilData.POSComputerProperty("PrintToKitchen") = 1 Then
                                newOrderStatus = 2
                            Else
                                newOrderStatus = 1
                            End If
                        Case ShopType.Restaurant, ShopType.KTVRestaurant
                            'Add new order from table
                            If clsUtilData.POSComputerProperty("PrintToKitchen") = 1 Then
                                newOrderStatus = 2
                            Else
                                newOrderStatus = 1
                            End If
                    End Select

                    ' The print status is derived from the main product's printer ID and the
                    ' kitchen printing setting.
                    printStatus = pRoMiSeUtil.pRoMiSeUtil.GetPrintStatus(flexiblePrinterID, CInt(clsUtilData.POSComputerProperty("PrintToKitchen")))

                    'Note: Main flexible product
                    '     Child product amount is multiplied by main product amount below
                    amountForAddThisOrder = addFlexibleAmount 'Main flexible
                    POSOrderMySQL.AddNewOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, updateTrans, newOrderDetailID, transDetail.TransactionID, transDetail.ComputerID,
                                                    addFlexibleProductID, amountForAddThisOrder, flexibleProductPrice.RetailPrice, flexibleProductPrice.SalePrice,
                                                    flexibleProductPrice.MinimumPrice, flexibleProductPrice.DiscountAllow, flexibleNote, flexibleVATType, flexibleProductPrice.PromotionPriceID, flexibleProductPrice.PromotionNPriceID,
                                                    flexibleProductSet, newOrderStatus, addSaleMode, flexibleProductHasServiceCharge, printStatus, _
                                                    clsUtilData.POSStaffData.iStaffID, clsUtilData.POSComputerID, transDetail.TableID, addSeatID, addGroupNo, strCurTime, totalPriceRoundingType,
                                                    clsUtilData.dtOrderDetailField)
                    ' The running total starts with the main row's sale price and then adds each
                    ' new child's price. Only this scaled path adds to it, so in copy mode the
                    ' returned total stays 0.
                    flexibleProductTotalPrice = flexibleProductTotalPrice + flexibleProductPrice.SalePrice
                    '------------------------------------------------------------------------------------------------------

                    orderDetailID = newOrderDetailID

                    ' orderDetailID now points at the new main row, so the order link update after
                    ' the loop targets it. AddOrderDetailSpecial False means no main row update
                    ' follows and no order process refresh runs after commit.
                    AddOrderDetailSpecial = False
                Else
                    ' When editing, the existing main row is updated after the children instead of
                    ' being inserted.
                    AddOrderDetailSpecial = True
                End If

                For Each flexibleItem As FlexibleOrder_Data In addFlexibleProductList
                    Select Case addFlexProductType
                        Case FlexibleAddProductType.NormalFlexible
                            ' For NormalFlexible, a child whose FlexibleRequireAmount is not -1 is
                            ' scaled by the main amount, e.g. child 2 × main 3 = 6. A child with
                            ' -1, and every buffet or copy-type child, keeps its own amount.
                            If flexibleItem.FlexibleRequireAmount <> -1 Then
                                '-------------------------------------------------------------
                                ' Order amount depend on Add flexible amount
                                ' ( Child Order Qty * Main Flexible Qty )
                                '-------------------------------------------------------------
                                amountForAddThisOrder = flexibleItem.Amount * addFlexibleAmount
                            Else
                                amountForAddThisOrder = flexibleItem.Amount
                            End If
                        Case FlexibleAddProductType.BuffetProduct
                            amountForAddThisOrder = flexibleItem.Amount
                        Case FlexibleAddProductType.NotAddFlexibleAsCopyOfAddAmount
                            amountForAddThisOrder = flexibleItem.Amount
                    End Select

                    ' A child with OrderDetailID -1 is new and is inserted; any other ID is an
                    ' existing row updated in place. When the main product disallows discounts,
                    ' each new child is forced to DiscountAllow 0.
                    If flexibleItem.OrderDetailID = -1 Then
                        If flexibleDiscountAllow = 0 Then
                            flexibleItem.DiscountAllow = 0
                        End If

                        printStatus = pRoMiSeUtil.pRoMiSeUtil.GetPrintStatus(flexibleItem.PrinterID, CInt(clsUtilData.POSComputerProperty("PrintToKitchen")))
                        ' GetNewOrderID runs inside the transaction. If the returned ID is at or
                        ' below the highest deleted ID, it is moved to one above it, e.g. a
                        ' returned 8 with 9 deleted becomes 10.
                        newOrderDetailID = POSDBSQLFront.POSManageTransaction.GetNewOrderID(clsVariable.POSDBUtil, clsVariable.POSConn, updateTrans, transDetail.TransactionID, transDetail.ComputerID)
                        If newOrderDetailID <= maxInOrderDetailDBID Then
                            newOrderDetailID = maxInOrderDetailDBID + 1
                        End If
                        ' Product set 0 children are inserted as product set -6 with their own
                        ' prices, status and printer-based print status. They are then tied to the
                        ' set through a product set link carrying group, commission and per-unit
                        ' group amount.
                        Select Case flexibleItem.ProductSet
                            Case 0 'Normal product in flexible or Buffet
                                POSOrderMySQL.AddNewOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, updateTrans, newOrderDetailID, transDetail.TransactionID, transDetail.ComputerID,
                                                            flexibleItem.ProductID, amountForAddThisOrder, flexibleItem.RetailPrice, flexibleItem.ProductPrice,
                                                            flexibleItem.MinimumPrice, flexibleItem.DiscountAllow, flexibleItem.CommentText, flexibleItem.VATType, flexibleItem.PromoID, flexibleItem.PromoNID,
                                                            -6, flexibleItem.OrderStatus, addSaleMode, flexibleItem.HasServiceCharge, printStatus, clsUtilData.POSStaffData.iStaffID,
                                                            clsUtilData.POSComputerID, transDetail.TableID, addSeatID, addGroupNo, strCurTime, totalFlexiblePriceRoundingType,
                                                            clsUtilData.dtOrderDetailField)

                                POSOrderMySQL.AddNewProductSetLink(clsVariable.POSDBUtil, clsVariable.POSConn, updateTrans, newOrderDetailID, transDetail.TransactionID, _
                                                                   transDetail.ComputerID, flexibleItem.ProductID, flexibleItem.CommissionPrice, flexibleItem.CommissionVAT, flexibleItem.PGroupID, flexibleItem.GroupNo,
                                                                   -1, flexibleItem.AmountPerUnitForGroup, True, clsUtilData.dtOrderProductSetLinkField)

                                'Add comment list
                                If flexibleItem.CommentList.Count <> 0 Then
                                    ' The delete list has already been used by the delete step, so
                                    ' it is reused here as an empty list of comment rows to
                                    ' remove. A new child has no old comment rows, and
                                    ' AddCommentListIntoDB receives the list empty along with the
                                    ' child's comments.
                                    ReDim sDeleteOrderDetailID(-1)
                                    AddCommentListIntoDB(clsVariable, updateTrans, transDetail, newOrderDetailID, addSeatID, addGroupNo, addSaleMode, _
                                                         flexibleItem.OrderStatus, printStatus, totalFlexiblePriceRoundingType, _
                                                         strCurTime, sDeleteOrderDetailID, flexibleItem.CommentList)
                                End If

                            Case 1 'Flexible Set 
                            Case 2 'Course Set
                            Case 3 'Multiple Set
                        End Select

                        ' Appending marks that new children were added, which later decides
                        ' whether an edited main order is reset for the kitchen.
                        strNewOrderIDList = strNewOrderIDList & CStr(newOrderDetailID) & ", "
                        flexibleProductTotalPrice = flexibleProductTotalPrice + flexibleItem.ProductPrice
                    Else
                        '----------------------- Update order -------------------------------------------
                        POSOrderMySQL.UpdateOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, updateTrans, flexibleItem.OrderDetailID, transDetail.TransactionID, transDetail.ComputerID, _
                                                        amountForAddThisOrder, flexibleItem.CommentText)

                        'Can update comment if flexible product only
                        If flexibleItem.UpdateComment = True Then
                            ' For existing children flagged UpdateComment, the old comment rows
                            ' are found by matching CommentForOrderID in the table loaded before
                            ' the transaction. Their IDs form the delete list that goes to
                            ' AddCommentListIntoDB together with the new comment list.
                            ReDim sDeleteOrderDetailID(-1)

                            If dtCommentForDeleteOrder.Rows.Count > 0 Then
                                Dim searchDeleteOrderDetailRow As DataRow()
                                ' The filter text joins the numeric ID directly, e.g.
                                ' "CommentForOrderID = 12".
                                searchDeleteOrderDetailRow = dtCommentForDeleteOrder.Select("CommentForOrderID = " & flexibleItem.OrderDetailID)
                                For i = 0 To searchDeleteOrderDetailRow.Length - 1
                                    ReDim Preserve sDeleteOrderDetailID(sDeleteOrderDetailID.Length)
                                    sDeleteOrderDetailID(sDeleteOrderDetailID.Length - 1) = searchDeleteOrderDetailRow(i)("OrderDetailID")
                                Next
                            End If

                            AddCommentListIntoDB(clsVariable, updateTrans, transDetail, flexibleItem.OrderDetailID, addSeatID, addGroupNo, addSaleMode, _
                                                 flexibleItem.OrderStatus, printStatus, totalFlexiblePriceRoundingType, _
                                                 strCurTime, sDeleteOrderDetailID, flexibleItem.CommentList)
                        End If

                        'Check have checker sytem
                        If clsUtilData.POSShopProperty("HasCheckerSystem") <> 0 Then
                            ' With any checker system, the child is flagged so that its new amount
                            ' is pushed to the order process after commit.
                            flexibleItem.UpdateAmountInOrderProcess = True
                        End If
                    End If
                Next

                ' When editing, the main row gets the new amount and note. If new children were
                ' added while kitchen printing is on and the main order's print status was 2 or 3,
                ' its order status is reset to 2 with a fresh print status. Any order book record
                ' is also removed when RecordInOrderBook is non-zero.
                If AddOrderDetailSpecial = True Then
                    'Update main flexible product
                    POSOrderMySQL.UpdateOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, updateTrans, orderDetailID, transDetail.TransactionID, transDetail.ComputerID, _
                                                    addFlexibleAmount, flexibleNote)


                    'Check that have update or add child order in flexible product set?
                    If strNewOrderIDList <> "" Then
                        'Reset when update and in kitchen
                        If clsUtilData.POSComputerProperty("PrintToKitchen") = 1 And (orderPrintStatus = 2 Or orderPrintStatus = 3) Then
                            'Reset print status
                            newOrderStatus = 2
                            printStatus = pRoMiSeUtil.pRoMiSeUtil.GetPrintStatus(flexiblePrinterID, CInt(clsUtilData.POSComputerProperty("PrintToKitchen")))
                            POSOrderMySQL.ResetPrintStatusAndOrderStatusForUpdateFlexProduct(clsVariable.POSDBUtil, clsVariable.POSConn, updateTrans, transDetail.TransactionID,
                                                           transDetail.ComputerID, orderDetailID, newOrderStatus, printStatus)

                            'Reset record in order book
                            If clsUtilData.POSComputerProperty("RecordInOrderBook") <> 0 Then
                                POSOrderMySQL.DeleteBookOrderRecordForFlexProduct(clsVariable.POSDBUtil, clsVariable.POSConn, updateTrans, transDetail.TransactionID,
                                                                                  transDetail.ComputerID, orderDetailID)
                            End If
                        End If
                    End If
                End If

                'Update order link value because may add or update with Add flexible amount (not add flexible product amount but add flexible product)
                POSOrderMySQL.SetOrderLinkInProductSetLink(clsVariable.POSDBUtil, clsVariable.POSConn, updateTrans, orderDetailID,
                                                           transDetail.TransactionID, transDetail.ComputerID)
            Else 'Add flexible product as many times of add amount
                ' In copy mode each unit becomes its own main row: NormalFlexible repeats once per
                ' unit of addFlexibleAmount, while buffet and copy types run once. The For bound
                ' is evaluated once, so reassigning amountForAddThisOrder inside the loop does not
                ' change the count; an amount of 3 runs indices 0 to 2.
                ReDim sAddOrderDetailID(-1)
                Select Case addFlexProductType
                    Case FlexibleAddProductType.NormalFlexible
                        amountForAddThisOrder = addFlexibleAmount
                    Case FlexibleAddProductType.BuffetProduct
                        amountForAddThisOrder = 1
                    Case FlexibleAddProductType.NotAddFlexibleAsCopyOfAddAmount
                        amountForAddThisOrder = 1
                End Select
                For addIndex As Integer = 0 To amountForAddThisOrder - 1 'Amount of Add flexible (1 for not add flexible amount)
                    ' sAddOrderDetailID grows by one each pass, and its last slot holds this
                    ' pass's main row ID. That is the new ID, or the existing orderDetailID when
                    ' editing.
                    ReDim Preserve sAddOrderDetailID(sAddOrderDetailID.Length)
                    If orderDetailID = -1 Then
                        'Add productID
                        '------------------------ Add new order ---------------------------------------------------------------
                        newOrderDetailID = POSDBSQLFront.POSManageTransaction.GetNewOrderID(clsVariable.POSDBUtil, clsVariable.POSConn, updateTrans, transDetail.TransactionID, transDetail.ComputerID)
                        Select Case clsUtilData.POSCurrentInterface
                            Case ShopType.FastFood
                                'Don't care
                                If clsUtilData.POSComputerProperty("PrintToKitchen") = 1 Then
                                    newOrderStatus = 2
                                Else
                                    newOrderStatus = 1
                                End If
                            Case ShopType.Restaurant, ShopType.KTVRestaurant
                                'Add new order from table
                                If clsUtilData.POSComputerProperty("PrintToKitchen") = 1 Then
                                    newOrderStatus = 2
                                Else
                                    newOrderStatus = 1
                                End If
                        End Select

                        printStatus = pRoMiSeUtil.pRoMiSeUtil.GetPrintStatus(flexiblePrinterID, CInt(clsUtilData.POSComputerProperty("PrintToKitchen")))
                        '-------- Main Flexible Product (Create new row of main flexible product) -------
                        'One row of main product for each add amount, so qty is 1
                        amountForAddThisOrder = 1
                        ' Each main row is inserted with quantity 1 at the main product's prices,
                        ' so three units give three identical main rows, each with its own
                        ' children.
                        POSOrderMySQL.AddNewOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, updateTrans, newOrderDetailID, transDetail.TransactionID, transDetail.ComputerID, _
                                                        addFlexibleProductID, amountForAddThisOrder, flexibleProductPrice.RetailPrice, flexibleProductPrice.SalePrice, _
                                                        flexibleProductPrice.MinimumPrice, flexibleProductPrice.DiscountAllow, _
                                                        flexibleNote, flexibleVATType, flexibleProductPrice.PromotionPriceID, flexibleProductPrice.PromotionNPriceID, flexibleProductSet, newOrderStatus, _
                                                        addSaleMode, flexibleProductHasServiceCharge, printStatus, clsUtilData.POSStaffData.iStaffID, _
                                                        clsUtilData.POSComputerID, transDetail.TableID, addSeatID, addGroupNo, strCurTime, totalPriceRoundingType,
                                                        clsUtilData.dtOrderDetailField)

                        'Add order link for main flexible
                        'Don't save order link now because calculation order link use order amount, so wait product amount set finish calculation
                        sAddOrderDetailID(sAddOrderDetailID.Length - 1) = newOrderDetailID
                        '--------------------------------------------------------------------------------------------------------------

                        AddOrderDetailSpecial = False
                    Else
                        AddOrderDetailSpecial = True
                        ' When editing in copy mode, every pass points at the same existing main
                        ' row, so each pass updates the same main and child rows again.
                        sAddOrderDetailID(sAddOrderDetailID.Length - 1) = orderDetailID
                    End If

                    For Each flexibleItem As FlexibleOrder_Data In addFlexibleProductList 'add child flexible
                        ' Children keep their unscaled amount here, because each main row stands
                        ' for a single unit.
                        amountForAddThisOrder = flexibleItem.Amount
                        If flexibleItem.OrderDetailID = -1 Then
                            'Calculate print status when add new order
                            printStatus = pRoMiSeUtil.pRoMiSeUtil.GetPrintStatus(flexibleItem.PrinterID, CInt(clsUtilData.POSComputerProperty("PrintToKitchen")))
                            ' The same bump as in the scaled path keeps each new child ID above
                            ' the highest deleted ID.
                            newOrderDetailID = POSDBSQLFront.POSManageTransaction.GetNewOrderID(clsVariable.POSDBUtil, clsVariable.POSConn, updateTrans, transDetail.TransactionID, transDetail.ComputerID)
                            If newOrderDetailID <= maxInOrderDetailDBID Then
                                newOrderDetailID = maxInOrderDetailDBID + 1
                            End If
                            Select Case flexibleItem.ProductSet
                                Case 0 'Normal product in flexible or Buffet
                                    ' Same insert and product set link as the scaled path, but
                                    ' with the child's unscaled amount and no DiscountAllow
                                    ' override.
                                    POSOrderMySQL.AddNewOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, updateTrans, newOrderDetailID, transDetail.TransactionID, transDetail.ComputerID,
                                                               flexibleItem.ProductID, amountForAddThisOrder, flexibleItem.RetailPrice, flexibleItem.ProductPrice,
                                                               flexibleItem.MinimumPrice, flexibleItem.DiscountAllow, flexibleItem.CommentText, flexibleItem.VATType, flexibleItem.PromoID, flexibleItem.PromoNID,
                                                               -6, flexibleItem.OrderStatus, addSaleMode, flexibleItem.HasServiceCharge, printStatus, clsUtilData.POSStaffData.iStaffID,
                                                               clsUtilData.POSComputerID, transDetail.TableID, addSeatID, addGroupNo, strCurTime, totalFlexiblePriceRoundingType,
                                                               clsUtilData.dtOrderDetailField)
                                    POSOrderMySQL.AddNewProductSetLink(clsVariable.POSDBUtil, clsVariable.POSConn, updateTrans, newOrderDetailID, transDetail.TransactionID, transDetail.ComputerID, flexibleItem.ProductID,
                                                                       flexibleItem.CommissionPrice, flexibleItem.CommissionVAT, flexibleItem.PGroupID, flexibleItem.GroupNo,
                                                                       -1, flexibleItem.AmountPerUnitForGroup, True, clsUtilData.dtOrderProductSetLinkField)

                                    'Add comment list
                                    If flexibleItem.CommentList.Count <> 0 Then
                                        ' The delete list is reused empty for the new child's
                                        ' comments, as in the scaled path.
                                        ReDim sDeleteOrderDetailID(-1)
                                        AddCommentListIntoDB(clsVariable, updateTrans, transDetail, newOrderDetailID, addSeatID, addGroupNo, addSaleMode, _
                                                             flexibleItem.OrderStatus, printStatus, totalFlexiblePriceRoundingType, _
                                                             strCurTime, sDeleteOrderDetailID, flexibleItem.CommentList)
                                    End If

                                Case 1 'Flexible Set 
                                Case 2 'Course Set
                                Case 3 'Multiple Set
                            End Select

                            strNewOrderIDList = strNewOrderIDList & CStr(newOrderDetailID) & ", "
                        Else
                            ' Existing children are rewritten with their unscaled amount and note.
                            ' Comments and the checker flag are then handled exactly as in the
                            ' scaled path.
                            POSOrderMySQL.UpdateOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, updateTrans, flexibleItem.OrderDetailID, transDetail.TransactionID, transDetail.ComputerID,
                                                            amountForAddThisOrder, flexibleItem.CommentText)

                            'Can update comment if flexible product only
                            If flexibleItem.UpdateComment = True Then
                                ReDim sDeleteOrderDetailID(-1)

                                If dtCommentForDeleteOrder.Rows.Count > 0 Then
                                    Dim searchDeleteOrderDetailRow As DataRow()
                                    searchDeleteOrderDetailRow = dtCommentForDeleteOrder.Select("CommentForOrderID = " & flexibleItem.OrderDetailID)
                                    For i = 0 To searchDeleteOrderDetailRow.Length - 1
                                        ReDim Preserve sDeleteOrderDetailID(sDeleteOrderDetailID.Length)
                                        sDeleteOrderDetailID(sDeleteOrderDetailID.Length - 1) = searchDeleteOrderDetailRow(i)("OrderDetailID")
                                    Next
                                End If

                                AddCommentListIntoDB(clsVariable, updateTrans, transDetail, flexibleItem.OrderDetailID, addSeatID, addGroupNo, addSaleMode, _
                                                     flexibleItem.OrderStatus, printStatus, totalFlexiblePriceRoundingType, _
                                                     strCurTime, sDeleteOrderDetailID, flexibleItem.CommentList)
                            End If

                            'Check have checker sytem
                            If clsUtilData.POSShopProperty("HasCheckerSystem") <> 0 Then
                                flexibleItem.UpdateAmountInOrderProcess = True
                            End If
                        End If
                    Next

                    ' When editing, the main row is updated on each pass. Once any new child
                    ' exists, its order links are recomputed before the kitchen reset check, which
                    ' follows the same print status rules as the scaled path.
                    If AddOrderDetailSpecial = True Then
                        'Update main flexible product
                        POSOrderMySQL.UpdateOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, updateTrans, orderDetailID, transDetail.TransactionID, transDetail.ComputerID,
                                                        addFlexibleAmount, flexibleNote)

                        'Check that have update or add child order in flexible product set?
                        If strNewOrderIDList <> "" Then
                            'Update order link value because add flexible product but can't update order link
                            POSOrderMySQL.SetOrderLinkInProductSetLink(clsVariable.POSDBUtil, clsVariable.POSConn, updateTrans, orderDetailID,
                                                                       transDetail.TransactionID, transDetail.ComputerID)

                            'Reset when update and in kitchen
                            If clsUtilData.POSComputerProperty("PrintToKitchen") = 1 And (orderPrintStatus = 2 Or orderPrintStatus = 3) Then
                                'Reset print status
                                newOrderStatus = 2
                                printStatus = pRoMiSeUtil.pRoMiSeUtil.GetPrintStatus(flexiblePrinterID, CInt(clsUtilData.POSComputerProperty("PrintToKitchen")))
                                POSOrderMySQL.ResetPrintStatusAndOrderStatusForUpdateFlexProduct(clsVariable.POSDBUtil, clsVariable.POSConn, updateTrans, transDetail.TransactionID, _
                                                               transDetail.ComputerID, orderDetailID, newOrderStatus, printStatus)

                                'Reset record in order book
                                If clsUtilData.POSComputerProperty("RecordInOrderBook") <> 0 Then
                                    POSOrderMySQL.DeleteBookOrderRecordForFlexProduct(clsVariable.POSDBUtil, clsVariable.POSConn, updateTrans, transDetail.TransactionID, _
                                                                                      transDetail.ComputerID, orderDetailID)
                                End If
                            End If
                        End If
                    End If

                    'Update order link value because may add or update main flexible order with add flexible product amount
                    POSOrderMySQL.SetOrderLinkInProductSetLink(clsVariable.POSDBUtil, clsVariable.POSConn, updateTrans, sAddOrderDetailID(sAddOrderDetailID.Length - 1), transDetail.TransactionID, transDetail.ComputerID)
                Next 'End add flexible product as many times of add amount
            End If

            ' Commit happens only after every write has succeeded. The KDS submission and order
            ' process updates below run outside the transaction, so their failure does not undo
            ' the committed order rows.
            updateTrans.Commit()

        Catch ex As Exception
            ' Rollback undoes deletions, inserts and updates alike. The exception text is shown in
            ' a dialog and is not copied to resultText.
            updateTrans.Rollback()
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(ex.Message, POSLanguageFunction.GetLanguageText(5, 29, "เพิ่มชุดสินค้าแบบเลือก(Flexible Set)"), Windows.Forms.MessageBoxIcon.Exclamation)
            Return False
        End Try

        ' New orders reach KDS only when the earlier check found an auto-insert KDS sale mode. A
        ' failed submission returns False with resultText filled, while the order rows stay
        ' committed.
        If isHaveKDSMode = True Then
            If clsVariable.clsPrintJobOrder.SubmitOrderToKDSProcessAfterAddNewOrder(transDetail.TransactionID, transDetail.ComputerID, "", _
                                                                    transDetail.SaleMode, transDetail.TableID, clsUtilData.POSStaffData.iStaffID, clsUtilData.POSStaffData.szStaffCode, _
                                                                    clsUtilData.POSStaffData.szStaffFirstName, clsUtilData.POSStaffData.szStaffLastName, transDetail.SaleDate, _
                                                                    clsUtilData.POSComputerID, transDetail.IsSplitTransaction, resultText) = False Then
                Return False
            End If
        End If

        'Update amount in order process and insert or update queue
        If AddOrderDetailSpecial = True Then
            ' Only an edited main order refreshes order process amounts, and only for children
            ' flagged during the update. The amount uses the rule applied when writing, and
            ' scaling also requires the scaled add mode, e.g. in copy mode a child of 2 stays 2.
            For Each flexProduct As FlexibleOrder_Data In addFlexibleProductList
                If flexProduct.UpdateAmountInOrderProcess = True Then
                    Select Case addFlexProductType
                        Case FlexibleAddProductType.NormalFlexible
                            If flexProduct.FlexibleRequireAmount <> -1 And clsUtilData.POSAmountWhenAddOrderType <> clsUtilData.AddAmountOrderType.AddOrder Then
                                amountForAddThisOrder = flexProduct.Amount * addFlexibleAmount
                            Else
                                amountForAddThisOrder = flexProduct.Amount
                            End If
                        Case FlexibleAddProductType.BuffetProduct
                            amountForAddThisOrder = flexProduct.Amount
                        Case FlexibleAddProductType.NotAddFlexibleAsCopyOfAddAmount
                            amountForAddThisOrder = flexProduct.Amount
                    End Select
                    ' Checker modes 1 and 2 update the order process amount. KDS (3) updates its
                    ' own order process and may also rewrite comments; with no checker system
                    ' nothing was flagged.
                    Select Case clsUtilData.POSShopProperty("HasCheckerSystem")
                        Case 1, 2 'Combine mode or pass mode
                            POSOrderProcessSQL.POSOrderProcessSQL.UpdateAmountInOrderProcess(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, _
                                        transDetail.ComputerID, flexProduct.OrderDetailID, clsUtilData.POSShopID, amountForAddThisOrder, transDetail.SaleDate)
                        Case 3 'KDS system
                            POSOrderProcessSQL.POSOrderProcessSQL.KDS_UpdateAmountInKDSOrderProcess(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, _
                                      transDetail.ComputerID, flexProduct.OrderDetailID, amountForAddThisOrder, transDetail.SaleDate)

                            'KDS use order comment to check cancel command
                            If flexProduct.UpdateComment = True Then
                                'In KDS system, need to reset order process commend because KDS get order comment to check some cancel command
                                Dim strAllComment(-1) As String

                                'Search comment for reset order process comment
                                For Each orderCommentDetail As OrderCommentDetail_Data In flexProduct.CommentList
                                    ' KDS comments are rebuilt as one array: each comment name in
                                    ' list order, then the free text last if it is non-empty. For
                                    ' example, names A and B with text x give A, B, x.
                                    ReDim Preserve strAllComment(strAllComment.Length)
                                    strAllComment(strAllComment.Length - 1) = orderCommentDetail.CommentName
                                Next

                                'Add normal comment line last
                                If flexProduct.CommentText <> "" Then
                                    ReDim Preserve strAllComment(strAllComment.Length)
                                    strAllComment(strAllComment.Length - 1) = flexProduct.CommentText
                                End If

                                ' The rebuilt array replaces that child's comments in the KDS
                                ' order process.
                                POSOrderProcessSQL.POSOrderProcessSQL.KDS_UpdateOrderCommentInKDSOrderProcessDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, _
                                      transDetail.ComputerID, flexProduct.OrderDetailID, strAllComment)
                            End If
                    End Select
                End If
            Next
        End If

        ' True means all database writes committed and any KDS submission and order process
        ' follow-up succeeded.
        Return True
    End Function

End Module
