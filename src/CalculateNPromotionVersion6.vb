Imports pRoMiSeUtil.pRoMiSeUtil
Imports FrontUtil
Imports POSAuthorizeAndMessageModule

Module CalculateNPromotionVersion6


    ''' <summary>
    ''' Holds one entry per loaded order line, in the order the query returned them.
    ''' CalculateNPromotion replaces it once lines are found, and every helper below reads it. The
    ''' AlreadyProcess, AlreadyProcessAmount, PromotionDiscountPrice and OrderAllowDiscount fields
    ''' of its rows are the working state of a calculation, so helpers see each other's changes
    ''' through these shared row objects.
    ''' </summary>
    Private OrderForNPromotionList As List(Of CalculatePromotionVersion6_Data)
    ''' <summary>
    ''' Holds earned bonus set counts per promotion or sub-level group. Every call that adds to it
    ''' first checks isCalculateBonusProduct, so it has entries only in a bonus-product pass. An
    ''' entry with a count of 0 tells CalculateBonusProductPromotion to remove that group's existing
    ''' bonus lines.
    ''' </summary>
    Private AddBonusAmountList As List(Of CalculateBonusAmountVersion6_Data)
    ''' <summary>
    ''' Holds voucher counts per promotion group and voucher type.
    ''' CreateCouponVoucherForNextReceiptFromList deletes the stored vouchers of every group listed
    ''' here and then recreates the counted ones, so an entry with 0 clears that group's vouchers
    ''' without making new ones.
    ''' </summary>
    Private NextReceiptCouponVoucherList As List(Of NextReceiptCouponVoucherAmount_Data)
#Region "N-Promotion"
    ''' <summary>
    ''' Overload for callers with no coupon: couponID, couponTypeID and couponDiscountNo go in as 0
    ''' and isCalculateCouponForPricePromotion as False; everything else is passed through
    ''' unchanged.
    ''' </summary>
    Friend Function CalculateNPromotion(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal transOrderID As String, ByVal linkID As Integer, ByVal dType As POSTypeClass.DiscountType, ByVal promoAmountType As Integer, ByVal calculateFromMinPrice As Integer, ByVal isCalculateBonusProduct As Boolean, ByVal calculateOrder As Integer, ByVal priceFromTime As Date, ByVal priceToTime As Date) As Decimal
        Return CalculateNPromotion(clsVariable, transDetail, transOrderID, linkID, dType, promoAmountType, calculateFromMinPrice, 0, 0, 0, False, isCalculateBonusProduct, calculateOrder, priceFromTime, priceToTime)
    End Function
    ''' <summary>
    ''' Runs one calculation pass over a transaction. dType picks which lines are loaded.
    ''' promoAmountType and calculateFromMinPrice only shape the staff, member or coupon query. The
    ''' coupon arguments are passed down to the price writers so their promotion detail rows carry
    ''' the coupon. Returns 0 when no lines load; otherwise it returns the summed
    ''' PromotionDiscountPrice of all rows. Only the discount writers of a non-bonus pass raise that
    ''' value, so a bonus-product pass returns 0.
    ''' </summary>
    Friend Function CalculateNPromotion(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal transOrderID As String, ByVal linkID As Integer, ByVal dType As POSTypeClass.DiscountType, ByVal promoAmountType As Integer, ByVal calculateFromMinPrice As Integer, ByVal couponID As Integer, ByVal couponTypeID As Integer, ByVal couponDiscountNo As Integer, ByVal isCalculateCouponForPricePromotion As Boolean, ByVal isCalculateBonusProduct As Boolean, ByVal calculateOrder As Integer, ByVal priceFromTime As Date, ByVal priceToTime As Date) As Decimal
        Dim dataList As DataTable = Nothing
        Select Case dType
            Case POSTypeClass.DiscountType.NPromotion
                'Promotion buy N get free M
                dataList = POSDiscountMySQL.GetNPromotionProductFromOrderDetailVersion6(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, transOrderID, clsUtilData.POSComputerID)
                ' With the submit-time option on, dataList is narrowed by a helper that is given
                ' no time window here, while the member and coupon branch below passes
                ' priceFromTime and priceToTime to its own filter.
                If clsUtilData.POSCalculatePromotionBaseOnSubmitDateTime Then
                    RetrieveOnlyOrderMatchPromotionTimeForCalculateNPricePromonton(dataList)
                End If
                ' Only the price pass clears the transaction's stored every-N bonus detail rows
                ' before recalculating; the bonus pass leaves them in place.
                If isCalculateBonusProduct = False Then
                    POSDiscountMySQL.DeleteDataInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, CalculatePromotionVersion6_Data.AMOUNTTYPE_EVERYN_BONUS)
                End If
            Case POSTypeClass.DiscountType.Staff, POSTypeClass.DiscountType.Member, POSTypeClass.DiscountType.Coupon
                Dim isPromoLevel As Boolean
                ' isPromoLevel is True just for AMOUNTTYPE_PROMOTIONLEVEL and is passed to the
                ' query together with calculateFromMinPrice, so the two kinds of discount ask for
                ' different sets of lines.
                Select Case promoAmountType
                    Case CalculatePromotionVersion6_Data.AMOUNTTYPE_PROMOTIONLEVEL
                        isPromoLevel = True
                    Case Else
                        isPromoLevel = False
                End Select
                dataList = POSDiscountMySQL.GetNPromotionMemberOrCouponFromOrderDetailVersion6(clsVariable.POSDBUtil, clsVariable.POSConn, linkID, transDetail.TransactionID, transDetail.ComputerID, transOrderID, clsUtilData.POSComputerID, calculateFromMinPrice, isPromoLevel)
                If clsUtilData.POSCalculatePromotionBaseOnSubmitDateTime Then
                    RetrieveOnlyOrderMatchPromotionTime(priceFromTime, priceToTime, dataList)
                End If
            Case Else
                ' Any other discount type gets an empty table and returns 0 at the next check.
                ' That return comes before the lists are replaced, so the module lists stay as the
                ' previous call left them.
                dataList = New DataTable
        End Select

        If dataList.Rows.Count = 0 Then Return 0

        ' The lists are replaced only after the empty check, so from here on every helper works on
        ' this call's rows and counts alone.
        AddBonusAmountList = New List(Of CalculateBonusAmountVersion6_Data)
        NextReceiptCouponVoucherList = New List(Of NextReceiptCouponVoucherAmount_Data)

        OrderForNPromotionList = New List(Of CalculatePromotionVersion6_Data)

        Dim bonusPriceGroupForCheckPriceProperty As String
        Dim i As Integer
        bonusPriceGroupForCheckPriceProperty = ""
        For i = 0 To dataList.Rows.Count - 1
            ' A null PromotionProperty is written back into the DataTable as an empty string,
            ' because it is passed to String parameters of the data row and the bonus list.
            If IsDBNull(dataList.Rows(i).Item("PromotionProperty")) Then dataList.Rows(i).Item("PromotionProperty") = ""
            ' Some columns map to fields with other names: PriceType becomes
            ' DiscountAmountPriceType, BonusProductAmount becomes
            ' DiscountAmountCalculateOnlyAmount (the per-set unit cap of the every-N discount),
            ' and FoodMinimumPrice becomes MinimumPrice. PromotionDiscountPrice starts at 0 and
            ' grows as discounts are written.
            OrderForNPromotionList.Add(CalculatePromotionVersion6_Data.NewCalculatePromotionData(transDetail.TransactionID, transDetail.ComputerID, dataList.Rows(i).Item("OrderDetailID"), dataList.Rows(i).Item("SaleMode"), dataList.Rows(i).Item("Amount"), dataList.Rows(i).Item("ProductID"), dataList.Rows(i).Item("OrderStatusID"), dataList.Rows(i).Item("PriceGroupID"), dataList.Rows(i).Item("PromotionProperty"), dataList.Rows(i).Item("AmountType"), dataList.Rows(i).Item("NPromotionBaseOn"), dataList.Rows(i).Item("NPromotionAmountTypeProduct"), dataList.Rows(i).Item("NextReceiptCouponVoucherTypeID"), dataList.Rows(i).Item("ProductAmount"), dataList.Rows(i).Item("PriceAmount"), dataList.Rows(i).Item("PercentDiscount"), dataList.Rows(i).Item("DiscountAmount"), dataList.Rows(i).Item("PriceType"), dataList.Rows(i).Item("BonusProductAmount"), dataList.Rows(i).Item("CalculatePrice"), dataList.Rows(i).Item("FoodMinimumPrice"), 0, dataList.Rows(i).Item("PromoAllowDiscount"), dataList.Rows(i).Item("PromoAllowDiscountSameLV"), dataList.Rows(i).Item("OrderAllowDiscount"), dataList.Rows(i).Item("ProductSetType")))
            ' In the bonus pass, each line with status 5, 7 or 8, which this module treats as an
            ' existing bonus line, registers its price group in AddBonusAmountList with a count of
            ' 0. If no earned sets are added to that group later, CalculateBonusProductPromotion
            ' sees the 0 and removes those bonus lines. Example: a bonus line of group 12 with no
            ' qualifying purchase leaves the entry (12, 0).
            If isCalculateBonusProduct = True Then
                Select Case dataList.Rows(i).Item("OrderStatusID")
                    Case 5, 8, 7
                        CalculateBonusAmountVersion6_Data.UpdateDataForCalculateBonusProduct(AddBonusAmountList, dataList.Rows(i).Item("PriceGroupID"), dataList.Rows(i).Item("NPromotionBaseOn"), dataList.Rows(i).Item("NPromotionAmountTypeProduct"), 0, dataList.Rows(i).Item("PromotionProperty"))
                        ' Collects the same groups as text such as "12, 15, " for the
                        ' price-promotion check below. A group with several bonus lines appears
                        ' several times in the text.
                        bonusPriceGroupForCheckPriceProperty = bonusPriceGroupForCheckPriceProperty & dataList.Rows(i).Item("PriceGroupID") & ", "
                End Select
            End If
        Next
        Dim tmpDtSelect() As DataRow
        Dim dtPricePromotion As DataTable
        Dim priceAmountNPromoType As CalculateBonusAmountVersion6_Data
        ' Applies only to an N-promotion bonus pass with existing bonus lines. Groups that
        ' ListOnlyPricePromotion does not return are dropped from AddBonusAmountList, so their
        ' bonus lines are not deleted through a 0 entry. At this point the list holds only the 0
        ' entries from the loop above, so only those can be dropped.
        If isCalculateBonusProduct = True And dType = POSTypeClass.DiscountType.NPromotion And AddBonusAmountList.Count > 0 Then
            'Remove wrong promotion id that add to AddBonusAmountList
            bonusPriceGroupForCheckPriceProperty = Mid(bonusPriceGroupForCheckPriceProperty, 1, Len(bonusPriceGroupForCheckPriceProperty) - 2)
            dtPricePromotion = POSDiscountMySQL.ListOnlyPricePromotion(clsVariable.POSDBUtil, clsVariable.POSConn, bonusPriceGroupForCheckPriceProperty)
            If dtPricePromotion.Rows.Count = 0 Then
                AddBonusAmountList.Clear()
            Else
                For i = 0 To AddBonusAmountList.Count - 1
                    ' The For bound was fixed when the loop began, so after a RemoveAt the index
                    ' can run past the shrunk list; this guard stops it. Together with i = i - 1,
                    ' it makes the loop revisit the item that moved into the removed slot.
                    ' Example: list (12, 15, 20) where 15 is not a price promotion. 15 is removed
                    ' at i = 1, i goes back to 0 and then 1, and 20 is checked at 1.
                    If i >= AddBonusAmountList.Count Then Exit For
                    priceAmountNPromoType = AddBonusAmountList(i)
                    tmpDtSelect = dtPricePromotion.Select("PriceGroupID = " & priceAmountNPromoType.PromotionID)
                    If tmpDtSelect.Length = 0 Then 'Not a price promotion
                        AddBonusAmountList.RemoveAt(i)
                        i = i - 1
                    End If
                Next
            End If
        End If

        ' Main pass: each unprocessed line with status 1, 2 or 6 starts a group. The total helpers
        ' mark every line they sum as processed, so a group is totalled once and its other lines
        ' are skipped when the loop reaches them.
        For i = 0 To OrderForNPromotionList.Count - 1
            Dim tmp As CalculatePromotionVersion6_Data
            tmp = OrderForNPromotionList.Item(i)
            If tmp.AlreadyProcess = False And IsCalculateOrderForThisStatus(tmp.OrderStatus) = True Then
                Dim totalCalculateAmount, promoCalculateAoumt As Decimal
                Dim promoLinkID As Integer
                ' Same product groups the lines of this product under this promotion and links the
                ' results by ProductID. Any product groups all lines of the promotion and links
                ' them by PromotionPriceID. Base on amount sums units and compares them with
                ' NPromoProductAmount; base on price sums CalculatePrice and compares it with
                ' NPromoPriceAmount.
                Select Case tmp.NPromoBaseOn
                    Case CalculatePromotionVersion6_Data.BASEON_AMOUNT
                        Select Case tmp.NPromoAmountTypeProduct
                            Case CalculatePromotionVersion6_Data.NPROMOAMOUNTTYPE_SAMEPRODUCT
                                totalCalculateAmount = GetTotalNPromotionAmountSameProduct(tmp.PromotionPriceID, tmp.ProductID, tmp.NPromoBaseOn)
                                promoCalculateAoumt = tmp.NPromoProductAmount
                                promoLinkID = tmp.ProductID
                            Case CalculatePromotionVersion6_Data.NPROMOAMOUNTTYPE_ANYPRODUCT
                                totalCalculateAmount = GetTotalNPromotionAmountInGroupProduct(tmp.PromotionPriceID, tmp.NPromoBaseOn)
                                promoCalculateAoumt = tmp.NPromoProductAmount
                                promoLinkID = tmp.PromotionPriceID
                        End Select
                    Case CalculatePromotionVersion6_Data.BASEON_PRICE
                        Select Case tmp.NPromoAmountTypeProduct
                            Case CalculatePromotionVersion6_Data.NPROMOAMOUNTTYPE_SAMEPRODUCT
                                totalCalculateAmount = GetTotalNPromotionAmountSameProduct(tmp.PromotionPriceID, tmp.ProductID, tmp.NPromoBaseOn)
                                promoLinkID = tmp.ProductID
                                promoCalculateAoumt = tmp.NPromoPriceAmount
                            Case CalculatePromotionVersion6_Data.NPROMOAMOUNTTYPE_ANYPRODUCT
                                totalCalculateAmount = GetTotalNPromotionAmountInGroupProduct(tmp.PromotionPriceID, tmp.NPromoBaseOn)
                                promoCalculateAoumt = tmp.NPromoPriceAmount
                                promoLinkID = tmp.PromotionPriceID
                        End Select
                End Select
                ' A zero threshold becomes 1 so that the integer division and Mod used for set
                ' counts cannot divide by zero. Each unit, or each unit of price, then counts as a
                ' set.
                If promoCalculateAoumt = 0 Then promoCalculateAoumt = 1
                Select Case tmp.AmountType
                    Case CalculatePromotionVersion6_Data.AMOUNTTYPE_EVERYN_BONUS
                        If isCalculateBonusProduct = True Then
                            Dim bonusAmount As Decimal
                            ' Integer division gives the whole sets earned. Example: 7 units under
                            ' a buy-3 rule give 7 \ 3 = 2 sets. CalculateBonusProductPromotion
                            ' later multiplies this count by the promotion's bonus amount.
                            bonusAmount = totalCalculateAmount \ promoCalculateAoumt
                            CalculateBonusAmountVersion6_Data.UpdateDataForCalculateBonusProduct(AddBonusAmountList, tmp.PromotionPriceID, tmp.NPromoBaseOn, tmp.NPromoAmountTypeProduct, bonusAmount, tmp.PromotionProperty)
                            ' Each earned set also earns one voucher of the promotion's
                            ' next-receipt type, keyed by group and type.
                            If tmp.NextReceiptCouponVoucherTypeID <> 0 Then
                                NextReceiptCouponVoucherAmount_Data.UpdateDataForCalculateNextReceiptCouponVoucherAmount(NextReceiptCouponVoucherList, tmp.PromotionPriceID, tmp.NextReceiptCouponVoucherTypeID, bonusAmount)
                            End If
                        Else
                            ' In the price pass, an every-N bonus group only leaves a temp record
                            ' for the transaction; no line price is changed.
                            POSDiscountMySQL.InsertNBonusPromoRecordTemp(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, dType, tmp.PromotionPriceID, tmp.AmountType)
                        End If
                    Case CalculatePromotionVersion6_Data.AMOUNTTYPE_EVERYN_DISCOUNT
                        If isCalculateBonusProduct = False Then
                            ' Below the threshold, the linked lines get their promotion price
                            ' reset, so a discount from an earlier calculation does not stay after
                            ' items are removed. Example: under a buy-3 rule, 2 remaining units
                            ' reset both lines.
                            If totalCalculateAmount < promoCalculateAoumt Then
                                ResetNPromotionPrice(clsVariable, tmp.NPromoAmountTypeProduct, promoLinkID, transDetail.TransactionID, transDetail.ComputerID, dType, transDetail.TransactionDiscountDetail.CalculateDiscountFrom)
                            Else
                                CalculatePriceEveryNPromotion(clsVariable, tmp.NPromoBaseOn, tmp.NPromoAmountTypeProduct, promoLinkID, totalCalculateAmount, promoCalculateAoumt, tmp.DiscountAmount, tmp.DiscountAmountPriceType, tmp.DiscountAmountCalculateOnlyAmount, tmp.PercentDiscount, transDetail, dType, couponID, couponTypeID, couponDiscountNo, isCalculateCouponForPricePromotion, calculateOrder)
                            End If
                            ' The voucher count is total \ threshold, which is 0 below the
                            ' threshold. That 0 entry still makes
                            ' CreateCouponVoucherForNextReceiptFromList delete the group's earlier
                            ' vouchers.
                            If tmp.NextReceiptCouponVoucherTypeID <> 0 Then
                                NextReceiptCouponVoucherAmount_Data.UpdateDataForCalculateNextReceiptCouponVoucherAmount(NextReceiptCouponVoucherList, tmp.PromotionPriceID, tmp.NextReceiptCouponVoucherTypeID, totalCalculateAmount \ promoCalculateAoumt)
                            End If
                        End If
                    Case CalculatePromotionVersion6_Data.AMOUNTTYPE_PROMOTIONLEVEL
                        ' Promotion-level groups run in both passes. CalculatePricePromotionLevel
                        ' checks isCalculateBonusProduct itself: it registers bonus sub-levels in
                        ' the bonus pass and writes prices in the price pass.
                        CalculatePricePromotionLevel(clsVariable, tmp.NPromoBaseOn, tmp.NPromoAmountTypeProduct, promoLinkID, totalCalculateAmount, tmp.PromotionPriceID, transDetail, dType, couponID, couponTypeID, couponDiscountNo, isCalculateCouponForPricePromotion, isCalculateBonusProduct, calculateOrder, tmp.PromotionProperty)
                End Select
            End If
        Next

        ' AddBonusAmountList has entries only in a bonus pass, so bonus lines are added or deleted
        ' only then. The discount-allow flags of all loaded rows are stored afterwards.
        If AddBonusAmountList.Count <> 0 Then
            CalculateBonusProductPromotion(clsVariable, transDetail, dType)
            If isCalculateBonusProduct = True Then
                SetDiscountAllowForCalculateBonusProduct(clsVariable, dType, promoAmountType, transDetail)
            End If
        End If
        ' Vouchers are rebuilt in either pass whenever any group was counted, including groups
        ' counted as 0.
        If NextReceiptCouponVoucherList.Count <> 0 Then
            CreateCouponVoucherForNextReceiptFromList(clsVariable, transDetail.TransactionID, transDetail.ComputerID)
        End If

        ' PromotionDiscountPrice is the rounded discount each row collected in this call, since
        ' every row started at 0.
        Dim totalDiscountPrice As Decimal = 0
        For i = 0 To OrderForNPromotionList.Count - 1
            Dim tmpData As CalculatePromotionVersion6_Data
            tmpData = OrderForNPromotionList.Item(i)
            totalDiscountPrice = totalDiscountPrice + tmpData.PromotionDiscountPrice
        Next
        Return totalDiscountPrice
    End Function

    ''' <summary>
    ''' Statuses 1, 2 and 6 are the lines that count toward a promotion and receive its price.
    ''' Statuses 5, 7 and 8 are treated elsewhere in this module as existing bonus lines, so they
    ''' are excluded here.
    ''' </summary>
    Private Function IsCalculateOrderForThisStatus(ByVal orderStatus As Integer) As Boolean
        Select Case orderStatus
            Case 1, 2, 6
                Return True
            Case Else
                Return False
        End Select
    End Function

#Region "Calculate N-Promotion Amount"
    ''' <summary>
    ''' Stores the allow-other-discount setting of the lines that earned an N-promotion bonus; it is
    ''' called from CalculateBonusProductPromotion. For any product, every calculable line of the
    ''' promotion is updated. For same product, only products whose own total reached the threshold
    ''' are updated.
    ''' </summary>
    Private Sub SetDiscountAllowNPromotion(ByVal clsVariable As ClassGlobalVariable, ByVal NPromoAmountType As Integer, ByVal NPromoBaseOn As Integer, ByVal promoID As Integer, ByVal transID As Integer, ByVal comID As Integer)
        If NPromoAmountType = CalculatePromotionVersion6_Data.NPROMOAMOUNTTYPE_ANYPRODUCT Then
            For j As Integer = 0 To OrderForNPromotionList.Count - 1
                Dim tmpObj As CalculatePromotionVersion6_Data = OrderForNPromotionList.Item(j)
                If promoID = tmpObj.PromotionPriceID AndAlso IsCalculateOrderForThisStatus(tmpObj.OrderStatus) = True Then
                    POSDiscountMySQL.UpdateDiscountAllowForNPromotion(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, tmpObj.OrderID, tmpObj.PromoAllowOtherDiscount)
                End If
            Next
        ElseIf NPromoAmountType = CalculatePromotionVersion6_Data.NPROMOAMOUNTTYPE_SAMEPRODUCT Then
            ' promoCalAmount ends up as the threshold on the last row of this promotion in list
            ' order, or 0 when no row matches.
            Dim promoCalAmount As Decimal
            For j As Integer = 0 To OrderForNPromotionList.Count - 1
                Dim tmpObj As CalculatePromotionVersion6_Data = OrderForNPromotionList.Item(j)
                If promoID = tmpObj.PromotionPriceID Then
                    If NPromoBaseOn = CalculatePromotionVersion6_Data.BASEON_PRICE Then
                        promoCalAmount = tmpObj.NPromoPriceAmount
                    ElseIf NPromoBaseOn = CalculatePromotionVersion6_Data.BASEON_AMOUNT Then
                        promoCalAmount = tmpObj.NPromoProductAmount
                    End If
                End If
            Next
            ' Lines are summed in runs of adjacent rows with the same ProductID. Each run is
            ' checked when the product changes, and once more after the loop for the last run. A
            ' product whose lines are not adjacent is judged run by run. Lines of any promotion
            ' count toward a run, except those with status 5. Example: threshold 3, with product 7
            ' lines of 2 and 2 units next to each other, gives 4, so product 7's lines under this
            ' promotion are updated.
            Dim lastProductID As Integer
            Dim sumCalAmount As Decimal
            For j As Integer = 0 To OrderForNPromotionList.Count - 1
                Dim tmp As CalculatePromotionVersion6_Data = OrderForNPromotionList.Item(j)
                ' lastProductID starts at 0, so the first row opens a run unless its ProductID is
                ' 0. The check made at that moment uses the empty sum for product 0.
                If lastProductID <> tmp.ProductID Then
                    If sumCalAmount >= promoCalAmount Then
                        For n As Integer = 0 To OrderForNPromotionList.Count - 1
                            Dim tmpObj As CalculatePromotionVersion6_Data = OrderForNPromotionList.Item(n)
                            If promoID = tmpObj.PromotionPriceID And lastProductID = tmpObj.ProductID AndAlso IsCalculateOrderForThisStatus(tmpObj.OrderStatus) Then
                                POSDiscountMySQL.UpdateDiscountAllowForNPromotion(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, tmpObj.OrderID, tmpObj.PromoAllowOtherDiscount)
                            End If
                        Next
                    End If
                    lastProductID = tmp.ProductID
                    sumCalAmount = 0
                End If

                If tmp.ProductID = lastProductID And tmp.OrderStatus <> 5 Then
                    If NPromoBaseOn = CalculatePromotionVersion6_Data.BASEON_AMOUNT Then
                        sumCalAmount = sumCalAmount + tmp.Amount
                    ElseIf NPromoBaseOn = CalculatePromotionVersion6_Data.BASEON_PRICE Then
                        sumCalAmount = sumCalAmount + tmp.CalculatePrice
                    End If
                End If
            Next

            ' The last run never meets a product change inside the loop, so it is checked here.
            If sumCalAmount >= promoCalAmount Then
                For n As Integer = 0 To OrderForNPromotionList.Count - 1
                    Dim tmpObj As CalculatePromotionVersion6_Data = OrderForNPromotionList.Item(n)
                    If promoID = tmpObj.PromotionPriceID And lastProductID = tmpObj.ProductID AndAlso IsCalculateOrderForThisStatus(tmpObj.OrderStatus) Then
                        POSDiscountMySQL.UpdateDiscountAllowForNPromotion(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, tmpObj.OrderID, tmpObj.PromoAllowOtherDiscount)
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs after bonus lines are settled in a bonus pass. For each loaded row, whatever its
    ''' status, PromoAllowOtherDiscount 2 adds the order ID to a list and 0 sets a flag; both clear
    ''' the row's OrderAllowDiscount. Coupon discounts, and dType value 6, check the same-level
    ''' setting the same way. Each list goes to UpdateDiscountAllowInOrderCalculateTemp with the
    ''' same-level switch False or True. Each flag makes one call with an empty ID string.
    ''' </summary>
    Private Sub SetDiscountAllowForCalculateBonusProduct(ByVal clsVariable As ClassGlobalVariable, ByVal dType As POSTypeClass.DiscountType, ByVal promoAmountType As Integer, ByVal transDetail As POSTypeClass.Data_TransactionDetail)
        If OrderForNPromotionList.Count = 0 Then Exit Sub
        Dim hasAllowDiscountFalse, hasAllowDiscountFalseSameLV As Boolean
        Dim orderHasCannotAllowDiscount, orderHasCannotAllowDiscountSameLV As String
        hasAllowDiscountFalse = False
        hasAllowDiscountFalseSameLV = False
        orderHasCannotAllowDiscount = ""
        orderHasCannotAllowDiscountSameLV = ""
        For Each tmpOrderForNPromotionList As CalculatePromotionVersion6_Data In OrderForNPromotionList
            Select Case tmpOrderForNPromotionList.PromoAllowOtherDiscount
                Case 2
                    orderHasCannotAllowDiscount &= tmpOrderForNPromotionList.OrderID & ", "
                    tmpOrderForNPromotionList.OrderAllowDiscount = 0
                Case 0
                    hasAllowDiscountFalse = True
                    tmpOrderForNPromotionList.OrderAllowDiscount = 0
            End Select

            Select Case dType
                Case POSTypeClass.DiscountType.Coupon, 6
                    Select Case tmpOrderForNPromotionList.PromoAllowOtherDiscountSameLV
                        Case 2
                            orderHasCannotAllowDiscountSameLV &= tmpOrderForNPromotionList.OrderID & ", "
                            tmpOrderForNPromotionList.OrderAllowDiscount = 0
                        Case 0
                            hasAllowDiscountFalseSameLV = True
                            tmpOrderForNPromotionList.OrderAllowDiscount = 0
                    End Select
            End Select
        Next

        If orderHasCannotAllowDiscount <> "" Then
            ' Mid drops the final ", ", so "101, 102, " becomes "101, 102". The same trim is used
            ' for every comma list in this module.
            orderHasCannotAllowDiscount = Mid(orderHasCannotAllowDiscount, 1, Len(orderHasCannotAllowDiscount) - 2)
            POSDiscountMySQL.UpdateDiscountAllowInOrderCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, 0, transDetail.TransactionID, transDetail.ComputerID, orderHasCannotAllowDiscount, False)
            orderHasCannotAllowDiscount = ""
        End If
        If orderHasCannotAllowDiscountSameLV <> "" Then
            orderHasCannotAllowDiscountSameLV = Mid(orderHasCannotAllowDiscountSameLV, 1, Len(orderHasCannotAllowDiscountSameLV) - 2)
            POSDiscountMySQL.UpdateDiscountAllowInOrderCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, 0, transDetail.TransactionID, transDetail.ComputerID, orderHasCannotAllowDiscountSameLV, True)
            orderHasCannotAllowDiscountSameLV = ""
        End If

        If hasAllowDiscountFalse = True Then POSDiscountMySQL.UpdateDiscountAllowInOrderCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, 0, transDetail.TransactionID, transDetail.ComputerID, "", False)
        If hasAllowDiscountFalseSameLV = True Then POSDiscountMySQL.UpdateDiscountAllowInOrderCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, 0, transDetail.TransactionID, transDetail.ComputerID, "", True)
    End Sub

#End Region

#Region "Get Total Promotion Calculate"
    ''' <summary>
    ''' Sums the units or CalculatePrice of the unprocessed calculable lines with this product and
    ''' promotion, and marks each one as processed. That marking is how the main loop avoids
    ''' totalling a group twice. Example: lines of 1 and 2 units give 3, and both are marked. An
    ''' unknown base adds nothing but still marks the lines.
    ''' </summary>
    Private Function GetTotalNPromotionAmountSameProduct(ByVal promoID As Integer, ByVal productID As Integer, ByVal nPromoBaseOn As Integer) As Decimal
        Dim sumAmount As Decimal
        For i As Integer = 0 To OrderForNPromotionList.Count - 1
            Dim tmp As CalculatePromotionVersion6_Data = OrderForNPromotionList(i)
            If tmp.AlreadyProcess = False And tmp.ProductID = productID And tmp.PromotionPriceID = promoID And IsCalculateOrderForThisStatus(tmp.OrderStatus) = True Then
                Select Case nPromoBaseOn
                    Case CalculatePromotionVersion6_Data.BASEON_AMOUNT
                        sumAmount = sumAmount + tmp.Amount
                    Case CalculatePromotionVersion6_Data.BASEON_PRICE
                        sumAmount = sumAmount + tmp.CalculatePrice
                End Select
                tmp.AlreadyProcess = True
            End If
        Next
        Return sumAmount
    End Function

    ''' <summary>
    ''' Works like the same-product total, but matches every unprocessed calculable line of the
    ''' promotion, whatever its product, and marks each as processed.
    ''' </summary>
    Private Function GetTotalNPromotionAmountInGroupProduct(ByVal promoID As Integer, ByVal nPromoBaseOn As Integer) As Decimal
        Dim sumAmount As Decimal
        For i As Integer = 0 To OrderForNPromotionList.Count - 1
            Dim tmp As CalculatePromotionVersion6_Data = OrderForNPromotionList(i)
            If tmp.AlreadyProcess = False And tmp.PromotionPriceID = promoID And IsCalculateOrderForThisStatus(tmp.OrderStatus) = True Then
                Select Case nPromoBaseOn
                    Case CalculatePromotionVersion6_Data.BASEON_AMOUNT
                        sumAmount = sumAmount + tmp.Amount
                    Case CalculatePromotionVersion6_Data.BASEON_PRICE
                        sumAmount = sumAmount + tmp.CalculatePrice
                End Select
                tmp.AlreadyProcess = True
            End If
        Next
        Return sumAmount
    End Function

    ''' <summary>
    ''' Returns the original price of the first amountForCalculate units, or price units, of the
    ''' linked lines. It walks them in list order and matches by link only, whatever their status.
    ''' Base on amount takes a whole line's price while units remain, and a per-unit share of the
    ''' last line. Example: 6 units over lines (4 units, 400) and (4 units, 480) give 400 + 2 × 120
    ''' = 640. Base on price adds line prices until the remaining price is used up.
    ''' </summary>
    Private Function GetTotalNPromotionCalculatePriceForEveryNPromotion(ByVal linkID As Integer, ByVal nPromoBaseOn As Integer, ByVal promoAmountTypeProduct As Integer, ByVal amountForCalculate As Decimal) As Decimal
        Dim tmp As CalculatePromotionVersion6_Data
        Dim productFoundProcess As Boolean
        Dim forCalculateAmount As Decimal = amountForCalculate
        Dim promoCalculateAmount As Decimal
        For j As Integer = 0 To OrderForNPromotionList.Count - 1
            tmp = OrderForNPromotionList.Item(j)
            productFoundProcess = False
            Select Case promoAmountTypeProduct
                Case CalculatePromotionVersion6_Data.NPROMOAMOUNTTYPE_SAMEPRODUCT
                    If tmp.ProductID = linkID Then productFoundProcess = True
                Case CalculatePromotionVersion6_Data.NPROMOAMOUNTTYPE_ANYPRODUCT
                    If tmp.PromotionPriceID = linkID Then productFoundProcess = True
            End Select
            If productFoundProcess = True Then
                'Calculate Promotion Amount
                Select Case nPromoBaseOn
                    Case CalculatePromotionVersion6_Data.BASEON_AMOUNT
                        If forCalculateAmount >= tmp.Amount Then
                            promoCalculateAmount = promoCalculateAmount + tmp.CalculatePrice
                            forCalculateAmount = forCalculateAmount - tmp.Amount
                        Else
                            promoCalculateAmount = promoCalculateAmount + (forCalculateAmount * (tmp.CalculatePrice / tmp.Amount))
                            forCalculateAmount = 0
                        End If
                    Case CalculatePromotionVersion6_Data.BASEON_PRICE
                        If forCalculateAmount >= tmp.CalculatePrice Then
                            promoCalculateAmount = promoCalculateAmount + tmp.CalculatePrice
                            forCalculateAmount = forCalculateAmount - tmp.CalculatePrice
                        Else
                            promoCalculateAmount = promoCalculateAmount + forCalculateAmount
                            forCalculateAmount = 0
                        End If
                End Select

                ' The walk ends as soon as there is nothing left to price, so lines after that
                ' point are not read.
                If forCalculateAmount = 0 Then Exit For
            End If
        Next

        Return promoCalculateAmount
    End Function
#End Region

#Region "Calculate Promotion Level"
    ''' <summary>
    ''' Prepares one-price-for-all levels for CalculatePricePromotionLevel by turning each level's
    ''' DiscountAmount (its set price) into the discount to give: the original price of the units
    ''' that fall in the level minus that set price. It walks the lines by the same level rules as
    ''' the caller, collects each piece's price in a ForCalculateAmount column, then resets
    ''' AlreadyProcessAmount so the caller's walk starts clean. Example: a level priced 100 whose
    ''' units cost 150 ends with DiscountAmount 50.
    ''' </summary>
    Private Sub GetNPromotionDiscountAmountOnePriceForAllForPromotionLevel(ByVal linkID As Integer, ByVal nPromoBaseOn As Integer, ByVal promoAmountTypeProduct As Integer, ByVal totalCalculateAmount As Decimal, ByRef dtPromotionLevel As DataTable)
        Dim productFoundProcess As Boolean
        Dim tmp As CalculatePromotionVersion6_Data
        Dim i, j, levelIndex As Integer
        Dim forLevelCalculateAmount As Decimal
        Dim forCalculatePrice, fullCalculatePrice, productLevelCalculatePrice, promoLevelCalculateAmount As Decimal
        forLevelCalculateAmount = totalCalculateAmount
        forCalculatePrice = 0
        Dim levelFrom, levelEnd As Integer
        Dim isProcessAlready As Boolean

        ' ForCalculateAmount is added if it is missing. Only one-price-for-all rows with a nonzero
        ' DiscountAmount are set to 0, and only those rows are read from the column later.
        If dtPromotionLevel.Columns.Contains("ForCalculateAmount") = False Then
            dtPromotionLevel.Columns.Add("ForCalculateAmount", GetType(System.Double))
        End If
        'First Find Promotion Level with one price
        For i = 0 To dtPromotionLevel.Rows.Count - 1
            If dtPromotionLevel.Rows(i).Item("DiscountAmount") <> 0 And dtPromotionLevel.Rows(i).Item("PriceType") = CalculatePromotionVersion6_Data.PRICETYPE_ONEPRICE_FORALL Then
                dtPromotionLevel.Rows(i).Item("ForCalculateAmount") = 0
            End If
        Next
        For i = 0 To OrderForNPromotionList.Count - 1
            tmp = OrderForNPromotionList.Item(i)
            ' forLevelCalculateAmount is the part of the group total not yet assigned to a level;
            ' the walk ends when it reaches 0.
            If forLevelCalculateAmount <= 0 Then Exit For
            productFoundProcess = False
            Select Case promoAmountTypeProduct
                Case CalculatePromotionVersion6_Data.NPROMOAMOUNTTYPE_SAMEPRODUCT
                    If tmp.ProductID = linkID Then productFoundProcess = True
                Case CalculatePromotionVersion6_Data.NPROMOAMOUNTTYPE_ANYPRODUCT
                    If tmp.PromotionPriceID = linkID Then productFoundProcess = True
            End Select
            ' forCalculatePrice is what is left of this line, in units or price, after earlier
            ' visits. It is computed for every row but used only for linked ones.
            Select Case nPromoBaseOn
                Case CalculatePromotionVersion6_Data.BASEON_AMOUNT
                    forCalculatePrice = tmp.Amount - tmp.AlreadyProcessAmount
                Case CalculatePromotionVersion6_Data.BASEON_PRICE
                    forCalculatePrice = tmp.CalculatePrice - tmp.AlreadyProcessAmount
            End Select
            ' When the remaining total lies above the current level's end, the excess is taken off
            ' this line first and gets no level at all. If the excess is larger than the line, the
            ' whole line is set aside and skipped. Example: the current level ends at 10, the
            ' remaining total is 12 and 5 units of the line are left; 2 units are set aside and 3
            ' go on to the level search.
            If productFoundProcess = True And isProcessAlready = False Then
                If forLevelCalculateAmount > dtPromotionLevel.Rows(levelIndex).Item("PromotionLevelEnd") Then
                    fullCalculatePrice = forLevelCalculateAmount - dtPromotionLevel.Rows(levelIndex).Item("PromotionLevelEnd")
                    productLevelCalculatePrice = 0
                    If fullCalculatePrice > forCalculatePrice Then
                        fullCalculatePrice = fullCalculatePrice - forCalculatePrice
                        productLevelCalculatePrice = forCalculatePrice
                        productFoundProcess = False
                    Else
                        forCalculatePrice = forCalculatePrice - fullCalculatePrice
                        productLevelCalculatePrice = fullCalculatePrice
                        fullCalculatePrice = 0
                    End If
                    forLevelCalculateAmount = forLevelCalculateAmount - productLevelCalculatePrice
                    tmp.AlreadyProcessAmount = tmp.AlreadyProcessAmount + productLevelCalculatePrice
                End If
            End If
            ' Finds the level whose range contains the remaining total, with the start excluded
            ' and the end included, searching forward from the current level only. With
            ' AppliedOnlyInCurrentLevel = 1, the piece is capped to the part above the level's
            ' start and the search runs again on the next visit. Otherwise isProcessAlready is set
            ' and every later piece goes to this level without searching. Because the total only
            ' falls and the search never moves back, levels with lower ranges must come later in
            ' the table to be reached.
            If productFoundProcess = True And isProcessAlready = False Then
                'Some Promotion Level Will apply all amount into last promotion level (if applied for more than one level)
                For j = levelIndex To dtPromotionLevel.Rows.Count - 1
                    levelFrom = dtPromotionLevel.Rows(j).Item("PromotionLevelStart")
                    levelEnd = dtPromotionLevel.Rows(j).Item("PromotionLevelEnd")
                    If levelFrom < forLevelCalculateAmount And forLevelCalculateAmount <= levelEnd Then
                        levelIndex = j
                        If dtPromotionLevel.Rows(j).Item("AppliedOnlyInCurrentLevel") = 1 Then
                            fullCalculatePrice = forLevelCalculateAmount - dtPromotionLevel.Rows(j).Item("PromotionLevelStart")
                            ' A zero gap becomes 1 so the piece taken is not empty. Example:
                            ' levels (5, 10] then (0, 5] with one 8-unit line: the first visit
                            ' caps the piece at 8 - 5 = 3, and the second visit puts the other 5
                            ' in the lower level.
                            If fullCalculatePrice = 0 Then fullCalculatePrice = 1
                            If fullCalculatePrice < forCalculatePrice Then
                                forCalculatePrice = fullCalculatePrice
                            End If
                            isProcessAlready = False
                        Else
                            isProcessAlready = True
                        End If
                        Exit For
                    End If
                Next
                ' After a For loop that runs to the end, j equals Rows.Count. That is how a failed
                ' search is detected, and the walk then stops by zeroing the remaining total.
                If j >= dtPromotionLevel.Rows.Count Then
                    productFoundProcess = False
                    forLevelCalculateAmount = 0
                End If
            End If
            If productFoundProcess Then
                'Calculate Promotion Amount
                If dtPromotionLevel.Rows(levelIndex).Item("DiscountAmount") <> 0 And dtPromotionLevel.Rows(levelIndex).Item("PriceType") = CalculatePromotionVersion6_Data.PRICETYPE_ONEPRICE_FORALL Then
                    Select Case nPromoBaseOn
                        Case CalculatePromotionVersion6_Data.BASEON_AMOUNT
                            If forCalculatePrice = tmp.Amount Then
                                promoLevelCalculateAmount = 1
                            Else
                                promoLevelCalculateAmount = forCalculatePrice / tmp.Amount
                            End If
                        Case CalculatePromotionVersion6_Data.BASEON_PRICE
                            If forCalculatePrice = tmp.CalculatePrice Then
                                promoLevelCalculateAmount = 1
                            Else
                                promoLevelCalculateAmount = forCalculatePrice / tmp.CalculatePrice
                            End If
                    End Select
                    dtPromotionLevel.Rows(levelIndex).Item("ForCalculateAmount") += tmp.CalculatePrice * promoLevelCalculateAmount
                End If
                tmp.AlreadyProcessAmount = tmp.AlreadyProcessAmount + forCalculatePrice
                forLevelCalculateAmount = forLevelCalculateAmount - forCalculatePrice
            End If
            ' While the line still has units or price not assigned to a level, i is stepped back
            ' so the same line is visited again for the next level.
            Select Case nPromoBaseOn
                Case CalculatePromotionVersion6_Data.BASEON_AMOUNT
                    If productFoundProcess AndAlso tmp.AlreadyProcessAmount < tmp.Amount Then
                        i = i - 1
                    End If
                Case CalculatePromotionVersion6_Data.BASEON_PRICE
                    If productFoundProcess AndAlso tmp.AlreadyProcessAmount < tmp.CalculatePrice Then
                        i = i - 1
                    End If
            End Select

        Next

        ' Clears the walk's bookkeeping so CalculatePricePromotionLevel can repeat the same walk
        ' from the start.
        For Each tmp In OrderForNPromotionList
            tmp.AlreadyProcessAmount = 0
        Next

        'Update back only discount amount data
        For i = 0 To dtPromotionLevel.Rows.Count - 1
            ' Turns the collected price into the discount: ForCalculateAmount minus the set price.
            ' Example: set price 100 and a covered price of 150 give DiscountAmount 50. A level
            ' that no piece reached gets 0.
            If dtPromotionLevel.Rows(i).Item("DiscountAmount") <> 0 And dtPromotionLevel.Rows(i).Item("PriceType") = CalculatePromotionVersion6_Data.PRICETYPE_ONEPRICE_FORALL Then
                If dtPromotionLevel.Rows(i).Item("ForCalculateAmount") > 0 Then
                    dtPromotionLevel.Rows(i).Item("DiscountAmount") = dtPromotionLevel.Rows(i).Item("ForCalculateAmount") - dtPromotionLevel.Rows(i).Item("DiscountAmount")
                    dtPromotionLevel.Rows(i).Item("ForCalculateAmount") = 0
                Else
                    dtPromotionLevel.Rows(i).Item("DiscountAmount") = 0
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes discounted prices for one every-N group in the price pass. Only whole sets are
    ''' discounted: the walk covers the total minus the total Mod the threshold, in list order over
    ''' the linked lines, whatever their status. discountAmount with discountAmountPriceType selects
    ''' one price for all sets, one price for each unit, or a money discount per set; otherwise
    ''' percentDiscount applies. Each line's discount is rounded, kept above MinimumPrice, written
    ''' by dType and added to PromotionDiscountPrice, and allow settings are stored at the end.
    ''' </summary>
    Private Sub CalculatePriceEveryNPromotion(ByVal clsVariable As ClassGlobalVariable, ByVal promoBaseOn As Integer, ByVal promoAmountTypeProduct As Integer, ByVal linkID As Integer, ByVal totalCalculateAmount As Decimal, ByVal promoCalculateAmount As Decimal, ByVal discountAmount As Decimal, ByVal discountAmountPriceType As Integer, ByVal discountCalculateOnlyAmount As Decimal, ByVal percentDiscount As Decimal, ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal dType As POSTypeClass.DiscountType, ByVal couponID As Integer, ByVal couponTypeID As Integer, ByVal couponDiscountNo As Integer, ByVal isCalculateCouponForPricePromotion As Boolean, ByVal calculateOrder As Integer)
        Dim totalDiscountAllPriceProduct, totalDiscountAllPricePromotion, forCalculateAmount, promoCalculateRate As Decimal
        Dim strTemplateSumPromotionPrice As Decimal
        Dim productFoundProcess As Boolean
        Dim tmp As CalculatePromotionVersion6_Data
        Dim i, couponHavePriceCondition As Integer

        If FrontUtil.clsUtilData.POSSaveToLogFile = True Then
            FrontUtil.clsUtilData.WriteDataToLogFile("Start Calculate Every N Promotion", "")
        End If

        ' discountCalculateOnlyAmount caps how many units per set are discounted; 0 means no cap
        ' and becomes the -99 marker. Example: a cap of 1 with a total of 7 under buy-3 gives 7 \
        ' 3 = 2 sets, so at most 2 units are discounted.
        If discountCalculateOnlyAmount = 0 Then
            discountCalculateOnlyAmount = -99
        Else
            discountCalculateOnlyAmount = discountCalculateOnlyAmount * (totalCalculateAmount \ promoCalculateAmount)
        End If

        Dim allowOtherDisc, allowOtherDiscSameLevel As Boolean
        allowOtherDisc = False
        allowOtherDiscSameLevel = False

        ' Example: 7 units with threshold 3 give 7 - 1 = 6 units to discount, and the seventh unit
        ' stays at full price.
        forCalculateAmount = totalCalculateAmount - (totalCalculateAmount Mod promoCalculateAmount)
        If discountAmount <> 0 Then
            Select Case discountAmountPriceType
                ' One price for all: promoCalculateRate briefly holds the price of all sets,
                ' strTemplateSumPromotionPrice the whole discount, and
                ' totalDiscountAllPriceProduct becomes the discount per unit. Example: 6 units
                ' worth 840 with a set price of 100 for 2 sets: 840 - 200 = 640 to give, and 640 /
                ' 6 = 106.6667 per unit.
                Case CalculatePromotionVersion6_Data.PRICETYPE_ONEPRICE_FORALL
                    promoCalculateRate = discountAmount * (totalCalculateAmount \ promoCalculateAmount)
                    totalDiscountAllPriceProduct = GetTotalNPromotionCalculatePriceForEveryNPromotion(linkID, promoBaseOn, promoAmountTypeProduct, forCalculateAmount)
                    strTemplateSumPromotionPrice = totalDiscountAllPriceProduct - promoCalculateRate
                    ' Formatting to four decimals and converting back to Decimal rounds the
                    ' per-unit discount; the line that finishes the sets absorbs the rounding
                    ' difference below.
                    totalDiscountAllPriceProduct = Format(strTemplateSumPromotionPrice / forCalculateAmount, "0.0000")
                Case CalculatePromotionVersion6_Data.PRICETYPE_ONEPRICE_FOREACH
                    ' One price for each: discountAmount is the unit price to charge, and it is
                    ' applied per line below.
                    totalDiscountAllPriceProduct = discountAmount
                Case Else
                    ' Money discount: a pool of discountAmount per set. Example: 20 per set over 2
                    ' sets gives a pool of 40 to spread over the lines.
                    totalDiscountAllPriceProduct = discountAmount * (totalCalculateAmount \ promoCalculateAmount)
            End Select
        End If

        Dim doUseTransactionTempUpdate As Boolean
        ' With more than 20 loaded rows and the shop's update table present, each line's write is
        ' queued as a temp row and all are applied in one call after the loop. This transaction's
        ' temp rows for this computer are cleared first.
        If (OrderForNPromotionList.Count > 20) And FrontUtil.clsUtilData.POSHasOrderUpdateDiscountPriceTable = True Then
            doUseTransactionTempUpdate = True
            POSDiscountMySQL.DeleteOrderUpdateDiscountPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, 0, FrontUtil.clsUtilData.POSComputerID)
        Else
            doUseTransactionTempUpdate = False
        End If

        Dim strCalCulatePrice, strDiscountPrice As Decimal
        Dim strUpdateForCalculatePromotionPrice As New System.Text.StringBuilder
        Dim strInsertInOrderPromotionDetailFront As New System.Text.StringBuilder
        couponHavePriceCondition = 0
        Dim commaSeparatePriceSubjectToOtherDiscount, commaSeparatePriceSubjectToOtherDiscountSameLevel As String
        commaSeparatePriceSubjectToOtherDiscount = ""
        commaSeparatePriceSubjectToOtherDiscountSameLevel = ""

        For i = 0 To OrderForNPromotionList.Count - 1
            tmp = OrderForNPromotionList.Item(i)
            ' The walk ends once the whole sets are used up; later lines keep their price.
            If forCalculateAmount <= 0 Then Exit For
            productFoundProcess = False
            Select Case promoAmountTypeProduct
                Case CalculatePromotionVersion6_Data.NPROMOAMOUNTTYPE_SAMEPRODUCT
                    If tmp.ProductID = linkID Then productFoundProcess = True
                Case CalculatePromotionVersion6_Data.NPROMOAMOUNTTYPE_ANYPRODUCT
                    If tmp.PromotionPriceID = linkID Then productFoundProcess = True
            End Select

            If productFoundProcess = True Then
                Dim promoCalculateAmountProduct As Decimal

                Select Case promoBaseOn
                    Case CalculatePromotionVersion6_Data.BASEON_AMOUNT
                        promoCalculateAmountProduct = tmp.Amount
                    Case CalculatePromotionVersion6_Data.BASEON_PRICE
                        promoCalculateAmountProduct = tmp.CalculatePrice
                End Select

                'Calculate Promotion Amount
                If forCalculateAmount >= promoCalculateAmountProduct Then
                    promoCalculateRate = 1
                    forCalculateAmount = forCalculateAmount - promoCalculateAmountProduct
                Else
                    promoCalculateRate = forCalculateAmount / promoCalculateAmountProduct
                    forCalculateAmount = 0
                End If

                Select Case promoBaseOn
                    Case CalculatePromotionVersion6_Data.BASEON_AMOUNT
                        If promoCalculateAmountProduct <> tmp.Amount Then
                            promoCalculateRate = promoCalculateRate * (promoCalculateAmountProduct / tmp.Amount)
                        End If
                        ' totalDiscountAllPricePromotion becomes the number of discounted units on
                        ' this line. With a cap, units are taken from it until it reaches 0, after
                        ' which later lines get 0 units. Example: a cap of 2 on a line with 3
                        ' covered units gives 2 units and empties the cap.
                        If discountCalculateOnlyAmount = -99 Then
                            totalDiscountAllPricePromotion = tmp.Amount * promoCalculateRate
                        ElseIf discountCalculateOnlyAmount > 0 Then
                            totalDiscountAllPricePromotion = tmp.Amount * promoCalculateRate
                            If totalDiscountAllPricePromotion > discountCalculateOnlyAmount Then
                                totalDiscountAllPricePromotion = discountCalculateOnlyAmount
                            End If
                            discountCalculateOnlyAmount = discountCalculateOnlyAmount - totalDiscountAllPricePromotion
                            If discountCalculateOnlyAmount < 0 Then discountCalculateOnlyAmount = 0
                        Else
                            totalDiscountAllPricePromotion = 0
                        End If
                    Case CalculatePromotionVersion6_Data.BASEON_PRICE
                        If promoCalculateAmountProduct <> tmp.CalculatePrice Then
                            promoCalculateRate = promoCalculateRate * (promoCalculateAmountProduct / tmp.CalculatePrice)
                        End If
                        ' Base on price counts the whole line's units; the share of price goes
                        ' through promoCalculateRate instead.
                        totalDiscountAllPricePromotion = tmp.Amount
                End Select

                'DiscountPriceType
                'Money Discount Amount
                If discountAmount <> 0 Then
                    Select Case discountAmountPriceType
                        Case CalculatePromotionVersion6_Data.PRICETYPE_ONEPRICE_FORALL
                            ' Each line except the one that uses up the sets takes its covered
                            ' units times the per-unit discount, and reduces the remaining total
                            ' by the rounded value. The line that finishes the sets takes whatever
                            ' is left, so the rounded amounts add up to the full discount.
                            ' Example: 640 over lines of 4 and 2 units: the first takes 426.6668
                            ' before rounding, and the second takes the rest.
                            If forCalculateAmount <> 0 Then
                                Select Case promoBaseOn
                                    Case CalculatePromotionVersion6_Data.BASEON_AMOUNT
                                        strDiscountPrice = (tmp.Amount * promoCalculateRate) * totalDiscountAllPriceProduct
                                    Case CalculatePromotionVersion6_Data.BASEON_PRICE
                                        strDiscountPrice = (tmp.CalculatePrice * promoCalculateRate) * totalDiscountAllPriceProduct
                                    Case Else
                                        strDiscountPrice = 0
                                End Select
                                strTemplateSumPromotionPrice = strTemplateSumPromotionPrice - RoundingPrice(strDiscountPrice, clsUtilData.POSEachDiscountRoundType, POSTypeClass.RoundTo.POS_Roundto_Baht, clsUtilData.POSNoDigitForRoundingDecimal)
                            Else
                                strDiscountPrice = strTemplateSumPromotionPrice
                                strTemplateSumPromotionPrice = 0
                            End If
                        Case CalculatePromotionVersion6_Data.PRICETYPE_ONEPRICE_FOREACH
                            ' Example: unit price 120, set price 100 and 3 units give (120 - 100)
                            ' × 3 = 60.
                            strDiscountPrice = ((tmp.CalculatePrice / tmp.Amount) - discountAmount) * totalDiscountAllPricePromotion
                        Case Else
                            ' The pool is spent line by line: each line takes the smaller of its
                            ' covered price and what is left. Example: a pool of 40 and a covered
                            ' price of 120 give 40 and empty the pool, so later lines get 0.
                            If totalDiscountAllPriceProduct = 0 Then
                                strDiscountPrice = 0
                            Else
                                Select Case promoBaseOn
                                    Case CalculatePromotionVersion6_Data.BASEON_AMOUNT
                                        strDiscountPrice = (tmp.CalculatePrice / tmp.Amount) * totalDiscountAllPricePromotion
                                    Case CalculatePromotionVersion6_Data.BASEON_PRICE
                                        strDiscountPrice = tmp.CalculatePrice * promoCalculateRate
                                    Case Else
                                        strDiscountPrice = 0
                                End Select
                                If totalDiscountAllPriceProduct <= strDiscountPrice Then
                                    strDiscountPrice = totalDiscountAllPriceProduct
                                    totalDiscountAllPriceProduct = 0
                                Else
                                    totalDiscountAllPriceProduct = totalDiscountAllPriceProduct - strDiscountPrice
                                End If
                            End If
                    End Select
                ElseIf percentDiscount <> 0 Then 'Percent Discount Amount
                    Select Case promoBaseOn
                        Case CalculatePromotionVersion6_Data.BASEON_AMOUNT
                            ' Example: unit price 120, 3 covered units and 10 percent give 36.
                            strDiscountPrice = ((tmp.CalculatePrice / tmp.Amount) * totalDiscountAllPricePromotion * percentDiscount) / 100
                        Case CalculatePromotionVersion6_Data.BASEON_PRICE
                            strDiscountPrice = (tmp.CalculatePrice * promoCalculateRate * percentDiscount) / 100
                        Case Else
                            strDiscountPrice = 0
                    End Select
                End If

                ' Rounding uses the shop's each-discount round type and digit count, so the
                ' written discount may differ from the raw figure by the rounding step.
                strDiscountPrice = RoundingPrice(strDiscountPrice, clsUtilData.POSEachDiscountRoundType, POSTypeClass.RoundTo.POS_Roundto_Baht, clsUtilData.POSNoDigitForRoundingDecimal)
                strCalCulatePrice = tmp.CalculatePrice - strDiscountPrice
                ' The resulting price may not go below MinimumPrice. When it would, the price
                ' becomes the rounded minimum and the discount becomes the difference.
                If strCalCulatePrice <= tmp.MinimumPrice Then
                    strCalCulatePrice = RoundingPrice(tmp.MinimumPrice, clsUtilData.POSEachDiscountRoundType, POSTypeClass.RoundTo.POS_Roundto_Baht, clsUtilData.POSNoDigitForRoundingDecimal)
                    ' In the money-pool case, where totalDiscountAllPriceProduct is the amount
                    ' still to give, the part the minimum price cut off goes back to the pool for
                    ' later rows. Example: price 50, discount 45, minimum 10. The price becomes
                    ' 10, the discount 40, and 5 returns to the pool.
                    ' For one price for all, the cut-off part goes back to the remainder that the
                    ' last discounted row takes.
                    If discountAmount <> 0 Then
                        If discountAmountPriceType = CalculatePromotionVersion6_Data.PRICETYPE_ONEPRICE_FORALL Then
                            strTemplateSumPromotionPrice = strTemplateSumPromotionPrice + (strDiscountPrice - tmp.CalculatePrice + strCalCulatePrice)
                        Else
                            totalDiscountAllPriceProduct = totalDiscountAllPriceProduct + (strDiscountPrice - tmp.CalculatePrice + strCalCulatePrice)
                        End If
                    End If
                    strDiscountPrice = tmp.CalculatePrice - strCalCulatePrice
                    strDiscountPrice = RoundingPrice(strDiscountPrice, clsUtilData.POSEachDiscountRoundType, POSTypeClass.RoundTo.POS_Roundto_Baht, clsUtilData.POSNoDigitForRoundingDecimal)
                End If

                ' Each dType writes through its own update, or through a queued temp row, and also
                ' appends a promotion detail row. The codes 2, 1, 3 and 4 used in these strings
                ' are the same ones used for transType after the loop.
                Select Case dType
                    Case POSTypeClass.DiscountType.NPromotion
                        If doUseTransactionTempUpdate = False Then
                            POSDiscountMySQL.UpdatePriceNPromotionDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, strDiscountPrice, strCalCulatePrice, transDetail.TransactionID, transDetail.ComputerID, tmp.OrderID, tmp.PromoAllowOtherDiscount)
                        Else
                            strUpdateForCalculatePromotionPrice.Append(POSDiscountMySQL.StringForOrderUpdateDiscountPriceCalculateTemp(transDetail.TransactionID, transDetail.ComputerID, tmp.OrderID, FrontUtil.clsUtilData.POSComputerID, 2, strDiscountPrice, strCalCulatePrice, 0, 0, tmp.PromoAllowOtherDiscount) & ", ")
                        End If
                        strInsertInOrderPromotionDetailFront.Append(POSDiscountMySQL.StringForInsertInOrderPromotionDetailFront(transDetail.TransactionID, transDetail.ComputerID, tmp.OrderID, 0, 0, 2, 0, calculateOrder, tmp.PromotionPriceID, 0, strDiscountPrice, strCalCulatePrice) & ", ")
                    Case POSTypeClass.DiscountType.Member
                        If doUseTransactionTempUpdate = False Then
                            POSDiscountMySQL.UpdateMemberDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, tmp.OrderID, transDetail.TransactionID, transDetail.ComputerID, tmp.PercentDiscount, 0, strDiscountPrice, strCalCulatePrice)
                        Else
                            strUpdateForCalculatePromotionPrice.Append(POSDiscountMySQL.StringForOrderUpdateDiscountPriceCalculateTemp(transDetail.TransactionID, transDetail.ComputerID, tmp.OrderID, FrontUtil.clsUtilData.POSComputerID, 1, strDiscountPrice, strCalCulatePrice, tmp.PercentDiscount, 0, tmp.PromoAllowOtherDiscount) & ", ")
                        End If
                        strInsertInOrderPromotionDetailFront.Append(POSDiscountMySQL.StringForInsertInOrderPromotionDetailFront(transDetail.TransactionID, transDetail.ComputerID, tmp.OrderID, 0, linkID, 1, 0, calculateOrder, tmp.PromotionPriceID, 0, strDiscountPrice, strCalCulatePrice) & ", ")
                    Case POSTypeClass.DiscountType.Staff
                        If doUseTransactionTempUpdate = False Then
                            POSDiscountMySQL.UpdateStaffDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, tmp.OrderID, transDetail.TransactionID, transDetail.ComputerID, strDiscountPrice, strCalCulatePrice)
                        Else
                            strUpdateForCalculatePromotionPrice.Append(POSDiscountMySQL.StringForOrderUpdateDiscountPriceCalculateTemp(transDetail.TransactionID, transDetail.ComputerID, tmp.OrderID, FrontUtil.clsUtilData.POSComputerID, 3, strDiscountPrice, strCalCulatePrice, 0, 0, tmp.PromoAllowOtherDiscount) & ", ")
                        End If
                        strInsertInOrderPromotionDetailFront.Append(POSDiscountMySQL.StringForInsertInOrderPromotionDetailFront(transDetail.TransactionID, transDetail.ComputerID, tmp.OrderID, 0, linkID, 3, 0, calculateOrder, tmp.PromotionPriceID, 0, strDiscountPrice, strCalCulatePrice) & ", ")
                    Case POSTypeClass.DiscountType.Coupon
                        ' A coupon applied as a price promotion is written like an N-promotion,
                        ' but its allow flag is 0 when either allow setting is 0 or 2, and 1
                        ' otherwise.
                        If isCalculateCouponForPricePromotion = True Then
                            Dim PromotionAllow As Integer = 1
                            Select Case tmp.PromoAllowOtherDiscount
                                Case 2, 0
                                    PromotionAllow = 0
                            End Select
                            Select Case tmp.PromoAllowOtherDiscountSameLV
                                Case 2, 0
                                    PromotionAllow = 0
                            End Select

                            If doUseTransactionTempUpdate = False Then
                                POSDiscountMySQL.UpdatePriceNPromotionDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, strDiscountPrice, strCalCulatePrice, transDetail.TransactionID, transDetail.ComputerID, tmp.OrderID, PromotionAllow)
                            Else
                                strUpdateForCalculatePromotionPrice.Append(POSDiscountMySQL.StringForOrderUpdateDiscountPriceCalculateTemp(transDetail.TransactionID, transDetail.ComputerID, tmp.OrderID, FrontUtil.clsUtilData.POSComputerID, 2, strDiscountPrice, strCalCulatePrice, 0, 0, PromotionAllow) & ", ")
                            End If
                            strInsertInOrderPromotionDetailFront.Append(POSDiscountMySQL.StringForInsertInOrderPromotionDetailFront(transDetail.TransactionID, transDetail.ComputerID, tmp.OrderID, couponID, couponTypeID, 2, couponDiscountNo, calculateOrder, tmp.PromotionPriceID, 0, strDiscountPrice, strCalCulatePrice) & ", ")
                        Else
                            If doUseTransactionTempUpdate = False Then
                                POSDiscountMySQL.UpdateCouponDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, tmp.OrderID, transDetail.TransactionID, transDetail.ComputerID, tmp.PercentDiscount, 0, strDiscountPrice, strCalCulatePrice)
                            Else
                                strUpdateForCalculatePromotionPrice.Append(POSDiscountMySQL.StringForOrderUpdateDiscountPriceCalculateTemp(transDetail.TransactionID, transDetail.ComputerID, tmp.OrderID, FrontUtil.clsUtilData.POSComputerID, 4, strDiscountPrice, strCalCulatePrice, tmp.PercentDiscount, 0, tmp.PromoAllowOtherDiscount) & ", ")
                            End If
                            strInsertInOrderPromotionDetailFront.Append(POSDiscountMySQL.StringForInsertInOrderPromotionDetailFront(transDetail.TransactionID, transDetail.ComputerID, tmp.OrderID, couponID, couponTypeID, 4, couponDiscountNo, calculateOrder, tmp.PromotionPriceID, 0, strDiscountPrice, strCalCulatePrice) & ", ")
                        End If
                End Select

                ' Counts the rows queued since the last flush, for the batch limit below.
                couponHavePriceCondition = couponHavePriceCondition + 1

                ' When the shop converts this promotion to bonus products, the line's discounted
                ' units and discount are also recorded for that conversion.
                If FrontUtil.clsUtilData.POSConvertNPromoToBonusProduct.IsConvertData = True Then
                    If FrontUtil.clsUtilData.POSConvertNPromoToBonusProduct.IsThisPromotionConvertToBonusProduct(tmp.PromotionPriceID) = True Then
                        POSDiscountMySQL.InsertDataToOrderNPromoConvertToBonusProduct(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, tmp.OrderID, tmp.PromotionPriceID, totalDiscountAllPricePromotion, strDiscountPrice)
                    End If
                End If

                tmp.PromotionDiscountPrice = tmp.PromotionDiscountPrice + strDiscountPrice

                ' Allow settings: 2 queues the order ID and 0 raises a flag, and either clears the
                ' row's OrderAllowDiscount. The same-level setting is checked for coupons and
                ' dType 6. The queued IDs and flags are written after the loop.
                Select Case tmp.PromoAllowOtherDiscount
                    Case 2
                        commaSeparatePriceSubjectToOtherDiscount = commaSeparatePriceSubjectToOtherDiscount & tmp.OrderID & ", "
                        tmp.OrderAllowDiscount = 0
                    Case 0
                        allowOtherDisc = True
                        tmp.OrderAllowDiscount = 0
                End Select

                Select Case dType
                    Case POSTypeClass.DiscountType.Coupon, 6
                        Select Case tmp.PromoAllowOtherDiscountSameLV
                            Case 2
                                commaSeparatePriceSubjectToOtherDiscountSameLevel = commaSeparatePriceSubjectToOtherDiscountSameLevel & tmp.OrderID & ", "
                                tmp.OrderAllowDiscount = 0
                            Case 0
                                allowOtherDiscSameLevel = True
                                tmp.OrderAllowDiscount = 0
                        End Select
                End Select

            End If

            ' Queued rows are flushed when more than 300 are pending or at the list's last index,
            ' and the builders then start again empty.
            If couponHavePriceCondition > 300 Or i = OrderForNPromotionList.Count - 1 Then
                Dim strListInsert As String = strInsertInOrderPromotionDetailFront.ToString
                If strListInsert <> "" Then POSDiscountMySQL.InsertGroupOfDataInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, Mid(strListInsert, 1, Len(strListInsert) - 2))
                If doUseTransactionTempUpdate = True Then
                    strListInsert = strUpdateForCalculatePromotionPrice.ToString
                    If strListInsert <> "" Then POSDiscountMySQL.InsertGroupOfOrderUpdateDiscountPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, Mid(strListInsert, 1, Len(strListInsert) - 2))
                    strUpdateForCalculatePromotionPrice = New System.Text.StringBuilder
                End If
                strInsertInOrderPromotionDetailFront = New System.Text.StringBuilder
                couponHavePriceCondition = 0
            End If
        Next

        ' Applies the queued temp rows in one call; transType must match the code used when the
        ' rows were queued.
        If doUseTransactionTempUpdate = True Then
            Dim transType As Integer
            Select Case dType
                Case POSTypeClass.DiscountType.NPromotion
                    transType = 2
                Case POSTypeClass.DiscountType.Member
                    transType = 1
                Case POSTypeClass.DiscountType.Staff
                    transType = 3
                Case POSTypeClass.DiscountType.Coupon
                    If isCalculateCouponForPricePromotion = True Then
                        transType = 2
                    Else
                        transType = 4
                    End If
            End Select
            POSDiscountMySQL.UpdateCalculatePriceAndClearDataFromOrderUpdateDiscountPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, transType, POSTypeClass.OtherDiscountType.None, FrontUtil.clsUtilData.POSComputerID)
        End If

        ' Stores the allow settings collected during the walk, in the same way as
        ' SetDiscountAllowForCalculateBonusProduct.
        If commaSeparatePriceSubjectToOtherDiscount <> "" Then
            commaSeparatePriceSubjectToOtherDiscount = Mid(commaSeparatePriceSubjectToOtherDiscount, 1, Len(commaSeparatePriceSubjectToOtherDiscount) - 2)
            POSDiscountMySQL.UpdateDiscountAllowInOrderCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, 0, transDetail.TransactionID, transDetail.ComputerID, commaSeparatePriceSubjectToOtherDiscount, False)
            commaSeparatePriceSubjectToOtherDiscount = ""
        End If
        If commaSeparatePriceSubjectToOtherDiscountSameLevel <> "" Then
            commaSeparatePriceSubjectToOtherDiscountSameLevel = Mid(commaSeparatePriceSubjectToOtherDiscountSameLevel, 1, Len(commaSeparatePriceSubjectToOtherDiscountSameLevel) - 2)
            POSDiscountMySQL.UpdateDiscountAllowInOrderCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, 0, transDetail.TransactionID, transDetail.ComputerID, commaSeparatePriceSubjectToOtherDiscountSameLevel, True)
            commaSeparatePriceSubjectToOtherDiscountSameLevel = ""
        End If

        If allowOtherDisc = True Then POSDiscountMySQL.UpdateDiscountAllowInOrderCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, 0, transDetail.TransactionID, transDetail.ComputerID, "", False)
        If allowOtherDiscSameLevel = True Then POSDiscountMySQL.UpdateDiscountAllowInOrderCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, 0, transDetail.TransactionID, transDetail.ComputerID, "", True)

        If FrontUtil.clsUtilData.POSSaveToLogFile = True Then
            FrontUtil.clsUtilData.WriteDataToLogFile("Finish Calculate Every N Promotion", "")
        End If
    End Sub

    ''' <summary>
    ''' Handles a promotion-level group. priceGroupID names the parent promotion, and
    ''' dtPromotionLevel holds its levels, each with a start and end range, an AmountType, a
    ''' PriceType, discounts, an optional bonus cap and a voucher type. The group total is split
    ''' across levels by the same walk as
    ''' GetNPromotionDiscountAmountOnePriceForAllForPromotionLevel, so pieces of one line can fall
    ''' in different levels. In the price pass each piece's discount is added to the row and the row
    ''' is written once; in the bonus pass, bonus sub-levels are counted instead.
    ''' </summary>
    Private Sub CalculatePricePromotionLevel(ByVal clsVariable As ClassGlobalVariable, ByVal promoBaseOn As Integer, ByVal promoAmountTypeProduct As Integer, ByVal linkID As Integer, ByVal totalCalculateAmount As Decimal, ByVal priceGroupID As Integer, ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal dType As POSTypeClass.DiscountType, ByVal couponID As Integer, ByVal couponTypeID As Integer, ByVal couponDiscountNo As Integer, ByVal isCalculateCouponForPricePromotion As Boolean, ByVal isCalculateBonusProduct As Boolean, ByVal calculateOrder As Integer, ByVal promoProperty As String)
        Dim dtPromotionLevel As DataTable
        Dim dtPricePromotionDetailForEachProduct As DataTable
        If FrontUtil.clsUtilData.POSSaveToLogFile = True Then
            FrontUtil.clsUtilData.WriteDataToLogFile("Start Calculate Promotion Level", "")
        End If
        dtPromotionLevel = POSDiscountMySQL.GetNPromotionLevel(clsVariable.POSDBUtil, clsVariable.POSConn, priceGroupID)
        ' A promotion with no levels gets the linked lines' promotion price reset, and nothing
        ' else happens.
        If dtPromotionLevel.Rows.Count = 0 Then
            ResetNPromotionPrice(clsVariable, promoAmountTypeProduct, linkID, transDetail.TransactionID, transDetail.ComputerID, dType, transDetail.TransactionDiscountDetail.CalculateDiscountFrom)
            Exit Sub
        End If
        Dim allowOtherDisc, allowOtherDiscSameLevel As Boolean
        allowOtherDisc = False
        allowOtherDiscSameLevel = False

        Dim findPricePromotion As Boolean = False
        ' Prepares every level before the walk. Bonus sub-levels register their group with a count
        ' of 0 in the bonus pass, so unearned sub-level bonuses are removed; in the price pass
        ' they leave a temp record instead. A bonus cap of 0 on each-discount levels, and on
        ' normal levels that are not one price for all, becomes -99, the no-cap marker. Each level
        ' with a voucher type registers a 0 count, so its old vouchers are cleared unless the walk
        ' reaches that level.
        For i As Integer = 0 To dtPromotionLevel.Rows.Count - 1
            Select Case dtPromotionLevel.Rows(i).Item("AmountType")
                Case CalculatePromotionVersion6_Data.AMOUNTTYPE_BONUSFORSUBPROMOTIONLEVEL
                    If isCalculateBonusProduct = True Then
                        CalculateBonusAmountVersion6_Data.UpdateDataForCalculateBonusProduct(AddBonusAmountList, dtPromotionLevel.Rows(i).Item("PriceGroupID"), promoBaseOn, promoAmountTypeProduct, 0, promoProperty)
                    Else
                        POSDiscountMySQL.InsertNBonusPromoRecordTemp(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, dType, priceGroupID, CalculatePromotionVersion6_Data.AMOUNTTYPE_PROMOTIONLEVEL)
                    End If
                Case CalculatePromotionVersion6_Data.AMOUNTTYPE_NORMAL
                    If dtPromotionLevel.Rows(i).Item("PriceType") = CalculatePromotionVersion6_Data.PRICETYPE_ONEPRICE_FORALL Then
                        findPricePromotion = True
                    ElseIf dtPromotionLevel.Rows(i).Item("BonusProductAmount") = 0 Then
                        dtPromotionLevel.Rows(i).Item("BonusProductAmount") = -99
                    End If
                Case CalculatePromotionVersion6_Data.AMOUNTTYPE_EACHDISCOUNT
                    If dtPromotionLevel.Rows(i).Item("BonusProductAmount") = 0 Then
                        dtPromotionLevel.Rows(i).Item("BonusProductAmount") = -99
                    End If
            End Select

            If dtPromotionLevel.Rows(i).Item("NextReceiptCouponVoucherTypeID") <> 0 Then
                NextReceiptCouponVoucherAmount_Data.UpdateDataForCalculateNextReceiptCouponVoucherAmount(NextReceiptCouponVoucherList, dtPromotionLevel.Rows(i).Item("PriceGroupID"), dtPromotionLevel.Rows(i).Item("NextReceiptCouponVoucherTypeID"), 0)
            End If
        Next

        ' One-price-for-all levels must have their set price turned into a discount pool before
        ' the walk reads DiscountAmount.
        If findPricePromotion = True Then
            GetNPromotionDiscountAmountOnePriceForAllForPromotionLevel(linkID, promoBaseOn, promoAmountTypeProduct, totalCalculateAmount, dtPromotionLevel)
        End If

        Dim doUseTransactionTempUpdate As Boolean
        If (OrderForNPromotionList.Count > 20) And FrontUtil.clsUtilData.POSHasOrderUpdateDiscountPriceTable = True Then
            doUseTransactionTempUpdate = True
            POSDiscountMySQL.DeleteOrderUpdateDiscountPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, 0, FrontUtil.clsUtilData.POSComputerID)
        Else
            doUseTransactionTempUpdate = False
        End If


        Dim strCalCulatePrice, strDiscountPrice As Decimal
        Dim strUpdateForCalculatePromotionPrice As New System.Text.StringBuilder
        Dim strInsertInOrderPromotionDetailFront As New System.Text.StringBuilder
        Dim couponHavePriceCondition, levelIndex, bonusPriceGroupAlreadyCheck As Integer
        couponHavePriceCondition = 0
        levelIndex = 0
        bonusPriceGroupAlreadyCheck = 0
        Dim isProcessAlready As Boolean = False
        Dim levelFrom, levelEnd, j As Integer
        Dim fullCalculatePrice, alreadyProcessCalculatePrice, productLevelCalculatePrice, promoLevelCalculateAmount As Decimal
        Dim forCalculatePrice, discountPrice, discountPercent, calculatePrice, minimumCalculatePrice, totalDiscountAllPricePromotion As Decimal
        Dim isCalculateDiscount, calculateTime As Boolean
        Dim commaSeparatePriceSubjectToOtherDiscount, commaSeparatePriceSubjectToOtherDiscountSameLevel As String
        commaSeparatePriceSubjectToOtherDiscount = ""
        commaSeparatePriceSubjectToOtherDiscountSameLevel = ""
        ' fullCalculatePrice is the group total still to be assigned, playing the part that
        ' forLevelCalculateAmount plays in the one-price helper.
        fullCalculatePrice = totalCalculateAmount
        For i As Integer = 0 To OrderForNPromotionList.Count - 1
            Dim tmp As CalculatePromotionVersion6_Data
            tmp = OrderForNPromotionList.Item(i)
            If fullCalculatePrice <= 0 Then Exit For
            Dim prouctFoundProcess As Boolean = False
            Select Case promoAmountTypeProduct
                Case CalculatePromotionVersion6_Data.NPROMOAMOUNTTYPE_SAMEPRODUCT
                    If tmp.ProductID = linkID Then prouctFoundProcess = True
                Case CalculatePromotionVersion6_Data.NPROMOAMOUNTTYPE_ANYPRODUCT
                    If tmp.PromotionPriceID = linkID Then prouctFoundProcess = True
            End Select
            Select Case promoBaseOn
                Case CalculatePromotionVersion6_Data.BASEON_AMOUNT
                    forCalculatePrice = tmp.Amount - tmp.AlreadyProcessAmount
                Case CalculatePromotionVersion6_Data.BASEON_PRICE
                    forCalculatePrice = tmp.CalculatePrice - tmp.AlreadyProcessAmount
            End Select

            ' Uses the same excess rule as the helper: whatever lies above the current level's end
            ' is taken off this line without a discount. Unlike the helper, an excess equal to the
            ' line's remainder sets the whole line aside here.
            If prouctFoundProcess = True AndAlso isProcessAlready = False Then
                If fullCalculatePrice > dtPromotionLevel.Rows(levelIndex).Item("PromotionLevelEnd") Then
                    alreadyProcessCalculatePrice = fullCalculatePrice - dtPromotionLevel.Rows(levelIndex).Item("PromotionLevelEnd")
                    productLevelCalculatePrice = 0
                    If alreadyProcessCalculatePrice >= forCalculatePrice Then
                        alreadyProcessCalculatePrice = alreadyProcessCalculatePrice - forCalculatePrice
                        productLevelCalculatePrice = forCalculatePrice
                        prouctFoundProcess = False
                    Else
                        forCalculatePrice = forCalculatePrice - alreadyProcessCalculatePrice
                        productLevelCalculatePrice = alreadyProcessCalculatePrice
                        alreadyProcessCalculatePrice = 0
                    End If
                    fullCalculatePrice = fullCalculatePrice - productLevelCalculatePrice
                    tmp.AlreadyProcessAmount = tmp.AlreadyProcessAmount + productLevelCalculatePrice
                End If
            End If
            ' The level search matches the helper's. In addition, the first time a level with a
            ' voucher type is matched, one voucher is counted and the level's type is zeroed, so
            ' later pieces do not count it again. Example: a voucher level reached by three lines
            ' adds one voucher.
            If prouctFoundProcess = True AndAlso isProcessAlready = False Then
                'Some Promotion Level Will apply all amount into last promotion level (if applied for more than one level)
                For j = levelIndex To dtPromotionLevel.Rows.Count - 1
                    levelFrom = dtPromotionLevel.Rows(j).Item("PromotionLevelStart")
                    levelEnd = dtPromotionLevel.Rows(j).Item("PromotionLevelEnd")
                    If levelFrom < fullCalculatePrice And fullCalculatePrice <= levelEnd Then
                        levelIndex = j
                        If dtPromotionLevel.Rows(j).Item("AppliedOnlyInCurrentLevel") = 1 Then
                            alreadyProcessCalculatePrice = fullCalculatePrice - dtPromotionLevel.Rows(j).Item("PromotionLevelStart")
                            If alreadyProcessCalculatePrice = 0 Then alreadyProcessCalculatePrice = 1
                            If alreadyProcessCalculatePrice < forCalculatePrice Then
                                forCalculatePrice = alreadyProcessCalculatePrice
                            End If
                            isProcessAlready = False
                        Else
                            isProcessAlready = True
                        End If
                        If dtPromotionLevel.Rows(j).Item("NextReceiptCouponVoucherTypeID") <> 0 Then
                            NextReceiptCouponVoucherAmount_Data.UpdateDataForCalculateNextReceiptCouponVoucherAmount(NextReceiptCouponVoucherList, dtPromotionLevel.Rows(j).Item("PriceGroupID"), dtPromotionLevel.Rows(j).Item("NextReceiptCouponVoucherTypeID"), 1)
                            dtPromotionLevel.Rows(j).Item("NextReceiptCouponVoucherTypeID") = 0
                        End If
                        Exit For
                    End If
                Next
                If j >= dtPromotionLevel.Rows.Count Then
                    prouctFoundProcess = False
                    fullCalculatePrice = 0
                End If
            End If
            ' totalDiscountAllPricePromotion is the number of units in this piece. Bonus
            ' sub-levels and uncapped levels use the piece's units. A level with a cap gets at
            ' most its remaining cap, which is spent across lines. A level whose cap is used up,
            ' or that kept a cap of 0, gets 0. Base on price counts the line's units.
            If prouctFoundProcess = True Then
                'Calculate Promotion Amount
                Select Case promoBaseOn
                    Case CalculatePromotionVersion6_Data.BASEON_AMOUNT
                        If forCalculatePrice = tmp.Amount Then
                            promoLevelCalculateAmount = 1
                        Else
                            promoLevelCalculateAmount = forCalculatePrice / tmp.Amount
                        End If
                        Select Case dtPromotionLevel.Rows(levelIndex).Item("AmountType")
                            Case CalculatePromotionVersion6_Data.AMOUNTTYPE_BONUSFORSUBPROMOTIONLEVEL
                                totalDiscountAllPricePromotion = tmp.Amount * promoLevelCalculateAmount
                            Case Else
                                If dtPromotionLevel.Rows(levelIndex).Item("BonusProductAmount") = -99 Then
                                    totalDiscountAllPricePromotion = tmp.Amount * promoLevelCalculateAmount
                                ElseIf dtPromotionLevel.Rows(levelIndex).Item("BonusProductAmount") > 0 Then
                                    totalDiscountAllPricePromotion = tmp.Amount * promoLevelCalculateAmount
                                    If totalDiscountAllPricePromotion > dtPromotionLevel.Rows(levelIndex).Item("BonusProductAmount") Then
                                        totalDiscountAllPricePromotion = dtPromotionLevel.Rows(levelIndex).Item("BonusProductAmount")
                                    End If
                                    dtPromotionLevel.Rows(levelIndex).Item("BonusProductAmount") -= totalDiscountAllPricePromotion
                                    If dtPromotionLevel.Rows(levelIndex).Item("BonusProductAmount") < 0 Then dtPromotionLevel.Rows(levelIndex).Item("BonusProductAmount") = 0
                                Else
                                    totalDiscountAllPricePromotion = 0
                                End If
                        End Select

                    Case CalculatePromotionVersion6_Data.BASEON_PRICE
                        If forCalculatePrice = tmp.CalculatePrice Then
                            promoLevelCalculateAmount = 1
                        Else
                            promoLevelCalculateAmount = forCalculatePrice / tmp.CalculatePrice
                        End If
                        totalDiscountAllPricePromotion = tmp.Amount
                End Select

                isCalculateDiscount = False
                ' Normal levels take percent and money from the level. For amount-based one price
                ' for all, DiscountAmount is already the level's remaining pool. One price for
                ' each charges the level price per unit. Any other money discount is capped at the
                ' unit price times units. Example: unit price 120, 2 units and a level amount of
                ' 300 give 240.
                Select Case dtPromotionLevel.Rows(levelIndex).Item("AmountType")
                    Case CalculatePromotionVersion6_Data.AMOUNTTYPE_NORMAL
                        If isCalculateBonusProduct = False Then
                            discountPercent = dtPromotionLevel.Rows(levelIndex).Item("PercentDiscount")
                            discountPrice = dtPromotionLevel.Rows(levelIndex).Item("DiscountAmount")
                            If discountPrice <> 0 Then
                                Select Case promoBaseOn
                                    Case CalculatePromotionVersion6_Data.BASEON_AMOUNT
                                        Select Case dtPromotionLevel.Rows(levelIndex).Item("PriceType")
                                            Case CalculatePromotionVersion6_Data.PRICETYPE_ONEPRICE_FORALL
                                            Case CalculatePromotionVersion6_Data.PRICETYPE_ONEPRICE_FOREACH
                                                discountPrice = ((tmp.CalculatePrice / tmp.Amount) - discountPrice) * totalDiscountAllPricePromotion
                                            Case Else
                                                calculatePrice = (tmp.CalculatePrice / tmp.Amount) * totalDiscountAllPricePromotion
                                                If discountPrice > calculatePrice Then
                                                    discountPrice = calculatePrice
                                                End If
                                        End Select
                                End Select
                            End If
                            isCalculateDiscount = True
                        End If
                    ' Each-discount levels look up the line's product and sale mode under the
                    ' level's group; no detail row means no discount. AmountOrPercent 2 treats the
                    ' detail's DiscountAmount as a unit price to charge, and any other value as
                    ' money off per unit. Example: unit price 120, detail amount 100 and 3 units
                    ' give 60 with value 2 and 300 otherwise. Price-based groups get no money
                    ' discount here.
                    Case CalculatePromotionVersion6_Data.AMOUNTTYPE_EACHDISCOUNT
                        If isCalculateBonusProduct = False Then
                            dtPricePromotionDetailForEachProduct = POSDiscountMySQL.GetPricePromotionDetailForEachProduct(clsVariable.POSDBUtil, clsVariable.POSConn, dtPromotionLevel.Rows(levelIndex).Item("PriceGroupID"), tmp.ProductID, tmp.SaleMode)
                            If dtPricePromotionDetailForEachProduct.Rows.Count = 0 Then
                                discountPercent = 0
                                discountPrice = 0
                            Else
                                discountPercent = dtPricePromotionDetailForEachProduct.Rows(0).Item("DiscountPercent")
                                Select Case promoBaseOn
                                    Case CalculatePromotionVersion6_Data.BASEON_AMOUNT
                                        If dtPricePromotionDetailForEachProduct.Rows(0).Item("AmountOrPercent") <> 2 Then
                                            discountPrice = dtPricePromotionDetailForEachProduct.Rows(0).Item("DiscountAmount") * totalDiscountAllPricePromotion
                                        Else
                                            discountPrice = ((tmp.CalculatePrice / tmp.Amount) - dtPricePromotionDetailForEachProduct.Rows(0).Item("DiscountAmount")) * totalDiscountAllPricePromotion
                                        End If
                                    Case CalculatePromotionVersion6_Data.BASEON_PRICE
                                        discountPrice = 0
                                End Select
                            End If
                            isCalculateDiscount = True
                        End If
                    ' Bonus sub-levels add one earned set for their group in the bonus pass, but
                    ' not twice in a row for the same group, because bonusPriceGroupAlreadyCheck
                    ' holds the last group counted. No discount is calculated for them.
                    Case CalculatePromotionVersion6_Data.AMOUNTTYPE_BONUSFORSUBPROMOTIONLEVEL
                        If bonusPriceGroupAlreadyCheck <> dtPromotionLevel.Rows(levelIndex).Item("PriceGroupID") Then
                            If isCalculateBonusProduct = True Then
                                CalculateBonusAmountVersion6_Data.UpdateDataForCalculateBonusProduct(AddBonusAmountList, dtPromotionLevel.Rows(levelIndex).Item("PriceGroupID"), promoBaseOn, promoAmountTypeProduct, 1, promoProperty)
                            End If
                            bonusPriceGroupAlreadyCheck = dtPromotionLevel.Rows(levelIndex).Item("PriceGroupID")
                        End If
                        isCalculateDiscount = False
                End Select

                If isCalculateDiscount Then
                    ' A money discount is capped at the piece's share of the line price; otherwise
                    ' a percent of the covered price applies. Example: a piece share of 0.5 on a
                    ' 480 line caps any money discount at 240.
                    If discountPrice <> 0 Then
                        calculatePrice = tmp.CalculatePrice * promoLevelCalculateAmount
                        If discountPrice <= calculatePrice Then
                            calculatePrice = discountPrice
                        End If
                    Else
                        If discountPercent <> 0 Then
                            Select Case promoBaseOn
                                Case CalculatePromotionVersion6_Data.BASEON_AMOUNT
                                    calculatePrice = ((tmp.CalculatePrice / tmp.Amount) * totalDiscountAllPricePromotion * discountPercent) / 100
                                Case CalculatePromotionVersion6_Data.BASEON_PRICE
                                    calculatePrice = (tmp.CalculatePrice * promoLevelCalculateAmount * discountPercent) / 100
                                Case Else
                                    calculatePrice = 0
                            End Select
                        Else
                            calculatePrice = 0
                        End If
                    End If

                    calculatePrice = RoundingPrice(calculatePrice, clsUtilData.POSEachDiscountRoundType, POSTypeClass.RoundTo.POS_Roundto_Baht, clsUtilData.POSNoDigitForRoundingDecimal)
                    minimumCalculatePrice = tmp.CalculatePrice - calculatePrice
                    ' The same minimum-price clamp as the every-N path applies, but here nothing
                    ' that the clamp cuts off is returned to the level's pool.
                    If minimumCalculatePrice <= tmp.MinimumPrice Then
                        minimumCalculatePrice = RoundingPrice(tmp.MinimumPrice, clsUtilData.POSEachDiscountRoundType, POSTypeClass.RoundTo.POS_Roundto_Baht, clsUtilData.POSNoDigitForRoundingDecimal)
                        calculatePrice = tmp.CalculatePrice - minimumCalculatePrice
                        calculatePrice = RoundingPrice(calculatePrice, clsUtilData.POSEachDiscountRoundType, POSTypeClass.RoundTo.POS_Roundto_Baht, clsUtilData.POSNoDigitForRoundingDecimal)
                    End If
                    ' Discounts from several levels add up on the row, because one line can be
                    ' split over levels before it is written.
                    tmp.PromotionDiscountPrice = tmp.PromotionDiscountPrice + calculatePrice

                    ' Money spent by normal levels, other than one price for each, is taken from
                    ' the level's DiscountAmount, so later lines share what is left and the amount
                    ' stops at 0.
                    Select Case dtPromotionLevel.Rows(levelIndex).Item("AmountType")
                        Case CalculatePromotionVersion6_Data.AMOUNTTYPE_NORMAL
                            If dtPromotionLevel.Rows(levelIndex).Item("DiscountAmount") > 0 Then
                                Select Case dtPromotionLevel.Rows(levelIndex).Item("PriceType")
                                    Case CalculatePromotionVersion6_Data.PRICETYPE_ONEPRICE_FOREACH
                                    Case Else
                                        dtPromotionLevel.Rows(levelIndex).Item("DiscountAmount") = dtPromotionLevel.Rows(levelIndex).Item("DiscountAmount") - calculatePrice
                                End Select
                            End If
                            If dtPromotionLevel.Rows(levelIndex).Item("DiscountAmount") < 0 Then dtPromotionLevel.Rows(levelIndex).Item("DiscountAmount") = 0
                    End Select
                End If

                ' After a piece, the line is revisited through i - 1 while it has units or price
                ' left, unless it is on the last level, where it is written as it stands.
                ' calculateTime marks when the row's total discount is written: not on a bonus
                ' sub-level, not in the bonus pass, and not when no discount was calculated.
                tmp.AlreadyProcessAmount = tmp.AlreadyProcessAmount + forCalculatePrice
                fullCalculatePrice = fullCalculatePrice - forCalculatePrice
                If levelIndex = dtPromotionLevel.Rows.Count - 1 Then
                    calculateTime = True
                Else
                    Select Case promoBaseOn
                        Case CalculatePromotionVersion6_Data.BASEON_AMOUNT
                            If tmp.AlreadyProcessAmount < tmp.Amount Then
                                i = i - 1
                                calculateTime = False
                            Else
                                calculateTime = True
                            End If
                        Case CalculatePromotionVersion6_Data.BASEON_PRICE
                            If tmp.AlreadyProcessAmount < tmp.CalculatePrice Then
                                i = i - 1
                                calculateTime = False
                            Else
                                calculateTime = True
                            End If
                    End Select
                    If dtPromotionLevel.Rows(levelIndex).Item("AmountType") = CalculatePromotionVersion6_Data.AMOUNTTYPE_BONUSFORSUBPROMOTIONLEVEL Then
                        calculateTime = False
                    End If
                End If

                If isCalculateBonusProduct = True Or isCalculateDiscount = False Then calculateTime = False
                If calculateTime = True Then
                    ' Here strCalCulatePrice carries the rounded accumulated discount and
                    ' strDiscountPrice the resulting price. They therefore reach the writers in
                    ' the same argument positions as the discount and the price in
                    ' CalculatePriceEveryNPromotion. Example: price 480 with 240 accumulated
                    ' writes 240 and 240.
                    strCalCulatePrice = RoundingPrice(tmp.PromotionDiscountPrice, clsUtilData.POSEachDiscountRoundType, POSTypeClass.RoundTo.POS_Roundto_Baht, clsUtilData.POSNoDigitForRoundingDecimal)
                    strDiscountPrice = tmp.CalculatePrice - strCalCulatePrice
                    Select Case dType
                        Case POSTypeClass.DiscountType.NPromotion
                            If doUseTransactionTempUpdate = False Then
                                POSDiscountMySQL.UpdatePriceNPromotionDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, strCalCulatePrice, strDiscountPrice, transDetail.TransactionID, transDetail.ComputerID, tmp.OrderID, tmp.PromoAllowOtherDiscount)
                            Else
                                strUpdateForCalculatePromotionPrice.Append(POSDiscountMySQL.StringForOrderUpdateDiscountPriceCalculateTemp(transDetail.TransactionID, transDetail.ComputerID, tmp.OrderID, FrontUtil.clsUtilData.POSComputerID, 2, strCalCulatePrice, strDiscountPrice, 0, 0, tmp.PromoAllowOtherDiscount) & ", ")
                            End If
                            strInsertInOrderPromotionDetailFront.Append(POSDiscountMySQL.StringForInsertInOrderPromotionDetailFront(transDetail.TransactionID, transDetail.ComputerID, tmp.OrderID, 0, 0, 2, 0, calculateOrder, tmp.PromotionPriceID, 0, strCalCulatePrice, strDiscountPrice) & ", ")
                            couponHavePriceCondition = couponHavePriceCondition + 1
                        Case POSTypeClass.DiscountType.Member
                            If doUseTransactionTempUpdate = False Then
                                POSDiscountMySQL.UpdateMemberDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, tmp.OrderID, transDetail.TransactionID, transDetail.ComputerID, tmp.PercentDiscount, 0, strCalCulatePrice, strDiscountPrice)
                            Else
                                strUpdateForCalculatePromotionPrice.Append(POSDiscountMySQL.StringForOrderUpdateDiscountPriceCalculateTemp(transDetail.TransactionID, transDetail.ComputerID, tmp.OrderID, FrontUtil.clsUtilData.POSComputerID, 1, strCalCulatePrice, strDiscountPrice, tmp.PercentDiscount, 0, tmp.PromoAllowOtherDiscount) & ", ")
                            End If
                            strInsertInOrderPromotionDetailFront.Append(POSDiscountMySQL.StringForInsertInOrderPromotionDetailFront(transDetail.TransactionID, transDetail.ComputerID, tmp.OrderID, 0, linkID, 1, 0, calculateOrder, tmp.PromotionPriceID, 0, strCalCulatePrice, strDiscountPrice) & ", ")
                            couponHavePriceCondition = couponHavePriceCondition + 1
                        Case POSTypeClass.DiscountType.Staff
                            If doUseTransactionTempUpdate = False Then
                                POSDiscountMySQL.UpdateStaffDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, tmp.OrderID, transDetail.TransactionID, transDetail.ComputerID, strCalCulatePrice, strDiscountPrice)
                            Else
                                strUpdateForCalculatePromotionPrice.Append(POSDiscountMySQL.StringForOrderUpdateDiscountPriceCalculateTemp(transDetail.TransactionID, transDetail.ComputerID, tmp.OrderID, FrontUtil.clsUtilData.POSComputerID, 3, strCalCulatePrice, strDiscountPrice, 0, 0, tmp.PromoAllowOtherDiscount) & ", ")
                            End If
                            strInsertInOrderPromotionDetailFront.Append(POSDiscountMySQL.StringForInsertInOrderPromotionDetailFront(transDetail.TransactionID, transDetail.ComputerID, tmp.OrderID, 0, linkID, 3, 0, calculateOrder, tmp.PromotionPriceID, 0, strCalCulatePrice, strDiscountPrice) & ", ")
                            couponHavePriceCondition = couponHavePriceCondition + 1
                        Case POSTypeClass.DiscountType.Coupon
                            If isCalculateCouponForPricePromotion = True Then
                                Dim PromotionAllow As Integer = 1
                                Select Case tmp.PromoAllowOtherDiscount
                                    Case 2, 0
                                        PromotionAllow = 0
                                End Select
                                Select Case tmp.PromoAllowOtherDiscountSameLV
                                    Case 2, 0
                                        PromotionAllow = 0
                                End Select

                                If doUseTransactionTempUpdate = False Then
                                    POSDiscountMySQL.UpdatePriceNPromotionDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, strCalCulatePrice, strDiscountPrice, transDetail.TransactionID, transDetail.ComputerID, tmp.OrderID, PromotionAllow)
                                Else
                                    strUpdateForCalculatePromotionPrice.Append(POSDiscountMySQL.StringForOrderUpdateDiscountPriceCalculateTemp(transDetail.TransactionID, transDetail.ComputerID, tmp.OrderID, FrontUtil.clsUtilData.POSComputerID, 2, strCalCulatePrice, strDiscountPrice, 0, 0, PromotionAllow) & ", ")
                                End If
                                strInsertInOrderPromotionDetailFront.Append(POSDiscountMySQL.StringForInsertInOrderPromotionDetailFront(transDetail.TransactionID, transDetail.ComputerID, tmp.OrderID, couponID, couponTypeID, 2, couponDiscountNo, calculateOrder, tmp.PromotionPriceID, 0, strCalCulatePrice, strDiscountPrice) & ", ")
                                couponHavePriceCondition = couponHavePriceCondition + 1
                            Else
                                If doUseTransactionTempUpdate = False Then
                                    POSDiscountMySQL.UpdateCouponDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, tmp.OrderID, transDetail.TransactionID, transDetail.ComputerID, tmp.PercentDiscount, 0, strCalCulatePrice, strDiscountPrice)
                                Else
                                    strUpdateForCalculatePromotionPrice.Append(POSDiscountMySQL.StringForOrderUpdateDiscountPriceCalculateTemp(transDetail.TransactionID, transDetail.ComputerID, tmp.OrderID, FrontUtil.clsUtilData.POSComputerID, 4, strCalCulatePrice, strDiscountPrice, tmp.PercentDiscount, 0, tmp.PromoAllowOtherDiscount) & ", ")
                                End If
                                strInsertInOrderPromotionDetailFront.Append(POSDiscountMySQL.StringForInsertInOrderPromotionDetailFront(transDetail.TransactionID, transDetail.ComputerID, tmp.OrderID, couponID, couponTypeID, 4, couponDiscountNo, calculateOrder, tmp.PromotionPriceID, 0, strCalCulatePrice, strDiscountPrice) & ", ")
                                couponHavePriceCondition = couponHavePriceCondition + 1
                            End If
                    End Select

                    If FrontUtil.clsUtilData.POSConvertNPromoToBonusProduct.IsConvertData = True Then
                        If FrontUtil.clsUtilData.POSConvertNPromoToBonusProduct.IsThisPromotionConvertToBonusProduct(tmp.PromotionPriceID) = True Then
                            POSDiscountMySQL.InsertDataToOrderNPromoConvertToBonusProduct(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, tmp.OrderID, tmp.PromotionPriceID, totalDiscountAllPricePromotion, strCalCulatePrice)
                        End If
                    End If

                    Select Case tmp.PromoAllowOtherDiscount
                        Case 2
                            commaSeparatePriceSubjectToOtherDiscount = commaSeparatePriceSubjectToOtherDiscount & tmp.OrderID & ", "
                            tmp.OrderAllowDiscount = 0
                        Case 0
                            allowOtherDisc = True
                            tmp.OrderAllowDiscount = 0
                    End Select

                    Select Case dType
                        Case POSTypeClass.DiscountType.Coupon, 6
                            Select Case tmp.PromoAllowOtherDiscountSameLV
                                Case 2
                                    commaSeparatePriceSubjectToOtherDiscountSameLevel = commaSeparatePriceSubjectToOtherDiscountSameLevel & tmp.OrderID & ", "
                                    tmp.OrderAllowDiscount = 0
                                Case 0
                                    allowOtherDiscSameLevel = True
                                    tmp.OrderAllowDiscount = 0
                            End Select
                    End Select

                End If
            End If
            ' Uses the same batching as CalculatePriceEveryNPromotion, flushing above 300 queued
            ' rows or at the list's last index.
            If couponHavePriceCondition > 300 Or i = OrderForNPromotionList.Count - 1 Then
                Dim strListInsert As String = strInsertInOrderPromotionDetailFront.ToString
                If strListInsert <> "" Then POSDiscountMySQL.InsertGroupOfDataInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, Mid(strListInsert, 1, Len(strListInsert) - 2))
                If doUseTransactionTempUpdate = True Then
                    strListInsert = strUpdateForCalculatePromotionPrice.ToString
                    If strListInsert <> "" Then POSDiscountMySQL.InsertGroupOfOrderUpdateDiscountPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, Mid(strListInsert, 1, Len(strListInsert) - 2))
                    strUpdateForCalculatePromotionPrice = New System.Text.StringBuilder
                End If
                strInsertInOrderPromotionDetailFront = New System.Text.StringBuilder
                couponHavePriceCondition = 0
            End If

        Next

        If doUseTransactionTempUpdate = True Then
            Dim transType As Integer
            Select Case dType
                Case POSTypeClass.DiscountType.NPromotion
                    transType = 2
                Case POSTypeClass.DiscountType.Member
                    transType = 1
                Case POSTypeClass.DiscountType.Staff
                    transType = 3
                Case POSTypeClass.DiscountType.Coupon
                    If isCalculateCouponForPricePromotion = True Then
                        transType = 2
                    Else
                        transType = 4
                    End If
            End Select
            POSDiscountMySQL.UpdateCalculatePriceAndClearDataFromOrderUpdateDiscountPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, transType, POSTypeClass.OtherDiscountType.None, FrontUtil.clsUtilData.POSComputerID)
        End If

        If commaSeparatePriceSubjectToOtherDiscount <> "" Then
            commaSeparatePriceSubjectToOtherDiscount = Mid(commaSeparatePriceSubjectToOtherDiscount, 1, Len(commaSeparatePriceSubjectToOtherDiscount) - 2)
            POSDiscountMySQL.UpdateDiscountAllowInOrderCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, 0, transDetail.TransactionID, transDetail.ComputerID, commaSeparatePriceSubjectToOtherDiscount, False)
            commaSeparatePriceSubjectToOtherDiscount = ""
        End If
        If commaSeparatePriceSubjectToOtherDiscountSameLevel <> "" Then
            commaSeparatePriceSubjectToOtherDiscountSameLevel = Mid(commaSeparatePriceSubjectToOtherDiscountSameLevel, 1, Len(commaSeparatePriceSubjectToOtherDiscountSameLevel) - 2)
            POSDiscountMySQL.UpdateDiscountAllowInOrderCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, 0, transDetail.TransactionID, transDetail.ComputerID, commaSeparatePriceSubjectToOtherDiscountSameLevel, True)
            commaSeparatePriceSubjectToOtherDiscountSameLevel = ""
        End If

        If allowOtherDisc = True Then POSDiscountMySQL.UpdateDiscountAllowInOrderCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, 0, transDetail.TransactionID, transDetail.ComputerID, "", False)
        If allowOtherDiscSameLevel = True Then POSDiscountMySQL.UpdateDiscountAllowInOrderCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, 0, transDetail.TransactionID, transDetail.ComputerID, "", True)

        If FrontUtil.clsUtilData.POSSaveToLogFile = True Then
            FrontUtil.clsUtilData.WriteDataToLogFile("Finish Calculate Promotion Level", "")
        End If
    End Sub


    ''' <summary>
    ''' Reconciles bonus lines with AddBonusAmountList in the bonus pass. For each group, the bonus
    ''' units already in the order are compared with the earned sets times the promotion's
    ''' BonusProductAmount, read from the first row of GetPromotionDetail. Example with 2 sets × 1 =
    ''' 2: 2 existing units add nothing; 1 existing unit adds one more; 3 existing units show a
    ''' message, all 3 are deleted and 2 are added again.
    ''' </summary>
    Private Sub CalculateBonusProductPromotion(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal dType As POSTypeClass.DiscountType)
        For Each tmp In AddBonusAmountList
            Dim noOfBonusProductAlready As Decimal = NoOfBonusProductInOrderDetail(tmp.PromotionID)
            ' No earned sets: existing bonus lines are removed after an information message taken
            ' from the language table, with built-in fallback text.
            If tmp.AmountForAddBonusProduct = 0 Then
                If noOfBonusProductAlready <> 0 Then
                    Dim sMessage As String
                    sMessage = FrontUtil.POSLanguageFunction.GetLanguageText(10, 43, "เนื่องจากจำนวนสินค้าที่มีไม่เข้าข่ายของโปรโมชั่นที่กำหนด ดังนั้นโปรแกรมจะทำการลบสินค้าโปรโมชั่นออก ")
                    POSFrontAuthorizeAndMessage.MessageDialog(sMessage, FrontUtil.POSLanguageFunction.GetLanguageText(10, 44, "ลบสินค้าโปรโมชั่น"), MessageBoxIcon.Information)
                    DeleteBonusProductInOrderDetail(clsVariable, tmp.PromotionID, transDetail)
                End If
            Else

                Dim dtBonus As DataTable
                Dim totalBonusAmount As Decimal
                Dim bonusProductAmount As Integer

                dtBonus = POSDiscountMySQL.GetPromotionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, tmp.PromotionID)
                bonusProductAmount = dtBonus.Rows(0).Item("BonusProductAmount")

                totalBonusAmount = tmp.AmountForAddBonusProduct * bonusProductAmount

                If totalBonusAmount = noOfBonusProductAlready Then
                    If dType = POSTypeClass.DiscountType.NPromotion Then SetDiscountAllowNPromotion(clsVariable, tmp.PromotionAmountTypeProduct, tmp.PromotionBaseOn, tmp.PromotionID, transDetail.TransactionID, transDetail.ComputerID)
                    totalBonusAmount = 0
                ElseIf totalBonusAmount > noOfBonusProductAlready Then
                    totalBonusAmount = totalBonusAmount - noOfBonusProductAlready
                ElseIf totalBonusAmount < noOfBonusProductAlready Then
                    Dim sMessage As String
                    sMessage = FrontUtil.POSLanguageFunction.GetLanguageText(10, 37, "เนื่องจากมีการเปลี่ยนแปลงจำนวนสินค้าออกจากออเดอร์ ทำให้จำนวนสินค้าโปรโมชั่นในออเดอร์มากกว่าจำนวนที่สามารถเพิ่มได้จริง") & vbLf & FrontUtil.POSLanguageFunction.GetLanguageText(10, 38, "ดังนั้นโปรแกรมจะให้ใส่สินค้าโปรโมชั่นใหม่อีกครั้ง ")
                    POSFrontAuthorizeAndMessage.MessageDialog(sMessage, FrontUtil.POSLanguageFunction.GetLanguageText(10, 39, "เปลี่ยนแปลงจำนวนสินค้าโปรโมชั่น"), MessageBoxIcon.Information)
                    ' The full earned amount is added again only when the delete succeeded; if it
                    ' failed, nothing is added.
                    If Not DeleteBonusProductInOrderDetail(clsVariable, tmp.PromotionID, transDetail) Then totalBonusAmount = 0
                End If

                If totalBonusAmount <> 0 Then
                    AddBonusProductIntoDatabase(clsVariable, totalBonusAmount, transDetail.TransactionID, transDetail.ComputerID, transDetail.SaleDate, transDetail.SaleMode, tmp.PromotionID, dType, tmp.PromotionProperty, transDetail.TableID, False)
                    ' For N-promotions, allow-discount flags are stored from the lines that earned
                    ' the bonus, both after an add and when the counts already matched.
                    If dType = POSTypeClass.DiscountType.NPromotion Then SetDiscountAllowNPromotion(clsVariable, tmp.PromotionAmountTypeProduct, tmp.PromotionBaseOn, tmp.PromotionID, transDetail.TransactionID, transDetail.ComputerID)
                End If
            End If
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Sums the units of this promotion's lines with status 5, 7 or 8 that are not marked
    ''' processed. AlreadyProcess is set only on status 1, 2 and 6 lines in this module, so every
    ''' such bonus line counts.
    ''' </summary>
    Private Function NoOfBonusProductInOrderDetail(ByVal promoID As Integer) As Decimal
        Dim bonusProductAlready As Decimal
        bonusProductAlready = 0

        For Each tmp As CalculatePromotionVersion6_Data In OrderForNPromotionList
            If tmp.PromotionPriceID = promoID Then
                Select Case tmp.OrderStatus
                    Case 5, 8, 7
                    Case Else
                        Continue For
                End Select
                If tmp.AlreadyProcess = False Then
                    bonusProductAlready = bonusProductAlready + tmp.Amount
                End If
            End If
        Next

        Return bonusProductAlready
    End Function

#Region "Clear Bonus Product And Next Receipt Coupon Voucher List"
    ''' <summary>
    ''' Removes a promotion's bonus lines and next-receipt vouchers outside a calculation, taking
    ''' lines from transDetail's own order list rather than the module lists. The group IDs depend
    ''' on the promotion kind: the version-5 switch or an every-N bonus uses promoID alone; a
    ''' promotion level also adds all its level groups, as "11, 12, 10" for levels 11 and 12 under
    ''' 10; any other kind clears vouchers of promoID but looks for no bonus lines.
    ''' </summary>
    Friend Sub ClearAllBonusProductAndNextReceiptCouponVoucherInTransaction(ByVal clsVariable As ClassGlobalVariable, ByVal promoID As Integer, ByVal promoAmountType As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail)
        Dim clearNextReceiptCouponVoucherPriceGroupID As String
        Dim findOrderID As Boolean
        If clsVariable.isUseNPromotionVersion5 = True Then
            clearNextReceiptCouponVoucherPriceGroupID = promoID
            findOrderID = True
        Else
            Select Case promoAmountType
                Case CalculatePromotionVersion6_Data.AMOUNTTYPE_PROMOTIONLEVEL
                    Dim dtLevel As DataTable
                    dtLevel = POSDiscountMySQL.GetNPromotionLevel(clsVariable.POSDBUtil, clsVariable.POSConn, promoID)
                    clearNextReceiptCouponVoucherPriceGroupID = ""
                    For i As Integer = 0 To dtLevel.Rows.Count - 1
                        clearNextReceiptCouponVoucherPriceGroupID = clearNextReceiptCouponVoucherPriceGroupID & dtLevel.Rows(i).Item("PriceGroupID") & ", "
                    Next
                    clearNextReceiptCouponVoucherPriceGroupID = clearNextReceiptCouponVoucherPriceGroupID & promoID
                    findOrderID = True
                Case CalculatePromotionVersion6_Data.AMOUNTTYPE_EVERYN_BONUS
                    clearNextReceiptCouponVoucherPriceGroupID = promoID
                    findOrderID = True
                Case Else
                    clearNextReceiptCouponVoucherPriceGroupID = promoID
                    findOrderID = False
            End Select
        End If

        Dim bonusOrderList As New List(Of POSTypeClass.Data_OrderDetail)
        If findOrderID = True Then
            Dim dt As DataTable
            Dim tmp As POSTypeClass.Data_OrderDetail
            Dim N() As DataRow

            ' Bonus lines are the lines in transDetail.OrderList with status 5, 7 or 8 whose ID
            ' the query returns for these groups. The copies carry only the fields the delete
            ' uses.
            dt = POSDiscountMySQL.GetOrderIDOfBonusOrderInTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, clearNextReceiptCouponVoucherPriceGroupID)

            For Each tmpOrderDetail As POSTypeClass.Data_OrderDetail In transDetail.OrderList
                Select Case tmpOrderDetail.iOrderStatus
                    Case 5, 8, 7
                        N = dt.Select("OrderDetailID = " & tmpOrderDetail.iOrderID)
                        If N.Length > 0 Then
                            tmp = New POSTypeClass.Data_OrderDetail
                            tmp.iOrderID = tmpOrderDetail.iOrderID
                            tmp.iProductID = tmpOrderDetail.iProductID
                            tmp.fAmount = tmpOrderDetail.fAmount
                            tmp.iOrderStatus = tmpOrderDetail.iOrderStatus
                            tmp.iProductSetType = tmpOrderDetail.iProductSetType
                            bonusOrderList.Add(tmp)
                        End If
                End Select
            Next
        End If

        DeleteBonusOrderAndClearNextReceiptCouponVoucherInDatabase(clsVariable, clearNextReceiptCouponVoucherPriceGroupID, bonusOrderList, transDetail)
    End Sub

    ''' <summary>
    ''' Deletes this promotion's bonus lines, taken from the module list, and leaves vouchers alone
    ''' by passing no group IDs. Returns whether the delete succeeded.
    ''' </summary>
    Private Function DeleteBonusProductInOrderDetail(ByVal clsVariable As ClassGlobalVariable, ByVal promoID As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail) As Boolean
        Dim bonusOrderList As New List(Of POSTypeClass.Data_OrderDetail)
        Dim tmpOrderDetail As POSTypeClass.Data_OrderDetail
        For Each tmp As CalculatePromotionVersion6_Data In OrderForNPromotionList
            If tmp.PromotionPriceID = promoID Then
                Select Case tmp.OrderStatus
                    Case 5, 8, 7
                    Case Else
                        Continue For
                End Select
                tmpOrderDetail = New POSTypeClass.Data_OrderDetail
                tmpOrderDetail.iOrderID = tmp.OrderID
                tmpOrderDetail.iProductID = tmp.ProductID
                tmpOrderDetail.fAmount = tmp.Amount
                tmpOrderDetail.iOrderStatus = tmp.OrderStatus
                tmpOrderDetail.iProductSetType = tmp.OrderProductSetType
                bonusOrderList.Add(tmpOrderDetail)
            End If
        Next

        Return DeleteBonusOrderAndClearNextReceiptCouponVoucherInDatabase(clsVariable, "", bonusOrderList, transDetail)
    End Function

    ''' <summary>
    ''' Deletes the given bonus lines, and their next-receipt vouchers when group IDs are given, in
    ''' one serializable transaction. A failure rolls everything back, shows the error and returns
    ''' False.
    ''' </summary>
    Private Function DeleteBonusOrderAndClearNextReceiptCouponVoucherInDatabase(ByVal clsVariable As ClassGlobalVariable, ByVal clearNextReceiptCouponVoucherPriceGroupID As String, ByVal deleteBonusOrder As List(Of POSTypeClass.Data_OrderDetail), ByRef transDetail As POSTypeClass.Data_TransactionDetail) As Boolean
        Dim tmp As POSTypeClass.Data_OrderDetail
        Dim deleteOrderID As String = ""
        Dim arrayListPackageDetail(-1) As Integer
        Dim arrayListProductInSet(-1) As Integer
        Dim i, orderProcessStatus As Integer
        Dim trans As MySql.Data.MySqlClient.MySqlTransaction
        Dim currentServerDateTime, message As String
        ' Builds "201, 202, " from all order IDs, plus separate arrays of set sub-product and
        ' package lines, which get their own deletes before the order rows. Each array starts
        ' empty from the (-1) bound and grows by one per ID.
        For Each tmp In deleteBonusOrder
            deleteOrderID = deleteOrderID & tmp.iOrderID & ", "
            Select Case tmp.iProductSetType
                Case POSTypeClass.ProductSetType.SubProduct
                    ReDim Preserve arrayListProductInSet(arrayListProductInSet.Length)
                    arrayListProductInSet(arrayListProductInSet.Length - 1) = tmp.iOrderID
                Case POSTypeClass.ProductSetType.SetPackage
                    ReDim Preserve arrayListPackageDetail(arrayListPackageDetail.Length)
                    arrayListPackageDetail(arrayListPackageDetail.Length - 1) = tmp.iOrderID
            End Select

        Next

        ' The order-process status written for deleted lines is 98 when the shop's void-bill
        ' option is 2, and 99 otherwise.
        If clsUtilData.POSShopProperty("VoidBillProduceProductOption") = 2 Then
            orderProcessStatus = 98
        Else
            orderProcessStatus = 99
        End If
        Dim isPrintVoidOrder As Boolean
        ' Whether to print a void slip follows the computer's kitchen print settings, and the user
        ' is asked when the setting is always ask. The prompt and printing happen before the
        ' transaction starts, so a later rollback does not undo a printed slip.
        If clsUtilData.POSComputerProperty("PrintToKitchen") = 1 Then
            Select Case clsUtilData.POSComputerProperty("PrintVoidOrderOption")
                Case POSTypeClass.PrintVoidOrderOption.AlwaysAsk
                    If POSFrontAuthorizeAndMessage.ConfirmDialog(FrontUtil.POSLanguageFunction.GetLanguageText(5, 15, "รายการที่ต้องการยกเลิก ต้องการให้พิมพ์ยกเลิกรายการด้วยหรือไม่"), FrontUtil.POSLanguageFunction.GetLanguageText(5, 16, "พิมพ์ยกเลิกรายการ")) = Windows.Forms.DialogResult.Yes Then
                        isPrintVoidOrder = True
                    Else
                        isPrintVoidOrder = False
                    End If
                Case POSTypeClass.PrintVoidOrderOption.AlwaysPrint
                    isPrintVoidOrder = True
                Case POSTypeClass.PrintVoidOrderOption.NotPrint
                    isPrintVoidOrder = False
            End Select
        Else
            isPrintVoidOrder = False
        End If

        If isPrintVoidOrder = True Then
            message = ""
            isPrintVoidOrder = PrintVoidOrder(clsVariable, transDetail, deleteBonusOrder, FrontUtil.clsUtilData.POSStaffData.iStaffID, FrontUtil.clsUtilData.POSStaffData.szStaffCode, FrontUtil.clsUtilData.POSStaffData.szStaffFirstName, FrontUtil.clsUtilData.POSStaffData.szStaffLastName, "Delete From Bonus Order", message)
        End If

        ' The server time is read once, so every delete in the transaction records the same time.
        currentServerDateTime = FormatDateTimeForMySQL(POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))

        trans = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
        Try
            ' Order of deletes: set sub-products and package details first, then order-process
            ' rows for the shop's checker or KDS system (none for other systems), then the order
            ' rows, then the vouchers.
            If arrayListProductInSet.Length > 0 Then
                POSOrderMySQL.DeleteProductInProductSet(clsVariable.POSDBUtil, clsVariable.POSConn, trans, arrayListProductInSet, transDetail.TransactionID, transDetail.ComputerID, transDetail.SaleDate, FrontUtil.clsUtilData.POSShopProperty("OrderSpaStaffByQueue"), FrontUtil.clsUtilData.noRangeInHour, FrontUtil.clsUtilData.noMinuteInRange, FrontUtil.clsUtilData.POSShopProperty("HasCheckerSystem"), FrontUtil.clsUtilData.POSShopID, FrontUtil.clsUtilData.POSStaffData.iStaffID, currentServerDateTime)
            End If

            If arrayListPackageDetail.Length > 0 Then
                For i = 0 To arrayListPackageDetail.Length - 1
                    POSPackageMySQL.DeletePackageDetail(clsVariable.POSDBUtil, clsVariable.POSConn, trans, transDetail.TransactionID, transDetail.ComputerID, arrayListPackageDetail(i), transDetail.SaleDate, FrontUtil.clsUtilData.POSShopProperty("OrderSpaStaffByQueue"), FrontUtil.clsUtilData.noRangeInHour, FrontUtil.clsUtilData.noMinuteInRange, FrontUtil.clsUtilData.POSStaffData.iStaffID, currentServerDateTime)
                Next
            End If

            If deleteOrderID <> "" Then
                deleteOrderID = Mid(deleteOrderID, 1, Len(deleteOrderID) - 2)
                Select Case FrontUtil.clsUtilData.POSShopProperty("HasCheckerSystem")
                    Case POSTypeClass.Add_Enum_CheckerSystemStatus.New_CheckerSystem, POSTypeClass.Add_Enum_CheckerSystemStatus.New_CheckerAndKitchenSystem
                        POSOrderMySQL.DeleteGroupOfOrderProcessDetail(clsVariable.POSDBUtil, clsVariable.POSConn, trans, FrontUtil.clsUtilData.POSShopID, deleteOrderID, transDetail.TransactionID, transDetail.ComputerID, orderProcessStatus, FrontUtil.clsUtilData.POSStaffData.iStaffID, currentServerDateTime)
                    Case POSTypeClass.Add_Enum_CheckerSystemStatus.KDS_System
                        POSOrderProcessSQL.POSOrderProcessSQL.KDS_DeleteKDSOrderProcessDetail(clsVariable.POSDBUtil, clsVariable.POSConn, trans, transDetail.TransactionID, transDetail.ComputerID, deleteOrderID, False, orderProcessStatus, FrontUtil.clsUtilData.POSStaffData.iStaffID, currentServerDateTime)
                End Select
                POSOrderMySQL.DeleteOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, trans, deleteOrderID, transDetail.TransactionID, transDetail.ComputerID)
            End If

            If clearNextReceiptCouponVoucherPriceGroupID <> "" Then
                POSDiscountMySQL.DeleteNextReceiptCouponVoucherDetail(clsVariable.POSDBUtil, clsVariable.POSConn, trans, transDetail.TransactionID, transDetail.ComputerID, clearNextReceiptCouponVoucherPriceGroupID)
            End If
            trans.Commit()
            Return True
        Catch ex As Exception
            trans.Rollback()
            POSFrontAuthorizeAndMessage.MessageDialog(ex.ToString, "Error When Delete Bonus Product In Transaction", MessageBoxIcon.Error)
            Return False
        End Try
    End Function

#End Region

#Region "Edit N-Promotion Calculate Discount And Product Bonus Amount"
    ''' <summary>
    ''' Resets the promotion discount of each loaded line linked to baseOnLinkID, by ProductID for
    ''' same product or by PromotionPriceID for any product, whatever its status. The last flag is
    ''' False only for a non-N-promotion discount calculated from the base product; every other case
    ''' passes True.
    ''' </summary>
    Private Sub ResetNPromotionPrice(ByVal clsVariable As ClassGlobalVariable, ByVal NAmountTypeProduct As Integer, ByVal baseOnLinkID As Integer, ByVal transID As Integer, ByVal comID As Integer, ByVal dType As POSTypeClass.DiscountType, ByVal calDiscountFrom As POSTypeClass.CalculateDiscountProductBy)
        Dim i As Integer
        For i = 0 To OrderForNPromotionList.Count - 1
            Dim tmp As CalculatePromotionVersion6_Data
            tmp = OrderForNPromotionList.Item(i)
            Select Case NAmountTypeProduct
                Case CalculatePromotionVersion6_Data.NPROMOAMOUNTTYPE_SAMEPRODUCT
                    If tmp.ProductID = baseOnLinkID Then
                        If dType = POSTypeClass.DiscountType.NPromotion Then
                            POSDiscountMySQL.ResetPromotionDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, tmp.OrderID, dType, tmp.OrderAllowDiscount, True)
                        Else
                            If calDiscountFrom = POSTypeClass.CalculateDiscountProductBy.CalBaseProduct Then
                                POSDiscountMySQL.ResetPromotionDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, tmp.OrderID, dType, tmp.OrderAllowDiscount, False)
                            Else
                                POSDiscountMySQL.ResetPromotionDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, tmp.OrderID, dType, tmp.OrderAllowDiscount, True)
                            End If
                        End If
                    End If
                Case CalculatePromotionVersion6_Data.NPROMOAMOUNTTYPE_ANYPRODUCT
                    If tmp.PromotionPriceID = baseOnLinkID Then
                        If dType = POSTypeClass.DiscountType.NPromotion Then
                            POSDiscountMySQL.ResetPromotionDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, tmp.OrderID, dType, tmp.OrderAllowDiscount, True)
                        Else
                            If calDiscountFrom = POSTypeClass.CalculateDiscountProductBy.CalBaseProduct Then
                                POSDiscountMySQL.ResetPromotionDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, tmp.OrderID, dType, tmp.OrderAllowDiscount, False)
                            Else
                                POSDiscountMySQL.ResetPromotionDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, tmp.OrderID, dType, tmp.OrderAllowDiscount, True)
                            End If
                        End If
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Replaces stored vouchers. It first deletes those of every group in the list, then inserts
    ''' CreateAmount vouchers per entry, with consecutive IDs starting from
    ''' GetNewCreateNextReceiptCouponID. Example: start 5 with entries (10, type 3, 2) and (11, type
    ''' 4, 1) gives IDs 5 and 6 of type 3 and ID 7 of type 4. An entry with 0 only deletes. A group
    ''' listed under two voucher types appears twice in the delete list.
    ''' </summary>
    Private Sub CreateCouponVoucherForNextReceiptFromList(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer)
        If NextReceiptCouponVoucherList.Count = 0 Then Exit Sub
        Dim nextReceiptID, j As Integer
        Dim fromPromoComma As String = ""
        For Each tmp As NextReceiptCouponVoucherAmount_Data In NextReceiptCouponVoucherList
            fromPromoComma = fromPromoComma & tmp.FromPromotionID & ", "
        Next
        If fromPromoComma <> "" Then
            fromPromoComma = Mid(fromPromoComma, 1, Len(fromPromoComma) - 2)
            POSDiscountMySQL.DeleteNextReceiptCouponVoucherDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, fromPromoComma)
        End If
        nextReceiptID = POSDiscountMySQL.GetNewCreateNextReceiptCouponID(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID)
        For Each tmp As NextReceiptCouponVoucherAmount_Data In NextReceiptCouponVoucherList
            For j = 0 To tmp.CreateAmount - 1
                POSDiscountMySQL.InsertNextReceiptCouponVoucherDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, nextReceiptID, tmp.NextCouponVoucherTypeID, tmp.FromPromotionID)
                nextReceiptID = nextReceiptID + 1
            Next
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Represents one loaded order line, with the rules of its promotion and the working state of a
    ''' calculation. Rows are mutable and shared by reference through OrderForNPromotionList, so one
    ''' helper's changes are visible to the next.
    ''' </summary>
    Friend Class CalculatePromotionVersion6_Data
        Public TransID, TransComID, OrderID, SaleMode As Integer
        Public Amount As Decimal
        Public ProductID, OrderStatus, PromotionPriceID As Integer
        Public PromotionProperty As String
        Public AmountType As Integer
        Public NPromoBaseOn, NPromoAmountTypeProduct, NextReceiptCouponVoucherTypeID As Integer
        Public NPromoProductAmount, NPromoPriceAmount As Decimal
        ''' <summary>
        ''' True once a total helper has counted this line into a group; only status 1, 2 and 6
        ''' lines are marked.
        ''' </summary>
        Public AlreadyProcess As Boolean
        ''' <summary>
        ''' Holds the units or price of the line already assigned to levels during a level walk; the
        ''' one-price helper resets it to 0 when it finishes.
        ''' </summary>
        Public AlreadyProcessAmount As Decimal
        Public PercentDiscount, DiscountAmount As Decimal
        Public DiscountAmountPriceType As Integer
        ''' <summary>
        ''' DiscountAmountCalculateOnlyAmount is loaded from BonusProductAmount and caps discounted
        ''' units per set in the every-N path, with 0 meaning no cap. MinimumPrice is loaded from
        ''' FoodMinimumPrice and is the lowest price a discount may leave.
        ''' </summary>
        Public DiscountAmountCalculateOnlyAmount, CalculatePrice, MinimumPrice As Decimal
        ''' <summary>
        ''' Holds the rounded discount given to this line during the current call;
        ''' CalculateNPromotion returns the sum of this field over all rows.
        ''' </summary>
        Public PromotionDiscountPrice As Decimal
        ''' <summary>
        ''' Only the values 0 and 2 change anything here: 2 queues the order ID for an update and 0
        ''' raises a transaction-wide flag.
        ''' </summary>
        Public PromoAllowOtherDiscount As Integer
        Public PromoAllowOtherDiscountSameLV As Integer
        ''' <summary>
        ''' Set to 0 when the allow settings forbid other discounts, and passed to
        ''' ResetPromotionDiscount when prices are reset.
        ''' </summary>
        Public OrderAllowDiscount As Integer
        Public OrderProductSetType As Integer

        ''' <summary>
        ''' NORMAL, BONUSFORSUBPROMOTIONLEVEL and EACHDISCOUNT are compared only with level rows;
        ''' EVERYN_DISCOUNT, EVERYN_BONUS and PROMOTIONLEVEL are compared with a line's AmountType.
        ''' </summary>
        Public Const AMOUNTTYPE_NORMAL As Integer = 0
        Public Const AMOUNTTYPE_EVERYN_DISCOUNT As Integer = 1
        Public Const AMOUNTTYPE_EVERYN_BONUS As Integer = 2
        Public Const AMOUNTTYPE_PROMOTIONLEVEL As Integer = 3
        Public Const AMOUNTTYPE_BONUSFORSUBPROMOTIONLEVEL As Integer = 4
        Public Const AMOUNTTYPE_EACHDISCOUNT As Integer = 100

        Public Const BASEON_AMOUNT As Integer = 1
        Public Const BASEON_PRICE As Integer = 2

        Public Const NPROMOAMOUNTTYPE_SAMEPRODUCT As Integer = 1
        Public Const NPROMOAMOUNTTYPE_ANYPRODUCT As Integer = 2

        ''' <summary>
        ''' PRICETYPE_DISCOUNTAMOUNT is not named in any comparison here; a price type of 0 falls
        ''' into the money-discount Case Else branches.
        ''' </summary>
        Public Const PRICETYPE_DISCOUNTAMOUNT As Integer = 0
        Public Const PRICETYPE_ONEPRICE_FORALL As Integer = 1
        Public Const PRICETYPE_ONEPRICE_FOREACH As Integer = 2

        ''' <summary>
        ''' Copies every argument into a new row and starts it unprocessed, with nothing assigned to
        ''' any level.
        ''' </summary>
        Public Shared Function NewCalculatePromotionData(ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID As Integer, ByVal saleMode As Integer, ByVal amount As Decimal, ByVal productID As Integer, ByVal orderStatus As Integer, ByVal promoPriceID As Integer, ByVal promoProperty As String, ByVal amountType As Integer, ByVal npromoBaseOn As Integer, ByVal npromoAmountTypeProduct As Integer, ByVal nextReceiptCouponVoucherTypeID As Integer, ByVal promoProductAmount As Decimal, ByVal promoPriceAmount As Decimal, ByVal percentDiscount As Decimal, ByVal discountAmount As Decimal, ByVal discountAmountPriceType As Integer, ByVal discountAmountCalAmount As Decimal, ByVal calPrice As Decimal, ByVal minimumPrice As Decimal, ByVal promoDiscountPrice As Decimal, ByVal promoAllowOtherDiscount As Integer, ByVal promoAllowOtherDiscountSameLV As Integer, ByVal orderAllowDiscount As Integer, ByVal orderProductSetType As Integer) As CalculatePromotionVersion6_Data
            Dim tmp As CalculatePromotionVersion6_Data
            tmp = New CalculatePromotionVersion6_Data
            tmp.TransID = transID
            tmp.TransComID = transComID
            tmp.OrderID = orderID
            tmp.SaleMode = saleMode
            tmp.Amount = amount
            tmp.ProductID = productID
            tmp.OrderStatus = orderStatus
            tmp.PromotionPriceID = promoPriceID
            tmp.PromotionProperty = promoProperty
            tmp.AmountType = amountType
            tmp.NPromoBaseOn = npromoBaseOn
            tmp.NPromoAmountTypeProduct = npromoAmountTypeProduct
            tmp.NextReceiptCouponVoucherTypeID = nextReceiptCouponVoucherTypeID
            tmp.NPromoProductAmount = promoProductAmount
            tmp.NPromoPriceAmount = promoPriceAmount
            tmp.PercentDiscount = percentDiscount
            tmp.DiscountAmount = discountAmount
            tmp.DiscountAmountPriceType = discountAmountPriceType
            tmp.DiscountAmountCalculateOnlyAmount = discountAmountCalAmount
            tmp.CalculatePrice = calPrice
            tmp.MinimumPrice = minimumPrice
            tmp.PromotionDiscountPrice = promoDiscountPrice
            tmp.PromoAllowOtherDiscount = promoAllowOtherDiscount
            tmp.PromoAllowOtherDiscountSameLV = promoAllowOtherDiscountSameLV
            tmp.OrderAllowDiscount = orderAllowDiscount
            tmp.OrderProductSetType = orderProductSetType
            tmp.AlreadyProcess = False
            tmp.AlreadyProcessAmount = 0
            Return tmp
        End Function
    End Class

    ''' <summary>
    ''' Holds the earned bonus sets of one promotion group, plus the base and product mode that
    ''' SetDiscountAllowNPromotion needs later.
    ''' </summary>
    Friend Class CalculateBonusAmountVersion6_Data
        Public PromotionID, PromotionBaseOn, PromotionAmountTypeProduct As Integer
        Public AmountForAddBonusProduct As Decimal
        Public PromotionProperty As String = ""

        Public Shared Function NewCalculateBonusAmount(ByVal promoID As Integer, ByVal promoBaseOn As Integer, ByVal promoAmountTypeProduct As Integer, ByVal amountForAddBonusProduct As Decimal, ByVal promoProperty As String) As CalculateBonusAmountVersion6_Data
            Dim tmp As New CalculateBonusAmountVersion6_Data
            tmp.PromotionID = promoID
            tmp.PromotionBaseOn = promoBaseOn
            tmp.PromotionAmountTypeProduct = promoAmountTypeProduct
            tmp.AmountForAddBonusProduct = amountForAddBonusProduct
            tmp.PromotionProperty = promoProperty
            Return tmp
        End Function

        ''' <summary>
        ''' Adds to the entry with the same PromotionID, or appends a new entry. The base, product
        ''' mode and property stay those of the first call. Example: calls with 0 and then 2 for
        ''' group 12 leave one entry with 2.
        ''' </summary>
        Public Shared Sub UpdateDataForCalculateBonusProduct(ByRef calBonusProductList As List(Of CalculateBonusAmountVersion6_Data), ByVal promoID As Integer, ByVal promoBaseOn As Integer, ByVal promoAmountTypeProduct As Integer, ByVal updateAmountForAddBonusProduct As Decimal, ByVal promoProperty As String)
            Dim found As Boolean = False
            For Each tmp In calBonusProductList
                If tmp.PromotionID = promoID Then
                    tmp.AmountForAddBonusProduct = tmp.AmountForAddBonusProduct + updateAmountForAddBonusProduct
                    found = True
                    Exit For
                End If
            Next
            If found = False Then
                calBonusProductList.Add(NewCalculateBonusAmount(promoID, promoBaseOn, promoAmountTypeProduct, updateAmountForAddBonusProduct, promoProperty))
            End If
        End Sub

    End Class

    ''' <summary>
    ''' Holds the number of vouchers to create for one promotion group and voucher type.
    ''' </summary>
    Friend Class NextReceiptCouponVoucherAmount_Data
        Public FromPromotionID, NextCouponVoucherTypeID, CreateAmount As Integer

        Public Shared Function NewNextReceiptCouponVoucherAmount(ByVal fromPromoID As Integer, ByVal nextCouponVoucherTypeID As Integer, ByVal createAmount As Integer) As NextReceiptCouponVoucherAmount_Data
            Dim tmp As New NextReceiptCouponVoucherAmount_Data
            tmp.FromPromotionID = fromPromoID
            tmp.NextCouponVoucherTypeID = nextCouponVoucherTypeID
            tmp.CreateAmount = createAmount
            Return tmp
        End Function

        ''' <summary>
        ''' Entries are keyed by group and type together. The counts passed in are whole numbers,
        ''' from integer division or the constants 0 and 1, so the Integer parameter receives them
        ''' unchanged.
        ''' </summary>
        Public Shared Sub UpdateDataForCalculateNextReceiptCouponVoucherAmount(ByRef createNextReceiptCouponList As List(Of NextReceiptCouponVoucherAmount_Data), ByVal fromPromoID As Integer, ByVal nextCouponVoucherTypeID As Integer, ByVal createAmount As Integer)
            Dim found As Boolean = False

            For Each tmp In createNextReceiptCouponList
                If tmp.FromPromotionID = fromPromoID And tmp.NextCouponVoucherTypeID = nextCouponVoucherTypeID Then
                    tmp.CreateAmount = tmp.CreateAmount + createAmount
                    found = True
                    Exit For
                End If
            Next
            If found = False Then
                createNextReceiptCouponList.Add(NewNextReceiptCouponVoucherAmount(fromPromoID, nextCouponVoucherTypeID, createAmount))
            End If
        End Sub


    End Class


#End Region

End Module
