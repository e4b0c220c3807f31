' Removes a set of orders from an open sale transaction, deciding for each order whether it is
' deleted outright, deleted after being sent to the kitchen, or kept as a voided row. The function
' first validates and loads the orders. When a void is needed, it gets staff authorization and a
' reason, then reads shop settings or asks the user about returning stock and printing a void
' slip. It then sorts every order ID into one of several work lists. All database writes for those
' lists run inside one serializable MySQL transaction that is rolled back on any exception. Only
' after commit does it refresh the order list, send KDS refresh notices, print a stock-returning
' void slip, and release vouchers and coupons when no normal order is left.
Imports MySql.Data.MySqlClient
Imports System.Windows.Forms
Imports POSTypeClass
Imports POSMySQL
Imports POSMySQL.Membership
Imports POSMySQL.DBConnection
Imports POSMySQL.Report
Imports pRoMiSeUtil.pRoMiSeUtil
Imports FrontUtil
Imports FrontUtil.Language
Imports FrontUtil.FormatDisplay
Imports POSDBSQLFront
Imports POSDBSQLFront.POSManageTransactionHistory
Imports POSRefreshData
Imports POSOrderProcessSQL
Imports POSAuthorizeAndMessageModule

Partial Module AddEditDeleteModule
    ''' <summary>
    ''' Returns True on success with resultID 0. On failure resultID is 99 for refused
    ''' authorization, failed printing or failed discount recalculation, 10000 for a database
    ''' exception, or whatever CheckAndGetDeleteOrderList set. transDetail is ByRef because it is
    ''' refreshed and its discounts may be cleared. fromWebDeleteReason is read only for web service
    ''' calls when a void reason is required.
    ''' </summary>
    Friend Function DeleteOrderInTransactionProcess(ByVal clsVariable As ClassGlobalVariable, ByVal deleteOrderID() As Integer, ByRef transDetail As Data_TransactionDetail, ByVal defaultAuthorizeStaffID As Integer, ByVal fromWebDeleteReason As Data_POSAuthorize, ByRef resultID As Integer, ByRef resultText As String) As Boolean
        ' Filled by CheckAndGetDeleteOrderList from the requested IDs. Every later step works on
        ' this list rather than on deleteOrderID, except the prepaid and web API cleanup inside
        ' the transaction.
        Dim deletedOrderList As New List(Of Data_OrderDetail)
        resultText = ""
        ' On validation failure, resultID and resultText are left as the check set them.
        If CheckAndGetDeleteOrderList(clsVariable, deleteOrderID, False, transDetail, deletedOrderList, resultID, resultText) = False Then
            Return False
        End If

        ' An empty result counts as success, so no authorization prompt, printing or database
        ' transaction is started.
        If deletedOrderList.Count = 0 Then
            resultID = 0
            Return True
        End If

        Dim authorizeData As New Data_POSAuthorize
        Dim isPrintStockVoidOrder As Boolean = False
        Dim isPrintVoidOrder As Boolean = False
        ' The caller's staff ID is kept only for web service calls, or when the bill detail was
        ' already printed and the shop locks editing after that print. In every other local case
        ' the user must authorize afresh. Example: local call with NoPrintBillDetail 0 makes the
        ' inner condition False, Not makes it True, so the ID becomes -1.
        If clsVariable.FromWebService = False AndAlso Not (transDetail.NoPrintBillDetail > 0 And POSShopProperty("LockEditOrderAfterPrintBillDetail") = 1) Then
            defaultAuthorizeStaffID = -1
        End If
        Dim hasPrintBillDetailBefore As Boolean
        ' Read once before any change, so each history row written below can carry a Start3_
        ' status when the bill detail had been printed for this transaction.
        If GetNoPrintBillDetailInOrderTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, True) > 0 Then
            hasPrintBillDetailBefore = True
        Else
            hasPrintBillDetailBefore = False
        End If

        Dim isVoidOrder As Boolean = False
        isPrintVoidOrder = False
        ' Only the first order whose status is pLastOrder or Process decides whether this delete
        ' is a void, because Exit For runs for that order whatever the settings give. Waiting and
        ' other statuses let the loop go on. Example: Waiting, then Process with FastFoodVoidOrder
        ' 0 and PrintToKitchen 0, stops at the second order with isVoidOrder False.
        For Each order As Data_OrderDetail In deletedOrderList
            Select Case order.iOrderStatus
                Case EnumOrderStatus.Waiting
                Case EnumOrderStatus.pLastOrder, EnumOrderStatus.Process
                    If POSShopProperty("FastFoodVoidOrder") = 1 Then
                        isVoidOrder = True
                        Exit For
                    End If
                    ' Without the fast food setting, a started order counts as a void only when
                    ' this computer prints to the kitchen.
                    If POSComputerProperty("PrintToKitchen") = 1 Then
                        isVoidOrder = True
                    End If
                    Exit For
            End Select
        Next

        If isVoidOrder = True Then 'ถ้าเข้าเงื่อนไขอันนี้ หมายถึง ยกดึงที่เป็น void order
            ' When RequiredNoteForVoidOrder is on, a reason must come with the authorization,
            ' either from the prompt or from the web caller.
            Dim requiredReason As Boolean
            If POSShopProperty("RequiredNoteForVoidOrder") = 1 Then
                requiredReason = True
            Else
                requiredReason = False
            End If
            ' A preset staff ID is accepted only if that staff member holds Void_Order_Item
            ' permission. Otherwise it drops to -1 and falls into the fresh authorization below.
            If defaultAuthorizeStaffID <> -1 Then '// Autorize ก่อนยกเลิก
                If POSFrontAuthorizeAndMessage.StaffHasThisPermission(clsVariable.POSDBUtil, clsVariable.POSConn, defaultAuthorizeStaffID, EnumPermissionType.Void_Order_Item, "", "", False) = True Then
                    If requiredReason = True Then
                        If clsVariable.FromWebService = False Then
                            authorizeData = POSFrontAuthorizeAndMessage.AuthorizeReason(clsVariable.POSDBUtil, clsVariable.POSConn, EnumAuthorizeDetail.VoidOrderDetail) ' ยกเลิกรายการ ต้องการให้ใส่เหตุผลไหม
                            ' A cancelled or empty reason prompt, with no text and no reason IDs,
                            ' aborts before any data is changed.
                            If authorizeData.ReasonText = "" And authorizeData.ReasonID.Length = 0 Then
                                Return False
                            End If
                        Else
                            ' Web calls cannot prompt, so the reason passed in by the caller is
                            ' used as given.
                            authorizeData = fromWebDeleteReason
                        End If
                    End If
                    POSFrontAuthorizeAndMessage.SetAuthorizeStaffData(clsVariable.POSDBUtil, clsVariable.POSConn, defaultAuthorizeStaffID, authorizeData)
                Else
                    defaultAuthorizeStaffID = -1
                End If
            End If
            If defaultAuthorizeStaffID = -1 Then '// Authorize ใหม่
                ' Local calls prompt for a staff member with Void_Order_Item permission, asking
                ' for a reason when one is required.
                If clsVariable.FromWebService = False Then
                    'ถ้าใน User ไม่มีสิทธิให้ Authorize New ใหม่ 
                    authorizeData = POSFrontAuthorizeAndMessage.AuthorizeStaffPermission(clsVariable.POSDBUtil, _
                                                                                         clsVariable.POSConn, POSStaffData.iStaffID, _
                                                                                         EnumPermissionType.Void_Order_Item, True, requiredReason, _
                                                                                         EnumAuthorizeDetail.VoidOrderDetail)
                Else
                    ' A web call with no usable preset staff cannot be authorized interactively,
                    ' so it fails with 99.
                    resultID = 99
                    Return False
                End If
            End If

            ' An AuthorizeStaffID of -1 is treated as no authorization, and the delete stops with
            ' 99 before anything is printed or written.
            If authorizeData.AuthorizeStaffID = -1 Then
                Select Case POSCurrentInterface
                    Case ShopType.SportRestaurant
                    Case ShopType.GameArcade
                    Case ShopType.Karaoke
                End Select
                resultID = 99
                Return False
            End If

            ' Decides whether the void returns stock: 0 asks the user and web calls default to no,
            ' 1 never, 2 always. Any other value leaves it False.
            Select Case POSShopProperty("VoidBillProduceProductOption")
                Case 0 ' Waiting to Ask From User
                    If clsVariable.FromWebService = False Then
                        If POSFrontAuthorizeAndMessage.ConfirmDialog(POSLanguageFunction.GetLanguageText(ScreenEng.GenericVoidBill, 13, "รายการที่ต้องการยกเลิก ต้องการตัดสต๊อกด้วยหรือไม่"), POSLanguageFunction.GetLanguageText(ScreenEng.GenericVoidBill, 14, "ยกเลิกรายการ")) = Windows.Forms.DialogResult.Yes Then
                            isPrintStockVoidOrder = True
                        Else
                            isPrintStockVoidOrder = False
                        End If
                    Else
                        isPrintStockVoidOrder = False
                    End If
                Case 1 ' AlwaysNo
                    isPrintStockVoidOrder = False
                Case 2 ' AlwaysYes
                    isPrintStockVoidOrder = True
            End Select

            ' The void slip option applies only when this computer prints to the kitchen. Unlike
            ' the stock question, a web call under the ask option does print the slip.
            If POSComputerProperty("PrintToKitchen") = 1 Then
                Select Case POSComputerProperty("PrintVoidOrderOption")
                    Case USEROPTION.WaitingToAskFromUser
                        If clsVariable.FromWebService = False Then
                            If POSFrontAuthorizeAndMessage.ConfirmDialog(POSLanguageFunction.GetLanguageText(ScreenEng.GenericVoidBill, 15, "รายการที่ต้องการยกเลิก ต้องการให้พิมพ์ยกเลิกรายการด้วยหรือไม่"), POSLanguageFunction.GetLanguageText(ScreenEng.GenericVoidBill, 16, "พิมพ์ยกเลิกรายการ")) = Windows.Forms.DialogResult.Yes Then
                                isPrintVoidOrder = True
                            Else
                                isPrintVoidOrder = False
                            End If
                        Else
                            isPrintVoidOrder = True
                        End If
                    Case USEROPTION.AlwaysYes
                        isPrintVoidOrder = True
                    Case USEROPTION.AlwaysNO
                        isPrintVoidOrder = False
                End Select
            Else
                '// Printer Void Order Option
                isPrintVoidOrder = False
            End If
        Else
            ' A non-void delete needs no permission check. The history goes to the preset staff if
            ' that ID survived the checks above, or else to the logged-in staff.
            If defaultAuthorizeStaffID <> -1 Then '// Autorize ก่อนยกเลิก
                authorizeData.AuthorizeStaffID = defaultAuthorizeStaffID
            Else
                authorizeData.AuthorizeStaffID = POSStaffData.iStaffID
            End If
        End If

        If clsVariable.FromWebService = True Then
            Dim debug As String = "FromWebService : Delete Order In Transaction "
            If isPrintVoidOrder = True Then
                debug += ": Print Void Order "
            Else
                debug += ": Not Print Void Order"
            End If
        End If

        ' Value Design top-up orders are removed through DeleteTopupOrderForValueDesign before the
        ' database transaction opens, so this step is outside the rollback below.
        If POSLink2OtherSystem.HasValueDesignCashCardFeature = True Then
            Dim orderID As String = ""
            For Each order As Data_OrderDetail In deletedOrderList
                orderID = orderID + CStr(order.iOrderID) + ", "
            Next
            If orderID <> "" Then
                ' The IDs are joined as "5, 8, " and Mid drops the last two characters to give "5,
                ' 8".
                If DeleteTopupOrderForValueDesign(clsVariable, transDetail, Mid(orderID, 1, Len(orderID) - 2), resultText) = False Then
                    Return False
                End If
            End If
        End If

        ' 98 when the shop always returns stock on a void, 99 otherwise. The value is passed on to
        ' the checker and KDS delete and void calls.
        Dim deleteOrderOption As Integer
        If POSShopProperty("VoidBillProduceProductOption") = 2 Then
            deleteOrderOption = 98
        Else
            deleteOrderOption = 99
        End If

        ' Each list starts empty with upper bound -1 and grows one slot at a time. The lists are
        ' then processed in a fixed order inside the transaction.
        Dim waitingDeleteOrderList(-1), updateStatusPrintKitchenOrderList(-1), voidOrderList(-1), waitingDeleteOrderStaffOrderList(-1), waitingDeletePackageOrderList(-1), waitingDeleteProductInSetList(-1), waitingUpdatePackageIsCanGetDateList(-1), updateVoidOrderList(-1), waitingUpdateStatusCommentLinkList(-1) As Integer
        For Each orderDetail As Data_OrderDetail In deletedOrderList
            ' Reset for each order, because the earlier isVoidOrder only decided whether
            ' authorization and the print questions were needed.
            isVoidOrder = False
            ' An order already sent to the kitchen is kept as a voided row when stock is to be
            ' returned. Otherwise, on a KDS shop, an order whose sale mode inserts into KDS when
            ' added is also voided, whatever its status.
            If orderDetail.iOrderStatus = EnumOrderStatus.Process And POSComputerProperty("PrintToKitchen") = 1 And isPrintStockVoidOrder = True Then
                isVoidOrder = True
            ElseIf POSShopProperty("HasCheckerSystem") = ShopHasCheckerSystem.HasKDS Then
                For j As Integer = 0 To POSKDSSaleModeProperty.Rows.Count - 1
                    If orderDetail.iSaleMode = POSKDSSaleModeProperty.Rows(j)("SaleMode") And POSKDSSaleModeProperty.Rows(j)("InsertKDSWhenAddOrder") = 1 Then
                        isVoidOrder = True
                        ' Forcing stock return here carries over to later orders in the loop and
                        ' to the status given to all voided rows. It also moves void slip printing
                        ' to after commit.
                        isPrintStockVoidOrder = True
                        Exit For
                    End If
                Next
            End If
            If isVoidOrder = True Then
                ' ReDim Preserve to Length grows the array by one. Example: length 2 becomes
                ' bounds 0..2, and the new ID goes into index 2.
                ReDim Preserve voidOrderList(voidOrderList.Length)
                voidOrderList(voidOrderList.Length - 1) = orderDetail.iOrderID
                Select Case orderDetail.iProductSetType
                    ' Product-set child types are also collected separately, so their set records
                    ' are voided along with the order.
                    Case ProductSetBehavior.ChildOptional, ProductSetBehavior.ProductOption, ProductSetBehavior.UpgradePriceNewPackage, ProductSetBehavior.ExtraPrice
                        ReDim Preserve updateVoidOrderList(updateVoidOrderList.Length)
                        updateVoidOrderList(updateVoidOrderList.Length - 1) = orderDetail.iOrderID
                End Select
            Else
                ' Orders sent to the kitchen without stock return are deleted but logged as
                ' deleted after kitchen print. All other non-void orders are plain deletes.
                If orderDetail.iOrderStatus = EnumOrderStatus.Process And POSComputerProperty("PrintToKitchen") = 1 And isPrintStockVoidOrder = False Then
                    ReDim Preserve updateStatusPrintKitchenOrderList(updateStatusPrintKitchenOrderList.Length)
                    updateStatusPrintKitchenOrderList(updateStatusPrintKitchenOrderList.Length - 1) = orderDetail.iOrderID
                Else
                    ReDim Preserve waitingDeleteOrderList(waitingDeleteOrderList.Length)
                    waitingDeleteOrderList(waitingDeleteOrderList.Length - 1) = orderDetail.iOrderID
                End If
                ' Set children being deleted also have their product set records removed, before
                ' the order rows are handled.
                Select Case orderDetail.iProductSetType
                    Case ProductSetBehavior.ChildOptional, ProductSetBehavior.ProductOption, ProductSetBehavior.UpgradePriceNewPackage, ProductSetBehavior.ExtraPrice
                        ReDim Preserve waitingDeleteProductInSetList(waitingDeleteProductInSetList.Length)
                        waitingDeleteProductInSetList(waitingDeleteProductInSetList.Length - 1) = orderDetail.iOrderID
                End Select
            End If
            ' Package bookkeeping is gathered whether the order is voided or deleted. Packages and
            ' package children clear staff scheduling, package children also reset package dates,
            ' package members remove package details, and flexible-price items drop their comment
            ' links.
            Select Case orderDetail.iProductSetType
                Case ProductSetBehavior.Package
                    ReDim Preserve waitingDeleteOrderStaffOrderList(waitingDeleteOrderStaffOrderList.Length)
                    waitingDeleteOrderStaffOrderList(waitingDeleteOrderStaffOrderList.Length - 1) = orderDetail.iOrderID
                Case ProductSetBehavior.PackageChildFree, ProductSetBehavior.PackageChildInSet
                    ReDim Preserve waitingUpdatePackageIsCanGetDateList(waitingUpdatePackageIsCanGetDateList.Length)
                    waitingUpdatePackageIsCanGetDateList(waitingUpdatePackageIsCanGetDateList.Length - 1) = orderDetail.iOrderID
                    ReDim Preserve waitingDeleteOrderStaffOrderList(waitingDeleteOrderStaffOrderList.Length)
                    waitingDeleteOrderStaffOrderList(waitingDeleteOrderStaffOrderList.Length - 1) = orderDetail.iOrderID
                Case ProductSetBehavior.PackageMember
                    ReDim Preserve waitingDeletePackageOrderList(waitingDeletePackageOrderList.Length)
                    waitingDeletePackageOrderList(waitingDeletePackageOrderList.Length - 1) = orderDetail.iOrderID
                Case ProductSetBehavior.PriceFlexible, ProductSetBehavior.PriceFlexibleExtraTime, ProductSetBehavior.PriceFlexibleNotStockTime
                    ReDim Preserve waitingUpdateStatusCommentLinkList(waitingUpdateStatusCommentLinkList.Length)
                    waitingUpdateStatusCommentLinkList(waitingUpdateStatusCommentLinkList.Length - 1) = orderDetail.iOrderID
            End Select
        Next

        ' Without stock return, the void slip is printed before any database change, so a print
        ' failure aborts with nothing written. With stock return it is printed after commit
        ' instead.
        If isPrintVoidOrder = True And isPrintStockVoidOrder = False Then
            isPrintVoidOrder = PrintVoidOrder(clsVariable, transDetail, deletedOrderList, authorizeData.AuthorizeStaffID, _
                              authorizeData.AuthorizeStaffCode, authorizeData.AuthorizeStaffFirstName, _
                              authorizeData.AuthorizeStaffLastName, authorizeData.AllReasonText, resultText)
            If isPrintVoidOrder = False Then
                resultID = 99
                Return False
            End If
        End If
        Dim chkProgramAutoAddOrderFromKeyToKitchenOut As String = ""
        Dim kdsRefreshText As String = ""
        ' One server timestamp is taken, so every history row and KDS entry from this delete
        ' shares the same time.
        Dim transFoodTime As Date = GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        Dim strFoodTime As String = FormatDateTimeForMySQL(transFoodTime)
        Dim dbTrans As MySqlTransaction
        ' Every write below goes through dbTrans with Serializable isolation and becomes permanent
        ' only at Commit.
        dbTrans = clsVariable.POSConn.BeginTransaction(System.Data.IsolationLevel.Serializable)
        Try
            If waitingDeleteProductInSetList.Length > 0 Then
                ' Set children are handled first, using the authorizing staff ID and the shared
                ' timestamp.
                DeleteProductInProductSet(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, waitingDeleteProductInSetList, transDetail.TransactionID, transDetail.ComputerID, transDetail.SaleDate, POSShopProperty("OrderSpaStaffByQueue"), noRangeInHour, noMinuteInRange, POSShopProperty("HasCheckerSystem"), POSShopID, authorizeData.AuthorizeStaffID, strFoodTime)
            End If
            If waitingDeleteOrderStaffOrderList.Length > 0 Then
                '// Update StaffDetailStatus
                If POSShopProperty("OrderSpaStaffByQueue") = 1 Then
                    For i As Integer = 0 To waitingDeleteOrderStaffOrderList.Length - 1
                        pRoMiSeStaffQueue.clsStaffQueue.SetCurrentStaffWorkingQueueToPrevious(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, transDetail.TransactionID, transDetail.ComputerID, waitingDeleteOrderStaffOrderList(i), POSShopID, transDetail.SaleDate)
                    Next
                End If
                '// Update Current Staff Order Time Slot.
                POSBitSlot.BitSlotControl.DeleteStaffSubRoomProductTimeSlot(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, transDetail.TransactionID, transDetail.ComputerID, waitingDeleteOrderStaffOrderList, noRangeInHour, noMinuteInRange)
            End If
            If waitingUpdatePackageIsCanGetDateList.Length > 0 Then
                ' Package dates are set for the whole list in one call, then each package child's
                ' history status is reset one by one.
                SetPackageUpdateDateFromDeleteProductInPackage(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, transDetail.TransactionID, transDetail.ComputerID, waitingUpdatePackageIsCanGetDateList)
                For i As Integer = 0 To waitingUpdatePackageIsCanGetDateList.Length - 1
                    ReSetStatusOfProductInPackageHistory(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, transDetail.TransactionID, transDetail.ComputerID, waitingUpdatePackageIsCanGetDateList(i))
                Next
            End If
            If waitingDeletePackageOrderList.Length > 0 Then
                For i As Integer = 0 To waitingDeletePackageOrderList.Length - 1
                    ' Package member details are removed one order at a time, using the same spa
                    ' queue and time range settings as the set-child step.
                    DeletePackageDetail(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, transDetail.TransactionID, transDetail.ComputerID, waitingDeletePackageOrderList(i), transDetail.SaleDate, POSShopProperty("OrderSpaStaffByQueue"), noRangeInHour, noMinuteInRange, authorizeData.AuthorizeStaffID, strFoodTime)
                Next
            End If
            If waitingUpdateStatusCommentLinkList.Length > 0 Then
                Dim allOrderIDIn As String = ""
                For i As Integer = 0 To waitingUpdateStatusCommentLinkList.Length - 1
                    allOrderIDIn += CStr(waitingUpdateStatusCommentLinkList(i)) + ", "
                Next
                ' Removes the trailing ", ". The list is non-empty here, so the string always has
                ' at least three characters.
                allOrderIDIn = Mid(allOrderIDIn, 1, Len(allOrderIDIn) - 2)
                DeleteOrderInCommentLink(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, allOrderIDIn, transDetail.TransactionID, transDetail.ComputerID)
            End If
            If waitingDeleteOrderList.Length > 0 Then
                Dim historyStatus As Integer
                ' Plain deletes write their history first, then remove components, checker or KDS
                ' rows and the order rows. No reason text or reason IDs are stored for this group.
                If hasPrintBillDetailBefore = True Then
                    historyStatus = EnumDetailHistoryStatus.Start3_DeleteOrder
                Else
                    historyStatus = EnumDetailHistoryStatus.DeleteOrder
                End If
                InsertDeleteOrderHistory(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, _
                                         dtHistoryOfChangeDetailField, transDetail.TransactionID, transDetail.ComputerID, _
                                         waitingDeleteOrderList, authorizeData.AuthorizeStaffID, POSComputerID, transDetail.TableID, transFoodTime, _
                                         historyStatus, "")
                DeleteUnselectComponent(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, waitingDeleteOrderList, transDetail.TransactionID, transDetail.ComputerID)
                ' Checker system 1 or 2 uses the order process detail tables. System 3 uses the
                ' KDS tables and may return text naming displays to refresh, which is collected
                ' and sent after commit.
                If POSShopProperty("HasCheckerSystem") = 1 OrElse POSShopProperty("HasCheckerSystem") = 2 Then
                    DeleteOrderProcessDetailFromOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, POSShopID, waitingDeleteOrderList, transDetail.TransactionID, transDetail.ComputerID, deleteOrderOption, authorizeData.AuthorizeStaffID, strFoodTime)
                ElseIf POSShopProperty("HasCheckerSystem") = 3 Then
                    kdsRefreshText = ""
                    POSOrderProcessSQL.POSOrderProcessSQL.KDS_DeleteKDSOrderProcessDetail(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, transDetail.TransactionID, transDetail.ComputerID, waitingDeleteOrderList, False, deleteOrderOption, authorizeData.AuthorizeStaffID, strFoodTime, kdsRefreshText)
                    If kdsRefreshText <> "" Then
                        chkProgramAutoAddOrderFromKeyToKitchenOut = chkProgramAutoAddOrderFromKeyToKitchenOut + kdsRefreshText + ", "
                    End If
                End If
                DeleteOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, waitingDeleteOrderList, transDetail.TransactionID, transDetail.ComputerID)
                ' The full package staff list is passed, not only the IDs in this group.
                If waitingDeleteOrderStaffOrderList.Length > 0 Then
                    DeleteOrderStaffDetail(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, transDetail.TransactionID, transDetail.ComputerID, waitingDeleteOrderStaffOrderList)
                End If
            End If
            'en order ลบ
            If updateStatusPrintKitchenOrderList.Length > 0 Then
                ' Same removal steps as the plain delete group, but the history marks deletion
                ' after kitchen print, and the authorization reason text and reason IDs are saved.
                Dim historyStatus As Integer
                If hasPrintBillDetailBefore = True Then
                    historyStatus = EnumDetailHistoryStatus.Start3_DeleteOrder
                Else
                    historyStatus = EnumDetailHistoryStatus.DeleteOrderAfterPrintKitchen
                End If
                InsertDeleteOrderHistory(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, _
                                         dtHistoryOfChangeDetailField, transDetail.TransactionID, transDetail.ComputerID, _
                                         updateStatusPrintKitchenOrderList, authorizeData.AuthorizeStaffID, POSComputerID, transDetail.TableID, transFoodTime, _
                                         historyStatus, authorizeData.AllReasonText)
                If authorizeData.ReasonID.Length > 0 Then
                    InsertReasonOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, transDetail.TransactionID, transDetail.ComputerID, authorizeData.AuthorizeStaffID, authorizeData.ReasonID, historyStatus, transFoodTime)
                End If
                DeleteUnselectComponent(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, updateStatusPrintKitchenOrderList, transDetail.TransactionID, transDetail.ComputerID)
                If POSShopProperty("HasCheckerSystem") = 1 OrElse POSShopProperty("HasCheckerSystem") = 2 Then
                    DeleteOrderProcessDetailFromOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, POSShopID, updateStatusPrintKitchenOrderList, transDetail.TransactionID, transDetail.ComputerID, deleteOrderOption, authorizeData.AuthorizeStaffID, strFoodTime)
                ElseIf POSShopProperty("HasCheckerSystem") = 3 Then
                    kdsRefreshText = ""
                    POSOrderProcessSQL.POSOrderProcessSQL.KDS_DeleteKDSOrderProcessDetail(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, transDetail.TransactionID, transDetail.ComputerID, updateStatusPrintKitchenOrderList, False, deleteOrderOption, authorizeData.AuthorizeStaffID, strFoodTime, kdsRefreshText)
                    If kdsRefreshText <> "" Then
                        chkProgramAutoAddOrderFromKeyToKitchenOut = chkProgramAutoAddOrderFromKeyToKitchenOut + kdsRefreshText + ", "
                    End If
                End If
                DeleteOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, updateStatusPrintKitchenOrderList, transDetail.TransactionID, transDetail.ComputerID)
                If waitingDeleteOrderStaffOrderList.Length > 0 Then
                    DeleteOrderStaffDetail(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, transDetail.TransactionID, transDetail.ComputerID, waitingDeleteOrderStaffOrderList)
                End If
            End If
            'end order ถูก update status

            If voidOrderList.Length > 0 Then
                ' Voided orders stay in the order table with a void status instead of being
                ' removed, and their history and reasons are recorded first.
                Dim historyStatus As Integer
                If hasPrintBillDetailBefore = True Then
                    historyStatus = EnumDetailHistoryStatus.Start3_VoidOrderDetail
                Else
                    historyStatus = EnumDetailHistoryStatus.VoidOrderDetail
                End If
                InsertDeleteOrderHistory(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, _
                                         dtHistoryOfChangeDetailField, transDetail.TransactionID, transDetail.ComputerID, _
                                         voidOrderList, authorizeData.AuthorizeStaffID, POSComputerID, transDetail.TableID, transFoodTime, _
                                         historyStatus, authorizeData.AllReasonText)
                If authorizeData.ReasonID.Length > 0 Then
                    InsertReasonOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, transDetail.TransactionID, transDetail.ComputerID, authorizeData.AuthorizeStaffID, authorizeData.ReasonID, historyStatus, transFoodTime)
                End If
                Dim statusReturn As Integer
                ' AfterSendToKitchen when stock is returned, BeforeSendToKitchen otherwise,
                ' whether that choice came from the setting, the prompt or the KDS rule above.
                If isPrintStockVoidOrder = True Then
                    statusReturn = EnumOrderStatus.VoidOrderAfterSendToKitchen
                Else
                    statusReturn = EnumOrderStatus.VoidOrderBeforeSendToKitchen
                End If
                ' The void status is set on the order rows before the matching checker or KDS rows
                ' are voided with the same option and timestamp.
                VoidOrderStatus(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, voidOrderList, transDetail.TransactionID, transDetail.ComputerID, statusReturn, authorizeData.AuthorizeStaffID)
                If POSShopProperty("HasCheckerSystem") = 1 OrElse POSShopProperty("HasCheckerSystem") = 2 Then
                    VoidOrderProcessDetailFromOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, POSShopID, voidOrderList, transDetail.TransactionID, transDetail.ComputerID, deleteOrderOption, authorizeData.AuthorizeStaffID, strFoodTime)
                ElseIf POSShopProperty("HasCheckerSystem") = 3 Then
                    kdsRefreshText = ""
                    POSOrderProcessSQL.POSOrderProcessSQL.KDS_VoidOrderProcessDetailFromOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, voidOrderList, transDetail.TransactionID, transDetail.ComputerID, deleteOrderOption, authorizeData.AuthorizeStaffID, strFoodTime, kdsRefreshText)
                    If kdsRefreshText <> "" Then
                        chkProgramAutoAddOrderFromKeyToKitchenOut = chkProgramAutoAddOrderFromKeyToKitchenOut + kdsRefreshText + ", "
                    End If
                End If
            End If
            ' Voided set children also get their product set records updated with the same void
            ' status.
            If updateVoidOrderList.Length > 0 Then
                Dim statusReturn As Integer
                If isPrintStockVoidOrder = True Then
                    statusReturn = EnumOrderStatus.VoidOrderAfterSendToKitchen
                Else
                    statusReturn = EnumOrderStatus.VoidOrderBeforeSendToKitchen
                End If
                VoidProductInProductSet(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, updateVoidOrderList, transDetail.TransactionID, transDetail.ComputerID, transDetail.SaleDate, statusReturn, authorizeData.AuthorizeStaffID, POSShopProperty("OrderSpaStaffByQueue"), POSShopProperty("HasCheckerSystem"), POSShopID, strFoodTime)
            End If
            ' These cleanups use the requested IDs in deleteOrderID rather than the validated
            ' list.
            If POSHasPrepaidCardFeature = True Or POSLink2OtherSystem.HasValueDesignCashCardFeature = True Then
                DeleteOrderPrepaidTopupInfo(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, deleteOrderID, transDetail.TransactionID, transDetail.ComputerID)
            End If
            If POSOrderingFromWebAPIFeature = True Then
                DeleteOrderDetailOrderAPI(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, deleteOrderID, transDetail.TransactionID, transDetail.ComputerID)
            End If
            dbTrans.Commit()
        Catch ex As Exception
            ' Any exception undoes the writes made in this transaction. The exception text is
            ' returned and logged, and resultID 10000 marks a database failure.
            dbTrans.Rollback()
            resultText = ex.ToString
            resultID = 10000
            WriteDataToLogFile("Delete Order Error", resultText)
            Return False
        End Try

        ' Called only after a successful commit, before the steps below that read transDetail.
        RefreshOrderList(clsVariable, False, True, transDetail)
        If chkProgramAutoAddOrderFromKeyToKitchenOut <> "" Then
            ' Drops the trailing ", " from the collected KDS refresh text, then sends it with this
            ' computer's ID and the shared timestamp.
            chkProgramAutoAddOrderFromKeyToKitchenOut = Mid(chkProgramAutoAddOrderFromKeyToKitchenOut, 1, Len(chkProgramAutoAddOrderFromKeyToKitchenOut) - 2)
            clsVariable.clsPrintJobOrder.InsertRefreshKDSForDisplayData(CStr(POSComputerID), chkProgramAutoAddOrderFromKeyToKitchenOut, strFoodTime)
        End If

        If isPrintVoidOrder = True And isPrintStockVoidOrder = True Then
            '// ถ้าเป็นลบรายการ ออกบิล แล้วพิมพ์ว่าสต๊อกก็ต้องกลับด้วย
            isPrintVoidOrder = PrintVoidOrder(clsVariable, transDetail, deletedOrderList, authorizeData.AuthorizeStaffID, _
                              authorizeData.AuthorizeStaffCode, authorizeData.AuthorizeStaffFirstName, _
                              authorizeData.AuthorizeStaffLastName, authorizeData.AllReasonText, resultText)
            ' Because this print happens after commit, a failure returns 99 while the deletes and
            ' voids stay committed.
            If isPrintVoidOrder = False Then
                resultID = 99
                Return False
            End If
        End If

        If POSEVoucherSetting.HasEVoucherFeature = True Then
            EVoucher_DeletePurchaseEVoucher(clsVariable, transDetail, deletedOrderList, resultText)
        End If

        ' Vouchers and coupons are released only when no order with status 1 remains in
        ' transDetail.OrderList. If even one such order is left, the discounts stay as they are.
        If transDetail.TransactionDiscountDetail.VoucherDetailList.Count > 0 Or transDetail.TransactionDiscountDetail.CouponDetailList.Count > 0 Then
            '// ลบ Discount & Voucher
            Dim hasNormalProduct As Boolean = False
            For Each order As Data_OrderDetail In transDetail.OrderList
                If order.iOrderStatus = 1 Then '// Not Void Order
                    hasNormalProduct = True
                    Exit For
                End If
            Next
            If hasNormalProduct = False Then
                ' Each voucher's use is deleted by its type, ID and computer ID before the voucher
                ' discount data on the transaction is cleared. Coupons follow the same pattern.
                For k As Integer = 0 To transDetail.TransactionDiscountDetail.VoucherDetailList.Count - 1
                    Dim voucherDetail As VoucherDetail_Data
                    voucherDetail = transDetail.TransactionDiscountDetail.VoucherDetailList(k)
                    DeleteUseVoucherCoupon(clsVariable.POSDBUtil, clsVariable.POSConn, voucherDetail.VoucherTypeID, voucherDetail.VoucherID, voucherDetail.VoucherComputerID)
                Next
                ClearVoucherDiscountData(clsVariable, transDetail)

                For k As Integer = 0 To transDetail.TransactionDiscountDetail.CouponDetailList.Count - 1
                    Dim couponDetail As CouponDetail_Data
                    couponDetail = transDetail.TransactionDiscountDetail.CouponDetailList(k)
                    DeleteUseVoucherCoupon(clsVariable.POSDBUtil, clsVariable.POSConn, couponDetail.CouponTypeID, couponDetail.CouponID, couponDetail.CouponComputerID)
                Next
                ClearCouponDiscountData(clsVariable, transDetail)

                ' With the discounts cleared, the transaction discount is recalculated at priority
                ' 0. A failure returns 99 after the vouchers and coupons have already been
                ' released.
                If CalculateDiscountForNormalTransaction(clsVariable, transDetail, CalculateDiscountPriority(0), False, resultText) = False Then
                    resultID = 99
                    Return False
                End If
            End If
        End If
        ' Clears any text left by earlier helpers, so a success returns an empty message.
        resultText = ""
        resultID = 0
        Return True
    End Function
End Module
