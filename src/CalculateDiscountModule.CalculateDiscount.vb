' Recalculates a POS transaction's discounts in the configured priority order and stores the
' results through POSDiscountMySQL. CalculateDiscountForNormalTransaction is the public entry
' point. It runs CalculateDiscount, which marks the requested discount type and every type after
' it in FrontUtil.clsUtilData.CalculateDiscountPriority for recalculation. CalculateDiscount
' clears those types' stored rows, restores prices, runs each per-type calculator, then saves
' totals and applies rounding, bonus and SCD steps. Afterwards, bonus amount types and order
' statuses decide whether N-promotion products are removed, reinserted and submitted again. Each
' of the two database phases is tried up to three times before the error is logged and False is
' returned.
Partial Module CalculateDiscountModule

    ''' <summary>
    ''' Returns True after every phase completes. Returns False, with resultText holding the
    ''' exception text, once a phase fails three times or when CalculateRoundingTotalDiscount fails.
    ''' transOrderID is passed unchanged to every database call and per-type calculator.
    ''' </summary>
    Private Function CalculateDiscount(ByVal clsVariable As ClassGlobalVariable, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByVal transOrderID As String, ByVal calDiscountType As POSTypeClass.DiscountType, ByRef resultText As String) As Boolean
        Dim isCalculateDiscount As Boolean
        Dim isCalculateVoucher As Boolean
        Dim isCalculateCoupon As Boolean
        Dim isCalculateOtherDiscount As Boolean
        Dim isCalculateStaffDiscount As Boolean
        Dim isCalculateMemberDiscount As Boolean
        Dim isFinish As Boolean
        Dim calPricePromo As Boolean

        Dim disID As Integer
        Dim ErrorCount As Integer

        resultText = ""

        Dim i As Integer
        Dim discountTypeID As String = ""
        Dim discountLViD As String

        Dim updateErrorDesc As String
        Dim txtDescription As String = ""

        ' For any rounding type other than Normal, calDiscountType is replaced by the first
        ' priority entry. The loop below then flags every discount type, so the whole transaction
        ' is recalculated.
        If FrontUtil.clsUtilData.POSDiscountRoundType <> POSTypeClass.RoundType.Normal Then
            calDiscountType = FrontUtil.clsUtilData.CalculateDiscountPriority(0)
        End If

        isCalculateDiscount = False
        ' isCalculateDiscount becomes True at the first match and never resets, so the requested
        ' type and all types after it are flagged. Example: with priority [Member, Voucher,
        ' Coupon, Staff, Other] and Coupon requested, Member and Voucher stay False, while Coupon,
        ' Staff and Other become True.
        For i = 0 To FrontUtil.clsUtilData.CalculateDiscountPriority.Length - 1
            If calDiscountType = FrontUtil.clsUtilData.CalculateDiscountPriority(i) Then
                isCalculateDiscount = True
            End If

            Select Case FrontUtil.clsUtilData.CalculateDiscountPriority(i)
                Case POSTypeClass.DiscountType.Voucher
                    isCalculateVoucher = isCalculateDiscount

                Case POSTypeClass.DiscountType.Member
                    isCalculateMemberDiscount = isCalculateDiscount

                Case POSTypeClass.DiscountType.Staff
                    isCalculateStaffDiscount = isCalculateDiscount

                Case POSTypeClass.DiscountType.Coupon
                    isCalculateCoupon = isCalculateDiscount

                Case POSTypeClass.DiscountType.Other
                    isCalculateOtherDiscount = isCalculateDiscount

            End Select

            If isCalculateDiscount = True Then
                ' CStr of an enum gives its numeric value, so discountTypeID becomes a
                ' comma-separated list of the flagged types' numbers in priority order.
                discountTypeID = discountTypeID + CStr(FrontUtil.clsUtilData.CalculateDiscountPriority(i)) + ", "
            End If

        Next

        ' Trims the trailing ", " that the loop appends after the last entry.
        If discountTypeID <> "" Then discountTypeID = Mid$(discountTypeID, 1, Len(discountTypeID) - 2)


' Retry target for the recalculation phase. ErrorCount is not reset here, so the phase gets three
' attempts in total.
resyncer:
        Try

            ' The list is rebuilt on each attempt from the same flags. Its order is fixed
            ' (voucher, member, staff, coupon, other) rather than following the priority list, and
            ' it uses the codes 5, 1, 3, 4 and 6 instead of the enum values.
            discountLViD = ""
            If isCalculateVoucher = True Then discountLViD = discountLViD + CStr(5) + ", "
            If isCalculateMemberDiscount = True Then discountLViD = discountLViD + CStr(1) + ", "
            If isCalculateStaffDiscount = True Then discountLViD = discountLViD + CStr(3) + ", "
            If isCalculateCoupon = True Then discountLViD = discountLViD + CStr(4) + ", "
            If isCalculateOtherDiscount = True Then discountLViD = discountLViD + CStr(6) + ", "

            ' Deletions run only when at least one type is flagged, because an empty list would
            ' leave nothing to filter on.
            If discountLViD <> "" Then
                txtDescription = "Delet Data In OrderPromotionDetailFront"
                discountLViD = Mid$(discountLViD, 1, Len(discountLViD) - 2)

                ' Rows for N-promotion products converted to bonus products are removed only when
                ' that conversion is enabled.
                If FrontUtil.clsUtilData.POSConvertNPromoToBonusProduct.IsConvertData = True Then
                    'For Convert Special
                    POSDiscountMySQL.DeleteDataInOrderNPromoConvertToBonusProductFromDiscountType(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, discountLViD)
                End If

                POSDiscountMySQL.DeleteDataInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, discountLViD)
            End If

            ' calPricePromo is False only when discounts are based on the original price. Every
            ' other CalculateDiscountFrom value counts as the promotion price.
            If transDetail.TransactionDiscountDetail.CalculateDiscountFrom = POSTypeClass.CalculateDiscountProductBy.OriginalPrice Then
                calPricePromo = False
            Else
                calPricePromo = True
            End If

            txtDescription = "Restore CalculatePriceForCalculateDiscount"

            If FrontUtil.clsUtilData.POSSaveToLogFile = True Then FrontUtil.clsUtilData.WriteDataToLogFile("Restore Calculate Price For Calculate Discount", "")

            ' Prices are restored before any per-type calculator runs, so each attempt starts from
            ' the same base regardless of earlier partial work. The five flags and the requested
            ' type are passed so the restore can be limited to the types being recalculated.
            POSDiscountMySQL.RestoreCalculatePriceForCalculateDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, transOrderID, calPricePromo, _
                                                                      isCalculateVoucher, isCalculateMemberDiscount, isCalculateStaffDiscount, isCalculateCoupon, isCalculateOtherDiscount, calDiscountType)
            ' Code 7 is appended to the flagged types only for this deletion of temporary
            ' bonus-promotion records. It happens only when N-Promotion version 5 is not in use.
            If clsVariable.isUseNPromotionVersion5 = False Then
                discountTypeID = discountTypeID + ", " + CStr(7)
                POSDiscountMySQL.DeleteNBonusPromoRecordTemp(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, discountTypeID)
            End If

            If FrontUtil.clsUtilData.POSSaveToLogFile = True Then FrontUtil.clsUtilData.WriteDataToLogFile("Finish Restore Calculate Price For Calculate Discount", "")

            ' disID starts at 1 and is incremented before each slot, so the slot at index i gets i
            ' + 2. Example: the first priority entry gets 2 and the third gets 4. Each type keeps
            ' the ID of its slot whether or not it is recalculated.
            disID = 1
            For i = 0 To FrontUtil.clsUtilData.CalculateDiscountPriority.Length - 1
                disID = disID + 1

                ' Only types listed in CalculateDiscountPriority are visited, in that order.
                Select Case FrontUtil.clsUtilData.CalculateDiscountPriority(i)
                    Case POSTypeClass.DiscountType.Voucher
                        'Calculate Voucher
                        If isCalculateVoucher = True Then
                            txtDescription = "Calculate Voucher"
                            CalculateVoucherDiscount(clsVariable, transDetail, transOrderID, disID)
                        End If

                        txtDescription = "Calculate Voucher Discount(SaveAllDiscountAllowForThisDiscount)"
                        ' For vouchers, this same-level save runs even when vouchers are not being
                        ' recalculated.
                        POSDiscountMySQL.SaveAllDiscountAllowSameLVForThisDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, transOrderID, POSTypeClass.DiscountType.Voucher)

                        ' The allowance step is called with the type that comes next in the
                        ' priority list. It is skipped for the last slot because no next type
                        ' exists.
                        If i < FrontUtil.clsUtilData.CalculateDiscountPriority.Length - 1 Then
                            POSDiscountMySQL.SaveAllDiscountAllowForThisDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, transOrderID, FrontUtil.clsUtilData.CalculateDiscountPriority(i + 1))
                        End If

                    Case POSTypeClass.DiscountType.Member
                        'Calculate Member Discount
                        If isCalculateMemberDiscount = True And transDetail.TransactionDiscountDetail.MemberPriceGroupID > 0 Then
                            txtDescription = "Calculate Member Discount"
                            CalculateMemberDiscount(clsVariable, transDetail, transOrderID, disID)
                        End If

                        If i < FrontUtil.clsUtilData.CalculateDiscountPriority.Length - 1 Then
                            txtDescription = "Calculate Member Discount(SaveAllDiscountAllowForThisDiscount)"
                            POSDiscountMySQL.SaveAllDiscountAllowForThisDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, transOrderID, FrontUtil.clsUtilData.CalculateDiscountPriority(i + 1))

                        End If

                    Case POSTypeClass.DiscountType.Staff
                        'Calculate Staff Discount
                        If isCalculateStaffDiscount = True And transDetail.TransactionDiscountDetail.StaffPriceGroupID > 0 Then
                            txtDescription = "Calculate Staff Discount"
                            CalculateStaffDiscount(clsVariable, transDetail, transOrderID, disID)

                        End If

                        If i < FrontUtil.clsUtilData.CalculateDiscountPriority.Length - 1 Then
                            txtDescription = "Calculate Staff Discount(SaveAllDiscountAllowForThisDiscount)"

                            POSDiscountMySQL.SaveAllDiscountAllowForThisDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, transOrderID, FrontUtil.clsUtilData.CalculateDiscountPriority(i + 1))

                        End If

                    Case POSTypeClass.DiscountType.Coupon
                        If isCalculateCoupon = True Then
                            txtDescription = "Calculate Coupon Discount"
                            ' The last argument is False, which is passed to
                            ' CalculateCouponDiscount.
                            CalculateCouponDiscount(clsVariable, transDetail, transOrderID, disID, False)

                        End If
                        txtDescription = "Calculate Coupon Discount(SaveAllDiscountAllowForThisDiscount)"
                        ' Like vouchers, coupons run the same-level save even when they are not
                        ' flagged for recalculation.
                        POSDiscountMySQL.SaveAllDiscountAllowSameLVForThisDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, transOrderID, POSTypeClass.DiscountType.Coupon)

                        If i < FrontUtil.clsUtilData.CalculateDiscountPriority.Length - 1 Then
                            txtDescription = "Calculate Other Discount(SaveAllDiscountAllowForThisDiscount)"
                            POSDiscountMySQL.SaveAllDiscountAllowForThisDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, transOrderID, FrontUtil.clsUtilData.CalculateDiscountPriority(i + 1))
                        End If

                    Case POSTypeClass.DiscountType.Other
                        If isCalculateOtherDiscount = True Then
                            ' Only one other-discount form is applied, checked in this order:
                            ' percent, then amount, then per-product. If both percent and amount
                            ' are positive, only the percent is used.
                            If transDetail.TransactionDiscountDetail.OtherPercentDiscount > 0 Then
                                'Calculate from Percent Other Discount
                                txtDescription = "Calculate Other Percent Discount"
                                CalculateOtherPercentDiscount(clsVariable, transDetail, transOrderID, disID)
                            ElseIf transDetail.TransactionDiscountDetail.OtherAmountDiscount > 0 Then
                                'Calculate from Amount Other Discount
                                txtDescription = "Calculate Other Amount Discount"
                                CalculateOtherAmountDiscount(clsVariable, transDetail, transOrderID, disID)
                            ElseIf transDetail.TransactionDiscountDetail.HasEachProductDiscount = True Then
                                'Calculate Other Each Product Discount
                                txtDescription = "Calculate Other Each Product Discount"
                                CalculateOtherEachProductDiscount(clsVariable, transDetail, transOrderID, disID)
                            End If
                        End If

                        If i < FrontUtil.clsUtilData.CalculateDiscountPriority.Length - 1 Then
                            txtDescription = "Calculate Other Discount(SaveAllDiscountAllowForThisDiscount)"

                            POSDiscountMySQL.SaveAllDiscountAllowForThisDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, transOrderID, FrontUtil.clsUtilData.CalculateDiscountPriority(i + 1))
                        End If

                End Select

            Next

            ' Set only after the whole loop finishes without an exception, so control moves on to
            ' the save phase.
            isFinish = True

        Catch ex As Exception
            ' On the first and second failures, resultText takes the exception text, an empty loop
            ' delays, and the phase restarts from the label. That text stays in resultText if a
            ' later attempt succeeds. On the third failure, the error is stored through
            ' InsertErrorDetail with the step named by txtDescription.
            ErrorCount = ErrorCount + 1
            If ErrorCount > 2 Then
                updateErrorDesc = "Error At Calculate Discount : " + txtDescription + " (TransactionID = " + CStr(transDetail.TransactionID) + ", ComputerID = " + CStr(transDetail.ComputerID) + ") From ComputerID = " + CStr(FrontUtil.clsUtilData.POSComputerID) + vbLf + ex.ToString
                POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, updateErrorDesc)

                resultText = ex.ToString
                Return False
            Else
                resultText = ex.ToString
                For i = 0 To 50000000
                Next
                GoTo resyncer
            End If

        End Try

        If isFinish = True Then GoTo next_process

        GoTo resyncer

next_process:

        isFinish = False
        ' ErrorCount is reset so the save phase gets its own three attempts.
        ErrorCount = 0

resyncer2:

        Dim ErrorMsg As String
        Try

            If FrontUtil.clsUtilData.POSSaveToLogFile = True Then FrontUtil.clsUtilData.WriteDataToLogFile("Save All Discount To DB", "")

            ' Writes the transaction-level discount selections, after all per-type calculators
            ' have updated their rows.
            POSDiscountMySQL.SaveAllDiscountThisTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, transDetail.TransactionDiscountDetail.MemberDiscountID, transDetail.TransactionDiscountDetail.MemberPriceGroupID, _
                                                transDetail.TransactionDiscountDetail.StaffDiscountID, transDetail.TransactionDiscountDetail.StaffPriceGroupID, transDetail.TransactionDiscountDetail.OtherPercentDiscount, transDetail.TransactionDiscountDetail.OtherAmountDiscount)

            If FrontUtil.clsUtilData.POSSaveToLogFile = True Then FrontUtil.clsUtilData.WriteDataToLogFile("Finish Save All Discount To DB", "")

            isFinish = True
        Catch ex As Exception
            ' Failures here follow the same three-attempt rule, but resultText is set only on the
            ' final failure.
            ErrorCount = ErrorCount + 1
            If ErrorCount > 2 Then
                ErrorMsg = "Error At Calculate Discount : SaveAllDiscountThisTransaction (TransactionID = " + CStr(transDetail.TransactionID) + ", ComputerID = " + CStr(transDetail.ComputerID) + ") From ComputerID = " + CStr(FrontUtil.clsUtilData.POSComputerID) + vbLf + ex.ToString
                POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, ErrorMsg)

                resultText = ex.ToString
                Return False
            Else
                For i = 0 To 50000000
                Next
                GoTo resyncer2
            End If
        End Try

        If isFinish = False Then GoTo resyncer2

        'Calculate Rounding Total Discount
        If CalculateRoundingTotalDiscount(clsVariable, transDetail, transOrderID, resultText) = False Then Return False

        ' The result of the bonus-promotion check is not examined, so this step cannot make the
        ' function return False.
        CheckAndCalculateBonusPromoFromRecordTempData(clsVariable, transDetail, "")
        'Calculate SCD Promotion
        If FrontUtil.clsUtilData.POSHasSCDPromotion = True Then SCDDiscountModule.RefereshSCDDiscountOrder(clsVariable, transDetail, resultText)
        If FrontUtil.clsUtilData.POSSaveToLogFile = True Then FrontUtil.clsUtilData.WriteDataToLogFile("Finish Calculate Discount Function", " ")


        Return True
    End Function

    ''' <summary>
    ''' Runs the calculation with an empty order ID, then the N-promotion refresh check. It
    ''' optionally recalculates the summary and clears resultText on success, so leftover text from
    ''' retried attempts does not reach the caller.
    ''' </summary>
    Public Function CalculateDiscountForNormalTransaction(ByVal clsVariable As ClassGlobalVariable, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByVal calDiscountType As POSTypeClass.DiscountType, ByVal isRefreshSummary As Boolean, ByRef resultText As String) As Boolean
        If CalculateDiscount(clsVariable, transDetail, "", calDiscountType, resultText) = False Then Return False
        If FrontUtil.clsUtilData.POSSaveToLogFile = True Then FrontUtil.clsUtilData.WriteDataToLogFile("Check Refresh Order For N Promotion After Calculate Discount Normal Transaction Function", "")
        'Check and Refresh Order After Calculate Discount in Normal Transaction
        CheckRefreshOrderAfterCalculateDiscountNormalTransaction(clsVariable, transDetail, False)

        If isRefreshSummary = True Then
            transDetail.TransactionSummary = RefreshTransactionModule.CalculateAndDisplayTransactionSummaryForTransaction(clsVariable, transDetail, True)
        End If


        resultText = ""

        Return True
    End Function

    ''' <summary>
    ''' Reports whether a promotion amount type counts as a bonus type. The accepted set depends on
    ''' the N-Promotion version. Example: type 2 returns True only without version 5, while types 9
    ''' to 12, 15 and 16 return True only with version 5.
    ''' </summary>
    Private Function IsAmountTypeBonusPromotion(ByVal clsVariable As ClassGlobalVariable, ByVal amountType As Integer) As Boolean

        If clsVariable.isUseNPromotionVersion5 = True Then
            Select Case amountType
                Case 3, 4
                    Return True
                Case 9, 10, 11, 12, 15, 16
                    Return True
            End Select
        Else
            Select Case amountType
                Case 2, 3, 4
                    Return True
            End Select
        End If

        Return False
    End Function

    ''' <summary>
    ''' Returns True without asking when the check is skipped. Otherwise it asks for authorization
    ''' of "POS_AllowOtherDiscount" for the logged-in staff member, passing language-table texts for
    ''' the denial messages.
    ''' </summary>
    Public Function IsStaffHasOtherAmountDiscountPermission(ByVal clsVariable As ClassGlobalVariable, ByVal isSkipCheckOtherDiscountPermission As Boolean) As Boolean
        If isSkipCheckOtherDiscountPermission = True Then Return True

        Dim AuthorizeData As New POSTypeClass.Data_POSAuthorize

        AuthorizeData = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.StaffAutorizeThisFunction(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.POSStaffData.iStaffID, "POS_AllowOtherDiscount", FrontUtil.POSLanguageFunction.GetLanguageText(10, 1, "ไม่อนุญาตให้ใช้ส่วนลดอื่น ๆ"), _
                                                FrontUtil.POSLanguageFunction.GetLanguageText(10, 2, "ไม่สามารถให้ใช้หรือเปลี่ยนแปลงส่วนลดอื่น ๆ ได้"), False, False, False, -1)

        ' An AuthorizeStaffID of -1 means no staff member authorized the function.
        If AuthorizeData.AuthorizeStaffID = -1 Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Does nothing unless the computer's PrintToKitchen property equals 1.
    ''' </summary>
    Friend Sub CheckAndSubmitUnSubmitBonusOrder(ByVal clsVariable As ClassGlobalVariable, ByRef transDetail As POSTypeClass.Data_TransactionDetail)
        If FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") <> 1 Then Exit Sub

        Dim isPrintToKitchenPlace As Boolean = False
        Dim isCancelPrintToKitchenPlace As Boolean = False
        'Check and Submit Order 
        For Each Data As POSTypeClass.Data_OrderDetail In transDetail.OrderList

            ' A status 2 order stops the scan and prevents submission. A status 7 or 8 order found
            ' before it allows submission.
            Select Case Data.iOrderStatus
                Case 7, 8
                    isCancelPrintToKitchenPlace = True

                Case 2
                    isPrintToKitchenPlace = True
                    Exit For

            End Select

        Next

        ' Submits and prints only when a 7 or 8 status was seen and no status 2 order was reached.
        ' The summary is then recalculated to reflect the submitted orders. The message text from
        ' the submit call is not used.
        If isPrintToKitchenPlace = False And isCancelPrintToKitchenPlace = True Then
            Dim Msg As String = ""
            RefreshTransactionModule.SubmitAndPrintProduct(clsVariable, True, FrontUtil.clsUtilData.POSStaffData, False, transDetail, Msg)
            transDetail.TransactionSummary = RefreshTransactionModule.CalculateAndDisplayTransactionSummaryForTransaction(clsVariable, transDetail, True)
        End If
    End Sub

    Private Sub CheckRefreshOrderAfterCalculateDiscountNormalTransaction(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal isCalculateCouponForPricePromotion As Boolean)
        Dim existBonusPromo As Boolean = False
        Dim isSubmitOrderAgain As Boolean
        Dim isSubmitOrderKitchenPlace As Boolean = False

        ' Decides which discount sources are checked for bonus amount types. With False, member,
        ' staff and normal coupons are checked; with True, only price-promotion coupons are
        ' checked.
        If isCalculateCouponForPricePromotion = False Then

            ' A price group ID of zero means the discount is absent. Unlike CalculateDiscount, any
            ' non-zero value, including a negative one, is checked here.
            If transDetail.TransactionDiscountDetail.MemberPriceGroupID <> 0 Then
                'Member Discount
                If IsAmountTypeBonusPromotion(clsVariable, transDetail.TransactionDiscountDetail.MemberDiscountAmountType) = True Then
                    existBonusPromo = True
                End If
            End If

            ' Staff is checked only when the member discount did not already show a bonus type.
            If transDetail.TransactionDiscountDetail.StaffPriceGroupID <> 0 And existBonusPromo = False Then
                'Staff Discount
                If IsAmountTypeBonusPromotion(clsVariable, transDetail.TransactionDiscountDetail.StaffDiscountAmountType) = True Then
                    existBonusPromo = True
                End If
            End If

            'Coupon
            If existBonusPromo = False And transDetail.TransactionDiscountDetail.CouponDetailList.Count <> 0 Then
                ' The loop runs to the end even after a match; the flag only ever moves from False
                ' to True.
                For Each CouponDetail As POSTypeClass.CouponDetail_Data In transDetail.TransactionDiscountDetail.CouponDetailList
                    If IsAmountTypeBonusPromotion(clsVariable, CouponDetail.PromotionAmounType) = True Then
                        existBonusPromo = True
                    End If
                Next

            End If
        Else
            If existBonusPromo = False And transDetail.TransactionDiscountDetail.CouponPricePromotionList.Count <> 0 Then
                For Each CouponDetail As POSTypeClass.CouponDetail_Data In transDetail.TransactionDiscountDetail.CouponPricePromotionList
                    If IsAmountTypeBonusPromotion(clsVariable, CouponDetail.PromotionAmounType) = True Then
                        existBonusPromo = True
                    End If
                Next
            End If

        End If

        isSubmitOrderKitchenPlace = False

        ' Any order in status 5, 7 or 8 marks the transaction for resubmission, and the scan stops
        ' at the first such order.
        For Each orderDetail As POSTypeClass.Data_OrderDetail In transDetail.OrderList
            Select Case orderDetail.iOrderStatus
                Case 5, 7, 8
                    isSubmitOrderKitchenPlace = True
                    Exit For
            End Select
        Next

        ' The branches together resubmit when either flag is True. Example: no bonus type but one
        ' order in status 5 resubmits; neither flag set skips resubmission.
        If isSubmitOrderKitchenPlace = True And existBonusPromo = True Then
            isSubmitOrderAgain = True
        ElseIf isSubmitOrderKitchenPlace = True And existBonusPromo = False Then
            isSubmitOrderAgain = True
        ElseIf isSubmitOrderKitchenPlace = False And existBonusPromo = True Then
            isSubmitOrderAgain = True
        Else
            isSubmitOrderAgain = False
        End If

        If isSubmitOrderAgain = True Then
            ' Removes, reinserts and submits N-promotion products for the transaction, with False
            ' as the second argument.
            RefreshTransactionModule.RemoveAndInsertAndSubmitNPromotionProduct(clsVariable, False, transDetail)
        End If

    End Sub

End Module
