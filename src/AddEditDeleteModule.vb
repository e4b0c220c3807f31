' Adds a product to an open transaction, either by raising the quantity of a matching order line
' or by inserting a new order line, and applies the same change to the database and to
' transDetail.OrderList. AddNormalProduct first settles whether merging is allowed at all: KDS
' sale-mode rules, prepaid and e-voucher products, and the add-amount setting all count. If it is
' allowed, the method searches OrderList for a line to merge into. Database writes run in
' serializable MySQL transactions that are retried up to three times. Product-set components are
' scaled or inserted along with their parent, and a prepaid top-up follows a new insert. When
' isCalculateSummary is set, the transaction summary and the customer display are refreshed
' afterwards.
Imports pRoMiSe.Library.UtilCB
Imports POSTypeClass.TypeClass
Imports MySql.Data.MySqlClient
Imports POSTypeClass
Imports pRoMiSe.Library.FormColor
Partial Module AddEditDeleteModule

#Region "Add Order Function"
    ''' <summary>
    ''' Returns True when the amount was merged into an existing line or a new line was inserted,
    ''' and also in the early-exit cases below. Returns False when the amount is invalid, the price
    ''' dialog is cancelled, the database keeps failing or the KDS submit fails; resultText then
    ''' holds the message, or stays empty for a cancel. transDetail is ByRef and its OrderList and
    ''' TransactionSummary are changed in place, so callers see the new state directly.
    ''' alwaysAddNewOrder and selAmount are ByVal, so changing them inside the method does not
    ''' affect the caller.
    ''' </summary>
    Friend Function AddNormalProduct(ByVal clsVariable As ClassGlobalVariable, ByVal currentSplitNo As Integer, ByVal selSeatID As Integer, ByVal selGroupNo As Integer, ByVal selSaleMode As Integer, _
                                     ByVal selProductID As Integer, ByVal selProductCode As String, ByVal selProductName As String, ByVal selProductNameForDisplayDevice As String, _
                                     ByVal selVATType As Integer, ByVal selAmount As Decimal, _
                                     ByVal selProductSet As Integer, ByVal selProductHasServiceCharge As Integer, ByVal selPrinterID As Integer, ByVal totalPriceRoundingType As Integer, _
                                     ByVal isCalculateSummary As Boolean, ByVal alwaysAddNewOrder As Boolean, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean

        resultText = "" 'Must reset resultText First to prevent return from Add Additional with resultText <> ""

        ' Logging happens only when POSSaveToLogFile is on. The same guard marks each later stage,
        ' which lets a log show how far an add got before it failed.
        If FrontUtil.clsUtilData.POSSaveToLogFile = True Then FrontUtil.clsUtilData.WriteDataToLogFile("Add New Product : Start Add Normal Product.", "")
        '--------------AddAmount--------------

        'For Insert Additional Message
        Dim haSAdditionalMessageForSubmitProduct As Boolean = False
        ' The KDS insert-on-add rule is checked only when HasCheckerSystem is 3 and this computer
        ' is not a KDS computer.
        If (FrontUtil.clsUtilData.POSShopProperty("HasCheckerSystem") = 3 And FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") <> ComputerRoleMode.KDS) Then
            'Only this condition of KDS Mode will be use checker
            For i As Integer = 0 To FrontUtil.clsUtilData.POSKDSSaleModeProperty.Rows.Count - 1
                ' The lookup uses the transaction's SaleMode, not selSaleMode. A matching row with
                ' InsertKDSWhenAddOrder = 1 forces a new line and flags the new order IDs for
                ' submission to the KDS at the end of the insert path. The merge path never reads
                ' that flag.
                If transDetail.SaleMode = FrontUtil.clsUtilData.POSKDSSaleModeProperty.Rows(i).Item("SaleMode") And FrontUtil.clsUtilData.POSKDSSaleModeProperty.Rows(i).Item("InsertKDSWhenAddOrder") = 1 Then
                    alwaysAddNewOrder = True
                    haSAdditionalMessageForSubmitProduct = True
                    Exit For
                End If
            Next
        End If

        'AddKDSCodeWhenAddProduct
        Dim szGroupName As String = ""
        ' szGroupName and szGroupNoShortName are read only when the new line is added to OrderList
        ' near the end of the insert path. The merge path does not use them.
        Dim szGroupNoShortName As String = ""
        CheckAndSetOrderGroupNoWhenAddOrder(clsVariable, selGroupNo, szGroupName, szGroupNoShortName)

        'Check For Countdown Stock And Out Of Stock
        '-------------------------------------------------------
        Dim hasCountdownStock As Boolean = False
        Dim dtProductOnNormalCodeAndMainCode As DataTable = New DataTable
        Dim tbProductHasBarcode As DataTable = New DataTable
        If hasCountdownStock = True Then
            If CheckValidAddProductForCountdownStock(clsVariable, selProductID, selProductSet, selAmount, selSaleMode, dtProductOnNormalCodeAndMainCode, tbProductHasBarcode, resultText) = False Then
                Return False
            End If
        End If
        '-------------------------------------------------------

        Dim dtPrepaidSetting As DataTable
        ' The prepaid setting is looked up only when the prepaid card or the Value Design cash
        ' card feature is on. Otherwise an empty table is used, so every later Rows.Count check
        ' treats the product as not prepaid.
        If FrontUtil.clsUtilData.POSHasPrepaidCardFeature = True Or _
            FrontUtil.clsUtilData.POSLink2OtherSystem.HasValueDesignCashCardFeature = True Then
            'Get Data for TopUp Prepaid Card
            dtPrepaidSetting = POSOrderMySQL.GetPrepaidProductDetail(clsVariable.POSDBUtil, clsVariable.POSConn, selProductID)
        Else
            dtPrepaidSetting = New DataTable
        End If

        ' Any row in the prepaid setting means the product always gets its own order line. Each
        ' line then keeps its own top-up, done after the insert below.
        If dtPrepaidSetting.Rows.Count <> 0 Then
            'Do not Update Qty in Existing Prepaid Product
            alwaysAddNewOrder = True
        End If

        Dim isEVoucherProduct As Boolean = False
        ' isEVoucherProduct changes both paths: the merge path asks the dialog for the new total,
        ' and the insert path asks it for the amount.
        If FrontUtil.clsUtilData.POSEVoucherSetting.HasEVoucherFeature = True Then
            isEVoucherProduct = POSDBSQLFront.POSManageTransaction.IsEVoucherProduct(clsVariable.POSDBUtil, clsVariable.POSConn, selProductID)
        End If

        Dim iTotalPriceRoundingType As POSTypeClass.RoundType
        ' The integer rounding setting is converted once. The same RoundType is then used for
        ' every fTotalPrice computed in this method.
        iTotalPriceRoundingType = FrontUtil.clsUtilData.SetRoundingTypeVariable(totalPriceRoundingType)

        Dim haSAlreadyAdd As Boolean = False
        Dim orderIndexForUpdateQty As Integer = -1
        Dim hasAddAmountOrderForSameProductAndOpenDifferentLine As Boolean

        ' Only the SeparateLineAllProduct setting leaves the flag False. That is the only case in
        ' which the search for an existing line at the next step runs; every other setting always
        ' inserts a new line.
        Select Case FrontUtil.clsUtilData.POSAmountWhenAddOrderType
            Case FrontUtil.clsUtilData.AddAmountOrderType.SeparateLineAllProduct
                hasAddAmountOrderForSameProductAndOpenDifferentLine = False
            Case Else
                hasAddAmountOrderForSameProductAndOpenDifferentLine = True
        End Select

        Dim orderDetail As New Data_OrderDetail
        ' The search stops at the first line that passes every check. Its index is kept in
        ' orderIndexForUpdateQty, and -1 means no line was chosen.
        If hasAddAmountOrderForSameProductAndOpenDifferentLine = False And alwaysAddNewOrder = False Then
            For i As Integer = 0 To transDetail.OrderList.Count - 1
                orderDetail = transDetail.OrderList.Item(i)
                ' A candidate line must have a positive amount and a status other than 3 or 5. It
                ' must also match the product, split, seat, group and sale mode, and its
                ' product-set type must be 0 or 1.
                If orderDetail.fAmount > 0 _
                    And orderDetail.iOrderStatus <> 3 _
                    And orderDetail.iOrderStatus <> 5 _
                    And orderDetail.iProductID = selProductID _
                    And orderDetail.iSplitNo = currentSplitNo _
                    And orderDetail.iSeatID = selSeatID _
                    And orderDetail.iGroupNo = selGroupNo _
                    And orderDetail.iSaleMode = selSaleMode _
                    And (orderDetail.iProductSetType = 0 Or orderDetail.iProductSetType = 1) Then

                    Dim canUpdateQuantityOBOrder As Boolean = False

                    If canUpdateQuantityOBOrder = True Then
                        If (FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") = ComputerRoleMode.Both And Not (FrontUtil.clsUtilData.POSCurrentInterface = ShopType.ServingFood)) _
                            Or (FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") <> ComputerRoleMode.KDS And (FrontUtil.clsUtilData.POSCurrentInterface = ShopType.ServingFood)) Then
                            haSAlreadyAdd = True
                            orderIndexForUpdateQty = i
                            Exit For
                        End If
                        Select Case FrontUtil.clsUtilData.POSCurrentInterface
                            Case ShopType.ServingFood
                                If orderDetail.iOrderStatus = 2 And FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") = ComputerRoleMode.KDS _
                                    Or FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") <> ComputerRoleMode.KDS Then
                                    haSAlreadyAdd = True
                                    orderIndexForUpdateQty = i
                                End If
                            Case ShopType.FoodCenter, ShopType.Hotel
                                'Food Center Can Add Multiple Product to Existing OrderLine
                                If orderDetail.iOrderStatus = 2 And FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") = ComputerRoleMode.KDS _
                                    Or FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") = ComputerRoleMode.Both Then
                                    haSAlreadyAdd = True
                                    orderIndexForUpdateQty = i
                                End If
                        End Select
                        If haSAlreadyAdd = True Then
                            If POSOrderMySQL.HasOrderComment(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, orderDetail.iOrderID) = True Then
                                haSAlreadyAdd = False
                                orderIndexForUpdateQty = -1
                                Exit For
                            End If
                        End If
                        If haSAlreadyAdd = True Then
                            Exit For
                        End If
                    Else
                        ' A computer that is not a KDS computer merges into any matching line.
                        If FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") <> ComputerRoleMode.KDS Then
                            'Only Server can Add Multiple Product to existing block before place order
                            haSAlreadyAdd = True
                            orderIndexForUpdateQty = i
                        ElseIf orderDetail.iOrderStatus = 2 And FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") = ComputerRoleMode.KDS _
                            Or FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") <> ComputerRoleMode.KDS Then
                            haSAlreadyAdd = True
                            orderIndexForUpdateQty = i
                        ElseIf selPrinterID = -1 And _
                               FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") = ComputerRoleMode.KDS And _
                               FrontUtil.clsUtilData.POSAutoSubmitOrderForNotPrintProduct = True Then
                            'KDS Can Update AddAmount If the orderline is KDS Or Not print is turn on
                            haSAlreadyAdd = True
                            orderIndexForUpdateQty = i
                        End If
                        ' A line with a comment is never merged, whether the comment is in memory
                        ' or in the database. The loop does not exit in that case, so the search
                        ' goes on to the next matching line.
                        If haSAlreadyAdd = True Then
                            If orderDetail.szOrderComment <> "" Then
                                haSAlreadyAdd = False
                                orderIndexForUpdateQty = -1
                            ElseIf POSOrderMySQL.HasOrderComment(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, orderDetail.iOrderID) = True Then
                                haSAlreadyAdd = False
                                orderIndexForUpdateQty = -1
                            End If
                        End If
                        If haSAlreadyAdd = True Then
                            Exit For
                        End If
                    End If
                End If
            Next
        End If

        ' Merge path. From here on, orderDetail is the chosen line, or is set to it just below for
        ' an e-voucher.
        If haSAlreadyAdd = True Then
            If isEVoucherProduct = True Then
                'Add E-Voucher Coupon And Qty
                orderDetail = transDetail.OrderList.Item(orderIndexForUpdateQty)

                Dim insertForm As New frmAddEVoucherNumber(clsVariable, transDetail, orderDetail.iOrderID, selProductID, selProductName, orderDetail.fPricePerUnit)
                insertForm.ShowDialog()
                Dim addAmount As Decimal = insertForm.VoucherAddAmount
                ' The dialog returns the new total voucher count, so selAmount becomes the
                ' difference. For example, a total of 5 on a line holding 3 gives 2. A total equal
                ' to or below the current amount gives zero or less, which sends the update loop
                ' to its delete branch.
                selAmount = addAmount - orderDetail.fAmount
            End If

            Dim isUpdateAmountCompleted As Boolean = False
            Dim retryCount As Integer = 0
            Dim newAmount As Decimal
            ' countPromotionProductSet is declared outside the loop and keeps the ratio of the
            ' last component scaled. It is passed to the display device later.
            Dim countPromotionProductSet As Decimal

            If FrontUtil.clsUtilData.POSSaveToLogFile = True Then
                FrontUtil.clsUtilData.WriteDataToLogFile("Add New Product : Update Amount Into OrderDetail.", "")
            End If

            '-----------------'      FindDateForSavingIntoDB
            Dim currentDateTime As Date = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
            ' Server time, not local time, is formatted for MySQL timestamps. It is read once,
            ' before the retry loop, so every attempt uses the same value.
            Dim dateNow As String = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(currentDateTime)

            '------------------------------------------

            Dim MySqlTran As MySqlTransaction
            ' Each attempt opens a new serializable transaction. A failure rolls back, logs, and
            ' tries again, and the third failure returns False.
            While isUpdateAmountCompleted = False
                MySqlTran = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
                Try

                    If selAmount > 0 Then
                        ' newAmount is the line's total after the add. For example, a line at 3
                        ' plus selAmount 2 gives 5, which is written as the line's absolute
                        ' amount.
                        newAmount = orderDetail.fAmount + selAmount

                        'Normal UpdateOrder Amount
                        POSOrderMySQL.UpdateOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, MySqlTran, orderDetail.iOrderID, transDetail.TransactionID, _
                                                       transDetail.ComputerID, newAmount, orderDetail.szOrderComment)

                        ' The price-calculation temp row is given deltas, not totals. Adding 2 at
                        ' a unit price of 50 passes amount 2, price 100, and the retail price
                        ' times 2.
                        POSDiscountMySQL.UpdatePriceAndAmountInOrderDetailPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, MySqlTran, _
                                        orderDetail.iOrderID, transDetail.TransactionID, transDetail.ComputerID, selAmount, selAmount * orderDetail.fPricePerUnit, selAmount * orderDetail.fRetailPricePerUnit)

                        ' For a product set whose components are stored as order lines, each
                        ' component linked to this parent is scaled to keep its ratio to the
                        ' parent amount.
                        If selProductSet = 1 And FrontUtil.clsUtilData.POSAddProductInProductSetInOrder = True Then
                            'Find Product in Product Set in Order and Update Qty
                            'Find out each Product in productSet and update Amount base on Product1Amount(Sign) * ProductSet Amount
                            Dim dtProductInProductSet As DataTable = POSOrderMySQL.GetOrderProductSetLinkFromOrderLink(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                       MySqlTran, orderDetail.iOrderID, transDetail.TransactionID, transDetail.ComputerID, True, FrontUtil.clsUtilData.dtOrderProductSetLinkField)

                            ' Components are found in memory by iOrderLinkID equal to the parent's
                            ' order ID. The table loaded above supplies only their commission
                            ' values.
                            For j As Integer = 0 To transDetail.OrderList.Count - 1
                                Dim orderData As Data_OrderDetail = transDetail.OrderList.Item(j)
                                If orderData.iOrderLinkID = orderDetail.iOrderID Then
                                    If orderDetail.fAmount <> 0 Then
                                        ' The ratio is taken from the old parent amount. A
                                        ' component at 2 under a parent at 1 gives 2; with
                                        ' newAmount 4 the component becomes 8 and its temp row
                                        ' grows by 2 × selAmount. A parent amount of 0 would
                                        ' divide by zero, so the component amount itself is used
                                        ' instead.
                                        countPromotionProductSet = orderData.fAmount / orderDetail.fAmount
                                    Else               'Case Amount =0
                                        countPromotionProductSet = orderData.fAmount
                                    End If

                                    POSOrderMySQL.UpdateOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, MySqlTran, orderData.iOrderID, transDetail.TransactionID, _
                                                                   transDetail.ComputerID, countPromotionProductSet * newAmount, orderData.szOrderComment)

                                    POSDiscountMySQL.UpdatePriceAndAmountInOrderDetailPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, MySqlTran, _
                                                   orderData.iOrderID, transDetail.TransactionID, transDetail.ComputerID, countPromotionProductSet * selAmount, countPromotionProductSet * selAmount * orderData.fPricePerUnit, countPromotionProductSet * selAmount * orderData.fRetailPricePerUnit)

                                    'UpdateProductCommission
                                    Dim dtRowProduct1 As DataRow() = dtProductInProductSet.Select("OrderDetailID = " & orderData.iOrderID)
                                    If dtRowProduct1.Length <> 0 Then
                                        'Find Commission From ProductSetLink and multiply with AddAmount
                                        dtRowProduct1(0)("CommissionPrice") = ((countPromotionProductSet * newAmount) * dtRowProduct1(0)("CommissionPrice")) / orderData.fAmount
                                        dtRowProduct1(0)("CommissionPriceVAT") = ((countPromotionProductSet * newAmount) * dtRowProduct1(0)("CommissionPriceVAT")) / orderData.fAmount

                                        POSOrderMySQL.UpdateCommissionInProductSetLink(clsVariable.POSDBUtil, clsVariable.POSConn, MySqlTran, _
                                                                                      orderData.iOrderID, transDetail.TransactionID, transDetail.ComputerID, dtRowProduct1(0)("CommissionPrice"), dtRowProduct1(0)("CommissionPriceVAT"))
                                    End If

                                    'Update Amount and Price For OrderList Datatable
                                    orderData.fAmount = countPromotionProductSet * newAmount
                                    ' The component's in-memory amount and total are updated
                                    ' inside the try, before the commit. Its total is amount ×
                                    ' unit price, rounded with the transaction's rounding type.
                                    orderData.fTotalPrice = pRoMiSeUtil.pRoMiSeUtil.RoundingPrice(orderData.fAmount * orderData.fPricePerUnit, iTotalPriceRoundingType, 0, FrontUtil.clsUtilData.POSNoDigitForRoundingDecimal)

                                End If
                            Next
                        End If

                        If hasCountdownStock = True Then
                            'UpdateOutOfStockProduct
                            UpdateOutOfStockForCountdownStockWhenAddOrder(clsVariable, MySqlTran, dtProductOnNormalCodeAndMainCode, selProductID, selAmount, tbProductHasBarcode, FrontUtil.clsUtilData.POSStaffData.iStaffID, dateNow)
                        End If

                    Else
                        'Delete Order(AddAmount = 0), Used When Update Amount
                        POSOrderMySQL.DeleteOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, MySqlTran, orderDetail.iOrderID, transDetail.TransactionID, transDetail.ComputerID)
                        ' An amount of zero or less deletes the whole line, first in the database
                        ' above and then from OrderList here. Later indexes shift down by one
                        ' after this removal.
                        transDetail.OrderList.RemoveAt(orderIndexForUpdateQty)

                        'Update ProductSetLink Commission with new Amount
                        If selProductSet = 1 And FrontUtil.clsUtilData.POSAddProductInProductSetInOrder = True Then
                            'Find And Delete All ProductSetLink
                            dateNow = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))

                            ' dateNow is read again from the server just before the product-set
                            ' rows are removed. All component lines of this parent are deleted in
                            ' the same transaction as the parent line.
                            POSOrderMySQL.DeleteProductInProductSet(clsVariable.POSDBUtil, clsVariable.POSConn, MySqlTran, orderDetail.iOrderID, transDetail.TransactionID, _
                                                                    transDetail.ComputerID, transDetail.SaleDate, _
                                                                    FrontUtil.clsUtilData.POSShopProperty("OrderSpaStaffByQueue"), FrontUtil.clsUtilData.noRangeInHour, FrontUtil.clsUtilData.noMinuteInRange, _
                                                                    FrontUtil.clsUtilData.POSShopProperty("HasCheckerSystem"), _
                                                                    FrontUtil.clsUtilData.POSShopID, FrontUtil.clsUtilData.POSStaffData.iStaffID, dateNow)

                            'Delete Product in OrderList Object
                            For j As Integer = 0 To transDetail.OrderList.Count - 1
                                ' The For bound was fixed when the loop started, but removals
                                ' shrink the list. This guard stops the loop once j passes the
                                ' end, and j = j - 1 re-checks the item that moved into the
                                ' removed slot.
                                If j >= transDetail.OrderList.Count Then Exit For
                                Dim orderData As Data_OrderDetail = transDetail.OrderList.Item(j)
                                If orderData.iOrderLinkID = orderDetail.iOrderID Then
                                    transDetail.OrderList.RemoveAt(j)
                                    j = j - 1
                                End If
                            Next
                        End If
                        'End Delete All ProductSetLink
                    End If
                    ' A commit here makes every database change of this attempt final together. A
                    ' failure before it undoes them all through the rollback in the Catch.
                    MySqlTran.Commit()

                    If selAmount > 0 Then
                        ' The parent line's in-memory amount and rounded total are set only after
                        ' the commit succeeded.
                        orderDetail.fAmount = newAmount
                        orderDetail.fTotalPrice = pRoMiSeUtil.pRoMiSeUtil.RoundingPrice(orderDetail.fAmount * orderDetail.fPricePerUnit, iTotalPriceRoundingType, 0, FrontUtil.clsUtilData.POSNoDigitForRoundingDecimal)
                    End If

                    isUpdateAmountCompleted = True
                Catch ex As Exception
                    retryCount = retryCount + 1
                    ' The failed attempt is rolled back before it is logged, so the error row is
                    ' written outside the aborted transaction.
                    MySqlTran.Rollback()
                    Dim errText As String = "Error At UpdateNormalProduct For TransactionID = " & transDetail.TransactionID & ", ComputerID = " & transDetail.ComputerID & _
                                            ", Order From ComputerID = " & FrontUtil.clsUtilData.POSComputerID & " #Retry " & retryCount & vbLf & ex.ToString
                    POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, errText)
                    ' retryCount reaches 3 on the third failure, so at most three attempts are
                    ' made. The message combines localized text with the exception message.
                    If retryCount > 2 Then
                        resultText = FrontUtil.POSLanguageFunction.GetLanguageText(5, 25, "ไม่สามารถเพิ่มสินค้าได้ กรุณาลองใหม่อีกครั้ง") & vbLf & ex.Message
                        Return False
                    End If
                End Try
            End While

            ' The summary refresh is skipped when the caller batches several adds and set
            ' isCalculateSummary False.
            If isCalculateSummary = True Then
                If FrontUtil.clsUtilData.POSSaveToLogFile = True Then
                    FrontUtil.clsUtilData.WriteDataToLogFile("Add New Product : Calculate Transaction Summary.", "")
                End If

                ' Only a computer that is not a KDS computer adds the price delta to the grand
                ' total and runs the N-promotion and auto-coupon calculation. The full summary
                ' below is recomputed on every computer.
                If FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") <> ComputerRoleMode.KDS Then
                    With transDetail.TransactionSummary
                        'only ServerMode calculate total in KDS
                        .fGrandTotalPrice = .fGrandTotalPrice + (selAmount * orderDetail.fPricePerUnit)
                    End With

                    Call CalculateNPromotionPriceDiscountAndAutoCouponForPriceDiscount(clsVariable, _
                                                                      True, True, transDetail)
                End If

                'Calculate and save pricenPromotionTemp into Trans and OrderDetail, Found Coupon, Voucher Number, Error Discount and AutoDiscount
                transDetail.TransactionSummary = CalculateAndDisplayTransactionSummaryForTransaction(clsVariable, transDetail, True)

                ' The customer display is given the line's new total amount rather than the added
                ' amount.
                Call FrontDisplayDevice.FrontDisplayDevice.DisplayAddProductToDisplayDevice(selProductCode, selProductNameForDisplayDevice, newAmount, countPromotionProductSet, transDetail.TransactionSummary.fGrandTotalPrice, selVATType)
            End If
            If FrontUtil.clsUtilData.POSSaveToLogFile = True Then
                FrontUtil.clsUtilData.WriteDataToLogFile("Add New Product : Add Product Success.", "")
            End If
            Return True
        Else

            ' Insert path. A new line needs a positive amount, so zero or a negative amount is
            ' rejected with a message.
            If selAmount <= 0 Then
                resultText = FrontUtil.POSLanguageFunction.GetLanguageText(5, 26, "ไม่สามารถเพิ่มสินค้าใหม่ได้เพราะจำนวนที่เพิ่มต้องมากกว่า 0")
                Return False
            Else
                'AddNewOrder
                'Generate OrderID, GroupNo, GetSeatName
                Dim szSeatName As String = ""
                ' Seat ID 0 means no seat and leaves the name empty. A missing seat row or a NULL
                ' name also leaves it empty.
                If selSeatID <> 0 Then
                    'Find Seat Name
                    Dim tbSeat As DataTable = POSDBSQLFront.POSManageTransaction.GetSeatName(clsVariable.POSDBUtil, clsVariable.POSConn, selSeatID)
                    If tbSeat.Rows.Count <> 0 Then
                        If IsDBNull(tbSeat.Rows(0)("SeatName")) = False Then
                            szSeatName = tbSeat.Rows(0)("SeatName")
                        End If
                    End If
                End If

                ' GetOrderPrice
                Dim dateNow As String = pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(transDetail.SaleDate)
                ' The main price is looked up for the product's sale mode, valid on the
                ' transaction's sale date.
                Dim tbProductPrice As DataTable = POSDBSQLFront.POSProductSQL.GetProductMainPrice(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                            selProductID, selSaleMode, dateNow)

                ' A sale mode other than 1 that has no price of its own falls back to the sale
                ' mode 1 price. For example, mode 2 with no price row uses the mode 1 price.
                If selSaleMode <> 1 Then
                    If tbProductPrice.Rows.Count = 0 Then
                        tbProductPrice = POSDBSQLFront.POSProductSQL.GetProductMainPrice(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                selProductID, 1, dateNow)
                    End If
                End If

                Dim data As New ProductPriceAndPromotion_Data

                ' With no price row at all, the price is asked for in a dialog. A result of -1
                ' means the dialog was cancelled, and the method returns False with an empty
                ' resultText, so no message goes with the False.
                If tbProductPrice.Rows.Count = 0 Then
                    Dim insertForm As New frmInsertProductPrice(clsVariable, frmInsertProductPrice.DisplayInsertFor.ForProductPrice, "", 0)
                    insertForm.ShowDialog()
                    data.RetailPrice = insertForm.ProductPrice
                    insertForm.Dispose()
                    If data.RetailPrice = -1 Then
                        resultText = ""
                        Return False
                    End If
                Else
                    data.RetailPrice = tbProductPrice.Rows(0).Item("ProductPrice")
                End If

                Dim hasPrepaidSetting As Boolean
                If dtPrepaidSetting.Rows.Count = 0 Then
                    hasPrepaidSetting = False
                Else
                    hasPrepaidSetting = True
                End If

                'Get Product SalePrice and RetailPrice
                '---------------------------------------------------
                data = CalculateProductPriceAndPromotionWhenAddNewProduct(clsVariable, selProductID, selSaleMode, data.RetailPrice, transDetail.OpenTime, _
                                               FrontUtil.clsUtilData.POSProductPriceRoundType, _
                                               hasPrepaidSetting)

                ' CalculateProductPriceAndPromotionWhenAddNewProduct replaces data entirely, using
                ' the base price found above as its input. The product-set list below is then
                ' priced from the resulting SalePrice.
                Dim dtProductSet As List(Of ProductOrder_Data)
                If selProductSet = 1 And FrontUtil.clsUtilData.POSAddProductInProductSetInOrder = True Then
                    'Find ShopProduct for Selected ProductID
                    dtProductSet = CreateListOfProductInProductSetForAddOrder(clsVariable, selProductID, data.SalePrice, selVATType, transDetail.SaleDate, selSaleMode, selAmount)
                Else
                    dtProductSet = New List(Of ProductOrder_Data)
                End If

                'Check Restriction for EVoucher One Round Per Order ID
                If isEVoucherProduct Then

                    Dim insertForm As New frmAddEVoucherNumber(clsVariable, transDetail, -1, selProductID, selProductName, data.RetailPrice)
                    insertForm.ShowDialog()
                    selAmount = insertForm.VoucherAddAmount

                    ' For an e-voucher the dialog decides the amount. Zero means nothing was
                    ' chosen, and the method returns True without inserting anything.
                    If selAmount = 0 Then
                        resultText = ""
                        Return True
                    End If
                End If

                Dim iOrderStatus As Integer

                ' A KDS computer creates type 2 lines and any other computer type 1. Interfaces
                ' not listed leave iOrderStatus at 0, which gives status 0 below.
                Select Case FrontUtil.clsUtilData.POSCurrentInterface

                    Case ShopType.ServingFood
                        If FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") = ComputerRoleMode.KDS Then
                            iOrderStatus = 2
                        Else
                            iOrderStatus = 1
                        End If

                    Case ShopType.FoodCenter, ShopType.Hotel

                        If FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") = ComputerRoleMode.KDS Then
                            iOrderStatus = 2
                        Else
                            iOrderStatus = 1
                        End If

                End Select

                ' A product with no printer on a KDS computer with auto-submit on is created with
                ' status 1, overriding the status chosen above.
                If selPrinterID = -1 And _
                   FrontUtil.clsUtilData.POSAutoSubmitOrderForNotPrintProduct = True And _
                   FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") = ComputerRoleMode.KDS Then

                    'Normal All Product will be Retail or Xtra for SubmitOrder
                    iOrderStatus = 1
                End If

                Dim iProcessStatus As Integer
                ' iProcessStatus follows the order status: 2 for a status 1 line and 0 otherwise.
                ' It is used only for the in-memory lines.
                If iOrderStatus = 1 Then
                    iProcessStatus = 2
                Else
                    iProcessStatus = 0
                End If

                ' The print status is derived from the printer ID and this computer's kitchen
                ' role. It is stored with the parent line, while components carry their own
                ' PrintStatus.
                Dim iPrintStatus As Integer = pRoMiSeUtil.pRoMiSeUtil.GetPrintStatus(selPrinterID, _
                                                                    FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen"))

                '-----------------
                Dim currentDateTime As Date = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
                ' dateNow is reused here as a server timestamp for the inserted rows. Earlier in
                ' this path it held the sale date.
                dateNow = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(currentDateTime)
                '----------------------------

                'Insert New Order
                Dim orderID As Integer
                Dim orderIDProductSet As Integer

                If FrontUtil.clsUtilData.POSSaveToLogFile = True Then
                    FrontUtil.clsUtilData.WriteDataToLogFile("Add New Product : Add Product Into DB.", "")
                End If

                Dim isInsertCompleted As Boolean = False
                Dim retryCount As Integer = 0
                Dim MySqlTran As MySqlTransaction
                While isInsertCompleted = False
                    ' As in the merge path, each attempt is a fresh serializable transaction, and
                    ' up to three attempts are made.
                    MySqlTran = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
                    Try
                        ' The new order ID is fetched inside the transaction and again on every
                        ' retry, so a rolled-back attempt does not hold on to its ID.
                        orderID = POSDBSQLFront.POSManageTransaction.GetNewOrderID(clsVariable.POSDBUtil, clsVariable.POSConn, MySqlTran, transDetail.TransactionID, transDetail.ComputerID)
                        POSOrderMySQL.AddNewOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, MySqlTran, _
                                                        orderID, transDetail.TransactionID, transDetail.ComputerID, _
                                                        selProductID, selAmount, data.RetailPrice, data.SalePrice, data.MinimumPrice, _
                                                        data.DiscountAllow, "", selVATType, data.PromotionPriceID, data.PromotionNPriceID, _
                                                       selProductSet, _
                                                        iOrderStatus, selSaleMode, selProductHasServiceCharge, iPrintStatus, FrontUtil.clsUtilData.POSStaffData.iStaffID, FrontUtil.clsUtilData.POSComputerID, transDetail.TableID, selSeatID, selGroupNo, dateNow, totalPriceRoundingType, _
                                                        FrontUtil.clsUtilData.dtOrderDetailField)

                        ' orderIDProductSet keeps the parent's ID. orderID then moves on as
                        ' component IDs are assigned.
                        orderIDProductSet = orderID

                        'Insert New ProductSetLink
                        If selProductSet = 1 And FrontUtil.clsUtilData.POSAddProductInProductSetInOrder = True Then
                            For j As Integer = 0 To dtProductSet.Count - 1
                                Dim orderData As ProductOrder_Data = dtProductSet.Item(j)
                                ' Components take consecutive IDs after the parent. For example,
                                ' parent 10 with two components gives 11 and 12. They are inserted
                                ' with product-set value -1 and no discount allowance.
                                orderID = orderID + 1
                                orderData.OrderID = orderID

                                POSOrderMySQL.AddNewOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, MySqlTran, _
                                                      orderID, transDetail.TransactionID, transDetail.ComputerID, _
                                                      orderData.ProductID, orderData.Amount, orderData.RetailPrice, orderData.ProductPrice, orderData.MinimumPrice, _
                                                      0, "", orderData.VATType, orderData.PromotionID, orderData.PromotionNID, _
                                                     -1, orderData.OrderStatus, orderData.SaleMode, orderData.HasServiceCharge, orderData.PrintStatus, FrontUtil.clsUtilData.POSStaffData.iStaffID, FrontUtil.clsUtilData.POSComputerID, transDetail.TableID, selSeatID, selGroupNo, dateNow, totalPriceRoundingType, _
                                                     FrontUtil.clsUtilData.dtOrderDetailField)

                                ' Each component is linked to the parent ID in the product-set
                                ' link table, together with its commission values.
                                POSOrderMySQL.AddNewProductSetLink(clsVariable.POSDBUtil, clsVariable.POSConn, MySqlTran, _
                                                                  orderID, transDetail.TransactionID, transDetail.ComputerID, orderData.ProductID, _
                                                                  orderData.CommissionPrice, orderData.CommissionVAT, 0, 0, orderIDProductSet, 1, True, FrontUtil.clsUtilData.dtOrderProductSetLinkField)

                            Next
                        End If

                        'Update OutOfStock For CountDownProduct
                        If hasCountdownStock = True Then
                            'UpdateOutOfStockProduct
                            UpdateOutOfStockForCountdownStockWhenAddOrder(clsVariable, MySqlTran, dtProductOnNormalCodeAndMainCode, selProductID, selAmount, tbProductHasBarcode, FrontUtil.clsUtilData.POSStaffData.iStaffID, dateNow)
                        End If

                        If isEVoucherProduct Then
                            'Add OrderID for Each E-Voucher Selected Serial Number
                            POSOrderMySQL.EVoucher_UpdateOrderIDInEVoucherPurchaseData(clsVariable.POSDBUtil, clsVariable.POSConn, MySqlTran, _
                                                                                       transDetail.TransactionID, transDetail.ComputerID, orderID)
                        End If

                        ' The parent line, its components and the e-voucher link are committed
                        ' together, or else none of them are.
                        MySqlTran.Commit()
                        isInsertCompleted = True
                    Catch ex As Exception
                        retryCount = retryCount + 1
                        MySqlTran.Rollback()
                        Dim errText As String = "Error At AddNormalProduct For TransactionID = " & transDetail.TransactionID & ", ComputerID = " & transDetail.ComputerID & _
                                             ", Order From ComputerID = " & FrontUtil.clsUtilData.POSComputerID & " #Retry " & retryCount & vbLf & ex.ToString
                        POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, errText)
                        ' After the third failure nothing was inserted, and False is returned with
                        ' the localized message and the exception text.
                        If retryCount > 2 Then
                            resultText = FrontUtil.POSLanguageFunction.GetLanguageText(5, 25, "ไม่สามารถเพิ่มสินค้าได้ กรุณาลองใหม่อีกครั้ง") & vbLf & ex.Message
                            Return False
                        End If
                    End Try
                End While

                'If Product has Prepaid Setting then call
                '1. Prepaid_TopupPrepaidWhenAddProduct(To Increase CreditAmount in Prepaid Card)
                '2. Prepaid_RedeemProductWhenAddProduct(If this product is redeem product)
                If dtPrepaidSetting.Rows.Count <> 0 Then
                    'Increase Prepaid CreditValue
                    If Not dtPrepaidSetting.Columns.Contains("ForSystemType") Then
                        ' A prepaid setting without a ForSystemType column is treated as type 0,
                        ' the prepaid card.
                        dtPrepaidSetting.Columns.Add("ForSystemType", Type.GetType("System.Int32"))
                        dtPrepaidSetting.Rows(0)("ForSystemType") = 0  '0 = Prepaid Card, 1= Value Design Card
                    End If

                    ' Type 0 tops up a prepaid card and type 1 a Value Design card, each only when
                    ' its feature is on. A disabled feature, or any other type, counts as
                    ' completed with no top-up.
                    Select Case dtPrepaidSetting.Rows(0)("ForSystemType")
                        Case 0
                            If FrontUtil.clsUtilData.POSHasPrepaidCardFeature = True Then
                                isInsertCompleted = POSRedeemPoint.POSRewardAndRedeemPoint.Prepaid_TopupPrepaidWhenAddProduct(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                               transDetail.TransactionID, transDetail.ComputerID, orderID, _
                                                                               transDetail.TransactionDiscountDetail.MemberDiscountID, selAmount, data.SalePrice, _
                                                                               dtPrepaidSetting, resultText)
                            Else
                                isInsertCompleted = True
                            End If
                        Case 1
                            If FrontUtil.clsUtilData.POSLink2OtherSystem.HasValueDesignCashCardFeature = True Then
                                'TopUP Value Design Card For This Prepaid Product
                                '---------------------------------------------------
                                isInsertCompleted = FrontUtil.clsUtilData.POSLink2OtherSystem.ValueDesign_Topup(transDetail, _
                                                                               orderID, dtPrepaidSetting, selAmount, _
                                                                               data.SalePrice, resultText)
                            Else
                                isInsertCompleted = True
                            End If
                        Case Else
                            isInsertCompleted = True
                    End Select

                    'Update RegisterStatus Fail
                    If isInsertCompleted = False Then
                        'Delete this OrderID Back
                        MySqlTran = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
                        ' A failed top-up removes the inserted order row in its own transaction. A
                        ' failure of that delete is rolled back and otherwise ignored.
                        Try
                            POSOrderMySQL.DeleteOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, MySqlTran, orderID, transDetail.TransactionID, transDetail.ComputerID)
                            MySqlTran.Commit()
                        Catch ex As Exception
                            MySqlTran.Rollback()
                        End Try
                        ' This path returns before the line is added to OrderList and before the
                        ' summary refresh. resultText keeps whatever the top-up call set.
                        Return True
                    End If
                End If

                Dim productPrice As Decimal

                ' The in-memory unit price follows the transaction's discount basis: SalePrice or
                ' None uses the sale price, and RetailPrice uses the retail price. Any other value
                ' leaves productPrice at 0.
                Select Case transDetail.TransactionDiscountDetail.CalculateDiscountFrom
                    Case CalculateDiscountProductBy.SalePrice, CalculateDiscountProductBy.None  'Sale Price
                        productPrice = data.SalePrice
                    Case CalculateDiscountProductBy.RetailPrice  'Retail Price
                        productPrice = data.RetailPrice
                End Select

                ' For a sale mode other than 1, the display name is adjusted by
                ' GetProductNameBySaleMode using the shop's sale-mode settings.
                If selSaleMode <> 1 Then
                    selProductName = pRoMiSeUtil.pRoMiSeUtil.GetProductNameBySaleMode(selProductName, selSaleMode, FrontUtil.clsUtilData.POSShopSaleModeProperty, "")
                End If

                If selProductSet = 1 And FrontUtil.clsUtilData.POSAddProductInProductSetInOrder = True Then
                    'Add Product into DataRow Object for Loading the OrderDetail Display on ExtTable
                    For i As Integer = 0 To dtProductSet.Count - 1
                        Dim orderData As ProductOrder_Data = dtProductSet.Item(i)
                        ' Component lines are added to OrderList before the parent. Each is linked
                        ' to orderIDProductSet, and its total is price × amount rounded with the
                        ' transaction's rounding type.
                        Data_OrderDetail.AddOrderDetailDataIntoList(transDetail.OrderList, orderData.OrderID, currentSplitNo, orderData.ProductID, _
                                                                    orderData.ProductCode, orderData.ProductName, orderData.ProductScreenName, _
                                                                    orderData.ProductName1, orderData.ProductName2, orderData.ProductName3, _
                                                                    orderData.Amount, _
                                                                    pRoMiSeUtil.pRoMiSeUtil.RoundingPrice(orderData.ProductPrice * orderData.Amount, iTotalPriceRoundingType, 0, FrontUtil.clsUtilData.POSNoDigitForRoundingDecimal), _
                                                                    orderData.ProductPrice, orderData.RetailPrice, _
                                                                    "", orderData.OrderStatus, orderData.VATType, 0, -1, False, orderData.HasServiceCharge, 0, orderData.DiscountAllow, _
                                                                    orderData.PromotionID, orderData.PromotionNID, 0, 0, 0, orderIDProductSet, _
                                                                    orderData.SaleMode, selSeatID, szSeatName, selGroupNo, szGroupNoShortName, szGroupName, iProcessStatus, currentDateTime, 0, iTotalPriceRoundingType, Not FrontUtil.clsUtilData.POSDisplayOrderAtEndOfList)

                    Next
                End If

                Dim productSetType As Integer
                ' productSetType is 1 only when component lines were actually built. A product set
                ' with POSAddProductInProductSetInOrder off therefore gets 0.
                If dtProductSet.Count > 0 Then productSetType = 1 Else productSetType = 0
                Dim dtproduct As DataTable = POSDBSQLFront.POSProductSQL.GetProductDetail(clsVariable.POSDBUtil, clsVariable.POSConn, selProductID)

                ' The product detail row is prepared for the name columns before Rows(0) is read
                ' below, so the product must exist in the product table.
                Call PrepareDataForEachProductNameColumnInOrderDataTable(selSaleMode, dtproduct)

                ' The parent line's total is productPrice × selAmount, rounded. The final argument
                ' is the opposite of POSDisplayOrderAtEndOfList.
                Data_OrderDetail.AddOrderDetailDataIntoList(transDetail.OrderList, orderIDProductSet, currentSplitNo, selProductID, _
                                                            selProductCode, selProductName, dtproduct.Rows(0).Item("ProductScreenName"), dtproduct.Rows(0).Item("ProductName1"), dtproduct.Rows(0).Item("ProductName2"), dtproduct.Rows(0).Item("ProductName3"), _
                                                            selAmount, pRoMiSeUtil.pRoMiSeUtil.RoundingPrice(productPrice * selAmount, iTotalPriceRoundingType, 0, FrontUtil.clsUtilData.POSNoDigitForRoundingDecimal), _
                                                            productPrice, data.RetailPrice, _
                                                            "", iOrderStatus, selVATType, data.PromotionAmountType, selProductSet, False, selProductHasServiceCharge, 0, data.DiscountAllow, data.PromotionPriceID, data.PromotionNPriceID, _
                                                            productSetType, 0, 0, 0, selSaleMode, selSeatID, szSeatName, selGroupNo, szGroupNoShortName, szGroupName, iProcessStatus, currentDateTime, 0, iTotalPriceRoundingType, Not FrontUtil.clsUtilData.POSDisplayOrderAtEndOfList)

                If isCalculateSummary = True Then
                    If FrontUtil.clsUtilData.POSSaveToLogFile = True Then
                        FrontUtil.clsUtilData.WriteDataToLogFile("Add New Product : Calculate Transaction Summary.", "")
                    End If

                    ' As in the merge path, only a computer that is not a KDS computer adds to the
                    ' grand total and runs the N-promotion calculation, while the full summary is
                    ' recomputed on every computer.
                    If FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") <> ComputerRoleMode.KDS Then
                        With transDetail.TransactionSummary
                            'only ServerMode calculate total in KDS
                            .fGrandTotalPrice = .fGrandTotalPrice + (productPrice * selAmount)
                        End With

                        Call CalculateNPromotionPriceDiscountAndAutoCouponForPriceDiscount(clsVariable, _
                                                                          True, True, transDetail)
                    End If

                    'Calculate and save pricenPromotionTemp into Trans and OrderDetail, Found Coupon, Voucher Number, Error Discount and AutoDiscount
                    transDetail.TransactionSummary = CalculateAndDisplayTransactionSummaryForTransaction(clsVariable, transDetail, True)

                    ' The display gets the added amount and the unit price chosen from the
                    ' discount basis.
                    Call FrontDisplayDevice.FrontDisplayDevice.DisplayAddProductToDisplayDevice(selProductCode, selProductNameForDisplayDevice, selAmount, productPrice, transDetail.TransactionSummary.fGrandTotalPrice, selVATType)
                End If
                If FrontUtil.clsUtilData.POSSaveToLogFile = True Then
                    FrontUtil.clsUtilData.WriteDataToLogFile("Add New Product : Add Product Success.", " ")

                End If

                If haSAdditionalMessageForSubmitProduct = True Then
                    ' The IDs submitted to the KDS are the parent ID followed by each component
                    ' ID, for example "10, 11, 12".
                    Dim szNewOrder As String = orderIDProductSet
                    If dtProductSet.Count > 0 Then
                        szNewOrder = szNewOrder & ", "
                        For j As Integer = 0 To dtProductSet.Count - 1
                            Dim orderData As ProductOrder_Data = dtProductSet.Item(j)
                            szNewOrder = szNewOrder & orderData.OrderID & ", "
                        Next
                        ' Every ID was followed by ", ", so the last two characters are cut off.
                        szNewOrder = Mid(szNewOrder, 1, Len(szNewOrder) - 2)
                    End If

                    ' A failed KDS submit returns False with resultText set by the submit call,
                    ' even though the line is already saved and listed.
                    If clsVariable.clsPrintJobOrder.SubmitOrderToKDSProcessAfterAddNewOrder(transDetail.TransactionID, transDetail.ComputerID, szNewOrder, transDetail.SaleMode, _
                                                                  transDetail.TableID, FrontUtil.clsUtilData.POSStaffData.iStaffID, FrontUtil.clsUtilData.POSStaffData.szStaffCode, FrontUtil.clsUtilData.POSStaffData.szStaffFirstName, FrontUtil.clsUtilData.POSStaffData.szStaffLastName, transDetail.SaleDate, _
                                                                  FrontUtil.clsUtilData.POSComputerID, transDetail.IsSplitTransaction, resultText) = False Then Return False
                End If

                ' resultText is cleared so that a successful add never returns a message.
                resultText = ""
                Return True
            End If
        End If
    End Function
#End Region

    
End Module
