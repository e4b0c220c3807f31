' Applies coupon-based price promotions to a sale transaction. RetrieveCouponPromotionDetail takes
' one coupon row and runs it through a chain of checks: duplicates, reuse rule, expiry,
' membership, promotion selection, VAT exemption, e-voucher validation, minimum spend, eligible
' items, authorization and reference number. If every check passes, it records use and appends the
' coupon to a list in transDetail.TransactionDiscountDetail. GetCouponVoucherReferenceNo supplies
' the reference number step. CheckAndCalculateAutoCouponForPromotionPriceDetail feeds automatic
' coupon rows through the same routine in silent mode, then recalculates discounts from the
' resulting CouponPricePromotionList, so that list is the state the functions share.
Imports POSTypeClass
Imports System.Windows.Forms
Imports POSMySQL.clsMySql
Imports POSDBSQLFront.POSDiscountMySQL
Imports POSDiscount
Imports pRoMiSe2018DB
Imports FrontUtil
Imports System.Linq
Imports POSStoreFrontDataSource.POSStoreFrontData
Imports System.Data
Imports POSOrderProcessSQL.POSOrderProcessMySQL
Imports FrontCenterObjectLib
Imports POSEVoucherModule
Imports POSAuthorizeAndMessageModule
Imports pRoMiSeStaffQueue
Imports pRoMiSeUtil
Imports POSEVoucherModule.POSEVoucherModule
Imports POSLinkToOtherSystem
Imports POSBitSlot
Imports POSCreateCouponVoucherNo
Imports POSCAsianFeature
Partial Module CalculateDiscountModule

    ''' <summary>
    ''' Returns True when the coupon is added, or in silent mode (isForAddCouponPricePromotion) when
    ''' there is nothing to add. Silent mode suppresses the warning dialogs and skips member, VAT,
    ''' manual-selection, reference and authorization steps. Each failed check returns False before
    ''' any later step runs. couponNo and isFromEVoucher are ByVal, so the reuse-type 4 branch
    ''' changes them only inside this call.
    ''' </summary>
    Private Function RetrieveCouponPromotionDetail(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal dtCouponDetail As DataTable, _
                                                  ByVal indexInDataTable As Integer, ByVal transOrderID As String, ByVal couponNo As String, _
                                                  ByVal isForAddCouponPricePromotion As Boolean, ByVal isFromEVoucher As Boolean, _
                                                  ByVal isFromPromotionPackage As Boolean, ByVal eVoucherData As EVoucher_Data) As Boolean
        ' An empty lookup is an error only for a manually entered coupon; in silent mode it counts
        ' as success with nothing inserted.
        If dtCouponDetail.Rows.Count = 0 Then
            If isForAddCouponPricePromotion = False Then
                POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(10, 23, "ไม่พบคูปองนี้ กรุณาตรวจสอบอีกครั้งหนึ่ง"), POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Warning)
                Return False
            Else
                Return True
            End If
        End If

        ' A coupon already in the target list returns True without being inserted again, so
        ' repeated recalculation does not stack the same coupon.
        If isForAddCouponPricePromotion = True Then
            If transDetail.TransactionDiscountDetail.IsCouponPricePromotionAlreadyExist(dtCouponDetail.Rows(indexInDataTable)("CouponID"), dtCouponDetail.Rows(indexInDataTable)("CouponTypeID")) = True Then
                Return True
            End If
        Else
            ' E-voucher coupons skip the CouponID/CouponTypeID duplicate check; they are checked
            ' instead by PriceGroupID and by ValidateEVoucherData further down.
            If isFromEVoucher = True Then
            Else
                If transDetail.TransactionDiscountDetail.IsCouponAlreadyExist(dtCouponDetail.Rows(indexInDataTable)("CouponID"), dtCouponDetail.Rows(indexInDataTable)("CouponTypeID")) = True Then
                    Return True
                End If
            End If
        End If

        '==================================================================================================
        '==================================================================================================
        If isFromEVoucher = False Then
            ' The reuse rule decides whether the Used flag matters. Values 1, 3 and 5 pass without
            ' checking it, 4 switches to an e-voucher lookup, and any other value requires Used to
            ' be 0.
            Select Case dtCouponDetail.Rows(indexInDataTable)("ReuseCoupon")
                Case 1, 3
                    'อนุญาตให้ใช้ใน Order นี้ได้
                Case 5
                    'อนุญาตให้ใช้ใน Order นี้ได้ และสามารถเอาไปใช้ที่อื่นต่อได้๔ 
                Case 4
                    'สามารถใช้ซ้ำในออเดอร์เดียวกันได้
                    Dim insertProductPrice As frmInsertProductPrice
                    ' Reuse type 4 asks the cashier for a verification number before the coupon
                    ' can be accepted.
                    insertProductPrice = New frmInsertProductPrice(clsVariable, frmInsertProductPrice.DisplayInsertFor.ForEVoucherNumber, "", 0)
                    insertProductPrice.ShowDialog()
                    ' An empty ReferenceNo after the dialog closes is treated as a cancel.
                    If insertProductPrice.ReferenceNo = "" Then
                        insertProductPrice.Dispose()
                        Return False
                    Else
                        Dim verifyNo As String
                        verifyNo = insertProductPrice.ReferenceNo
                        insertProductPrice.Dispose()
                        ' The entered number and the row's VoucherHeader fill eVoucherData.
                        ' Setting isFromEVoucher afterwards makes the e-voucher validation and
                        ' use-recording blocks below run for this coupon. The entered number also
                        ' replaces couponNo as the stored coupon number.
                        POSEVoucherModule.POSEVoucherModule.RetrieveEVoucherDataFromThirdPartyCode(clsVariable.POSDBUtil, clsVariable.POSConn, 0, dtCouponDetail.Rows(indexInDataTable)("VoucherHeader"), verifyNo, eVoucherData)
                        isFromEVoucher = True
                        couponNo = verifyNo
                    End If

                Case Else
                    ' Used is compared as a number, so any nonzero value, not only 1, rejects the
                    ' coupon.
                    If dtCouponDetail.Rows(indexInDataTable)("Used") <> 0 Then
                        POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(10, 24, "คูปองใบนี้ไม่สามารถใช้ได้แล้ว"), POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Warning)
                        Return False
                    End If
            End Select
            '==================================================================================================
            '==================================================================================================

            'ตรวจสอบวันที่หมดอายุ
            If IsDBNull(dtCouponDetail.Rows(indexInDataTable)("ExpireDate")) = False Then
                ' The comparison is strict, so a coupon whose ExpireDate equals POSCurrentDate is
                ' still accepted. A null ExpireDate means no expiry check.
                If dtCouponDetail.Rows(indexInDataTable)("ExpireDate") < clsUtilData.POSCurrentDate Then
                    ' In silent mode an expired automatic coupon is dropped without a dialog.
                    If isForAddCouponPricePromotion = False Then
                        POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(10, 21, "คูปองใบนี้ไม่สามารถใช้ได้เพราะหมดอายุแล้ว"), POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Warning)
                    End If
                    Return False
                End If
            End If
        End If

        Dim isRequireMember As Integer
        If isForAddCouponPricePromotion = False Then
            ' Reading IsRequireMember is wrapped because the column may be missing or non-numeric.
            ' Any exception leaves the value at 0, which means no member requirement.
            Try
                isRequireMember = dtCouponDetail.Rows(indexInDataTable)("IsRequireMember")
                If isRequireMember = 1 Then
                    ' A member is recognised only through a nonzero MemberDiscountID already on
                    ' the transaction.
                    If transDetail.TransactionDiscountDetail.MemberDiscountID = 0 Then
                        POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(10, 46, "คูปองใบนี้ใช้ได้กับสมาชิกเท่านั้น"), POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Warning)
                        Return False
                    End If
                End If
            Catch ex As Exception
                isRequireMember = 0
            End Try
        Else
            isRequireMember = 0
        End If

        Dim dataTmp As DataTable
        ' Candidate promotion rows for the coupon type are loaded for the sale date.
        ' GetSelectPromotionIndex then picks one of them by the open time, or by the submit time
        ' when POSCalculatePromotionBaseOnSubmitDateTime is set.
        dataTmp = GetCouponPromotion(clsVariable.POSDBUtil, clsVariable.POSConn, dtCouponDetail.Rows(indexInDataTable)("CouponTypeID"), transDetail.SaleDate)

        Dim selectRowIndex As Integer = GetSelectPromotionIndex(dataTmp, transDetail.OpenTime, FilterPromoAmountType.IncludeAllAmountType, clsUtilData.POSCalculatePromotionBaseOnSubmitDateTime)
        ' -1 means no row fits the time. The warning is shown only when at most one candidate row
        ' exists, so with several rows that all miss the time window the coupon fails silently.
        If selectRowIndex = -1 Then
            If isForAddCouponPricePromotion = False And dataTmp.Rows.Count <= 1 Then
                POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(10, 25, "ไม่พบส่วนลดที่ใช้กับคูปองใบนี้"), POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Warning)
            End If
            Return False
        End If

        Dim exemptVat As Integer
        If isForAddCouponPricePromotion = True Then
            exemptVat = 0
        Else
            ' Fills exemptVat from the selected promotion row and can veto the coupon. Silent mode
            ' fixes exemptVat at 0 instead.
            If CheckSCDExemptVATFromPromotionDataTable(clsVariable, transDetail, dataTmp, selectRowIndex, exemptVat) = False Then
                Return False
            End If
        End If

        '==================================================================================================
        '==================================================================================================
        Dim isPriceChangeInRedeemPoint As Integer
        If isForAddCouponPricePromotion Then
            isPriceChangeInRedeemPoint = 0
        Else
            ' Fills isPriceChangeInRedeemPoint and may stop the flow; -1 is passed through
            ' unchanged as that function's argument.
            If CheckManualSelectPromtoionFromPromotionDataTable(clsVariable, transDetail, dataTmp, selectRowIndex, -1, isPriceChangeInRedeemPoint) = False Then
                Return False
            End If
        End If

        '==================================================================================================
        '==================================================================================================

        'ตรวจสอบว่าเป็น EVoucher หรือไม่
        If isFromEVoucher = True Then
            'ตรวจสอบว่าเกิดกรณี 1 หรือไม่
            If eVoucherData.FromManualEVoucher = False Then
                'ไม่ต้องตรวจสอบกรณี Manual EVoucher
                If transDetail.TransactionDiscountDetail.IsCouponPromotionInAlreadyExist(dataTmp.Rows(selectRowIndex)("PriceGroupID")) = True Then
                    ' An e-voucher that was not entered manually is refused when its PriceGroupID
                    ' is already applied, so one promotion cannot be taken twice through different
                    ' vouchers.
                    POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(10, 53, "โปรโมชั่นนี้มีการใช้แล้ว"), POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Warning)
                    Return False
                End If
            End If
            '==================================================================================================

            Dim errMessage As String = ""
            ' A False result with an empty errMessage fails without a dialog; the validator
            ' decides whether to explain.
            If ValidateEVoucherData(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail, ValidateVoucherType.ForApplyVoucher, eVoucherData, errMessage) = False Then
                If errMessage <> "" Then
                    POSFrontAuthorizeAndMessage.MessageDialog(errMessage, POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Warning)
                End If
                Return False
            End If
        End If
        '==================================================================================================

        If transDetail.TransactionSummary.fGrandTotalPrice <= dataTmp.Rows(selectRowIndex)("OverPrice") Then
            If isForAddCouponPricePromotion = False Then
                POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(10, 26, "คูปองใบนี้จะสามารถใช้ได้ก็ต่อเมื่อซื้อเกิน") & " " & Format(dataTmp.Rows(selectRowIndex)("OverPrice"), clsUtilData.StringFormat_Price) & " " & POSLanguageFunction.GetLanguageText(10, 15, "บาท"), POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Warning)
            End If
            Return False
        End If

        ' These defaults are stored with the coupon unchanged in silent mode, where authorization
        ' and reference collection are skipped.
        Dim AuthorizeID As Integer = 0
        Dim AuthorizeNo As String = ""
        Dim referenceNo As String = ""
        Dim referenceFromTELROMEXCard As Integer = 0
        Dim noReference As Integer = 1
        If isForAddCouponPricePromotion = False Then

            ' Checks that at least one item in the order can take this promotion's discount;
            ' discount type 4 is passed as in GetCouponVoucherReferenceNo below.
            If TestPromotionHasOrderDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, dataTmp.Rows(selectRowIndex)("PriceGroupID"), transDetail.TransactionID, transDetail.ComputerID, 4, transOrderID) = False Then
                POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(10, 27, "ไม่มีสินค้าที่สามารถใช้คูปองใบนี้ลดราคาได้"), POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Warning)
                Return False
            End If

            Try
                ' The Catch absorbs any exception, including one from a missing RequireAuthorize
                ' column, and the flow then continues with AuthorizeID 0 and an empty AuthorizeNo.
                If dtCouponDetail.Rows(indexInDataTable)("RequireAuthorize") <> 0 Then
                    If CheckAuthorizeForAppliedCouponVoucherPromotion(clsVariable, dataTmp.Rows(selectRowIndex)("PriceGroupID"), dtCouponDetail.Rows(indexInDataTable)("CouponTypeID"), dtCouponDetail.Rows(indexInDataTable)("RequireAuthorize"), AuthorizeID, AuthorizeNo) = False Then
                        Return False
                    End If
                End If
            Catch ex As Exception

            End Try

            '==================================================================================================
            '==================================================================================================
            If isFromPromotionPackage = False Then
                ' Coupons from a promotion package take the voucher number as their reference
                ' instead of prompting. Otherwise a cancelled or empty reference aborts here.
                If GetCouponVoucherReferenceNo(clsVariable, transDetail, 4, dataTmp.Rows(selectRowIndex)("PriceGroupID"), dtCouponDetail, indexInDataTable, referenceNo, referenceFromTELROMEXCard, noReference) = False Then
                    Return False
                End If
            Else
                referenceNo = eVoucherData.VoucherNo
            End If
            '==================================================================================================
            '==================================================================================================
            Select Case dtCouponDetail.Rows(indexInDataTable)("ReuseCoupon")
                Case 5
                    'อนุญาตให้ใช้ใน Order นี้ได้ และสามารถเอาไปใช้ที่อื่นต่อได้๔
                Case Else
                    ' Records the coupon as used, except under reuse type 5. This runs only in
                    ' manual mode and after every earlier check has passed.
                    InsertUpdateUseStatusVoucherCoupon(clsVariable.POSDBUtil, clsVariable.POSConn, dtCouponDetail.Rows(indexInDataTable)("CouponTypeID"), dtCouponDetail.Rows(indexInDataTable)("CouponID"), transDetail.ComputerID)
            End Select
            '==================================================================================================
            '==================================================================================================

            '==================================================================================================
            '==================================================================================================
            'บันทึก Use Info สำหรับ eVoucher
        Else
            ' Silent mode stores no member requirement and no reference.
            isRequireMember = 0
            referenceNo = ""
            referenceFromTELROMEXCard = 0
        End If

        '==================================================================================================
        If isFromEVoucher = True Then
            ' referenceNo is reused as an output. On failure it carries the message shown in the
            ' dialog; on success its value is what gets stored as the coupon's reference.
            referenceNo = ""
            If UseEVoucher_SetStatusAndInsertUseInfoForEVoucherData(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail, eVoucherData, referenceNo) = False Then
                POSFrontAuthorizeAndMessage.MessageDialog(referenceNo, POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Warning)
                Return False
            End If
        End If
        '==================================================================================================
        '==================================================================================================

        Dim discountFromMinPriceToMax As Integer
        Try
            ' Falls back to 1 whenever reading DiscountFromMinPriceToMax fails.
            discountFromMinPriceToMax = dataTmp.Rows(selectRowIndex)("DiscountFromMinPriceToMax")
        Catch ex As Exception
            'กรณี Lock AppVersion ต่ำๆ จะทำให้ไม่มี Column นี้ในการดึงข้อมูล
            discountFromMinPriceToMax = 1
        End Try

        Dim noPrintReceiptCopy As Integer
        Try
            ' A missing or unreadable NoPrintReceiptCopy is treated as 0.
            noPrintReceiptCopy = dataTmp.Rows(selectRowIndex)("NoPrintReceiptCopy")
        Catch ex As Exception
            noPrintReceiptCopy = 0
        End Try

        Dim promotionProperty As String
        Try
            ' The null is replaced inside the DataTable row itself, so the string conversion on
            ' the next line cannot fail on DBNull.
            If IsDBNull(dataTmp.Rows(selectRowIndex)("PromotionProperty")) Then
                dataTmp.Rows(selectRowIndex)("PromotionProperty") = ""
            End If
            promotionProperty = dataTmp.Rows(selectRowIndex)("PromotionProperty")
        Catch ex As Exception
            promotionProperty = ""
        End Try


        ' Silent mode inserts into CouponPricePromotionList and manual mode into CouponDetailList;
        ' the duplicate checks at the top look in the matching list.
        Dim lstCouponDetail As List(Of CouponDetail_Data)
        If isForAddCouponPricePromotion = True Then
            lstCouponDetail = transDetail.TransactionDiscountDetail.CouponPricePromotionList
        Else
            lstCouponDetail = transDetail.TransactionDiscountDetail.CouponDetailList
        End If

        ' Null price-time bounds become Date.MinValue in the row, so the insert below always
        ' receives Date values.
        If IsDBNull(dataTmp.Rows(selectRowIndex)("PriceFromTime")) Then
            dataTmp.Rows(selectRowIndex)("PriceFromTime") = Date.MinValue
        End If
        If IsDBNull(dataTmp.Rows(selectRowIndex)("PriceToTime")) Then
            dataTmp.Rows(selectRowIndex)("PriceToTime") = Date.MinValue
        End If

        Dim reuseCoupon As Integer
        If isFromEVoucher = True Then
            ' E-vouchers are stored with the IsAppliedEVoucher marker instead of the row's own
            ' ReuseCoupon value.
            reuseCoupon = ReuseVoucherCouponType.IsAppliedEVoucher
        Else
            reuseCoupon = dtCouponDetail.Rows(indexInDataTable)("ReuseCoupon")
        End If

        ' Allowance data for this coupon type is reset before the new entry is appended.
        ResetDiscountAllowForRepeatCoupon(transDetail.TransactionDiscountDetail, dtCouponDetail.Rows(indexInDataTable)("CouponTypeID"))
        ' Builds the list entry from the coupon row (IDs, header, number, reuse rule) and the
        ' selected promotion row (price group, amount type, minimum spend, stacking flags, time
        ' window), plus the values collected above.
        transDetail.TransactionDiscountDetail.InsertCouponDataIntoList(lstCouponDetail, dtCouponDetail.Rows(indexInDataTable)("CouponID"), _
                                                            dtCouponDetail.Rows(indexInDataTable)("CouponTypeID"), transDetail.ComputerID, _
                                                            dtCouponDetail.Rows(indexInDataTable)("CouponHeader"), couponNo, reuseCoupon, isRequireMember, _
                                                            referenceNo, referenceFromTELROMEXCard, AuthorizeID, AuthorizeNo, dataTmp.Rows(selectRowIndex)("PriceGroupID"), _
                                                            dataTmp.Rows(selectRowIndex)("AmountType"), dataTmp.Rows(selectRowIndex)("OverPrice"), _
                                                            0, dataTmp.Rows(selectRowIndex)("AllowOtherPromo"), dataTmp.Rows(selectRowIndex)("AllowOtherPromoSameLV"), _
                                                            discountFromMinPriceToMax, noPrintReceiptCopy, exemptVat, isPriceChangeInRedeemPoint, promotionProperty, _
                                                            dataTmp.Rows(selectRowIndex)("PriceFromTime"), dataTmp.Rows(selectRowIndex)("PriceToTime"))

        '==================================================================================================
        '==================================================================================================
        If isFromPromotionPackage = True Then
            ' For promotion packages the chosen PriceGroupID is written into
            ' eVoucherData.VoucherID after a successful insert.
            eVoucherData.VoucherID = dataTmp.Rows(selectRowIndex)("PriceGroupID")
        End If
        '==================================================================================================
        '==================================================================================================

        Return True
    End Function

    ''' <summary>
    ''' RequireReferenceNo selects where the reference comes from. Values 1 to 50 open an input
    ''' dialog, 90 takes it from a redeem-point link, -99 to -1 use a loyalty card and -100 a
    ''' wallet. Any other value, such as 0, returns True with an empty reference. All three ByRef
    ''' outputs are reset first, so a False return leaves them at their defaults.
    ''' </summary>
    Private Function GetCouponVoucherReferenceNo(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal discountType As Integer, _
                                                 ByVal priceGroupID As Integer, ByVal dtCouponVoucherDetail As DataTable, ByVal indexInDataTable As Integer, _
                                                 ByRef referenceNo As String, ByRef referenceFromTELROMEXCard As Integer, ByRef noReferenceFromTELROMEXCard As Integer) As Boolean
        referenceNo = ""
        referenceFromTELROMEXCard = 0
        noReferenceFromTELROMEXCard = 1

        ' Without the loyalty feature, -1 is rewritten to 1 in the caller's DataTable row, so it
        ' falls into the plain input dialog case and later reads of that row see 1.
        If dtCouponVoucherDetail.Rows(indexInDataTable)("RequireReferenceNo") = -1 And FrontUtil.clsUtilData.POSPTTProperty.HasLoyaltyFeature = False Then
            dtCouponVoucherDetail.Rows(indexInDataTable)("RequireReferenceNo") = 1
        End If

        '==================================================================================================
        '==================================================================================================
        Select Case dtCouponVoucherDetail.Rows(indexInDataTable)("RequireReferenceNo")
            Case 1 To 50
                Dim iniDigit As Integer
                ' Only values from 4 to 29 are passed to the dialog as a digit count. For example
                ' 8 gives 8, while 2 or 40 give 0 but still open the dialog.
                If dtCouponVoucherDetail.Rows(indexInDataTable)("RequireReferenceNo") > 3 And dtCouponVoucherDetail.Rows(indexInDataTable)("RequireReferenceNo") < 30 Then
                    iniDigit = dtCouponVoucherDetail.Rows(indexInDataTable)("RequireReferenceNo")
                Else
                    iniDigit = 0
                End If
                Dim insertNo As New frmInsertProductPrice(clsVariable, frmInsertProductPrice.DisplayInsertFor.ForReferenceNo, "", iniDigit)
                insertNo.ShowDialog()
                ' Closing the dialog without input aborts the coupon.
                If insertNo.ReferenceNo = "" Then
                    insertNo.Dispose()
                    Return False
                End If
                referenceNo = insertNo.ReferenceNo
                insertNo.Dispose()
            Case 90
                'BuzzeBee (ให้ตรวจสอบว่ามี Reference ที่มันมาจาก RedeemPoint หรือไม่)
                '[TemporaryRedeemPointWaitCalculateDiscount]
                If FrontUtil.clsUtilData.POSLink2OtherSystem.HasBuzzeBeeFeature = True Then
                    ' If the feature is off, this case returns True with an empty reference. If it
                    ' is on, an empty reference is a failure.
                    If FrontUtil.clsUtilData.POSLink2OtherSystem.BuzzeBee_GetReferenceFromRedeemPoint(transDetail, priceGroupID, referenceNo) = False Then
                        Return False
                    End If
                    If referenceNo = "" Then
                        Return False
                    End If
                End If
            Case -99 To -1
                'TELROMEXLoyaltyCard
                '- ให้ทำการถามหมายเลขบัตรก่อน
                '- ถ้าตรวจสอบแล้วว่ามี Reference จาก Loyalty (RequireAuthorize) แล้วก็ให้แสดง Popup ให้เลือก
                If FrontUtil.clsUtilData.POSPTTProperty.HasLoyaltyFeature = True Then

                    ' On success the call fills referenceNo and noReferenceFromTELROMEXCard, and
                    ' the source is then tagged as station.
                    If FrontUtil.clsUtilData.POSPTTProperty.TELROMEXLoyalty_GetReferenceFromLoyaltyCard(transDetail, dtCouponVoucherDetail.Rows(indexInDataTable), discountType, _
                                                                                                   dtCouponVoucherDetail.Rows(indexInDataTable)("RequireReferenceNo"), _
                                                                                                   referenceNo, noReferenceFromTELROMEXCard) = False Then
                        Return False
                    End If

                    If referenceNo = "" Then
                        Return False
                    End If
                    referenceFromTELROMEXCard = POSPTTFeature.ReferenceFromTELROMEXType.TELROMEXStation
                End If
            Case -100
                'TELROMEXLoyaltyCard (จะต้องใส่รหัสหลังบัตร Wallet)
                If FrontUtil.clsUtilData.POSPTTProperty.HasLoyaltyFeature = True Then

                    ' Same pattern as the card case, but the price group is also passed and the
                    ' source is tagged as wallet.
                    If FrontUtil.clsUtilData.POSPTTProperty.TELROMEXLoyalty_GetReferenceFromTELROMEXWallet(transDetail, priceGroupID, dtCouponVoucherDetail.Rows(indexInDataTable), _
                                                                                                 discountType, dtCouponVoucherDetail.Rows(indexInDataTable)("RequireReferenceNo"), _
                                                                                                 referenceNo) = False Then
                        Return False
                    End If

                    If referenceNo = "" Then
                        Return False
                    End If
                    referenceFromTELROMEXCard = POSPTTFeature.ReferenceFromTELROMEXType.TELROMEXWallet
                End If
        End Select
        '==================================================================================================
        '==================================================================================================

        Return True
    End Function

    ''' <summary>
    ''' Warns and returns False when no item in the order can receive the given promotion's
    ''' discount.
    ''' </summary>
    Public Function CheckOrderCanUseDiscount(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal transOrderID As String, ByVal typeID As Integer, ByVal priceGroupID As Integer) As Boolean
        If TestPromotionHasOrderDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, priceGroupID, transDetail.TransactionID, transDetail.ComputerID, typeID, transOrderID) = False Then
            POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(10, 48, "ไม่มีสินค้าที่สามารถลดราคาได้"), POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Warning)
            Return False
        End If

        Return True
    End Function

    '*** FROM CALCULATE DISCOUNT
    Friend Function CheckAndCalculateAutoCouponForPromotionPriceDetail(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal transOrderID As String, _
                                                                       ByVal recheckCoupon As Boolean, ByVal reCalculateAllDiscount As Boolean) As Boolean
        Dim mustReCalculateDiscount As Boolean

        ' Other promotions start out blocked when automatic coupon promotions are already on the
        ' transaction. The check after recalculation can lift this.
        Dim allowOtherPromo As Boolean
        If transDetail.TransactionDiscountDetail.CouponPricePromotionList.Count > 0 Then
            allowOtherPromo = False
        Else
            allowOtherPromo = True
        End If

        Dim isBonusPromotion As Boolean
        Dim multiCoupon As String = ""
        ' In by-menu mode automatic coupon promotions do not apply. Any existing ones are cleared
        ' and the coupon discount is recalculated once to remove their effect.
        If transDetail.TransactionDiscountDetail.CalculateDiscountFrom = CalculateDiscountProductBy.ByMenu Then
            If transDetail.TransactionDiscountDetail.CouponPricePromotionList.Count <> 0 Then
                transDetail.TransactionDiscountDetail.CouponPricePromotionList.Clear()
                Dim selectPromotionOrderID As String = ""
                Dim result As Boolean = CalculateCouponDiscount(clsVariable, transDetail, transOrderID, CouponCalcDiscountType.NoDiscount, True)
            End If
            Return True
        End If

        Dim dtCouponDetail As DataTable
        Dim couponNo As String
        ' With recheckCoupon False the candidate list is not reloaded; only the entries already in
        ' CouponPricePromotionList are recalculated below.
        If recheckCoupon = True Then
            ' Missing order IDs in the temporary price table are created before querying automatic
            ' coupons for this transaction.
            CheckAndCreateMissingOrderIDInOrderDetailPriceCalculateTemp(clsVariable, transDetail)
            dtCouponDetail = GetAutoAddPriceDiscountCouponDetail(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID, clsUtilData.POSCurrentDate, transDetail.TransactionID, transDetail.ComputerID)
            ' When no automatic coupon qualifies any more, previously applied ones are cleared and
            ' their discount is undone. A full recalculation at the first priority follows only
            ' when requested.
            If dtCouponDetail.Rows.Count = 0 Then
                If transDetail.TransactionDiscountDetail.CouponPricePromotionList.Count <> 0 Then
                    'loop --> Remove ออกหมด
                    transDetail.TransactionDiscountDetail.CouponPricePromotionList.Clear()
                    Dim selectPromotionOrderID As String = ""
                    Dim result As Boolean = CalculateCouponDiscount(clsVariable, transDetail, transOrderID, CouponCalcDiscountType.NoDiscount, True)
                    If reCalculateAllDiscount = True Then
                        CalculateTransactionDiscount(clsVariable, transDetail, clsUtilData.CalculateDiscountPriority(0))
                    End If
                End If
                Return True
            End If
            isBonusPromotion = False
            Dim i As Integer
            For i = 0 To dtCouponDetail.Rows.Count - 1
                ' Only rows of the CouponPricePromotion type are processed; rows of any other type
                ' are skipped.
                Select Case dtCouponDetail.Rows(i)("TypeID")
                    Case CalculateDiscountFrom.CouponPricePromotion
                        ' Automatic coupons get a synthetic number of the voucher header plus
                        ' "/1"; for a header X the number is X/1.
                        couponNo = dtCouponDetail.Rows(i)("VoucherHeader") & "/" & 1
                        ' Runs in silent mode, so a coupon already in the list still returns True
                        ' and its PriceGroupID is added to multiCoupon again.
                        If RetrieveCouponPromotionDetail(clsVariable, transDetail, dtCouponDetail, i, transOrderID, couponNo, True, False, False, New EVoucher_Data) = True Then
                            If isBonusPromotion = False Then
                                ' The flag stays True once any accepted coupon has a bonus amount
                                ' type.
                                isBonusPromotion = IsAmountTypeBonusPromotion(clsVariable, dtCouponDetail.Rows(i)("AmountType"))
                            End If
                            ' Accumulates IDs with a trailing separator, e.g. "12, 15, ".
                            multiCoupon = multiCoupon & dtCouponDetail.Rows(i)("PriceGroupID") & ", "
                        End If
                End Select
            Next
        End If
        If transDetail.TransactionDiscountDetail.CouponPricePromotionList.Count <> 0 Then
            Dim result As Boolean = CalculateCouponDiscount(clsVariable, transDetail, transOrderID, CouponCalcDiscountType.NoDiscount, True)

            If isBonusPromotion = True Then
                If multiCoupon <> "" Then
                    ' Trims the last two characters, turning "12, 15, " into "12, 15".
                    multiCoupon = Mid(multiCoupon, 1, Len(multiCoupon) - 2)
                End If

                ' Bonus promotions are calculated from the recorded temp data for the listed price
                ' groups, then the order display is refreshed.
                CheckAndCalculateBonusPromoFromRecordTempData(clsVariable, transDetail, multiCoupon)
                CheckRefreshOrderAfterCalculateDiscountNormalTransaction(clsVariable, transDetail, True)
            End If

            ' Allowances are saved only when at least one calculation priority is configured.
            If clsUtilData.CalculateDiscountPriority.Length > 0 Then
                POSDiscountMySQL.SaveAllDiscountAllowForThisDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, transOrderID, clsUtilData.CalculateDiscountPriority(0))
            End If

            Dim allowOtherPromoOther As Boolean = True
            Dim j As Integer
            For j = 0 To transDetail.TransactionDiscountDetail.CouponPricePromotionList.Count - 1
                ' Any entry whose AllowOtherPromo is not 1 keeps other promotions blocked. For
                ' example, entries with 1 and 0 leave allowOtherPromo False.
                If transDetail.TransactionDiscountDetail.CouponPricePromotionList.Item(j).AllowOtherPromo <> 1 Then
                    allowOtherPromoOther = False
                End If
            Next
            If allowOtherPromoOther = True Then
                allowOtherPromo = True
            End If

            ' The full transaction recalculation runs only when requested and when every automatic
            ' coupon allows other promotions.
            If reCalculateAllDiscount = True And allowOtherPromo = True Then
                CalculateTransactionDiscount(clsVariable, transDetail, clsUtilData.CalculateDiscountPriority(0))
            End If
        End If
        Return mustReCalculateDiscount
    End Function

End Module
