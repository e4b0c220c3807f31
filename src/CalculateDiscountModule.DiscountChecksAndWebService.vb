Imports POSTypeClass
Imports POSAuthorizeAndMessageModule

Partial Module CalculateDiscountModule

    ''' <summary>
    ''' Which promotion rows GetSelectPromotionIndex keeps by AmountType: all of them, only the
    ''' normal ones (0 and 100), or only the N-price ones (every other value).
    ''' </summary>
    Public Enum FilterPromoAmountType
        IncludeAllAmountType = 0
        OnlyNormalPromoAmountType = 1
        OnlyNPromoAmountType = 2
    End Enum

    ''' <summary>
    ''' Calculation order given to CalculateCouponDiscount. NoDiscount is the price level, before
    ''' any discount of CalculateDiscountPriority (those start at 2), as for N-price promotions.
    ''' </summary>
    Friend Enum CouponCalcDiscountType
        NoDiscount = 0
    End Enum

#Region "Check before a discount is changed"

    ''' <summary>
    ''' Discounts are locked once the bill detail has been printed and the shop locks editing after
    ''' that print.
    ''' </summary>
    Private Function IsDiscountLockedAfterPrintBillDetail(ByVal transDetail As Data_TransactionDetail) As Boolean
        Return transDetail.NoPrintBillDetail > 0 AndAlso FrontUtil.clsUtilData.POSShopProperty("LockEditOrderAfterPrintBillDetail") = 1
    End Function

    ''' <summary>
    ''' True when the discount operation may go on. A locked discount, or the removal of a discount
    ''' received by redeeming points, needs a staff member authorised for AuthorizeDiscountPromotion.
    ''' Web service calls cannot ask, so they are refused then.
    ''' </summary>
    Friend Function CanUseThisDiscountFunction(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, _
                                               ByVal isDeleteFromRedeem As Boolean, ByVal operation As ManageOrderOperation) As Boolean
        If isDeleteFromRedeem = False AndAlso IsDiscountLockedAfterPrintBillDetail(transDetail) = False Then Return True

        Dim authorizeData As Data_POSAuthorize = Nothing
        If clsVariable.FromWebService = False Then
            authorizeData = POSFrontAuthorizeAndMessage.StaffAutorizeThisFunction(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                FrontUtil.clsUtilData.POSStaffData.iStaffID, "AuthorizeDiscountPromotion", _
                                                FrontUtil.POSLanguageFunction.GetLanguageText(10, 49, "ไม่อนุญาตให้ใช้ส่วนลดนี้ได้"), _
                                                FrontUtil.POSLanguageFunction.GetLanguageText(10, 50, "ไม่สามารถให้ใช้หรือเปลี่ยนแปลงส่วนลดนี้ได้"), _
                                                True, True, True, 11)
        End If
        If authorizeData Is Nothing OrElse authorizeData.AuthorizeStaffID = -1 Then
            If FrontUtil.clsUtilData.POSSaveToLogFile = True Then FrontUtil.clsUtilData.WriteDataToLogFile("Discount operation refused : " & operation.ToString(), "")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' The skip and service-charge check boxes can be changed only while the discounts are not
    ''' locked after the bill detail print.
    ''' </summary>
    Friend Function EnableAllDiscountCheckBox(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail) As Boolean
        Return Not IsDiscountLockedAfterPrintBillDetail(transDetail)
    End Function

#End Region

#Region "Checks on the chosen promotion row"

    ''' <summary>
    ''' Reads IsSCDExemptVAT of the chosen row into exemptVAT (0 when the column is missing). An
    ''' exempt-VAT promotion needs the senior-citizen details; False when the cashier cancels them.
    ''' </summary>
    Friend Function CheckSCDExemptVATFromPromotionDataTable(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, _
                                                            ByVal dtPromotion As DataTable, ByVal selectIndex As Integer, ByRef exemptVAT As Integer) As Boolean
        Try
            exemptVAT = CInt(dtPromotion.Rows(selectIndex)("IsSCDExemptVAT"))
        Catch ex As Exception
            exemptVAT = 0
        End Try
        If exemptVAT = 0 Then Return True

        Dim noOfSCDDetail As Integer = 0
        SCDDiscountModule.InsertSCDDetailIfNotExist(clsVariable, transDetail, CInt(dtPromotion.Rows(selectIndex)("PriceGroupID")), True, noOfSCDDetail)
        Return noOfSCDDetail > 0
    End Function

    ''' <summary>
    ''' Reads IsManualSelectPromotion of the chosen row (0 when missing). For a manual promotion the
    ''' cashier picks its order lines, stored under discountNo; -1 means the next coupon or voucher
    ''' in the list (TypeID 4 or 5). False when the cashier cancels.
    ''' </summary>
    Friend Function CheckManualSelectPromtoionFromPromotionDataTable(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, _
                                                                     ByVal dtPromotion As DataTable, ByVal selectIndex As Integer, ByVal discountNo As Integer, _
                                                                     ByRef isManualSelectPromotion As Integer) As Boolean
        Try
            isManualSelectPromotion = CInt(dtPromotion.Rows(selectIndex)("IsManualSelectPromotion"))
        Catch ex As Exception
            isManualSelectPromotion = 0
        End Try
        If isManualSelectPromotion <> 1 Then Return True

        If discountNo = -1 Then
            Select Case CInt(dtPromotion.Rows(selectIndex)("TypeID"))
                Case 4
                    discountNo = transDetail.TransactionDiscountDetail.CouponDetailList.Count
                Case 5
                    discountNo = transDetail.TransactionDiscountDetail.VoucherDetailList.Count
                Case Else
                    discountNo = 0
            End Select
        End If

        Dim frmSelectOrder As New frmManualSelectOrderForPromotion(clsVariable, transDetail, dtPromotion.Rows(selectIndex), discountNo)
        frmSelectOrder.ShowDialog()
        Return frmSelectOrder.ClickCancel = False
    End Function

#End Region

#Region "Remove coupon or voucher"

    ''' <summary>
    ''' Called while the coupon is still in its list: drops the senior-citizen details when no other
    ''' exempt-VAT promotion stays, and the pay-by-voucher rows of its promotion.
    ''' </summary>
    Friend Sub ProcessWhenRemoveCouponDataFromList(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal couponDetail As CouponDetail_Data)
        If couponDetail.CouponPromoExemptVAT = 1 Then
            SCDDiscountModule.CheckForClearSCDDetailFromDBWhenRemovePromotion(clsVariable, transDetail, couponDetail.PriceGroupID)
        End If
        POSDiscountMySQL.DeletePromotionInPayByVoucherFront(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, CStr(couponDetail.PriceGroupID))
    End Sub

    ''' <summary>
    ''' The voucher counterpart of ProcessWhenRemoveCouponDataFromList.
    ''' </summary>
    Friend Sub ProcessWhenRemoveVoucherDataFromList(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal voucherDetail As VoucherDetail_Data)
        If voucherDetail.VoucherPromoExemptVAT = 1 Then
            SCDDiscountModule.CheckForClearSCDDetailFromDBWhenRemovePromotion(clsVariable, transDetail, voucherDetail.PriceGroupID)
        End If
        POSDiscountMySQL.DeletePromotionInPayByVoucherFront(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, CStr(voucherDetail.PriceGroupID))
    End Sub

#End Region

    ''' <summary>
    ''' Records one switch of a skip or service-charge box in SkipCalculatePriceHistory: the kind
    ''' (historyType), the new state (skipType, 0 release and 1 skip), the sale total before and
    ''' after, and who authorised it.
    ''' </summary>
    Friend Sub SaveSkipCalculatePriceToHistoryTable(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal priceBeforeChange As Decimal, _
                                                    ByVal skipType As Integer, ByVal authorizeStaffID As Integer, ByVal reasonText As String, ByVal historyType As Integer)
        POSDiscountMySQL.InsertSkipCalculatePriceHistory(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, FrontUtil.clsUtilData.POSShopID, _
                                                         transDetail.SaleDate, historyType, skipType, priceBeforeChange, transDetail.TransactionSummary.fTotalSalePrice, _
                                                         FrontUtil.clsUtilData.POSStaffData.iStaffID, authorizeStaffID, reasonText, FrontUtil.clsUtilData.POSComputerID)
    End Sub

#Region "Web service"

    ''' <summary>
    ''' Replaces the coupons and vouchers of the transaction with the given promotions (price group
    ''' IDs of the mobile discount buttons, one entry per coupon, with its reference number) and
    ''' recalculates the discounts and the summary, without any dialog. With
    ''' isClearPromotionAfterApplied they are removed again afterwards and only the summary keeps
    ''' them. False with the reason in resultText; a request refused for an unknown promotion or for
    ''' want of numbers leaves the sale as it was.
    ''' </summary>
    Friend Function AppliedDiscountForTransactionSummaryForWebService(ByVal clsVariable As ClassGlobalVariable, ByVal promoID As Integer(), ByVal referenceNo As String(), _
                                                                      ByVal isClearPromotionAfterApplied As Boolean, ByRef transDetail As Data_TransactionDetail, _
                                                                      ByRef resultText As String) As Boolean
        Try
            Dim appliedList As List(Of AppliedCouponVoucherWebService_Data) = AppliedCouponVoucherWebService_Data.NewAppliedCouponVoucherList(promoID, referenceNo)
            Dim buttonList As List(Of DiscountButton_Data) = LoadFastDiscountIntoButtonList(clsVariable, 1, True)
            Dim calDiscountType As DiscountType = DiscountType.Coupon
            If FrontUtil.clsUtilData.CalculateDiscountPriority.Length > 0 Then calDiscountType = FrontUtil.clsUtilData.CalculateDiscountPriority(0)
            ' The numbers this sale holds ("type/number") stay its own when it asks for them again.
            Dim heldNumber As New List(Of String)
            For Each coupon As CouponDetail_Data In transDetail.TransactionDiscountDetail.CouponDetailList
                heldNumber.Add(coupon.CouponTypeID & "/" & coupon.CouponID)
            Next
            For Each voucher As VoucherDetail_Data In transDetail.TransactionDiscountDetail.VoucherDetailList
                heldNumber.Add(voucher.VoucherTypeID & "/" & voucher.VoucherID)
            Next

            ' Every entry is checked before the sale's coupons and vouchers are cleared, so that a
            ' refused request leaves them as they were; the numbers are counted for each type.
            Dim buttonOfEntry As New List(Of DiscountButton_Data)
            Dim promotionOfEntry As New List(Of DataTable)
            Dim noOfNumberOfType As New Dictionary(Of Integer, Integer)
            For Each applied As AppliedCouponVoucherWebService_Data In appliedList
                Dim button As DiscountButton_Data = Nothing
                For Each discountButton As DiscountButton_Data In buttonList
                    If discountButton.PriceGroupIDForWebService = applied.PromotionID AndAlso _
                        (discountButton.DiscountButtonType = DiscountButton_Data.DiscountType.Coupon Or discountButton.DiscountButtonType = DiscountButton_Data.DiscountType.Voucher) Then
                        button = discountButton
                        Exit For
                    End If
                Next
                Dim dtPromotion As DataTable = POSDiscountMySQL.GetPromotionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, applied.PromotionID)
                If button Is Nothing OrElse dtPromotion.Rows.Count = 0 Then
                    resultText = FrontUtil.POSLanguageFunction.GetLanguageText(10, 52, "ไม่พบรหัสโปรโมชั่นของ voucher นี้") & " (" & applied.PromotionID & ")"
                    Return False
                End If

                noOfNumberOfType(button.CouponTypeID) = If(noOfNumberOfType.ContainsKey(button.CouponTypeID), noOfNumberOfType(button.CouponTypeID), 0) + applied.NoCouponVoucher
                If GetCouponVoucherNumberForWebService(clsVariable, button.CouponTypeID, noOfNumberOfType(button.CouponTypeID), heldNumber).Count < noOfNumberOfType(button.CouponTypeID) Then
                    resultText = FrontUtil.POSLanguageFunction.GetLanguageText(10, 24, "คูปองใบนี้ไม่สามารถใช้ได้แล้ว") & " (" & button.CouponHeader & ")"
                    Return False
                End If
                buttonOfEntry.Add(button)
                promotionOfEntry.Add(dtPromotion)
            Next

            ClearCouponDiscountData(clsVariable, transDetail)
            ClearVoucherDiscountData(clsVariable, transDetail)

            For entry As Integer = 0 To appliedList.Count - 1
                Dim button As DiscountButton_Data = buttonOfEntry(entry)
                Dim numberList As List(Of Integer) = GetCouponVoucherNumberForWebService(clsVariable, button.CouponTypeID, appliedList(entry).NoCouponVoucher, heldNumber)
                For i As Integer = 0 To appliedList(entry).NoCouponVoucher - 1
                    If AddCouponVoucherForWebService(clsVariable, transDetail, button, promotionOfEntry(entry).Rows(0), numberList(i), heldNumber.Contains(button.CouponTypeID & "/" & numberList(i)), _
                                                     appliedList(entry).ReferenceNo(i), Not isClearPromotionAfterApplied, resultText) = False Then
                        Return False
                    End If
                Next
            Next

            If CalculateDiscountForNormalTransaction(clsVariable, transDetail, calDiscountType, True, resultText) = False Then Return False

            If isClearPromotionAfterApplied = True Then
                Dim appliedSummary As Data_TransactionSummary = transDetail.TransactionSummary
                ClearCouponDiscountData(clsVariable, transDetail)
                ClearVoucherDiscountData(clsVariable, transDetail)
                If CalculateDiscountForNormalTransaction(clsVariable, transDetail, calDiscountType, False, resultText) = False Then Return False
                transDetail.TransactionSummary = appliedSummary
            End If
        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' The first noOfNumber numbers of the type's ranges, in order, that are not used yet or that
    ''' this sale holds (heldNumber); fewer when the ranges have no more.
    ''' </summary>
    Private Function GetCouponVoucherNumberForWebService(ByVal clsVariable As ClassGlobalVariable, ByVal couponVoucherTypeID As Integer, ByVal noOfNumber As Integer, _
                                                         ByVal heldNumber As List(Of String)) As List(Of Integer)
        Dim result As New List(Of Integer)
        Dim usedNumber As New List(Of Integer)
        For Each rUsed As DataRow In POSDiscountMySQL.GetUsedCouponVoucherNumber(clsVariable.POSDBUtil, clsVariable.POSConn, couponVoucherTypeID).Rows
            usedNumber.Add(CInt(rUsed("VoucherID")))
        Next
        ' The ranges of every reuse kind (the limit list keeps them only for reusable types).
        Dim dtRange As DataTable = POSDiscountMySQL.GetCouponVoucherAllRange(clsVariable.POSDBUtil, clsVariable.POSConn, CStr(couponVoucherTypeID))
        For i As Integer = 0 To dtRange.Rows.Count - 1
            For number As Integer = CInt(dtRange.Rows(i)("StartNo")) To CInt(dtRange.Rows(i)("EndNo"))
                If result.Count = noOfNumber Then Exit For
                If usedNumber.Contains(number) = False OrElse heldNumber.Contains(couponVoucherTypeID & "/" & number) Then result.Add(number)
            Next
        Next
        Return result
    End Function

    ''' <summary>
    ''' Adds one coupon or voucher number of a discount button to the transaction with the given
    ''' promotion row and reference number. A number already used up is refused, unless the sale
    ''' holds it (isHeldNumber); with markUsed a number not held is marked used as a cashier's entry
    ''' would be.
    ''' </summary>
    Private Function AddCouponVoucherForWebService(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal button As DiscountButton_Data, _
                                                   ByVal rPromotion As DataRow, ByVal couponVoucherNumber As Integer, ByVal isHeldNumber As Boolean, ByVal refNo As String, ByVal markUsed As Boolean, _
                                                   ByRef resultText As String) As Boolean
        Dim isCoupon As Boolean = (button.DiscountButtonType = DiscountButton_Data.DiscountType.Coupon)
        Dim linkTypeID As Integer = If(isCoupon, 4, 5)
        Dim dtCouponVoucher As DataTable = POSDiscountMySQL.GetCouponVoucher(clsVariable.POSDBUtil, clsVariable.POSConn, button.CouponHeader, couponVoucherNumber, couponVoucherNumber, _
                                                                             FrontUtil.clsUtilData.POSComputerID, linkTypeID, transDetail.SaleDate, 0)
        If dtCouponVoucher.Rows.Count = 0 Then
            resultText = FrontUtil.POSLanguageFunction.GetLanguageText(10, 23, "ไม่พบคูปองนี้ กรุณาตรวจสอบอีกครั้งหนึ่ง") & " (" & button.CouponHeader & "/" & couponVoucherNumber & ")"
            Return False
        End If
        Dim rCouponVoucher As DataRow = dtCouponVoucher.Rows(0)
        Dim reuseCoupon As Integer = CInt(rCouponVoucher("ReuseCoupon"))
        Select Case reuseCoupon
            Case 1, 3, 5
            Case Else
                If CInt(rCouponVoucher("Used")) <> 0 AndAlso isHeldNumber = False Then
                    resultText = FrontUtil.POSLanguageFunction.GetLanguageText(10, 24, "คูปองใบนี้ไม่สามารถใช้ได้แล้ว") & " (" & button.CouponHeader & "/" & couponVoucherNumber & ")"
                    Return False
                End If
                If markUsed = True AndAlso isHeldNumber = False Then
                    POSDiscountMySQL.InsertUpdateUseStatusVoucherCoupon(clsVariable.POSDBUtil, clsVariable.POSConn, CStr(button.CouponTypeID), couponVoucherNumber, FrontUtil.clsUtilData.POSComputerID)
                End If
        End Select

        Dim isRequireMember As Integer = 0
        If Not IsDBNull(rCouponVoucher("IsRequireMember")) Then isRequireMember = CInt(rCouponVoucher("IsRequireMember"))
        Dim discountFromMinPriceToMax As Integer = 1
        If Not IsDBNull(rPromotion("DiscountFromMinPriceToMax")) Then discountFromMinPriceToMax = CInt(rPromotion("DiscountFromMinPriceToMax"))
        Dim promotionProperty As String = ""
        If Not IsDBNull(rPromotion("PromotionProperty")) Then promotionProperty = CStr(rPromotion("PromotionProperty"))
        Dim priceFromTime As Date = Date.MinValue
        If Not IsDBNull(rPromotion("PriceFromTime")) Then priceFromTime = CDate(rPromotion("PriceFromTime"))
        Dim priceToTime As Date = Date.MinValue
        If Not IsDBNull(rPromotion("PriceToTime")) Then priceToTime = CDate(rPromotion("PriceToTime"))
        Dim couponVoucherNo As String = button.CouponHeader & "/" & couponVoucherNumber
        Dim priceGroupID As Integer = CInt(rPromotion("PriceGroupID"))

        If isCoupon = True Then
            ResetDiscountAllowForRepeatCoupon(transDetail.TransactionDiscountDetail, button.CouponTypeID)
            transDetail.TransactionDiscountDetail.InsertCouponDataIntoList(transDetail.TransactionDiscountDetail.CouponDetailList, couponVoucherNumber, button.CouponTypeID, _
                                                                          FrontUtil.clsUtilData.POSComputerID, button.CouponHeader, couponVoucherNo, reuseCoupon, isRequireMember, _
                                                                          refNo, 0, 0, "", priceGroupID, CInt(rPromotion("AmountType")), CDec(rPromotion("OverPrice")), _
                                                                          0, CInt(rPromotion("AllowOtherPromo")), CInt(rPromotion("AllowOtherPromoSameLV")), _
                                                                          discountFromMinPriceToMax, 0, 0, 0, promotionProperty, priceFromTime, priceToTime)
        Else
            ResetDiscountAllowForRepeatVoucher(transDetail.TransactionDiscountDetail, button.CouponTypeID)
            transDetail.TransactionDiscountDetail.InsertNewVoucherDataIntoList(couponVoucherNumber, button.CouponTypeID, FrontUtil.clsUtilData.POSComputerID, _
                                                                              button.CouponHeader, couponVoucherNo, reuseCoupon, isRequireMember, refNo, 0, 0, "", _
                                                                              priceGroupID, CDec(rPromotion("DiscountAmount")), 0, CInt(rCouponVoucher("SoldVoucher")), _
                                                                              CDec(rPromotion("OverPrice")), CInt(rPromotion("AllowOtherPromo")), CInt(rPromotion("AllowOtherPromoSameLV")), _
                                                                              discountFromMinPriceToMax, 0, 0, 0, promotionProperty, priceFromTime, priceToTime)
        End If
        Return True
    End Function

#End Region

End Module
