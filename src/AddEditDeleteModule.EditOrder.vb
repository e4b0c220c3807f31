' Edits an existing line of an open transaction, either changing its quantity and unit price or
' opening detail editing for buffet and flexible set products. EditOrderAmountAndPrice finds the
' line in transDetail.OrderList and applies permission rules from shop and computer properties. It
' may ask for a new amount or for staff authorization, then checks countdown stock through
' CheckOutOfStockProductForCountDownStockEditAmount. It then either rewrites the row inside a
' serializable MySQL transaction or copies extra one-unit rows for the single-row add mode. The
' stock check returns product IDs and amount changes through ByRef arrays and dtCurrentStock, and
' UpdateOutOfStockForCountdownStockWhenAddOrder writes them back afterwards. EditOrderDetail uses
' the same permission rule plus IsOrderBuffetProduct to decide whether flexible-product detail
' editing may run and whether the buffet list should be reprinted.
Imports System.Runtime.InteropServices
Imports POSMySQL
Imports POSMySQL.POSControl
Imports POSTypeClass
Imports FrontUtil
Imports pRoMiSeUtil.pRoMiSeUtil
Imports pRoMiSeStaffQueue.pRoMiSeStaffQueueModule


Partial Module AddEditDeleteModule

#Region "Function for Edit Order Amount"

    ''' <summary>
    ''' แก้ไขจำนวนของ Product (update amount)
    ''' </summary>
    ''' <param name="editOrderID">OrderID ที่ใช้ระบุ Product ที่ต้องการแก้ไข</param>
    ''' <param name="editAmount">ยอด Amount ที่ต้อง Update (ถ้าเป็น -9999 จะไม่มีการเปลี่ยนแปลงยอด amount)</param>
    ''' <param name="editPrice">ยอด Price ที่ต้อง Update (ถ้าเป็น -1 จะไม่มีการอัพเดทยอด amount)</param>
    ''' <param name="isFromDeleteWithAmount">ระบุว่าเป็นฟังก์ชัน ตรวจจาก function DeleteOrderWithAmount ใช้เฉพาะในฟังก์ชันนี้เท่านั้น</param>
    ''' <param name="transDetail">ข้อมูล Transaction ที่ต้อง Update (ถ้าแก้ไข Amount Product ต่าง ๆ ต้องคำนวณใหม่และเปลี่ยนให้ใน transDetail ด้วย)</param>
    ''' <param name="resultText">ข้อความ Error จะ Return เป็นค่านี้</param>
    ''' <returns>True คือ Update Amount สำเร็จ</returns>
    ''' <remarks>
    ''' </remarks>
    Friend Function EditOrderAmountAndPrice(ByVal clsVariable As ClassGlobalVariable, ByVal editOrderID As Integer, ByVal editAmount As Decimal, ByVal editPrice As Decimal, ByVal isFromDeleteWithAmount As Boolean, _
                                ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean

        ' CheckOutOfStockProductForCountDownStockEditAmount fills dtCurrentStock and the two
        ' arrays, and they are read again when stock is written back. The arrays share indexes, so
        ' outOfStockAddAmount(i) is the amount change for outOfStockProductId(i).
        Dim dtCurrentStock As New DataTable
        Dim outOfStockProductId() As Integer = {}
        Dim outOfStockAddAmount() As Decimal = {}

        'หา Order ที่ต้องการแก้ไข จาก ID
        Dim bFoundOrder As Boolean = False
        ' Becomes True only when another row of the same product has iReturnOrderType 1. That lets
        ' a combined total of exactly zero pass the amount check further down.
        Dim isAmountWereChange As Boolean = False

        ' bNeedAuth decides whether a change-history row is written. bIsAllowToPrintOrder decides
        ' whether the user must confirm the new amount in a dialog.
        Dim bNeedAuth As Boolean
        Dim bIsAllowToPrintOrder As Boolean

        ' The For Each below reuses this variable, so after Exit For it still points at the
        ' matched order and the rest of the function works on that order.
        Dim selectOrderData As New Data_OrderDetail()

        For Each selectOrderData In transDetail.OrderList

            If editOrderID = selectOrderData.iOrderID Then


                'เช็ค orderstatus
                If selectOrderData.fAmount < 0 Then

                    'เป็นรายการที่ยกเลิกไปแล้ว คืออยู่ใน Parent Voice ที่ Cancel ไป ก็ทำงานปกติ
                    resultText = ""
                    ' A negative amount marks a line that is already reversed. The call ends as a
                    ' success with an empty message and the line is not touched.
                    Return True

                End If

                'ห้ามแก้ไข Print Order หรือ Cook order หรือมีคนอื่นยกเลิกไปแล้ว
                Select Case selectOrderData.iOrderStatus
                    ' Status 2 is always editable, with no authorization history and no
                    ' confirmation dialog.
                    Case 2
                        'Cancel Item
                        bFoundOrder = True
                        bNeedAuth = False
                        bIsAllowToPrintOrder = False
                    ' Status 1 is editable freely only when called from the delete-with-amount
                    ' path; otherwise the shop and computer properties decide.
                    Case 1
                        If isFromDeleteWithAmount Then
                            'Cancel Item
                            bFoundOrder = True
                            bNeedAuth = False
                            bIsAllowToPrintOrder = False
                        Else

                            ' Editing is refused only when AllowEditPrintedOrder is 0 and
                            ' PrintToKitchen is 1. Example: AllowEditPrintedOrder 2 with
                            ' PrintToKitchen 1 allows the edit, shows the dialog and writes
                            ' history. AllowEditPrintedOrder 1 with PrintToKitchen 1 writes
                            ' history but shows no dialog. PrintToKitchen 0 needs neither.
                            If clsUtilData.POSShopProperty("AllowEditPrintedOrder") <> 0 Or clsUtilData.POSComputerProperty("PrintToKitchen") <> 1 Then

                                'ให้แก้ไขได้
                                bFoundOrder = True
                                If clsUtilData.POSShopProperty("AllowEditPrintedOrder") = 2 And _
                                clsUtilData.POSComputerProperty("PrintToKitchen") = 1 Then
                                    bIsAllowToPrintOrder = True
                                Else
                                    bIsAllowToPrintOrder = False
                                End If

                                If clsUtilData.POSComputerProperty("PrintToKitchen") = 1 Then
                                    bNeedAuth = True
                                Else
                                    bNeedAuth = False
                                End If
                            Else
                                ' Message returned when the properties forbid changing this line.
                                resultText = POSLanguageFunction.GetLanguageText(5, 39, "ไม่อนุญาตให้เปลี่ยนแปลงจำนวนสินค้าได้ กรุณาเลือกสินค้าใหม่อีกครั้ง") '"This Order Is Print Already"
                                Return False
                            End If
                        End If


                    ' Any other status leaves the line alone and is reported as success.
                    Case Else
                        resultText = ""
                        Return True
                End Select

                'ถ้าเป็น product prepaid เมื่อทำการ voidรายการ amount จะกลับกลายเป็น 0 (เช็คแค่ 1 record)
                If clsUtilData.POSHasPrepaidCardFeature And _
                selectOrderData.iProductID <> 0 Then

                    'get prepaid product data
                    Dim dtPrepaidProduct As DataTable = POSMySQL.POSOrderMySQL.GetPrepaidProductDetail(clsVariable.POSDBUtil, clsVariable.POSConn, selectOrderData.iProductID)

                    ' A product found in the prepaid product table keeps its amount, and the call
                    ' ends as an unchanged success.
                    If dtPrepaidProduct.Rows.Count > 0 Then

                        'only yourself
                        resultText = ""
                        Return True

                    End If

                End If

                ' Leaving here keeps selectOrderData on the matched order.
                Exit For

            End If

        Next


        'เช็คว่าเจอ Order ไหม
        If bFoundOrder = False Then
            ' Every matched path either sets bFoundOrder or returns, so reaching this means no row
            ' had editOrderID.
            resultText = "Order Not Found"
            Return False
        End If


        ' authenID stays 0 when editAmount is -9999, because neither of its assignments below runs
        ' in that case.
        Dim authenID As Integer
        Dim InsertDateTime As String
        Dim updateDateTime As Date

        ' The product set type decides which row is edited. Most types go on with the matched row,
        ' some end as an unchanged success, and return-type lines switch to the order they link
        ' to.
        Select Case selectOrderData.iProductSetType
            Case Data_OrderDetail.ProductSetType.Normal, _
                 Data_OrderDetail.ProductSetType.RefillProduct
                'ให้แก้ Amount ได้

            Case Data_OrderDetail.ProductSetType.CoKwaySap
                'null deposit (-9999) ให้แก้ไข amount ได้
                If editAmount = -9999 Then
                    'น่าจะเป็น อนุญาตให้แก้ไขจำนวน Product ใน Add on ได้

                Else

                    'check product add on amount ได้ไหม
                    Dim dtAddOnProduct As DataTable = POSDBSQLFront.POSProductSQL.GetProductDetail(clsVariable.POSDBUtil, clsVariable.POSConn, selectOrderData.iProductID)
                    ' For a CoKwaySap line with a real amount change, a product whose
                    ' RequireAddAmountForProduct is 0 keeps its amount and the call succeeds
                    ' unchanged. If no product row is found, the edit goes on.
                    If dtAddOnProduct.Rows.Count <> 0 Then
                        If dtAddOnProduct.Rows(0)("RequireAddAmountForProduct") = 0 Then
                            'ไม่อนุญาต
                            resultText = ""
                            Return True
                        End If
                    End If
                End If

            ' These types go on here; their amount change is applied later by
            ' UpdateAmountOfFlexibleProduct.
            Case Data_OrderDetail.ProductSetType.BuffetProduct, Data_OrderDetail.ProductSetType.ParentFlexibleProduct
                'จริง ๆ คือเลือกได้อย่างเดียวคือแก้ไข Amount แต่เดี๋ยวมาคำนวณใน function UpdateAmountOfFlexibleProduct

            Case Data_OrderDetail.ProductSetType.MustReturnOtherProduct, Data_OrderDetail.ProductSetType.FreeChoice_MustReturnOtherProduct
                ' Return-type lines are edited through their linked order, so selectOrderData is
                ' re-pointed to the row whose iOrderID equals this iOrderLinkID.
                Dim refOrderID As Integer = selectOrderData.iOrderLinkID

                bFoundOrder = False
                For Each selectOrderData In transDetail.OrderList
                    If refOrderID = selectOrderData.iOrderID Then
                        'เจอ
                        bFoundOrder = True
                        Exit For
                    End If
                Next

                'เช็คว่าเจอ Order ไหม
                If bFoundOrder = False Then
                    ' A missing linked order is not treated as an error; the call ends without
                    ' changes.
                    resultText = ""
                    Return True
                End If

            ' Other set types cannot have their amount edited and end as success.
            Case Else
                resultText = ""
                Return True
        End Select

        ' Voucher lines may not change amount. The check uses the row chosen above, which is the
        ' linked order for return-type lines.
        If FrontUtil.clsUtilData.POSEVoucherSetting.HasEVoucherFeature = True AndAlso _
        POSDBSQLFront.POSManageTransaction.IsEVoucherProduct(clsVariable.POSDBUtil, clsVariable.POSConn, selectOrderData.iProductID) = True Then

            resultText = FrontUtil.POSLanguageFunction.GetLanguageText(5, 54, "รายการที่ต้องการแก้ไขเป็นรายการที่ซื้อ voucher โปรแกรมไม่อนุญาตให้มีการแก้ไขจำนวน") '"Voucher Can Not Edit Amount."
            Return False

        End If

        'ประกาศตัวแปรสำหรับเก็บยอดใหม่
        Dim newAmount As Decimal

        ' -9999 means keep the amount. newAmount equals the current amount, no history is needed,
        ' and the dialog, stock check and authorization are all skipped.
        If editAmount = -9999 Then
            'ให้ Amount คงเดิม

            newAmount = selectOrderData.fAmount

            bNeedAuth = False

        Else

            ' With the confirmation dialog, the value typed in replaces the amount outright.
            ' Otherwise editAmount is a change added to the current amount, e.g. fAmount 3 with
            ' editAmount -1 gives newAmount 2.
            If bIsAllowToPrintOrder = True Then

                'ถาม Amount ที่ Confirm
                Dim changeAmount As New frmChangeProductAmount(clsVariable, selectOrderData.szProductName, False, selectOrderData.fAmount)
                changeAmount.ShowDialog()

                ' Cancelling the dialog ends the call as an unchanged success.
                If changeAmount.ClickCancel = True Then
                    'คลิกยกเลิก
                    resultText = ""
                    Return True
                End If

                ' ChangeValue is an absolute amount, not a difference.
                newAmount = changeAmount.ChangeValue

            Else

                '<0 คือ เปลี่ยน Amount จากเดิมไป -x
                newAmount = selectOrderData.fAmount + editAmount

            End If

            'check out of stock for count down stock
            If CheckOutOfStockProductForCountDownStockEditAmount(clsVariable, transDetail, selectOrderData, newAmount - selectOrderData.fAmount, dtCurrentStock, outOfStockProductId, outOfStockAddAmount, resultText) = False Then
                ' The stock check receives only the difference, e.g. 2 - 3 = -1. On a shortage it
                ' returns False with its own message, and nothing has been written yet.
                Return False
            End If

            ' With AllowEditPrintedOrder 2, a staff member must grant the "Void_Order_Item"
            ' permission, except when the call comes from the delete-with-amount path.
            If clsUtilData.POSShopProperty("AllowEditPrintedOrder") = 2 And _
                isFromDeleteWithAmount = False Then

                'แจ้งเตือนมา
                'ให้กดปุ่ม Confirm - -> ถ้าจะให้ auth ใส่ password มา
                Dim authManageData As Data_POSAuthorize = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.AuthorizeStaffPermission(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                                                                    clsUtilData.POSStaffData.iStaffID, "Void_Order_Item", _
                                                                                                                                    False, False, 0)
                ' An AuthorizeStaffID of -1 means the authorization was not given, and the call
                ' ends as an unchanged success.
                If authManageData.AuthorizeStaffID = -1 Then
                    'ไม่ Confirm
                    resultText = ""
                    Return True
                End If

                ' The authorizing staff ID, not the logged-in one, is recorded in history and in
                ' the stock updates.
                authenID = authManageData.AuthorizeStaffID

            Else

                ' Without the authorization step, the logged-in staff member is recorded.
                authenID = clsUtilData.POSStaffData.iStaffID

            End If

        End If

        ' overAmount totals the other rows of the same product and name. The zero and negative
        ' check then sees the combined quantity rather than this row alone; it stays 0 when
        ' editAmount is -9999.
        Dim overAmount As Decimal = 0

        If editAmount <> -9999 Then

            'เช็คถ้าเป็นรายการที่ต้องทำ dependProduct
            Select Case selectOrderData.iProductSetType
                ' Buffet and parent flexible rows are never combined with other rows.
                Case Data_OrderDetail.ProductSetType.BuffetProduct, _
                Data_OrderDetail.ProductSetType.ParentFlexibleProduct

                Case Else
                    ' Rows match on both product ID and product name, and the edited row itself is
                    ' excluded.
                    For Each updateAllDependProduct As Data_OrderDetail In transDetail.OrderList

                        'orderstatus
                        'ถ้าเป็น orderstatus normal ไม่ต้องทำอะไร
                        'ถ้าเป็น orderstatus cancel ก็บวกเข้าไปใน amount เดิม
                        If updateAllDependProduct.iProductID = selectOrderData.iProductID And updateAllDependProduct.szProductName = selectOrderData.szProductName And updateAllDependProduct.iOrderID <> selectOrderData.iOrderID Then
                            Select Case updateAllDependProduct.iReturnOrderType
                                ' Rows with iReturnOrderType 2 are not counted.
                                Case 2

                                ' Type 1 rows are counted and mark that the combined total may
                                ' legitimately reach zero.
                                Case 1
                                    overAmount = overAmount + updateAllDependProduct.fAmount
                                    isAmountWereChange = True

                                ' Rows of any other return type are counted without setting the
                                ' flag.
                                Case Else
                                    overAmount = overAmount + updateAllDependProduct.fAmount

                            End Select
                        End If
                    Next

            End Select
        End If

        'ว่าจะ Update จำนวน Amount เป็นเท่าไหร่ (คิดจากเดิม)
        Dim updateAmount As Decimal = newAmount + overAmount

        ' Example: newAmount 2 plus a matching type-1 row holding -2 gives 0, which passes.
        ' Without such a row a zero total is rejected, and a negative total is always rejected.
        If updateAmount = 0 Then
            '*** ได้เจาะจงใน Orderกับ refill มั้ย เพราะว่าถ้าเจาะจงจะแก้ข้างล่าง 
            'ถ้าแก้จำนวน Amount >= จำนวน Amount ของ Refill ให้ลบเลย
            If isAmountWereChange = False Then
                resultText = FrontUtil.POSLanguageFunction.GetLanguageText(5, 30, "จำนวนที่แก้ไขไม่สามารถน้อยกว่าหรือเท่ากับ 0 ได้") ' "จำนวนที่แก้ไขไม่สามารถน้อยกว่าหรือเท่ากับ 0 ได้"
                Return False
            End If

        ElseIf updateAmount < 0 Then

            resultText = FrontUtil.POSLanguageFunction.GetLanguageText(5, 30, "จำนวนที่แก้ไขไม่สามารถน้อยกว่าหรือเท่ากับ 0 ได้") ' "จำนวนที่แก้ไขไม่สามารถน้อยกว่าหรือเท่ากับ 0 ได้"
            Return False

        End If

        'ประกาศตัวแปรเก็บ comment
        Dim tempComment As String = ""

        'ถ้าหาก การเพิ่ม Amount โดยการ รวมเป็นแถวเดียว จะทำตามตัวแปร AmountWhenAddOrder
        'option นี้จะใช้ได้กับบางประเภท option 1
        If clsUtilData.POSAmountWhenAddOrderType <> 1 Or _
           clsUtilData.POSAmountWhenAddOrderType = 1 And newAmount < selectOrderData.fAmount And selectOrderData.fAmount > 1 Then

            ' Reached when the add mode is not 1, or when it is 1 and the amount drops from more
            ' than 1; VB evaluates And before Or in that condition. The remaining mode-1 cases,
            ' such as an increase, go to the row-copying branch below.
            Select Case selectOrderData.iProductSetType
                Case Data_OrderDetail.ProductSetType.BuffetProduct, Data_OrderDetail.ProductSetType.Buffet_NormalProduct, _
                     Data_OrderDetail.ProductSetType.Buffet_RefillProduct, Data_OrderDetail.ProductSetType.ParentFlexibleProduct

                    ' Buffet and flexible rows, together with their child rows, are updated by
                    ' UpdateAmountOfFlexibleProduct using the absolute newAmount. A False result
                    ' is passed on with that function's message.
                    If UpdateAmountOfFlexibleProduct(clsVariable, transDetail.TransactionID, transDetail.ComputerID, _
                    selectOrderData, transDetail.TableID, transDetail.SaleDate, newAmount, authenID, True, bNeedAuth, dtCurrentStock, outOfStockProductId, outOfStockAddAmount, resultText) Then

                    Else

                        Return False

                    End If

                    ' Reloads OrderList so the in-memory rows match what
                    ' UpdateAmountOfFlexibleProduct stored.
                    RefreshTransactionModule.RefreshOrderList(clsVariable, False, True, transDetail)

                Case Else

                    ' -1 means keep the current unit price.
                    If editPrice = -1 Then
                        editPrice = selectOrderData.fPricePerUnit
                    End If

                    Dim updatePriceAmount As Decimal
                    Dim updateRetailPrice As Decimal
                    ' The existing comment is written back unchanged by UpdateOrderDetail.
                    tempComment = selectOrderData.szOrderComment
                    updatePriceAmount = selectOrderData.fRetailPricePerUnit * editAmount
                    updateRetailPrice = selectOrderData.fPricePerUnit * editAmount

                    '// Convert Date Time For MySQL
                    updateDateTime = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
                    ' Server time, not local time, stamps the history row, and its MySQL-formatted
                    ' text stamps the stock updates.
                    InsertDateTime = FormatDateTimeForMySQL(updateDateTime)

                    ' The writes that receive sqlTrans commit or roll back together.
                    Dim sqlTrans As MySql.Data.MySqlClient.MySqlTransaction = clsVariable.POSConn.BeginTransaction(System.Data.IsolationLevel.Serializable)

                    Try
                        POSOrderMySQL.UpdateOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, sqlTrans, selectOrderData.iOrderID, _
                                                            transDetail.TransactionID, transDetail.ComputerID, newAmount, tempComment, editPrice)
                        ' Lines without a product ID also store the unit price as their retail
                        ' price.
                        If selectOrderData.iProductID = 0 Then
                            POSOrderMySQL.UpdateRetailPriceInOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, sqlTrans, selectOrderData.iOrderID, transDetail.TransactionID, transDetail.ComputerID, editPrice)
                        End If

                        Select Case selectOrderData.iProductSetType
                            ' CoKwaySap lines keep an amount in their comment link, and it must
                            ' follow the new amount.
                            Case Data_OrderDetail.ProductSetType.CoKwaySap
                                'Update CokwayDotPropertyIDAmountInCommentTable
                                POSOrderMySQL.UpdateAmountInOrderCommentLink(clsVariable.POSDBUtil, clsVariable.POSConn, sqlTrans, transDetail.TransactionID, transDetail.ComputerID, _
                                                                             selectOrderData.iOrderID, newAmount)
                        End Select

                        '3.3.เรียก function เพื่อ Update Amount ใน Order Process 
                        'ถ้าลูกค้าทำการรีบกดเพิ่ม Product แล้ว order ไม่เสร็จจะสามารถแสดงผลได้
                        If clsUtilData.POSShopProperty("HasCheckerSystem") <> 0 _
                            And selectOrderData.fAmount <> newAmount _
                            And selectOrderData.iOrderStatus <> Data_OrderDetail.OrderstatusTypes.Cancel Then

                            ' The order-process records are updated only when the amount really
                            ' changed and the line is not cancelled. Values 1 and 2 update the
                            ' order-process table, and 3 updates the KDS table.
                            Select Case clsUtilData.POSShopProperty("HasCheckerSystem")

                                Case 1, 2
                                    POSOrderProcessSQL.POSOrderProcessSQL.UpdateAmountInOrderProcess(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                        transDetail.TransactionID, _
                                        transDetail.ComputerID, _
                                        selectOrderData.iOrderID, _
                                        clsUtilData.POSShopID, _
                                        newAmount, _
                                        transDetail.SaleDate)
                                Case 3
                                    '// KDS
                                    POSOrderProcessSQL.POSOrderProcessSQL.KDS_UpdateAmountInKDSOrderProcess(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                            transDetail.TransactionID, _
                                                            transDetail.ComputerID, _
                                                            selectOrderData.iOrderID, _
                                                            newAmount, _
                                                            transDetail.SaleDate)
                            End Select
                        End If

                        'History of Change
                        If bNeedAuth = True Then
                            ' History records the unit price, the old and new amounts, the
                            ' recorded staff ID and the original print time. It is written only
                            ' when bNeedAuth is set, which needs PrintToKitchen 1 and a real
                            ' amount change.
                            POSDBSQLFront.POSManageTransactionHistory.InsertChangeOrderHistory(clsVariable.POSDBUtil, clsVariable.POSConn, sqlTrans, clsUtilData.dtHistoryOfChangeDetailField, _
                                                       transDetail.TransactionID, transDetail.ComputerID, selectOrderData.iProductID, selectOrderData.szProductName, _
                                                       selectOrderData.fPricePerUnit, selectOrderData.fAmount, newAmount, _
                                                       authenID, clsUtilData.POSComputerID, transDetail.TableID, selectOrderData.dPrintOrder_InsertDate, updateDateTime, _
                                                       2, "")
                        End If

                        ' Applies the stock changes gathered by the earlier check. When no check
                        ' applied, the arrays are empty and this loop does nothing.
                        For cnt As Integer = 0 To outOfStockProductId.Length - 1

                            'update out of stock for count down stock
                            'ให้คิด out of stock count down stock ของ flexible บน คิดค่าตัวเอง +ค่าตัวลูก(ถ้ามี)
                            'ถ้าลบรายการ ให้บวก out of stock count down stock เพิ่ม
                            UpdateOutOfStockForCountdownStockWhenAddOrder(clsVariable, sqlTrans, dtCurrentStock, _
                                                                          outOfStockProductId(cnt), _
                                                                          outOfStockAddAmount(cnt), _
                                                                          New DataTable, _
                                                                          authenID, _
                                                                          InsertDateTime)
                        Next

                        ' Commit runs only after every write above has succeeded.
                        sqlTrans.Commit()

                    Catch ex As Exception

                        ' On any failure the full exception text becomes the message and the
                        ' transactional writes are undone. The in-memory order is left as it was,
                        ' because its fields are set only after the commit.
                        resultText = ex.ToString
                        sqlTrans.Rollback()
                        Return False

                    End Try

                    ' Mirrors the stored values in the in-memory order. fTotalPrice is recomputed
                    ' with the order's rounding type and the shop's decimal digits, e.g. 35.50 × 2
                    ' = 71.00 before rounding.
                    selectOrderData.fPricePerUnit = editPrice
                    selectOrderData.fAmount = newAmount
                    selectOrderData.fTotalPrice = RoundingPrice(selectOrderData.fPricePerUnit * selectOrderData.fAmount, selectOrderData.totalPriceRoundingType, CType(0, RoundTo), clsUtilData.POSNoDigitForRoundingDecimal)

            End Select

        Else

            '.=======================================================================
            '..FOR OLD CONCEPT PRODUCT

            'Declare SQL Transaction
            Dim sqlTrans As MySql.Data.MySqlClient.MySqlTransaction

            ' selectCopyOrderID collects the new row IDs as a comma list; the other variable
            ' receives the ID of one copy at a time.
            Dim selectCopyOrderIDForUpdateStatus As String = ""
            Dim selectCopyOrderID As String = ""

            '// Order ตัวหลัก คำนวณเฉพาะตัวหลัก ไม่ต้องคำนวณของตัวลูก
            newAmount = newAmount - selectOrderData.fAmount

            '// Create Old Concept Orders
            '// Convert Date Time For MySQL
            updateDateTime = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
            ' By this point newAmount holds only the increase, e.g. 3 requested on a row of 1
            ' leaves 2. Server time stamps the copied rows and the stock records.
            InsertDateTime = FormatDateTimeForMySQL(updateDateTime)

            'Result new Row เพือนำไป COPY order detail
            For i As Integer = 0 To newAmount - 1

                ' Each pass copies the selected row as one new row of amount 1, so an increase of
                ' 2 creates two rows. A zero or negative difference runs no passes. A failed copy
                ' ends the call with False and the copier's message.
                If CopyOrderDetailToNewOrderDetailFront(clsVariable, transDetail.TransactionID, transDetail.ComputerID, selectOrderData.iOrderID, transDetail.TableID, _
                                                   transDetail.TransactionID, transDetail.ComputerID, transDetail.TableID, selectOrderData.iProductID, selectOrderData.iProductSetType, 1, _
                                                   clsUtilData.POSStaffData.iStaffID, clsUtilData.POSComputerID, updateDateTime, transDetail.SaleDate, True, 25, "", False, "", _
                                                   "", selectCopyOrderIDForUpdateStatus, resultText) = False Then
                    'Error
                    Return False
                End If

                ' The ID of the copy just made is appended with a trailing ", ".
                selectCopyOrderID &= selectCopyOrderIDForUpdateStatus + ", "

            Next

            '//ตัดเอา ", " ตัวสุดท้ายออก
            If selectCopyOrderID <> "" Then
                ' Removes the final ", ", e.g. "12, 13, " becomes "12, 13", so the list fetches
                ' exactly the new rows.
                selectCopyOrderID = Mid(selectCopyOrderID, 1, Len(selectCopyOrderID) - 2)

                Dim dtGetAddOrder As DataTable
                dtGetAddOrder = POSDBSQLFront.POSManageTransaction.GetCurrentOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                    transDetail.TransactionID, transDetail.ComputerID, selectCopyOrderID, clsUtilData.POSComputerID, _
                                                                                    clsUtilData.POSDisplayOrderAtEndOfList, clsUtilData.GetCurrentLangIDForProductName, clsUtilData.POSLangIDForProductNameIn2dScreen, clsUtilData.dtProductField)

                ' Adds the fetched rows to transDetail.OrderList so the transaction shows them
                ' without a full reload.
                RefreshTransactionModule.InsertOrderIntoOrderList(clsVariable, transDetail.TransactionDiscountDetail.CalculateDiscountFrom, transDetail.TransactionID, transDetail.ComputerID, dtGetAddOrder, True, False, transDetail.OrderList)

            End If


            ' Stock changes get their own transaction, and only when the earlier check produced
            ' entries.
            If outOfStockProductId.Length > 0 Then
                'update out of stock for count down stock

                'declare sql transaction once
                sqlTrans = clsVariable.POSConn.BeginTransaction(System.Data.IsolationLevel.Serializable)

                Try
                    For i As Integer = 0 To outOfStockProductId.Length - 1

                        UpdateOutOfStockForCountdownStockWhenAddOrder(clsVariable, sqlTrans, dtCurrentStock, _
                                                                      outOfStockProductId(i), _
                                                                      outOfStockAddAmount(i), _
                                                                      New DataTable, _
                                                                      authenID, _
                                                                      InsertDateTime)
                    Next

                    sqlTrans.Commit()
                Catch ex As Exception
                    ' A stock-update failure is rolled back without reporting an error, and the
                    ' function continues.
                    sqlTrans.Rollback()

                    'not show error
                End Try

            End If

        End If

        '.=======================================================================

        'check if Only Case Printer Need Reprint
        Dim bPrintSuccess As Boolean = False
        If bPrintSuccess = True Then

            Dim tableName As String = ""
            Dim transactionName As String = ""
            Dim totalSaleAmount As Integer

            Select Case clsUtilData.POSCurrentInterface
                Case 1

                    'Get Table Name
                    tableName = POSDBSQLFront.POSManageTransaction.GetTableName(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TableID)
                    transactionName = ""
                    Dim dtCustomer As DataTable = POSDBSQLFront.POSManageTransaction.GetNameAndNumberOfCustomer(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                                    transDetail.TransactionID, transDetail.ComputerID)
                    If dtCustomer.Rows.Count <> 0 Then
                        totalSaleAmount = dtCustomer.Rows(0)("NoCustomer")
                    Else
                        totalSaleAmount = 0
                    End If

                Case 2, 3

                    'Get Transaction Name
                    transactionName = POSDBSQLFront.POSManageTransaction.GetTransactionName(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)
                    tableName = ""
                    totalSaleAmount = 0

                Case Else
                    tableName = ""
                    transactionName = ""

            End Select

            '// Add Transaction
            clsVariable.clsPrintJobOrder.PrintEditOrder(editOrderID, transDetail.TransactionID, transDetail.ComputerID, transDetail.TableID, _
                                                            tableName, clsUtilData.POSStaffData.iStaffID, clsUtilData.POSStaffData.szStaffCode & " " & clsUtilData.POSStaffData.szStaffFirstName, _
                                                            totalSaleAmount, transactionName, newAmount, tempComment, False, clsUtilData.POSComputerID, 18, transDetail.IsSplitTransaction)

        End If

        ' With the buffet feature and the option to count customers by buffet product, a
        ' normal-status line triggers a recount through SetNoCustomerByBuffetProductForBuffetShop.
        If clsUtilData.POSShopProperty("HasBuffetFeature") <> 0 And clsUtilData.POSBuffet_SaveNoCustomerByBuffetProductType <> 0 And selectOrderData.iOrderStatus = Data_OrderDetail.OrderstatusTypes.Normal Then

            'Set No Customer
            resultText = "Set Customer No From Buffet Product"
            SetNoCustomerByBuffetProductForBuffetShop(clsVariable, transDetail)

        End If

        '// Refresh Discount Price (From new OrderDetail) 
        RefreshTransactionModule.RefreshDiscountPrice(clsVariable, False, True, transDetail)

        ' Reached after the discount refresh, so the message set above is cleared and the call
        ' reports success.
        resultText = ""
        Return True

    End Function

    ''' <summary>
    ''' Check out of stock for count down stock where user edit amount (current check only OrderStatus buffet product)
    ''' </summary>
    ''' <param name="clsVariable"></param>
    ''' <param name="transDetail"></param>
    ''' <param name="editOrder"></param>
    ''' <param name="addAmount"></param>
    ''' <param name="dtCurrentStock">
    ''' stock product and stock buffet ทั้งหมด
    ''' A=คำนวณในTableนี้
    ''' </param>
    ''' <param name="outOfStockProductID"></param>
    ''' <param name="outOfStockAddAmount"></param>
    ''' <param name="resultText"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckOutOfStockProductForCountDownStockEditAmount(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal editOrder As POSTypeClass.Data_OrderDetail, ByVal addAmount As Decimal _
                                                                       , ByRef dtCurrentStock As DataTable, ByRef outOfStockProductID() As Integer, ByRef outOfStockAddAmount() As Decimal _
                                                                       , ByRef resultText As String) As Boolean

        ' The check runs only for out-of-stock type 1, a normal-status line and a nonzero product
        ' ID. A product ID of 0 is treated here as a refill line and is not checked.
        Dim isCheckDependProductOutOfStock As Boolean

        If clsUtilData.POSOutOfStockType = 1 And _
            editOrder.iOrderStatus = Data_OrderDetail.OrderstatusTypes.Normal Then

            'flexible product
            If editOrder.iProductID = 0 Then
                'selectOrderData is refillproduct

                isCheckDependProductOutOfStock = False
            Else

                isCheckDependProductOutOfStock = True

            End If


        Else
            isCheckDependProductOutOfStock = False

        End If


        ' Both arrays start empty, so the caller's write-back loops do nothing whenever no check
        ' applies.
        outOfStockProductID = {}
        outOfStockAddAmount = {}

        If isCheckDependProductOutOfStock = False Then
            resultText = ""
            Return True

        End If

        '// init value
        ReDim outOfStockProductID(0)
        ' The edited product is always the first entry, and its amount is the raw difference
        ' passed in.
        outOfStockProductID(0) = editOrder.iProductID

        ReDim outOfStockAddAmount(0)
        outOfStockAddAmount(0) = addAmount

        Select Case editOrder.iProductSetType

            Case Data_OrderDetail.ProductSetType.BuffetProduct, Data_OrderDetail.ProductSetType.ParentFlexibleProduct


                ' The flexible add type decides which products are checked.
                Select Case GetFlexibleAddProductType(clsVariable, editOrder.iProductID)
                    Case POSManageOrderModule.FlexibleAddProductType.BuffetProduct
                        ' Buffet products are checked on the parent only, so the arrays keep just
                        ' that one entry.
                        If CheckValidAddProductForCountdownStock(clsVariable, editOrder.iProductID, editOrder.iProductSetType _
                                                                   , addAmount, editOrder.iSaleMode, dtCurrentStock, New DataTable, resultText) = False Then
                            'Error check out of stock
                            Return False
                        End If

                    ' This type adds no stock movement. The current-stock table and both arrays
                    ' are cleared so nothing is written back.
                    Case POSManageOrderModule.FlexibleAddProductType.NotAddFlexibleAsCopyOfAddAmount
                        '// Set nothing
                        dtCurrentStock = New DataTable

                        outOfStockProductID = {}
                        outOfStockAddAmount = {}

                        resultText = ""
                        Return True 'complete check

                    Case Else
                        '//Check Out Of Stock for Group of Product
                        For Each orderData As Data_OrderDetail In transDetail.OrderList
                            ' Child rows are the orders whose iOrderLinkID points at the edited
                            ' order.
                            If editOrder.iOrderID = orderData.iOrderLinkID Then
                                ' ReDim Preserve with the old Length grows the array by one
                                ' element, and the new last slot takes the child.
                                ReDim Preserve outOfStockProductID(outOfStockProductID.Length)
                                outOfStockProductID(outOfStockProductID.Length - 1) = orderData.iProductID

                                ReDim Preserve outOfStockAddAmount(outOfStockAddAmount.Length)
                                ' Each child changes in proportion to its share of the parent,
                                ' e.g. parent 2, child 4 and addAmount 1 give 1 × (4 / 2) = 2.
                                outOfStockAddAmount(outOfStockAddAmount.Length - 1) = addAmount * (orderData.fAmount / editOrder.fAmount)

                            End If
                        Next

                        '//Check number stock 
                        If CheckOutOfStockProductForCountDownStockForGroupOfProduct(clsVariable, outOfStockProductID, outOfStockAddAmount, _
                                                                                    dtCurrentStock, resultText) = False Then
                            ' The group check tests the whole list against stock and fails with
                            ' its own message.
                            Return False
                        End If

                End Select


            Case Else
                ' CheckValidAddProductForCountdownStock fills this table with the component
                ' products and their amounts per unit.
                Dim dtCheckChildProduct As New DataTable

                'edit amount now support bar sale too
                If CheckValidAddProductForCountdownStock(clsVariable, editOrder.iProductID, editOrder.iProductSetType, addAmount, editOrder.iSaleMode, dtCurrentStock, dtCheckChildProduct, resultText) = False Then
                    'Error check out of stock
                    Return False
                End If

                For childCnt As Integer = 0 To dtCheckChildProduct.Rows.Count - 1
                    ReDim Preserve outOfStockProductID(outOfStockProductID.Length)
                    outOfStockProductID(outOfStockProductID.Length - 1) = dtCheckChildProduct.Rows(childCnt)("ProductID")

                    ReDim Preserve outOfStockAddAmount(outOfStockAddAmount.Length)
                    ' Each component needs addAmount times its ProductAmount, e.g. 2 × 3 = 6.
                    outOfStockAddAmount(outOfStockAddAmount.Length - 1) = addAmount * dtCheckChildProduct.Rows(childCnt)("ProductAmount")
                Next

        End Select

        'complete
        resultText = ""
        Return True

    End Function

    ''' <summary>
    ''' Decides whether an order belongs to a buffet product. Buffet and parent flexible rows use
    ''' their own product ID, and return rows use the product of the order they link to.
    ''' POSOrderMySQL.IsBuffetProduct gives the final answer. Any other type, or a return row whose
    ''' linked order is missing, gives False without a database call.
    ''' </summary>
    Private Function IsOrderBuffetProduct(ByVal clsVariable As ClassGlobalVariable, ByVal orderData As Data_OrderDetail, _
                                           ByRef transDetail As POSTypeClass.Data_TransactionDetail) As Boolean

        Dim buffetProductID As Integer

        Select Case orderData.iProductSetType
            Case Data_OrderDetail.ProductSetType.BuffetProduct, Data_OrderDetail.ProductSetType.ParentFlexibleProduct
                buffetProductID = orderData.iProductID

            Case Data_OrderDetail.ProductSetType.MustReturnOtherProduct
                ' -1 marks that the linked order was not found.
                buffetProductID = -1
                For Each compareOrderData As Data_OrderDetail In transDetail.OrderList
                    If compareOrderData.iOrderID = orderData.iOrderLinkID Then
                        buffetProductID = compareOrderData.iProductID
                        Exit For
                    End If
                Next

                '// complete
                If buffetProductID = -1 Then
                    Return False
                End If

            Case Else
                Return False
        End Select

        Return POSMySQL.POSOrderMySQL.IsBuffetProduct(clsVariable.POSDBUtil, clsVariable.POSConn, buffetProductID)

    End Function

    ''' <summary>
    ''' แก้ไขรายการ (ห้ามเพิ่มยอด แก้ไขหมายเหตุ)
    ''' </summary>
    ''' <param name="clsVariable"></param>
    ''' <param name="editOrderID">OrderID ของรายการที่ต้องการแก้ไข</param>
    ''' <param name="transDetail">รายการที่แก้ไข</param>
    ''' <param name="isPrintBuffetProductAfterEdit">Flag พิมพ์บัฟเฟ่หลังแก้ไขหรือไม่</param>
    ''' <param name="resultText">หมายเหตุเข้าไป (อาจจะผิดโปรแกรมคำนวณยอดต้องคำนวณใหม่)</param>
    ''' <returns>True คือ สำเร็จ</returns>
    ''' <remarks></remarks>
    Friend Function EditOrderDetail(ByVal clsVariable As ClassGlobalVariable, ByVal editOrderID As Integer, _
    ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef isPrintBuffetProductAfterEdit As Boolean, ByRef resultText As String) As Boolean

        ' Cleared first so every early return reports that no reprint is needed.
        isPrintBuffetProductAfterEdit = False

        ' Computed only for normal-status lines. For cancelled lines it stays False, so no buffet
        ' reprint is requested for them.
        Dim isBuffetProduct As Boolean

        Dim isCanEditOrderDetail As Boolean = False
        Dim isRefreshOrderList As Boolean

        Dim selectOrderData As New Data_OrderDetail()

        For Each selectOrderData In transDetail.OrderList

            If editOrderID = selectOrderData.iOrderID Then

                Select Case selectOrderData.iOrderStatus
                    ' Cancelled lines can always be edited.
                    Case Data_OrderDetail.OrderstatusTypes.Cancel
                        isCanEditOrderDetail = True

                    Case Data_OrderDetail.OrderstatusTypes.Normal

                        isBuffetProduct = IsOrderBuffetProduct(clsVariable, selectOrderData, transDetail)

                        'add another condition if option = 1 allow edit amount and comment
                        If clsUtilData.POSShopProperty("AllowEditPrintedOrder") <> 0 Or clsUtilData.POSComputerProperty("PrintToKitchen") <> 1 Then

                            'ให้แก้ไขได้
                            isCanEditOrderDetail = True


                        Else

                            ' When editing of printed lines is blocked, only buffet lines in a
                            ' buffet-enabled shop may still be edited. Every other line gets the
                            ' "not allowed" message.
                            If clsUtilData.POSShopProperty("HasBuffetFeature") = 0 Then
                                '// Not allow to edit amount
                                resultText = POSLanguageFunction.GetLanguageText(5, 39, "ไม่อนุญาตให้เปลี่ยนแปลงจำนวนสินค้าได้ กรุณาเลือกสินค้าใหม่อีกครั้ง") '"This Order Is Print Already"
                                Return False

                            ElseIf isBuffetProduct = False Then
                                '// Not allow to edit amount
                                resultText = POSLanguageFunction.GetLanguageText(5, 39, "ไม่อนุญาตให้เปลี่ยนแปลงจำนวนสินค้าได้ กรุณาเลือกสินค้าใหม่อีกครั้ง") '"This Order Is Print Already"
                                Return False

                            Else

                                'Allow to edit next step
                                isCanEditOrderDetail = True

                            End If

                        End If

                    ' Other statuses leave the order unchanged and report success.
                    Case Else
                        resultText = ""
                        Return True

                End Select

                '---------------------------------------------------------------------
                Exit For

            End If
        Next

        ' Every matched status either allows editing or returns, so False here means no row had
        ' editOrderID.
        If isCanEditOrderDetail = False Then
            resultText = POSLanguageFunction.GetLanguageText(5, 31, "Order Not Found")
            Return False
        End If

        ' Lines without a product ID are handled by EditOrderDetailForOtherProduct, and its result
        ' is returned directly.
        If selectOrderData.iProductID = 0 Then
            'Flexible Option Not Found

            'refresh order detail Flexible Option Product
            Return EditOrderDetailForOtherProduct(clsVariable, selectOrderData, transDetail, resultText)
            '.=====================================================================

        End If

        Select Case selectOrderData.iProductSetType
            Case Data_OrderDetail.ProductSetType.BuffetProduct, Data_OrderDetail.ProductSetType.ParentFlexibleProduct

            ' Return lines are edited through their linked order. A missing link is an error, and
            ' the message ends with the missing ID.
            Case Data_OrderDetail.ProductSetType.MustReturnOtherProduct
                'Find refund product
                Dim refOrderID As Integer = selectOrderData.iOrderLinkID

                isCanEditOrderDetail = False
                For Each selectOrderData In transDetail.OrderList
                    If selectOrderData.iOrderID = refOrderID Then
                        'เจอ
                        isCanEditOrderDetail = True
                        Exit For
                    End If
                Next

                'เช็คว่าเจอ Order ไหม
                If isCanEditOrderDetail = False Then
                    'ไม่พบ OrderID
                    resultText = POSLanguageFunction.GetLanguageText(5, 32, "ไม่พบ OrderID =") & " " & refOrderID '"ไม่พบ OrderID ="
                    Return False
                End If

            ' Other set types have no detail editing and end as success.
            Case Else
                'ไม่ใช่ Product แบบนี้
                resultText = ""
                Return True
        End Select

        isRefreshOrderList = False
        ' isRefreshOrderList is reset before the call. EditOrderDetailForFlexibleProduct sets it
        ' when the in-memory list must be reloaded.
        If EditOrderDetailForFlexibleProduct(clsVariable, selectOrderData, transDetail, isRefreshOrderList, resultText) = False Then
            Return False
        End If

        ' A buffet reprint is flagged only for buffet lines, when the shop has the buffet feature
        ' and PrintToKitchen is not 0. The flag goes back to the caller through the ByRef
        ' parameter.
        If clsUtilData.POSShopProperty("HasBuffetFeature") <> 0 And isBuffetProduct And clsUtilData.POSComputerProperty("PrintToKitchen") <> 0 Then

            isPrintBuffetProductAfterEdit = True

        Else

            isPrintBuffetProductAfterEdit = False

        End If

        ' The list is reloaded only when the flexible edit asked for it.
        If isRefreshOrderList = True Then
            RefreshTransactionModule.RefreshOrderList(clsVariable, False, True, transDetail)
        End If

        resultText = ""
        Return True

    End Function

#End Region

End Module
