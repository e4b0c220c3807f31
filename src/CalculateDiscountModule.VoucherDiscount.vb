' Applies the transaction's vouchers as discounts on the orders they cover, and records each
' voucher as a pay-by-voucher row. For each voucher it picks the orders in scope and checks the
' minimum spend. It then spreads the voucher amount over the eligible orders: each order goes down
' to its minimum price when the voucher covers everything, and gets a proportional share
' otherwise. Order price changes go either straight to the orders or through a temporary update
' table that is applied once per voucher. Promotion detail rows and pay-by-voucher rows are
' written in batches of comma-joined value strings, and the voucher totals on the discount detail
' are rebuilt from zero on each call.
Imports POSTypeClass
Imports FrontUtil.clsUtilData
Imports POSDiscountSQL.POSDiscountMySQL
Imports FrontUtil.clsUtilDataSet
Imports pRoMiSeUtil.ClassUtil
Imports POSTransactionSQL.TransactionMySQL
Partial Module CalculateDiscountModule
    'for use in order update discount table method
#Region "Calcualte Discount"
    ''' <summary>
    ''' Reads the vouchers from transDetail.TransactionDiscountDetail.VoucherDetailList in list
    ''' order. It writes UseAmount back onto each voucher and the two totals onto the discount
    ''' detail. transOrderID is the order scope used when a voucher is not manually selected.
    ''' calculateOrder is only passed through to the promotion detail rows, together with the
    ''' voucher's list index.
    ''' </summary>
    Private Sub CalculateVoucherDiscount(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal transOrderID As String, ByVal calculateOrder As Integer)
        Dim i As Short
        Dim j As Short

        'Start Calculate Voucher Discout. Get only select promotion from majorPromoToPriceGroupStr 
        Dim priceGroupForDiscountText As String = ""
        ' These are order ID lists, each entry ending in ", ", collected over the rows of one
        ' voucher for the except-these discount-allow updates. They are emptied right after they
        ' are used.
        Dim priceGroupForDiscountSame As String = ""

        ' transOrderID may be replaced for a voucher, so the caller's scope is kept here and
        ' restored at the top of each pass.
        Dim orgTransOrderID As String = transOrderID
        ' Existing pay-by-voucher rows and both totals are cleared first, so a repeated
        ' calculation rebuilds them instead of adding to them.
        DeleteVoucherInPayByVoucherFront(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)
        transDetail.TransactionDiscountDetail.VoucherTotalAmount = 0
        transDetail.TransactionDiscountDetail.VoucherTotalUseAmount = 0

        If POSSaveToLogFile = True Then
            If transDetail.TransactionDiscountDetail.VoucherDetailList.Count > 0 Then
                WriteDataToLogFile("Start : Calculate Voucher Discount : " & transDetail.TransactionDiscountDetail.VoucherDetailList.Count & " voucher(s)", "")
            End If
        End If

        ' voucherSeq and orderSeq count the value strings waiting in strVoucher and
        ' strInsertPromotionDiscount. Each builder is flushed as one multi-row insert when its
        ' count passes its limit, or at the last voucher.
        Dim voucherSeq As Integer = 0
        Dim orderSeq As Integer = 0
        Dim strVoucher As New System.Text.StringBuilder
        Dim strOrderUpdateDiscount As New System.Text.StringBuilder
        Dim strInsertPromotionDiscount As New System.Text.StringBuilder
        For i = 0 To transDetail.TransactionDiscountDetail.VoucherDetailList.Count - 1
            Dim voucherDetail As VoucherDetail_Data = transDetail.TransactionDiscountDetail.VoucherDetailList.Item(i)
            'Manual select promotion Fix Transaction OrderID to ApplyForOrderID
            transOrderID = orgTransOrderID
            ' For a manually selected promotion, the scope becomes the orders that the
            ' select-promotion lookup ties to this voucher's price group and list index.
            If voucherDetail.IsManualSelectPromotion = 1 Then
                transOrderID = GetOrderApplyForThisPriceGroupInSelectPromotion(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, orgTransOrderID, CalculateDiscountType.CalculateVoucher, voucherDetail.PriceGroupID, i)
            End If

            Dim conditionPassed As Boolean
            'Check OverPrice
            If voucherDetail.OverPrice > 0 Then
                ' The voucher's promotion property decides whether service charge is left out of
                ' the total that is compared with OverPrice. That total covers only the orders in
                ' the current scope.
                Dim isNotIncludeServiceCharge As Short = PromotionFormat_Data.GetOverPriceIncludeServiceCharge(voucherDetail.VoucherPromotionProperty)

                Dim totalCalPrice As Decimal = GetCalculateTotalPrice(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, transOrderID, POSShopVAT, POSServiceCharge, POSServiceChargeType, isNotIncludeServiceCharge)
                ' Equality passes: with an OverPrice of 500 and a scope total of 500, the voucher
                ' is applied.
                If totalCalPrice >= voucherDetail.OverPrice Then
                    conditionPassed = True
                Else
                    conditionPassed = False
                End If
            Else
                conditionPassed = True
            End If

            ' A voucher that fails the minimum spend gets no item discount. It still reaches the
            ' pay-by-voucher insert and the totals with a UseAmount of zero.
            voucherDetail.UseAmount = 0
            If conditionPassed = True Then
                Dim remainOriginAmount As Decimal
                Dim voucherDiscount As Decimal
                Dim sumCalculateDiscount As Decimal
                Dim dtDiscountBuy As DataTable
                Dim isWeightDiscount As Boolean
                remainOriginAmount = voucherDetail.OriginalAmount
                ' The rows are the orders of the voucher's price group within the scope, with
                ' OrderID, CalculatePrice and MinimumPrice. The time filter can drop rows outside
                ' the voucher's PriceFromTime to PriceToTime window.
                dtDiscountBuy = GetAllProductVoucherCanUse(clsVariable.POSDBUtil, clsVariable.POSConn, voucherDetail.PriceGroupID, transDetail.TransactionID, transDetail.ComputerID, transOrderID)
                If POSCalculatePromotionBaseOnSubmitDateTime Then
                    RetrieveOnlyOrderMatchPromotionTime(voucherDetail.PriceFromTime, voucherDetail.PriceToTime, dtDiscountBuy)
                End If
                Dim hasOrderUpdateDiscountTable As Boolean
                ' Only row sets above NOROW_FORUSEORDERUPDATEDISCOUNTTABLE, and only when the
                ' setting is on, go through the temporary update table. Earlier temp rows for this
                ' transaction and computer are deleted first so they are not applied again.
                If dtDiscountBuy.Rows.Count > NOROW_FORUSEORDERUPDATEDISCOUNTTABLE And POSHasOrderUpdateDiscountPriceTable = True Then
                    hasOrderUpdateDiscountTable = True
                    DeleteOrderUpdateDiscountPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, 0, POSComputerID)
                Else
                    hasOrderUpdateDiscountTable = False
                End If

                'CalcualteVoucher
                Dim remainDiscount As Decimal = remainOriginAmount
                sumCalculateDiscount = 0
                voucherDiscount = 0
                Dim sumDiscount As Decimal = 0
                Dim sumMinimumDiscount As Decimal = 0
                ' In this first pass, sumCalculateDiscount becomes the total price of all rows and
                ' sumMinimumDiscount the total of their non-negative minimums.
                For j = 0 To dtDiscountBuy.Rows.Count - 1
                    'MinimumDiscount
                    ' A row already priced below its minimum has nothing to give: its minimum is
                    ' taken as its price, so it gets no share and its price stays.
                    If dtDiscountBuy.Rows(j).Item("MinimumPrice") > dtDiscountBuy.Rows(j).Item("CalculatePrice") Then dtDiscountBuy.Rows(j).Item("MinimumPrice") = dtDiscountBuy.Rows(j).Item("CalculatePrice")
                    sumCalculateDiscount += dtDiscountBuy.Rows(j).Item("CalculatePrice")
                    If dtDiscountBuy.Rows(j).Item("MinimumPrice") >= 0 Then
                        sumMinimumDiscount += dtDiscountBuy.Rows(j).Item("MinimumPrice")
                    End If
                Next
                ' This is the most the voucher can take off in total. Example: prices 100 and 80
                ' with minimums 20 and 0 give 180 - 20 = 160.
                Dim minimumAmountCanUseDiscount As Decimal = sumCalculateDiscount - sumMinimumDiscount

                'Check If weight discount is decimal or integer
                isWeightDiscount = IsWeightDiscountWithDecimalDigit(dtDiscountBuy, remainOriginAmount, sumCalculateDiscount, "CalculatePrice")
                'เนื่องจากใน IsWeightDiscountWithDecimalDigit(dataTable As DataTable, originAmount Asใน)คำนวณรวม MinimumPrice แล้ว จึงต้องเอาออก
                For j = 0 To dtDiscountBuy.Rows.Count - 1
                    If dtDiscountBuy.Rows(j).Item("MinimumPrice") >= 0 Then
                        ' From here on, sumCalculateDiscount holds the current row's discountable
                        ' amount: its price less its minimum, or the whole price when the minimum
                        ' is negative.
                        sumCalculateDiscount = dtDiscountBuy.Rows(j).Item("CalculatePrice") - dtDiscountBuy.Rows(j).Item("MinimumPrice")
                    Else
                        sumCalculateDiscount = dtDiscountBuy.Rows(j).Item("CalculatePrice")
                    End If
                    ' When the voucher covers the whole discountable total, each row gets its full
                    ' discountable amount and its price becomes its minimum. Otherwise the voucher
                    ' amount is shared out over the rows.
                    If remainOriginAmount >= minimumAmountCanUseDiscount Then
                        'คำนวณส่วนลดเต็มราคา
                        Dim calculatePrice As Decimal = sumCalculateDiscount
                        'Check DiscountAmount not allow minus amount : because of discount price less than minimum price will effect to calculate remain amount and might be cause some decimal of remain amount, so we reset discount price to minimum price in case of decimal
                        sumDiscount += calculatePrice
                        ' Because minimums were clamped to the price above, a negative amount here
                        ' happens only when the row's own price is negative.
                        If calculatePrice < 0 Then
                            dtDiscountBuy.Rows(j).Item("MinimumPrice") = 0
                        End If

                        If hasOrderUpdateDiscountTable = False Then
                            ' Without the temp table, each order is updated at once, with
                            ' MinimumPrice as its new price and calculatePrice as its discount.
                            UpdateVoucherDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, dtDiscountBuy.Rows(j).Item("MinimumPrice"), calculatePrice, dtDiscountBuy.Rows(j).Item("OrderID"), transDetail.TransactionID, transDetail.ComputerID)
                        Else 'save to temp
                            ' With the temp table, the same values become one value string, which
                            ' is applied later for the whole voucher.
                            strOrderUpdateDiscount.Append(StringForOrderUpdateDiscountPriceCalculateTemp(transDetail.TransactionID, transDetail.ComputerID, dtDiscountBuy.Rows(j).Item("OrderID"), POSComputerID, CalculateDiscountType.CalculateVoucher, calculatePrice, dtDiscountBuy.Rows(j).Item("MinimumPrice"), 0, 0, 1) & ", ")
                        End If

                        ' The promotion detail row records the voucher, its list index i,
                        ' calculateOrder, the discount and the price left. It waits in the batch
                        ' until a flush.
                        strInsertPromotionDiscount.Append(StringForInsertInOrderPromotionDetailFront(transDetail.TransactionID, transDetail.ComputerID, dtDiscountBuy.Rows(j).Item("OrderID"), voucherDetail.VoucherID, voucherDetail.VoucherTypeID, CalculateDiscountType.CalculateVoucher, i, calculateOrder, voucherDetail.PriceGroupID, 0, calculatePrice, dtDiscountBuy.Rows(j).Item("MinimumPrice")) & ", ")
                        orderSeq += 1
                    Else
                        'ยอดคงเหลือไม่พอคำนวณ Discount เต็มราคา ให้หารตามจำนวนเงินที่มี (part payment)
                        If j = dtDiscountBuy.Rows.Count - 1 Then
                            ' The last row takes whatever remains, so rounding in earlier shares
                            ' never leaves part of the voucher unassigned.
                            voucherDiscount = remainDiscount
                        ElseIf remainDiscount = 0 Then
                            voucherDiscount = 0
                        Else
                            If isWeightDiscount = True Then
                                ' Each share is the row's discountable amount times the voucher
                                ' amount, divided by the discountable total. Example: a voucher of
                                ' 100 over three rows of 70 (total 210) gives 33.3333 each with
                                ' four decimals. Rounded to whole amounts it gives 33 and 33, and
                                ' the last row takes the remaining 34.
                                voucherDiscount = Format((sumCalculateDiscount * remainOriginAmount) / minimumAmountCanUseDiscount, "#.0000")
                            Else 'If weight discount is integer, convert to integer
                                voucherDiscount = Format((sumCalculateDiscount * remainOriginAmount) / minimumAmountCanUseDiscount, "0")
                            End If
                            'Category discount แบบป้อน integer, ถ้าปัด digit 4 ตำแหน่ง ค่าที่ได้จะเป็น 0.000 ทำให้ product ไม่ปัด รวม = original amount
                            'if weight discount calculate from decimal number and format to integer discount  will be over original amount cause from rounding. 
                            'So reset last round to remain discount
                            If remainDiscount < voucherDiscount Then
                                ' Caps a rounded-up share so the remaining amount never drops
                                ' below zero.
                                voucherDiscount = remainDiscount
                            End If
                            'consider balance discount
                            remainDiscount = remainDiscount - voucherDiscount
                        End If
                        sumDiscount += voucherDiscount


                        If hasOrderUpdateDiscountTable = False Then
                            ' The row keeps its price less this share.
                            UpdateVoucherDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, dtDiscountBuy.Rows(j).Item("CalculatePrice") - voucherDiscount, voucherDiscount, dtDiscountBuy.Rows(j).Item("OrderID"), transDetail.TransactionID, transDetail.ComputerID)
                        Else 'save to temp
                            strOrderUpdateDiscount.Append(StringForOrderUpdateDiscountPriceCalculateTemp(transDetail.TransactionID, transDetail.ComputerID, dtDiscountBuy.Rows(j).Item("OrderID"), POSComputerID, CalculateDiscountType.CalculateVoucher, voucherDiscount, dtDiscountBuy.Rows(j).Item("CalculatePrice") - voucherDiscount, 0, 0, 1) & ", ")
                        End If

                        ' Here the amount left is recorded as the row's discountable amount less
                        ' its share.
                        strInsertPromotionDiscount.Append(StringForInsertInOrderPromotionDetailFront(transDetail.TransactionID, transDetail.ComputerID, dtDiscountBuy.Rows(j).Item("OrderID"), voucherDetail.VoucherID, voucherDetail.VoucherTypeID, CalculateDiscountType.CalculateVoucher, i, calculateOrder, voucherDetail.PriceGroupID, 0, voucherDiscount, sumCalculateDiscount - voucherDiscount) & ", ")
                        orderSeq += 1
                    End If

                    'Check DiscountAllow
                    'DiscountHistory
                    If voucherDetail.AllowOtherPromo = 2 Then 'Except all
                        ' Order IDs are collected row by row, separately for AllowOtherPromo and
                        ' for AllowOtherPromoSameLV.
                        priceGroupForDiscountText &= dtDiscountBuy.Rows(j).Item("OrderID") & ", "
                    End If

                    'MajorDiscountSamePriceGroup
                    If voucherDetail.AllowOtherPromoSameLV = 2 Then 'Except these
                        priceGroupForDiscountSame &= dtDiscountBuy.Rows(j).Item("OrderID") & ", "
                    End If

                    ' Once orderSeq passes NOROW_INSERTORDERPROMOTIONDISCOUNTDETAIL, the waiting
                    ' promotion detail rows are inserted, along with the temp rows when the temp
                    ' table is used, and the builders restart. Mid drops the trailing ", " of the
                    ' last value string.
                    If orderSeq > NOROW_INSERTORDERPROMOTIONDISCOUNTDETAIL Then
                        Dim queryString As String = strInsertPromotionDiscount.ToString
                        If queryString <> "" Then
                            InsertGroupOfDataInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, Mid(queryString, 1, Len(queryString) - 2))
                        End If
                        If hasOrderUpdateDiscountTable = True Then
                            queryString = strOrderUpdateDiscount.ToString
                            If queryString <> "" Then
                                InsertGroupOfOrderUpdateDiscountPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, Mid(queryString, 1, Len(queryString) - 2))
                            End If
                            strOrderUpdateDiscount = New System.Text.StringBuilder
                        End If
                        strInsertPromotionDiscount = New System.Text.StringBuilder
                        orderSeq = 0

                    End If
                Next

                ' After the rows are done, the remaining temp rows are inserted. They are then
                ' applied to the orders of this transaction and computer in one call, which also
                ' clears them.
                If hasOrderUpdateDiscountTable = True Then 'save all remain temp
                    Dim queryString As String = strOrderUpdateDiscount.ToString
                    If queryString <> "" Then
                        InsertGroupOfOrderUpdateDiscountPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, Mid(queryString, 1, Len(queryString) - 2))
                    End If
                    strOrderUpdateDiscount = New System.Text.StringBuilder
                    UpdateCalculatePriceAndClearDataFromOrderUpdateDiscountPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, CalculateDiscountType.CalculateVoucher, 0, POSComputerID)
                End If

                ' UseAmount is the smaller of the voucher amount and the discountable total.
                ' Example: with 160 discountable, a voucher of 200 uses 160 and a voucher of 100
                ' uses 100.
                If remainOriginAmount >= minimumAmountCanUseDiscount Then
                    voucherDetail.UseAmount = minimumAmountCanUseDiscount
                Else
                    voucherDetail.UseAmount = remainOriginAmount
                End If


                'Check DiscountAllow
                'DiscountHistory
                If voucherDetail.AllowOtherPromo = 0 Then 'no need to alloe other
                    ' AllowOtherPromo 0 marks every order in scope, and 2 marks only the orders
                    ' this voucher went through; any other value leaves the flags as they are. The
                    ' last argument is False here.
                    UpdateDiscountAllowInOrderCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, 0, transDetail.TransactionID, transDetail.ComputerID, transOrderID, False)
                ElseIf voucherDetail.AllowOtherPromo = 2 Then
                    If priceGroupForDiscountText <> "" Then
                        priceGroupForDiscountText = Mid(priceGroupForDiscountText, 1, Len(priceGroupForDiscountText) - 2)
                        UpdateDiscountAllowInOrderCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, 0, transDetail.TransactionID, transDetail.ComputerID, priceGroupForDiscountText, False)
                        priceGroupForDiscountText = ""
                    End If
                End If

                'MajorDiscountSamePriceGroup
                If voucherDetail.AllowOtherPromoSameLV = 0 Then 'no need to alloe other
                    ' The same rules are applied with AllowOtherPromoSameLV, with the last
                    ' argument True.
                    UpdateDiscountAllowInOrderCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, 0, transDetail.TransactionID, transDetail.ComputerID, transOrderID, True)
                ElseIf voucherDetail.AllowOtherPromoSameLV = 2 Then
                    If priceGroupForDiscountSame <> "" Then
                        priceGroupForDiscountSame = Mid(priceGroupForDiscountSame, 1, Len(priceGroupForDiscountSame) - 2)
                        UpdateDiscountAllowInOrderCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, 0, transDetail.TransactionID, transDetail.ComputerID, priceGroupForDiscountSame, True)
                        priceGroupForDiscountSame = ""
                    End If
                End If
            End If
            'Check Finished: Insert every
            If i = transDetail.TransactionDiscountDetail.VoucherDetailList.Count - 1 Then 'Insert Promotion Detail which ended
                ' Promotion detail rows are not flushed after each voucher. Those still waiting
                ' from all vouchers are inserted at the last voucher, whether or not that voucher
                ' passed its condition.
                Dim queryString As String = strInsertPromotionDiscount.ToString
                If queryString <> "" Then
                    InsertGroupOfDataInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, Mid(queryString, 1, Len(queryString) - 2))
                End If
                'clear for general use
                orderSeq = 0
                strInsertPromotionDiscount = New System.Text.StringBuilder
            End If

            ' Every voucher, applied or not, gets a pay-by-voucher value string carrying its
            ' OriginalAmount and UseAmount.
            strVoucher.Append(StringForVoucherInPayByVoucherFront(dtPayByVoucherField, voucherDetail.VoucherID, voucherDetail.VoucherTypeID, voucherDetail.VoucherComputerID, voucherDetail.OriginalAmount, voucherDetail.UseAmount, voucherDetail.PriceGroupID, voucherDetail.IsSale, voucherDetail.VoucherNo, voucherDetail.IsReuse, voucherDetail.ReferenceNo, voucherDetail.ReferenceFromPTTCard, voucherDetail.AuthorizeStaffID, voucherDetail.AuthorizeReason, transDetail.TransactionID, transDetail.ComputerID) & ", ")
            voucherSeq += 1
            ' The batch is flushed once more than 100 strings are waiting, or at the last voucher.
            If voucherSeq > 100 Or i = transDetail.TransactionDiscountDetail.VoucherDetailList.Count - 1 Then
                Dim queryString As String = strVoucher.ToString
                If queryString <> "" Then
                    InsertGroupOfVoucherInPayByVoucherFront(clsVariable.POSDBUtil, clsVariable.POSConn, dtPayByVoucherField, Mid(queryString, 1, Len(queryString) - 2))
                End If
                strVoucher = New System.Text.StringBuilder
                voucherSeq = 0
            End If

            ' VoucherTotalAmount sums every voucher's OriginalAmount, while VoucherTotalUseAmount
            ' sums only the amounts actually applied.
            transDetail.TransactionDiscountDetail.VoucherTotalAmount += voucherDetail.OriginalAmount
            transDetail.TransactionDiscountDetail.VoucherTotalUseAmount += voucherDetail.UseAmount
        Next

        If POSSaveToLogFile = True Then
            WriteDataToLogFile("Finish : " & "Calculate Voucher Discount", " ")
        End If
    End Sub

#End Region

End Module
