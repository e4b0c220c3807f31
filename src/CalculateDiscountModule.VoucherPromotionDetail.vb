' Applies a coupon-voucher promotion to the current transaction's discount detail. The main
' function turns the entered voucher number or range into voucher rows and finds the promotion for
' that voucher type. It then runs a chain of checks: existence, expiry, membership, reuse,
' duplicates, e-voucher validity, minimum spend, eligible items, staff authorization, entered
' amount, and the VAT and manual-selection options. Every failed check shows a message or returns
' False before the final loop. That loop is where use status is written and voucher entries are
' inserted into the transaction's voucher list. The authorization helper asks for a staff approval
' and checks the approver's role against the voucher type's permission table.
Imports C1.Win.C1FlexGrid
Imports POSTypeClass
Imports POSMySQL


Partial Module CalculateDiscountModule

#Region "Retrieve Voucher Promotion Detail By Voucher Header"

    ''' <summary>
    ''' Returns True only after the voucher entries are inserted. voucherCode may be a single number
    ''' "7", a range "12-15", or one-sided "-7" or "7-". With isFromEVoucher the parsing is skipped
    ''' and eVoucherData drives validation and numbering. With isFromPromotionPackage the reuse code
    ''' is forced to 5, use status is not written, eVoucherData.VoucherNo becomes the reference
    ''' number, and the chosen PriceGroupID is passed back in eVoucherData.VoucherID.
    ''' </summary>
    Friend Function RetrieveVoucherPromotionDetailByVoucherHeader(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As POSTypeClass.Data_TransactionDetail, _
                                                                  ByVal voucherHeader As String, ByVal voucherCode As String, ByVal transOrderID As String, _
                                                                  ByVal isFromRedeemDiscount As Boolean, ByVal isFromEVoucher As Boolean, ByVal isFromPromotionPackage As Boolean, _
                                                                  ByRef eVoucherData As POSEVoucherModule.EVoucher_Data) As Boolean
        Dim manualSelectPromotion As Integer, scdExemptVAT As Integer
        Dim isNextVoucher As Boolean = False
        Dim discountAmount As Decimal
        Dim discountFromMinPriceToMax As Integer
        Dim promotionTable, voucherTable As DataTable
        Dim getVoucherMode, startVoucherNo, i, isRequireMember, reuseCoupon, j, noPrintReceiptCopy, noOfVoucher As Integer
        Dim authoReason As String
        Dim authoStaffID, selectIndex, refID, requireAuthorize As Integer
        Dim promotionProperty, referenceNo, strVoucher, voucherText As String
        Dim endVoucherNo As Integer
        Dim voucherID As Integer
        Dim frmRefNo As frmInsertProductPrice
        Dim frmPrice As frmInsertProductPrice
        Dim voucherData As POSTypeClass.VoucherDetail_Data

        If Not isFromEVoucher Then
            ' A header with no code takes the next-voucher path. The helper fills voucherHeader
            ' and voucherCode by reference, and voucherText keeps the header as typed, because it
            ' is not cleared later when isNextVoucher is set.
            If voucherHeader <> "" And voucherCode = "" Then
                voucherText = voucherHeader
                If Not RetrieveCouponVoucherPromotionDetailByNextCouponVoucher(clsVariable, transDetail, voucherHeader, 5, isFromRedeemDiscount, voucherHeader, voucherCode) Then
                    Return False
                End If
                isNextVoucher = True
            Else
                voucherText = ""
            End If

            strVoucher = Trim(voucherCode)
            If voucherHeader = "" Then
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(FrontUtil.POSLanguageFunction.GetLanguageText(10, 7, "กรุณาใส่ประเภท voucher ก่อน"), FrontUtil.POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
                Return False
            End If
            If strVoucher = "" Or strVoucher = "-" Then
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(FrontUtil.POSLanguageFunction.GetLanguageText(10, 8, "กรุณาใส่หมายเลข voucher ก่อน"), FrontUtil.POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
                Return False
            End If

            ' The position of "-" decides the range. "12-15" gives i=3, start 12, end 15. "15-12"
            ' is swapped to 12..15, with i used as the temporary. "-7" and "7-" both give 7..7.
            i = InStr(strVoucher, "-")
            If i > 0 Then
                If i = 1 Then
                    startVoucherNo = CInt(Mid(strVoucher, i + 1))
                    endVoucherNo = startVoucherNo
                ElseIf i = Len(strVoucher) Then
                    startVoucherNo = CInt(Mid(strVoucher, 1, i - 1))
                    endVoucherNo = startVoucherNo
                Else
                    startVoucherNo = CInt(Mid(strVoucher, 1, i - 1))
                    endVoucherNo = CInt(Mid(strVoucher, i + 1))
                    If startVoucherNo > endVoucherNo Then
                        i = startVoucherNo
                        startVoucherNo = endVoucherNo
                        endVoucherNo = i
                    End If
                End If
            Else
                startVoucherNo = CInt(strVoucher)
                endVoucherNo = startVoucherNo
            End If
        Else
            ' An e-voucher has no typed number, so a fixed range of 1..1 is used; its real number
            ' comes from eVoucherData further down.
            startVoucherNo = 1
            endVoucherNo = 1
        End If

        ' The mode passed to GetCouponVoucher is 5 for a promotion package, 2 for the next-voucher
        ' path and 0 otherwise.
        If isFromPromotionPackage Then
            getVoucherMode = 5
        ElseIf isNextVoucher Then
            getVoucherMode = 2
        Else
            getVoucherMode = 0
        End If

        voucherTable = POSDiscountMySQL.GetCouponVoucher(clsVariable.POSDBUtil, clsVariable.POSConn, Trim(voucherHeader), startVoucherNo, endVoucherNo, FrontUtil.clsUtilData.POSComputerID, 5, transDetail.SaleDate, getVoucherMode)

        ' Overwriting ReuseCoupon with 5 sends package vouchers through the Case 5 branch below,
        ' which skips the Used check, and 5 is also the reuseCoupon value stored in their list
        ' entries.
        If isFromPromotionPackage Then
            For i = 0 To voucherTable.Rows.Count - 1
                voucherTable.Rows(i)("ReuseCoupon") = 5
            Next
        End If

        If voucherTable.Rows.Count = 0 Then
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(FrontUtil.POSLanguageFunction.GetLanguageText(10, 9, "ไม่พบ voucher ดังกล่าว กรุณาตรวจสอบอีกครั้งหนึ่ง"), FrontUtil.POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
            Return False
        End If

        ' Expiry is read from the first row only; a null ExpireDate counts as never expiring, and
        ' e-vouchers skip this check.
        If Not isFromEVoucher AndAlso Not IsDBNull(voucherTable.Rows(0)("ExpireDate")) AndAlso voucherTable.Rows(0)("ExpireDate") < FrontUtil.clsUtilData.POSCurrentDate Then
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(FrontUtil.POSLanguageFunction.GetLanguageText(10, 10, "Voucher นี้ไม่สามารถใช้ได้เพราะหมดอายุแล้ว"), FrontUtil.POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
            Return False
        End If

        ' If IsRequireMember is missing or not numeric, membership is treated as not required; the
        ' Return False inside the Try still leaves the function normally.
        Try
            isRequireMember = CInt(voucherTable.Rows(0)("IsRequireMember"))
            If isRequireMember = 1 AndAlso transDetail.TransactionDiscountDetail.MemberDiscountID = 0 Then
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(FrontUtil.POSLanguageFunction.GetLanguageText(10, 45, "Voucher ใบนี้ใช้ได้กับสมาชิกเท่านั้น"), FrontUtil.POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
                Return False
            End If
        Catch ex As Exception
            isRequireMember = 0
        End Try

        If Not isFromEVoucher Then
            strVoucher = ""
            ' Reuse codes 1, 3 and 5 accept a row whatever its Used value. Code 4 prompts for a
            ' third-party reference number and loads eVoucherData from it. It then switches
            ' isFromEVoucher on, so the e-voucher validation and the e-voucher insert branch both
            ' apply. Any other code rejects rows whose Used is nonzero, and their IDs are
            ' collected for one message.
            For i = 0 To voucherTable.Rows.Count - 1
                Select Case voucherTable.Rows(i)("ReuseCoupon")
                    Case 1, 3
                    Case 5
                    Case 4
                        frmRefNo = New frmInsertProductPrice(clsVariable, frmInsertProductPrice.DisplayInsertFor.ForEVoucherNumber, "", 0)
                        frmRefNo.ShowDialog()
                        If frmRefNo.ReferenceNo = "" Then
                            Return False
                        End If
                        referenceNo = frmRefNo.ReferenceNo
                        POSEVoucherModule.POSEVoucherModule.RetrieveEVoucherDataFromThirdPartyCode(clsVariable.POSDBUtil, clsVariable.POSConn, 0, CStr(voucherTable.Rows(0)("VoucherHeader")), referenceNo, eVoucherData)
                        isFromEVoucher = True
                    Case Else
                        If voucherTable.Rows(i)("Used") <> 0 Then
                            strVoucher &= voucherTable.Rows(i)("VoucherID") & ", "
                        End If
                End Select
            Next
            If strVoucher <> "" Then
                ' Drops the trailing separator, for example "12, 13, " becomes "12, 13".
                strVoucher = Mid(strVoucher, 1, Len(strVoucher) - 2)
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(FrontUtil.POSLanguageFunction.GetLanguageText(10, 11, "Voucher หมายเลข") & strVoucher & FrontUtil.POSLanguageFunction.GetLanguageText(10, 12, " ไม่สามารถใช้ได้แล้ว"), FrontUtil.POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
                Return False
            End If

            strVoucher = ""
            ' Rejects vouchers already in this transaction's discount list with the same ID and
            ' type, so the same voucher cannot be applied twice.
            For j = 0 To voucherTable.Rows.Count - 1
                If transDetail.TransactionDiscountDetail.IsVoucherAlreadyExist(CInt(voucherTable.Rows(j)("VoucherID")), CInt(voucherTable.Rows(j)("VoucherTypeID"))) Then
                    strVoucher &= voucherTable.Rows(j)("VoucherID") & ", "
                End If
            Next
            If strVoucher <> "" Then
                strVoucher = Mid(strVoucher, 1, Len(strVoucher) - 2)
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(FrontUtil.POSLanguageFunction.GetLanguageText(10, 11, "Voucher หมายเลข") & strVoucher & FrontUtil.POSLanguageFunction.GetLanguageText(10, 12, " ไม่สามารถใช้ได้แล้ว"), FrontUtil.POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
                Return False
            End If
        End If

        If isFromEVoucher Then
            referenceNo = ""
            ' On failure the validator returns its error text through referenceNo. A message is
            ' shown only when that text is non-blank, and referenceNo is reset to "" before its
            ' real use further down.
            If Not POSEVoucherModule.POSEVoucherModule.ValidateEVoucherData(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail, POSEVoucherModule.POSEVoucherModule.ValidateVoucherType.Voucher, eVoucherData, referenceNo) Then
                If referenceNo <> "" Then
                    POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(referenceNo, FrontUtil.POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
                End If
                Return False
            End If
        End If

        ' Promotions are looked up by the first row's voucher type and the sale date. The selector
        ' picks a row by the transaction open time, or by submit time when that setting is on.
        promotionTable = POSDiscountMySQL.GetVoucherPromotion(clsVariable.POSDBUtil, clsVariable.POSConn, CInt(voucherTable.Rows(0)("VoucherTypeID")), transDetail.SaleDate)
        selectIndex = GetSelectPromotionIndex(promotionTable, transDetail.OpenTime, FilterPromoAmountType.IncludeAllAmountType, FrontUtil.clsUtilData.POSCalculatePromotionBaseOnSubmitDateTime)
        ' No matching promotion always returns False, but the message is shown only when the table
        ' has at most one row; with several rows it fails silently.
        If selectIndex = -1 Then
            If promotionTable.Rows.Count <= 1 Then
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(FrontUtil.POSLanguageFunction.GetLanguageText(10, 13, "ไม่พบส่วนลดที่ใช้กับ voucher ใบนี้"), FrontUtil.POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
            End If
            Return False
        End If

        ' The grand total must be strictly above OverPrice. With OverPrice 500, a total of 500 is
        ' rejected and 500.01 is accepted.
        If transDetail.TransactionSummary.fGrandTotalPrice <= promotionTable.Rows(selectIndex)("OverPrice") Then
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(FrontUtil.POSLanguageFunction.GetLanguageText(10, 14, "Voucher นี้จะสามารถใช้ได้ก็ต่อเมื่อซื้อเกิน") & " " & _
                                                                                   Format(promotionTable.Rows(selectIndex)("OverPrice"), FrontUtil.clsUtilData.StringFormat_Price) & " " & _
                                                                                   FrontUtil.POSLanguageFunction.GetLanguageText(10, 15, "บาท"), FrontUtil.POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
            Return False
        End If

        ' Requires at least one item in this transaction or order that the promotion's price group
        ' can discount.
        If Not POSDiscountMySQL.TestPromotionHasOrderDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, CInt(promotionTable.Rows(selectIndex)("PriceGroupID")), transDetail.TransactionID, transDetail.ComputerID, 5, transOrderID) Then
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(FrontUtil.POSLanguageFunction.GetLanguageText(10, 16, "ไม่มีสินค้าที่สามารถใช้ voucher ใบนี้ลดราคาได้"), FrontUtil.POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
            Return False
        End If

        authoStaffID = 0
        authoReason = ""
        ' If RequireAuthorize is missing or not numeric, no authorization is needed. Any nonzero
        ' value is passed on as the authorization type, and an exception during authorization
        ' counts as a refusal.
        Try
            requireAuthorize = CInt(voucherTable.Rows(0)("RequireAuthorize"))
        Catch ex As Exception
            requireAuthorize = 0
        End Try
        If requireAuthorize <> 0 Then
            Try
                If Not CheckAuthorizeForAppliedCouponVoucherPromotion(clsVariable, CInt(promotionTable.Rows(selectIndex)("PriceGroupID")), CInt(voucherTable.Rows(0)("VoucherTypeID")), _
                                                                      requireAuthorize, authoStaffID, authoReason) Then
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        End If

        referenceNo = ""
        refID = 0
        noOfVoucher = 1
        ' A package takes its reference from eVoucherData. Otherwise the helper may prompt and
        ' fills referenceNo, refID and noOfVoucher, and noOfVoucher keeps its value of 1 unless
        ' the helper changes it.
        If isFromPromotionPackage Then
            referenceNo = eVoucherData.VoucherNo
        ElseIf Not GetCouponVoucherReferenceNo(clsVariable, transDetail, 5, CInt(promotionTable.Rows(selectIndex)("PriceGroupID")), voucherTable, 0, referenceNo, refID, noOfVoucher) Then
            Return False
        End If

        ' A DiscountAmount of -1 means the operator types the amount; an entered price of -1 means
        ' the entry was cancelled.
        If promotionTable.Rows(selectIndex)("DiscountAmount") = -1 Then
            frmPrice = New frmInsertProductPrice(clsVariable, frmInsertProductPrice.DisplayInsertFor.ForVoucherAmount, "", 0)
            frmPrice.ShowDialog()
            If frmPrice.ProductPrice <> -1 Then
                discountAmount = frmPrice.ProductPrice
            Else
                Return False
            End If
        Else
            discountAmount = CDec(promotionTable.Rows(selectIndex)("DiscountAmount"))
        End If

        ' Both helpers fill their last argument by reference, and either can abort the whole
        ' apply.
        If Not CheckSCDExemptVATFromPromotionDataTable(clsVariable, transDetail, promotionTable, selectIndex, scdExemptVAT) Then
            Return False
        End If
        If Not CheckManualSelectPromtoionFromPromotionDataTable(clsVariable, transDetail, promotionTable, selectIndex, -1, manualSelectPromotion) Then
            Return False
        End If

        ' On the next-voucher path the header text set at the start is kept; on every other path
        ' the text is built per row below.
        If Not isNextVoucher Then voucherText = ""
        For i = 0 To voucherTable.Rows.Count - 1
            If Not isFromEVoucher Then
                If Not isFromPromotionPackage Then
                    ' Marks each typed voucher as used, except package vouchers, before its entry
                    ' is added.
                    POSDiscountMySQL.InsertUpdateUseStatusVoucherCoupon(clsVariable.POSDBUtil, clsVariable.POSConn, CStr(voucherTable.Rows(i)("VoucherTypeID")), CInt(voucherTable.Rows(i)("VoucherID")), FrontUtil.clsUtilData.POSComputerID)
                End If
                ' On the next-voucher path voucherText keeps the header text set at the start.
                If Not isNextVoucher Then
                    ' Without barcode input the text is "header/ID", for example "GV/12". With
                    ' barcode input, no front digits, no delimiter and a single row, it is the
                    ' header alone. Otherwise it is the header, then the configured delimiter,
                    ' then the ID.
                    If Not FrontUtil.clsUtilData.InputCouponVoucherReadFromBarCode Then
                        voucherText = CStr(voucherHeader & "/" & voucherTable.Rows(i)("VoucherID"))
                    ElseIf FrontUtil.clsUtilData.InputCouponVoucherFrontPartDigit = 0 And FrontUtil.clsUtilData.InputCouponVoucherDelimeter = "" And voucherTable.Rows.Count = 1 Then
                        voucherText = voucherHeader
                    Else
                        voucherText = CStr(voucherHeader & FrontUtil.clsUtilData.InputCouponVoucherDelimeter & voucherTable.Rows(i)("VoucherID"))
                    End If
                End If
                reuseCoupon = CInt(voucherTable.Rows(i)("ReuseCoupon"))
            Else
                voucherText = ""
                ' The helper returns an error text in voucherText on failure. On success the text
                ' is replaced by the e-voucher number and the reuse code is fixed at 4.
                If Not POSEVoucherModule.POSEVoucherModule.UseEVoucher_SetStatusAndInsertUseInfoForEVoucherData(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail, eVoucherData, voucherText) Then
                    POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(voucherText, FrontUtil.POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
                    Return False
                End If
                voucherText = eVoucherData.EVoucherNumber
                reuseCoupon = 4

                ' Gives the e-voucher the next free ID for its type in this transaction. With
                ' existing IDs 1 and 3 of the same type, j ends at 4. The value is written back
                ' into the row so the insert below uses it.
                j = 1
                For Each voucherData In transDetail.TransactionDiscountDetail.VoucherDetailList
                    If voucherData.VoucherTypeID = voucherTable.Rows(i)("VoucherTypeID") AndAlso j <= voucherData.VoucherID Then
                        j = voucherData.VoucherID + 1
                    End If
                Next
                voucherTable.Rows(i)("VoucherID") = j
            End If

            ' Missing columns fall back to defaults: DiscountFromMinPriceToMax becomes 1,
            ' NoPrintReceiptCopy 0 and PromotionProperty "".
            Try
                discountFromMinPriceToMax = CInt(promotionTable.Rows(selectIndex)("DiscountFromMinPriceToMax"))
            Catch ex As Exception
                discountFromMinPriceToMax = 1
            End Try
            Try
                noPrintReceiptCopy = CInt(promotionTable.Rows(selectIndex)("NoPrintReceiptCopy"))
            Catch ex As Exception
                noPrintReceiptCopy = 0
            End Try
            Try
                If IsDBNull(promotionTable.Rows(selectIndex)("PromotionProperty")) Then
                    promotionTable.Rows(selectIndex)("PromotionProperty") = ""
                End If
                promotionProperty = CStr(promotionTable.Rows(selectIndex)("PromotionProperty"))
            Catch ex As Exception
                promotionProperty = ""
            End Try

            ' Null time bounds are replaced with Date.MinValue so that the CDate conversions in
            ' the insert call succeed.
            If IsDBNull(promotionTable.Rows(selectIndex)("PriceFromTime")) Then
                promotionTable.Rows(selectIndex)("PriceFromTime") = Date.MinValue
            End If
            If IsDBNull(promotionTable.Rows(selectIndex)("PriceToTime")) Then
                promotionTable.Rows(selectIndex)("PriceToTime") = Date.MinValue
            End If

            ' Before adding another voucher of this type, the existing entries of that type have
            ' both allow-other-promotion flags set to 1. The newest entry then carries the
            ' promotion's own flags.
            ResetDiscountAllowForRepeatVoucher(transDetail.TransactionDiscountDetail, CInt(voucherTable.Rows(i)("VoucherTypeID")))

            ' One entry is inserted per voucher count, with IDs spaced 100 apart. A row with ID 7
            ' and noOfVoucher 3 produces IDs 7, 107 and 207.
            For j = 0 To noOfVoucher - 1
                voucherID = CInt(voucherTable.Rows(i)("VoucherID") + j * 100)
                transDetail.TransactionDiscountDetail.InsertNewVoucherDataIntoList(voucherID, CInt(voucherTable.Rows(i)("VoucherTypeID")), FrontUtil.clsUtilData.POSComputerID, _
                                                                                  voucherHeader, voucherText, reuseCoupon, isRequireMember, referenceNo, refID, authoStaffID, authoReason, _
                                                                                  CInt(promotionTable.Rows(selectIndex)("PriceGroupID")), discountAmount, 0, _
                                                                                  CInt(voucherTable.Rows(i)("SoldVoucher")), CDec(promotionTable.Rows(selectIndex)("OverPrice")), _
                                                                                  CInt(promotionTable.Rows(selectIndex)("AllowOtherPromo")), CInt(promotionTable.Rows(selectIndex)("AllowOtherPromoSameLV")), _
                                                                                  discountFromMinPriceToMax, noPrintReceiptCopy, scdExemptVAT, manualSelectPromotion, promotionProperty, _
                                                                                  CDate(promotionTable.Rows(selectIndex)("PriceFromTime")), CDate(promotionTable.Rows(selectIndex)("PriceToTime")))
            Next
        Next

        ' The package caller receives the applied price group through eVoucherData.VoucherID.
        If isFromPromotionPackage Then
            eVoucherData.VoucherID = CInt(promotionTable.Rows(selectIndex)("PriceGroupID"))
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns False when the approval is cancelled or refused, or when the approver's role is not
    ''' permitted for the voucher type. On success it returns the approver's staff ID and reason
    ''' text by reference.
    ''' </summary>
    Private Function CheckAuthorizeForAppliedCouponVoucherPromotion(ByVal clsVariable As ClassGlobalVariable, _
                                                                  ByVal priceGroupID As Integer, ByVal voucherTypeID As Integer, _
                                                                  ByVal authorizeType As Integer, ByRef authoStaffID As Integer, ByRef authoReason As String) As Boolean
        Dim objStaffAuthorize As New POSTypeClass.Data_POSAuthorize
        Dim isRecordAuthorize As Boolean = False

        ' Authorization type 2 turns on both record flags passed to the approval dialog; every
        ' other type leaves them off.
        If authorizeType = 2 Then isRecordAuthorize = True Else isRecordAuthorize = False
        authoReason = ""

        objStaffAuthorize = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.StaffAutorizeThisFunction(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                FrontUtil.clsUtilData.POSStaffData.iStaffID, "AuthorizeDiscountPromotion", _
                                                                                FrontUtil.POSLanguageFunction.GetLanguageText(10, 49, "ไม่อนุญาตให้ใช้ส่วนลดนี้ได้"), _
                                                                                FrontUtil.POSLanguageFunction.GetLanguageText(10, 50, "ไม่สามารถให้ใช้หรือเปลี่ยนแปลงส่วนลดนี้ได้"), _
                                                                                True, isRecordAuthorize, isRecordAuthorize, 11)

        ' An approver ID of -1 means no approval was given.
        If objStaffAuthorize.AuthorizeStaffID = -1 Then Return False

        authoStaffID = objStaffAuthorize.AuthorizeStaffID
        authoReason = objStaffAuthorize.AllReasonText


        Dim vPermissionTable As DataTable
        vPermissionTable = POSDiscountMySQL.GetVoucherStaffPermission(clsVariable.POSDBUtil, clsVariable.POSConn, voucherTypeID)

        ' An empty permission table lets any approving role through. Otherwise the approver's role
        ' ID must appear in a StaffRoleID row.
        If vPermissionTable.Rows.Count <> 0 Then
            If vPermissionTable.Select("StaffRoleID = " & objStaffAuthorize.AuthorizeStaffRoleID).Length = 0 Then
                'Not allow
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(FrontUtil.POSLanguageFunction.GetLanguageText(10, 49, "ไม่อนุญาตให้ใช้ส่วนลดนี้ได้"), FrontUtil.POSLanguageFunction.GetLanguageText(10, 50, "ไม่สามารถให้ใช้หรือเปลี่ยนแปลงส่วนลดนี้ได้"), MessageBoxIcon.Exclamation)
                Return False
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Sets AllowOtherPromo and AllowOtherPromoSameLV to 1 on every voucher entry of the given
    ''' type; entries of other types are left unchanged.
    ''' </summary>
    Friend Sub ResetDiscountAllowForRepeatVoucher(ByRef transDiscountDetail As POSTypeClass.TransactionDiscountDetail_Data, ByVal voucherTypeID As Integer)
        Dim objVoucher As VoucherDetail_Data

        For Each objVoucher In transDiscountDetail.VoucherDetailList
            If objVoucher.VoucherTypeID = voucherTypeID Then
                objVoucher.AllowOtherPromo = 1
                objVoucher.AllowOtherPromoSameLV = 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Does the same as the voucher reset for coupon entries, matching on CouponTypeID.
    ''' </summary>
    Friend Sub ResetDiscountAllowForRepeatCoupon(ByRef transDiscountDetail As POSTypeClass.TransactionDiscountDetail_Data, ByVal couponTypeID As Integer)
        Dim objCoupon As CouponDetail_Data

        For Each objCoupon In transDiscountDetail.CouponDetailList
            If objCoupon.CouponTypeID = couponTypeID Then
                objCoupon.AllowOtherPromo = 1
                objCoupon.AllowOtherPromoSameLV = 1
            End If
        Next
    End Sub


#End Region

End Module
