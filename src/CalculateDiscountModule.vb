' Builds a TransactionDiscountDetail_Data snapshot of every discount attached to one transaction.
' It reads the transaction's discount header row, resolves the member and staff on it together
' with their price-group promotions, and maps the header's calculation flags onto enum settings.
' It then runs a second query for coupon and voucher rows and sorts each row into a coupon list or
' the voucher data by its TypeID. Everything accumulates on the single tran_discount object, which
' is returned at the end. The order matters: an unresolved member or staff resets its price group
' to 0 before that group's promotion is looked up.
Imports Microsoft.VisualBasic.DateAndTime

Imports POSTypeClass.TransactionDiscountDetail_Data
Imports POSTypeClass.ClsPaymentDiscountDetail_Data
Imports POSTypeClass.VoucherDiscount_Data

Imports System.Math
Imports System.Collections.Generic

Partial Module CalculateDiscountModule


    Friend Const DISCOUNTALLOW_NOTALLOW As Integer = 0
    Friend Const DISCOUNTALLOW_ALLOWALL As Integer = 1
    Friend Const DISCOUNTALLOW_NOTALLOWAFTERAPPLY As Integer = 2


    Friend Const NOROW_INSERTORDERPROMOTIONDISCOUNTDETAIL As Integer = 300
    Friend Const NOROW_FORUSEORDERUPDATEDISCOUNTTABLE As Integer = 20


    ''' <summary>
    ''' transID and transComID key both database queries, while splitNo is only copied onto the
    ''' result. The result is filled in fixed stages: header, member, staff, other discount,
    ''' calculation flags, then coupons and vouchers.
    ''' </summary>
    Public Function RetrieveAllDiscountDetailForThisTransaction(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, _
                                                                ByVal transComID As Integer, ByVal splitNo As Integer) As POSTypeClass.TransactionDiscountDetail_Data

        Dim DT As DataTable
        Dim CouponDT As DataTable
        Dim tran_discount As POSTypeClass.TransactionDiscountDetail_Data
        Dim i, dt_ManualSelectPromotion As Integer
        Dim dt_ReferenceFromPTTCard, dt_VoucherID, dt_DiscountFromMinToMax, dt_IsSCDExemptVAT, dt_NoPrintReceiptCopy As Integer
        Dim dt_VoucherReuse As Integer
        Dim dt_CouponVoucherNo, dt_PromotionProperty As String
        tran_discount = New POSTypeClass.TransactionDiscountDetail_Data

        tran_discount.TransactionID = transID
        tran_discount.ComputerID = transComID
        tran_discount.SplitNo = splitNo

        ' The header query must return at least one row. Rows(0) is read without a count check, so
        ' an empty result throws IndexOutOfRangeException before anything is built.
        CouponDT = POSDiscountMySQL.GetCurrentDiscountDetailForThisTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID)

        ' A null OpenTime falls back to the current clock time, so TransactionOpenTime is never
        ' left unset.
        If Not IsDBNull(CouponDT.Rows(0).Item("OpenTime")) Then
            tran_discount.TransactionOpenTime = CouponDT.Rows(0).Item("OpenTime")
        Else
            tran_discount.TransactionOpenTime = Now
        End If

        ' Both member IDs come straight from the header. The price group is kept even when no
        ' member is set, so a price group without a member still gets its promotion loaded below.
        tran_discount.MemberDiscountID = CouponDT.Rows(0).Item("MemberDiscountID")
        tran_discount.MemberPriceGroupID = CouponDT.Rows(0).Item("MemberPriceGroupID")
        ' Name, code, receipt-copy count and promotion property start blank or zero, so a missing
        ' member or a failed read below leaves these defaults in place.
        tran_discount.MemberName = ""
        tran_discount.MemberCode = ""

        tran_discount.MemberPrintReceiptCopy = 0
        tran_discount.MemberPromotionProperty = ""

        ' Only a positive member ID is looked up. Zero or a negative ID skips the lookup and keeps
        ' the blank name and code.
        If tran_discount.MemberDiscountID > 0 Then
            DT = POSDBSQLFront.POSMemberStaff.GetMemberDetail(clsVariable.POSDBUtil, clsVariable.POSConn, tran_discount.MemberDiscountID)
            If DT.Rows.Count > 0 Then
                tran_discount.MemberName = DT.Rows(0).Item("MemberFirstName") & "  " & DT.Rows(0).Item("MemberLastName")
                tran_discount.MemberCode = DT.Rows(0).Item("MemberCode")
            Else

                ' An unknown member clears both IDs. MemberPriceGroupID then becomes 0, so the
                ' promotion block below is skipped.
                tran_discount.MemberDiscountID = 0
                tran_discount.MemberPriceGroupID = 0
            End If

        End If

        ' The test is <> 0, not > 0, so any nonzero group ID is looked up. If the promotion no
        ' longer exists, the ID is reset to 0 and the other member promotion fields keep their
        ' defaults.
        If tran_discount.MemberPriceGroupID <> 0 Then
            DT = POSDiscountMySQL.GetPromotionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, tran_discount.MemberPriceGroupID)
            If DT.Rows.Count = 0 Then
                tran_discount.MemberPriceGroupID = 0
            Else
                tran_discount.MemberOverPrice = DT.Rows(0).Item("OverPrice")
                tran_discount.MemberDiscountAmountType = DT.Rows(0).Item("AmountType")
                tran_discount.MemberAllowOtherPromo = DT.Rows(0).Item("AllowOtherPromo")
                ' If the column is missing or its value can't be converted, the catch forces 1
                ' rather than leaving the default.
                Try
                    tran_discount.MemberDiscountFromMinPriceToMax = DT.Rows(0).Item("DiscountFromMinPriceToMax")
                Catch ex As Exception
                    tran_discount.MemberDiscountFromMinPriceToMax = 1
                End Try

                ' A failed read here is swallowed, so MemberPrintReceiptCopy keeps the 0 set
                ' earlier.
                Try
                    tran_discount.MemberPrintReceiptCopy = DT.Rows(0).Item("NoPrintReceiptCopy")
                Catch ex As Exception

                End Try

                ' A null PromotionProperty is replaced with an empty string in the row itself
                ' before the read. This stops the assignment from throwing on DBNull.
                Try
                    If IsDBNull(DT.Rows(0).Item("PromotionProperty")) Then
                        DT.Rows(0).Item("PromotionProperty") = ""
                    End If

                    tran_discount.MemberPromotionProperty = DT.Rows(0).Item("PromotionProperty")
                Catch ex As Exception

                End Try

                ' IsSCDExemptVAT and IsManualSelectPromotion are optional columns. When a column
                ' is absent, the field is set to 0 instead of throwing.
                If DT.Columns.Contains("IsSCDExemptVAT") Then
                    tran_discount.MemberPromoExemptVAT = DT.Rows(0).Item("IsSCDExemptVAT")
                Else
                    tran_discount.MemberPromoExemptVAT = 0
                End If
                If DT.Columns.Contains("IsManualSelectPromotion") Then
                    tran_discount.MemberManualSelectPromotion = DT.Rows(0).Item("IsManualSelectPromotion")
                Else
                    tran_discount.MemberManualSelectPromotion = 0
                End If

                ' Null time bounds are written back into the row as Date.MinValue, so both time
                ' fields always receive a Date.
                If IsDBNull(DT.Rows(0).Item("PriceFromTime")) Then
                    DT.Rows(0).Item("PriceFromTime") = Date.MinValue
                End If
                If IsDBNull(DT.Rows(0).Item("PriceToTime")) Then
                    DT.Rows(0).Item("PriceToTime") = Date.MinValue
                End If

                tran_discount.MemberPriceFromTime = DT.Rows(0).Item("PriceFromTime")
                tran_discount.MemberPriceToTime = DT.Rows(0).Item("PriceToTime")
            End If
        End If

        ' The staff section repeats the member steps in the same order with the staff columns and
        ' StaffDiscountID. An unknown staff ID also clears StaffPriceGroupID before its promotion
        ' lookup.
        tran_discount.StaffDiscountID = CouponDT.Rows(0).Item("StaffDiscountID")
        tran_discount.StaffPriceGroupID = CouponDT.Rows(0).Item("StaffPriceGroupID")
        tran_discount.StaffName = ""
        tran_discount.StaffCode = ""

        tran_discount.StaffPrintReceiptCopy = 0
        tran_discount.StaffPromotionProperty = ""

        If tran_discount.StaffDiscountID > 0 Then
            DT = POSDBSQLFront.POSMemberStaff.GetStaffDetail(clsVariable.POSDBUtil, clsVariable.POSConn, tran_discount.StaffDiscountID)
            If DT.Rows.Count > 0 Then
                tran_discount.StaffName = DT.Rows(0).Item("StaffFirstName") & "  " & DT.Rows(0).Item("StaffLastName")
                tran_discount.StaffCode = DT.Rows(0).Item("StaffCode")
            Else
                tran_discount.StaffDiscountID = 0
                tran_discount.StaffPriceGroupID = 0
            End If

        End If

        ' As with the member group, any nonzero staff group is looked up. A group that no longer
        ' exists is reset to 0.
        If tran_discount.StaffPriceGroupID <> 0 Then

            DT = POSDiscountMySQL.GetPromotionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, tran_discount.StaffPriceGroupID)
            If DT.Rows.Count = 0 Then
                tran_discount.StaffPriceGroupID = 0
            Else
                tran_discount.StaffOverPrice = DT.Rows(0).Item("OverPrice")
                tran_discount.StaffDiscountAmountType = DT.Rows(0).Item("AmountType")
                tran_discount.StaffAllowOtherPromo = DT.Rows(0).Item("AllowOtherPromo")

                Try
                    ' The same fallback of 1 applies as for the member, for a missing column or a
                    ' value that can't be converted.
                    tran_discount.StaffDiscountFromMinPriceToMax = DT.Rows(0).Item("DiscountFromMinPriceToMax")
                Catch ex As Exception
                    tran_discount.StaffDiscountFromMinPriceToMax = 1
                End Try

                Try
                    tran_discount.StaffPrintReceiptCopy = DT.Rows(0).Item("NoPrintReceiptCopy")
                Catch ex As Exception

                End Try

                ' PromotionProperty is normalized the same way as for the member: a null becomes
                ' an empty string in the row, and a failed read keeps the empty string set
                ' earlier.
                Try
                    If IsDBNull(DT.Rows(0).Item("PromotionProperty")) Then
                        DT.Rows(0).Item("PromotionProperty") = ""
                    End If
                    tran_discount.StaffPromotionProperty = DT.Rows(0).Item("PromotionProperty")
                Catch ex As Exception

                End Try

                If DT.Columns.Contains("IsSCDExemptVAT") Then
                    tran_discount.StaffPromoExemptVAT = DT.Rows(0).Item("IsSCDExemptVAT")
                Else
                    tran_discount.StaffPromoExemptVAT = 0
                End If
                If DT.Columns.Contains("IsManualSelectPromotion") Then
                    tran_discount.StaffManualSelectPromotion = DT.Rows(0).Item("IsManualSelectPromotion")
                Else
                    tran_discount.StaffManualSelectPromotion = 0
                End If

                ' Null staff time bounds also become Date.MinValue before they are assigned.
                If IsDBNull(DT.Rows(0).Item("PriceFromTime")) Then
                    DT.Rows(0).Item("PriceFromTime") = Date.MinValue
                End If
                If IsDBNull(DT.Rows(0).Item("PriceToTime")) Then
                    DT.Rows(0).Item("PriceToTime") = Date.MinValue
                End If

                tran_discount.StaffPriceFromTime = DT.Rows(0).Item("PriceFromTime")
                tran_discount.StaffPriceToTime = DT.Rows(0).Item("PriceToTime")
            End If
        End If

        ' A nonzero amount discount skips the per-product query and sets HasEachProductDiscount to
        ' False. The database is only asked about per-product discounts when the amount is exactly
        ' 0.
        tran_discount.OtherAmountDiscount = CouponDT.Rows(0).Item("OtherAmountDiscount")
        tran_discount.OtherPercentDiscount = CouponDT.Rows(0).Item("OtherPercentDiscount")
        If tran_discount.OtherAmountDiscount <> 0 Then
            tran_discount.HasEachProductDiscount = False
        Else
            tran_discount.HasEachProductDiscount = POSDiscountMySQL.HasEachProductDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID)
        End If

        ' Precedence is amount, then percent, then per-product, with Amount as the fallback. For
        ' example, amount 0 and percent 10 gives Percent even if per-product discounts exist.
        ' Amount 50 gives Amount. Amount -5 with percent 0 also gives Amount, through the final
        ' Else.
        If tran_discount.OtherAmountDiscount > 0 Then
            tran_discount.OtherDiscountType = POSTypeClass.OtherDiscountType.Amount
        ElseIf tran_discount.OtherPercentDiscount > 0 Then
            tran_discount.OtherDiscountType = POSTypeClass.OtherDiscountType.Percent
        ElseIf tran_discount.HasEachProductDiscount Then
            tran_discount.OtherDiscountType = POSTypeClass.OtherDiscountType.Product
        Else
            tran_discount.OtherDiscountType = POSTypeClass.OtherDiscountType.Amount
        End If


        ' 0 selects MainPrice and 2 selects BeforeVAT. Any other value, including 1, selects
        ' AfterVAT.
        Select Case CouponDT.Rows(0).Item("CalculateProductFromMainPrice")
            Case 0
                tran_discount.CalculateDiscountFrom = POSTypeClass.CalculateDiscountProductBy.MainPrice
            Case 2
                tran_discount.CalculateDiscountFrom = POSTypeClass.CalculateDiscountProductBy.BeforeVAT
            Case Else
                tran_discount.CalculateDiscountFrom = POSTypeClass.CalculateDiscountProductBy.AfterVAT
        End Select

        ' The flag sets two booleans (service charge, skip exclude VAT): 1 gives (True, False), 2
        ' gives (True, True), 3 gives (False, True), and 0 gives (False, False). Any other value
        ' falls back to (True, False), the same as 1.
        Select Case CouponDT.Rows(0).Item("IsCalculateServiceCharge")
            Case 1
                tran_discount.IsCalculateServiceCharge = True
                tran_discount.IsSkipCalculateExcludeVAT = False
            Case 2
                tran_discount.IsCalculateServiceCharge = True
                tran_discount.IsSkipCalculateExcludeVAT = True
            Case 3
                tran_discount.IsCalculateServiceCharge = False
                tran_discount.IsSkipCalculateExcludeVAT = True
            Case 0
                tran_discount.IsCalculateServiceCharge = False
                tran_discount.IsSkipCalculateExcludeVAT = False
            Case Else
                tran_discount.IsCalculateServiceCharge = True
                tran_discount.IsSkipCalculateExcludeVAT = False
        End Select

        ' CouponDT is reused for the coupon and voucher query. The header row is not needed after
        ' this point, and every column read below refers to this second result.
        CouponDT = POSDiscountMySQL.GetCouponVoucherDiscountFromTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID)
        ' The table passes through SetFieldForPayByVoucherDataTable before any row is read, so the
        ' loop sees the table in the state that call leaves it.
        SetFieldForPayByVoucherDataTable(CouponDT)

        ' Voucher data and both coupon lists are emptied first, so the loop alone decides their
        ' contents.
        tran_discount.ClearVoucherDiscountData()
        tran_discount.CouponDetailList.Clear()
        tran_discount.CouponPricePromotionList.Clear()

        ' One pass per coupon or voucher row. With no rows, the lists stay empty and the voucher
        ' totals keep the values present after ClearVoucherDiscountData.
        For i = 0 To CouponDT.Rows.Count - 1
            Try
                ' Each per-row read uses a Try or a column check with a default, so a missing
                ' column or an unconvertible value gives a fallback instead of stopping the loop.
                ' Min-to-max defaults to 1, and reuse and receipt copies default to 0.
                dt_DiscountFromMinToMax = CouponDT.Rows(i).Item("DiscountFromMinPriceToMax")
            Catch ex As Exception
                dt_DiscountFromMinToMax = 1
            End Try

            Try
                If IsDBNull(CouponDT.Rows(i).Item("CouponVoucherNo")) Then
                    CouponDT.Rows(i).Item("CouponVoucherNo") = ""
                End If
                dt_CouponVoucherNo = CouponDT.Rows(i).Item("CouponVoucherNo")
            Catch ex As Exception
                dt_CouponVoucherNo = ""
            End Try

            Try
                ' dt_VoucherReuse is passed to every insert call. For rows handled in the Case 4
                ' branch, it also decides which list receives the row.
                dt_VoucherReuse = CouponDT.Rows(i).Item("ReuseCoupon")
            Catch ex As Exception
                dt_VoucherReuse = 0
            End Try

            Try
                dt_NoPrintReceiptCopy = CouponDT.Rows(i).Item("NoPrintReceiptCopy")
            Catch ex As Exception
                dt_NoPrintReceiptCopy = 0
            End Try
            If CouponDT.Columns.Contains("IsSCDExemptVAT") Then
                dt_IsSCDExemptVAT = CouponDT.Rows(i).Item("IsSCDExemptVAT")
            Else
                dt_IsSCDExemptVAT = 0
            End If
            If CouponDT.Columns.Contains("IsManualSelectPromotion") Then
                dt_ManualSelectPromotion = CouponDT.Rows(i).Item("IsManualSelectPromotion")
            Else
                dt_ManualSelectPromotion = 0
            End If


            ' Null text fields are replaced with empty strings in the row itself, because they are
            ' passed straight from the row to the insert calls.
            If IsDBNull(CouponDT.Rows(i).Item("ReferenceNo")) Then
                CouponDT.Rows(i).Item("ReferenceNo") = ""
            End If

            If CouponDT.Columns.Contains("ReferenceFromPTTCard") Then
                dt_ReferenceFromPTTCard = CouponDT.Rows(i).Item("ReferenceFromPTTCard")
            Else
                dt_ReferenceFromPTTCard = 0
            End If

            Try
                If IsDBNull(CouponDT.Rows(i).Item("PromotionProperty")) Then
                    CouponDT.Rows(i).Item("PromotionProperty") = ""
                End If

                dt_PromotionProperty = CouponDT.Rows(i).Item("PromotionProperty")
            Catch ex As Exception
                dt_PromotionProperty = ""
            End Try

            Try
                ' dt_VoucherID holds the IsRequireMember column, or 0 when it can't be read. All
                ' three branches pass it in the same argument position, right after the reuse
                ' value.
                dt_VoucherID = CouponDT.Rows(i).Item("IsRequireMember")
            Catch ex As Exception
                dt_VoucherID = 0
            End Try

            If IsDBNull(CouponDT.Rows(i).Item("AuthorizeReason")) Then
                CouponDT.Rows(i).Item("AuthorizeReason") = ""
            End If

            ' Null time bounds become Date.MinValue so the insert calls always receive Dates.
            If IsDBNull(CouponDT.Rows(i).Item("PriceFromTime")) Then
                CouponDT.Rows(i).Item("PriceFromTime") = Date.MinValue
            End If
            If IsDBNull(CouponDT.Rows(i).Item("PriceToTime")) Then
                CouponDT.Rows(i).Item("PriceToTime") = Date.MinValue
            End If

            ' Only TypeID 2, 4 and 5 are handled. There is no Case Else, so rows with any other
            ' TypeID are ignored.
            Select Case CouponDT.Rows(i).Item("TypeID")
                Case 2
                    ' Each branch calls its reset helper with the row's VoucherTypeID before
                    ' inserting the row.
                    ResetDiscountAllowForRepeatCoupon(tran_discount, CouponDT.Rows(i).Item("VoucherTypeID"))
                    ' Rows handled in the Case 2 branch always go to CouponPricePromotionList.
                    ' This branch passes 0 for both the exempt-VAT and manual-select arguments
                    ' instead of the values read from the row.
                    tran_discount.InsertCouponDataIntoList(tran_discount.CouponPricePromotionList, _
                        CouponDT.Rows(i).Item("VoucherID"), CouponDT.Rows(i).Item("VoucherTypeID"), CouponDT.Rows(i).Item("VoucherComputerID"), _
                        CouponDT.Rows(i).Item("VoucherHeader"), dt_CouponVoucherNo, dt_VoucherReuse, dt_VoucherID, _
                        CouponDT.Rows(i).Item("ReferenceNo"), dt_ReferenceFromPTTCard, _
                        CouponDT.Rows(i).Item("AuthorizeStaffID"), CouponDT.Rows(i).Item("AuthorizeReason"), _
                        CouponDT.Rows(i).Item("PriceGroupID"), CouponDT.Rows(i).Item("AmountType"), _
                        CouponDT.Rows(i).Item("OverPrice"), CouponDT.Rows(i).Item("UsedAmount"), _
                        CouponDT.Rows(i).Item("AllowOtherPromo"), CouponDT.Rows(i).Item("AllowOtherPromoSameLV"), _
                        dt_DiscountFromMinToMax, dt_NoPrintReceiptCopy, 0, 0, dt_PromotionProperty, CouponDT.Rows(i).Item("PriceFromTime"), CouponDT.Rows(i).Item("PriceToTime"))
                Case 4
                    Dim ls As List(Of POSTypeClass.CouponDetail_Data)
                    ' A row handled in the Case 4 branch goes to CouponPricePromotionList only
                    ' when its reuse value equals
                    ' ReuseButCannotUseWithCouponOrVoucherAtAllInThisBill. Any other reuse value,
                    ' including the 0 default, sends it to CouponDetailList.
                    Select Case dt_VoucherReuse
                        Case E_POS_PromotionCode_ReuseCoupon.ReuseButCannotUseWithCouponOrVoucherAtAllInThisBill
                            ls = tran_discount.CouponPricePromotionList
                        Case Else
                            ls = tran_discount.CouponDetailList
                    End Select
                    ResetDiscountAllowForRepeatCoupon(tran_discount, CouponDT.Rows(i).Item("VoucherTypeID"))
                    tran_discount.InsertCouponDataIntoList(ls, _
                        CouponDT.Rows(i).Item("VoucherID"), CouponDT.Rows(i).Item("VoucherTypeID"), CouponDT.Rows(i).Item("VoucherComputerID"), _
                        CouponDT.Rows(i).Item("VoucherHeader"), dt_CouponVoucherNo, dt_VoucherReuse, dt_VoucherID, _
                        CouponDT.Rows(i).Item("ReferenceNo"), dt_ReferenceFromPTTCard, _
                        CouponDT.Rows(i).Item("AuthorizeStaffID"), CouponDT.Rows(i).Item("AuthorizeReason"), _
                        CouponDT.Rows(i).Item("PriceGroupID"), CouponDT.Rows(i).Item("AmountType"), _
                        CouponDT.Rows(i).Item("OverPrice"), CouponDT.Rows(i).Item("UsedAmount"), _
                        CouponDT.Rows(i).Item("AllowOtherPromo"), CouponDT.Rows(i).Item("AllowOtherPromoSameLV"), _
                        dt_DiscountFromMinToMax, dt_NoPrintReceiptCopy, dt_IsSCDExemptVAT, dt_ManualSelectPromotion, dt_PromotionProperty, CouponDT.Rows(i).Item("PriceFromTime"), CouponDT.Rows(i).Item("PriceToTime"))

                Case 5


                    ResetDiscountAllowForRepeatVoucher(tran_discount, CouponDT.Rows(i).Item("VoucherTypeID"))
                    ' Rows handled in the Case 5 branch use the voucher insert, which also takes
                    ' OriginalAmount and IsSale and has no AmountType argument.
                    tran_discount.InsertNewVoucherDataIntoList(CouponDT.Rows(i).Item("VoucherID"), CouponDT.Rows(i).Item("VoucherTypeID"), CouponDT.Rows(i).Item("VoucherComputerID"), _
                                    CouponDT.Rows(i).Item("VoucherHeader"), dt_CouponVoucherNo, dt_VoucherReuse, dt_VoucherID, _
                                    CouponDT.Rows(i).Item("ReferenceNo"), dt_ReferenceFromPTTCard, _
                                    CouponDT.Rows(i).Item("AuthorizeStaffID"), CouponDT.Rows(i).Item("AuthorizeReason"), _
                                    CouponDT.Rows(i).Item("PriceGroupID"), _
                                    CouponDT.Rows(i).Item("OriginalAmount"), _
                                    CouponDT.Rows(i).Item("UsedAmount"), CouponDT.Rows(i).Item("IsSale"), CouponDT.Rows(i).Item("OverPrice"), _
                                    CouponDT.Rows(i).Item("AllowOtherPromo"), CouponDT.Rows(i).Item("AllowOtherPromoSameLV"), _
                                    dt_DiscountFromMinToMax, dt_NoPrintReceiptCopy, dt_IsSCDExemptVAT, dt_ManualSelectPromotion, dt_PromotionProperty, CouponDT.Rows(i).Item("PriceFromTime"), CouponDT.Rows(i).Item("PriceToTime"))

                    ' The totals add up across the voucher rows. For example, rows with original
                    ' amounts 100 and 50 and used amounts 100 and 20 add 150 to VoucherTotalAmount
                    ' and 120 to VoucherTotalUseAmount.
                    tran_discount.VoucherTotalAmount = tran_discount.VoucherTotalAmount + CouponDT.Rows(i).Item("OriginalAmount")
                    tran_discount.VoucherTotalUseAmount = tran_discount.VoucherTotalUseAmount + CouponDT.Rows(i).Item("UsedAmount")
            End Select
        Next

        ' The caller receives the fully built object.
        Return tran_discount
    End Function

End Module
