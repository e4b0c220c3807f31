' Turns a coupon or voucher entry into promotion detail for the current sale. Entries come from
' three sources: a header and code that were typed or scanned, an e-voucher number, or one entry
' of a member promotion package. Each entry point checks its input and, on failure, shows an
' exclamation dialog and returns False. It then confirms that clsUtilData.POSAvailableDiscountType
' allows CouponDiscount or VoucherDiscount, sets resultDiscountType to 4 or 5, and hands off to
' RetrieveCouponPromotionDetail or RetrieveVoucherPromotionDetailByVoucherHeader. A header given
' without a code is treated as a whole generated number, which
' RetrieveCouponVoucherPromotionDetailByNextCouponVoucher checks and splits into header and code
' through its ByRef arguments.
Imports System.Windows.Forms
Imports POSTypeClass
Imports POSEVoucherModule
Imports FrontUtil
Imports POSAuthorizeAndMessageModule

Partial Module CalculateDiscountModule

    ''' <summary>
    ''' Builds the transaction number for a coupon and asks GetCouponVoucher for that single code,
    ''' with couponID as both the lower and upper bound. It then passes row 0 of the result, with an
    ''' empty EVoucher_Data, to RetrieveCouponPromotionDetail. The Boolean it returns is whatever
    ''' that call returns, unless an earlier check fails.
    ''' </summary>
    Friend Function RetrieveCouponPromotionDetailByCouponHeader(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal couponHeader As String, ByVal couponCode As String, ByVal transOrderID As String, ByVal isFromRedeemDiscount As Boolean) As Boolean
        Dim isGetCouponVoucherFromCouponVoucherHeader As Boolean = False
        Dim transNumber As String
        Dim couponID As Integer

        ' A header with a blank code is read as one full generated number. transNumber keeps that
        ' full string, while couponHeader and couponCode are passed ByRef and come back holding
        ' the split header and code. A failed lookup has already shown its own dialog, so this
        ' method returns False without another message.
        If couponHeader <> "" And couponCode = "" Then
            transNumber = couponHeader
            If Not RetrieveCouponVoucherPromotionDetailByNextCouponVoucher(clsVariable, transDetail, couponHeader, 4, isFromRedeemDiscount, couponHeader, couponCode) Then
                Return False
            End If
            isGetCouponVoucherFromCouponVoucherHeader = True
        Else
            transNumber = ""
        End If

        ' Both branches above reach these checks. A blank header, or a code that is blank or not a
        ' whole number, stops here with a dialog. This includes a code left blank because the
        ' header was blank too.
        If couponHeader = "" Then
            POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(10, 17,"กรุณใส่ประเภทของคูปองก่อน"), POSLanguageFunction.GetLanguageText(10, 6,"ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
            Return False
        ElseIf Integer.TryParse(couponCode, couponID) = False Then
            POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(10, 18,"หมายเลขของคูปอง ต้องป้อนเป็นตัวเลขเท่านั้น"), POSLanguageFunction.GetLanguageText(10, 6,"ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
            Return False
        End If
        ' Integer.TryParse turns away values such as "12.5" or ones beyond Integer range, so
        ' couponID holds the code exactly as entered.
        If isGetCouponVoucherFromCouponVoucherHeader = False Then
            ' For typed input the number is header, slash, code, so header "AB" with code "12"
            ' gives "AB/12". For bar-code input the configured delimiter joins them, so "-" gives
            ' "AB-12". With zero front-part digits and no delimiter, the scanned header alone is
            ' the number.
            If clsUtilData.InputCouponVoucherReadFromBarCode = False Then
                transNumber = couponHeader & "/" & couponCode
            Else
                If clsUtilData.InputCouponVoucherFrontPartDigit = 0 And clsUtilData.InputCouponVoucherDelimeter = "" Then
                    transNumber = couponHeader
                Else
                    transNumber = couponHeader & clsUtilData.InputCouponVoucherDelimeter & couponCode
                End If
            End If
        End If

        ' Query type 2 marks a number that came out of the generated-number split, and 0 marks a
        ' header and code entered directly. How each type filters is decided inside
        ' GetCouponVoucher.
        Dim queryType As Integer
        If isGetCouponVoucherFromCouponVoucherHeader = True Then
            queryType = 2
        Else
            queryType = 0
        End If
        Dim aTbl As DataTable = POSDiscountMySQL.GetCouponVoucher(clsVariable.POSDBUtil, clsVariable.POSConn, couponHeader, couponID, couponID, transDetail.ComputerID, 4, transDetail.SaleDate, queryType)

        Dim emptyEVoucherData As New EVoucher_Data

        ' The three False flags and the empty EVoucher_Data set this path apart from two others.
        ' The e-voucher path passes True as the second flag, and the promotion package path passes
        ' True as the third.
        Return RetrieveCouponPromotionDetail(clsVariable, transDetail, aTbl, 0, transOrderID, transNumber, False, False, False, emptyEVoucherData)
    End Function

    ''' <summary>
    ''' Chooses between voucher and coupon handling by the type stored for the header. A type of 0
    ''' is rejected, 5 goes to voucher handling, and any other value goes to coupon handling.
    ''' resultDiscountType is written only once a branch passes its permission check, so on an
    ''' earlier False it keeps the caller's value.
    ''' </summary>
    Friend Function RetrieveVoucherOrCouponPromotionDetailByHeader(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal couponVoucherHeader As String, ByVal couponVoucherCode As String, ByVal transOrderID As String, ByVal isFromRedeemDiscount As Boolean, ByRef resultDiscountType As Integer) As Boolean

        Dim allHeader As String
        Dim allCode As String

        ' allHeader and allCode are used only for the checks in this method. The branches below
        ' pass the caller's original couponVoucherHeader and couponVoucherCode onward. For a
        ' header-only entry this means the next-coupon lookup and its checks run again inside the
        ' method that is called.
        If couponVoucherHeader <> "" AndAlso couponVoucherCode = "" Then
            allHeader = ""
            allCode = ""
            If RetrieveCouponVoucherPromotionDetailByNextCouponVoucher(clsVariable, transDetail, couponVoucherHeader, 4, isFromRedeemDiscount, allHeader, allCode) = False Then
                Return False
            End If
        Else
            allHeader = couponVoucherHeader
            allCode = couponVoucherCode
        End If


        If allHeader = "" Then
            POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(10, 17,"กรุณใส่ประเภทของคูปองก่อน"), POSLanguageFunction.GetLanguageText(10, 6,"ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
            Return False
        End If

        ' IsNumeric accepts more than Integer.TryParse. A code such as "12.5" passes here, but the
        ' coupon branch then rejects it inside RetrieveCouponPromotionDetailByCouponHeader.
        If IsNumeric(allCode) = False Then
            POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(10, 18,"หมายเลขของคูปอง ต้องป้อนเป็นตัวเลขเท่านั้น"), POSLanguageFunction.GetLanguageText(10, 6,"ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
            Return False
        End If

        ' The header alone decides the type, so a voucher header and a coupon header that share a
        ' code still go to different handlers.
        Dim useTypeOrHeader As Integer = POSDiscountMySQL.GetCouponVoucherTypeFromHeader(clsVariable.POSDBUtil, clsVariable.POSConn, allHeader)
        Dim foundSupportVoucherDiscountType As Boolean
        Dim res As Integer
        Select Case useTypeOrHeader
            Case 0
                allCode = POSLanguageFunction.GetLanguageText(10, 52,"ไม่พบรหัสโปรโมชั่นของ voucher นี้")
                POSFrontAuthorizeAndMessage.MessageDialog(allCode, POSLanguageFunction.GetLanguageText(10, 6,"ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
                Return False
            Case 5
                'ดูว่าระบบฝั่งหน้าเปิดให้ใช้ VoucherDiscount รึป่าว
                foundSupportVoucherDiscountType = False
                ' The loop scans the whole array without stopping early, and any VoucherDiscount
                ' entry enables vouchers. An empty array leaves the flag False, and the entry is
                ' rejected.
                For res = 0 To clsUtilData.POSAvailableDiscountType.Length - 1
                    Select Case clsUtilData.POSAvailableDiscountType(res)
                        Case DiscountType.VoucherDiscount
                            foundSupportVoucherDiscountType = True
                    End Select
                Next

                If foundSupportVoucherDiscountType = False Then
                    allCode = POSLanguageFunction.GetLanguageText(10, 9,"ไม่พบ voucher ดังกล่าว กรุณาตรวจสอบอีกครั้งหนึ่ง")
                    POSFrontAuthorizeAndMessage.MessageDialog(allCode, POSLanguageFunction.GetLanguageText(10, 6,"ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
                    Return False
                End If
                resultDiscountType = 5
                ' The voucher handler gets the unsplit header and code, with all three flags False
                ' and a new EVoucher_Data, the same flag pattern used by the coupon path above.
                Return RetrieveVoucherPromotionDetailByVoucherHeader(clsVariable, transDetail, couponVoucherHeader, couponVoucherCode, transOrderID, isFromRedeemDiscount, False, False, New EVoucher_Data)

            Case Else
                'ดูว่าระบบฝั่งหน้าเปิดให้ใช้ CouponDiscount รึป่าว
                foundSupportVoucherDiscountType = False
                ' The same scan as the voucher branch, but it looks for CouponDiscount; the
                ' variable name is reused for the coupon flag.
                For res = 0 To clsUtilData.POSAvailableDiscountType.Length - 1
                    Select Case clsUtilData.POSAvailableDiscountType(res)
                        Case DiscountType.CouponDiscount
                            foundSupportVoucherDiscountType = True
                    End Select
                Next

                If foundSupportVoucherDiscountType = False Then
                    allCode = POSLanguageFunction.GetLanguageText(10, 23,"ไม่พบคูปองนี้ กรุณาตรวจสอบอีกครั้งหนึ่ง")
                    POSFrontAuthorizeAndMessage.MessageDialog(allCode, POSLanguageFunction.GetLanguageText(10, 6,"ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
                    Return False
                End If

                resultDiscountType = 4
                ' The coupon handler repeats the blank-code split and the numeric check itself,
                ' this time with the stricter Integer.TryParse.
                Return RetrieveCouponPromotionDetailByCouponHeader(clsVariable, transDetail, couponVoucherHeader, couponVoucherCode, transOrderID, isFromRedeemDiscount)
        End Select

    End Function

    ''' <summary>
    ''' Resolves an e-voucher number through its stored record, whose PromoCode then acts as the
    ''' coupon or voucher header. The same 0 / 5 / other type branching used for typed headers
    ''' follows.
    ''' </summary>
    Friend Function RetrieveVoucherOrCouponPromotionDetailFromEVoucher(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal eVoucherNumber As String, ByVal transOrderID As String, ByRef resultDiscountType As Integer) As Boolean
        Dim foundSupportVoucherDiscountType As Boolean
        Dim res As Integer
        Dim errMsg As String = ""

        If eVoucherNumber = "" Then
            POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(10, 51,"กรุณใส่หมายเลข voucher ก่อน"), POSLanguageFunction.GetLanguageText(10, 6,"ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
            Return False
        End If

        ' A number already added to the transaction's coupon or voucher discounts returns True at
        ' once. No dialog appears and resultDiscountType is not changed, so the caller sees
        ' success while holding the discount type it passed in.
        If transDetail.TransactionDiscountDetail.IsCouponNumberInAlreadyExist(eVoucherNumber) = True Then
            Return True
        End If

        If transDetail.TransactionDiscountDetail.IsVoucherNumberAlreadyExist(eVoucherNumber) = True Then
            Return True
        End If

        Dim aEVoucher As New EVoucher_Data

        ' When the lookup fails, the dialog shows whatever message RetrieveEVoucherDataFromCode
        ' left in aEVoucher.ErrorMessage.
        If RetrieveEVoucherDataFromCode(clsVariable.POSDBUtil, clsVariable.POSConn, eVoucherNumber, aEVoucher) = False Then
            POSFrontAuthorizeAndMessage.MessageDialog(aEVoucher.ErrorMessage, POSLanguageFunction.GetLanguageText(10, 6,"ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
            Return False
        End If

        ' Only VoucherDiscountAmountForCustomer e-vouchers go on, and only when they carry a
        ' PromoCode, because the PromoCode is the header used for the type lookup below.
        If aEVoucher.EVoucherType <> EVoucher_Data.EVoucherTypeFor.VoucherDiscountAmountForCustomer Then
            errMsg = POSLanguageFunction.GetLanguageText(10, 52,"ไม่พบรหัสโปรโมชั่นของ voucher นี้")
            POSFrontAuthorizeAndMessage.MessageDialog(errMsg, POSLanguageFunction.GetLanguageText(10, 6,"ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
            Return False
        Else
            If aEVoucher.PromoCode = "" Then
                errMsg = POSLanguageFunction.GetLanguageText(10, 52,"ไม่พบรหัสโปรโมชั่นของ voucher นี้")
                POSFrontAuthorizeAndMessage.MessageDialog(errMsg, POSLanguageFunction.GetLanguageText(10, 6,"ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
                Return False
            End If
        End If

        Dim useTypeOrHeader As Integer = POSDiscountMySQL.GetCouponVoucherTypeFromHeader(clsVariable.POSDBUtil, clsVariable.POSConn, aEVoucher.PromoCode)
        Select Case useTypeOrHeader

            Case 0

                errMsg = POSLanguageFunction.GetLanguageText(10, 52,"ไม่พบรหัสโปรโมชั่นของ voucher นี้")
                POSFrontAuthorizeAndMessage.MessageDialog(errMsg, POSLanguageFunction.GetLanguageText(10, 6,"ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
                Return False

            Case 5
                'ดูว่าระบบฝั่งหน้าเปิดให้ใช้ VoucherDiscount รึป่าว
                foundSupportVoucherDiscountType = False
                For res = 0 To clsUtilData.POSAvailableDiscountType.Length - 1
                    Select Case clsUtilData.POSAvailableDiscountType(res)
                        Case DiscountType.VoucherDiscount
                            foundSupportVoucherDiscountType = True
                    End Select
                Next

                If foundSupportVoucherDiscountType = False Then
                    errMsg = POSLanguageFunction.GetLanguageText(10, 52,"ไม่พบรหัสโปรโมชั่นของ voucher นี้")
                    POSFrontAuthorizeAndMessage.MessageDialog(errMsg, POSLanguageFunction.GetLanguageText(10, 6,"ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
                    Return False
                End If
                resultDiscountType = 5

                ' The voucher handler gets the PromoCode as its header with an empty code. The
                ' second flag is True and the filled aEVoucher is passed, so the handler has the
                ' e-voucher's own data.
                Return RetrieveVoucherPromotionDetailByVoucherHeader(clsVariable, transDetail, aEVoucher.PromoCode, "", transOrderID, False, True, False, aEVoucher)

            Case Else
                'ดูว่าระบบฝั่งหน้าเปิดให้ใช้ CouponDiscount รึป่าว
                foundSupportVoucherDiscountType = False
                For res = 0 To clsUtilData.POSAvailableDiscountType.Length - 1
                    Select Case clsUtilData.POSAvailableDiscountType(res)
                        Case DiscountType.CouponDiscount
                            foundSupportVoucherDiscountType = True
                    End Select
                Next

                If foundSupportVoucherDiscountType = False Then
                    errMsg = POSLanguageFunction.GetLanguageText(10, 52,"ไม่พบรหัสโปรโมชั่นของ voucher นี้")
                    POSFrontAuthorizeAndMessage.MessageDialog(errMsg, POSLanguageFunction.GetLanguageText(10, 6,"ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
                    Return False
                End If

                resultDiscountType = 4

                ' The code range is fixed at 1 to 1 with query type 4, since an e-voucher has no
                ' code of its own. The e-voucher number, not a header and code, becomes the
                ' transaction number given to RetrieveCouponPromotionDetail.
                Dim couponData As DataTable = POSDiscountMySQL.GetCouponVoucher(clsVariable.POSDBUtil, clsVariable.POSConn, aEVoucher.PromoCode, 1, 1, transDetail.ComputerID, 4, transDetail.SaleDate, 4)
                Return RetrieveCouponPromotionDetail(clsVariable, transDetail, couponData, 0, transOrderID, aEVoucher.EVoucherNumber, False, True, False, aEVoucher)

        End Select

    End Function

    'ใช้ memberID เป็น memberID ของ LogActionMemberID ที่ใช้ add discount เข้าไปใน หน้าขาย
    Friend Function RetrieveVoucherOrCouponPromotionDetailFromMemberPromotionPackage(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal memberID As Integer, ByVal transOrderID As String, ByVal detailIndex As Integer, ByRef promoPackage As MemberPromotionPackage_Data, ByRef resultDiscountType As Integer) As Boolean

        ' Adds the discount for one entry, chosen by detailIndex, of a member's promotion package.
        ' A reference number built from package, detail, member and voucher type IDs is the key
        ' for the duplicate check. On success the package detail's PriceGroupID is updated through
        ' the ByRef promoPackage.
        Dim replacePackageDetail As MemberPromotionPackageDetail_Data
        Dim foundSupportVoucherDiscountType As Boolean
        Dim res As Integer
        Dim aEVoucher As New EVoucher_Data
        Dim aTbl As DataTable
        Dim errMsg As String

        ' An index equal to or past the list count returns False with no dialog, so the caller
        ' gets no message for this case.
        If promoPackage.PackageDetailList.Count <= detailIndex Then
            Return False
        End If

        replacePackageDetail = promoPackage.PackageDetailList(detailIndex)

        ' The reference number goes into VoucherNo, and the duplicate checks below use it. Adding
        ' the same package entry for the same member twice therefore ends with True, without a
        ' second discount.
        aEVoucher.VoucherNo = MemberPromotionPackageModule.MemberPromotionPackage_CreateReferenceNoForPromotionPackage( _
            promoPackage.PackageID, replacePackageDetail.DetailID, memberID, replacePackageDetail.VoucherTypeID _
            )

        ' Detail TypeID 4 is handled as a coupon and 5 as a voucher. Any other TypeID falls
        ' through to the final Return False with no dialog.
        Select Case replacePackageDetail.TypeID

            Case 4

                Dim couponCode As String
                Dim result As Boolean
                Dim mycouponDetailID As Integer

                ' When a matching package coupon already exists, True is returned at once.
                ' Otherwise the ID reported by the check is written into the detail's VoucherID,
                ' and the coupon query reads VoucherID as both bounds of its code range.
                If transDetail.TransactionDiscountDetail.IsPromotionPackageCouponAlreadyExist(replacePackageDetail.VoucherID, replacePackageDetail.VoucherTypeID, aEVoucher.VoucherNo, mycouponDetailID) = True Then
                    Return True
                End If

                foundSupportVoucherDiscountType = False

                For res = 0 To clsUtilData.POSAvailableDiscountType.Length - 1
                    Select Case clsUtilData.POSAvailableDiscountType(res)
                        Case DiscountType.CouponDiscount
                            foundSupportVoucherDiscountType = True
                    End Select
                Next

                If foundSupportVoucherDiscountType = False Then
                    errMsg = POSLanguageFunction.GetLanguageText(10, 52,"ไม่พบรหัสโปรโมชั่นของ voucher นี้")
                    POSFrontAuthorizeAndMessage.MessageDialog(errMsg, POSLanguageFunction.GetLanguageText(10, 6,"ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
                    Return False
                End If

                replacePackageDetail.VoucherID = mycouponDetailID
                aTbl = POSDiscountMySQL.GetCouponVoucher(clsVariable.POSDBUtil, clsVariable.POSConn, promoPackage.PackageDetailList(detailIndex).VoucherHeader, promoPackage.PackageDetailList(detailIndex).VoucherID, promoPackage.PackageDetailList(detailIndex).VoucherID, transDetail.ComputerID, 4, transDetail.SaleDate, 5)

                couponCode = promoPackage.PackageDetailList(detailIndex).VoucherHeader & "/" & promoPackage.PackageDetailList(detailIndex).VoucherID
                resultDiscountType = 4

                ' Every returned row has its ReUseCoupon value set to 5 before the table is handed
                ' on. This changes only the in-memory DataTable that RetrieveCouponPromotionDetail
                ' reads.
                For res = 0 To aTbl.Rows.Count - 1
                    aTbl.Rows(res)("ReUseCoupon") = 5
                Next

                ' The third flag is True for package entries. On success, aEVoucher.VoucherID, as
                ' it stands after the call, is copied into the detail's PriceGroupID.
                result = RetrieveCouponPromotionDetail(clsVariable, transDetail, aTbl, 0, transOrderID, couponCode, False, False, True, aEVoucher)
                If result = True Then
                    promoPackage.PackageDetailList(detailIndex).PriceGroupID = aEVoucher.VoucherID
                End If
                Return result

            Case 5

                Dim result As Boolean
                Dim myVoucherDetailID As Integer

                ' The same duplicate rule as the coupon branch. An existing package voucher
                ' returns True, and otherwise the reported ID replaces the detail's VoucherID.
                If transDetail.TransactionDiscountDetail.IsPromotionPackageVoucherAlreadyExist(promoPackage.PackageDetailList(detailIndex).VoucherID, promoPackage.PackageDetailList(detailIndex).VoucherTypeID, aEVoucher.VoucherNo, myVoucherDetailID) = True Then
                    Return True
                End If

                foundSupportVoucherDiscountType = False

                For res = 0 To clsUtilData.POSAvailableDiscountType.Length - 1
                    Select Case clsUtilData.POSAvailableDiscountType(res)
                        Case DiscountType.VoucherDiscount
                            foundSupportVoucherDiscountType = True
                    End Select
                Next

                If foundSupportVoucherDiscountType = False Then
                    errMsg = POSLanguageFunction.GetLanguageText(10, 52,"ไม่พบรหัสโปรโมชั่นของ voucher นี้")
                    POSFrontAuthorizeAndMessage.MessageDialog(errMsg, POSLanguageFunction.GetLanguageText(10, 6,"ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
                    Return False
                End If

                promoPackage.PackageDetailList(detailIndex).VoucherID = myVoucherDetailID
                resultDiscountType = 5

                ' The voucher code passed on is the text of the VoucherID that was just replaced,
                ' so a reported ID of 37 gives the code "37".
                result = RetrieveVoucherPromotionDetailByVoucherHeader( _
                    clsVariable, transDetail, _
                    promoPackage.PackageDetailList(detailIndex).VoucherHeader, CStr(promoPackage.PackageDetailList(detailIndex).VoucherID), _
                    transOrderID, False, False, True, aEVoucher)
                If result = True Then
                    promoPackage.PackageDetailList(detailIndex).PriceGroupID = aEVoucher.VoucherID
                End If
                Return result

        End Select

        ' Reached only when TypeID is neither 4 nor 5.
        Return False
    End Function

    ''' <summary>
    ''' Reports whether a number parses as a generated coupon or voucher number. It runs the same
    ''' parse step that opens RetrieveCouponVoucherPromotionDetailByNextCouponVoucher, but without
    ''' dialogs, expiry checks or database checks.
    ''' </summary>
    Friend Function IsCouponVoucherPromotionDetailByNextCouponVoucher(ByVal clsVariable As ClassGlobalVariable, ByVal couponVoucherNumber As String) As Boolean
        Dim aData As New POSCreateCouponVoucherNo.POSAutoCreateCouponVoucher.NextCouponVoucher_Data


        If POSCreateCouponVoucherNo.POSAutoCreateCouponVoucher.RetrieveNextCouponVoucherInformation(couponVoucherNumber, aData) = False Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Checks a full generated number in a fixed order: parse, expiry, earlier pay-by-voucher use,
    ''' and then, unless it comes from redeem discount, creation history and the redeem-point link.
    ''' typeID 5 picks voucher wording for the dialogs, and any other value picks coupon wording.
    ''' </summary>
    Friend Function RetrieveCouponVoucherPromotionDetailByNextCouponVoucher(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal couponVoucherNumber As String, ByVal typeID As Integer, ByVal isFromRedeemDiscount As Boolean, ByRef couponVoucherHeader As String, ByRef couponVoucherCode As String) As Boolean
        Dim aData As New POSCreateCouponVoucherNo.POSAutoCreateCouponVoucher.NextCouponVoucher_Data
        Dim aTbl As DataTable
        Dim errMsg As String

        If POSCreateCouponVoucherNo.POSAutoCreateCouponVoucher.RetrieveNextCouponVoucherInformation(couponVoucherNumber, aData) = False Then
            If typeID <> 5 Then
                errMsg = POSLanguageFunction.GetLanguageText(10, 19,"หมายเลขคูปองดังกล่าวไม่ถูกต้อง กรุณาใส่หมายเลขคูปองใหม่")
            Else
                errMsg = POSLanguageFunction.GetLanguageText(10, 20,"หมายเลข voucher ดังกล่าวไม่ถูกต้อง กรุณาใส่หมายเลขใหม่")
            End If
            POSFrontAuthorizeAndMessage.MessageDialog(errMsg, POSLanguageFunction.GetLanguageText(10, 6,"ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
            Return False
        End If

        'ดูวันหมดอายุ
        If aData.ExpireDate <> Nothing Then
            ' An unset expiry compares equal to Nothing, so the enclosing test skips it. The test
            ' here is strictly "earlier than", so a number whose expiry equals
            ' clsUtilData.POSCurrentDate is still accepted.
            If aData.ExpireDate < clsUtilData.POSCurrentDate Then
                If typeID <> 5 Then
                    errMsg = POSLanguageFunction.GetLanguageText(10, 21,"คูปองใบนี้ไม่สามารถใช้ได้เพราะหมดอายุแล้ว")
                Else
                    errMsg = POSLanguageFunction.GetLanguageText(10, 22,"voucher ใบนี้ไม่สามารถใช้ได้เพราะหมดอายุแล้ว")
                End If
                POSFrontAuthorizeAndMessage.MessageDialog(errMsg, POSLanguageFunction.GetLanguageText(10, 6,"ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
                Return False
            End If
        End If

        'ดูว่าเคยมี record การใช้ในไฟล์ Pay By Voucher หรือยัง
        aTbl = POSDiscountMySQL.GetPayByVoucherFromCouponVoucherNo(clsVariable.POSDBUtil, clsVariable.POSConn, couponVoucherNumber, transDetail.TransactionID, transDetail.ComputerID)

        ' A single matching row is enough to reject the number. The current TransactionID and
        ' ComputerID go to the query as well, and how they narrow the match is decided inside
        ' GetPayByVoucherFromCouponVoucherNo.
        If aTbl.Rows.Count <> 0 Then
            If typeID = 5 Then
                POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(10, 11,"Voucher หมายเลข") & couponVoucherNumber & POSLanguageFunction.GetLanguageText(10, 12," ไม่สามารถใช้ได้แล้ว"), POSLanguageFunction.GetLanguageText(10, 6,"ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
            Else
                POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(10, 13,"คูปองใบนี้ไม่สามารถใช้ได้แล้ว"), POSLanguageFunction.GetLanguageText(10, 6,"ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
            End If
            Return False
        End If

        'ดูว่าเป็น กรณีใช้ใน redeem point หรือป่าว
        If isFromRedeemDiscount = False Then
            'ถ้าเป็น กรณีที่ใช้กับปุ่ม discount ให้เช็ค

            'ที่มาของคูปองดังกล่าว ให้หาจากที่ได้จัดเก็บเอาไว้ตอนสร้างคูปอง
            aTbl = POSDiscountMySQL.GetHistoryOfCreateCouponVoucherFromCouponVoucherNo(clsVariable.POSDBUtil, clsVariable.POSConn, couponVoucherNumber)

            ' A number with no creation history passes this block unchecked. Only row 0 of the
            ' history is read when deciding whether the number was already used.
            If aTbl.Rows.Count > 0 Then
                'ถ้ามี แสดงว่าคูปองดังกล่าวเคยได้สร้างเอาไว้แล้ว
                'ให้ดูว่าเคยใช้หรือยัง
                If aTbl.Rows(0)("CouponVoucherAlreadyUse") <> 0 Then
                    'ใช้แล้ว

                    If typeID = 5 Then
                        POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(10, 11,"Voucher หมายเลข") & couponVoucherNumber & POSLanguageFunction.GetLanguageText(10, 12," ไม่สามารถใช้ได้แล้ว"), POSLanguageFunction.GetLanguageText(10, 6,"ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
                    Else
                        POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(10, 13,"คูปองใบนี้ไม่สามารถใช้ได้แล้ว"), POSLanguageFunction.GetLanguageText(10, 6,"ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
                    End If
                    Return False
                Else
                    'ยังไม่ใช้ ดำเนินการตามปกติ

                    'ดูว่าได้ มาจาก redeem point หรือ ป่าว

                    If clsUtilData.POSDiscountFromRedeemPoint = True Then

                        'ถ้าคูปองนี้สร้างจาก นาน redeem คูปองดังกล่าว จะถูก บันทึกไว้ใน redeempoint transaction discount 
                        'ให้ดูว่าใน redeempoint transaction discount หา transaction ที่ใช้สร้างคูปองดังกล่าว แนบเอาไว้กับ transaction ปัจจุบันรึป่าว
                        'ถ้าเคยมีการ แนบเอาไว้ แสดงว่าคูปองดังกล่าวเคยมีการ add เข้ามาเก็บไว้เอง ถ้าไม่เคยแนบ แสดงว่ายังไม่เคยเอาเข้ามา
                        aTbl = POSDiscountMySQL.GetRedeemPointTransactionDiscountForThisTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, aTbl.Rows(0)("TransactionID"), aTbl.Rows(0)("ComputerID"))

                        ' aTbl is reassigned by the call above, but its TransactionID and
                        ' ComputerID arguments were read from the history row before that
                        ' happened. No matching row means the creating redeem transaction is not
                        ' linked to this sale, and the number is refused.
                        If aTbl.Rows.Count = 0 Then
                            'ยังไม่เคย include transaction หรือคูปองนี้ เมื่อใช้ เข้าในระบบ
                            If typeID <> 5 Then
                                errMsg = POSLanguageFunction.GetLanguageText(10, 19,"หมายเลขคูปองดังกล่าวไม่ถูกต้อง กรุณาใส่หมายเลขคูปองใหม่")
                            Else
                                errMsg = POSLanguageFunction.GetLanguageText(10, 20,"หมายเลข voucher ดังกล่าวไม่ถูกต้อง กรุณาใส่หมายเลขใหม่")
                            End If
                            POSFrontAuthorizeAndMessage.MessageDialog(errMsg, POSLanguageFunction.GetLanguageText(10, 6,"ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
                            Return False
                        End If
                    End If

                End If
            End If
        Else
            'ถ้าเป็น กรณีที่ใช้กับ redeem point ปล่อยผ่าน
        End If

        ' The ByRef header and code are written only here, after every check has passed. On any
        ' False return, the callers' variables keep their earlier values.
        couponVoucherHeader = aData.CouponVoucherHeader
        couponVoucherCode = aData.CouponVoucherCode
        Return True
    End Function

End Module
