' Corrects the rounding gap on a transaction's total discount by pushing the gap onto one discount
' figure. The discount columns of the temporary order-detail rows are summed, and the
' transaction-level other amount discount is added. The sum is rounded, either truncated or
' rounded through RoundingPrice, and the gap between the rounded and the raw total is found. That
' gap goes either onto the transaction-level other amount discount or onto a single order row,
' picked by walking discount types from the end of CalculateDiscountPriority. Changed rows are
' written back through POSDiscountMySQL.
Imports POSTypeClass
Imports POSManageOrderModule.POSDiscountMySQL
Imports FrontUtil.clsUtilData

Partial Module CalculateDiscountModule
    ''' <summary>
    ''' Always returns True, and resultText is never assigned. The gap is held in
    ''' TotalDiscount_After. Each branch that applies it sets it to zero so that the outer loop
    ''' stops. PricePromotionDiscount and StaffDiscount are reused later as scratch values: the
    ''' row's adjusted discount and the row's adjusted CalculatePrice.
    ''' </summary>
    Private Function CalculateRoundingTotalDiscount(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal transOrderID As String, ByRef resultText As String) As Boolean
        Dim dt As DataTable
        Dim dt2 As DataTable
        Dim PricePromotionDiscount As Decimal
        Dim VoucherDiscount As Decimal
        Dim MemberDiscount As Decimal
        Dim StaffDiscount As Decimal
        Dim CouponDiscount As Decimal
        Dim OtherPercentDiscount As Decimal
        Dim EachProductOtherDiscount As Decimal
        Dim TotalDiscount_Before As Decimal
        Dim TotalDiscount_After As Decimal
        Dim TotalDiscount_Different As Decimal
        Dim discountProductCount As Decimal
        Dim DiscountType_FromPriority() As DiscountType
        Dim i As Integer
        Dim likwanString As String
        Dim checkIsLastItem As Boolean
        Dim orderIDForUpdate As Integer
        Dim priceGroupID As Integer

        ' The dt rows are used three times: for the per-type totals here, for the per-row
        ' truncation match, and for the backward scan that picks the row to adjust.
        dt = POSDiscountMySQL.GetOrderDetailPriceCalculateTempDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, transOrderID)
        For j As Integer = 0 To dt.Rows.Count - 1
            PricePromotionDiscount += dt.Rows(j).Item("PricePromotionDiscount")
            VoucherDiscount += dt.Rows(j).Item("VoucherDiscount")
            MemberDiscount += dt.Rows(j).Item("MemberDiscount")
            StaffDiscount += dt.Rows(j).Item("StaffDiscount")
            CouponDiscount += dt.Rows(j).Item("CouponDiscount")
            OtherPercentDiscount += dt.Rows(j).Item("OtherPercentDiscount")
            EachProductOtherDiscount += dt.Rows(j).Item("EachProductOtherDiscount")
        Next
        ' PricePromotionDiscount counts toward the total, but it has no case in the priority walk
        ' below. So it only receives the gap through the LastItem fallback.
        TotalDiscount_Before = PricePromotionDiscount + VoucherDiscount + MemberDiscount + StaffDiscount + CouponDiscount + EachProductOtherDiscount + OtherPercentDiscount + transDetail.TransactionDiscountDetail.OtherAmountDiscount

        ' With no discount at all there is nothing to round, so no log entry is written and
        ' nothing is updated.
        If TotalDiscount_Before = 0 Then
            Return True
        End If

        If POSSaveToLogFile = True Then
            WriteDataToLogFile("Calculate Rounding Total Discount", "")
        End If

        ' A value of -1 means no row was matched. Only the Truncate branch can set a real OrderID
        ' here.
        orderIDForUpdate = -1
        If POSDiscountRoundType = RoundType.Truncate Then
            ' The total is formatted to the configured VAT decimal-position pattern, and the
            ' string is converted back to Decimal when it is assigned.
            TotalDiscount_After = Format(TotalDiscount_Before, pRoMiSeUtil.pRoMiSeUtil.GetDecimalPositionString(FrontUtil.clsUtilData.POSNoDecimalDigitForCalculateVAT))
            ' The gap is rounded minus raw. For example, with a raw 10.456 and a formatted value
            ' of 10.45, the gap is -0.006.
            TotalDiscount_After = TotalDiscount_After - TotalDiscount_Before
            If TotalDiscount_After <> 0 Then
                ' The search looks for a row whose own discount sum has exactly the same
                ' formatting gap. In the example above, a row totalling 3.256 that formats to 3.25
                ' gives -0.006 and is chosen. If several rows match, the loop keeps going, so the
                ' last one wins.
                For j As Integer = 0 To dt.Rows.Count - 1
                    discountProductCount = dt.Rows(j).Item("PricePromotionDiscount") + dt.Rows(j).Item("VoucherDiscount") + dt.Rows(j).Item("MemberDiscount") + dt.Rows(j).Item("StaffDiscount") + dt.Rows(j).Item("CouponDiscount") + dt.Rows(j).Item("OtherPercentDiscount") + dt.Rows(j).Item("EachProductOtherDiscount")
                    TotalDiscount_Different = Format(discountProductCount, pRoMiSeUtil.pRoMiSeUtil.GetDecimalPositionString(FrontUtil.clsUtilData.POSNoDecimalDigitForCalculateVAT))
                    TotalDiscount_Different = TotalDiscount_Different - discountProductCount
                    If TotalDiscount_Different = TotalDiscount_After Then
                        orderIDForUpdate = CInt(dt.Rows(j).Item("OrderID"))
                    End If
                Next
            End If
        Else
            ' For every other round type, the gap comes from RoundingPrice with one-decimal
            ' rounding and the configured digit count. orderIDForUpdate stays -1 in this branch.
            TotalDiscount_After = pRoMiSeUtil.pRoMiSeUtil.RoundingPrice(TotalDiscount_Before, POSDiscountRoundType, RoundTo.OneDecimal, POSNoDigitForRoundingDecimal) - TotalDiscount_Before
        End If
        ' If rounding leaves the total unchanged, no update is needed.
        If TotalDiscount_After = 0 Then
            Return True
        End If
        ReDim DiscountType_FromPriority(-1)
        ' Walks the configured priority from its last entry to its first, so the resulting list is
        ' reversed. For example, a priority of {Member, Coupon} yields {Coupon, Member} when both
        ' totals are non-zero. Types whose transaction total is zero are left out.
        For j As Integer = CalculateDiscountPriority.Length - 1 To 0 Step -1
            Select Case CalculateDiscountPriority(j)
                Case DiscountType.Voucher
                    If VoucherDiscount = 0 Then
                        Continue For
                    End If
                    ReDim Preserve DiscountType_FromPriority(DiscountType_FromPriority.Count)
                    DiscountType_FromPriority(DiscountType_FromPriority.Count - 1) = DiscountType.Voucher
                Case DiscountType.Member
                    If MemberDiscount = 0 Then
                        Continue For
                    End If
                    ReDim Preserve DiscountType_FromPriority(DiscountType_FromPriority.Count)
                    DiscountType_FromPriority(DiscountType_FromPriority.Count - 1) = DiscountType.Member
                Case DiscountType.Staff
                    If StaffDiscount = 0 Then
                        Continue For
                    End If
                    ReDim Preserve DiscountType_FromPriority(DiscountType_FromPriority.Count)
                    DiscountType_FromPriority(DiscountType_FromPriority.Count - 1) = DiscountType.Staff
                Case DiscountType.Coupon
                    If CouponDiscount = 0 Then
                        Continue For
                    End If
                    ReDim Preserve DiscountType_FromPriority(DiscountType_FromPriority.Count)
                    DiscountType_FromPriority(DiscountType_FromPriority.Count - 1) = DiscountType.Coupon
                Case DiscountType.Other
                    ' An amount or percent "other" discount takes precedence. The per-product
                    ' other discount is listed under its own type only when both of those are
                    ' zero.
                    If transDetail.TransactionDiscountDetail.OtherAmountDiscount <> 0 Or OtherPercentDiscount <> 0 Then
                        ReDim Preserve DiscountType_FromPriority(DiscountType_FromPriority.Count)
                        DiscountType_FromPriority(DiscountType_FromPriority.Count - 1) = DiscountType.Other
                    ElseIf EachProductOtherDiscount <> 0 Then
                        ReDim Preserve DiscountType_FromPriority(DiscountType_FromPriority.Count)
                        DiscountType_FromPriority(DiscountType_FromPriority.Count - 1) = DiscountType.EachProductOther
                    End If
            End Select
        Next
        ' If no listed type has any discount, the gap falls back to a row carrying a
        ' price-promotion discount.
        If DiscountType_FromPriority.Count = 0 Then
            ReDim DiscountType_FromPriority(0)
            DiscountType_FromPriority(0) = DiscountType.LastItem
        End If
        ' When the first type is Other and a transaction-level amount exists, the whole gap is
        ' absorbed there. No order row is touched.
        If DiscountType_FromPriority(0) = DiscountType.Other And transDetail.TransactionDiscountDetail.OtherAmountDiscount <> 0 Then
            transDetail.TransactionDiscountDetail.OtherAmountDiscount += TotalDiscount_After
            POSDiscountMySQL.UpdateOtherMoneyAmountDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionDiscountDetail.OtherAmountDiscount, transDetail.TransactionID, transDetail.ComputerID)
        Else
            For j As Integer = 0 To DiscountType_FromPriority.Count - 1
                ' dt2 is reset to an empty table for each type. Only the Coupon case fills it, so
                ' for Voucher, Member, Staff, Other, EachProductOther and LastItem the dt2 test
                ' below always sees zero rows.
                dt2 = New DataTable
                Select Case DiscountType_FromPriority(j)
                    Case DiscountType.Voucher

                    Case DiscountType.Member

                    Case DiscountType.Staff

                    Case DiscountType.Coupon
                        likwanString = ""
                        For k As Integer = 0 To dt.Rows.Count - 1
                            ' Collects the OrderIDs of rows whose CalculatePrice is zero.
                            If dt.Rows(k).Item("CalculatePrice") = 0 Then
                                likwanString = likwanString & dt.Rows(k).Item("OrderID") & ", "
                            End If
                        Next
                        ' The string "-1" keeps the list non-empty when no such row exists.
                        If likwanString = "" Then
                            likwanString = "-1"
                        Else
                            ' Drops the trailing ", ", so "12, 15, " becomes "12, 15".
                            likwanString = Mid(likwanString, 1, Len(likwanString) - 2)
                        End If
                        ' The list and the ordering code 4 are passed to the query. The first
                        ' returned row's OrderDetailID then narrows the coupon candidates.
                        dt2 = POSDiscountMySQL.GetOrderPromotionDiscountDetailByDiscountOrdering(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, 4, likwanString)
                End Select

                ' Scans rows from last to first, so the latest qualifying row takes the gap.
                For k As Integer = dt.Rows.Count - 1 To 0 Step -1
                    ' Row 0 is always a candidate, whatever its price. This keeps a final fallback
                    ' row available for every type.
                    If k = 0 Then
                        checkIsLastItem = True
                    Else
                        ' Rows with a zero CalculatePrice are skipped. Otherwise a row matched by
                        ' truncation overrides every other test, and only that row qualifies.
                        If dt.Rows(k).Item("CalculatePrice") = 0 Then
                            checkIsLastItem = False
                        ElseIf orderIDForUpdate <> -1 Then
                            If orderIDForUpdate = dt.Rows(k).Item("OrderID") Then
                                checkIsLastItem = True
                            Else
                                checkIsLastItem = False
                            End If
                        ElseIf dt2.Rows.Count = 0 Then
                            checkIsLastItem = True
                        ElseIf dt.Rows(k).Item("OrderID") = dt2.Rows(0).Item("OrderDetailID") Then
                            checkIsLastItem = True
                        Else
                            checkIsLastItem = False
                        End If
                    End If
                    ' A candidate is adjusted only if it carries a non-zero amount of the current
                    ' type. Otherwise Continue For moves the scan to the previous row.
                    If checkIsLastItem Then
                        Select Case DiscountType_FromPriority(j)
                            Case DiscountType.LastItem
                                If dt.Rows(k).Item("PricePromotionDiscount") <> 0 Then
                                    ' The gap is added to the row's discount and subtracted from
                                    ' its CalculatePrice. For example, a gap of -0.006 turns a
                                    ' discount of 3.256 into 3.25 and a price of 20.00 into
                                    ' 20.006.
                                    PricePromotionDiscount = dt.Rows(k).Item("PricePromotionDiscount") + TotalDiscount_After
                                    StaffDiscount = dt.Rows(k).Item("CalculatePrice") - TotalDiscount_After

                                    priceGroupID = 0
                                    ' If any coupon price promotion has a non-zero UseAmount, the
                                    ' price group is looked up from the promotion detail for this
                                    ' order. Only the first such entry triggers the lookup.
                                    For i = 0 To transDetail.TransactionDiscountDetail.CouponPricePromotionList.Count - 1
                                        If transDetail.TransactionDiscountDetail.CouponPricePromotionList.Item(i).UseAmount <> 0 Then
                                            priceGroupID = POSDiscountMySQL.GetPriceGroupIDInOrderPromotionDetailFrontForUpdatePriceDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, dt.Rows(k).Item("OrderID"), 2, 0)
                                            Exit For
                                        End If
                                    Next
                                    ' Without a looked-up group, the row's own PromotionNPriceID
                                    ' is used.
                                    If priceGroupID = 0 Then
                                        priceGroupID = dt.Rows(k).Item("PromotionNPriceID")
                                    End If

                                    ' Unlike the other branches, this update receives the gap
                                    ' itself rather than the adjusted discount, together with the
                                    ' row's DiscountAllow.
                                    POSDiscountMySQL.UpdatePriceNPromotionDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, TotalDiscount_After, StaffDiscount, transDetail.TransactionID, transDetail.ComputerID, dt.Rows(k).Item("OrderID"), dt.Rows(k).Item("DiscountAllow"))

                                    POSDiscountMySQL.UpdateDataInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, dt.Rows(k).Item("OrderID"), 2, priceGroupID, 0, PricePromotionDiscount, StaffDiscount)
                                    ' Clearing the gap and leaving the row scan lets the check
                                    ' after the scan end the type loop.
                                    TotalDiscount_After = 0
                                    Exit For
                                Else
                                    Continue For
                                End If
                            ' The voucher row update receives the adjusted price and the raw gap.
                            ' The gap is then also applied to the voucher payment and promotion
                            ' records through the following call.
                            Case DiscountType.Voucher
                                If dt.Rows(k).Item("VoucherDiscount") <> 0 Then
                                    StaffDiscount = dt.Rows(k).Item("CalculatePrice") - TotalDiscount_After
                                    POSDiscountMySQL.UpdateVoucherDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, StaffDiscount, TotalDiscount_After, dt.Rows(k).Item("OrderID"), transDetail.TransactionID, transDetail.ComputerID)

                                    POSDiscountMySQL.UpdateVoucherDiscountInPayByVoucherFrontAndOrderPromotionDiscountForRounding(clsVariable.POSDBUtil, clsVariable.POSConn, dt.Rows(k).Item("OrderID"), transDetail.TransactionID, transDetail.ComputerID, TotalDiscount_After)
                                    TotalDiscount_After = 0
                                    Exit For
                                Else
                                    Continue For
                                End If
                            ' The member branch keeps the row's MemberPercent and MemberAmount and
                            ' uses the transaction's member price group. It writes promotion
                            ' detail code 1, where the staff branch writes 3.
                            Case DiscountType.Member
                                If dt.Rows(k).Item("MemberDiscount") <> 0 Then
                                    PricePromotionDiscount = dt.Rows(k).Item("MemberDiscount") + TotalDiscount_After
                                    StaffDiscount = dt.Rows(k).Item("CalculatePrice") - TotalDiscount_After
                                    POSDiscountMySQL.UpdateMemberDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, dt.Rows(k).Item("OrderID"), transDetail.TransactionID, transDetail.ComputerID, dt.Rows(k).Item("MemberPercent"), dt.Rows(k).Item("MemberAmount"), PricePromotionDiscount, StaffDiscount)

                                    POSDiscountMySQL.UpdateDataInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, dt.Rows(k).Item("OrderID"), 1, transDetail.TransactionDiscountDetail.MemberPriceGroupID, 0, PricePromotionDiscount, StaffDiscount)
                                    TotalDiscount_After = 0
                                    Exit For
                                Else
                                    Continue For
                                End If
                            Case DiscountType.Staff
                                If dt.Rows(k).Item("StaffDiscount") <> 0 Then
                                    PricePromotionDiscount = dt.Rows(k).Item("StaffDiscount") + TotalDiscount_After
                                    StaffDiscount = dt.Rows(k).Item("CalculatePrice") - TotalDiscount_After
                                    POSDiscountMySQL.UpdateStaffDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, dt.Rows(k).Item("OrderID"), transDetail.TransactionID, transDetail.ComputerID, PricePromotionDiscount, StaffDiscount)

                                    POSDiscountMySQL.UpdateDataInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, dt.Rows(k).Item("OrderID"), 3, transDetail.TransactionDiscountDetail.StaffPriceGroupID, 0, PricePromotionDiscount, StaffDiscount)
                                    TotalDiscount_After = 0
                                    Exit For
                                Else
                                    Continue For
                                End If
                            ' The coupon branch mirrors the voucher branch. It passes the row's
                            ' coupon percent and amount, with the gap, to both the order row and
                            ' the payment records.
                            Case DiscountType.Coupon
                                If dt.Rows(k).Item("CouponDiscount") <> 0 Then
                                    StaffDiscount = dt.Rows(k).Item("CalculatePrice") - TotalDiscount_After
                                    POSDiscountMySQL.UpdateCouponDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, dt.Rows(k).Item("OrderID"), transDetail.TransactionID, transDetail.ComputerID, dt.Rows(k).Item("CouponPercent"), dt.Rows(k).Item("CouponAmount"), TotalDiscount_After, StaffDiscount)

                                    POSDiscountMySQL.UpdateCouponDiscountInPayByVoucherFrontAndOrderPromotionDiscountForRounding(clsVariable.POSDBUtil, clsVariable.POSConn, dt.Rows(k).Item("OrderID"), transDetail.TransactionID, transDetail.ComputerID, TotalDiscount_After)
                                    TotalDiscount_After = 0
                                    Exit For
                                Else
                                    Continue For
                                End If
                            ' This branch is reached only when the Other type was not fully
                            ' handled at transaction level. That happens when there is a percent
                            ' discount but no transaction amount discount. The branch then adjusts
                            ' a row carrying OtherPercentDiscount.
                            Case DiscountType.Other
                                If dt.Rows(k).Item("OtherPercentDiscount") <> 0 Then
                                    PricePromotionDiscount = dt.Rows(k).Item("OtherPercentDiscount") + TotalDiscount_After
                                    StaffDiscount = dt.Rows(k).Item("CalculatePrice") - TotalDiscount_After
                                    POSDiscountMySQL.UpdateOtherDiscountPercentType(clsVariable.POSDBUtil, clsVariable.POSConn, dt.Rows(k).Item("OrderID"), transDetail.TransactionID, transDetail.ComputerID, dt.Rows(k).Item("OtherPercent"), PricePromotionDiscount, StaffDiscount)

                                    POSDiscountMySQL.UpdateDataInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, dt.Rows(k).Item("OrderID"), 6, 0, 0, PricePromotionDiscount, StaffDiscount)
                                    TotalDiscount_After = 0
                                    Exit For
                                Else
                                    Continue For
                                End If
                            ' EachProductOther shares promotion detail code 6 with Other, with
                            ' zero for the price group.
                            Case DiscountType.EachProductOther
                                If dt.Rows(k).Item("EachProductOtherDiscount") <> 0 Then
                                    PricePromotionDiscount = dt.Rows(k).Item("EachProductOtherDiscount") + TotalDiscount_After
                                    StaffDiscount = dt.Rows(k).Item("CalculatePrice") - TotalDiscount_After
                                    POSDiscountMySQL.UpdateEachProductOtherDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, dt.Rows(k).Item("OrderID"), PricePromotionDiscount, StaffDiscount)

                                    POSDiscountMySQL.UpdateDataInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, dt.Rows(k).Item("OrderID"), 6, 0, 0, PricePromotionDiscount, StaffDiscount)
                                    TotalDiscount_After = 0
                                    Exit For
                                Else
                                    Continue For
                                End If
                        End Select
                    End If
                Next
                ' When no candidate row carried the current type, the gap is still non-zero, so
                ' the next type in the list is tried. If every type fails, the gap is left
                ' unapplied.
                If TotalDiscount_After = 0 Then
                    Exit For
                End If
            Next
        End If
        Return True
    End Function
End Module
