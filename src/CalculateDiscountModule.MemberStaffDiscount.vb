' Applies member and staff price-group discounts to the orders of one transaction and writes each
' order's discount and net price back through POSDiscountMySQL. Both routines follow the same
' path. They may narrow the order list to manually selected orders, then stop if the transaction
' total is below the over-price threshold. Amount types 1 to 99 go to the N-Promotion engine;
' otherwise one row per order is loaded, its discount computed and clamped to the minimum price,
' and the result saved. Large row sets are buffered into a temporary update table and applied once
' after the last row. Finally, orders may be flagged as not accepting other discounts.
Option Strict Off
Option Explicit On

Imports POSTypeClass

Imports System.Data

Partial Module CalculateDiscountModule
    ''' <summary>
    ''' Member variant. transOrderID is ByVal, so narrowing it below affects only this call.
    ''' calculateOrder is passed through to every promotion-detail row and to the N-Promotion
    ''' engine.
    ''' </summary>
    Private Sub CalculateMemberDiscount(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal transOrderID As String, ByVal calculateOrder As Integer)
        Dim addOtherPromotion As Boolean = False

        ' With manual selection, the order list is replaced by the orders returned for this price
        ' group. The 1 passed here is the member code; the staff routine passes 3. All later
        ' queries then see only those orders.
        If transDetail.TransactionDiscountDetail.MemberManualSelectPromotion = 1 Then
            'Select Promotion By Manual ---------------->

            transOrderID = POSDiscountMySQL.GetOrderApplyForThisPriceGroupInSelectPromotion(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, transOrderID, 1, transDetail.TransactionDiscountDetail.MemberPriceGroupID, 0)
        End If


        Dim productAmount As Decimal
        Dim discountAmount As Decimal
        Dim originalPrice As Decimal
        Dim calPrice As Decimal
        Dim promoDataTable As DataTable
        Dim cnt As Integer
        Dim isNotIncludeServiceCharge As Integer


        ' A threshold of zero or less skips the check entirely. Otherwise the transaction total is
        ' computed with shop VAT and service-charge settings, and the promotion property decides
        ' whether service charge is counted toward the threshold.
        If transDetail.TransactionDiscountDetail.MemberOverPrice > 0 Then
            'Check Over Price
            isNotIncludeServiceCharge = PromotionFormat_Data.GetOverPriceIncludeServiceCharge(transDetail.TransactionDiscountDetail.MemberPromotionProperty)
            calPrice = POSDiscountMySQL.GetCalculateTotalPrice(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, transOrderID, FrontUtil.clsUtilData.POSShopVAT, FrontUtil.clsUtilData.POSServiceCharge, FrontUtil.clsUtilData.POSServiceChargeType, isNotIncludeServiceCharge)
            ' The total must reach the threshold. For example, a threshold of 500 against a total
            ' of 499.99 leaves every order undiscounted.
            If calPrice < transDetail.TransactionDiscountDetail.MemberOverPrice Then
                Exit Sub
            End If
        End If

        ' Without a price group (ID of zero or less), nothing below runs, including the
        ' allow-other-promotion flagging.
        If transDetail.TransactionDiscountDetail.MemberPriceGroupID > 0 Then
            'Only Has Price Group

            If FrontUtil.clsUtilData.POSSaveToLogFile Then
                'Write Log
                FrontUtil.clsUtilData.WriteDataToLogFile("Calculate Member Discount", "")
            End If


            ' Amount types strictly between 0 and 100 are handled entirely by the N-Promotion
            ' engine. The configuration flag selects version 5 or version 6, and each takes a
            ' different argument set.
            If transDetail.TransactionDiscountDetail.MemberDiscountAmountType > 0 And transDetail.TransactionDiscountDetail.MemberDiscountAmountType < 100 Then
                'Use N-Promotion

                If clsVariable.isUseNPromotionVersion5 Then
                    CalculateNPromotionVersion5.CalculateNPromotion(clsVariable, transDetail.TransactionID, transDetail.ComputerID, transOrderID, transDetail.SaleDate, transDetail.SaleMode, transDetail.TableID, transDetail.TransactionDiscountDetail.MemberPriceGroupID, DiscountType.Member_DT, transDetail.TransactionDiscountDetail.CalculateDiscountFrom, calculateOrder)
                Else
                    CalculateNPromotionVersion6.CalculateNPromotion(clsVariable, transDetail, transOrderID, transDetail.TransactionDiscountDetail.MemberPriceGroupID, DiscountType.Member_DT, transDetail.TransactionDiscountDetail.MemberDiscountAmountType, transDetail.TransactionDiscountDetail.MemberDiscountFromMinPriceToMax, False, calculateOrder, transDetail.TransactionDiscountDetail.MemberPriceFromTime, transDetail.TransactionDiscountDetail.MemberPriceToTime)
                End If
                ' Returning here skips the row loop and the allow-other-promotion flagging, so
                ' those steps are left to the N-Promotion engine.
                Exit Sub
            End If


            ' Type 0 loads rows for a discount shared across the whole order list, and type 100
            ' loads per-product rows. Each row must supply ProductAmount, CalculatePrice,
            ' DiscountPercent, DiscountAmount, MinimumPrice and OrderID; type 100 rows also need
            ' AmountOrPercent.
            If transDetail.TransactionDiscountDetail.MemberDiscountAmountType = 0 Then
                promoDataTable = POSDiscountMySQL.GetPromotionDiscountDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionDiscountDetail.MemberPriceGroupID, transDetail.TransactionID, transDetail.ComputerID, transOrderID, DiscountType.Member_DT)    '2005-02-22
            ElseIf transDetail.TransactionDiscountDetail.MemberDiscountAmountType = 100 Then
                promoDataTable = POSDiscountMySQL.GetPromotionDiscountDetailForEachProduct(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionDiscountDetail.MemberPriceGroupID, transDetail.TransactionID, transDetail.ComputerID, transOrderID)
            Else
                ' Any other type gets an empty table. The loop then does nothing, but the
                ' allow-other-promotion step still runs.
                promoDataTable = New DataTable
            End If

            ' When promotions are judged by submit time, the table is filtered in place to orders
            ' inside the member price window before any discount is computed.
            If FrontUtil.clsUtilData.POSCalculatePromotionBaseOnSubmitDateTime Then
                RetrieveOnlyOrderMatchPromotionTime(transDetail.TransactionDiscountDetail.MemberPriceFromTime, transDetail.TransactionDiscountDetail.MemberPriceToTime, promoDataTable)
            End If

            Dim updateDiscountPriceViaOrderUpdateDiscountPriceCalculateTemp As Boolean
            ' Row counts above the threshold switch to batch mode, which also needs the temporary
            ' update table to exist. Old temp rows for this transaction and computer are deleted
            ' first, so stale values from an earlier run cannot be applied.
            If promoDataTable.Rows.Count > NOROW_FORUSEORDERUPDATEDISCOUNTTABLE And FrontUtil.clsUtilData.POSHasOrderUpdateDiscountPriceTable Then
                updateDiscountPriceViaOrderUpdateDiscountPriceCalculateTemp = True
                POSDiscountMySQL.DeleteOrderUpdateDiscountPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, 0, FrontUtil.clsUtilData.POSComputerID)
            Else
                updateDiscountPriceViaOrderUpdateDiscountPriceCalculateTemp = False
            End If

            Dim strForInsertInOrderDiscountMember As New Text.StringBuilder
            Dim strForInsertInOrderPromotionDetail As New Text.StringBuilder

            Dim noRow As Integer = 0
            Dim manySQL As String
            ' The value -1 marks the shared budget as not yet loaded. For type 0 it is read once
            ' from the first row with a positive fixed amount and then reduced row by row.
            Dim remainDiscountAmount As Decimal = -1
            Dim orderIDList As String = ""

            addOtherPromotion = False

            ' Each pass computes the row's discount, clamps it to the minimum price, saves or
            ' buffers the result, and flushes batches when full or on the last row.
            For cnt = 0 To promoDataTable.Rows.Count - 1
                productAmount = CType(promoDataTable.Rows(cnt).Item("ProductAmount"), Decimal)
                calPrice = CType(promoDataTable.Rows(cnt).Item("CalculatePrice"), Decimal)

                ' A non-zero percentage takes precedence over any fixed amount. For example,
                ' CalculatePrice 250 at 10 percent gives 25 before rounding with the shop's
                ' per-discount rounding settings.
                If promoDataTable.Rows(cnt).Item("DiscountPercent") <> 0 Then
                    discountAmount = pRoMiSeUtil.pRoMiSeUtil.RoundingPrice((calPrice * promoDataTable.Rows(cnt).Item("DiscountPercent")) / 100, FrontUtil.clsUtilData.POSEachDiscountRoundType, RoundTo.Baht, FrontUtil.clsUtilData.POSNoDigitForRoundingDecimal)
                ElseIf promoDataTable.Rows(cnt).Item("DiscountAmount") > 0 Then

                    ' Type 0 treats DiscountAmount as one budget spread over the orders in table
                    ' order. For example, a budget of 100 over rows priced 60 and 80 gives
                    ' discounts of 60, then 40, then 0 for every later row.
                    If transDetail.TransactionDiscountDetail.MemberDiscountAmountType = 0 Then
                        'Total Amount
                        If remainDiscountAmount = -1 Then
                            remainDiscountAmount = CType(promoDataTable.Rows(cnt).Item("DiscountAmount"), Decimal)
                        End If

                        ' This flag makes the budget shrink after each row, including rows
                        ' discounted by percentage once the flag is set.
                        addOtherPromotion = True
                    ElseIf transDetail.TransactionDiscountDetail.MemberDiscountAmountType = 100 Then
                        'Product Amount
                        If promoDataTable.Rows(cnt).Item("AmountOrPercent") = 2 Then
                            ' With AmountOrPercent 2, DiscountAmount acts as a fixed unit price,
                            ' and the discount is whatever exceeds it. For example, CalculatePrice
                            ' 300, unit price 80 and quantity 3 give 300 minus 240, a discount of
                            ' 60. When the fixed total reaches or exceeds the price, the result
                            ' clamps to 0 and no discount applies.
                            remainDiscountAmount = (calPrice - (promoDataTable.Rows(cnt).Item("DiscountAmount") * productAmount))
                            If remainDiscountAmount < 0 Then
                                remainDiscountAmount = 0
                            End If
                        Else
                            ' Otherwise DiscountAmount is a per-unit reduction. For example, 20
                            ' times quantity 3 gives a discount of 60, before the price cap below.
                            remainDiscountAmount = (promoDataTable.Rows(cnt).Item("DiscountAmount") * productAmount)
                        End If

                    End If

                    ' The discount never exceeds the row's price. A budget or amount larger than
                    ' CalculatePrice discounts the whole price instead, and an exhausted budget of
                    ' 0 gives no discount.
                    If remainDiscountAmount = 0 Then
                        discountAmount = 0
                    ElseIf calPrice > remainDiscountAmount Then
                        discountAmount = pRoMiSeUtil.pRoMiSeUtil.RoundingPrice(remainDiscountAmount, FrontUtil.clsUtilData.POSEachDiscountRoundType, RoundTo.Baht, FrontUtil.clsUtilData.POSNoDigitForRoundingDecimal)
                    Else
                        discountAmount = pRoMiSeUtil.pRoMiSeUtil.RoundingPrice(CType(promoDataTable.Rows(cnt).Item("CalculatePrice"), Decimal), FrontUtil.clsUtilData.POSEachDiscountRoundType, RoundTo.Baht, FrontUtil.clsUtilData.POSNoDigitForRoundingDecimal)
                    End If


                Else
                    discountAmount = 0
                End If

                ' originalPrice actually holds the net price after the discount, and that net
                ' price is what gets stored.
                originalPrice = promoDataTable.Rows(cnt).Item("CalculatePrice") - discountAmount

                ' The net price may not fall below MinimumPrice; the discount is recomputed so the
                ' two still add up to CalculatePrice. For example, price 100 with discount 70 and
                ' minimum 50 ends as net 50 and discount 50.
                If originalPrice <= promoDataTable.Rows(cnt).Item("MinimumPrice") Then
                    originalPrice = pRoMiSeUtil.pRoMiSeUtil.RoundingPrice(CType(promoDataTable.Rows(cnt).Item("MinimumPrice"), Decimal), FrontUtil.clsUtilData.POSEachDiscountRoundType, RoundTo.Baht, FrontUtil.clsUtilData.POSNoDigitForRoundingDecimal)
                    discountAmount = promoDataTable.Rows(cnt).Item("CalculatePrice") - originalPrice
                End If

                ' The budget is reduced by the discount after clamping, so any amount the minimum
                ' price blocked stays available for later rows.
                If addOtherPromotion = True Then
                    remainDiscountAmount = remainDiscountAmount - discountAmount
                End If


                ' In direct mode each order is updated immediately, with the row's percentage and
                ' amount as well as the computed discount and net price.
                If updateDiscountPriceViaOrderUpdateDiscountPriceCalculateTemp = False Then
                    POSDiscountMySQL.UpdateMemberDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, CInt(promoDataTable.Rows(cnt).Item("OrderID")), transDetail.TransactionID, transDetail.ComputerID, promoDataTable.Rows(cnt).Item("DiscountPercent"), promoDataTable.Rows(cnt).Item("DiscountAmount"), discountAmount, originalPrice)
                Else
                    ' In batch mode each row becomes one value string with member code 1. Every
                    ' row is buffered, even when its discount is zero, so the later apply step
                    ' overwrites every listed order.
                    strForInsertInOrderDiscountMember.Append(POSDiscountMySQL.StringForOrderUpdateDiscountPriceCalculateTemp(transDetail.TransactionID, transDetail.ComputerID, CInt(promoDataTable.Rows(cnt).Item("OrderID")), FrontUtil.clsUtilData.POSComputerID, 1, discountAmount, originalPrice, CDec(promoDataTable.Rows(cnt).Item("DiscountPercent")), CDec(promoDataTable.Rows(cnt).Item("DiscountAmount")), 1) & ", ")
                End If

                ' Promotion-detail rows are only written for orders that actually received a
                ' discount, and noRow counts only those rows.
                If discountAmount <> 0 Then
                    strForInsertInOrderPromotionDetail.Append(POSDiscountMySQL.StringForInsertInOrderPromotionDetailFront(transDetail.TransactionID, transDetail.ComputerID, CInt(promoDataTable.Rows(cnt).Item("OrderID")), 0, transDetail.TransactionDiscountDetail.MemberDiscountID, 1, 0, calculateOrder, transDetail.TransactionDiscountDetail.MemberPriceGroupID, 0, discountAmount, originalPrice) & ", ")
                    noRow = noRow + 1
                End If

                ' With setting 2, every order in the filtered table is collected for flagging,
                ' whether or not it got a discount.
                If transDetail.TransactionDiscountDetail.MemberAllowOtherPromo = 2 Then
                    orderIDList = orderIDList & (promoDataTable.Rows(cnt).Item("OrderID") & ", ")
                End If


                ' A batch is flushed once more than the limit of discounted rows has built up, or
                ' on the last row, so rows left in the buffers are never lost.
                If noRow > NOROW_INSERTORDERPROMOTIONDISCOUNTDETAIL Or cnt = promoDataTable.Rows.Count - 1 Then
                    manySQL = strForInsertInOrderPromotionDetail.ToString
                    If manySQL <> "" Then
                        ' Each buffered value string ends with ", ", and Mid drops those last two
                        ' characters before the group insert.
                        POSDiscountMySQL.InsertGroupOfDataInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, Mid(manySQL, 1, Len(manySQL) - 2))
                    End If


                    ' The temp buffer is flushed together with the detail buffer, so its size
                    ' follows the noRow count rather than its own count.
                    If updateDiscountPriceViaOrderUpdateDiscountPriceCalculateTemp = True Then

                        manySQL = strForInsertInOrderDiscountMember.ToString
                        If manySQL <> "" Then
                            POSDiscountMySQL.InsertGroupOfOrderUpdateDiscountPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, Mid(manySQL, 1, Len(manySQL) - 2))
                        End If

                        strForInsertInOrderDiscountMember = New Text.StringBuilder
                    End If

                    strForInsertInOrderPromotionDetail = New Text.StringBuilder
                    noRow = 0
                    ' Only after the final flush are the buffered temp values copied onto the
                    ' orders and the temp rows cleared. Running this earlier would leave later
                    ' rows unapplied.
                    If updateDiscountPriceViaOrderUpdateDiscountPriceCalculateTemp = True And cnt = promoDataTable.Rows.Count - 1 Then
                        POSDiscountMySQL.UpdateCalculatePriceAndClearDataFromOrderUpdateDiscountPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, 1, OtherDiscountType.CanNotUseWithMemberDiscount, FrontUtil.clsUtilData.POSComputerID)
                    End If

                End If   'Special Case; use Temp to Insert
            Next

            ' Setting 0 marks every order in the working list as not allowing other discounts.
            ' Setting 2 marks only the orders that went through the loop. Any other value leaves
            ' the orders unchanged.
            Select Case transDetail.TransactionDiscountDetail.MemberAllowOtherPromo
                Case 0
                    POSDiscountMySQL.UpdateDiscountAllowInOrderCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, 0, transDetail.TransactionID, transDetail.ComputerID, transOrderID, False)

                Case 2
                    ' An empty list means no rows were processed, so there is nothing to flag. The
                    ' trailing ", " is removed before the list is used as an order list.
                    If orderIDList <> "" Then
                        orderIDList = Mid(orderIDList, 1, Len(orderIDList) - 2)
                        POSDiscountMySQL.UpdateDiscountAllowInOrderCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, 0, transDetail.TransactionID, transDetail.ComputerID, orderIDList, False)
                        orderIDList = ""
                    End If
            End Select
        End If

    End Sub
    ''' <summary>
    ''' Staff variant of the member routine, with the same steps. It differs in passing code 3
    ''' instead of 1, calling UpdateStaffDiscount without the percentage and amount columns, and
    ''' buffering zeros for those columns in batch mode.
    ''' </summary>
    Private Sub CalculateStaffDiscount(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal transOrderID As String, ByVal calculateOrder As Integer)   '----------> Edit 08/04/2006
        Dim addOtherPromotion As Boolean = False

        ' Code 3 selects the staff price group's manually chosen orders in place of the passed
        ' list.
        If transDetail.TransactionDiscountDetail.StaffManualSelectPromotion = 1 Then
            'Select Promotion By Manual ---------------->
            transOrderID = POSDiscountMySQL.GetOrderApplyForThisPriceGroupInSelectPromotion(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, transOrderID, 3, transDetail.TransactionDiscountDetail.StaffPriceGroupID, 0)

        End If


        Dim productAmount As Decimal
        Dim discountAmount As Decimal
        Dim originalPrice As Decimal
        Dim calPrice As Decimal
        Dim promoDataTable As DataTable
        Dim cnt As Integer
        Dim isNotIncludeServiceCharge As Integer


        ' As with members, the staff threshold applies only when positive. The promotion property
        ' decides whether service charge is counted toward the total.
        If transDetail.TransactionDiscountDetail.StaffOverPrice > 0 Then
            'Check Over Price
            isNotIncludeServiceCharge = PromotionFormat_Data.GetOverPriceIncludeServiceCharge(transDetail.TransactionDiscountDetail.StaffPromotionProperty)
            calPrice = POSDiscountMySQL.GetCalculateTotalPrice(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, transOrderID, FrontUtil.clsUtilData.POSShopVAT, FrontUtil.clsUtilData.POSServiceCharge, FrontUtil.clsUtilData.POSServiceChargeType, isNotIncludeServiceCharge)
            If calPrice < transDetail.TransactionDiscountDetail.StaffOverPrice Then
                Exit Sub
            End If
        End If

        If transDetail.TransactionDiscountDetail.StaffPriceGroupID > 0 Then
            'Only Has Price Group
            If FrontUtil.clsUtilData.POSSaveToLogFile Then
                'Write Log
                FrontUtil.clsUtilData.WriteDataToLogFile("Calculate Staff Discount", "")
            End If

            ' Staff amount types 1 to 99 are handed to the N-Promotion engine with the staff
            ' discount type and price window, and the routine then returns.
            If transDetail.TransactionDiscountDetail.StaffDiscountAmountType > 0 And transDetail.TransactionDiscountDetail.StaffDiscountAmountType < 100 Then
                'Use N-Promotion

                If clsVariable.isUseNPromotionVersion5 Then
                    CalculateNPromotionVersion5.CalculateNPromotion(clsVariable, transDetail.TransactionID, transDetail.ComputerID, transOrderID, transDetail.SaleDate, transDetail.SaleMode, transDetail.TableID, transDetail.TransactionDiscountDetail.StaffPriceGroupID, DiscountType.Staff_DT, transDetail.TransactionDiscountDetail.CalculateDiscountFrom, calculateOrder)
                Else
                    CalculateNPromotionVersion6.CalculateNPromotion(clsVariable, transDetail, transOrderID, transDetail.TransactionDiscountDetail.StaffPriceGroupID, DiscountType.Staff_DT, transDetail.TransactionDiscountDetail.StaffDiscountAmountType, transDetail.TransactionDiscountDetail.StaffDiscountFromMinPriceToMax, False, calculateOrder, transDetail.TransactionDiscountDetail.StaffPriceFromTime, transDetail.TransactionDiscountDetail.StaffPriceToTime)
                End If
                Exit Sub
            End If


            If transDetail.TransactionDiscountDetail.StaffDiscountAmountType = 0 Then
                promoDataTable = POSDiscountMySQL.GetPromotionDiscountDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionDiscountDetail.StaffPriceGroupID, transDetail.TransactionID, transDetail.ComputerID, transOrderID, DiscountType.Staff_DT)    '2005-02-22
            ElseIf transDetail.TransactionDiscountDetail.StaffDiscountAmountType = 100 Then
                promoDataTable = POSDiscountMySQL.GetPromotionDiscountDetailForEachProduct(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionDiscountDetail.StaffPriceGroupID, transDetail.TransactionID, transDetail.ComputerID, transOrderID)
            Else
                promoDataTable = New DataTable
            End If

            If FrontUtil.clsUtilData.POSCalculatePromotionBaseOnSubmitDateTime Then
                RetrieveOnlyOrderMatchPromotionTime(transDetail.TransactionDiscountDetail.StaffPriceFromTime, transDetail.TransactionDiscountDetail.StaffPriceToTime, promoDataTable)
            End If

            Dim updateDiscountPriceViaOrderUpdateDiscountPriceCalculateTemp As Boolean
            ' The same row threshold and table check as the member routine decide between direct
            ' updates and the temporary batch path.
            If promoDataTable.Rows.Count > NOROW_FORUSEORDERUPDATEDISCOUNTTABLE And FrontUtil.clsUtilData.POSHasOrderUpdateDiscountPriceTable Then   '----------> Edit 08/04/2006
                updateDiscountPriceViaOrderUpdateDiscountPriceCalculateTemp = True
                POSDiscountMySQL.DeleteOrderUpdateDiscountPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, 0, FrontUtil.clsUtilData.POSComputerID)
            Else
                updateDiscountPriceViaOrderUpdateDiscountPriceCalculateTemp = False
            End If

            Dim strForInsertInOrderDiscountMember As New Text.StringBuilder
            Dim strForInsertInOrderPromotionDetail As New Text.StringBuilder

            Dim noRow As Integer = 0
            Dim manySQL As String
            Dim remainDiscountAmount As Decimal = -1
            Dim orderIDList As String = ""

            addOtherPromotion = False

            For cnt = 0 To promoDataTable.Rows.Count - 1
                productAmount = CType(promoDataTable.Rows(cnt).Item("ProductAmount"), Decimal)
                calPrice = CType(promoDataTable.Rows(cnt).Item("CalculatePrice"), Decimal)
                ' The discount rules match the member routine: a percentage first, then a shared
                ' budget for type 0 or a per-product amount for type 100.
                If promoDataTable.Rows(cnt).Item("DiscountPercent") <> 0 Then
                    discountAmount = pRoMiSeUtil.pRoMiSeUtil.RoundingPrice((calPrice * promoDataTable.Rows(cnt).Item("DiscountPercent")) / 100, FrontUtil.clsUtilData.POSEachDiscountRoundType, RoundTo.Baht, FrontUtil.clsUtilData.POSNoDigitForRoundingDecimal)
                ElseIf promoDataTable.Rows(cnt).Item("DiscountAmount") > 0 Then

                    If transDetail.TransactionDiscountDetail.StaffDiscountAmountType = 0 Then
                        'Total Amount
                        If remainDiscountAmount = -1 Then
                            remainDiscountAmount = CType(promoDataTable.Rows(cnt).Item("DiscountAmount"), Decimal)
                        End If
                        addOtherPromotion = True
                    ElseIf transDetail.TransactionDiscountDetail.StaffDiscountAmountType = 100 Then
                        'Product Amount
                        If promoDataTable.Rows(cnt).Item("AmountOrPercent") = 2 Then
                            remainDiscountAmount = (calPrice - (promoDataTable.Rows(cnt).Item("DiscountAmount") * productAmount))
                            If remainDiscountAmount < 0 Then
                                remainDiscountAmount = 0
                            End If
                        Else
                            remainDiscountAmount = (promoDataTable.Rows(cnt).Item("DiscountAmount") * productAmount)
                        End If

                    End If

                    ' The row's CalculatePrice, which is the same value as calPrice, caps the
                    ' discount at the full price.
                    If remainDiscountAmount = 0 Then
                        discountAmount = 0
                    ElseIf promoDataTable.Rows(cnt).Item("CalculatePrice") > remainDiscountAmount Then
                        discountAmount = pRoMiSeUtil.pRoMiSeUtil.RoundingPrice(remainDiscountAmount, FrontUtil.clsUtilData.POSEachDiscountRoundType, RoundTo.Baht, FrontUtil.clsUtilData.POSNoDigitForRoundingDecimal)
                    Else
                        discountAmount = pRoMiSeUtil.pRoMiSeUtil.RoundingPrice(CType(promoDataTable.Rows(cnt).Item("CalculatePrice"), Decimal), FrontUtil.clsUtilData.POSEachDiscountRoundType, RoundTo.Baht, FrontUtil.clsUtilData.POSNoDigitForRoundingDecimal)
                    End If


                Else
                    discountAmount = 0
                End If

                originalPrice = promoDataTable.Rows(cnt).Item("CalculatePrice") - discountAmount


                ' The minimum-price clamp runs before the budget is reduced, so later rows see the
                ' reduced remainder.
                If originalPrice <= promoDataTable.Rows(cnt).Item("MinimumPrice") Then
                    originalPrice = pRoMiSeUtil.pRoMiSeUtil.RoundingPrice(CType(promoDataTable.Rows(cnt).Item("MinimumPrice"), Decimal), FrontUtil.clsUtilData.POSEachDiscountRoundType, RoundTo.Baht, FrontUtil.clsUtilData.POSNoDigitForRoundingDecimal)
                    discountAmount = promoDataTable.Rows(cnt).Item("CalculatePrice") - originalPrice

                End If
                If addOtherPromotion = True Then
                    remainDiscountAmount = remainDiscountAmount - discountAmount
                End If

                If updateDiscountPriceViaOrderUpdateDiscountPriceCalculateTemp = False Then
                    ' The direct staff update stores only the discount and net price; percentage
                    ' and amount are not passed.
                    POSDiscountMySQL.UpdateStaffDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, CInt(promoDataTable.Rows(cnt).Item("OrderID")), transDetail.TransactionID, transDetail.ComputerID, discountAmount, originalPrice)
                Else
                    ' In batch mode the staff code 3 is used, and zeros fill the percentage and
                    ' amount columns.
                    strForInsertInOrderDiscountMember.Append(POSDiscountMySQL.StringForOrderUpdateDiscountPriceCalculateTemp(transDetail.TransactionID, transDetail.ComputerID, CInt(promoDataTable.Rows(cnt).Item("OrderID")), FrontUtil.clsUtilData.POSComputerID, 3, discountAmount, originalPrice, 0, 0, 1) & ", ")
                End If
                If discountAmount <> 0 Then

                    strForInsertInOrderPromotionDetail.Append(POSDiscountMySQL.StringForInsertInOrderPromotionDetailFront(transDetail.TransactionID, transDetail.ComputerID, CInt(promoDataTable.Rows(cnt).Item("OrderID")), 0, transDetail.TransactionDiscountDetail.StaffDiscountID, 3, 0, calculateOrder, transDetail.TransactionDiscountDetail.StaffPriceGroupID, 0, discountAmount, originalPrice) & ", ")
                    noRow = noRow + 1
                End If

                If transDetail.TransactionDiscountDetail.StaffAllowOtherPromo = 2 Then
                    orderIDList = orderIDList & (promoDataTable.Rows(cnt).Item("OrderID") & ", ")
                End If

                ' Flush rules match the member routine: more discounted rows than the limit, or
                ' the last row.
                If noRow > NOROW_INSERTORDERPROMOTIONDISCOUNTDETAIL Or cnt = promoDataTable.Rows.Count - 1 Then
                    manySQL = strForInsertInOrderPromotionDetail.ToString
                    If manySQL <> "" Then
                        POSDiscountMySQL.InsertGroupOfDataInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, Mid(manySQL, 1, Len(manySQL) - 2))
                    End If

                    If updateDiscountPriceViaOrderUpdateDiscountPriceCalculateTemp = True Then

                        manySQL = strForInsertInOrderDiscountMember.ToString
                        If manySQL <> "" Then
                            POSDiscountMySQL.InsertGroupOfOrderUpdateDiscountPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, Mid(manySQL, 1, Len(manySQL) - 2))
                        End If

                        strForInsertInOrderDiscountMember = New Text.StringBuilder
                    End If
                    strForInsertInOrderPromotionDetail = New Text.StringBuilder
                    noRow = 0

                    ' The final apply passes staff code 3 along with the same other-discount type
                    ' as the member routine.
                    If updateDiscountPriceViaOrderUpdateDiscountPriceCalculateTemp = True And cnt = promoDataTable.Rows.Count - 1 Then
                        POSDiscountMySQL.UpdateCalculatePriceAndClearDataFromOrderUpdateDiscountPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, 3, OtherDiscountType.CanNotUseWithMemberDiscount, FrontUtil.clsUtilData.POSComputerID)
                    End If

                End If   'Special Case; use Temp to Insert
            Next
            ' Staff setting 0 flags the whole working order list, and setting 2 flags only the
            ' processed orders, matching the member routine.
            Select Case transDetail.TransactionDiscountDetail.StaffAllowOtherPromo
                Case 0
                    POSDiscountMySQL.UpdateDiscountAllowInOrderCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, 0, transDetail.TransactionID, transDetail.ComputerID, transOrderID, False)

                Case 2
                    If orderIDList <> "" Then
                        orderIDList = Mid(orderIDList, 1, Len(orderIDList) - 2)
                        POSDiscountMySQL.UpdateDiscountAllowInOrderCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, 0, transDetail.TransactionID, transDetail.ComputerID, orderIDList, False)
                        orderIDList = ""
                    End If
            End Select

        End If

    End Sub

End Module
