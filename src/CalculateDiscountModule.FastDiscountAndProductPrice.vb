' Builds the fast-discount button list from database rows, keeping only rows whose discount type
' the POS allows and whose sale modes match. It reshapes that list for mobile POS as coupon and
' voucher buttons, adding how many numbers each type allows and what a given transaction has
' already applied. It also works out a newly added product's retail, minimum and sale price and
' its price promotions. LoadFastDiscountButtonListWithAppliedPromotionForMobileMPOS calls
' LoadFastDiscountIntoButtonList and then ListMaxNumberOfCouponVoucher.
' CalculateProductPriceAndPromotionWhenAddNewProduct must set RetailPrice and MinimumPrice before
' RetrievePricePromotion fills the rest of the same ProductPriceAndPromotion_Data. All of them
' read through clsVariable's connection and the clsUtilData settings.
Imports POSLinkToOtherSystem.DataStructureForWebservice
Imports POSTypeClass
Imports POSMySQL
Imports pRoMiSeUtil
Imports FrontUtil
Imports POSEVoucherModule
#If OUTBOUND = "outbound" Then
#Else
Imports POSDBSQLFront.POSDiscountSQL
Imports POSDBSQLFront
Imports POSOrderProcessSQL.POSDiscountSQL_Front
Imports POSCreateCouponVoucherNo
Imports POSPrintJobOrder
Imports POSManagePTTFeature
Imports POSLinkToOtherSystem
#End If

Partial Module CalculateDiscountModule
    ''' <summary>
    ''' Reads the fast-discount rows for the current shop, computer and date and keeps a row only if
    ''' two checks pass: its Type matches an available discount type, and its SaleModeAvailable list
    ''' allows forSaleMode. Each kept row becomes one DiscountButton_Data, in row order. Types are 1
    ''' percent, 2 amount, 3 member, 4 staff, 5 coupon and 6 voucher. No rows gives an empty list.
    ''' </summary>
    Public Function LoadFastDiscountIntoButtonList(ByVal clsVariable As ClassGlobalVariable, ByVal forSaleMode As Integer, ByVal isForWebService As Boolean) As List(Of DiscountButton_Data)

        ''----------------สำหรับ Load รายการส่วนลดใส่เข้าใน ปุ่มกดส่วนลดเร็ว--------------------

        Dim discountButtonList As New List(Of DiscountButton_Data)
        Dim discountBut As DiscountButton_Data
        ' Reused for both checks: first set by the type match, then reset to False so that a
        ' non-empty sale mode list must also match.
        Dim passDiscountType As Boolean

        Dim dt As DataTable = POSDiscountMySQL.GetFastDiscountButtonOrListPromotion(clsVariable.POSDBUtil, clsVariable.POSConn, POSShopID, POSComputerID, POSCurrentDate, False, isForWebService)
        For w As Integer = 0 To dt.Rows.Count - 1
            passDiscountType = False
            ' Exit For leaves this loop at the first available type that accepts the row. ADisc
            ' accepts both 3 and 4, while MDisc and SDisc accept only one of them.
            For k As Integer = 0 To clsUtilData.POSAvailableDiscountType.Length - 1
                Select Case clsUtilData.POSAvailableDiscountType(k)
                    Case DiscountType.ADisc
                        Select Case dt.Rows(w)("Type")
                            Case 3, 4
                                passDiscountType = True
                                Exit For
                        End Select
                    Case DiscountType.MDisc
                        Select Case dt.Rows(w)("Type")
                            Case 3
                                passDiscountType = True
                                Exit For
                        End Select
                    Case DiscountType.SDisc
                        Select Case dt.Rows(w)("Type")
                            Case 4
                                passDiscountType = True
                                Exit For
                        End Select
                    Case DiscountType.CouponDisc
                        Select Case dt.Rows(w)("Type")
                            Case 5
                                passDiscountType = True
                                Exit For
                        End Select
                    Case DiscountType.PDisc
                        Select Case dt.Rows(w)("Type")
                            Case 1, 2
                                passDiscountType = True
                                Exit For
                        End Select
                    Case DiscountType.VoucherDisc
                        Select Case dt.Rows(w)("Type")
                            Case 6
                                passDiscountType = True
                                Exit For
                        End Select
                End Select
            Next

            If passDiscountType = True Then
                ' A null SaleModeAvailable is written back into the DataTable as "" so the string
                ' compare below works. An empty list means no sale mode limit, and the row stays
                ' kept.
                If IsDBNull(dt.Rows(w)("SaleModeAvailable")) = True Then
                    dt.Rows(w)("SaleModeAvailable") = ""
                End If
                ' Sale mode 0 in the list matches every mode and non-numeric entries are skipped.
                ' For example, "1,2" with forSaleMode 2 passes, "1,3" with forSaleMode 2 fails,
                ' and "0" always passes.
                If dt.Rows(w)("SaleModeAvailable") <> "" Then
                    Dim saleModeAvailableArray() As String = Split(dt.Rows(w)("SaleModeAvailable"), ",")
                    passDiscountType = False
                    For ii As Integer = 0 To saleModeAvailableArray.Length - 1
                        If IsNumeric(saleModeAvailableArray(ii)) = True Then
                            Select Case CInt(saleModeAvailableArray(ii))
                                Case 0
                                    passDiscountType = True
                                    Exit For
                                Case forSaleMode
                                    passDiscountType = True
                                    Exit For
                            End Select
                        End If
                    Next
                End If
            End If

            If passDiscountType = True Then
                discountBut = New DiscountButton_Data
                ' A non-null ButtonName is used trimmed. Otherwise the label comes from the Type:
                ' language text and a formatted Discount for percent and amount rows,
                ' MemberStaffCode for member and staff rows, or CouponTypeName for coupon and
                ' voucher rows.
                If IsDBNull(dt.Rows(w)("ButtonName")) = False Then
                    discountBut.DiscountButtonName = Trim(CStr(dt.Rows(w)("ButtonName")))
                Else
                    Select Case dt.Rows(w)("Type")
                        Case 1 'Percent Discount
                            discountBut.DiscountButtonName = POSLanguageFunction.GetLanguageText(10, 3, "ลด") & " " & _
                                                                Format(dt.Rows(w)("Discount"), clsUtilData.StringFormat_Percent) & POSLanguageFunction.GetLanguageText(10, 4, "%")
                        Case 2 'Amount Discount
                            discountBut.DiscountButtonName = POSLanguageFunction.GetLanguageText(10, 3, "ลด") & " " & _
                                                                Format(dt.Rows(w)("Discount"), clsUtilData.StringFormat_Amount) & " " & POSLanguageFunction.GetLanguageText(10, 5, "บาท")
                        Case 3 'member discount
                            discountBut.DiscountButtonName = CStr(dt.Rows(w)("MemberStaffCode"))
                        Case 4 'staff discount
                            discountBut.DiscountButtonName = CStr(dt.Rows(w)("MemberStaffCode"))
                        Case 5, 6 'coupon discount
                            discountBut.DiscountButtonName = CStr(dt.Rows(w)("CouponTypeName"))
                    End Select
                End If
                
                ' Every type-specific field starts neutral, so only the fields for this row's Type
                ' get real values from the Select below.
                discountBut.OtherAmountDiscount = 0
                discountBut.OtherPercentDiscount = 0
                discountBut.MemberID = 0
                discountBut.MemberCode = ""
                discountBut.StaffID = 0
                discountBut.StaffCode = ""
                discountBut.CouponHeader = ""
                discountBut.CouponTypeName = ""
                discountBut.CouponTypeID = 0
                discountBut.EnableButton = True
                Select Case dt.Rows(w)("Type")
                    Case 1 'Percent Discount
                        discountBut.DiscountButtonType = DiscountButton_Data.DiscountType.OtherPercent
                        ' For Type 1 the Discount column holds a percent, and for Type 2 it holds
                        ' an amount.
                        discountBut.OtherPercentDiscount = dt.Rows(w)("Discount")
                    Case 2 'Amount Discount
                        discountBut.DiscountButtonType = DiscountButton_Data.DiscountType.OtherAmount
                        discountBut.OtherAmountDiscount = dt.Rows(w)("Discount")
                    Case 3 'member discount
                        discountBut.DiscountButtonType = DiscountButton_Data.DiscountType.Member
                        discountBut.MemberCode = CStr(dt.Rows(w)("MemberStaffCode"))
                        discountBut.MemberID = CInt(dt.Rows(w)("MemberID"))

                    Case 4 'staff discount
                        discountBut.DiscountButtonType = DiscountButton_Data.DiscountType.Staff
                        discountBut.StaffCode = CStr(dt.Rows(w)("MemberStaffCode"))
                        discountBut.StaffID = CStr(dt.Rows(w)("StaffID"))
                    Case 5, 6 'coupon discount
                        Select Case dt.Rows(w)("Type")
                            Case 5
                                discountBut.DiscountButtonType = DiscountButton_Data.DiscountType.Coupon
                            Case 6
                                discountBut.DiscountButtonType = DiscountButton_Data.DiscountType.Voucher
                        End Select
                        discountBut.CouponHeader = CStr(dt.Rows(w)("CouponHeader"))
                        discountBut.CouponTypeName = CStr(dt.Rows(w)("CouponTypeName"))
                        discountBut.CouponTypeID = CInt(dt.Rows(w)("CouponTypeID"))
                End Select
                ' Only a value of 1 marks the button as needing a reference number; any other
                ' value leaves it False.
                If dt.Rows(w)("RequireReferenceNo") = 1 Then
                    discountBut.RequireReferenceNo = True
                Else
                    discountBut.RequireReferenceNo = False
                End If
                ' PriceGroupID is read only for web-service calls; other callers get -1. The
                ' mobile method matches applied coupon rows against this value.
                If isForWebService = True Then
                    discountBut.PriceGroupIDForWebService = CInt(dt.Rows(w)("PriceGroupID"))
                Else
                    discountBut.PriceGroupIDForWebService = -1
                End If

                discountButtonList.Add(discountBut)
            End If
        Next

        Return discountButtonList

    End Function
    ''' <summary>
    ''' Returns only coupon and voucher buttons for mobile POS. Each carries its price group, mode,
    ''' reference flag, maximum count, how often the transaction already applied it, its non-empty
    ''' reference numbers and the first matching InputID. On success resultText is "" and the result
    ''' is True. Any exception is caught, its text goes into resultText and False is returned,
    ''' possibly leaving discountButtonList partly filled.
    ''' </summary>
    Friend Function LoadFastDiscountButtonListWithAppliedPromotionForMobileMPOS(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer,
                                                           ByVal transComID As Integer,
                                                           ByRef discountButtonList As List(Of Data_DiscountButtonForMobilePOS),
                                                           ByRef resultText As String) As Boolean
        Dim appliedCouponDt As DataTable

        Try
        ' Applied coupons are read only when both ids are positive; otherwise an empty table makes
        ' every button report zero applied. InputID is renumbered 1..n in row order, replacing
        ' whatever the query returned.
        If transID > 0 And transComID > 0 Then
            appliedCouponDt = POSDiscountMySQL.GetCouponVoucherDiscountFromTransaction(clsVariable.POSDBUtil,
                                                                                       clsVariable.POSConn,
                                                                                       transID, transComID)
            For w As Integer = 0 To appliedCouponDt.Rows.Count - 1
                appliedCouponDt.Rows(w)("InputID") = w + 1
            Next
        Else
            appliedCouponDt = New DataTable
        End If

            discountButtonList = New List(Of Data_DiscountButtonForMobilePOS)
            ' Sale mode 1 with isForWebService True, so each button's PriceGroupIDForWebService is
            ' filled from the row.
            Dim discountList As List(Of DiscountButton_Data) = LoadFastDiscountIntoButtonList(clsVariable, 1, True)
            Dim couponVoucherType As Integer() = {}
            For Each discountData As DiscountButton_Data In discountList
                Select Case discountData.DiscountButtonType
                    Case DiscountButton_Data.DiscountType.Coupon, DiscountButton_Data.DiscountType.Voucher
                        ' The array grows by one per coupon or voucher button. A type id shared by
                        ' two buttons appears twice.
                        ReDim Preserve couponVoucherType(couponVoucherType.Length)
                        couponVoucherType(couponVoucherType.Length - 1) = discountData.CouponTypeID
                End Select
            Next
            Dim maxCV As List(Of MaxNumberOfCouponVoucher_Data) = ListMaxNumberOfCouponVoucher(clsVariable, couponVoucherType)
            For Each discountData As DiscountButton_Data In discountList
                'โหมดราคา 4=coupon ,5=voucher 
                'ดังนั้นค่าที่เราต้องส่งคือ coupon & voucher เท่านั้น
                Dim priceGroupMode As Integer
                ' Modes 4 for coupon and 5 for voucher are the only ones sent; every other button
                ' type gets -1 and is skipped.
                Select Case discountData.DiscountButtonType
                    Case DiscountButton_Data.DiscountType.Voucher
                        priceGroupMode = 5
                    Case DiscountButton_Data.DiscountType.Coupon
                        priceGroupMode = 4
                    Case Else
                        priceGroupMode = -1
                End Select
                If priceGroupMode <> -1 Then
                    ' Defaults to 1 when no maximum entry exists for the type; the first entry
                    ' with the same CouponTypeID wins.
                    Dim amount As Integer = 1
                    For Each maxCVData As MaxNumberOfCouponVoucher_Data In maxCV
                        If maxCVData.CouponTypeID = discountData.CouponTypeID Then
                            amount = maxCVData.TotalNo
                            Exit For
                        End If
                    Next

                    Dim hasRefNo As Integer
                    If discountData.RequireReferenceNo Then
                        hasRefNo = 1
                    Else
                        hasRefNo = 0
                    End If

                    Dim appliedCouponList As String() = {}
                    Dim totalApplied As Integer = 0
                    Dim coInputID As Integer = 0
                    If appliedCouponDt.Rows.Count <> 0 Then
                        ' totalApplied is the number of applied rows with this button's price
                        ' group. coInputID is the InputID of the first such row, or 0 when none
                        ' match.
                        Dim appliedCV As DataRow() = appliedCouponDt.Select("PriceGroupID = " & discountData.PriceGroupIDForWebService)
                        If appliedCV.Length > 0 Then
                            totalApplied = appliedCV.Length
                            coInputID = CInt(appliedCV(0)("InputID"))
                            ' Reference numbers are gathered only when the button requires one.
                            ' Null values are turned into "" in the table and empty ones are
                            ' skipped, so the list can be shorter than totalApplied.
                            If discountData.RequireReferenceNo Then
                                For w As Integer = 0 To appliedCV.Length - 1
                                    If IsDBNull(appliedCV(w)("ReferenceNo")) Then
                                        appliedCV(w)("ReferenceNo") = ""
                                    End If
                                    If appliedCV(w)("ReferenceNo") <> "" Then
                                        ReDim Preserve appliedCouponList(appliedCouponList.Length)
                                        appliedCouponList(appliedCouponList.Length - 1) = CStr(appliedCV(w)("ReferenceNo"))
                                    End If
                                Next
                            End If

                        End If
                    End If
                    discountButtonList.Add(Data_DiscountButtonForMobilePOS.NewDiscountButton(discountData.DiscountButtonName,
                                                                                             discountData.PriceGroupIDForWebService,
                                                                                             priceGroupMode,
                                                                                             hasRefNo,
                                                                                             amount,
                                                                                             totalApplied,
                                                                                             appliedCouponList,
                                                                                             coInputID))
                End If
            Next
        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try

        resultText = ""
        Return True

    End Function
    ''' <summary>
    ''' Returns one entry per input type id, in input order, duplicates included. TotalNo is 1 when
    ''' the type has no detail row, when ReuseCoupon is not 1, or when it has no number ranges.
    ''' Otherwise it is the sum of EndNo - StartNo + 1 over its ranges, with StartNo and EndNo
    ''' holding each range. An empty input returns an empty list without querying.
    ''' </summary>
    Friend Function ListMaxNumberOfCouponVoucher(ByVal clsVariable As ClassGlobalVariable, ByVal couponVoucherType As Integer()) As List(Of MaxNumberOfCouponVoucher_Data)

        Dim couponTextNo As String = ""
        For i As Integer = 0 To couponVoucherType.Length - 1
            ' Builds a comma list with a trailing ", ". For example {3, 7} gives "3, 7, ", which
            ' the trim below cuts to "3, 7". The empty-input return comes first so Mid never
            ' receives a negative length.
            couponTextNo &= couponVoucherType(i) & ", "
        Next

        Dim max As New List(Of MaxNumberOfCouponVoucher_Data)
        If couponVoucherType.Length = 0 Then
            Return max
        End If
        couponTextNo = Mid(couponTextNo, 1, Len(couponTextNo) - 2)
        Dim couponVoucherDt As DataTable = POSDiscountMySQL.ListCouponVoucherDetail(clsVariable.POSDBUtil, clsVariable.POSConn, couponTextNo)
        Dim couponAllRangeDt As DataTable = POSDiscountMySQL.GetCouponVoucherAllRange(clsVariable.POSDBUtil, clsVariable.POSConn, couponTextNo)
        Dim selCouponDt As DataRow()

        For typeIndex As Integer = 0 To couponVoucherType.Length - 1

            ' Detail rows are matched by VoucherTypeID; when several match, only the first row's
            ' ReuseCoupon is used.
            selCouponDt = couponVoucherDt.Select("VoucherTypeID = " & couponVoucherType(typeIndex))
            If selCouponDt.Length = 0 Then
                max.Add(MaxNumberOfCouponVoucher_Data.NewMaxNoCouponVoucher(couponVoucherType(typeIndex), 1))
            Else

                If selCouponDt(0)("ReuseCoupon") <> 1 Then
                    max.Add(MaxNumberOfCouponVoucher_Data.NewMaxNoCouponVoucher(couponVoucherType(typeIndex), 1))
                Else
                    ' A reusable type is first added with 1. That value stays when no range rows
                    ' exist for the type.
                    max.Add(MaxNumberOfCouponVoucher_Data.NewMaxNoCouponVoucher(couponVoucherType(typeIndex), 1))
                    Dim couponRange As DataRow() = couponAllRangeDt.Select("VoucherTypeID = " & couponVoucherType(typeIndex))
                    If couponRange.Length = 0 Then

                    Else
                        ' currenCVMax is taken from the last item added; its TotalNo restarts at 0
                        ' before the ranges are summed.
                        Dim currenCVMax As MaxNumberOfCouponVoucher_Data = max.Item(max.Count - 1)
                        With currenCVMax
                            .TotalNo = 0

                            ReDim .StartNo(couponRange.Length - 1)
                            ReDim .EndNo(couponRange.Length - 1)
                            For t As Integer = 0 To couponRange.Count - 1
                                .StartNo(t) = couponRange(t)("StartNo")
                                .EndNo(t) = couponRange(t)("EndNo")
                                ' For example, ranges 1–100 and 201–250 give 100 + 50 = 150.
                                .TotalNo += (couponRange(t)("EndNo") - couponRange(t)("StartNo")) + 1
                            Next
                        End With

                    End If
                End If
            End If

        Next

        Return max

    End Function

#Region "Used in add product section"
    ''' <summary>
    ''' Rounds the default retail price with the product's rounding type. MinimumPrice comes from
    ''' LimitDiscountPercent and LimitDiscountAmount when retail is positive, is 0 when retail is 0,
    ''' and equals retail when retail is negative. Assumes GetProductDetail returns at least one
    ''' row.
    ''' </summary>
    Public Function CalculateProductPriceAndPromotionWhenAddNewProduct(ByVal clsVariable As ClassGlobalVariable, ByVal selProductID As Integer, _
                                    ByVal saleMode As Integer, ByVal defaultRetailPrice As Decimal, ByVal transOpenTime As Date,
                                    ByVal productRoundingType As RoundType, ByVal isPrepaidProduct As Boolean) As ProductPriceAndPromotion_Data

        ''----------------ใช้สำหรับคำนวณราคา + Retrieve Promotion เมื่อเลือกสินค้าเข้ากลุ่ม----------------------

        Dim pInfo As New ProductPriceAndPromotion_Data
        Dim passDiscount As Boolean
        Dim pDt As DataTable = POSProductSQL.GetProductDetail(clsVariable.POSDBUtil, clsVariable.POSConn, selProductID)
        pInfo.DiscountAllow = CInt(pDt.Rows(0)("DiscountAllow"))
        pInfo.PromotionPriceID = 0
        pInfo.PromotionNPriceID = 0
        pInfo.PromotionAmountType = 0
        pInfo.RetailPrice = RoundingPrice(defaultRetailPrice, productRoundingType, RoundTo.None, clsUtilData.POSNoDigitForRoundingDecimal)
        If pInfo.RetailPrice > 0 Then
            pInfo.MinimumPrice = RoundingPrice(GetProductMinimumPrice(pInfo.RetailPrice, CDec(pDt.Rows(0)("LimitDiscountPercent")), CDec(pDt.Rows(0)("LimitDiscountAmount"))), productRoundingType, RoundTo.None, clsUtilData.POSNoDigitForRoundingDecimal)
        ElseIf pInfo.RetailPrice = 0 Then
            pInfo.MinimumPrice = 0
        ElseIf pInfo.RetailPrice < 0 Then
            pInfo.MinimumPrice = pInfo.RetailPrice
        End If

        '-------------------Check is Prepaid Product not allow apply Discount------------------------------
        If isPrepaidProduct = True Then
            ' A prepaid product is treated as allowing no discount, so it always sells at retail
            ' price.
            pInfo.DiscountAllow = 0
        End If
        '---- แก้ไขให้มีเงื่อนไขทำงานฟังก์ชั่นนี้สำหรับคิดราคา และ Promotion
        If pInfo.DiscountAllow = 0 Then
            passDiscount = False
        ElseIf clsUtilData.POSCalculatePromotionBaseOnSubmitDateTime And clsUtilData.POSComputerProperty("PrintToKitchen") = 1 Then
            passDiscount = False
        Else
            passDiscount = True
        End If
        '-----------------------------------------------------------
        If passDiscount = False Then
            pInfo.SalePrice = pInfo.RetailPrice
        Else
            ' RetrievePricePromotion clamps to MinimumPrice and reads RetailPrice, so both must
            ' already be set at this point.
            RetrievePricePromotion(clsVariable, pDt.Rows(0)("ProductID"), saleMode, transOpenTime, pInfo)
        End If

        Return pInfo

    End Function
    ''' <summary>
    ''' Finds the promotions for this product, sale mode and date, then picks a normal promotion and
    ''' computes SalePrice from it. The price is clamped to MinimumPrice and rounded with the POS
    ''' price rounding type, not the product's own rounding type. When DiscountAllow ends up as 1,
    ''' it also picks an N-type promotion and records its id and AmountType.
    ''' </summary>
    Private Sub RetrievePricePromotion(ByVal clsVariable As ClassGlobalVariable, ByVal productID As Integer, ByVal saleMode As Integer, _
                                        ByVal calCulatePromoDateTime As Date, ByRef pPrice As ProductPriceAndPromotion_Data)
        Dim pGDt As DataTable
        Dim promoT As DataTable = POSDiscountMySQL.GetPricePromotion(clsVariable.POSDBUtil, clsVariable.POSConn, productID, saleMode, calCulatePromoDateTime.Date)
        ' promoT is kept as fetched, and each selection call gets its own copy of it, here and
        ' again for the N-type pick.
        pGDt = promoT.Copy
        pPrice.PromotionPriceID = 0
        pPrice.PromotionNPriceID = 0
        pPrice.PromotionAmountType = 0
        Dim selIndex As Integer
        Dim percentDiscount As Decimal
        Dim discountAmount As Decimal

        If pGDt.Rows.Count = 0 Then
            pPrice.SalePrice = pPrice.RetailPrice
        Else
            selIndex = GetSelectPromotionIndex(pGDt, calCulatePromoDateTime, CalculateDiscountModule.FilterPromoAmountType.OnlyNormalPromoAmountType, clsUtilData.POSCalculatePromotionBaseOnSubmitDateTime)
            If selIndex = -1 Then
                pPrice.SalePrice = pPrice.RetailPrice
            Else
                ' Choosing a normal promotion replaces DiscountAllow with its AllowOtherPromo
                ' value, which then decides whether the N-type pick runs.
                pPrice.DiscountAllow = pGDt.Rows(selIndex)("AllowOtherPromo")
                ' AmountType 0 takes percent and amount from the promotion itself, and 100 takes
                ' them from the per-product detail. Any other AmountType leaves both at 0, so
                ' SalePrice equals RetailPrice while PromotionPriceID is still set.
                Select Case pGDt.Rows(selIndex)("AmountType")
                    Case 0
                        percentDiscount = pGDt.Rows(selIndex)("PercentDiscount")
                        discountAmount = pGDt.Rows(selIndex)("DiscountAmount")
                    Case 100
                        Dim detailFromEachProductIDDt As DataTable = POSDiscountMySQL.GetPricePromotionDetailForEachProduct(clsVariable.POSDBUtil, clsVariable.POSConn, pGDt.Rows(selIndex)("PriceGroupID"), productID, saleMode)
                        If detailFromEachProductIDDt.Rows.Count = 0 Then
                            percentDiscount = 0
                            discountAmount = 0
                        Else
                            percentDiscount = detailFromEachProductIDDt.Rows(0)("DiscountPercent")
                            ' With AmountOrPercent 2, DiscountAmount is a target price. For
                            ' example, retail 120 and target 100 give a discount of 20 and a sale
                            ' price of 100.
                            If detailFromEachProductIDDt.Rows(0)("AmountOrPercent") = 2 Then
                                discountAmount = (pPrice.RetailPrice - detailFromEachProductIDDt.Rows(0)("DiscountAmount"))
                            Else
                                discountAmount = detailFromEachProductIDDt.Rows(0)("DiscountAmount")
                            End If
                        End If
                End Select
                ' Exactly one of percent and amount must be non-zero; otherwise SalePrice stays at
                ' retail. For example, retail 200 at 15% gives 200 × 85 / 100 = 170.
                If percentDiscount = 0 And discountAmount > 0 Then
                    pPrice.SalePrice = pPrice.RetailPrice - discountAmount
                ElseIf percentDiscount > 0 And discountAmount = 0 Then
                    pPrice.SalePrice = ((pPrice.RetailPrice * (100 - percentDiscount)) / 100)
                Else
                    pPrice.SalePrice = pPrice.RetailPrice
                End If
                ' The minimum is a floor. For example, retail 100, minimum 80 and 30% off gives
                ' 70, which is raised to 80.
                If pPrice.SalePrice <= pPrice.MinimumPrice Then
                    pPrice.SalePrice = pPrice.MinimumPrice
                End If
                pPrice.SalePrice = RoundingPrice(pPrice.SalePrice, clsUtilData.POSProductPriceRoundType, RoundTo.None, clsUtilData.POSNoDigitForRoundingDecimal)
                pPrice.PromotionPriceID = CInt(pGDt.Rows(selIndex)("PriceGroupID"))
            End If
            ' When no normal promotion was picked, DiscountAllow is still the value set by the
            ' caller.
            If pPrice.DiscountAllow = 1 Then
                pGDt = promoT.Copy
                ' The N-type search uses a fresh copy with the OnlyNPromoAmountType filter. No
                ' match resets both N fields to 0.
                selIndex = GetSelectPromotionIndex(pGDt, calCulatePromoDateTime, CalculateDiscountModule.FilterPromoAmountType.OnlyNPromoAmountType, clsUtilData.POSCalculatePromotionBaseOnSubmitDateTime)
                If selIndex = -1 Then
                    pPrice.PromotionNPriceID = 0
                    pPrice.PromotionAmountType = 0
                Else
                    pPrice.PromotionNPriceID = pGDt.Rows(selIndex)("PriceGroupID")
                    pPrice.PromotionAmountType = pGDt.Rows(selIndex)("AmountType")
                End If
            End If
        End If
    End Sub
#End Region

End Module
