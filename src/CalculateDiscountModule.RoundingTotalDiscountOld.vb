' Pushes the sub-cent gap left by rounding a transaction's total discount onto one discount on one
' order line, so the stored line discounts add up to the rounded figure. The detail rows for the
' order are read once and summed per discount kind. The configured priority list picks which kind
' takes the gap. Then one matching row, walked from the last row back, has its discount and
' calculated price moved by the gap and written back. Every path returns True, so callers cannot
' tell whether any row was changed.
#Region "Import"
Imports FrontUtil
Imports POSDBSQLFront
Imports POSTypeClass
#End Region

Partial Module CalculateDiscountModule
#Region "Calculate Rounding Total Discount Old"
    ''' <summary>
    ''' The rows read through transOrderID, TransactionID and ComputerID are the only source of
    ''' amounts here. resultText is never assigned.
    ''' </summary>
    Private Function CalculateRoundingTotalDiscountOld(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, _
                                                ByVal transOrderID As String, ByRef resultText As String) As Boolean
        ' Each row must carry the seven discount columns summed below, plus CalculatePrice,
        ' OrderID and the per-kind percent, amount and group columns used in the write-back
        ' branches.
        Dim dtb As DataTable = GetOrderDetailPriceCalculateTempDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, transOrderID)
        Dim selectedDiscountType As DiscountType
        Dim dtbFirstPromotion As DataTable
        Dim isCheck As Boolean
        Dim tempPromotionAmount As Decimal
        Dim tempVoucherDiscountAmount As Decimal
        Dim tempMemberDiscountAmount As Decimal
        Dim tempStaffDiscountAmount As Decimal
        Dim tempCouponAmount As Decimal
        Dim tempOtherPercentAmount As Decimal
        Dim tempEachPrOtherAmount As Decimal
        ' Holds the summed discount first, and later holds the new CalculatePrice of the row being
        ' adjusted.
        Dim totalnNeedDiscount As Decimal
        Dim scan As Integer
        Dim i As Integer
        Dim j As Integer

        ' The temp amounts start at zero and, after this loop, hold whole-order totals per
        ' discount kind. The branches below reassign some of them to a single row's new value.
        For scan = 0 To dtb.Rows.Count - 1
            tempPromotionAmount += dtb.Rows(scan).Item("PricePromotionDiscount")
            tempVoucherDiscountAmount += dtb.Rows(scan).Item("VoucherDiscount")
            tempMemberDiscountAmount += dtb.Rows(scan).Item("MemberDiscount")
            tempStaffDiscountAmount += dtb.Rows(scan).Item("StaffDiscount")
            tempCouponAmount += dtb.Rows(scan).Item("CouponDiscount")
            tempOtherPercentAmount += dtb.Rows(scan).Item("OtherPercentDiscount")
            tempEachPrOtherAmount += dtb.Rows(scan).Item("EachProductOtherDiscount")
        Next

        ' The transaction-level other amount is included, so a discount that lives only at
        ' transaction level still counts toward the rounded total.
        totalnNeedDiscount = tempPromotionAmount + tempVoucherDiscountAmount + tempMemberDiscountAmount + tempStaffDiscountAmount + _
                tempCouponAmount + tempEachPrOtherAmount + tempOtherPercentAmount + transDetail.TransactionDiscountDetail.OtherAmountDiscount

        ' With no discount at all there is nothing to round and no row is touched.
        If totalnNeedDiscount = 0 Then
            Return True
        End If

        If clsUtilData.POSSaveToLogFile Then clsUtilData.WriteDataToLogFile("Calculate Rounding Total Discount", "")
        ' The difference is rounded minus raw, so it is negative when rounding goes down. For
        ' example, a raw total of 12.333 that the configured rounding turns into 12.33 gives
        ' -0.003.
        Dim differentDiscountAmount As Decimal = _
               pRoMiSeUtil.pRoMiSeUtil.RoundingPrice(totalnNeedDiscount, clsUtilData.POSDiscountRoundType, RoundTo.TwoDigit, clsUtilData.POSNoDigitForRoundingDecimal) - totalnNeedDiscount
        ' An already-rounded total, such as 12.35, gives zero here and leaves all rows as they
        ' are.
        If differentDiscountAmount = 0 Then
            Return True
        End If
        ' This stays the target when no prioritised kind has a nonzero total. In that case the
        ' price-promotion column takes the difference. The Select below has no ManageOrder case,
        ' so it is reached only as this fallback.
        selectedDiscountType = DiscountType.ManageOrder
        ' It stays empty unless Coupon is chosen. With no rows, the row filter below accepts every
        ' row with a nonzero price.
        dtbFirstPromotion = New DataTable
        ' The priority array is read from its last entry to its first. The first kind met with a
        ' nonzero total wins, so later entries beat earlier ones.
        For i = clsUtilData.CalculateDiscountPriority.Length - 1 To 0 Step -1
            Select Case clsUtilData.CalculateDiscountPriority(i)
                ' A nonzero voucher total makes Voucher the target and ends the scan.
                Case DiscountType.Voucher
                    If tempVoucherDiscountAmount = 0 Then
                    Else
                        selectedDiscountType = DiscountType.Voucher
                        Exit For
                    End If
                ' Member, Staff and Coupon follow the same test as Voucher: a zero total skips the
                ' entry and the scan goes on.
                Case DiscountType.Member
                    If tempMemberDiscountAmount = 0 Then
                    Else
                        selectedDiscountType = DiscountType.Member
                        Exit For
                    End If
                Case DiscountType.Staff
                    If tempStaffDiscountAmount = 0 Then
                    Else
                        selectedDiscountType = DiscountType.Staff
                        Exit For
                    End If
                Case DiscountType.Coupon
                    If tempCouponAmount = 0 Then
                    Else
                        selectedDiscountType = DiscountType.Coupon
                        ' For coupons, the first promotion row fetched with these ordering
                        ' arguments narrows the adjustment to the order line whose OrderID matches
                        ' its OrderDetailID.
                        dtbFirstPromotion = GetOrderPromotionDiscountDetailByDiscountOrdering(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, _
                                                                4, "-1")
                        Exit For
                    End If
                ' One priority entry covers two kinds. A transaction-level amount or a percent
                ' total chooses OtherPercent. Only when both are zero does a nonzero each-product
                ' total choose EachProductOther.
                Case DiscountType.OtherPercent
                    If transDetail.TransactionDiscountDetail.OtherAmountDiscount <> 0 Or tempOtherPercentAmount <> 0 Then
                        selectedDiscountType = DiscountType.OtherPercent
                        Exit For
                    ElseIf tempEachPrOtherAmount = 0 Then
                    Else
                        selectedDiscountType = DiscountType.EachProductOther
                        Exit For
                    End If
            End Select

        Next
        ' A transaction-level other amount can take the whole difference itself. For example, 5.00
        ' with a difference of -0.003 is stored as 4.997, and no order row is changed.
        If selectedDiscountType = DiscountType.OtherPercent And transDetail.TransactionDiscountDetail.OtherAmountDiscount <> 0 Then
            transDetail.TransactionDiscountDetail.OtherAmountDiscount += differentDiscountAmount
            UpdateOtherMoneyAmountDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionDiscountDetail.OtherAmountDiscount, _
                           transDetail.TransactionID, transDetail.ComputerID)
            Return True
        End If

        ' Rows are tried from last to first. The first row that passes the filter and has a
        ' nonzero value in the chosen column is adjusted, and the loop then ends. If no row
        ' qualifies, nothing is written.
        For i = dtb.Rows.Count - 1 To 0 Step -1
            ' Row 0 is always a candidate, even with a zero price or a non-matching order. The
            ' tests below are therefore skipped for it.
            If i = 0 Then
                isCheck = True
            ElseIf dtb.Rows(i).Item("CalculatePrice") = 0 Then
                isCheck = False
            ElseIf dtbFirstPromotion.Rows.Count = 0 Then
                isCheck = True
            ElseIf dtb.Rows(i).Item("OrderID") = dtbFirstPromotion.Rows(0).Item("OrderDetailID") Then
                isCheck = True
            Else
                isCheck = False
            End If
            If isCheck Then
                Select Case selectedDiscountType
                    Case DiscountType.ManageOrder
                        If dtb.Rows(i).Item("PricePromotionDiscount") <> 0 Then
                            ' Row discount plus difference is the new promotion amount. For
                            ' example, 2.333 + (-0.003) gives 2.330.
                            tempPromotionAmount = dtb.Rows(i).Item("PricePromotionDiscount") + differentDiscountAmount
                            ' The price moves opposite to the discount, so the line total stays
                            ' the same. For example, a price of 7.667 becomes 7.670.
                            totalnNeedDiscount = dtb.Rows(i).Item("CalculatePrice") - differentDiscountAmount
                            Dim priceGroupID As Integer = 0
                            ' The group lookup happens only when at least one coupon price
                            ' promotion has a nonzero UseAmount. It stops at the first such entry.
                            For j = 0 To transDetail.TransactionDiscountDetail.CouponPricePromotionList.Count - 1
                                If transDetail.TransactionDiscountDetail.CouponPricePromotionList(j).UseAmount <> 0 Then
                                    priceGroupID = GetPriceGroupIDInOrderPromotionDetailFrontForUpdatePriceDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, _
                                                           transDetail.ComputerID, dtb.Rows(i).Item("OrderID"), 2, 0)
                                    Exit For
                                End If
                            Next
                            ' A zero result, or no lookup at all, falls back to the row's own
                            ' PromotionNPriceID.
                            If priceGroupID = 0 Then priceGroupID = dtb.Rows(i).Item("PromotionNPriceID")
                            ' This receives the difference itself and the new price, along with
                            ' the row's DiscountAllow value.
                            UpdatePriceNPromotionDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, differentDiscountAmount, totalnNeedDiscount, _
                            transDetail.TransactionID, transDetail.ComputerID, dtb.Rows(i).Item("OrderID"), dtb.Rows(i).Item("DiscountAllow"))
                            UpdateDataInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, dtb.Rows(i).Item("OrderID"), _
                                         2, priceGroupID, 0, tempPromotionAmount, totalnNeedDiscount)
                            Exit For
                        End If
                    ' Unlike the member, staff and other branches, the voucher and coupon updates
                    ' are passed the difference itself rather than a new row discount. Only the
                    ' price is recomputed here.
                    Case DiscountType.Voucher
                        If dtb.Rows(i).Item("VoucherDiscount") <> 0 Then
                            totalnNeedDiscount = dtb.Rows(i).Item("CalculatePrice") - differentDiscountAmount
                            ' The second call applies the same difference to the voucher payment
                            ' and promotion records tied to this OrderID.
                            UpdateVoucherDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, totalnNeedDiscount, differentDiscountAmount, _
                                                 dtb.Rows(i).Item("OrderID"), transDetail.TransactionID, transDetail.ComputerID)
                            UpdateVoucherDiscountInPayByVoucherFrontAndOrderPromotionDiscountForRounding(clsVariable.POSDBUtil, clsVariable.POSConn, dtb.Rows(i).Item("OrderID"), _
                                                                 transDetail.TransactionID, transDetail.ComputerID, differentDiscountAmount)
                            Exit For
                        End If
                    Case DiscountType.Member
                        If dtb.Rows(i).Item("MemberDiscount") <> 0 Then
                            ' The new member discount is the row's MemberDiscount plus the
                            ' difference. It is written together with the row's MemberPercent and
                            ' MemberAmount.
                            tempMemberDiscountAmount = dtb.Rows(i).Item("MemberDiscount") + differentDiscountAmount
                            totalnNeedDiscount = dtb.Rows(i).Item("CalculatePrice") - differentDiscountAmount
                            UpdateMemberDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, dtb.Rows(i).Item("OrderID"), _
                                                transDetail.TransactionID, transDetail.ComputerID, CDec(dtb.Rows(i).Item("MemberPercent")), _
                                                CDec(dtb.Rows(i).Item("MemberAmount")), tempMemberDiscountAmount, totalnNeedDiscount)
                            ' The member price group from the transaction identifies the promotion
                            ' detail entry to update.
                            UpdateDataInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, dtb.Rows(i).Item("OrderID"), _
                                            1, transDetail.TransactionDiscountDetail.MemberPriceGroupID, 0, tempMemberDiscountAmount, totalnNeedDiscount)
                            Exit For
                        End If
                    Case DiscountType.Staff
                        If dtb.Rows(i).Item("StaffDiscount") <> 0 Then
                            ' The staff adjustment follows the member pattern. The staff price
                            ' group is passed to the promotion detail update.
                            tempStaffDiscountAmount = dtb.Rows(i).Item("StaffDiscount") + differentDiscountAmount
                            totalnNeedDiscount = dtb.Rows(i).Item("CalculatePrice") - differentDiscountAmount
                            UpdateStaffDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, dtb.Rows(i).Item("OrderID"), _
                                                transDetail.TransactionID, transDetail.ComputerID, tempStaffDiscountAmount, _
                                                totalnNeedDiscount)
                            UpdateDataInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, dtb.Rows(i).Item("OrderID"), _
                                          3, transDetail.TransactionDiscountDetail.StaffPriceGroupID, 0, tempStaffDiscountAmount, totalnNeedDiscount)
                            Exit For
                        End If
                    Case DiscountType.Coupon
                        If dtb.Rows(i).Item("CouponDiscount") <> 0 Then
                            totalnNeedDiscount = dtb.Rows(i).Item("CalculatePrice") - differentDiscountAmount
                            ' OrderID is converted with CInt here, while the other branches pass
                            ' the raw column value.
                            UpdateCouponDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, CInt(dtb.Rows(i).Item("OrderID")), _
                                                transDetail.TransactionID, transDetail.ComputerID, CDec(dtb.Rows(i).Item("CouponPercent")), _
                                                CDec(dtb.Rows(i).Item("CouponAmount")), differentDiscountAmount, _
                                                totalnNeedDiscount)
                            UpdateCouponDiscountInPayByVoucherFrontAndOrderPromotionDiscountForRounding(clsVariable.POSDBUtil, clsVariable.POSConn, CInt(dtb.Rows(i).Item("OrderID")), _
                                                        transDetail.TransactionID, transDetail.ComputerID, differentDiscountAmount)
                            Exit For
                        End If
                    ' This is reached only when OtherPercent was chosen and there is no
                    ' transaction-level other amount. The early return above handles that case.
                    Case DiscountType.OtherPercent
                        If dtb.Rows(i).Item("OtherPercentDiscount") <> 0 Then
                            tempOtherPercentAmount = dtb.Rows(i).Item("OtherPercentDiscount") + differentDiscountAmount
                            totalnNeedDiscount = dtb.Rows(i).Item("CalculatePrice") - differentDiscountAmount
                            UpdateOtherDiscountPercentType(clsVariable.POSDBUtil, clsVariable.POSConn, dtb.Rows(i).Item("OrderID"), _
                                                        transDetail.TransactionID, transDetail.ComputerID, CDec(dtb.Rows(i).Item("OtherPercent")), tempOtherPercentAmount, _
                                                       totalnNeedDiscount)
                            UpdateDataInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, dtb.Rows(i).Item("OrderID"), _
                                          6, 0, 0, tempOtherPercentAmount, totalnNeedDiscount)
                            Exit For
                        End If
                    ' The each-product branch writes the promotion detail with the same code as
                    ' the OtherPercent branch, but uses the row's EachProductOtherDiscount column.
                    Case DiscountType.EachProductOther
                        If dtb.Rows(i).Item("EachProductOtherDiscount") <> 0 Then
                            tempEachPrOtherAmount = dtb.Rows(i).Item("EachProductOtherDiscount") + differentDiscountAmount
                            totalnNeedDiscount = dtb.Rows(i).Item("CalculatePrice") - differentDiscountAmount
                            UpdateEachProductOtherDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, _
                                                       transDetail.ComputerID, dtb.Rows(i).Item("OrderID"), tempEachPrOtherAmount, totalnNeedDiscount)
                            UpdateDataInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, dtb.Rows(i).Item("OrderID"), _
                                         6, 0, 0, tempEachPrOtherAmount, totalnNeedDiscount)
                            Exit For
                        End If
                End Select
            End If
        Next

        ' The same True is returned whether a row was adjusted or no row qualified.
        Return True
    End Function
#End Region

End Module
