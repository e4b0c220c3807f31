' Shows a modal breakdown of one transaction's discounts: a list view with a row per non-cancelled
' order, then subtotal, voucher, bill-level discount, service charge, VAT, grand total and
' per-promotion summary rows. The constructor shows only the discount buttons that shop settings
' enable and lines them up in the configured priority order. Each button opens a child dialog or
' runs redeem-point logic whose resulting transaction replaces _transDetail, after which
' DisplayOrderDetailAndDiscountInListview rebuilds the list and refreshes the summary. The two
' checkboxes recalculate member discount or service charge, optionally after staff authorization,
' and log the change to a history table. The bolLoadForm and bolSkipCheckMemberChange flags keep
' the checkbox handlers from reacting to changes made by the code itself.
Imports POSMySQL.POSControl
Imports FrontCenterObjectLib.CenterObjectConnDB
Imports POSTypeClass
Imports System.Math
Imports POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage
Imports pRoMiSeProgramProperty
Imports clsAdjustFormAndControl
Imports FrontUtil
Imports POSRedeemPoint

''' <summary>
''' Callers read TransactionDetail after the dialog closes to get the transaction as the discount
''' dialogs left it, because _transDetail is reassigned from each child dialog's result.
''' </summary>
Friend Class frmManageDiscount
    ''' <summary>
    ''' Working copy of the transaction, shared by every method here; child dialogs receive it and
    ''' hand back the value stored here afterward.
    ''' </summary>
    Private _transDetail As Data_TransactionDetail
    Public ReadOnly Property TransactionDetail() As Data_TransactionDetail
        Get
            Return _transDetail
        End Get
    End Property

    ''' <summary>
    ''' Staff ID given by the caller; besides the constructor it is read only when opening the
    ''' special (other amount) discount dialog.
    ''' </summary>
    Private _discountStaffID As Integer
    ''' <summary>
    ''' Shared context passed to every module call; the authorization and database calls take its
    ''' POSDBUtil and POSConn.
    ''' </summary>
    Private clsVariable As ClassGlobalVariable
    ''' <summary>
    ''' Design-time form size, scaled to the screen resolution in the constructor before any button
    ''' is placed.
    ''' </summary>
    Private Const FORM_WIDTH As Integer = 1010
    Private Const FORM_HEIGHT As Integer = 637
    ''' <summary>
    ''' Column positions in the list view; each matches the index of the sub-item that
    ''' InsertDataIntoListview adds, since sub-item 0 is the item's own empty text.
    ''' </summary>
    Private Const POS_ORDERNAME As Integer = 1
    Private Const POS_AMOUNT As Integer = 2
    Private Const POS_TOTALRETAILPRICE As Integer = 3
    Private Const POS_PRICEDISCOUNT As Integer = 4
    Private Const POS_MEMBERDISCOUNT As Integer = 5
    Private Const POS_STAFFDISCOUNT As Integer = 6
    Private Const POS_COUPONDISCOUNT As Integer = 7
    Private Const POS_ORDERDISCOUNT As Integer = 8
    Private Const POS_SALEPRICE As Integer = 9
    ''' <summary>
    ''' The order ID sits in the last column, holding -1 for separator, total and summary rows that
    ''' are not orders.
    ''' </summary>
    Private Const POS_ORDERID As Integer = 10

#Region "Init Page Functions"
    ''' <summary>
    ''' InitializeComponent must run before any control is touched. Scaling comes before
    ''' SetDiscountButtonPosition because button placement adds up the scaled widths. The list
    ''' itself is filled only in the Load event.
    ''' </summary>
    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable, ByVal staffID As Integer, ByVal transDetail As Data_TransactionDetail)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.BackColor = Color.Lavender
        clsVariable = clsGlobalVariable
        _transDetail = transDetail
        _discountStaffID = staffID

        ' Scales the fixed design size to the current screen; the header panel, button panel and
        ' list view columns are scaled in the same way.
        Me.Size = AdjustForm.AdjustSizeByScreenResolution(New Size(FORM_WIDTH, FORM_HEIGHT))
        AdjustForm.AdjustControlByScreenResolution(pnlHeader)
        AdjustForm.AdjustControlByScreenResolution(pnlDiscountButton)
        AdjustForm.AdjustColumnInListviewByScreenResolution(lvwDisplayOrderDetail)

        ' Must follow the assignment of _transDetail, because the promotion package button depends
        ' on the transaction's member ID.
        SetDiscountButtonPosition()
        SetTextInControl()

    End Sub

    ''' <summary>
    ''' Every caption comes from POSLanguageFunction.GetLanguageText, keyed by a section number and
    ''' a text number, with the literal as the third argument.
    ''' </summary>
    Private Sub SetTextInControl()

        cmdCancel.Text = POSLanguageFunction.GetLanguageText(14, 17, "Close")

        chdProductName.Text = POSLanguageFunction.GetLanguageText(14, 18, "          รายการ")
        chdProductAmount.Text = POSLanguageFunction.GetLanguageText(14, 19, "  จำนวน")
        chdTotalPrice.Text = POSLanguageFunction.GetLanguageText(14, 20, "ราคารวม       ")
        chdPriceDiscount.Text = POSLanguageFunction.GetLanguageText(14, 31, "ส่วนลดราคา")
        chdMemberDiscount.Text = POSLanguageFunction.GetLanguageText(14, 21, "สมาชิก")
        chdStaffDiscount.Text = POSLanguageFunction.GetLanguageText(14, 22, "พนักงาน")
        chdCouponDiscount.Text = POSLanguageFunction.GetLanguageText(14, 23, "คูปอง")
        chdOtherDiscount.Text = POSLanguageFunction.GetLanguageText(14, 24, "ส่วนลดพิเศษ")
        chdSalePrice.Text = POSLanguageFunction.GetLanguageText(14, 25, "ราคาขายจริง  ")

        cmdVoucherDiscount.Text = POSLanguageFunction.GetLanguageText(14, 4, "ส่วนลด Voucher")
        cmdMemberDiscount.Text = POSLanguageFunction.GetLanguageText(14, 1, "ส่วนลดสมาชิก")
        cmdStaffDiscount.Text = POSLanguageFunction.GetLanguageText(14, 2, "ส่วนลดพนักงาน")
        cmdCouponDiscount.Text = POSLanguageFunction.GetLanguageText(14, 3, "ส่วนลดคูปอง")
        cmdCouponVoucherDiscount.Text = POSLanguageFunction.GetLanguageText(14, 3, "คูปอง/Voucher")
        cmdOtherDiscount.Text = POSLanguageFunction.GetLanguageText(14, 26, "ส่วนลดพิเศษ")
        cmdRedeemCouponVoucherDiscount.Text = POSLanguageFunction.GetLanguageText(14, 33, "ส่วนลด Redeem")
        cmdEVoucherDiscount.Text = POSLanguageFunction.GetLanguageText(14, 34, "ส่วนลด e Voucher")
        cmdPromotionPackageDiscount.Text = POSLanguageFunction.GetLanguageText(14, 36, "Member's Promotion Package")
        ' The next and previous buttons get no caption; SetDiscountButtonPosition hides both.
        cmdNextDiscountType.Text = ""
        cmdPreviousDiscountType.Text = ""
        xcmdListPromotion.Text = POSLanguageFunction.GetLanguageText(14, 27, "โปรโมชั่นปัจจุบัน")

        ' The price-discount checkbox receives a caption, but the Load event hides it.
        chkSkipPriceDiscount.Text = POSLanguageFunction.GetLanguageText(13, 8, "ไม่คิดส่วนลดราคา")
        chkCalculateServiceCharge.Text = POSLanguageFunction.GetLanguageText(13, 15, "คิด Service Charge")
        chkSkipMemberDiscount.Text = POSLanguageFunction.GetLanguageText(13, 9, "ไม่คิดส่วนลดสมาชิก")

        lblTotal.Text = POSLanguageFunction.GetLanguageText(14, 28, "ราคารวมทั้งหมด")

        lblHeader.Text = POSLanguageFunction.GetLanguageText(14, 29, "แสดงรายละเอียดส่วนลดสินค้า")
        Me.Text = POSLanguageFunction.GetLanguageText(14, 30, "แสดงส่วนลดสินค้า")

    End Sub

    ''' <summary>
    ''' Places the discount buttons left to right in one row. Each visible button is set at
    ''' nextLocationButton, which then moves on by that button's width. Buttons in the discount
    ''' priority list come first, in list order, followed by redeem, e-voucher and promotion package
    ''' when they apply. Example: start Left 10, priority [Coupon, Member], both available, each
    ''' button 120 wide: the coupon/voucher button lands at 10, member at 130, and the next slot is
    ''' 250.
    ''' </summary>
    Private Sub SetDiscountButtonPosition()
        Dim nextLocationButton As Integer
        Dim everShowPromotionDiscount As Boolean, everShowStaffDiscount As Boolean
        Dim everShowEmployeeDiscount As Boolean
        Dim everShowCallCouponDialog As Boolean, everShowVoucherDiscount As Boolean
        Dim everShowMemberNo As Boolean
        Dim everShowRedeemPointDiscount As Boolean
        Dim everShowEVoucherDiscount As Boolean
        Dim j As Integer, i As Integer

        'Hide all buttons
        cmdNextDiscountType.Visible = False
        cmdPreviousDiscountType.Visible = False
        cmdVoucherDiscount.Visible = False
        cmdMemberDiscount.Visible = False
        cmdStaffDiscount.Visible = False
        cmdCouponDiscount.Visible = False
        cmdCouponVoucherDiscount.Visible = False
        cmdOtherDiscount.Visible = False
        cmdRedeemCouponVoucherDiscount.Visible = False

        ' Buttons are shown again below only when their flag and settings allow it.
        cmdPromotionPackageDiscount.Visible = False

        ' The previous button was hidden just above, so this branch always runs and layout starts
        ' at that button's left edge, the first slot in the row.
        If cmdPreviousDiscountType.Visible = False Then
            nextLocationButton = cmdPreviousDiscountType.Left
        Else
            nextLocationButton = cmdPreviousDiscountType.Left + cmdPreviousDiscountType.Width
        End If

        ' Each flag marks a discount type that the program makes available. The names do not match
        ' one to one: everShowPromotionDiscount stands for coupon and everShowEmployeeDiscount for
        ' the special (other) discount.
        everShowVoucherDiscount = False
        everShowMemberNo = False
        everShowStaffDiscount = False
        everShowPromotionDiscount = False
        everShowEmployeeDiscount = False
        everShowCallCouponDialog = False
        everShowRedeemPointDiscount = False
        everShowEVoucherDiscount = False

        'Loop for check available dicount in program and display button by priority
        If clsUtilData.POSAvailableDiscountType.Length > 0 Then
            For i = 0 To clsUtilData.POSAvailableDiscountType.Length - 1
                Select Case clsUtilData.POSAvailableDiscountType(i)
                    Case DiscountType.MemberDiscount
                        everShowMemberNo = True
                    Case DiscountType.EmployeeDiscount
                        everShowStaffDiscount = True
                    Case DiscountType.CouponDiscount
                        everShowPromotionDiscount = True
                    Case DiscountType.OtherDiscount
                        everShowEmployeeDiscount = True
                    Case DiscountType.VoucherDiscount
                        everShowVoucherDiscount = True
                End Select
            Next

        End If
        'End loop for check available dicount in program and display button by priority

        If (everShowVoucherDiscount = True Or everShowPromotionDiscount = True) And clsUtilData.POSDiscountFromRedeemPoint = True Then
            everShowRedeemPointDiscount = True
        End If

        ' The e-voucher button depends only on the shop's e-voucher feature, not on the available
        ' discount types.
        If clsUtilData.POSEVoucherSetting.HasEVoucherFeature = True Then
            everShowEVoucherDiscount = True
        End If

        'Set button next to have location = next location
        For j = 0 To clsUtilData.CalculateDiscountPriority.Length - 1
            Select Case clsUtilData.CalculateDiscountPriority(j)
                Case DiscountType.MemberDiscount

                    If everShowMemberNo = True Then
                        cmdMemberDiscount.Visible = True
                        cmdMemberDiscount.Left = nextLocationButton
                        nextLocationButton = nextLocationButton + cmdMemberDiscount.Width
                    End If
                Case DiscountType.EmployeeDiscount

                    If everShowStaffDiscount = True Then
                        cmdStaffDiscount.Visible = True
                        cmdStaffDiscount.Left = nextLocationButton
                        nextLocationButton = nextLocationButton + cmdStaffDiscount.Width
                    End If
                Case DiscountType.CouponDiscount

                    ' Coupon and voucher share one combined button. everShowCallCouponDialog makes
                    ' sure it is placed once, at the position of whichever of the two comes first
                    ' in the priority list.
                    If everShowPromotionDiscount = True And everShowCallCouponDialog = False Then
                        cmdCouponVoucherDiscount.Visible = True
                        cmdCouponVoucherDiscount.Left = nextLocationButton
                        nextLocationButton = nextLocationButton + cmdCouponVoucherDiscount.Width
                        everShowCallCouponDialog = True
                    End If
                Case DiscountType.OtherDiscount

                    If everShowEmployeeDiscount = True Then
                        cmdOtherDiscount.Visible = True
                        cmdOtherDiscount.Left = nextLocationButton
                        nextLocationButton = nextLocationButton + cmdOtherDiscount.Width
                    End If
                Case DiscountType.VoucherDiscount
                    ' Same combined button as the coupon case; if the coupon case already placed
                    ' it, this branch skips it so the row gets no gap.
                    If everShowVoucherDiscount = True And everShowCallCouponDialog = False Then
                        cmdCouponVoucherDiscount.Visible = True
                        cmdCouponVoucherDiscount.Left = nextLocationButton
                        nextLocationButton = nextLocationButton + cmdCouponVoucherDiscount.Width
                        everShowCallCouponDialog = True
                    End If
            End Select

        Next
        'End Set button next to have location = next location

        If everShowRedeemPointDiscount = True Then
            cmdRedeemCouponVoucherDiscount.Visible = True
            cmdRedeemCouponVoucherDiscount.Left = nextLocationButton
            nextLocationButton = nextLocationButton + cmdRedeemCouponVoucherDiscount.Width
        End If

        If everShowEVoucherDiscount = True Then
            cmdEVoucherDiscount.Visible = True
            cmdEVoucherDiscount.Left = nextLocationButton
            nextLocationButton = nextLocationButton + cmdEVoucherDiscount.Width
        End If

        ' Needs the package feature setting and a member on the transaction; the click handler
        ' checks MemberDiscountID again before opening the dialog.
        If clsUtilData.POSMemberPromotionPackageFeature <> 0 And _transDetail.TransactionDiscountDetail.MemberDiscountID <> 0 Then
            cmdPromotionPackageDiscount.Visible = True
            cmdPromotionPackageDiscount.Left = nextLocationButton
            nextLocationButton = nextLocationButton + cmdPromotionPackageDiscount.Width
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the whole list from scratch. It first fetches the per-order discount table, then
    ''' recalculates the transaction summary and stores it in _transDetail. Every action that
    ''' changes discounts or flags calls this afterward, so it also serves as the point where the
    ''' summary totals are refreshed.
    ''' </summary>
    Private Sub DisplayOrderDetailAndDiscountInListview()
        Dim showData As Boolean
        Dim total As Decimal, totalByFood As Decimal, totalByDessert As Decimal, totalByOther As Decimal, totalSetParent As Decimal, totalSalePrice As Decimal
        Dim totalMember As Decimal, totalStaff As Decimal, totalVoucherDiscount As Decimal
        Dim priceDiscount As Decimal, couponDiscount As Decimal, staffDiscount As Decimal
        Dim memberDiscount As Decimal, otherDiscount As Decimal, salePrice As Decimal
        Dim totalReatailPrice As Decimal
        Dim i As Integer
        Dim displayStringCalculateVAT As String
        Dim rowColor As Color

        Dim productParentOrder As Data_OrderDetail, productChildOrder As Data_OrderDetail
        Dim arrOrderDiscount() As DataRow, arrOrderChildDiscount() As DataRow, dataDiscount As DataTable
        Dim discountSummaryData As Data_DiscountSummaryByPromotionName
        Dim orderIDForParent As String
        Dim def As Decimal

        ' dataDiscount holds one row per OrderID with the discount columns read below; the
        ' set-parent step edits these rows in the table before display.
        dataDiscount = CalculateDiscountModule.GetAndSetOrderDetailForDisplayOrderDetail(clsVariable, _transDetail, "")

        ' The summary has to be current before the service charge, VAT, grand total and promotion
        ' summary rows are built from it near the end.
        _transDetail.TransactionSummary = RefreshTransactionModule.CalculateAndDisplayTransactionSummaryForTransaction(clsVariable, _transDetail, False)

        'Calculate product discount price in product set parent, because POSDisplayPriceAtProductSetParent is true
        If clsUtilData.POSDisplayPriceAtProductSetParent = True Then
            For Each productParentOrder In _transDetail.OrderList
                Select Case productParentOrder.iProductSetType
                    Case ENUM_PRODUCT_SET_TYPE.ProductSetParent, ENUM_PRODUCT_SET_TYPE.ParentFreeSetItem, ENUM_PRODUCT_SET_TYPE.ParentProductSet
                        orderIDForParent = ""

                        ' Collects the IDs of non-comment orders linked to this parent through
                        ' iOrderLinkID. Example: children 12 and 13 build "12, 13, ".
                        For Each productChildOrder In _transDetail.OrderList
                            If productChildOrder.iOrderLinkID = productParentOrder.iOrderID And productChildOrder.bIsComment = False Then
                                orderIDForParent = orderIDForParent & productChildOrder.iOrderID & ", "
                            End If
                        Next

                        If orderIDForParent <> "" Then
                            ' Without a discount row for the parent, the children's values have no
                            ' row to add to, and that parent is skipped.
                            arrOrderChildDiscount = dataDiscount.Select("OrderID = " & productParentOrder.iOrderID)

                            If arrOrderChildDiscount.Length <> 0 Then
                                ' Removes the trailing ", " so the list fits the IN filter; "12,
                                ' 13, " becomes "12, 13".
                                orderIDForParent = Mid(orderIDForParent, 1, Len(orderIDForParent) - 2)
                                arrOrderDiscount = dataDiscount.Select("OrderID IN (" & orderIDForParent & ") ")

                                For i = 0 To arrOrderDiscount.Length - 1
                                    ' Adds each child's value onto the parent's row, column by
                                    ' column. Example: parent MemberDiscount 5 with children at 2
                                    ' and 3 ends at 10.
                                    arrOrderChildDiscount(0)("PricePromotionDiscount") += arrOrderDiscount(i)("PricePromotionDiscount")
                                    arrOrderChildDiscount(0)("EachProductOtherDiscount") += arrOrderDiscount(i)("EachProductOtherDiscount")
                                    arrOrderChildDiscount(0)("OtherPercentDiscount") += arrOrderDiscount(i)("OtherPercentDiscount")
                                    arrOrderChildDiscount(0)("MemberDiscount") += arrOrderDiscount(i)("MemberDiscount")
                                    arrOrderChildDiscount(0)("StaffDiscount") += arrOrderDiscount(i)("StaffDiscount")
                                    arrOrderChildDiscount(0)("CouponDiscount") += arrOrderDiscount(i)("CouponDiscount")
                                    arrOrderChildDiscount(0)("CalculatePrice") += arrOrderDiscount(i)("CalculatePrice")
                                    arrOrderChildDiscount(0)("VoucherDiscount") += arrOrderDiscount(i)("VoucherDiscount")
                                Next
                            End If
                        End If
                End Select
            Next

            ' Zeroes every discount and price column for orders whose set type is
            ' SummaryProductSetChildPrice or SummaryProductSetToFreeItem, so those lines show no
            ' amounts of their own.
            For Each productChildOrder In _transDetail.OrderList
                Select Case productChildOrder.iProductSetType
                    Case ENUM_PRODUCT_SET_TYPE.SummaryProductSetChildPrice, ENUM_PRODUCT_SET_TYPE.SummaryProductSetToFreeItem
                        arrOrderChildDiscount = dataDiscount.Select("OrderID = " & productChildOrder.iOrderID)

                        If arrOrderChildDiscount.Length <> 0 Then
                            arrOrderChildDiscount(0)("PricePromotionDiscount") = 0
                            arrOrderChildDiscount(0)("EachProductOtherDiscount") = 0
                            arrOrderChildDiscount(0)("OtherPercentDiscount") = 0
                            arrOrderChildDiscount(0)("MemberDiscount") = 0
                            arrOrderChildDiscount(0)("StaffDiscount") = 0
                            arrOrderChildDiscount(0)("CouponDiscount") = 0
                            arrOrderChildDiscount(0)("CalculatePrice") = 0
                            arrOrderChildDiscount(0)("VoucherDiscount") = 0
                        End If

                End Select
            Next

        End If
        'End calculate product discount price in product set parent

        'Clear listview
        lvwDisplayOrderDetail.Items.Clear()

        'Display each Product Discount
        totalVoucherDiscount = 0
        ' All totals restart at zero on each rebuild, because this method runs again after every
        ' discount change.
        total = 0
        totalSalePrice = 0
        totalSetParent = 0
        totalMember = 0
        totalStaff = 0
        totalByFood = 0
        totalByOther = 0
        totalByDessert = 0

        For Each productParentOrder In _transDetail.OrderList

            ' Orders cancelled by a member or by staff are left out of both the rows and the
            ' totals.
            Select Case productParentOrder.iOrderStatus
                Case OrderStatus.CancelByMember, OrderStatus.CancelByStaff
                    showData = False
                Case Else
                    showData = True
            End Select

            If showData = True Then
                arrOrderDiscount = dataDiscount.Select("OrderID = " & productParentOrder.iOrderID)

                ' An order with no discount row shows zero discounts, and its sale price is its
                ' full fTotalPrice.
                If arrOrderDiscount.Length = 0 Then
                    priceDiscount = 0
                    otherDiscount = 0
                    memberDiscount = 0
                    staffDiscount = 0
                    couponDiscount = 0
                    salePrice = productParentOrder.fTotalPrice
                Else
                    priceDiscount = arrOrderDiscount(0)("PricePromotionDiscount")
                    ' The special-discount column combines the per-product fixed discount and the
                    ' percent discount.
                    otherDiscount = arrOrderDiscount(0)("EachProductOtherDiscount") + arrOrderDiscount(0)("OtherPercentDiscount")
                    memberDiscount = arrOrderDiscount(0)("MemberDiscount")
                    staffDiscount = arrOrderDiscount(0)("StaffDiscount")
                    couponDiscount = arrOrderDiscount(0)("CouponDiscount")
                    ' The sale price adds VoucherDiscount back onto CalculatePrice, and the
                    ' voucher total is collected separately for the voucher lines below the
                    ' subtotal. Example: CalculatePrice 80 with VoucherDiscount 20 shows 100.
                    salePrice = arrOrderDiscount(0)("CalculatePrice") + arrOrderDiscount(0)("VoucherDiscount")
                    totalVoucherDiscount += arrOrderDiscount(0)("VoucherDiscount")
                End If

                ' The retail-price column follows the transaction's discount base. Example: 3
                ' units at a retail price of 40 show 120; otherwise the order's fTotalPrice is
                ' shown.
                If _transDetail.TransactionDiscountDetail.CalculateDiscountFrom = CalculateDiscountProductBy.CalculateFromRetailPrice Then
                    totalReatailPrice = productParentOrder.fAmount * productParentOrder.fRetailPricePerUnit
                Else
                    totalReatailPrice = productParentOrder.fTotalPrice
                End If

                ' Submitted, cooked and added orders appear in blue, all others in black.
                Select Case productParentOrder.iOrderStatus

                    Case OrderStatus.Submitted, OrderStatus.Cooked, OrderStatus.AddProduct
                        rowColor = Color.Blue
                    Case Else
                        rowColor = Color.Black
                End Select

                InsertDataIntoListview(RefreshTransactionModule.GetDisplayProductNameFromData_OrderDetail(clsVariable, productParentOrder), Format(productParentOrder.fAmount, clsUtilData.StringFormat_Amount), Format(totalReatailPrice, clsUtilData.StringFormat_Price), _
                                       Format(priceDiscount, clsUtilData.StringFormat_Price), Format(memberDiscount, clsUtilData.StringFormat_Price), Format(staffDiscount, clsUtilData.StringFormat_Price), Format(couponDiscount, clsUtilData.StringFormat_Price), _
                                       Format(otherDiscount, clsUtilData.StringFormat_Price), Format(salePrice, clsUtilData.StringFormat_Price), productParentOrder.iOrderID, rowColor)

                ' The accumulator names do not match their content. total sums quantities,
                ' totalSalePrice the retail column, totalSetParent price discounts, totalByFood
                ' coupon discounts, totalByOther special discounts and totalByDessert sale prices.
                total = total + productParentOrder.fAmount
                totalSalePrice = totalSalePrice + totalReatailPrice
                totalSetParent = totalSetParent + priceDiscount
                totalMember = totalMember + memberDiscount
                totalStaff = totalStaff + staffDiscount
                totalByFood = totalByFood + couponDiscount
                totalByOther = totalByOther + otherDiscount
                totalByDessert = totalByDessert + salePrice

            End If

        Next
        'End Display each Product Discount

        'Display Sub Total
        rowColor = Color.Blue
        ' A blank row separates the order lines from the subtotal; -1 marks rows that are not
        ' orders.
        InsertDataIntoListview("", "", "", "", "", "", "", "", "", -1, rowColor)

        InsertDataIntoListview(POSLanguageFunction.GetLanguageText(14, 32, "Sub Total"), Format(total, clsUtilData.StringFormat_Amount), Format(totalSalePrice, clsUtilData.StringFormat_Price), _
       Format(totalSetParent, clsUtilData.StringFormat_Price), Format(totalMember, clsUtilData.StringFormat_Price), _
       Format(totalStaff, clsUtilData.StringFormat_Price), Format(totalByFood, clsUtilData.StringFormat_Price), _
       Format(totalByOther, clsUtilData.StringFormat_Price), Format(totalByDessert, clsUtilData.StringFormat_Price), -1, rowColor)

        'Display Voucher Promotion Discount
        rowColor = Color.Black
        ' Voucher lines appear only when some order carried a non-zero voucher discount. They list
        ' the promotion summary entries whose PromotionTypeID is 5, with the amount negated.
        If totalVoucherDiscount <> 0 Then
            InsertDataIntoListview("", "", "", "", "", "", "", "", "", -1, rowColor)

            For Each discountSummaryData In _transDetail.TransactionSummary.SummaryByPromotionNameList
                If discountSummaryData.PromotionTypeID = 5 Then
                    InsertDataIntoListview(discountSummaryData.PromotionName, "", "", "", "", "", _
                                           "", "", Format(-discountSummaryData.PromotionDiscountPrice, clsUtilData.StringFormat_Price), -1, rowColor)
                End If

            Next
        End If

        'Display Other Discount
        If _transDetail.TransactionDiscountDetail.OtherAmountDiscount > 0 Then
            InsertDataIntoListview("", "", "", "", "", "", "", "", "", -1, rowColor)

            InsertDataIntoListview(POSLanguageFunction.GetLanguageText(14, 5, "ส่วนลดอื่นๆ"), "", "", "", "", "", _
                                       "", "", Format(-_transDetail.TransactionDiscountDetail.OtherAmountDiscount, clsUtilData.StringFormat_Price), -1, rowColor)
        End If

        ' The shop property picks the VAT layout. In include/exclude mode, service charge is shown
        ' without VAT and one VAT line adds up the VAT of service charge, products and other
        ' income. Otherwise service charge is shown with VAT, other income includes its VAT, and
        ' products show an excluded-VAT line.
        Select Case clsUtilData.POSShopProperty("DisplayReceiptVATableType")
            Case VATDisplayIncludeType.VATDisplayIncludeExcludeVAT

                If _transDetail.TransactionSummary.ServiceCharge.fServiceChargeWithoutVAT > 0 Then

                    displayStringCalculateVAT = POSLanguageFunction.GetLanguageText(14, 6, "Service charge") & " " & Format(clsUtilData.POSServiceCharge, clsUtilData.StringFormat_Percent) & "%"
                    InsertDataIntoListview(displayStringCalculateVAT, "", "", "", "", "", "", "", Format(_transDetail.TransactionSummary.ServiceCharge.fServiceChargeWithoutVAT, clsUtilData.StringFormat_Price), -1, rowColor)
                End If

                If _transDetail.TransactionSummary.fOtherIncomeSummary > 0 Then
                    ' A single other-income entry shows its own display name; two or more fall
                    ' back to a generic label.
                    If _transDetail.OtherIncomeList.Count = 1 Then
                        displayStringCalculateVAT = _transDetail.OtherIncomeList(0).IncomeDisplayName
                    Else
                        displayStringCalculateVAT = POSLanguageFunction.GetLanguageText(5, 44, "ค่าอื่น ๆ")
                    End If

                    InsertDataIntoListview(displayStringCalculateVAT, "", "", "", "", "", "", "", Format(_transDetail.TransactionSummary.fOtherIncomeSummary, clsUtilData.StringFormat_Price), -1, rowColor)
                End If


                ' def is reused here as the combined VAT. Example: 7 on service charge, 14 on
                ' products and 0.7 on other income give a VAT line of 21.7.
                def = _transDetail.TransactionSummary.ServiceCharge.fServiceChargeExcludeVAT + _transDetail.TransactionSummary.TransactionProductVAT.fPriceExcludeVAT + _transDetail.TransactionSummary.fOtherIncomeSummaryVAT

                ' No VAT line is added when the combined VAT is zero or negative.
                If def > 0 Then

                    displayStringCalculateVAT = POSLanguageFunction.GetLanguageText(14, 7, "VAT") & " " & Format(clsUtilData.POSShopVAT, clsUtilData.StringFormat_Percent) & "%"
                    InsertDataIntoListview(displayStringCalculateVAT, "", "", "", "", "", "", "", Format(def, clsUtilData.StringFormat_Price), -1, rowColor)
                End If

            Case Else

                If _transDetail.TransactionSummary.ServiceCharge.fServiceChargePrice > 0 Then

                    displayStringCalculateVAT = POSLanguageFunction.GetLanguageText(14, 8, "Service charge(รวม VAT แล้ว)") & " " & Format(clsUtilData.POSServiceCharge, clsUtilData.StringFormat_Percent) & "%"
                    InsertDataIntoListview(displayStringCalculateVAT, "", "", "", "", "", "", "", Format(_transDetail.TransactionSummary.ServiceCharge.fServiceChargePrice, clsUtilData.StringFormat_Price), -1, rowColor)
                End If

                If _transDetail.TransactionSummary.fOtherIncomeSummary > 0 Then
                    If _transDetail.OtherIncomeList.Count = 1 Then
                        displayStringCalculateVAT = _transDetail.OtherIncomeList(0).IncomeDisplayName
                    Else
                        displayStringCalculateVAT = POSLanguageFunction.GetLanguageText(5, 44, "ค่าอื่น ๆ")
                    End If

                    ' In this layout the other-income line includes its VAT, unlike the
                    ' include/exclude branch, which shows that VAT inside the VAT line.
                    InsertDataIntoListview(displayStringCalculateVAT, "", "", "", "", "", "", "", Format(_transDetail.TransactionSummary.fOtherIncomeSummary + _transDetail.TransactionSummary.fOtherIncomeSummaryVAT, clsUtilData.StringFormat_Price), -1, rowColor)
                End If

                If _transDetail.TransactionSummary.TransactionProductVAT.fPriceExcludeVAT > 0 Then

                    displayStringCalculateVAT = POSLanguageFunction.GetLanguageText(14, 9, "Exl. VAT") & " " & Format(clsUtilData.POSShopVAT, clsUtilData.StringFormat_Percent) & "%"
                    InsertDataIntoListview(displayStringCalculateVAT, "", "", "", "", "", "", "", Format(_transDetail.TransactionSummary.TransactionProductVAT.fPriceExcludeVAT, clsUtilData.StringFormat_Price), -1, rowColor)
                End If
        End Select

        ' Any non-zero exempt VAT is listed in both layouts.
        If _transDetail.TransactionSummary.fExemptVAT <> 0 Then
            displayStringCalculateVAT = POSLanguageFunction.GetLanguageText(14, 35, "Exempt VAT")
            InsertDataIntoListview(displayStringCalculateVAT, "", "", "", "", "", "", "", Format(_transDetail.TransactionSummary.fExemptVAT, clsUtilData.StringFormat_Price), -1, rowColor)
        End If

        InsertDataIntoListview("", "", "", "", "", "", "", "", "", -1, rowColor)
        ' The grand total row is red, set off by a blank row above it.
        rowColor = Color.Red
        displayStringCalculateVAT = POSLanguageFunction.GetLanguageText(13, 10, "ราคารวมทั้งหมด")
        InsertDataIntoListview(displayStringCalculateVAT, "", "", "", "", "", "", "", Format(_transDetail.TransactionSummary.fGrandTotalPrice, clsUtilData.StringFormat_Price), -1, rowColor)

        rowColor = Color.Black
        ' The promotion summary lists each promotion's discount in the third column and ends with
        ' their sum.
        If _transDetail.TransactionSummary.SummaryByPromotionNameList.Count > 0 Then
            InsertDataIntoListview("", "", "", "", "", "", "", "", "", -1, rowColor)
            displayStringCalculateVAT = POSLanguageFunction.GetLanguageText(13, 16, "สรุปโปรโมชั่น")
            InsertDataIntoListview(displayStringCalculateVAT, "", "", "", "", "", "", "", "", -1, rowColor)
            ' def is reset and reused as the running sum. Example: promotions of 30 and 20 give a
            ' total discount line of 50.
            def = 0
            For Each discountSummaryData In _transDetail.TransactionSummary.SummaryByPromotionNameList
                displayStringCalculateVAT = discountSummaryData.PromotionDiscountPrice
                InsertDataIntoListview(discountSummaryData.PromotionName, "", Format(discountSummaryData.PromotionDiscountPrice, clsUtilData.StringFormat_Price), "", "", "", "", "", "", -1, rowColor)
                def = def + discountSummaryData.PromotionDiscountPrice
            Next

            displayStringCalculateVAT = POSLanguageFunction.GetLanguageText(13, 17, "รวมส่วนลด")
            InsertDataIntoListview(displayStringCalculateVAT, "", Format(def, clsUtilData.StringFormat_Price), "", "", "", "", "", "", -1, rowColor)
        End If

        ' The label under the list mirrors the grand total row.
        lblSalePrice.Text = Format(_transDetail.TransactionSummary.fGrandTotalPrice, clsUtilData.StringFormat_Price)

    End Sub

    ''' <summary>
    ''' Adds one list row. The item's own text stays empty, so the values start at sub-item 1 and
    ''' line up with the POS_ constants; orderID goes in as text in the last column.
    ''' </summary>
    Private Sub InsertDataIntoListview(ByVal productName As String, ByVal amount As String, ByVal totalRetailPrice As String, ByVal priceDiscount As String, ByVal memberDiscount As String, ByVal staffDiscount As String, ByVal couponDiscount As String, ByVal otherDiscount As String, ByVal salePrice As String, ByVal orderID As Integer, ByVal rowColor As Color)
        Dim listItem As New ListViewItem

        listItem.SubItems.Add(productName)
        listItem.SubItems.Add(amount)
        listItem.SubItems.Add(totalRetailPrice)
        listItem.SubItems.Add(priceDiscount)
        listItem.SubItems.Add(memberDiscount)
        listItem.SubItems.Add(staffDiscount)
        listItem.SubItems.Add(couponDiscount)
        listItem.SubItems.Add(otherDiscount)
        listItem.SubItems.Add(salePrice)
        listItem.SubItems.Add(orderID)
        listItem.ForeColor = rowColor

        lvwDisplayOrderDetail.Items.Add(listItem)
    End Sub

    ''' <summary>
    ''' Pending bonus orders are submitted before the dialog closes, so they are handled however the
    ''' discounts ended up.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        CalculateDiscountModule.CheckAndSubmitUnSubmitBonusOrder(clsVariable, _transDetail)
        Close()
    End Sub

#End Region

#Region "Form event"
    ''' <summary>
    ''' bolLoadForm stays True while the checkbox states are set up, so their CheckedChanged
    ''' handlers return at once. The list is filled last, after the settings are applied.
    ''' </summary>
    Private Sub frmManageDiscount_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim enableDiscountCheckbox As Boolean
        bolLoadForm = True

        ' The price-discount checkbox is always unchecked and hidden.
        chkSkipPriceDiscount.Checked = False
        chkSkipPriceDiscount.Visible = False

        'DISCOUNT
        If clsUtilData.POSServiceCharge <> 0 Then
            ' The service charge checkbox appears only when the shop charges service, and a
            ' program property can hide it. Its checked state still mirrors the transaction flag.
            If ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, PROGRAM_PROPERTY.SET_DONOT_HAS_SKIP_CALCULATE_SERVICE_CHARGE_BUTTON_IN_MANAGE_DISCOUNT_DIALOG, PROGRAM_PROPERTY_VALUE.NOT_HAS_FUNCTION_OF_PROPERTY) = PROGRAM_PROPERTY_VALUE.HAS_FUNCTION_OF_PROPERTY Then
                chkCalculateServiceCharge.Visible = False
            Else
                chkCalculateServiceCharge.Visible = True
            End If

            If _transDetail.TransactionDiscountDetail.IsCalculateServiceCharge = True Then
                chkCalculateServiceCharge.Checked = True
            Else
                chkCalculateServiceCharge.Checked = False
            End If
        Else
            ' With no service charge configured, the checkbox is hidden and unchecked whatever the
            ' transaction flag says.
            chkCalculateServiceCharge.Visible = False
            chkCalculateServiceCharge.Checked = False
        End If

        ' One module decision enables or disables all three checkboxes together.
        enableDiscountCheckbox = CalculateDiscountModule.EnableAllDiscountCheckBox(clsVariable, _transDetail)
        chkSkipMemberDiscount.Enabled = enableDiscountCheckbox
        chkCalculateServiceCharge.Enabled = enableDiscountCheckbox
        chkSkipPriceDiscount.Enabled = enableDiscountCheckbox

        DisplayOrderDetailAndDiscountInListview()

        ' Both flags are cleared so that the user's later checkbox clicks are processed.
        bolLoadForm = False
        bolSkipCheckMemberChange = False
    End Sub

#End Region

#Region "1.Member,2.Staff Discount Dialog"
    ''' <summary>
    ''' Opens the modal dialog for the chosen discount type and replaces _transDetail with the
    ''' transaction the dialog returns, then rebuilds the list. Coupon, voucher, combined and
    ''' e-coupon all share frmCouponVoucherDiscount, and member and staff share
    ''' frmMemberStaffDiscount.
    ''' </summary>
    Private Sub DisplayDiscountDialog(ByVal discountTypeToShow As DiscountType)

        Select Case discountTypeToShow
            Case DiscountType.VoucherDiscount
                Dim clsVoucherDiscount As New frmCouponVoucherDiscount(clsVariable, _transDetail, DiscountType.VoucherDiscount)

                clsVoucherDiscount.ShowDialog()
                _transDetail = clsVoucherDiscount.TransactionDetail
            Case DiscountType.CouponDiscount
                Dim clsCouponDiscount As New frmCouponVoucherDiscount(clsVariable, _transDetail, DiscountType.CouponDiscount)

                clsCouponDiscount.ShowDialog()
                _transDetail = clsCouponDiscount.TransactionDetail
            Case DiscountType.CouponVoucherDiscount
                Dim clsCouponVoucherDiscount As New frmCouponVoucherDiscount(clsVariable, _transDetail, DiscountType.CouponVoucherDiscount)

                clsCouponVoucherDiscount.ShowDialog()
                _transDetail = clsCouponVoucherDiscount.TransactionDetail
            Case DiscountType.ECoupon
                Dim clsEVoucherDiscount As New frmCouponVoucherDiscount(clsVariable, _transDetail, DiscountType.ECoupon)

                clsEVoucherDiscount.ShowDialog()
                _transDetail = clsEVoucherDiscount.TransactionDetail
            Case DiscountType.MemberDiscount
                Dim clsMemberDiscount As New frmMemberStaffDiscount(clsVariable, _transDetail, DiscountType.MemberDiscount)

                clsMemberDiscount.ShowDialog()

                _transDetail = clsMemberDiscount.TransactionDetail
            Case DiscountType.EmployeeDiscount
                Dim clsStaffDiscount As New frmMemberStaffDiscount(clsVariable, _transDetail, DiscountType.EmployeeDiscount)

                clsStaffDiscount.ShowDialog()

                _transDetail = clsStaffDiscount.TransactionDetail
            Case DiscountType.OtherDiscount

                ' Without the special-discount permission the method returns before the dialog
                ' opens and before any rebuild, so the list stays as it was.
                If CalculateDiscountModule.IsStaffHasOtherAmountDiscountPermission(clsVariable, False) = False Then
                    Exit Sub
                End If

                Dim clsOtherAmountDiscount As New frmOtherDiscount(clsVariable, _transDetail, _discountStaffID)

                clsOtherAmountDiscount.ShowDialog()

                _transDetail = clsOtherAmountDiscount.TransactionDetail

        End Select

        ' Runs after every dialog, whether or not anything changed, which also recalculates the
        ' transaction summary.
        DisplayOrderDetailAndDiscountInListview()

    End Sub

    Private Sub cmdCouponDiscount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCouponDiscount.Click
        DisplayDiscountDialog(DiscountType.CouponDiscount)
    End Sub

    ''' <summary>
    ''' The combined coupon/voucher button is the one SetDiscountButtonPosition shows for both
    ''' coupon and voucher types.
    ''' </summary>
    Private Sub cmdCouponVoucherDiscount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCouponVoucherDiscount.Click
        DisplayDiscountDialog(DiscountType.CouponVoucherDiscount)
    End Sub

    Private Sub cmdVoucherDiscount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdVoucherDiscount.Click
        DisplayDiscountDialog(DiscountType.VoucherDiscount)
    End Sub

    Private Sub cmdStaffDiscount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStaffDiscount.Click
        DisplayDiscountDialog(DiscountType.EmployeeDiscount)
    End Sub

    Private Sub cmdOtherDiscount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOtherDiscount.Click
        DisplayDiscountDialog(DiscountType.OtherDiscount)
    End Sub

    Private Sub cmdMemberDiscount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMemberDiscount.Click
        DisplayDiscountDialog(DiscountType.MemberDiscount)
    End Sub
    Private Sub cmdEVoucherDiscount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEVoucherDiscount.Click
        DisplayDiscountDialog(DiscountType.ECoupon)
    End Sub
    ''' <summary>
    ''' Only lists current promotions; the transaction is left unchanged, so the discount list is
    ''' not rebuilt.
    ''' </summary>
    Private Sub xcmdListPromotion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdListPromotion.Click
        Dim frmLtPromotion As New frmListPromotion(clsVariable)
        frmLtPromotion.ShowDialog()
    End Sub

#End Region

#Region "3.Other Discount Dialog"

    Private Sub chkSkipPriceDiscount_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSkipPriceDiscount.CheckedChanged


    End Sub

    ''' <summary>
    ''' Applies or removes the member discount when the user toggles the checkbox. After the guards
    ''' and optional authorization, unchecking reloads the member promotion and checking clears the
    ''' member price group. The discount is then recalculated from member discount onward and the
    ''' list rebuilt, and the change is logged with the sale total from before the recalculation.
    ''' </summary>
    Private Sub chkSkipMemberDiscount_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSkipMemberDiscount.CheckedChanged
        Dim clsAuthorizeData As New Data_POSAuthorize
        Dim authorizeProgramRequire As Boolean, boolAuthorizeComplete As Boolean

        ' Ignores changes made while the form loads.
        If bolLoadForm = True Then
            Exit Sub
        End If

        ' Consumes the one-shot flag set when a failed authorization flips the checkbox back; that
        ' flip raises this event again, and this exit stops it from being handled as a user
        ' change.
        If bolSkipCheckMemberChange = True Then
            bolSkipCheckMemberChange = False
            Exit Sub
        End If

        ' Without a member on the transaction there is nothing to skip, so the handler returns and
        ' the checkbox keeps the user's change.
        If _transDetail.TransactionDiscountDetail.MemberDiscountID <= 0 Then
            Exit Sub
        End If

        ' Authorization is required only when the property lookup, which defaults to
        ' NOT_AUTHORIZE_FUNCTION_OF_PROPERTY, returns HAS_FUNCTION_OF_PROPERTY.
        If ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, PROGRAM_PROPERTY.AUTHORIZE_FOR_SKIP_CALCULATE_SERVICE_CHARGE, PROGRAM_PROPERTY_VALUE.NOT_AUTHORIZE_FUNCTION_OF_PROPERTY) = PROGRAM_PROPERTY_VALUE.HAS_FUNCTION_OF_PROPERTY Then
            authorizeProgramRequire = True
        Else
            authorizeProgramRequire = False
        End If

        boolAuthorizeComplete = True

        ' Without required authorization, the logged-in staff member is recorded as the authorizer
        ' with an empty reason.
        If authorizeProgramRequire = False Then
            clsAuthorizeData.AuthorizeStaffID = clsUtilData.POSStaffData.iStaffID
            clsAuthorizeData.ReasonText = ""
        Else

            clsAuthorizeData = AuthorizeStaffPermission(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSStaffData.iStaffID, "SkipCalculateMemberDiscount", True, True, (POSActionAuthorizeType.SkipServiceCharge))

            ' An AuthorizeStaffID of -1 means authorization was not given. The checkbox is flipped
            ' back and, through bolSkipCheckMemberChange, the event this flip raises is ignored.
            If clsAuthorizeData.AuthorizeStaffID = -1 Then
                bolSkipCheckMemberChange = True
                chkSkipMemberDiscount.Checked = (chkSkipMemberDiscount.Checked = False)
                Exit Sub
            End If

        End If

        ' Unchecked means the member discount applies again, so the member promotion is reloaded
        ' from the transaction's MemberDiscountID.
        If chkSkipMemberDiscount.Checked = False Then
            CalculateDiscountModule.RetrieveMemberOrStaffPromotionDetailByID(clsVariable, _transDetail, _transDetail.TransactionDiscountDetail.MemberDiscountID, DiscountType.MemberDiscount)
        Else
            _transDetail.TransactionDiscountDetail.MemberPriceGroupID = 0
        End If

        Dim mamSaleTotalPriceBeforeSkipMemberDiscount As Decimal
        Dim str As String = ""

        ' Read from the summary that the last list rebuild computed, so it holds the total from
        ' before this change.
        mamSaleTotalPriceBeforeSkipMemberDiscount = _transDetail.TransactionSummary.fTotalSalePrice

        ' str is the message argument of the calculation call.
        CalculateDiscountModule.CalculateDiscountForNormalTransaction(clsVariable, _transDetail, DiscountType.MemberDiscount, True, str)

        DisplayOrderDetailAndDiscountInListview()


        If boolAuthorizeComplete = True Then
            Dim transactionType As Integer, returnValue As Integer

            transactionType = ENUM_TRANSACTION_TYPE_FOR_CALCULATE_DISCOUNT.Promotion_Type_Member_Discount

            ' Unchecked releases the skip and checked records a skip; the history row also gets
            ' the authorizer and the reasons.
            If chkSkipMemberDiscount.Checked = False Then
                returnValue = ENUM_RETURN_VALUE_FOR_SKIP_CAL_PRICE_TRANSACTION.Release_Skip_Calculate_Type
            Else
                returnValue = ENUM_RETURN_VALUE_FOR_SKIP_CAL_PRICE_TRANSACTION.Skip_Calculate_Type
            End If

            CalculateDiscountModule.SaveSkipCalculatePriceToHistoryTable(clsVariable, _transDetail, mamSaleTotalPriceBeforeSkipMemberDiscount, returnValue, clsAuthorizeData.AuthorizeStaffID, clsAuthorizeData.AllReasonText, transactionType)

        End If

    End Sub
    ''' <summary>
    ''' Shared by Load and both checkbox handlers; see their use there.
    ''' </summary>
    Private bolLoadForm As Boolean, bolSkipCheckMemberChange As Boolean

    ''' <summary>
    ''' Turns service charge on or off for the transaction. Work is done only when the checkbox
    ''' differs from the stored flag. After a failed authorization the checkbox is flipped back, and
    ''' the event this raises finds the two equal again, so the rerun only rebuilds the list and
    ''' logs nothing.
    ''' </summary>
    Private Sub chkCalculateServiceChargeAndVAT_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCalculateServiceCharge.CheckedChanged
        Dim clsAuthorizeData As New Data_POSAuthorize
        Dim authorizeProgramRequire As Boolean, boolAuthorizeComplete As Boolean
        Dim mamSumTotalSalePriceBeforeSkipDiscount As Decimal


        If bolLoadForm = True Then
            Exit Sub
        End If

        If ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, PROGRAM_PROPERTY.AUTHORIZE_FOR_SKIP_CALCULATE_SERVICE_CHARGE, PROGRAM_PROPERTY_VALUE.NOT_AUTHORIZE_FUNCTION_OF_PROPERTY) = PROGRAM_PROPERTY_VALUE.HAS_FUNCTION_OF_PROPERTY Then
            authorizeProgramRequire = True
        Else
            authorizeProgramRequire = False
        End If

        ' When the checkbox already matches the transaction flag, nothing is authorized, stored or
        ' logged, but the list is still rebuilt below.
        If chkCalculateServiceCharge.Checked <> _transDetail.TransactionDiscountDetail.IsCalculateServiceCharge Then
            boolAuthorizeComplete = True

            If authorizeProgramRequire = False Then
                clsAuthorizeData.AuthorizeStaffID = clsUtilData.POSStaffData.iStaffID
                clsAuthorizeData.ReasonText = ""
            Else

                clsAuthorizeData = AuthorizeStaffPermission(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSStaffData.iStaffID, "SkipCalculateServiceCharge", True, True, (POSActionAuthorizeType.SkipServiceCharge))

                If clsAuthorizeData.AuthorizeStaffID = -1 Then
                    ' Reverting the checkbox raises this handler again, and since the checkbox
                    ' then matches the stored flag, that run takes the Else branch.
                    chkCalculateServiceCharge.Checked = (chkCalculateServiceCharge.Checked = False)
                    Exit Sub
                End If
            End If

            'Update service charge flag in transaction
            _transDetail.TransactionDiscountDetail.IsCalculateServiceCharge = chkCalculateServiceCharge.Checked
            POSDiscountMySQL.UpdateIsCalculateServiceChargeAndIsCalculateExcludeVATInOrderTransacion(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionID, _transDetail.ComputerID, chkCalculateServiceCharge.Checked, False)
        Else
            boolAuthorizeComplete = False
        End If

        ' Still the summary from the previous rebuild, so it is the total from before the flag
        ' change.
        mamSumTotalSalePriceBeforeSkipDiscount = _transDetail.TransactionSummary.fTotalSalePrice

        ' The rebuild recalculates the summary with the new service charge flag.
        DisplayOrderDetailAndDiscountInListview()
        If boolAuthorizeComplete = True Then
            Dim transactionType As Integer, returnValue As Integer

            transactionType = ENUM_TRANSACTION_TYPE_FOR_CALCULATE_DISCOUNT.Promotion_Type_Service_Charge

            ' Charging service releases the skip; not charging records a skip.
            If _transDetail.TransactionDiscountDetail.IsCalculateServiceCharge = True Then
                returnValue = ENUM_RETURN_VALUE_FOR_SKIP_CAL_PRICE_TRANSACTION.Release_Skip_Calculate_Type
            Else
                returnValue = ENUM_RETURN_VALUE_FOR_SKIP_CAL_PRICE_TRANSACTION.Skip_Calculate_Type

            End If

            CalculateDiscountModule.SaveSkipCalculatePriceToHistoryTable(clsVariable, _transDetail, mamSumTotalSalePriceBeforeSkipDiscount, returnValue, clsAuthorizeData.AuthorizeStaffID, clsAuthorizeData.AllReasonText, transactionType)
        End If

    End Sub

    ''' <summary>
    ''' Turns redeemed points into coupons or vouchers and applies them. Expired entries are
    ''' skipped, and any that fail to apply are deleted again. The discount calculation then starts
    ''' from the highest-priority type that actually received new data, and the list is rebuilt only
    ''' when that calculation succeeds.
    ''' </summary>
    Private Sub cmdRedeemCouponVoucherDiscount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRedeemCouponVoucherDiscount.Click
        Dim listCouponVoucher As New List(Of NextReceiptCouponVoucher_Data)
        Dim i As Integer
        Dim redeemMemberID As Integer

        ' Stops when the module reports that the discount function cannot be used for this
        ' transaction.
        If CalculateDiscountModule.CanUseThisDiscountFunction(clsVariable, _transDetail, False, ManageOrderOperation.DisplayDiscountManagement) = False Then
            Exit Sub
        End If

        listCouponVoucher = POSRewardAndRedeemPoint.RedeemPointDiscountInTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail, redeemMemberID)

        ' With nothing redeemed, no discount is recalculated and the list stays as it was.
        If listCouponVoucher.Count = 0 Then
            Exit Sub
        End If

        ' Each flag records that a discount of that type was newly applied here; together they
        ' choose where the recalculation starts.
        Dim ignoreCheckEnableMemberDiscount As Boolean
        Dim ignoreCheckEnableCouponDiscount As Boolean
        Dim ignoreCheckEnableVoucherDiscount As Boolean

        ignoreCheckEnableMemberDiscount = False
        ignoreCheckEnableCouponDiscount = False
        ignoreCheckEnableVoucherDiscount = False
        ' A redeemMemberID different from the transaction's member ID switches the member: 0 clears
        ' member data, and any other value loads that member's promotion. The result is then
        ' written to the transaction record.
        If redeemMemberID <> _transDetail.TransactionDiscountDetail.MemberDiscountID Then
            ignoreCheckEnableMemberDiscount = True
            If redeemMemberID = 0 Then
                _transDetail.TransactionDiscountDetail.ClearMemberDiscountData()
            Else
                ' TransactionDetail returns _transDetail, so the member promotion is loaded into
                ' the same transaction used below.
                CalculateDiscountModule.RetrieveMemberOrStaffPromotionDetailByID(clsVariable, TransactionDetail, redeemMemberID, DiscountType.MemberDiscount)
            End If


            'Update member data in transaction
            POSDiscountMySQL.UpdateMemberDataInTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionID, _transDetail.ComputerID, redeemMemberID, _transDetail.TransactionDiscountDetail.MemberPriceGroupID, _transDetail.TransactionDiscountDetail.MemberName)
        End If

        For Each couponVoucherData As NextReceiptCouponVoucher_Data In listCouponVoucher
            ' An expiry equal to the default date literal counts as no expiry; any other expiry
            ' earlier than POSCurrentDate is skipped and left as it is. Example: an expiry of
            ' yesterday is skipped, and one of today is still used.
            If couponVoucherData.ExpireDate = #12:00:00 AM# Or couponVoucherData.ExpireDate >= clsUtilData.POSCurrentDate Then

                Select Case couponVoucherData.TypeID
                    Case POSCreateCouponVoucherNo.CREATE_NOTE_TYPE.Coupon

                        ' When the coupon cannot be applied to the transaction, its redeemed
                        ' discount is deleted under the current staff, date and computer.
                        If CalculateDiscountModule.RetrieveCouponPromotionDetailByCouponHeader(clsVariable, _transDetail, couponVoucherData.CouponVoucherNo, "", "", True) = True Then
                            ignoreCheckEnableCouponDiscount = True
                        Else

                            POSRewardAndRedeemPoint.DeleteDiscountFromRedeem(clsVariable.POSDBUtil, clsVariable.POSConn, couponVoucherData.VoucherTypeID, couponVoucherData.CouponVoucherNo, clsUtilData.POSStaffData.iStaffID, clsUtilData.POSCurrentDate, clsUtilData.POSComputerID)
                        End If
                    Case POSCreateCouponVoucherNo.CREATE_NOTE_TYPE.Voucher

                        ' Same as the coupon case: a voucher that cannot be applied has its
                        ' redeemed discount deleted.
                        If CalculateDiscountModule.RetrieveVoucherPromotionDetailByVoucherHeader(clsVariable, _transDetail, couponVoucherData.CouponVoucherNo, "", "", True, False, False, New POSEVoucherModule.EVoucher_Data) = True Then
                            ignoreCheckEnableVoucherDiscount = True
                        Else
                            POSRewardAndRedeemPoint.DeleteDiscountFromRedeem(clsVariable.POSDBUtil, clsVariable.POSConn, couponVoucherData.VoucherTypeID, couponVoucherData.CouponVoucherNo, clsUtilData.POSStaffData.iStaffID, clsUtilData.POSCurrentDate, clsUtilData.POSComputerID)
                        End If
                End Select

            End If

        Next

        ' Picks the first type in priority order that received new data; otherwise the first
        ' priority entry, or voucher when the priority list is empty. Example: priority [Member,
        ' Voucher, Coupon] with only a coupon applied gives Coupon, and with nothing applied gives
        ' Member.
        Dim calculateDiscountType As DiscountType

        If clsUtilData.CalculateDiscountPriority.Count > 0 Then
            calculateDiscountType = clsUtilData.CalculateDiscountPriority(0)
        Else
            calculateDiscountType = DiscountType.VoucherDiscount
        End If

        For i = 0 To clsUtilData.CalculateDiscountPriority.Count - 1
            Select Case clsUtilData.CalculateDiscountPriority(i)
                Case DiscountType.MemberDiscount
                    If ignoreCheckEnableMemberDiscount = True Then
                        calculateDiscountType = DiscountType.MemberDiscount
                        Exit For
                    End If
                Case DiscountType.CouponDiscount
                    If ignoreCheckEnableCouponDiscount = True Then
                        calculateDiscountType = DiscountType.CouponDiscount
                        Exit For
                    End If
                Case DiscountType.VoucherDiscount

                    If ignoreCheckEnableVoucherDiscount = True Then
                        calculateDiscountType = DiscountType.VoucherDiscount
                        Exit For
                    End If
            End Select

        Next

        Dim messageError As String

        messageError = ""
        ' On failure the message is shown and the list is not rebuilt, although any member change
        ' above has already been written to the transaction record.
        If CalculateDiscountModule.CalculateDiscountForNormalTransaction(clsVariable, _transDetail, calculateDiscountType, True, messageError) = False Then
            MessageDialog(messageError, POSLanguageFunction.GetLanguageText(12, 22, "Error"), MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        DisplayOrderDetailAndDiscountInListview()

    End Sub

    ''' <summary>
    ''' Opens the member promotion package dialog for the transaction's member and rebuilds the list
    ''' only when the dialog reports that it changed data.
    ''' </summary>
    Private Sub cmdPromotionPackageDiscount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPromotionPackageDiscount.Click

        ' Returns when the transaction has no member, even if the button is visible.
        If _transDetail.TransactionDiscountDetail.MemberDiscountID = 0 Then
            Exit Sub
        End If
        Dim frmPP As New frmMemberPromotionPackageDiscount(clsVariable, _transDetail, _transDetail.TransactionDiscountDetail.MemberDiscountID, _transDetail.TransactionDiscountDetail.MemberCode, _transDetail.TransactionDiscountDetail.MemberName)
        frmPP.ShowDialog()

        If frmPP.IsUpdateData = True Then
            DisplayOrderDetailAndDiscountInListview()
        End If
    End Sub

#End Region
End Class
