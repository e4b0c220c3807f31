' Adds products to an open transaction and checks whether a product may be added at all. Each
' insert goes to the database inside a serializable MySQL transaction that is retried. The same
' line is then mirrored into the in-memory order list of the ByRef transaction detail, the
' transaction summary is recalculated and the customer display is updated. The validation helpers
' cover sale date and time windows, weekdays, out-of-stock status and products that may not be
' ordered together. The countdown-stock helpers first check stock for a product or a set's items,
' then decrement it inside the caller's DB transaction. Comments are stored as their own order
' rows, each linked back to the order it belongs to.
Imports pRoMiSeUtil.pRoMiSeUtil
Imports pRoMiSeStaffQueue.pRoMiSeStaffQueue
Imports MySql.Data.MySqlClient
Imports POSLinkToOtherSystem.POSLinkToOtherSystem
Imports POSBitSlot.BitManagement
Imports POSTypeClass
Imports POSTypeClass.POSTypeClass
Imports POSAuthorizeAndMessageModule.POSAuthorizeAndMessageModule
Imports POSCreateCouponVoucherNo.POSCreateCouponVoucherNo
Imports FrontUtil
Imports FrontUtil.clsUtilData
Imports FrontUtil.FrontUtil
Imports FrontUtil.POSLanguageFunction
Imports POSDBSQLFront
Imports POSDBSQLFront.POSUtilSQL
Imports POSDBSQLFront.POSManageTransaction
Imports POSDBSQLFront.POSProductSQL
Imports POSCAsianFeature.POSCAsianFeature
Imports POSEVoucherModule.POSEVoucherModule
Imports POSPrintJobOrder.POSPrintJobOrder
Imports POSManagePTTFeature.POSManagePTTFeature
Imports ExtendedDotNET.Controls
Imports POSRedeemPoint.POSRedeemPointFront
Imports clsAdjustFormAndControl.clsAdjustFormAndControl
Imports FrontDisplayDevice.FrontDisplayDevice
Imports FrontHardwareLib.FrontHardwareLib
Imports FrontCenterObjectLib.FrontCenterObjectLib

Partial Module AddEditDeleteModule

#Region "Add New Product Into OrderDetail"

    ''' <summary>
    ''' Adds one product line at a fixed invoice price. Retail and sale price are both invoicePrice,
    ''' with no minimum price, promotions or discount allowance. Returns False with a localized
    ''' message in resultText only when the DB insert fails three times in a row. Otherwise the line
    ''' is added to both the DB and transDetail.OrderList, and the function returns True with an
    ''' empty resultText.
    ''' </summary>
    Friend Function AddInvoiceDetailProductForCAC(ByVal clsVariable As ClassGlobalVariable, ByVal selProductID As Integer, ByVal selProductCode As String, ByVal selProductName As String, ByVal selProductNameForDisplayDevice As String, ByVal selVATType As Integer, ByVal selAmount As Decimal, ByVal invoicePrice As Decimal, ByVal saleMode As Integer, ByVal totalPriceRoundingType As Integer, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        resultText = ""
        If POSSaveToLogFile Then WriteDataToLogFile("Add Invoice Detail For CAC : Start Add Invoice Product.")

        Dim tmpRoundType As RoundType = SetRoundingTypeVariable(totalPriceRoundingType)
        Dim newOrderData As Data_OrderDetail = New Data_OrderDetail
        Dim tmpPrice As New ProductPriceAndPromotion_Data
        tmpPrice.RetailPrice = invoicePrice
        tmpPrice.SalePrice = invoicePrice
        tmpPrice.MinimumPrice = 0.0
        tmpPrice.PromotionPriceID = 0
        tmpPrice.PromotionNPriceID = 0
        tmpPrice.DiscountAllow = 0

        ' orderStatus goes into both the DB row and the in-memory entry, so the two copies agree.
        ' printStatus is used only for the DB row and processStatus only for the list entry.
        Dim orderStatus As Integer = 1
        Dim processStatus As Integer = 2
        Dim printStatus As Integer = 0

        ' The order time comes from the server clock, not the local machine. It is formatted once
        ' so that the DB row and the list entry carry the same time.
        Dim orderTime As Date = GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        Dim stringOrderTime As String = FormatDateTimeForMySQL(orderTime)

        If POSSaveToLogFile Then WriteDataToLogFile("Add New Product : Add Product Into DB.")
        Dim success As Boolean = False
        Dim retryCount As Integer = 0
        Dim trans As MySqlTransaction
        Dim newOrderID As Integer
        ' Each pass opens a fresh serializable transaction. An exception rolls it back, logs the
        ' error with the retry number and tries again. After the third failure (retryCount 3 > 2)
        ' the function gives up, so there are at most three attempts.
        While success = False
            trans = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
            Try
                ' The new order ID is taken inside the same transaction as the insert, so a
                ' rollback discards the ID together with the row.
                newOrderID = GetNewOrderID(clsVariable.POSDBUtil, clsVariable.POSConn, trans, transDetail.TransactionID, transDetail.ComputerID)
                ' A nonzero product ID uses the call that passes retail, sale and minimum price
                ' plus the promotion IDs. Product ID 0 uses a call with a different argument list
                ' that also passes selProductName as text for the row.
                If selProductID <> 0 Then
                    AddNewOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, trans, newOrderID, transDetail.TransactionID, transDetail.ComputerID, selProductID, selAmount, tmpPrice.RetailPrice, tmpPrice.SalePrice, tmpPrice.MinimumPrice, tmpPrice.DiscountAllow, "", selVATType, tmpPrice.PromotionPriceID, tmpPrice.PromotionNPriceID, 0, orderStatus, saleMode, 0, printStatus, POSStaffData.iStaffID, POSComputerID, transDetail.TableID, 0, 0, stringOrderTime, totalPriceRoundingType, dtOrderDetailField)
                Else
                    AddNewOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, trans, newOrderID, transDetail.TransactionID, transDetail.ComputerID, selProductID, selAmount, tmpPrice.SalePrice, tmpPrice.DiscountAllow, selVATType, "", selProductName, 0, -1, 0, orderStatus, saleMode, 0, printStatus, POSStaffData.iStaffID, POSComputerID, transDetail.TableID, 0, 0, stringOrderTime, totalPriceRoundingType, dtOrderDetailField)
                End If

                trans.Commit()
                success = True
            Catch ex As Exception
                retryCount = retryCount + 1
                ' The rollback must happen before the error is logged through the same connection
                ' and before the next BeginTransaction on it.
                trans.Rollback()
                Dim logStr As String = "Error At AddNormalProduct For TransactionID = " & transDetail.TransactionID & ", ComputerID = " & transDetail.ComputerID & ", Order From ComputerID = " & POSComputerID & " #Retry " & retryCount & vbLf & ex.ToString
                InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, logStr)
                If retryCount > 2 Then
                    resultText = GetLanguageText(5, 25, "ไม่สามารถเพิ่มสินค้าได้ กรุณาลองใหม่อีกครั้ง") & vbLf & ex.Message
                    Return False
                End If
            End Try
        End While

        Dim productAmount As Decimal
        ' The unit price for the in-memory line follows the transaction's discount basis. Here
        ' both prices are invoicePrice, so each listed case gives the same value.
        Select Case transDetail.TransactionDiscountDetail.CalculateDiscountFrom
            Case CalculateDiscountProductBy.PriceAfterDisOrPromotion, CalculateDiscountProductBy.PriceAfterNPromotion
                productAmount = tmpPrice.SalePrice
            Case CalculateDiscountProductBy.RetailPrice
                productAmount = tmpPrice.RetailPrice
        End Select

        Dim dtProductDetail As DataTable = POSProductSQL.GetProductDetail(clsVariable.POSDBUtil, clsVariable.POSConn, selProductID)
        PrepareDataForEachProductNameColumnInOrderDataTable(saleMode, dtProductDetail)
        ' All four name columns fall back to selProductName when no product detail row is found.
        ' Otherwise they come from the product record after
        ' PrepareDataForEachProductNameColumnInOrderDataTable has prepared them for the sale mode.
        Dim productNames() As Object = {selProductName, selProductName, selProductName, selProductName}
        If dtProductDetail.Rows.Count > 0 Then productNames = New Object() {dtProductDetail.Rows(0).Item("ProductScreenName"), dtProductDetail.Rows(0).Item("ProductName1"), dtProductDetail.Rows(0).Item("ProductName2"), dtProductDetail.Rows(0).Item("ProductName3")}

        ' The line total is productAmount × selAmount, rounded to baht with the rounding type from
        ' totalPriceRoundingType and POSNoDigitForRoundingDecimal digits. For example, 33.50 × 3
        ' gives 100.50 before rounding.
        Data_OrderDetail.AddOrderDetailDataIntoList(transDetail.OrderList, newOrderID, 0, selProductID, selProductCode, selProductName, productNames(0), productNames(1), productNames(2), productNames(3), selAmount, _
                                                       RoundingPrice((productAmount * selAmount), tmpRoundType, RoundTo.RoundToBath, POSNoDigitForRoundingDecimal), productAmount, tmpPrice.RetailPrice, "", orderStatus, selVATType, tmpPrice.PromotionAmountType, 0, False, 0, 0, tmpPrice.DiscountAllow, tmpPrice.PromotionPriceID, tmpPrice.PromotionNPriceID, 0, 0, 0, 0, saleMode, 0, "", 0, "", "", processStatus, orderTime, 0, tmpRoundType, Not POSDisplayOrderAtEndOfList)

        If POSSaveToLogFile Then WriteDataToLogFile("Add Invoice Detail For CAC : Calculate Transaction Summary.")
        ' The summary is recalculated only after the list entry exists, so the grand total sent to
        ' the display device includes the new line.
        transDetail.TransactionSummary = CalculateAndDisplayTransactionSummaryForTransaction(clsVariable, transDetail, True)

        DisplayAddProductToDisplayDevice(selProductCode, selProductNameForDisplayDevice, selAmount, productAmount, transDetail.TransactionSummary.fGrandTotalPrice, selVATType)
        If POSSaveToLogFile Then WriteDataToLogFile("Add Invoice Detail For CAC : Add Product Success.", " ")
        resultText = ""
        Return True
    End Function

#End Region

    ''' <summary>
    ''' Decides how the flexible-product form should treat a product. The buffet check runs only
    ''' when the shop property HasBuffetFeature is nonzero, and a buffet product wins over every
    ''' other case. With no product detail row the result is NormalFlexible. When
    ''' RequireAddAmountForProduct is 1 the result is NotAddFlexibleAsCopyOfAddAmount.
    ''' </summary>
    Friend Function GetFlexibleAddProductType(ByVal clsVariable As ClassGlobalVariable, ByVal flexProductID As Integer) As FlexibleAddProductType
        Dim buffetProduct As Boolean
        If POSShopProperty("HasBuffetFeature") = 0 Then
            buffetProduct = False
        Else
            buffetProduct = IsBuffetProduct(clsVariable.POSDBUtil, clsVariable.POSConn, flexProductID)
        End If

        If buffetProduct Then Return FlexibleAddProductType.BuffetProduct

        Dim dtProductDetail As DataTable = POSProductSQL.GetProductDetail(clsVariable.POSDBUtil, clsVariable.POSConn, flexProductID)

        If dtProductDetail.Rows.Count = 0 Then Return FlexibleAddProductType.NormalFlexible

        If dtProductDetail.Rows(0).Item("RequireAddAmountForProduct") = 1 Then
            Return FlexibleAddProductType.NotAddFlexibleAsCopyOfAddAmount
        Else
            Return FlexibleAddProductType.NormalFlexible
        End If
    End Function

    Friend Function AddGroupOfFlexibleProduct(ByVal clsVariable As ClassGlobalVariable, ByVal currentSplitNo As Integer, ByVal selSeatID As Integer, ByVal selGroupNo As Integer, ByVal saleMode As Integer, _
                                              ByVal selProductID As Integer, ByVal selProductCode As String, ByVal selProductName As String, ByVal selProductNameForDisplayDevice As String, ByVal selVATType As Integer, ByVal selAddAmount As Integer, ByVal selProductType As Integer, _
                                              ByVal selProductHasServiceCharge As Integer, ByVal selPrinterID As String, ByVal totalPriceRoundingType As Integer, ByVal isCalculateSummary As Boolean, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        ' Opens frmAddFlexibleProduct modally with the type from GetFlexibleAddProductType. On
        ' cancel it returns False with an empty resultText, so a caller can tell a cancel from a
        ' failure by resultText. On confirm, the form's delete list, add/update list and order
        ' comment go to AddOrUpdateFlexibleProduct, which fills selProductPrice. If that call
        ' fails, this returns False and keeps its resultText.
        Dim flexType As FlexibleAddProductType = GetFlexibleAddProductType(clsVariable, selProductID)
        Dim frmInstance As New frmAddFlexibleProduct(clsVariable, selProductID, selProductType, selProductName, saleMode, selAddAmount, flexType, transDetail, -1, "")
        frmInstance.ShowDialog()

        If Not frmInstance.ClickCancel Then
            Dim selProductPrice As Decimal
            If AddOrUpdateFlexibleProduct(clsVariable, currentSplitNo, selSeatID, selGroupNo, saleMode, frmInstance.DeleteFlexibleOrderList, frmInstance.AddOrUpdateFlexibleProductList, _
                                            selProductID, selProductCode, selProductName, flexType, selVATType, selAddAmount, selProductType, selProductHasServiceCharge, selPrinterID, frmInstance.OrderComment, -1, transDetail, selProductPrice, resultText) = False Then
                Return False
            Else
                ' The order list is refreshed before any promotion or summary calculation, so
                ' those run over the updated lines.
                RefreshOrderList(clsVariable, False, False, transDetail)

                ' With isCalculateSummary False, discounts, the summary and the display are all
                ' left to the caller, which lets several groups be added before one recalculation.
                If isCalculateSummary Then
                    'ใน กรณีที่เป็น manual order ไม่ต้อง apply discount ย่อยในระหว่างกดเมนู
                    If POSComputerProperty("PrintToKitchen") <> 1 Then
                        CalculateNPromotionPriceDiscountAndAutoCouponForPriceDiscount(clsVariable, True, True, transDetail)
                    End If

                    transDetail.TransactionSummary = CalculateAndDisplayTransactionSummaryForTransaction(clsVariable, transDetail, True)
                    ' The display shows a per-unit price, which is the group total divided by the
                    ' add amount. For example, a total of 150 for 3 items shows 50.
                    DisplayAddProductToDisplayDevice(selProductCode, selProductNameForDisplayDevice, selAddAmount, selProductPrice / selAddAmount, _
                                                                      transDetail.TransactionSummary.fGrandTotalPrice, selVATType)
                End If
            End If
        Else
            resultText = ""
            Return False
        End If

        resultText = ""
        Return True
    End Function

#Region "Check Valid For Add Product"

    ''' <summary>
    ''' Runs the checks in a fixed order and stops at the first failure, putting a localized message
    ''' in resultText. The order is date window, time-of-day window, weekday, out-of-stock and
    ''' not-order-together. Passing every check returns True with an empty resultText.
    ''' </summary>
    Friend Function CheckValidForAddProduct(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByVal productID As Integer, ByVal productName As String, _
                                            ByVal productSetType As Integer, ByVal isOutOfStock As Integer, ByVal productEnableExpireTime As ProductEnableExpireForAdd_Data, ByRef resultText As String) As Boolean
        ' The date and time checks are skipped only when both EnableDateTime and ExpireDateTime
        ' are Nothing, the default DateTime. Date comparisons use POSCurrentDate, the POS business
        ' date, not the server clock.
        If Not (productEnableExpireTime.EnableDateTime = Nothing And productEnableExpireTime.ExpireDateTime = Nothing) Then
            'ถ้าระบบไม่เปิด waiting for promotion time ไม่ต้องเช็คเวลาก็ได้
            Dim waitingPromoTime As Boolean = False

            'ตรวจสอบวัน
            If (POSCurrentDate.Date < productEnableExpireTime.EnableDateTime.Date) And productEnableExpireTime.EnableDateTime <> Nothing Then
                resultText = GetLanguageText(5, 11, "สินค้าที่เลือกยังไม่สามารถขายได้ สินค้านี้จะสามารถขายได้เมื่อ") & " " & FormatDateTimeForDisplay(productEnableExpireTime.EnableDateTime.Date, clsUtilData.StringFormat_Date, clsUtilData.CurrentCultureString)
                Return False
            End If

            If (POSCurrentDate.Date > productEnableExpireTime.ExpireDateTime.Date) And productEnableExpireTime.ExpireDateTime <> Nothing Then
                resultText = GetLanguageText(5, 42, "สินค้าที่เลือกไม่สามารถขายได้แล้วหลังจาก") & " " & FormatDateTimeForDisplay(productEnableExpireTime.ExpireDateTime.Date, clsUtilData.StringFormat_Date, clsUtilData.CurrentCultureString)
                Return False
            End If

            ' The time-of-day check runs only when either boundary has a nonzero hour or minute. A
            ' boundary at exactly 00:00 is treated as having no time set, so that side of the
            ' window stays open.
            If productEnableExpireTime.EnableDateTime.Hour <> 0 Or productEnableExpireTime.EnableDateTime.Minute <> 0 Or _
               productEnableExpireTime.ExpireDateTime.Hour <> 0 Or productEnableExpireTime.ExpireDateTime.Minute <> 0 Then
                Dim dateTimeNow As Date = GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
                ' "Now" is built from the date of POSCurrentDate with the server's hour and
                ' minute, and seconds are dropped. That way both boundaries and "now" fall on the
                ' same business date.
                dateTimeNow = New DateTime(POSCurrentDate.Year, POSCurrentDate.Month, POSCurrentDate.Day, dateTimeNow.Hour, dateTimeNow.Minute, 0)

                Dim tmpEnableDateTime As Date
                Dim tmpExpireDateTime As Date

                If productEnableExpireTime.EnableDateTime.Hour <> 0 Or productEnableExpireTime.EnableDateTime.Minute <> 0 Then
                    tmpEnableDateTime = New DateTime(POSCurrentDate.Year, POSCurrentDate.Month, POSCurrentDate.Day, productEnableExpireTime.EnableDateTime.Hour, productEnableExpireTime.EnableDateTime.Minute, 0)
                Else
                    tmpEnableDateTime = Nothing
                End If

                If productEnableExpireTime.ExpireDateTime.Hour <> 0 Or productEnableExpireTime.ExpireDateTime.Minute <> 0 Then
                    tmpExpireDateTime = New DateTime(POSCurrentDate.Year, POSCurrentDate.Month, POSCurrentDate.Day, productEnableExpireTime.ExpireDateTime.Hour, productEnableExpireTime.ExpireDateTime.Minute, 0)
                Else
                    tmpExpireDateTime = Nothing
                End If

                ' When only one boundary has a time, the code compares against it directly. For
                ' example, with enable 10:30 only, a time of 10:15 is rejected. When both
                ' boundaries have a time, IsMatchPromotionTime decides using only their hours and
                ' minutes.
                If tmpEnableDateTime = Nothing Or tmpExpireDateTime = Nothing Then
                    If tmpEnableDateTime <> Nothing Then
                        If dateTimeNow < tmpEnableDateTime Then
                            resultText = GetLanguageText(5, 11, "สินค้าที่เลือกยังไม่สามารถขายได้ สินค้านี้จะสามารถขายได้เมื่อ") & " " & Format(tmpEnableDateTime, clsUtilData.StringFormat_Time)
                            Return False
                        End If
                    End If

                    If tmpExpireDateTime <> Nothing Then
                        If dateTimeNow > tmpExpireDateTime Then
                            resultText = GetLanguageText(5, 42, "สินค้าที่เลือกไม่สามารถขายได้แล้วหลังจาก") & " " & Format(tmpExpireDateTime, clsUtilData.StringFormat_Time)
                            Return False
                        End If
                    End If
                Else
                    If Not (IsMatchPromotionTime(dateTimeNow, tmpEnableDateTime.Hour, tmpEnableDateTime.Minute, tmpExpireDateTime.Hour, tmpExpireDateTime.Minute, waitingPromoTime)) Then
                        resultText = GetLanguageText(5, 51, "สินค้าที่เลือกสามารถขายระหว่างช่วงเวลา") & " " & Format(tmpEnableDateTime, clsUtilData.StringFormat_Time) & " " & GetLanguageText(5, 52, "ถึง") & " " & Format(tmpExpireDateTime, clsUtilData.StringFormat_Time)
                        Return False
                    End If
                End If
            End If
        End If

        'ตรวจสอบวันทุกๆ สัปดาห์
        If productEnableExpireTime.EnableDayString <> "" Then
            ' Weekdays are comma-separated numbers where 1 is Sunday and 7 is Saturday, because
            ' .NET DayOfWeek counts Sunday as 0 and one is added. Non-numeric entries are ignored.
            ' For example, "1,7" allows sales only on weekends.
            Dim tmpDay() As String = Split(productEnableExpireTime.EnableDayString, ",")

            Dim dayMatched As Boolean = False
            Dim currentDayOfWeek As Integer = POSCurrentDate.DayOfWeek + 1

            For i As Integer = 0 To tmpDay.Length - 1
                If IsNumeric(tmpDay(i)) = True Then
                    If CInt(tmpDay(i)) = currentDayOfWeek Then
                        dayMatched = True
                    End If
                End If
            Next

            If dayMatched = False Then
                resultText = GetLanguageText(5, 41, "ไม่อนุญาตให้ขายสินค้านี้ในวันนี้ได้")
                Return False
            End If
        End If

        ' The out-of-stock flag blocks the add only when the out-of-stock mode is DoesntSale.
        ' Under any other mode the flag is not checked here.
        If POSOutOfStockType = OutOfStockProduct.DoesntSale And isOutOfStock = 1 Then 'สินค้า ถ้าสินค้าหมดชั่วคราวห้ามไม่ให้หยิบไปเพิ่มในบิล
            resultText = GetLanguageText(1, 82, "สินค้าที่เลือกหมดชั่วคราวทำให้ไม่สามารถเพิ่มสินค้าได้")
            Return False
        End If

        'ห้ามสั่งสินค้าพร้อมกัน
        If POSCheckProductCanOrderTogetherFeature = True Then
            ' Lists products already on this transaction that may not be ordered with this one.
            ' Only the first conflicting product is named in the message.
            Dim dtProductNotOrderTogether As DataTable = POSManageTransaction.NotOrderTogether_ListProductCanNotOrderTogetherWithThisProductFromOrderDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, productID)
            If dtProductNotOrderTogether.Rows.Count <> 0 Then
                resultText = GetLanguageText(5, 55, "ไม่อนุญาตให้สั่ง") & " " & productName & " " & GetLanguageText(5, 56, "ร่วมกับ") & " " & dtProductNotOrderTogether.Rows(0).Item("ProductName")
                Return False
            End If
        End If

        resultText = ""
        Return True
    End Function

#End Region

    ''' <summary>
    ''' selGroupNo is forced to 0 when the order detail table has no OrderGroupID column, so no
    ''' group number reaches a table that cannot hold it. Both names are reset to empty and then
    ''' filled from the group mapping when a row exists. A DBNull field leaves its name empty.
    ''' </summary>
    Private Sub CheckAndSetOrderGroupNoWhenAddOrder(ByVal clsVariable As ClassGlobalVariable, ByRef selGroupNo As Integer, ByRef strGroupNoName As String, ByRef strGroupNoShortName As String)
        If selGroupNo <> 0 Then
            If HasFieldInDataTable(dtOrderDetailField, "OrderGroupID") = False Then selGroupNo = 0
        End If

        strGroupNoName = ""
        strGroupNoShortName = ""
        If selGroupNo <> 0 Then
            Dim dtGroupNoData As DataTable = POSManageTransaction.GetOrderGroupNoMapping(clsVariable.POSDBUtil, clsVariable.POSConn, selGroupNo)
            If dtGroupNoData.Rows.Count <> 0 Then
                If Not IsDBNull(dtGroupNoData.Rows(0).Item("GroupNoName")) Then
                    strGroupNoName = dtGroupNoData.Rows(0).Item("GroupNoName")
                End If
                If Not IsDBNull(dtGroupNoData.Rows(0).Item("GroupNoShortName")) Then
                    strGroupNoShortName = dtGroupNoData.Rows(0).Item("GroupNoShortName")
                End If
            End If
        End If
    End Sub

#Region "Out Of Stock Feature"

    ''' <summary>
    ''' For a set (type 1), the product list holds the set itself first, then each component. Each
    ''' component's amount is addAmount × its ProductAmount, so adding 2 sets that contain 3 of item
    ''' X checks 6 of X. Other types check only the product and return an empty dtProductInSet.
    ''' dtCurrentStock and dtProductInSet go back ByRef so they can be passed to
    ''' UpdateOutOfStockForCountdownStockWhenAddOrder.
    ''' </summary>
    Friend Function CheckValidAddProductForCountdownStock(ByVal clsVariable As ClassGlobalVariable, ByVal productID As Integer, ByVal productSetType As Integer, ByVal addAmount As Decimal, ByVal saleMode As Integer, ByRef dtCurrentStock As DataTable, ByRef dtProductInSet As DataTable, ByRef resultText As String) As Boolean

        Select Case productSetType
            Case 1
                'สินค้าเป็นเซ็ต ดึงรายการสินค้าภายในเซ็ต
                dtProductInSet = POSProductSQL.GetProductInProductSet(clsVariable.POSDBUtil, clsVariable.POSConn, productID, POSCurrentDate, saleMode)
                Dim productList(0) As Integer
                productList(0) = productID

                Dim addAmountList(0) As Decimal
                addAmountList(0) = addAmount

                For i As Integer = 0 To dtProductInSet.Rows.Count - 1
                    ' ReDim Preserve grows both arrays by one for each component, keeping a
                    ' product and its amount at the same index.
                    ReDim Preserve productList(productList.Length)
                    productList(productList.Length - 1) = dtProductInSet.Rows(i).Item("ProductID")

                    ReDim Preserve addAmountList(addAmountList.Length)
                    addAmountList(addAmountList.Length - 1) = addAmount * dtProductInSet.Rows(i).Item("ProductAmount")
                Next

                Return CheckOutOfStockProductForCountDownStockForGroupOfProduct(clsVariable, productList, addAmountList, dtCurrentStock, resultText)
            Case Else
                dtProductInSet = New DataTable
                Return CheckOutOfStockProductForCountDownStockForProduct(clsVariable, productID, addAmount, dtCurrentStock, resultText)
        End Select
    End Function

    ''' <summary>
    ''' Works only in countdown-stock mode. It subtracts from the stock snapshot it is given instead
    ''' of re-reading the stock, and clamps the result at 0. For example, 5 in stock minus 6 stores
    ''' 0. Writes go through the caller's dbTrans, so they commit or roll back with the order.
    ''' Products with no row in the snapshot are skipped.
    ''' </summary>
    Friend Sub UpdateOutOfStockForCountdownStockWhenAddOrder(ByVal clsVariable As ClassGlobalVariable, ByVal dbTrans As MySqlTransaction, ByVal dtCurrentOutOfStock As DataTable, _
                                                             ByVal productID As Integer, ByVal amount As Decimal, ByVal dtProductInSet As DataTable, ByVal updateStaffID As Integer, ByVal updateDate As String)
        If POSOutOfStockType = OutOfStockProduct.CountDownStock Then
            Dim currentStock As Decimal
            Dim selectedRow() As DataRow = dtCurrentOutOfStock.Select("ProductID = " & productID)
            If selectedRow.Length > 0 Then
                currentStock = selectedRow(0).Item("CurrentStock") - amount
                If currentStock < 0 Then currentStock = 0

                UpdateOutOfStockProduct(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, productID, POSShopID, currentStock, updateDate, updateStaffID)
            End If

            'ถ้าสินค้าเป็นเซ็ต หาสินค้าที่อยู่ในเซ็ต
            For i As Integer = 0 To dtProductInSet.Rows.Count - 1
                selectedRow = dtCurrentOutOfStock.Select("ProductID = " & dtProductInSet.Rows(i).Item("ProductID"))
                If selectedRow.Length > 0 Then
                    ' Each component is reduced by the set amount times its ProductAmount, the
                    ' same multiplier used in the stock check.
                    currentStock = selectedRow(0).Item("CurrentStock") - (amount * dtProductInSet.Rows(i).Item("ProductAmount"))
                    If currentStock < 0 Then currentStock = 0
                    UpdateOutOfStockProduct(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, dtProductInSet.Rows(i).Item("ProductID"), POSShopID, currentStock, updateDate, updateStaffID)
                End If
            Next
        End If
    End Sub

#End Region

    Friend Sub AddCommentListIntoDB(ByVal clsVariable As ClassGlobalVariable, ByVal dbTrans As MySqlTransaction, ByVal transDetail As Data_TransactionDetail, ByVal commentForOrderID As Integer, _
                                    ByVal seatID As Integer, ByVal orderGroupNo As Integer, ByVal saleMode As Integer,
                                    ByVal orderStatus As Integer, ByVal printStatus As Integer, ByVal totalPriceRoundingType As Integer, ByVal addUpdateDateTime As String, _
                                    ByVal currentOrderCommentID As Integer(), ByVal addCommentList As List(Of OrderCommentDetail_Data))
        ' Any existing comment rows and their links are deleted first, so the call replaces the
        ' comment list instead of appending to it. An empty currentOrderCommentID array deletes
        ' nothing.
        If currentOrderCommentID.Length > 0 Then
            DeleteOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, currentOrderCommentID, transDetail.TransactionID, transDetail.ComputerID)
            DeleteCommentForOrderInCommentLink(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, commentForOrderID, transDetail.TransactionID, transDetail.ComputerID)
        End If

        Dim commentOrderID As Integer
        For Each aCommentItem As OrderCommentDetail_Data In addCommentList
            ' A CommentType of 0 is replaced by 15 before it is written to both the order row and
            ' the link row.
            If aCommentItem.CommentType = 0 Then aCommentItem.CommentType = 15
            ' Each comment gets its own order ID and order detail row, with CommentID in the
            ' product position. A link row then ties that row to commentForOrderID, all inside
            ' dbTrans.
            commentOrderID = GetNewOrderID(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, transDetail.TransactionID, transDetail.ComputerID)
            AddNewOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, commentOrderID, transDetail.TransactionID, transDetail.ComputerID, aCommentItem.CommentID, aCommentItem.Amount, aCommentItem.RetailPrice, aCommentItem.Price, aCommentItem.MinimumPrice, aCommentItem.DiscountAllow, "", aCommentItem.VATType, aCommentItem.PromotionID, aCommentItem.PromotionNID, aCommentItem.CommentType, orderStatus, saleMode, aCommentItem.HasServiceCharge, printStatus, POSStaffData.iStaffID, POSComputerID, transDetail.TableID, seatID, orderGroupNo, addUpdateDateTime, totalPriceRoundingType, dtOrderDetailField)
            AddNewOrderCommentLink(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, commentOrderID, transDetail.TransactionID, transDetail.ComputerID, aCommentItem.CommentID, aCommentItem.CommentCode, aCommentItem.Amount, aCommentItem.CommentType, POSShopID, commentForOrderID)
        Next
    End Sub

End Module
