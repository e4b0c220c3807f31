' Computes coupon discounts for one transaction, working through either the price-promotion coupon
' list or the ordinary coupon list. Each coupon first passes an optional minimum-spend check. Its
' discount then comes either from an NPromotion calculator or from a row-by-row pass over
' promotion detail rows, which updates each order's discount and price. Per-order detail rows and
' one pay-by-voucher row per coupon are built as comma-separated value strings in StringBuilders
' and inserted in batches. Earlier pay-by-voucher coupon rows are deleted before any insert, so a
' recalculation replaces them rather than adding to them.
Imports POSMySQL
Imports System.Text

Imports POSTypeClass
Imports pRoMiSeStaffQueue
Imports POSPrintJobOrder.ClassPrintJobOrder
Imports POSPrintJobOrder.ClassPrintJobOrder.clsDetail
Imports POSManagePTTFeature.ManagePTTFeatureModule
Imports POSLinkToOtherSystem.LinkToOtherSystemModule
Imports POSAuthorizeAndMessageModule.AuthorizeAndMessageModule
Imports POSCreateCouponVoucherNo.CreateCouponVoucherNoModule
Imports POSPayByVoucherAPI.APIUsePayByVoucherModule
Imports POSEVoucherModule.EVoucherModule
Imports POSPromotionProperty
Imports POSCAsianFeature.CAsianFeatureModule

Partial Module CalculateDiscountModule

#Region "CalculateDiscountModule For Each CouponType"

    ''' <summary>
    ''' Walks the chosen coupon list in order, so earlier coupons change order prices and
    ''' discount-allow flags before later coupons are calculated. transOrderID is overwritten for
    ''' each coupon. The only return is True at the end, and exceptions from database calls are not
    ''' caught here.
    ''' </summary>
    Private Function CalculateCouponDiscount(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal transOrderID As String, _
                                        ByVal calculateOrder As Integer, ByVal isCalculateCouponForPricePromotion As Boolean) As Boolean

        ' Number of pay-by-voucher value strings waiting in
        ' payByVoucherPromotionInfoForInsertDatabase since the last flush.
        Dim countForInsert As Integer = 0
        Dim couponDetailCount As Integer
        ' Set to 2 or 4, matching discountCalculateID, when buffered order updates are applied
        ' from the temp table.
        Dim paybyvoucher_CouponNPADD As Integer
        ' Per-row flag (1 or 0) passed to the price-promotion order update and to its temp-table
        ' equivalent.
        Dim allowCalculateCouponNPADD As Integer
        ' Tags every detail row and pay-by-voucher row: 2 for price-promotion coupons, 4 for
        ' ordinary coupons.
        Dim discountCalculateID As Integer
        Dim couponDetailList As List(Of CouponDetail_Data)

        ' The price-promotion path also clears its earlier order promotion detail rows here; the
        ' ordinary path clears no detail rows in this method.
        If isCalculateCouponForPricePromotion = True Then
            couponDetailList = transDetail.TransactionDiscountDetail.CouponPricePromotionList
            discountCalculateID = 2
            POSDiscountMySQL.DeleteDataInOrderPromotionDetailFrontForCouponPricePromotion(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)
        Else
            couponDetailList = transDetail.TransactionDiscountDetail.CouponDetailList
            discountCalculateID = 4
        End If

        ' Logs once per call, and only when logging is on and there is at least one coupon.
        If FrontUtil.clsUtilData.POSSaveToLogFile = True And couponDetailList.Count > 0 Then
            Dim calculateMsg As String
            If isCalculateCouponForPricePromotion = True Then
                calculateMsg = "Calculate Coupon Discount For Price Promotion"
            Else
                calculateMsg = "Calculate Coupon Discount"
            End If
            FrontUtil.clsUtilData.WriteDataToLogFile(calculateMsg, "")
        End If

        ' Removes the pay-by-voucher rows that an earlier calculation wrote for this coupon kind,
        ' so the inserts at the end of the loop do not duplicate them.
        If isCalculateCouponForPricePromotion = True Then
            POSDiscountMySQL.DeleteCouponPricePromotionInPayByVoucherFront(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)
        Else
            POSDiscountMySQL.DeleteCouponInPayByVoucherFront(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)
        End If

        Dim orderPromotionInfoForInsertDatabase As New StringBuilder
        Dim payByVoucherPromotionInfoForInsertDatabase As New StringBuilder
        Dim calculateDiscountForInsertDatabase As New StringBuilder
        ' Number of detail value strings waiting in calculateDiscountForInsertDatabase. It carries
        ' over from one coupon to the next until a flush resets it.
        Dim countToInsertDetailOrderRecord As Integer = 0
        Dim overPrice As Boolean
        Dim overAmount As Decimal
        Dim orderCount As Integer
        ' True when this coupon's row updates are buffered in the temp table instead of being
        ' applied one row at a time.
        Dim hasUseOrderUpdateDiscountTable As Boolean

        Dim orderAllowCalculateCouponNPADD As String = ""
        Dim orderAllowCalculateCouponNPADD2 As String = ""
        ' Keeps the caller's order ID, because transOrderID is replaced for each coupon by a
        ' manual price-group lookup.
        Dim orderIDApply As String = transOrderID
        For couponDetailCount = 0 To couponDetailList.Count - 1
            Dim couponDetail As CouponDetail_Data = couponDetailList.Item(couponDetailCount)
            ' Reset to 0 so UseAmount ends up as this calculation's total discount and does not
            ' grow across recalculations.
            couponDetail.UseAmount = 0

            '##################################################### Change Code For Customer Accept
            Dim exemptVATRatio As Decimal
            ' A nonzero CouponPromoExemptVAT scales every row discount by a ratio. Otherwise the
            ' ratio is 1 and discounts are unchanged.
            If couponDetail.CouponPromoExemptVAT <> 0 Then
                exemptVATRatio = GetSCDCalculateDiscountRatio(clsVariable, transDetail, couponDetail.IsManualSelectPromotion)
            Else
                exemptVATRatio = 1
            End If
            '##################################################### 

            If couponDetail.IsManualSelectPromotion = 1 Then
                'Find Order For Each Promotion Group
                transOrderID = POSDiscountMySQL.GetOrderApplyForThisPriceGroupInSelectPromotion(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, orderIDApply, discountCalculateID, couponDetail.PriceGroupID, couponDetailCount)
            Else
                ' Coupons not manually selected all use the caller's original order ID.
                transOrderID = orderIDApply
            End If

            ' Minimum-spend check. Example: OverPrice 500 and a computed total of 480 gives
            ' overPrice False. The coupon is skipped, but it still gets a pay-by-voucher row with
            ' UseAmount 0.
            If couponDetail.OverPrice > 0 Then
                ' The coupon's promotion property decides whether the total compared against
                ' OverPrice includes service charge.
                Dim isNotIncludeServiceCharge As Integer = PromotionFormat_Data.GetOverPriceIncludeServiceCharge(couponDetail.CouponPromotionProperty)

                overAmount = POSDiscountMySQL.GetCalculateTotalPrice(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, transOrderID, FrontUtil.clsUtilData.POSShopVAT, FrontUtil.clsUtilData.POSServiceCharge, FrontUtil.clsUtilData.POSServiceChargeRoundType, isNotIncludeServiceCharge)
                If overAmount >= couponDetail.OverPrice Then
                    overPrice = True
                Else
                    overPrice = False
                End If
            Else
                ' An OverPrice of 0 or less means no threshold, so the coupon always applies.
                overPrice = True
            End If

            If overPrice = True Then
                ' Types 1 to 99 go to an NPromotion calculator. Types 0 and 100 use the row-based
                ' pass below. Any other value gets an empty table and adds no discount.
                If couponDetail.PromotionAmounType > 0 And couponDetail.PromotionAmounType < 100 Then
                    'Use NPromotion Calculate Discount
                    If clsVariable.isUseNPromotionVersion5 = True Then
                        ' The flag picks version 5 or version 6. The returned value becomes the
                        ' coupon's UseAmount directly, with no row loop here.
                        couponDetail.UseAmount = CalculateNPromotionVersion5.CalculateNPromotion(clsVariable, transDetail.TransactionID, transDetail.ComputerID, transOrderID, _
                                                         transDetail.SaleDate, transDetail.SaleMode, transDetail.TableID, couponDetail.PriceGroupID, _
                                                         DiscountType.COUPONPRICEPROMOTION, transDetail.TransactionDiscountDetail.CalculateDiscountFrom, _
                                                         couponDetail.CouponID, couponDetail.CouponTypeID, couponDetailCount, calculateOrder)
                    Else
                        couponDetail.UseAmount = CalculateNPromotionVersion6.CalculateNPromotion(clsVariable, transDetail, transOrderID, couponDetail.PriceGroupID, DiscountType.COUPONPRICEPROMOTION, _
                                                                                                 couponDetail.PromotionAmounType, couponDetail.CouponDiscountFromMinPriceToMax, _
                                                                                                 couponDetail.CouponID, couponDetail.CouponTypeID, couponDetailCount, isCalculateCouponForPricePromotion, False, calculateOrder, _
                                                                                                 couponDetail.PriceFromTime, couponDetail.PriceToTime)
                    End If

                Else
                    'Use Old Promotion Calculate Discount
                    Dim dtPromotionDiscount As DataTable
                    If couponDetail.PromotionAmounType = 0 Then
                        ' Type 0 reads discount rows for the price group within the current order
                        ' scope.
                        dtPromotionDiscount = POSDiscountMySQL.GetPromotionDiscountDetail(clsVariable.POSDBUtil, clsVariable.POSConn, couponDetail.PriceGroupID, transDetail.TransactionID, transDetail.ComputerID, transOrderID, DiscountType.COUPONPRICEPROMOTION)
                    ElseIf couponDetail.PromotionAmounType = 100 Then
                        ' Type 100 reads rows with per-product discount settings, which are needed
                        ' for the AmountOrPercent branch below.
                        dtPromotionDiscount = POSDiscountMySQL.GetPromotionDiscountDetailForEachProduct(clsVariable.POSDBUtil, clsVariable.POSConn, couponDetail.PriceGroupID, transDetail.TransactionID, transDetail.ComputerID, transOrderID)
                    Else
                        dtPromotionDiscount = New DataTable
                    End If

                    ' When enabled, drops rows whose order time falls outside the coupon's
                    ' PriceFromTime to PriceToTime window before any discount is computed.
                    If FrontUtil.clsUtilData.POSCalculatePromotionBaseOnSubmitDateTime = True Then
                        RetrieveOnlyOrderMatchPromotionTime(couponDetail.PriceFromTime, couponDetail.PriceToTime, dtPromotionDiscount)
                    End If

                    ' Large row sets, with the feature enabled, switch to buffering updates into
                    ' the temp table and applying them in one step after the loop. The temp rows
                    ' for this computer are cleared first.
                    If dtPromotionDiscount.Rows.Count > NOROW_FORUSEORDERUPDATEDISCOUNTTABLE And FrontUtil.clsUtilData.POSHasOrderUpdateDiscountPriceTable = True Then

                        hasUseOrderUpdateDiscountTable = True

                        'Delete Old data from Order Update Discount Price
                        POSDiscountMySQL.DeleteOrderUpdateDiscountPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, 0, FrontUtil.clsUtilData.POSComputerID)

                    Else

                        hasUseOrderUpdateDiscountTable = False

                    End If

                    'Calculate Discount
                    Dim stringForOrderUpdateDiscountPriceCalculateTemp As New StringBuilder

                    ' For each row: compute a discount, scale it for VAT exemption, cap it at the
                    ' minimum price, update the order, then queue a detail row.
                    For orderCount = 0 To dtPromotionDiscount.Rows.Count - 1
                        Dim orderProductAmount As Decimal = dtPromotionDiscount.Rows(orderCount).Item("ProductAmount")
                        Dim orderCalculatePrice As Decimal = dtPromotionDiscount.Rows(orderCount).Item("CalculatePrice")
                        Dim discountPriceAmount As Decimal

                        ' A positive DiscountAmount is a fixed-amount rule, otherwise
                        ' DiscountPercent applies. For fixed amounts, only type 100 produces a
                        ' discount.
                        If dtPromotionDiscount.Rows(orderCount).Item("DiscountAmount") > 0 Then
                            If couponDetail.PromotionAmounType = 100 Then
                                If dtPromotionDiscount.Rows(orderCount).Item("AmountOrPercent") = 2 Then
                                    ' AmountOrPercent 2 treats DiscountAmount as a unit selling
                                    ' price. Example: CalculatePrice 300, DiscountAmount 80 and
                                    ' quantity 2 give a discount of 300 - 160 = 140. A negative
                                    ' result is raised to 0.
                                    discountPriceAmount = dtPromotionDiscount.Rows(orderCount).Item("CalculatePrice") - (dtPromotionDiscount.Rows(orderCount).Item("DiscountAmount") * orderProductAmount)
                                    discountPriceAmount = RoundingPrice(discountPriceAmount, FrontUtil.clsUtilData.POSEachDiscountRoundType, ROUNDTO_1, FrontUtil.clsUtilData.POSNoDigitForRoundingDecimal)
                                    If discountPriceAmount < 0 Then discountPriceAmount = 0
                                Else
                                    ' Any other AmountOrPercent value treats DiscountAmount as a
                                    ' per-unit discount. Example: 20 × 3 = 60 before rounding.
                                    discountPriceAmount = RoundingPrice(dtPromotionDiscount.Rows(orderCount).Item("DiscountAmount") * orderProductAmount, FrontUtil.clsUtilData.POSEachDiscountRoundType, ROUNDTO_1, FrontUtil.clsUtilData.POSNoDigitForRoundingDecimal)
                                End If
                            Else
                                ' Nothing assigned to a Decimal is 0, so type-0 rows with a fixed
                                ' amount get no discount.
                                discountPriceAmount = Nothing
                            End If
                        Else
                            ' Percent rule. Example: CalculatePrice 250 at 10% gives 25 before
                            ' rounding.
                            discountPriceAmount = RoundingPrice(orderCalculatePrice * dtPromotionDiscount.Rows(orderCount).Item("DiscountPercent") / 100, FrontUtil.clsUtilData.POSEachDiscountRoundType, ROUNDTO_1, FrontUtil.clsUtilData.POSNoDigitForRoundingDecimal)
                        End If
                        '##################################################### Change Code For Customer Accept
                        If couponDetail.CouponPromoExemptVAT <> 0 Then
                            ' Scaled after rounding, so the scaled discount is not rounded again
                            ' before it is used.
                            discountPriceAmount *= exemptVATRatio
                        End If
                        '##################################################### Change Code For Customer Accept
                        orderCalculatePrice = dtPromotionDiscount.Rows(orderCount).Item("CalculatePrice") - discountPriceAmount

                        ' Floors the price at MinimumPrice and shrinks the discount to match.
                        ' Example: CalculatePrice 100, discount 95 and MinimumPrice 10 give a
                        ' price of 10 and a discount of 90.
                        If orderCalculatePrice <= dtPromotionDiscount.Rows(orderCount).Item("MinimumPrice") Then
                            orderCalculatePrice = RoundingPrice(dtPromotionDiscount.Rows(orderCount).Item("MinimumPrice"), FrontUtil.clsUtilData.POSEachDiscountRoundType, ROUNDTO_1, FrontUtil.clsUtilData.POSNoDigitForRoundingDecimal)
                            discountPriceAmount = dtPromotionDiscount.Rows(orderCount).Item("CalculatePrice") - orderCalculatePrice
                        End If

                        If isCalculateCouponForPricePromotion = True Then
                            ' Starts at 1 and drops to 0 when either AllowOtherPromo or
                            ' AllowOtherPromoSameLV is 0 or 2.
                            allowCalculateCouponNPADD = 1

                            Select Case couponDetail.AllowOtherPromo
                                Case 0, 2
                                    allowCalculateCouponNPADD = 0
                            End Select

                            Select Case couponDetail.AllowOtherPromoSameLV
                                Case 0, 2
                                    allowCalculateCouponNPADD = 0
                            End Select

                            If hasUseOrderUpdateDiscountTable = False Then
                                ' Direct update, one statement per row, used when the temp table
                                ' is not in use.
                                POSDiscountMySQL.UpdatePriceNPromotionDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, discountPriceAmount, orderCalculatePrice, transDetail.TransactionID, transDetail.ComputerID, dtPromotionDiscount.Rows(orderCount).Item("OrderID"), allowCalculateCouponNPADD)
                            Else
                                ' Buffered with code 2. The two zeros take the place of percent
                                ' and amount, which this path does not store.
                                stringForOrderUpdateDiscountPriceCalculateTemp.Append(POSDiscountMySQL.StringForOrderUpdateDiscountPriceCalculateTemp(transDetail.TransactionID, transDetail.ComputerID, dtPromotionDiscount.Rows(orderCount).Item("OrderID"), FrontUtil.clsUtilData.POSComputerID, 2, discountPriceAmount, orderCalculatePrice, 0, 0, allowCalculateCouponNPADD) & ", ")
                            End If
                        Else
                            If hasUseOrderUpdateDiscountTable = False Then
                                ' Ordinary coupons also store the row's percent and amount
                                ' settings alongside the discount and new price.
                                POSDiscountMySQL.UpdateCouponDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, dtPromotionDiscount.Rows(orderCount).Item("OrderID"), transDetail.TransactionID, transDetail.ComputerID, dtPromotionDiscount.Rows(orderCount).Item("DiscountPercent"), dtPromotionDiscount.Rows(orderCount).Item("DiscountAmount"), discountPriceAmount, orderCalculatePrice)
                            Else
                                ' Buffered with code 4 and a fixed flag of 1.
                                stringForOrderUpdateDiscountPriceCalculateTemp.Append(POSDiscountMySQL.StringForOrderUpdateDiscountPriceCalculateTemp(transDetail.TransactionID, transDetail.ComputerID, dtPromotionDiscount.Rows(orderCount).Item("OrderID"), FrontUtil.clsUtilData.POSComputerID, 4, discountPriceAmount, orderCalculatePrice, dtPromotionDiscount.Rows(orderCount).Item("DiscountPercent"), dtPromotionDiscount.Rows(orderCount).Item("DiscountAmount"), 1) & ", ")
                            End If
                        End If

                        'Seperate Coupon Detail
                        calculateDiscountForInsertDatabase.Append(POSDiscountMySQL.StringForInsertInOrderPromotionDetailFront(transDetail.TransactionID, _
                                                        transDetail.ComputerID, dtPromotionDiscount.Rows(orderCount).Item("OrderID"), couponDetail.CouponID, couponDetail.CouponTypeID, discountCalculateID, couponDetailCount, calculateOrder, couponDetail.PriceGroupID, 0, discountPriceAmount, orderCalculatePrice) & ", ")

                        countToInsertDetailOrderRecord += 1
                        ' The coupon's UseAmount is the sum of its capped, VAT-scaled row
                        ' discounts.
                        couponDetail.UseAmount += discountPriceAmount

                        ' Collects only the orders this coupon touched. These orders are later
                        ' marked as not accepting other promotions.
                        If couponDetail.AllowOtherPromo = 2 Then
                            orderAllowCalculateCouponNPADD = orderAllowCalculateCouponNPADD & (dtPromotionDiscount.Rows(orderCount).Item("OrderID") & ", ")
                        End If

                        If couponDetail.AllowOtherPromoSameLV = 2 Then
                            orderAllowCalculateCouponNPADD2 = orderAllowCalculateCouponNPADD2 & (dtPromotionDiscount.Rows(orderCount).Item("OrderID") & ", ")
                        End If

                        ' Flushes after more than NOROW_INSERTORDERPROMOTIONDISCOUNTDETAIL rows.
                        ' Mid cuts the trailing ", " so the batch forms a valid value list.
                        If countToInsertDetailOrderRecord > NOROW_INSERTORDERPROMOTIONDISCOUNTDETAIL Then
                            Dim stringForInsert As String = calculateDiscountForInsertDatabase.ToString
                            If stringForInsert <> "" Then
                                POSDiscountMySQL.InsertGroupOfDataInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, Mid(stringForInsert, 1, Len(stringForInsert) - 2))
                            End If

                            ' Buffered order updates are flushed at the same moment, so both
                            ' builders restart empty together.
                            If hasUseOrderUpdateDiscountTable = True Then
                                stringForInsert = stringForOrderUpdateDiscountPriceCalculateTemp.ToString
                                If stringForInsert <> "" Then
                                    POSDiscountMySQL.InsertGroupOfOrderUpdateDiscountPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, Mid(stringForInsert, 1, Len(stringForInsert) - 2))
                                End If
                                stringForOrderUpdateDiscountPriceCalculateTemp = New StringBuilder
                            End If

                            calculateDiscountForInsertDatabase = New StringBuilder
                            countToInsertDetailOrderRecord = 0
                        End If
                    Next

                    ' After the row loop, flushes the remaining buffered updates and then applies
                    ' them to the orders from the temp table.
                    If hasUseOrderUpdateDiscountTable = True Then

                        Dim stringForInsert As String = stringForOrderUpdateDiscountPriceCalculateTemp.ToString
                        If stringForInsert <> "" Then
                            POSDiscountMySQL.InsertGroupOfOrderUpdateDiscountPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, Mid(stringForInsert, 1, Len(stringForInsert) - 2))
                        End If

                        stringForOrderUpdateDiscountPriceCalculateTemp = New StringBuilder

                        If isCalculateCouponForPricePromotion = True Then
                            ' The code follows the coupon kind, matching the codes used in the
                            ' buffered strings above.
                            paybyvoucher_CouponNPADD = 2
                        Else
                            paybyvoucher_CouponNPADD = 4
                        End If

                        POSDiscountMySQL.UpdateCalculatePriceAndClearDataFromOrderUpdateDiscountPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, paybyvoucher_CouponNPADD, Nothing, FrontUtil.clsUtilData.POSComputerID)

                    End If
                    ' AllowOtherPromo 0 blocks other discounts on the whole current order scope. A
                    ' value of 2 blocks only the orders this coupon discounted. Other values
                    ' change nothing. The final False selects the general flag, not the same-level
                    ' one.
                    Select Case couponDetail.AllowOtherPromo

                        Case 0
                            POSDiscountMySQL.UpdateDiscountAllowInOrderCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, Nothing, transDetail.TransactionID, transDetail.ComputerID, transOrderID, False)

                        Case 2
                            If orderAllowCalculateCouponNPADD <> "" Then
                                ' Removes the trailing ", " before the ID list is passed on.
                                orderAllowCalculateCouponNPADD = Mid(orderAllowCalculateCouponNPADD, 1, Len(orderAllowCalculateCouponNPADD) - 2)
                                POSDiscountMySQL.UpdateDiscountAllowInOrderCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, Nothing, transDetail.TransactionID, transDetail.ComputerID, orderAllowCalculateCouponNPADD, False)
                                ' Cleared so the next coupon's list starts empty.
                                orderAllowCalculateCouponNPADD = ""
                            End If

                    End Select

                    ' Same rule as above, applied to the same-level flag, which is selected by the
                    ' final True.
                    Select Case couponDetail.AllowOtherPromoSameLV

                        Case 0

                            POSDiscountMySQL.UpdateDiscountAllowInOrderCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, Nothing, transDetail.TransactionID, transDetail.ComputerID, transOrderID, True)

                        Case 2

                            If orderAllowCalculateCouponNPADD2 <> "" Then
                                orderAllowCalculateCouponNPADD2 = Mid(orderAllowCalculateCouponNPADD2, 1, Len(orderAllowCalculateCouponNPADD2) - 2)
                                POSDiscountMySQL.UpdateDiscountAllowInOrderCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, Nothing, transDetail.TransactionID, transDetail.ComputerID, orderAllowCalculateCouponNPADD2, True)
                                orderAllowCalculateCouponNPADD2 = ""
                            End If

                    End Select

                End If
            End If

            ' The remaining detail strings, which may come from several coupons, are inserted only
            ' after the last coupon. Coupons in between flush only through the threshold inside
            ' the row loop.
            If couponDetailCount = couponDetailList.Count - 1 Then
                Dim stringForInsert As String = calculateDiscountForInsertDatabase.ToString
                If stringForInsert <> "" Then
                    POSDiscountMySQL.InsertGroupOfDataInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, Mid(stringForInsert, 1, Len(stringForInsert) - 2))
                End If

                calculateDiscountForInsertDatabase = New StringBuilder
                countToInsertDetailOrderRecord = 0
            End If

            ' Queues one pay-by-voucher row per coupon, holding UseAmount even when it is 0. The
            ' column layout comes from dtPayByVoucherField.
            payByVoucherPromotionInfoForInsertDatabase.Append(POSDiscountMySQL.StringForCouponInPayByVoucherFront(FrontUtil.clsUtilData.dtPayByVoucherField, couponDetail.CouponTypeID, couponDetail.CouponID, couponDetail.CouponComputerID, couponDetail.PriceGroupID, _
                                                                                                    couponDetail.UseAmount, couponDetail.CouponNo, _
                                                                                                    couponDetail.IsReuse, _
                                                                                                    couponDetail.ReferenceNo, couponDetail.ReferenceFromPTTCard, _
                                                                                                    couponDetail.AuthorizeStaffID, couponDetail.AuthorizeReason, _
                                                                                                    transDetail.TransactionID, transDetail.ComputerID, discountCalculateID) & ", ")

            countForInsert += 1
            ' Flushes after more than 100 queued coupons, or at the last coupon, with the trailing
            ' ", " removed.
            If countForInsert > 100 Or couponDetailCount = couponDetailList.Count - 1 Then
                Dim stringForInsert As String = payByVoucherPromotionInfoForInsertDatabase.ToString
                If stringForInsert <> "" Then
                    POSDiscountMySQL.InsertGroupOfCouponInPayByVoucherFront(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.dtPayByVoucherField, Mid(stringForInsert, 1, Len(stringForInsert) - 2))
                End If
                payByVoucherPromotionInfoForInsertDatabase = New StringBuilder
                countForInsert = 0
            End If
        Next
        ' Reached whether or not any coupon produced a discount, including when the list is empty.
        Return True
    End Function
#End Region

End Module
