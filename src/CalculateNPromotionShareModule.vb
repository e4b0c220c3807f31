' Adds and removes the bonus products that N promotion and N price discounts put into a bill.
' AddBonusProductIntoDatabase opens the bonus product form. It then writes each chosen row as an
' order, with its unselected components and its discount record, inside one serializable
' transaction, and afterwards sends the new order IDs to the KDS when the sale mode calls for it.
' DeleteBonusProductAndNextReceiptCouponVoucherInTransaction finds a promotion's bonus orders and
' removes product set items, package details, kitchen or KDS history and order detail rows, plus
' next receipt coupon records outside version 5, in one transaction. Both read the shared
' POSShopProperty and POSComputerProperty settings and stamp records with the server's current
' time.
Imports POSTypeClass
Imports POSMySQL.POSControl
Imports FrontUtil.clsUtilData
Imports pRoMiSeUtil.pRoMiSeUtil
Imports pRoMiSeProgramProperty.pRoMiSeProgramProperty


''' <summary>
''' Both members are Friend, so only code in the same assembly can call them; neither keeps
''' module-level state between calls.
''' </summary>
Module CalculateNPromotionShareModule
#Region "Bonus Product function"
    ''' <summary>
    ''' ระบบทำการเพิ่มสินค้าที่เป็น Bonus Product ของ N ราคา ลงในบิล
    ''' </summary>
    ''' <param name="clsVariable">Instance ของ ClassGlobalVariable ที่มี connection กับฐานข้อมูล</param>
    ''' <param name="noBonusProductCanAdd">จำนวน Bonus Product สูงสุดที่ให้เพิ่ม</param>
    ''' <param name="transID">TransactionID</param>
    ''' <param name="transComID">TransactionComID</param>
    ''' <param name="transSaleDate">วันที่ขาย</param>
    ''' <param name="saleMode">Sale mode ของบิล</param>
    ''' <param name="promoID">PromotionID ของ Bonus product</param>
    ''' <param name="dType">DiscountType (NPromotion or NPrice)</param>
    ''' <param name="promoProperty">Property ของส่วนลด</param>
    ''' <param name="tableID">TableID ของบิล</param>
    ''' <param name="isForVersion5">เพิ่มจาก Popup ของ N Promotion version 5</param>
    Friend Function AddBonusProductIntoDatabase(ByVal clsVariable As ClassGlobalVariable, _
                                                ByVal noBonusProductCanAdd As Decimal, _
                                                ByVal transID As Integer, _
                                                ByVal transComID As Integer, _
                                                ByVal transSaleDate As Date, _
                                                ByVal saleMode As Integer, _
                                                ByVal promoID As Integer, _
                                                ByVal dType As DiscountType, _
                                                ByVal promoProperty As String, _
                                                ByVal tableID As Integer, _
                                                ByVal isForVersion5 As Boolean) As Boolean
        'Add new

        'Call form to show product list to bring to another scene
        Dim frmAddBonusProduct As New frmBonusProduct(clsVariable, _
                                                      transID, _
                                                      transComID, _
                                                      transSaleDate, _
                                                      promoID, _
                                                      dType, _
                                                      isForVersion5)
        ' The form header shows the promotion's name, looked up by promoID on the shared
        ' connection outside any transaction.
        frmAddBonusProduct.PromotionHeader = POSDiscountMySQL.GetPromotionName(clsVariable.POSDBUtil, _
                                                                               clsVariable.POSConn, _
                                                                               promoID)

        ' Convert.ToInt32 on a Decimal rounds to the nearest integer and sends halves to the even
        ' neighbour, so a limit of 2.5 becomes 2 and 3.5 becomes 4.
        frmAddBonusProduct.MaximumAmountCanAdd = Convert.ToInt32(noBonusProductCanAdd)

        'Add all product to billing
        frmAddBonusProduct.ShowDialog()

        ' Set for each consumable row from that row's own printer and this computer's
        ' PrintToKitchen setting.
        Dim printerID As Integer

        ' KDS is used only when the shop runs checker system 3 and this computer does not print to
        ' kitchen, and when at least one KDS sale mode row matches this bill's sale mode with
        ' InsertKDSWhenAddOrder set to 1.
        Dim isUseKDS As Boolean = False

        ' VB And does not short-circuit, so both property lookups always run before CBool turns
        ' the comparison result into a Boolean.
        If CBool(POSShopProperty("HasCheckerSystem") = 3 And _
           POSComputerProperty("PrintToKitchen") <> 1) Then

            ' Scans the KDS sale mode table and stops at the first row that matches; rows for
            ' other sale modes are ignored.
            For i As Integer = 0 To POSKDSSaleModeProperty.Rows.Count - 1
                If saleMode = POSKDSSaleModeProperty.Rows(i)("SaleMode") _
                   And POSKDSSaleModeProperty.Rows(i)("InsertKDSWhenAddOrder") = 1 Then
                    'In case of insert KDS
                    isUseKDS = True
                    Exit For
                End If
            Next
        End If

        ' Recomputed from each row's ProductSet at the top of the loop, so it says only whether
        ' the current row gets an order.
        Dim isContainComsumeProduct As Boolean
        ' Once any retail row (ProductSet 3) is seen this stays True, and after a successful
        ' commit it triggers the release of the room and staff held for the bill.
        Dim isContainRetailProduct As Boolean = False

        ' Carries a pending product set link from a -1 row to the next row of set type 1; it is
        ' cleared only when that link is written.
        Dim hasProductSetType2 As Boolean = False


        'Create new order into the bill
        Dim bonusProductRow As AddBonusProduct_Data

        'Get default service charge for bonus product
        Dim defaultServiceCharge As PromotionFormat_Data.DefaultServiceChargeForBonusProduct = _
            PromotionFormat_Data.GetDefaultServiceChargeForBonusProduct(promoProperty)

        ' Only the two Select branches assign this, so for any other interface orderType stays at
        ' 0 when it is passed to AddNewBonusProduct.
        Dim orderType As Integer

        'Decide order type
        Select Case POSCurrentInterface
            ' Printing at the cashier (PrintToKitchen = 1) marks bonus orders as cashier orders,
            ' and any other setting marks them as kitchen orders; both listed interface groups use
            ' the same rule.
            Case ShopType.SytaLio
                If POSComputerProperty("PrintToKitchen") = 1 Then
                    orderType = OrderProcessType.CreateBonusOrder_Cashier
                Else
                    orderType = OrderProcessType.CreateBonusOrder_Kitchen
                End If
            Case ShopType.VelvoRo, ShopType.SolriVel
                If POSComputerProperty("PrintToKitchen") = 1 Then
                    orderType = OrderProcessType.CreateBonusOrder_Cashier
                Else
                    orderType = OrderProcessType.CreateBonusOrder_Kitchen
                End If
        End Select

        Dim modifierID As Integer = PromotionMember.ActivateAddNewBonusProduct

        'Get now to the transaction time
        Dim transactionTime As String = FormatDateTimeForMySQL(POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, _
                                                                                                  clsVariable.POSConn))

        ' Collects each new order ID followed by ", ", and is trimmed before the KDS submit; for
        ' example orders 12 and 15 give "12, 15, ", which becomes "12, 15".
        Dim bonusProductIDList As String = ""

        ' Holds whatever the form put in AddBonusProductList once the dialog closes. With an empty
        ' list the loop does not run, an empty transaction commits and the function returns True.
        Dim bonusProductList As List(Of AddBonusProduct_Data) = frmAddBonusProduct.AddBonusProductList

        Dim orderID As Integer

        Dim newTrans As MySql.Data.MySqlClient.MySqlTransaction
        ' All orders, component rows and set links for the bonus rows are written in this one
        ' serializable transaction, so a failure on any row rolls back every earlier row.
        newTrans = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
        Try
            For j As Integer = 0 To bonusProductList.Count - 1

                bonusProductRow = bonusProductList.Item(j)

                ' Only ProductSet 0 and 1 get an order. A product set component (-1) only marks
                ' that the next set row takes the set link, and a retail row (3) that the room and
                ' staff held for the sale are let go at the end; any other row is skipped, with no
                ' order ID, no unselected components and no discount record.
                Select Case bonusProductRow.ProductSet
                    Case 0, 1
                        isContainComsumeProduct = True
                    Case -1
                        hasProductSetType2 = True
                        isContainComsumeProduct = False
                    Case 3
                        isContainRetailProduct = True
                        isContainComsumeProduct = False
                    Case Else
                        isContainComsumeProduct = False
                End Select

                If isContainComsumeProduct Then

                    ' The promotion property chooses the service charge. AsSetInProduct lets the
                    ' sale mode decide from the product's own flag, and the other two modes force
                    ' 1 or 0 whatever the product says.
                    Select Case defaultServiceCharge
                        Case PromotionFormat_Data.DefaultServiceChargeForBonusProduct.AsSetInProduct
                            bonusProductRow.HasServiceCharge = SaleModeHasServiceCharge(saleMode, bonusProductRow.HasServiceCharge)
                        Case PromotionFormat_Data.DefaultServiceChargeForBonusProduct.AlwaysCalculateServiceCharge
                            bonusProductRow.HasServiceCharge = 1
                        Case PromotionFormat_Data.DefaultServiceChargeForBonusProduct.AlwaysNotCalculateServiceCharge
                            bonusProductRow.HasServiceCharge = 0
                    End Select

                    ' The printer ID is passed through GetPrintStatus together with this
                    ' computer's PrintToKitchen setting, and the result is stored on the order.
                    printerID = GetPrintStatus(bonusProductRow.PrinterID, _
                                               POSComputerProperty("PrintToKitchen"))

                    'Create order to bill and create in childBill
                    orderID = POSDBSQLFront.POSManageTransaction.GetNewOrderID(clsVariable.POSDBUtil, clsVariable.POSConn, newTrans, transID, transComID)

                    If isUseKDS Then

                        ' When KDS is used, the ID comes from the larger of the order table's next
                        ' ID and the KDS detail table's next ID. For example, 12 from orders and
                        ' 15 from KDS gives 15, so the new ID is not below either table's next
                        ' value.
                        Dim KDSOrderID As Integer = POSOrderMySQL.GetNewOrderIDFromKDSOrderProcessDetail(clsVariable.POSDBUtil, clsVariable.POSConn, newTrans, transID, transComID)
                        If KDSOrderID > orderID Then orderID = KDSOrderID

                    End If

                    ' Every consumable row's order ID is recorded here, even when the set type
                    ' below writes no order row.
                    bonusProductIDList &= orderID & ", "

                    Select Case bonusProductRow.ProductSet

                        ' Set types 0 and 1 make the same AddNewBonusProduct call and pass
                        ' ProductSet through, so only type 1 goes on to the set link step.
                        Case 0

                            POSDiscountMySQL.AddNewBonusProduct(clsVariable.POSDBUtil, _
                                               clsVariable.POSConn, _
                                               newTrans, _
                                               orderID, _
                                               transID, _
                                               transComID, _
                                               saleMode, _
                                               bonusProductRow.ProductID, _
                                               bonusProductRow.ProductAmount, _
                                               bonusProductRow.ProductRetailPrice, _
                                               bonusProductRow.ProductPrice, _
                                               bonusProductRow.VATType, _
                                               promoID, _
                                               bonusProductRow.ProductSet, _
                                               orderType, _
                                               bonusProductRow.HasServiceCharge, _
                                               printerID, _
                                               POSStaffData.iStaffID, _
                                               POSComputerID, _
                                               transactionTime, _
                                               POSShopID)

                        Case 1

                            POSDiscountMySQL.AddNewBonusProduct(clsVariable.POSDBUtil, _
                                              clsVariable.POSConn, _
                                              newTrans, _
                                              orderID, _
                                              transID, _
                                              transComID, _
                                              saleMode, _
                                              bonusProductRow.ProductID, _
                                              bonusProductRow.ProductAmount, _
                                              bonusProductRow.ProductRetailPrice, _
                                              bonusProductRow.ProductPrice, _
                                              bonusProductRow.VATType, _
                                              promoID, _
                                              bonusProductRow.ProductSet, _
                                              orderType, _
                                              bonusProductRow.HasServiceCharge, _
                                              printerID, _
                                              POSStaffData.iStaffID, _
                                              POSComputerID, _
                                              transactionTime, _
                                              POSShopID)

                            ' A -1 row seen earlier in the list is linked to this type 1 order.
                            ' Clearing the flag afterwards means each -1 marker links only the
                            ' first type 1 row that follows it.
                            If hasProductSetType2 = True Then
                                POSOrderMySQL.SetOrderLinkInProductSetLink(clsVariable.POSDBUtil _
                                                             , clsVariable.POSConn _
                                                             , newTrans _
                                                             , orderID _
                                                             , transID _
                                                             , transComID)

                                hasProductSetType2 = False
                            End If

                        Case -1
                            hasProductSetType2 = True

                        Case 3
                            isContainRetailProduct = True

                        Case 4
                            'do nothing
                    End Select

                    ' The form's AddUnSelectComponent is indexed by the same j as
                    ' AddBonusProductList, so the two lists must stay in step row for row. Each
                    ' component row needs MaterialID, MaterialAmount and DataType columns that
                    ' convert to Int, Double and Int.
                    For k As Integer = 0 To frmAddBonusProduct.AddUnSelectComponent(j).Rows.Count - 1

                        POSOrderMySQL.InsertUnSelectComponent(clsVariable.POSDBUtil, _
                                                clsVariable.POSConn, _
                                                newTrans, _
                                                orderID, _
                                                transID, _
                                                transComID, _
                                                transSaleDate, _
                                                saleMode, _
                                                CInt(frmAddBonusProduct.AddUnSelectComponent(j).Rows(k)("MaterialID")), _
                                                CDbl(frmAddBonusProduct.AddUnSelectComponent(j).Rows(k)("MaterialAmount")), _
                                                CInt(frmAddBonusProduct.AddUnSelectComponent(j).Rows(k)("DataType")))
                    Next

                    ' The discount recorded is the price reduction times the amount, with the net
                    ' price times the amount beside it. For example, retail 120, price 20 and
                    ' amount 3 record a discount of 300 and a net of 60.
                    POSDiscountMySQL.InsertNPriceDiscountInOrderPromotionDetailFront(clsVariable.POSDBUtil, _
                                                                                     clsVariable.POSConn, _
                                                                                     transID, _
                                                                                     transComID, _
                                                                                     orderID, _
                                                                                     promoID, _
                                                                                     (bonusProductRow.ProductRetailPrice - bonusProductRow.ProductPrice) * bonusProductRow.ProductAmount, _
                                                                                     bonusProductRow.ProductPrice * bonusProductRow.ProductAmount)


                End If


            Next

            ' The commit happens only after every row has been written, and KDS submission waits
            ' until after it, so the KDS sees only orders that are stored.
            newTrans.Commit()

        Catch ex As Exception
            ' Shows the error message, rolls back every row written so far, releases the temporary
            ' room and staff hold whatever product types were in the list, and returns False.
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(ex.Message, "ผิดพลาด", MessageBoxIcon.Error)
            'Pop information here
            newTrans.Rollback()

            POSBitSlot.BitSlotControl.DeleteRoomStaffUseTemp(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID)
            frmAddBonusProduct.Dispose()
            Return False
        End Try

        ' The form is disposed only after the loop, because the loop reads its lists until then.
        frmAddBonusProduct.Dispose()

        'Submit the new orders to KDS
        If isUseKDS And bonusProductIDList <> "" Then

            ' Mid with length Len - 2 drops the final ", " so the KDS receives a plain
            ' comma-separated list.
            bonusProductIDList = Mid(bonusProductIDList, 1, Len(bonusProductIDList) - 2)
            Dim strErr As String = ""

            ' When the KDS submit fails the function returns False, but the bonus orders are
            ' already committed. The retail cleanup below is then not reached, and the message in
            ' strErr is not shown here.
            If Not clsVariable.clsPrintJobOrder.SubmitOrderToKDSProcessAfterAddNewOrder(transID, _
                                                                                        transComID, _
                                                                                        bonusProductIDList, _
                                                                                        saleMode, _
                                                                                        tableID, _
                                                                                        POSStaffData.iStaffID, _
                                                                                        POSStaffData.szStaffCode, _
                                                                                        POSStaffData.szStaffFirstName, _
                                                                                        POSStaffData.szStaffLastName, _
                                                                                        transSaleDate, _
                                                                                        POSComputerID, _
                                                                                        False, _
                                                                                        strErr) Then

                Return False
            End If

        End If

        ' On success the room and staff hold is released only when a retail row was in the list;
        ' otherwise it stays in place.
        If isContainRetailProduct Then
            POSBitSlot.BitSlotControl.DeleteRoomStaffUseTemp(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID)
        End If

        Return True
    End Function

#End Region


#Region "Delete Bonus Product and Next Receipt N Promotion And N Price"
    ''' <summary>
    ''' ระบบทำการลบข้อมูล Bonus product ใน transaction และ Next receipt ของ N promotion และ N price ออกจาก Transaction
    ''' </summary>
    ''' <param name="clsVariable">Instance ของ ClassGlobalVariable ที่มี connection กับฐานข้อมูล</param>
    ''' <param name="promoID">ID ของ Promotion</param>
    ''' <param name="promoAmountType">Type ของเงินส่วนลดที่ User ต้องการลบ (N pro หรือ N price)</param>
    ''' <param name="transID">TransactionID</param>
    ''' <param name="transComID">TransactionComputerID</param>
    ''' <param name="transSaleDate">วันที่ขายสินค้า</param>
    Friend Sub DeleteBonusProductAndNextReceiptCouponVoucherInTransaction(ByVal clsVariable As ClassGlobalVariable, _
                                                                          ByVal promoID As Integer, _
                                                                          ByVal promoAmountType As Integer, _
                                                                          ByVal transID As Integer, _
                                                                          ByVal transComID As Integer, _
                                                                          ByVal transSaleDate As Date)
        ' isForV5 decides whether bonus orders are looked up at all, and promoIDList is the set of
        ' promotion IDs used for both the bonus lookup and the coupon deletion.
        Dim isForV5 As Boolean
        Dim promoIDList As String

        ' Under N Promotion version 5 only the given promotion is searched, whatever
        ' promoAmountType says.
        If clsVariable.isUseNPromotionVersion5 = True Then
            promoIDList = promoID
            isForV5 = True

        Else

            Select Case promoAmountType

                Case PromotionUseAmountType.NPriceByPayment

                    'Delete Bonus product with N Price condition 
                    'First look up some record in the replica promotion ID

                    'Get a list of Promotion ID that has same promotion ID
                    Dim nPriceRecord As DataTable = POSDiscountMySQL.GetNPromotionLevel(clsVariable.POSDBUtil, _
                                                                                        clsVariable.POSConn, _
                                                                                        promoID)
                    ' For N price by payment the list holds every PriceGroupID returned for the
                    ' promotion, followed by the promotion itself. For example, rows 7 and 9 with
                    ' promoID 5 give "7, 9, 5"; with no rows the list is just "5".
                    promoIDList = ""

                    For j As Integer = 0 To nPriceRecord.Rows.Count - 1


                        promoIDList &= nPriceRecord.Rows(j)("PriceGroupID") & ", "

                    Next

                    promoIDList = promoIDList & promoID

                    isForV5 = True

                Case PromotionUseAmountType.NPromotionByPayment
                    promoIDList = promoID
                    isForV5 = True

                ' Other amount types skip the bonus lookup, so outside version 5 only the next
                ' receipt coupon records for this promotion are deleted.
                Case Else
                    promoIDList = promoID
                    isForV5 = False
            End Select
        End If

        'Get promotion list that have condition type equal N price condition type
        'in byPayment only from current N price promotion ID only

        Dim allBonusProductID As String = "" '(Type 3, Group 4)
        ' Both arrays start empty and grow by one slot per matching row through ReDim Preserve, so
        ' their lengths equal the number of rows of each set type.
        Dim packageDetailID() As Integer = {} '(Type 3, Group 1)

        Dim consumeProductID() As Integer = {} '(Type 3, Group 2)


        If isForV5 Then

            'Bonus product
            Dim allBonusProduct As DataTable = POSDiscountMySQL.GetOrderIDOfBonusOrderInTransaction(clsVariable.POSDBUtil _
                                                                , clsVariable.POSConn _
                                                                , transID _
                                                                , transComID _
                                                                , promoIDList)

            ' Every returned order goes into the comma list for kitchen history and order detail
            ' deletion; set type 1 and set type 4 orders are also kept in the arrays for their own
            ' deletion steps.
            For k As Integer = 0 To allBonusProduct.Rows.Count - 1

                allBonusProductID &= allBonusProduct.Rows(k)("OrderDetailID") & ", "

                Select Case allBonusProduct.Rows(k)("ProductSetType")
                    Case 1
                        'Keep package Product ID
                        ReDim Preserve consumeProductID(consumeProductID.Length)
                        consumeProductID(consumeProductID.Length - 1) = CInt(allBonusProduct.Rows(k)("OrderDetailID"))

                    Case 4
                        'Package component ID
                        ReDim Preserve packageDetailID(packageDetailID.Length)
                        packageDetailID(packageDetailID.Length - 1) = CInt(allBonusProduct.Rows(k)("OrderDetailID"))

                End Select

            Next

            ' The trailing ", " is removed only when at least one order was found, so an empty
            ' list stays "" for the checks below.
            If allBonusProductID <> "" Then
                allBonusProductID = Mid(allBonusProductID, 1, Len(allBonusProductID) - 2)
            End If

        End If

        ' In version 5 this exits when the bill has no bonus orders. Outside version 5 it goes on,
        ' so the next-receipt coupons are still deleted.
        If allBonusProductID = "" And clsVariable.isUseNPromotionVersion5 Then Exit Sub

        Dim deleteKDSMode As Integer
        Dim deleTransaction As MySql.Data.MySqlClient.MySqlTransaction

        ' Shop option 2 makes removed bonus orders count as returned to the kitchen, and any other
        ' value counts them as voided; the mode is used only by the kitchen or KDS history step.
        If POSShopProperty("VoidBillProduceProductOption") = 2 Then
            deleteKDSMode = OrderProcessType.RemoveReturnKitchenPromotionProduct
        Else
            deleteKDSMode = OrderProcessType.RemoveVoidKitchenPromotionProduct
        End If


        'Then Delete all product in order detail
        '1. Delete product
        'A. Delete package component
        '2. Delete or return Kitchen history
        '3. Delete all store transition ( default deleting )

        Dim modifiedDate As String = FormatDateTimeForMySQL(POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))

        ' The deletes run in a fixed order inside one serializable transaction: set type 1 product
        ' set items, then package details, then kitchen or KDS history, then order detail rows,
        ' then coupons. A failure at any step undoes them all.
        deleTransaction = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
        Try

            ' Receives the shop's spa staff queue and checker settings along with the range values
            ' noRangeInHour and noMinuteInRange, which are passed through unchanged.
            If consumeProductID.Length > 0 Then

                'Delete product in product set
                POSOrderMySQL.DeleteProductInProductSet(clsVariable.POSDBUtil _
                                    , clsVariable.POSConn _
                                    , deleTransaction _
                                    , consumeProductID _
                                    , transID _
                                    , transComID _
                                    , transSaleDate _
                                    , POSShopProperty("OrderSpaStaffByQueue") _
                                    , noRangeInHour _
                                    , noMinuteInRange _
                                    , POSShopProperty("HasCheckerSystem") _
                                    , POSShopID _
                                    , POSStaffData.iStaffID _
                                    , modifiedDate)

            End If

            If packageDetailID.Length > 0 Then

                ' Package details are deleted one order ID at a time, while the product set step
                ' above takes the whole array in a single call.
                For m As Integer = 0 To packageDetailID.Length - 1

                    POSPackageMySQL.DeletePackageDetail(clsVariable.POSDBUtil _
                                        , clsVariable.POSConn _
                                        , deleTransaction _
                                        , transID _
                                        , transComID _
                                        , packageDetailID(m) _
                                        , transSaleDate _
                                        , POSShopProperty("OrderSpaStaffByQueue") _
                                        , noRangeInHour _
                                        , noMinuteInRange _
                                        , POSStaffData.iStaffID _
                                        , modifiedDate)

                Next

            End If

            If allBonusProductID <> "" Then
                'Delete or return Kitchen history
                Select Case POSShopProperty("HasCheckerSystem")

                    ' Checker systems 1 and 2 clear the order process history and system 3 clears
                    ' the KDS detail. Any other value skips history, but the order detail rows
                    ' below are still deleted.
                    Case 1, 2

                        POSOrderMySQL.DeleteGroupOfOrderProcessDetail(clsVariable.POSDBUtil, clsVariable.POSConn _
                        , deleTransaction, POSShopID, allBonusProductID, transID, transComID, deleteKDSMode, POSStaffData.iStaffID, modifiedDate)
                    Case 3

                        POSOrderProcessSQL.POSOrderProcessSQL.KDS_DeleteKDSOrderProcessDetail(clsVariable.POSDBUtil, clsVariable.POSConn _
                        , deleTransaction, transID, transComID, allBonusProductID, False, deleteKDSMode, POSStaffData.iStaffID, modifiedDate)

                End Select

                'Delete product in order detail
                POSOrderMySQL.DeleteOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, deleTransaction, allBonusProductID, transID, transComID)
            End If


            ' Coupons are deleted for every ID in promoIDList, so for N price by payment this
            ' covers the price groups too.
            If Not clsVariable.isUseNPromotionVersion5 Then
                POSDiscountMySQL.DeleteNextReceiptCouponVoucherDetail(clsVariable.POSDBUtil, clsVariable.POSConn _
                    , deleTransaction, transID, transComID, promoIDList)
            End If

            deleTransaction.Commit()

        Catch ex As Exception
            ' The sub returns nothing, so a failure is reported only through this dialog, which
            ' shows the full exception text after the rollback.
            deleTransaction.Rollback()
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(ex.ToString, "Error When Delete Bonus Product In Transaction", MessageBoxIcon.Error)
        End Try

    End Sub


#End Region

End Module
