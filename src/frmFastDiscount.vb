' Shows the order lines of one open transaction with their discounts and totals, and lets staff
' switch fast discounts (member, staff, coupon, voucher, fixed or percent amount) plus skip member
' discount, service charge and exclude-VAT on or off. fastDiscountButtonList holds every fast
' discount and its selected/enabled state, and LoadFastDiscount pages it onto 22 fixed buttons,
' each button's Tag holding the list index it shows. Each change writes to the shared
' Data_TransactionDetail, runs CalculateDiscountForNormalTransaction or RefreshDiscountPrice, and
' then DisplayOrderDetailAndDiscountInListview rebuilds the listview from the recalculated data.
' The Load handler must set the button colours and build the list before any button is painted. It
' also raises a guard flag so that checkbox events fired while it sets up the form do nothing.
Imports System.IO
Imports FrontUtil
Imports POSTypeClass
Imports POSTypeClass.clsProductExtraData
Imports pRoMiSeProgramProperty
Imports pRoMiSeProgramProperty.ProgramPropertyFunction
Imports pRoMiSeUtil
Imports POSTypeClass.clsTypeDefine
Imports POSTypeClass.Data_POSAuthorize
Imports POSTypeClass.Data_OrderTransaction
Imports POSTypeClass.Data_OrderSelectPromotion
Imports POSTypeClass.Data_OrderIdentityAndMemberData
Imports POSTypeClass.Data_OrderDetail
Imports POSTypeClass.OrderDetail_Data
Imports POSTypeClass.Data_DiscountSummaryByPromotionName
Friend Class frmFastDiscount

    ''' <summary>
    ''' The transaction this form works on. Every handler changes this same object in place, so the
    ''' caller sees all discount changes through TransactionDetail once the form closes.
    ''' </summary>
    Private _transDetail As POSTypeClass.Data_TransactionDetail

    ''' <summary>
    ''' Read-only access to the transaction passed to the constructor; the caller reads it after the
    ''' dialog closes.
    ''' </summary>
    Public ReadOnly Property TransactionDetail() As POSTypeClass.Data_TransactionDetail
        Get
            Return _transDetail
        End Get
    End Property

    Private clsVariable As ClassGlobalVariable

    ''' <summary>
    ''' Design size of the form before AdjustSizeByScreenResolution scales it to the current screen
    ''' in the constructor.
    ''' </summary>
    Private Const FORM_WIDTH As Integer = 957
    Private Const FORM_HEIGHT As Integer = 654

    'Fast Discount
    Private fastDiscountButtonList As List(Of DiscountButton_Data)
    ''' <summary>
    ''' Number of physical fast-discount buttons (cmdFastDiscount1 to cmdFastDiscount22) on
    ''' pnlFastDiscountButton; the width of one page in LoadFastDiscount and of the repaint window
    ''' in the enable/unselect helpers.
    ''' </summary>
    Private Const NUMBERBUTTON_OF_FASTDISCOUNT As Integer = 22

    ''' <summary>
    ''' These positions match the order in which InsertDataIntoListview adds subitems; index 0 is
    ''' the item's own empty text, so the product name sits at 1 and the order ID at 6.
    ''' </summary>
    Private Const POS_ORDERNAME As Integer = 1
    Private Const POS_AMOUNT As Integer = 2
    Private Const POS_TOTALPRICE As Integer = 3
    Private Const POS_ORDERDISCOUNT As Integer = 4
    Private Const POS_SALEPRICE As Integer = 5
    Private Const POS_ORDERID As Integer = 6

    ''' <summary>
    ''' The A/B colour pairs for a button's normal and selected look. SetColorInXPButton copies them
    ''' onto a button, and the Load handler sets them before any button is painted.
    ''' </summary>
    Private buttonColor_NormalA As Color
    Private buttonColor_NormalB As Color
    Private buttonColor_SelectA As Color
    Private buttonColor_SelectB As Color

    'สำหรับการตรวจสอบสิทธิพนักงาน ถ้าลด หรือ ยกเลิก ส่วนลด พนักงาน เพราะเป็นกรณีคิดเท่าไหร่ ให้ได้เท่านั้น เลยไม่ต้องเช็คอีก
    Private bolSkipCheckOtherDiscountPermission As Boolean

    ''' <summary>
    ''' Set just before the code changes chkSkipMemberDiscount itself, so that the CheckedChanged
    ''' event it raises does not run the permission check and recalculation again.
    ''' </summary>
    Private bolSkipCheckMemberChange As Boolean

    ''' <summary>
    ''' Builds the form around an existing transaction. Nothing is calculated or shown here; that
    ''' waits for the Load event.
    ''' </summary>
    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable, ByVal transDetail As POSTypeClass.Data_TransactionDetail)

        ' This call is required by the designer.
        InitializeComponent()

        Me.BackColor = System.Drawing.Color.Lavender
        ' Scales the form, the button panel, the order group box and the listview columns from the
        ' design size to the screen resolution; InitializeComponent must run first so the controls
        ' exist.
        Me.Size = clsAdjustFormAndControl.AdjustForm.AdjustSizeByScreenResolution(New Size(FORM_WIDTH, FORM_HEIGHT))
        clsAdjustFormAndControl.AdjustForm.AdjustControlByScreenResolution(pnlFastDiscountButton)
        clsAdjustFormAndControl.AdjustForm.AdjustControlByScreenResolution(grbOrderDetail)
        clsAdjustFormAndControl.AdjustForm.AdjustColumnInListviewByScreenResolution(lvwDisplayOrderDetail)

        ' Keeps references only; the transaction is not copied, so edits made later by this form
        ' go to the caller's object.
        clsVariable = clsGlobalVariable
        _transDetail = transDetail

        ' Captions have to be in place before the form is shown.
        SetTextInControl()
    End Sub

    ''' <summary>
    ''' Fills every caption and column header from the language table, with a default text given in
    ''' each call.
    ''' </summary>
    Private Sub SetTextInControl()
        cmdClearAllDiscount.Text = POSLanguageFunction.GetLanguageText(13, 1, "ยกเลิกส่วนลดทั้งหมด")
        cmdCancel.Text = POSLanguageFunction.GetLanguageText(13, 2, "Close")

        chdProductName.Text = POSLanguageFunction.GetLanguageText(13, 3, "          รายการ")
        chdProductAmount.Text = POSLanguageFunction.GetLanguageText(13, 4, "  จำนวน")
        chdTotalPrice.Text = POSLanguageFunction.GetLanguageText(13, 5, "ราคารวม ")
        chdCurrentDiscountPrice.Text = POSLanguageFunction.GetLanguageText(13, 6, "ส่วนลด")
        chdSalePrice.Text = POSLanguageFunction.GetLanguageText(13, 7, "ราคาขายจริง  ")

        chkSkipPriceDiscount.Text = POSLanguageFunction.GetLanguageText(13, 8, "ไม่คิดส่วนลดราคา")
        chkSkipMemberDiscount.Text = POSLanguageFunction.GetLanguageText(13, 9, "ไม่คิดส่วนลดสมาชิก")

        chkCalculateServiceCharge.Text = POSLanguageFunction.GetLanguageText(13, 15, "คิด Service Charge")

        lblTotal.Text = POSLanguageFunction.GetLanguageText(13, 10, "ราคารวมทั้งหมด")

        lblHeader.Text = POSLanguageFunction.GetLanguageText(13, 11, "ส่วนลดสินค้า")
        Me.Text = POSLanguageFunction.GetLanguageText(13, 12, "ส่วนลดสินค้า")
    End Sub

    ''' <summary>
    ''' Rebuilds the whole listview from the current transaction: one row per live order with its
    ''' discount, then sub total, voucher, other discount, service charge, other income, VAT, exempt
    ''' VAT, grand total and a promotion summary. Every handler that changes a discount calls it
    ''' last, and it also recalculates TransactionSummary, so it must run after the discount
    ''' calculation and not before.
    ''' </summary>
    Private Sub DisplayOrderDetailAndDiscountInListview()
        Dim dtDiscountData As DataTable
        ' One row per order, keyed by OrderID, with each kind of discount in its own column
        ' (member, coupon, staff, price promotion, other, percent, voucher) and CalculatePrice.
        dtDiscountData = CalculateDiscountModule.GetAndSetOrderDetailForDisplayOrderDetail(clsVariable, _transDetail, "")

        ' The summary is recalculated here so that every footer row below (service charge, VAT,
        ' grand total, promotion list) matches the freshly calculated discounts.
        _transDetail.TransactionSummary = RefreshTransactionModule.CalculateAndDisplayTransactionSummaryForTransaction(clsVariable, _transDetail, False)

        Dim itemForeColor As Color
        Dim bChk As Boolean
        Dim childProductName As String
        Dim orderPriceTotal As Decimal
        Dim orderDiscountTotal As Decimal
        Dim orderSalePriceTotal As Decimal
        Dim orderAmountTotal As Decimal
        Dim orderPriceBeforeDiscount As Decimal
        Dim discountPrice As Decimal
        Dim priceBeforeDiscount As Decimal
        Dim salePrice As Decimal

        ' When set prices are shown on the set parent, each child's discounts and price are first
        ' added onto its parent's row and then set to zero on the child. The set then shows as one
        ' priced line and the children as zero lines.
        If clsUtilData.POSDisplayPriceAtProductSetParent = True Then

            For Each OrderDetail As Data_OrderDetail In _transDetail.OrderList
                Select Case OrderDetail.iProductSetType
                    Case EnumProductSetType.ProductSetType_Parent, EnumProductSetType.ProductSetType_ParentAndShow, EnumProductSetType.ProductSetType_ParentAndShowOnlyParentName
                        childProductName = ""
                        For Each OrderDetail2 As Data_OrderDetail In _transDetail.OrderList
                            ' Children are found by iOrderLinkID pointing at the parent's
                            ' iOrderID; comment lines are left out. The IDs are collected as text
                            ' for a DataTable IN filter.
                            If OrderDetail2.iOrderLinkID = OrderDetail.iOrderID And OrderDetail2.bIsComment = False Then
                                childProductName = childProductName & OrderDetail2.iOrderID & ", "
                            End If
                        Next

                        If childProductName <> "" Then
                            Dim drArr As DataRow() = dtDiscountData.Select("OrderID = " & OrderDetail.iOrderID)
                            If drArr.Length <> 0 Then
                                ' Removes the trailing ", " so the filter is valid. For example,
                                ' children 11 and 12 build "11, 12, ", which becomes "11, 12" and
                                ' then the filter OrderID IN (11, 12).
                                childProductName = Mid(childProductName, 1, Len(childProductName) - 2)

                                'เอาค่า Child รวมใส่ Parent แล้วค่อยกำหนด 0 ทีหลัง
                                Dim dtChildArr As DataRow() = dtDiscountData.Select("OrderID IN (" & childProductName & ") ")
                                Dim i As Integer
                                For i = 0 To dtChildArr.Length - 1
                                    ' Parent first matched drArr(0); every discount column and
                                    ' CalculatePrice of each child row is added onto it. For
                                    ' example, a parent MemberDiscount of 5 with children of 2 and
                                    ' 3 becomes 10.
                                    drArr(0)("PricePromotionDiscount") += dtChildArr(i)("PricePromotionDiscount")
                                    drArr(0)("EachProductOtherDiscount") += dtChildArr(i)("EachProductOtherDiscount")
                                    drArr(0)("OtherPercentDiscount") += dtChildArr(i)("OtherPercentDiscount")
                                    drArr(0)("MemberDiscount") += dtChildArr(i)("MemberDiscount")
                                    drArr(0)("StaffDiscount") += dtChildArr(i)("StaffDiscount")
                                    drArr(0)("CouponDiscount") += dtChildArr(i)("CouponDiscount")

                                    drArr(0)("CalculatePrice") += dtChildArr(i)("CalculatePrice")
                                    drArr(0)("VoucherDiscount") += dtChildArr(i)("VoucherDiscount")
                                Next
                            End If
                        End If
                End Select
            Next

            ' Second pass, after every parent has taken its children's values: child and
            ' invisible-child rows are set to zero so the amounts are not counted twice in the
            ' totals below.
            For Each OrderDetail As Data_OrderDetail In _transDetail.OrderList
                Select Case OrderDetail.iProductSetType
                    Case EnumProductSetType.ProductSet_Child, EnumProductSetType.ProductSet_InvisibleChild
                        Dim drArr As DataRow() = dtDiscountData.Select("OrderID = " & OrderDetail.iOrderID)
                        If drArr.Length <> 0 Then
                            drArr(0)("PricePromotionDiscount") = 0
                            drArr(0)("EachProductOtherDiscount") = 0
                            drArr(0)("OtherPercentDiscount") = 0
                            drArr(0)("MemberDiscount") = 0
                            drArr(0)("StaffDiscount") = 0
                            drArr(0)("CouponDiscount") = 0

                            drArr(0)("CalculatePrice") = 0
                            drArr(0)("VoucherDiscount") = 0
                        End If
                End Select
            Next


        End If


        ' The totals are reset because they are summed row by row below. salePrice here only
        ' builds up the voucher discount, which decides whether the voucher summary rows are
        ' shown.
        lvwDisplayOrderDetail.Items.Clear()
        salePrice = 0
        orderDiscountTotal = 0
        orderPriceTotal = 0
        orderSalePriceTotal = 0

        For Each OrderDetail As Data_OrderDetail In _transDetail.OrderList

            ' Comment and cancelled orders get no row and do not count toward the sub total.
            Select Case OrderDetail.iOrderStatus
                Case EnumTransactionOrderStatus.Order_Comment, EnumTransactionOrderStatus.Order_Cancel
                    bChk = False
                Case Else
                    bChk = True
            End Select

            If bChk = True Then
                Dim drArr As DataRow() = dtDiscountData.Select("OrderID = " & OrderDetail.iOrderID)
                ' An order with no row in the discount table shows a zero discount and its own
                ' fTotalPrice as the price after discount.
                If drArr.Length = 0 Then
                    discountPrice = 0

                    priceBeforeDiscount = OrderDetail.fTotalPrice
                Else
                    ' Discount column = member + coupon + staff + price promotion + per-product
                    ' other + percent discount; the voucher discount is not part of it.
                    discountPrice = drArr(0)("MemberDiscount") + drArr(0)("CouponDiscount") + drArr(0)("StaffDiscount") + drArr(0)("PricePromotionDiscount") + drArr(0)("EachProductOtherDiscount") + drArr(0)("OtherPercentDiscount")
                    ' The voucher discount is added back onto CalculatePrice so the row's final
                    ' price shows the amount before the voucher. The voucher is then listed apart
                    ' in the footer whenever any order carries one.
                    priceBeforeDiscount = drArr(0)("CalculatePrice") + drArr(0)("VoucherDiscount")

                    'จะบวก Voucher เพิ่มให้ เพราะตัดออกไปแล้ว
                    salePrice += drArr(0)("VoucherDiscount")
                End If

                ' Waiting, previewed-not-printed and bonus orders show in blue, everything else in
                ' black.
                Select Case OrderDetail.iOrderStatus
                    Case EnumTransactionOrderStatus.Order_WaitPreview, EnumTransactionOrderStatus.Order_PreviewButNotPrint, EnumTransactionOrderStatus.Order_Bonus
                        itemForeColor = System.Drawing.Color.Blue
                    Case EnumTransactionOrderStatus.Order_Comment, EnumTransactionOrderStatus.Order_Cancel
                        itemForeColor = System.Drawing.Color.Red
                    Case Else
                        itemForeColor = System.Drawing.Color.Black
                End Select


                ' The "total price" column depends on the calculation basis: by total price it is
                ' amount times unit retail price (3 × 40 = 120); otherwise it is the order's
                ' stored fTotalPrice.
                If _transDetail.TransactionDiscountDetail.CalculateDiscountFrom = CalculateDiscountProductBy.ByTotalPrice Then
                    orderPriceBeforeDiscount = OrderDetail.fAmount * OrderDetail.fRetailPricePerUnit
                Else
                    orderPriceBeforeDiscount = OrderDetail.fTotalPrice
                End If

                ' Column order: name, amount, total price (orderPriceBeforeDiscount), discount
                ' (discountPrice), final price (priceBeforeDiscount), order ID.
                InsertDataIntoListview(GetDisplayProductNameFromData_OrderDetail(clsVariable, OrderDetail), _
                                       Format(OrderDetail.fAmount, clsUtilData.StringFormat_Amount), _
                                       Format(orderPriceBeforeDiscount, clsUtilData.StringFormat_Price), _
                                       Format(discountPrice, clsUtilData.StringFormat_Price), _
                                       Format(priceBeforeDiscount, clsUtilData.StringFormat_Price), _
                                       OrderDetail.iOrderID, _
                                       itemForeColor)

                ' orderSalePriceTotal sums the total-price column and orderPriceTotal sums the
                ' final-price column, so the Sub Total row lines up with the columns above it.
                orderAmountTotal += OrderDetail.fAmount
                orderSalePriceTotal += orderPriceBeforeDiscount
                orderDiscountTotal += discountPrice
                orderPriceTotal += priceBeforeDiscount

            End If

        Next

        'Display Sub Total
        itemForeColor = System.Drawing.Color.Blue
        ' Footer rows use order ID -1 so they can be told apart from real orders; rows of empty
        ' strings act as visual spacers.
        InsertDataIntoListview("", "", "", "", "", -1, itemForeColor)
        InsertDataIntoListview(POSLanguageFunction.GetLanguageText(14, 32, "Sub Total"), _
                                   Format(orderAmountTotal, clsUtilData.StringFormat_Amount), _
                                   Format(orderSalePriceTotal, clsUtilData.StringFormat_Price), _
                                   Format(orderDiscountTotal, clsUtilData.StringFormat_Price), _
                                   Format(orderPriceTotal, clsUtilData.StringFormat_Price), _
                                   -1, itemForeColor)

        'show VoucherDiscount Summary 
        itemForeColor = System.Drawing.Color.Black
        ' Only when some order carried a voucher discount: each voucher promotion in the summary
        ' is listed as a negative amount in the final-price column.
        If salePrice <> 0 Then
            InsertDataIntoListview("", "", "", "", "", -1, itemForeColor)

            For Each orderPromo As Data_DiscountSummaryByPromotionName In _transDetail.TransactionSummary.SummaryByPromotionNameList
                If orderPromo.PromotionTypeID = EnumPromotionType.VoucherDiscount Then
                    InsertDataIntoListview(orderPromo.PromotionName, "", "", "", Format(-orderPromo.PromotionDiscountPrice, clsUtilData.StringFormat_Price), _
                       -1, itemForeColor)
                End If
            Next
        End If

        'Display OtherPrice
        If _transDetail.TransactionDiscountDetail.OtherAmountDiscount > 0 Then
            ' The bill-level fixed discount appears as one negative line; a percent discount is
            ' already inside the per-row discount column.
            InsertDataIntoListview("", "", "", "", "", -1, itemForeColor)

            InsertDataIntoListview(POSLanguageFunction.GetLanguageText(14, 5, "ส่วนลดอื่นๆ"), "", "", "", _
                                       Format(-_transDetail.TransactionDiscountDetail.OtherAmountDiscount, clsUtilData.StringFormat_Price), _
                                       -1, itemForeColor)
        End If

        'Display VAT price and Service Charge
        If clsUtilData.POSShopProperty("DisplayReceiptVATableType") = EnumPOSShopProperty.VATTypeBreakDown Then

            ' VAT-breakdown layout: service charge is shown without VAT, and one VAT line below
            ' gathers the VAT of service charge, products and other income.
            If _transDetail.TransactionSummary.ServiceCharge.fServiceChargeWithoutVAT > 0 Then
                childProductName = POSLanguageFunction.GetLanguageText(14, 6, "Service charge") & " " & clsUtilData.POSServiceCharge & "%"
                InsertDataIntoListview(childProductName, "", "", "", _
                                                       Format(_transDetail.TransactionSummary.ServiceCharge.fServiceChargeWithoutVAT, _
                                                       clsUtilData.StringFormat_Price), -1, itemForeColor)
            End If

            'แสดง OtherIncome List
            If _transDetail.TransactionSummary.fOtherIncomeSummary > 0 Then
                ' With exactly one other-income entry its own name is shown; with more than one, a
                ' generic label is used and the summed amount is shown.
                If _transDetail.OtherIncomeList.Count = 1 Then
                    childProductName = _transDetail.OtherIncomeList.Item(0).IncomeDisplayName
                Else
                    childProductName = POSLanguageFunction.GetLanguageText(5, 44, "ค่าอื่น ๆ")
                End If
                InsertDataIntoListview(childProductName, "", "", "", Format(_transDetail.TransactionSummary.fOtherIncomeSummary, clsUtilData.StringFormat_Price), -1, itemForeColor)
            End If

            ' priceBeforeDiscount is reused here for the VAT line: service charge VAT field +
            ' product fPriceExcludeVAT + other income VAT. The line appears only when this sum is
            ' above zero.
            priceBeforeDiscount = _transDetail.TransactionSummary.ServiceCharge.fServiceChargeExcludeVAT + _transDetail.TransactionSummary.TransactionProductVAT.fPriceExcludeVAT + _transDetail.TransactionSummary.fOtherIncomeSummaryVAT
            If priceBeforeDiscount > 0 Then
                childProductName = POSLanguageFunction.GetLanguageText(14, 7, "VAT") & " " & clsUtilData.POSShopVAT & "%"
                InsertDataIntoListview(childProductName, "", "", "", _
                                        Format(priceBeforeDiscount, clsUtilData.StringFormat_Price), -1, itemForeColor)
            End If
        Else
            ' Other layout: service charge and other income are shown with VAT included, and
            ' product VAT appears on its own "Exl. VAT" line.
            If _transDetail.TransactionSummary.ServiceCharge.fServiceChargePrice > 0 Then
                childProductName = POSLanguageFunction.GetLanguageText(14, 8, "Service charge(รวม VAT แล้ว)") & " " & Format(clsUtilData.POSServiceCharge, clsUtilData.StringFormat_Percent) & "%"
                InsertDataIntoListview(childProductName, "", "", "", Format(_transDetail.TransactionSummary.ServiceCharge.fServiceChargePrice, _
                                       clsUtilData.StringFormat_Price), -1, itemForeColor)
            End If

            'แสดง OtherIncome List     OtherIncomeSummary
            If _transDetail.TransactionSummary.fOtherIncomeSummary > 0 Then
                If _transDetail.OtherIncomeList.Count = 1 Then
                    childProductName = _transDetail.OtherIncomeList.Item(0).IncomeDisplayName
                Else
                    childProductName = POSLanguageFunction.GetLanguageText(5, 44, "ค่าอื่น ๆ")
                End If
                ' Here the other-income line adds its VAT, unlike the breakdown layout above,
                ' which shows that VAT inside the VAT line.
                InsertDataIntoListview(childProductName, "", "", "", Format(_transDetail.TransactionSummary.fOtherIncomeSummary + _transDetail.TransactionSummary.fOtherIncomeSummaryVAT, clsUtilData.StringFormat_Price), -1, itemForeColor)
            End If

            If _transDetail.TransactionSummary.TransactionProductVAT.fPriceExcludeVAT > 0 Then
                childProductName = POSLanguageFunction.GetLanguageText(14, 9, "Exl. VAT") & " " & Format(clsUtilData.POSShopVAT, clsUtilData.StringFormat_Price) & "%"
                InsertDataIntoListview(childProductName, "", "", "", Format(_transDetail.TransactionSummary.TransactionProductVAT.fPriceExcludeVAT, clsUtilData.StringFormat_Price), -1, itemForeColor)
            End If
        End If

        ' Any non-zero exempt VAT is shown, negative values included.
        If _transDetail.TransactionSummary.fExemptVAT <> 0 Then
            childProductName = POSLanguageFunction.GetLanguageText(14, 35, "Exempt VAT")
            InsertDataIntoListview(childProductName, "", "", "", Format(_transDetail.TransactionSummary.fExemptVAT, clsUtilData.StringFormat_Price), -1, itemForeColor)
        End If

        InsertDataIntoListview("", "", "", "", "", -1, itemForeColor)

        itemForeColor = System.Drawing.Color.Red
        childProductName = POSLanguageFunction.GetLanguageText(13, 10, "ราคารวมทั้งหมด")
        ' Grand total in red; the same value goes to lblSalePrice at the end.
        InsertDataIntoListview(childProductName, "", "", "", Format(_transDetail.TransactionSummary.fGrandTotalPrice, clsUtilData.StringFormat_Price), -1, itemForeColor)

        itemForeColor = System.Drawing.Color.Black

        ' Lists each promotion with its discount in the total-price column, then their sum. For
        ' example, promotions of 20 and 15 give a total-discount row of 35.
        If _transDetail.TransactionSummary.SummaryByPromotionNameList.Count > 0 Then
            InsertDataIntoListview("", "", "", "", "", -1, itemForeColor)

            childProductName = POSLanguageFunction.GetLanguageText(13, 16, "สรุปโปรโมชั่น")

            InsertDataIntoListview(childProductName, "", "", "", "", -1, itemForeColor)

            discountPrice = 0

            For Each orderPromo As Data_DiscountSummaryByPromotionName In _transDetail.TransactionSummary.SummaryByPromotionNameList
                childProductName = CType(orderPromo.PromotionDiscountPrice, String)
                ' The promotion amount goes in the third column, unlike the order rows where
                ' discounts sit in the fourth.
                InsertDataIntoListview(orderPromo.PromotionName, "", Format(orderPromo.PromotionDiscountPrice, clsUtilData.StringFormat_Price), "", "", -1, itemForeColor)
                discountPrice = discountPrice + orderPromo.PromotionDiscountPrice
            Next

            childProductName = POSLanguageFunction.GetLanguageText(13, 17, "รวมส่วนลด")
            InsertDataIntoListview(childProductName, "", Format(discountPrice, clsUtilData.StringFormat_Price), "", "", -1, itemForeColor)

        End If

        ' The big total label always matches the grand-total row of the listview.
        lblSalePrice.Text = Format(_transDetail.TransactionSummary.fGrandTotalPrice, clsUtilData.StringFormat_Price)

    End Sub

    ''' <summary>
    ''' Appends one listview row. All values arrive already formatted as text, except orderID, which
    ''' is -1 for footer and spacer rows.
    ''' </summary>
    Private Sub InsertDataIntoListview(ByVal productName As String, ByVal amount As String, _
                                          ByVal totalPrice As String, ByVal orderDiscount As String, _
                                          ByVal salePrice As String, ByVal orderID As Integer, _
                                          ByVal foreColor As Color)
        Dim lvwItem As New ListViewItem

        ' A new ListViewItem already has one subitem (its empty Text), so these land at indexes 1
        ' to 5 as the POS_ constants expect.
        lvwItem.SubItems.Add(productName)
        lvwItem.SubItems.Add(amount)
        lvwItem.SubItems.Add(totalPrice)
        lvwItem.SubItems.Add(orderDiscount)
        lvwItem.SubItems.Add(salePrice)

        ' The order ID is appended as the sixth subitem, at POS_ORDERID.
        lvwItem.SubItems.Add(orderID)

        lvwItem.ForeColor = foreColor

        lvwDisplayOrderDetail.Items.Add(lvwItem)
    End Sub

    ''' <summary>
    ''' Prepares the form in this order: button colours, the fast-discount list and its selection, a
    ''' fresh discount calculation, the listview, and the checkbox states. Checkbox events are kept
    ''' silent the whole time.
    ''' </summary>
    Private Sub frmFastDiscount_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' While True, the member, service-charge and exclude-VAT CheckedChanged handlers return at
        ' once, so setting their Checked values below does not ask for authorisation, write to the
        ' database or log history.
        bolSkipCheckOtherDiscountPermission = True

        ' The colours must be set before InitialFastDiscountButtonList, because LoadFastDiscount
        ' paints the buttons with these fields.
        buttonColor_NormalA = pRoMiSeUtil.pRoMiSeUtil.ColorFromRegistry("250:250:248")
        buttonColor_NormalB = pRoMiSeUtil.pRoMiSeUtil.ColorFromRegistry("255:255:192")

        buttonColor_SelectA = pRoMiSeUtil.pRoMiSeUtil.ColorFromRegistry("250:250:248")
        buttonColor_SelectB = pRoMiSeUtil.pRoMiSeUtil.ColorFromRegistry("143:218:141")

        ' Builds the button list, marks buttons matching discounts already on the transaction,
        ' shows page one and sets chkSkipMemberDiscount.
        InitialFastDiscountButtonList()

        ' chkSkipPriceDiscount's handler returns while the box is hidden, so the box has no effect
        ' from here on.
        chkSkipPriceDiscount.Checked = False
        chkSkipPriceDiscount.Visible = False
        ' Discount prices and promotion orders are refreshed before the first display so the
        ' listview starts from current values.
        RefreshTransactionModule.RefreshDiscountPrice(clsVariable, False, True, _transDetail)

        Dim strErrorMessage As String = ""
        CalculateDiscountModule.InsertOrderPromotionForPricePromotionAndBonusProduct(clsVariable, _transDetail, strErrorMessage)

        ' The first fill of the listview, after the refresh above.
        DisplayOrderDetailAndDiscountInListview()

        ' The service-charge box only makes sense when a service-charge rate is set. The
        ' HideEditServiceCharge property can hide it, and its tick mirrors the transaction's
        ' current flag.
        If clsUtilData.POSServiceCharge <> 0 Then
            If GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, EnumProgramPropertyList.HideEditServiceCharge, 0) = 1 Then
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
            chkCalculateServiceCharge.Visible = False
            chkCalculateServiceCharge.Checked = False
        End If

        ' The exclude-VAT box is shown only when its program property is 1, but its tick always
        ' mirrors the transaction flag.
        If GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, EnumProgramPropertyList.POSDiscount_SKIPCALCLUATEEXCLUDEVAT, 0) = 1 Then
            chkSkipCalculateExcludeVAT.Visible = True
        Else
            chkSkipCalculateExcludeVAT.Visible = False
        End If

        If _transDetail.TransactionDiscountDetail.IsSkipCalculateExcludeVAT = True Then
            chkSkipCalculateExcludeVAT.Checked = True
        Else
            chkSkipCalculateExcludeVAT.Checked = False
        End If

        Dim blnEnable As Boolean
        ' This result overrides the Enabled value that InitialFastDiscountButtonList gave
        ' chkSkipMemberDiscount a moment earlier.
        blnEnable = EnableAllDiscountCheckBox(clsVariable, _transDetail)
        chkSkipCalculateExcludeVAT.Enabled = blnEnable
        chkSkipMemberDiscount.Enabled = blnEnable
        chkCalculateServiceCharge.Enabled = blnEnable
        chkSkipPriceDiscount.Enabled = blnEnable

        ' From here on, checkbox changes are user actions and go through their permission and
        ' recalculation paths.
        bolSkipCheckOtherDiscountPermission = False
        bolSkipCheckMemberChange = False
    End Sub

#Region "FastDiscount"
    ''' <summary>
    ''' Loads the fast discounts for the transaction's sale mode and marks as selected each button
    ''' that matches what is already applied, then paints page one. Member, staff, amount and
    ''' percent buttons match on code or value and stop at the first hit; coupon and voucher buttons
    ''' match on header against every applied entry.
    ''' </summary>
    Private Sub InitialFastDiscountButtonList()
        ' This list is what the form works on; the 22 buttons only show a window into it, chosen
        ' by their Tags.
        fastDiscountButtonList = LoadFastDiscountIntoButtonList(clsVariable, _transDetail.SaleMode, False)

        'loop to find button that must be Selected
        Dim discountButton As DiscountButton_Data

        'ถ้าเป็น staff จะไม่สามารถเลือกสมาชิกให้ลูกค้าได้
        'ด้นั้นจะไม่แสดงสมาชิก ในให้ Check
        If _transDetail.TransactionDiscountDetail.MemberCode <> "" And _transDetail.TransactionDiscountDetail.MemberDiscountID > 0 Then

            ' Only the first member button with the transaction's member code is marked, and only
            ' when both a code and a member discount ID are present.
            For Each discountButton In fastDiscountButtonList
                If discountButton.DiscountButtonType = DiscountButton_Data.DiscountType.Member And _
                discountButton.MemberCode = _transDetail.TransactionDiscountDetail.MemberCode Then
                    discountButton.SelectButton = True
                    Exit For
                End If
            Next
        End If

        '=============================================
        'check staffcode ที่มีอยู่ในระบบเท่านั้น
        'เพราะว่าระบบงานต้อง chk ถ้าเป็พนังงานปกติเท่านั้น
        'ถ้าเป็น staff member จะไม่เชคในนี้
        '==============================================

        If _transDetail.TransactionDiscountDetail.StaffDiscountID > 0 And _transDetail.TransactionDiscountDetail.StaffCode <> "" Then

            ' Same rule for staff: both a staff discount ID and a staff code must be present, and
            ' the first matching staff button is marked.
            For Each discountButton In fastDiscountButtonList
                If discountButton.DiscountButtonType = DiscountButton_Data.DiscountType.Staff And _
                discountButton.StaffCode = _transDetail.TransactionDiscountDetail.StaffCode Then
                    discountButton.SelectButton = True
                    Exit For
                End If
            Next
        End If

        'Select All Coupon Button 
        If _transDetail.TransactionDiscountDetail.CouponDetailList.Count > 0 Then
            ' Every coupon button whose header matches any applied coupon is marked, so several
            ' coupon buttons can be selected together.
            For Each discountButton In fastDiscountButtonList
                'loop only coupon type
                If discountButton.DiscountButtonType = DiscountButton_Data.DiscountType.Coupon Then

                    'search if coupons that in DiscountData have same header
                    For Each CouponData As CouponDetail_Data In _transDetail.TransactionDiscountDetail.CouponDetailList
                        If discountButton.CouponHeader = CouponData.CouponHeader Then
                            discountButton.SelectButton = True
                            Exit For
                        End If
                    Next

                End If
            Next

        End If

        'Select All Voucher Button 
        If _transDetail.TransactionDiscountDetail.VoucherDetailList.Count > 0 Then
            ' Voucher buttons keep their header in CouponHeader, which is compared with each
            ' applied VoucherHeader.
            For Each discountButton In fastDiscountButtonList
                If discountButton.DiscountButtonType = DiscountButton_Data.DiscountType.Voucher Then

                    For Each VoucherData As VoucherDetail_Data In _transDetail.TransactionDiscountDetail.VoucherDetailList
                        If discountButton.CouponHeader = VoucherData.VoucherHeader Then
                            discountButton.SelectButton = True
                            Exit For
                        End If
                    Next

                End If
            Next

        End If

        ' The amount must equal the button's value exactly; a bill-level amount of 50 marks only a
        ' 50 button, never a 100 one.
        If _transDetail.TransactionDiscountDetail.OtherAmountDiscount > 0 Then
            For Each discountButton In fastDiscountButtonList
                If discountButton.DiscountButtonType = DiscountButton_Data.DiscountType.OtherAmount And _
                    discountButton.OtherAmountDiscount = _transDetail.TransactionDiscountDetail.OtherAmountDiscount Then
                    discountButton.SelectButton = True
                    Exit For
                End If
            Next

        End If


        ' The percent button is matched the same way, on an exact value.
        If _transDetail.TransactionDiscountDetail.OtherPercentDiscount > 0 Then
            For Each discountButton In fastDiscountButtonList
                If discountButton.DiscountButtonType = DiscountButton_Data.DiscountType.OtherPercent And _
                    discountButton.OtherPercentDiscount = _transDetail.TransactionDiscountDetail.OtherPercentDiscount Then
                    discountButton.SelectButton = True
                    Exit For
                End If
            Next
        End If

        cmdClearAllDiscount.Enabled = True
        SetColorInXPButton(cmdPreviousDiscount, True)
        SetColorInXPButton(cmdNextDiscount, True)


        ' Paints the first page from index 0 once every SelectButton flag is set.
        Call LoadFastDiscount(0)

        ' The skip-member box is ticked when no member price group is applied.
        ' chkSkipMemberDiscount's handler is silent during Load, so this only sets the visual
        ' state.
        If _transDetail.TransactionDiscountDetail.MemberPriceGroupID > 0 Then
            chkSkipMemberDiscount.Checked = False
        Else
            chkSkipMemberDiscount.Checked = True
        End If

        ' Without a member discount ID there is nothing to skip or restore, so the box is
        ' disabled.
        If _transDetail.TransactionDiscountDetail.MemberDiscountID = 0 Then
            chkSkipMemberDiscount.Enabled = False
        Else
            chkSkipMemberDiscount.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Shows up to 22 list entries from startIndex on the buttons, taken in the panel's tab order
    ''' from cmdFastDiscount1. Each button gets the entry's index as its Tag, its selection colour,
    ''' enabled state, caption and optional image. Buttons left over are blanked with Tag -1, and
    ''' the previous/next buttons get the start index of their page in Tag.
    ''' </summary>
    Private Sub LoadFastDiscount(ByVal startIndex As Integer)

        Dim discountButton As DiscountButton_Data
        Dim hasMoreButtons As Boolean = False
        Dim curButtonIndex As Integer
        Dim Loopfastdiscount As Integer

        Dim discPath As String = Application.StartupPath & Path.DirectorySeparatorChar & "Resources\DiscountButton" & Path.DirectorySeparatorChar

        ' Previous page starts 22 entries back: from start 44, Tag becomes 22; on the first page
        ' the button is disabled with Tag 0.
        If startIndex > 0 Then
            cmdPreviousDiscount.Enabled = True
            cmdPreviousDiscount.Tag = startIndex - NUMBERBUTTON_OF_FASTDISCOUNT
        Else
            cmdPreviousDiscount.Enabled = False
            cmdPreviousDiscount.Tag = 0
        End If

        Dim index As Integer = 0
        curButtonIndex = 1
        ' The first slot is reset to normal colours before the loop paints it according to the
        ' entry shown.
        Dim tempXPButton As MyXPButton.MyXPButton = cmdFastDiscount1
        SetColorInXPButton(tempXPButton, True)

        ' Example with 30 entries from start 0: slots 1–22 take entries 0–21, and on entry 22 the
        ' slot counter reaches 23, so paging stops with Loopfastdiscount = 22. From start 22,
        ' slots 1–8 take entries 22–29 and slots 9–22 are blanked.
        For Loopfastdiscount = startIndex To fastDiscountButtonList.Count - 1
            If curButtonIndex > NUMBERBUTTON_OF_FASTDISCOUNT Then
                ' Inside the loop Loopfastdiscount is always below Count, so reaching slot 23
                ' always means more entries remain. With exactly 22 entries the loop ends normally
                ' and hasMoreButtons stays False.
                If Loopfastdiscount < fastDiscountButtonList.Count Then
                    hasMoreButtons = True
                    Exit For
                Else
                    hasMoreButtons = False
                    Exit For
                End If
            End If

            ' The entry's EnableButton drives the button;
            ' SetEnableDisableInFastDiscountButtonDataTable changes that flag and re-applies it to
            ' the visible slots.
            discountButton = fastDiscountButtonList.Item(Loopfastdiscount)

            tempXPButton.Enabled = discountButton.EnableButton
            tempXPButton.Visible = True

            If discountButton.SelectButton = True Then
                SetColorInXPButton(tempXPButton, False)
            Else
                SetColorInXPButton(tempXPButton, True)
            End If

            tempXPButton.Text = discountButton.DiscountButtonName
            tempXPButton.Tag = Loopfastdiscount

            Dim tmpImagePath As String
            Dim clsImage As System.Drawing.Bitmap

            ' Image file name is DiscountButton_ plus the button ID, zero-padded to two digits: ID
            ' 7 gives DiscountButton_07.png and ID 12 gives DiscountButton_12.png. A missing or
            ' unreadable file leaves the button without an image.
            tmpImagePath = discPath & "DiscountButton" & "_"
            If discountButton.DiscountButtonID < 10 Then
                tmpImagePath = tmpImagePath & "0"
            End If
            tmpImagePath = tmpImagePath & discountButton.DiscountButtonID & ".png"

            If Not System.IO.File.Exists(tmpImagePath) Then
                clsImage = Nothing
            Else
                Try
                    ' The bitmap is copied and the one loaded from file is disposed. A Bitmap
                    ' built from a file keeps that file locked while it lives, and the copy does
                    ' not.
                    Using tmpBitmap As New System.Drawing.Bitmap(tmpImagePath)
                        clsImage = New System.Drawing.Bitmap(tmpBitmap)
                    End Using
                Catch ex As Exception
                    clsImage = Nothing
                End Try
            End If
            ' The image it replaces is disposed only after the new one is assigned, so the button
            ' never holds a disposed image.
            Dim oldImage As System.Drawing.Image = tempXPButton.Image
            tempXPButton.Image = clsImage
            If oldImage IsNot Nothing Then
                oldImage.Dispose()
            End If

            ' Moves to the next control in tab order inside the panel, so slot order depends on
            ' the panel's tab order and not on the button names.
            tempXPButton = pnlFastDiscountButton.GetNextControl(tempXPButton, True)
            curButtonIndex += 1

        Next

        ' Next page starts at the first entry not shown; the Previous/Next click handler passes
        ' this Tag straight back into LoadFastDiscount.
        If hasMoreButtons Then
            cmdNextDiscount.Enabled = True
            cmdNextDiscount.Tag = Loopfastdiscount
        Else
            cmdNextDiscount.Enabled = False

            ' Blank slots are disabled and get Tag -1, so a click can never reach the list with
            ' them, and their images are released.
            For index = curButtonIndex To NUMBERBUTTON_OF_FASTDISCOUNT
                tempXPButton.Text = ""
                SetColorInXPButton(tempXPButton, True)
                tempXPButton.Enabled = False
                tempXPButton.Tag = -1
                Dim blankImage As System.Drawing.Image = tempXPButton.Image
                tempXPButton.Image = Nothing
                If blankImage IsNot Nothing Then
                    blankImage.Dispose()
                End If
                tempXPButton = pnlFastDiscountButton.GetNextControl(tempXPButton, True)

            Next

        End If

    End Sub

    ''' <summary>
    ''' Toggles the clicked fast discount. Permission checks come first; then the transaction's
    ''' discount data for that type is added or removed and the button's selection flag and colour
    ''' are changed. If anything changed, the discount is recalculated from that type and the form
    ''' is refreshed.
    ''' </summary>
    Private Sub cmdFastDiscountButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFastDiscount1.Click, cmdFastDiscount2.Click, cmdFastDiscount3.Click, cmdFastDiscount4.Click, cmdFastDiscount5.Click, cmdFastDiscount6.Click, cmdFastDiscount7.Click, cmdFastDiscount8.Click, cmdFastDiscount9.Click, cmdFastDiscount10.Click, cmdFastDiscount11.Click, cmdFastDiscount12.Click, cmdFastDiscount13.Click, cmdFastDiscount14.Click, cmdFastDiscount15.Click, cmdFastDiscount16.Click, cmdFastDiscount17.Click, cmdFastDiscount18.Click, cmdFastDiscount19.Click, cmdFastDiscount20.Click, cmdFastDiscount21.Click, cmdFastDiscount22.Click
        Dim tempButton As DiscountButton_Data
        Dim fromDiscountType As DiscountType
        Dim bolChange As Boolean

        bolChange = False
        ' The button's Tag is its index into fastDiscountButtonList, set by LoadFastDiscount;
        ' disabled blank slots (Tag -1) cannot be clicked.
        tempButton = fastDiscountButtonList.Item(sender.Tag)

        Select Case tempButton.DiscountButtonType
            ' Fixed and percent bill discounts need the staff's other-amount permission before
            ' anything else. bolSkipCheckOtherDiscountPermission is passed on and is False after
            ' Load.
            Case DiscountButton_Data.DiscountType.OtherAmount, DiscountButton_Data.DiscountType.OtherPercent
                If IsStaffHasOtherAmountDiscountPermission(clsVariable, bolSkipCheckOtherDiscountPermission) = False Then
                    Exit Sub
                End If
        End Select

        ' A selected button is being removed and an unselected one added, so the matching
        ' operation is checked against the transaction's state.
        If tempButton.SelectButton = True Then
            If CalculateDiscountModule.CanUseThisDiscountFunction(clsVariable, _transDetail, False, ManageOrderOperation.ManageOrderOperation_RemoveAfterCompleteTransaction) = False Then
                Exit Sub
            End If
        Else
            If CalculateDiscountModule.CanUseThisDiscountFunction(clsVariable, _transDetail, False, ManageOrderOperation.ManageOrderOperation_AddAfterCompleteTransaction) = False Then
                Exit Sub
            End If
        End If

        Select Case tempButton.DiscountButtonType
            Case DiscountButton_Data.DiscountType.OtherPercent
                ' Removing sets the percent to zero. Adding first passes CheckOrderCanUseDiscount,
                ' then clears any fixed amount, because the percent and amount discounts replace
                ' each other.
                If tempButton.SelectButton = True Then
                    _transDetail.TransactionDiscountDetail.OtherPercentDiscount = 0
                    SetColorInXPButton(sender, True)
                    tempButton.SelectButton = False

                    fromDiscountType = DiscountType.DiscountType_OtherPrice
                    bolChange = True
                Else
                    If CheckOrderCanUseDiscount(clsVariable, _transDetail, "", 6, 0) = False Then
                        bolChange = False
                        Exit Sub
                    Else
                        _transDetail.TransactionDiscountDetail.OtherAmountDiscount = 0

                        _transDetail.TransactionDiscountDetail.OtherPercentDiscount = tempButton.OtherPercentDiscount
                        ' Every amount and percent button is unselected before this one is marked;
                        ' done the other way round, the helper would clear this button's flag too.
                        UnSelectFastDiscountTypeButton(DiscountType.DiscountType_OtherPrice)
                        SetColorInXPButton(sender, False)
                        tempButton.SelectButton = True

                        fromDiscountType = DiscountType.DiscountType_OtherPrice
                        bolChange = True
                    End If

                End If

            ' Fixed amount mirrors the percent case: adding clears the percent and stores the
            ' button's amount.
            Case DiscountButton_Data.DiscountType.OtherAmount
                If tempButton.SelectButton = True Then
                    _transDetail.TransactionDiscountDetail.OtherAmountDiscount = 0
                    SetColorInXPButton(sender, True)
                    tempButton.SelectButton = False

                    fromDiscountType = DiscountType.DiscountType_OtherPrice
                    bolChange = True
                Else
                    If CheckOrderCanUseDiscount(clsVariable, _transDetail, "", 6, 0) = False Then
                        bolChange = False
                        Exit Sub
                    Else
                        _transDetail.TransactionDiscountDetail.OtherPercentDiscount = 0
                        _transDetail.TransactionDiscountDetail.OtherAmountDiscount = tempButton.OtherAmountDiscount

                        UnSelectFastDiscountTypeButton(DiscountType.DiscountType_OtherPrice)
                        SetColorInXPButton(sender, False)
                        tempButton.SelectButton = True

                        fromDiscountType = DiscountType.DiscountType_OtherPrice
                        bolChange = True
                    End If

                End If

            Case DiscountButton_Data.DiscountType.Member
                If tempButton.SelectButton = True Then

                    ' When removing the member discount, bonus products and next-receipt
                    ' coupons/vouchers of the member price group are cleared for every amount type
                    ' except bonus product and complete-transaction coupon.
                    Select Case _transDetail.TransactionDiscountDetail.MemberDiscountAmountType
                        Case EnumPromotionAmountType.BonusProduct, EnumPromotionAmountType.CompleteTransactionBasedCoupon
                        Case Else
                            CalculateNPromotionVersion6.ClearAllBonusProductAndNextReceiptCouponVoucherInTransaction(clsVariable, _transDetail.TransactionDiscountDetail.MemberPriceGroupID, _transDetail.TransactionDiscountDetail.MemberDiscountAmountType, _transDetail)
                    End Select

                    ' Member promotions that exempt VAT also have their SCD detail checked for
                    ' clearing before the member data goes.
                    If _transDetail.TransactionDiscountDetail.MemberPromoExemptVAT = 1 Then
                        SCDDiscountModule.CheckForClearSCDDetailFromDBWhenRemovePromotion(clsVariable, _transDetail, _transDetail.TransactionDiscountDetail.MemberPriceGroupID)
                    End If

                    ' The member discount data on the transaction is cleared only after the bonus
                    ' and SCD clean-up above, because both read the member price group and amount
                    ' type from it.
                    CalculateDiscountModule.ClearMemberDiscountData(clsVariable, _transDetail)

                    tempButton.SelectButton = False
                    SetColorInXPButton(sender, True)
                    fromDiscountType = DiscountType.DiscountType_MemberPrice

                    bolChange = True

                Else
                    ' Selecting works only if the member promotion loads for this member ID. On
                    ' failure nothing changes and bolChange stays False, so no recalculation runs.
                    If RetrieveMemberOrStaffPromotionDetailByID(clsVariable, _transDetail, tempButton.MemberID, DiscountType.DiscountType_MemberPrice) = True Then
                        UnSelectFastDiscountTypeButton(DiscountType.DiscountType_MemberPrice)

                        SetColorInXPButton(sender, False)
                        tempButton.SelectButton = True
                        bolChange = True
                        fromDiscountType = DiscountType.DiscountType_MemberPrice
                    End If

                End If
                ' The member name on the transaction is reset after every member click, whether or
                ' not anything changed.
                Call SetMemberNameInTransaction(clsVariable, _transDetail)

            Case DiscountButton_Data.DiscountType.Staff
                If tempButton.SelectButton = True Then

                    ' Staff removal follows the member path with the staff price group, amount
                    ' type and exempt-VAT flag.
                    Select Case _transDetail.TransactionDiscountDetail.StaffDiscountAmountType
                        Case EnumPromotionAmountType.BonusProduct, EnumPromotionAmountType.CompleteTransactionBasedCoupon
                        Case Else
                            CalculateNPromotionVersion6.ClearAllBonusProductAndNextReceiptCouponVoucherInTransaction(clsVariable, _transDetail.TransactionDiscountDetail.StaffPriceGroupID, _transDetail.TransactionDiscountDetail.StaffDiscountAmountType, _transDetail)
                    End Select

                    If _transDetail.TransactionDiscountDetail.StaffPromoExemptVAT = 1 Then
                        SCDDiscountModule.CheckForClearSCDDetailFromDBWhenRemovePromotion(clsVariable, _transDetail, _transDetail.TransactionDiscountDetail.StaffPriceGroupID)
                    End If

                    CalculateDiscountModule.ClearStaffDiscountData(clsVariable, _transDetail)

                    tempButton.SelectButton = False

                    SetColorInXPButton(sender, True)
                    fromDiscountType = DiscountType.DiscountType_StaffPrice
                    bolChange = True
                Else

                    ' Staff selection loads the staff promotion by StaffID and, on success,
                    ' replaces any other selected staff button.
                    If RetrieveMemberOrStaffPromotionDetailByID(clsVariable, _transDetail, tempButton.StaffID, DiscountType.DiscountType_StaffPrice) = True Then
                        UnSelectFastDiscountTypeButton(DiscountType.DiscountType_StaffPrice)
                        SetColorInXPButton(sender, False)
                        tempButton.SelectButton = True
                        fromDiscountType = DiscountType.DiscountType_StaffPrice

                        bolChange = True
                    End If
                End If

            Case DiscountButton_Data.DiscountType.Coupon
                'Loop ตัด coupon ที่มีชื่อซ้ำกันมาลบให้หมด
                If tempButton.SelectButton = True Then

                    Dim CouponData As POSTypeClass.CouponDetail_Data
                    Dim i As Integer
                    Dim removedCouponPriceGroupID As Integer = -1
                    Dim tempPromotionAmounType As Integer = -1
                    Dim bolRemoveFailed As Boolean = False

                    ' Removes every coupon whose header matches. The loop bound is fixed at the
                    ' start, so i steps back after each RemoveAt and stops once it equals the
                    ' shrunken Count. For [A,B,A]: remove at 0, check B at 0, remove at 1, then
                    ' i=1 equals Count 1 and the loop exits.
                    For i = 0 To _transDetail.TransactionDiscountDetail.CouponDetailList.Count - 1
                        If i = _transDetail.TransactionDiscountDetail.CouponDetailList.Count Then
                            Exit For
                        End If

                        CouponData = _transDetail.TransactionDiscountDetail.CouponDetailList(i)

                        If tempButton.CouponHeader = CouponData.CouponHeader Then
                            If CouponData.IsReuse = EnumCouponType.Fix_EVoucher Then
                                Dim tmpError As String = ""
                                ' A fixed e-voucher coupon must have its status reset before the
                                ' coupon is removed; if the reset fails, the coupon stays in the
                                ' list.
                                If POSEVoucherModule.POSEVoucherModule.UseEVoucher_ReSetStatusAndUseInfoWhenDeleteVoucher(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail, CouponData.CouponNo, tmpError) = False Then
                                    POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(tmpError, POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
                                    ' With no coupon removed yet, Exit Sub leaves everything as it
                                    ' was. Otherwise the loop stops and the recalculation below runs
                                    ' for the coupons already removed; the button stays selected
                                    ' for the coupons left.
                                    If tempPromotionAmounType = -1 Then
                                        Exit Sub
                                    End If
                                    bolRemoveFailed = True
                                    Exit For
                                End If
                            End If

                            If CouponData.CouponPromoExemptVAT = 1 Then
                                SCDDiscountModule.CheckForClearSCDDetailFromDBWhenRemovePromotion(clsVariable, _transDetail, CouponData.PriceGroupID)
                            End If

                            If CouponData.IsManualSelectPromotion = 1 Then
                                POSDiscountMySQL.DeleteDataInOrderSelectPromotionTempFromPriceGroupID(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionID, _transDetail.ComputerID, CouponData.PriceGroupID)
                            End If

                            CalculateDiscountModule.ProcessWhenRemoveCouponDataFromList(clsVariable, _transDetail, CouponData)

                            ' Only the last removed coupon's price group and amount type are kept
                            ' for the bonus clean-up after the loop; -1 means none was removed.
                            removedCouponPriceGroupID = CouponData.PriceGroupID
                            tempPromotionAmounType = CouponData.PromotionAmounType

                            _transDetail.TransactionDiscountDetail.CouponDetailList.RemoveAt(i)

                            'Loop minus index order
                            i = i - 1
                        End If
                    Next

                    ' Bonus products and next-receipt coupons/vouchers are cleared once after the
                    ' loop, with the same amount-type exceptions as member and staff.
                    If tempPromotionAmounType <> -1 Then
                        Select Case tempPromotionAmounType
                            Case EnumPromotionAmountType.BonusProduct, EnumPromotionAmountType.CompleteTransactionBasedCoupon
                            Case Else
                                CalculateNPromotionVersion6.ClearAllBonusProductAndNextReceiptCouponVoucherInTransaction(clsVariable, removedCouponPriceGroupID, tempPromotionAmounType, _transDetail)
                        End Select

                    End If

                    ' After a partial failure the button stays selected because matching coupons
                    ' remain; the recalculation still runs for those already removed.
                    If bolRemoveFailed = False Then
                        tempButton.SelectButton = False

                        SetColorInXPButton(sender, True)
                    End If
                    fromDiscountType = DiscountType.DiscountType_Coupon

                    bolChange = True
                Else
                    ' Asks how many coupons to apply and which numbers to use; an empty array
                    ' means the user cancelled, and nothing is changed.
                    Dim arrCouponValue() As Integer = GetNumberOfFastCouponVoucher(tempButton.CouponTypeID)

                    If arrCouponValue.Length = 0 Then
                        Exit Sub
                    End If

                    bolChange = True
                    ' Each coupon number is applied in turn. The first failure stops the loop and
                    ' clears bolChange, so the button is not selected and no recalculation runs.
                    For i As Integer = 0 To arrCouponValue.Length - 1
                        If CalculateDiscountModule.RetrieveCouponPromotionDetailByCouponHeader(clsVariable, _transDetail, tempButton.CouponHeader, CStr(arrCouponValue(i)), "", False) = False Then
                            bolChange = False
                            Exit For
                        End If
                    Next

                    If bolChange = True Then
                        SetColorInXPButton(sender, False)
                        tempButton.SelectButton = True
                        fromDiscountType = DiscountType.DiscountType_Coupon
                        bolChange = True
                    End If

                End If
            Case DiscountButton_Data.DiscountType.Voucher
                If tempButton.SelectButton = True Then

                    Dim VoucherData As POSTypeClass.VoucherDetail_Data
                    Dim i As Integer
                    Dim bolRemoved As Boolean = False
                    Dim bolRemoveFailed As Boolean = False

                    ' Same removal loop as for coupons, over the voucher list; bolRemoved records
                    ' whether any voucher went before a failure.
                    For i = 0 To _transDetail.TransactionDiscountDetail.VoucherDetailList.Count - 1
                        If i = _transDetail.TransactionDiscountDetail.VoucherDetailList.Count Then
                            Exit For
                        End If

                        VoucherData = _transDetail.TransactionDiscountDetail.VoucherDetailList(i)

                        If tempButton.CouponHeader = VoucherData.VoucherHeader Then
                            If VoucherData.IsReuse = EnumVoucherType.Fix_EVoucher Then
                                Dim tmpError As String = ""
                                If POSEVoucherModule.POSEVoucherModule.UseEVoucher_ReSetStatusAndUseInfoWhenDeleteVoucher(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail, VoucherData.VoucherNo, tmpError) = False Then
                                    POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(tmpError, POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
                                    ' As for coupons: the vouchers already removed are recalculated.
                                    If bolRemoved = False Then
                                        Exit Sub
                                    End If
                                    bolRemoveFailed = True
                                    Exit For
                                End If
                            End If

                            If VoucherData.VoucherPromoExemptVAT = 1 Then
                                SCDDiscountModule.CheckForClearSCDDetailFromDBWhenRemovePromotion(clsVariable, _transDetail, VoucherData.PriceGroupID)
                            End If

                            If VoucherData.IsManualSelectPromotion = 1 Then
                                POSDiscountMySQL.DeleteDataInOrderSelectPromotionTempFromPriceGroupID(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionID, _transDetail.ComputerID, VoucherData.PriceGroupID)
                            End If

                            CalculateDiscountModule.ProcessWhenRemoveVoucherDataFromList(clsVariable, _transDetail, VoucherData)

                            _transDetail.TransactionDiscountDetail.VoucherDetailList.RemoveAt(i)
                            ' bolRemoved decides whether a later e-voucher failure leaves the form
                            ' untouched or goes on with the vouchers already removed.
                            bolRemoved = True
                            'Loop minus index order
                            i = i - 1
                        End If
                    Next

                    ' A failure part-way leaves the button selected for the vouchers still
                    ' applied.
                    If bolRemoveFailed = False Then
                        tempButton.SelectButton = False
                        SetColorInXPButton(sender, True)
                    End If
                    fromDiscountType = DiscountType.DiscountType_Voucher
                    bolChange = True
                Else
                    ' Vouchers are applied by number like coupons, through the voucher retrieval
                    ' call with a new empty EVoucher_Data.
                    Dim arrCouponValue() As Integer = GetNumberOfFastCouponVoucher(tempButton.CouponTypeID)

                    If arrCouponValue.Length = 0 Then
                        Exit Sub
                    End If

                    bolChange = True
                    For i As Integer = 0 To arrCouponValue.Length - 1

                        If CalculateDiscountModule.RetrieveVoucherPromotionDetailByVoucherHeader(clsVariable, _transDetail, tempButton.CouponHeader, CStr(arrCouponValue(i)), "", False, False, False, New POSEVoucherModule.EVoucher_Data) = False Then
                            bolChange = False
                            Exit For
                        End If
                    Next
                    If bolChange = True Then
                        SetColorInXPButton(sender, False)
                        tempButton.SelectButton = True
                        fromDiscountType = DiscountType.DiscountType_Voucher
                        bolChange = True
                    End If
                End If

        End Select

        ' Recalculation starts from the type that changed, then the listview and the totals are
        ' redrawn.
        If bolChange = True Then
            Dim strErrorMessage As String = ""
            CalculateDiscountModule.CalculateDiscountForNormalTransaction(clsVariable, _transDetail, fromDiscountType, True, strErrorMessage)

            DisplayOrderDetailAndDiscountInListview()

            ' If the recalculation changed the bill-level amount away from the button's value, the
            ' button no longer matches what is applied and is shown unselected.
            Select Case tempButton.DiscountButtonType
                Case DiscountButton_Data.DiscountType.OtherAmount
                    Dim bolChangeButton As Boolean
                    If tempButton.SelectButton = True Then
                        If _transDetail.TransactionDiscountDetail.OtherAmountDiscount <> tempButton.OtherAmountDiscount Then
                            bolChangeButton = True
                        Else
                            bolChangeButton = False
                        End If

                        If bolChangeButton = True Then
                            SetColorInXPButton(sender, True)
                            tempButton.SelectButton = False
                        End If

                    End If

            End Select

            ' The skip-member box is brought in line with the new member state. The flag stops its
            ' handler from running again, and clearing it afterwards covers the case where Checked
            ' did not change and no event fired.
            bolSkipCheckMemberChange = True
            If _transDetail.TransactionDiscountDetail.MemberPriceGroupID > 0 Then
                chkSkipMemberDiscount.Checked = False
            Else
                chkSkipMemberDiscount.Checked = True
            End If
            bolSkipCheckMemberChange = False

            ' The box is disabled again once no member discount ID remains on the transaction.
            If _transDetail.TransactionDiscountDetail.MemberDiscountID = 0 Then
                chkSkipMemberDiscount.Enabled = False
            Else
                chkSkipMemberDiscount.Enabled = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns the coupon or voucher numbers to apply for a type. It returns {1} when the type has
    ''' no number ranges or a total of one or less, and an empty array when the user cancels.
    ''' Otherwise it takes the count the user enters and collects that many numbers in order across
    ''' the type's StartNo–EndNo ranges.
    ''' </summary>
    Private Function GetNumberOfFastCouponVoucher(ByVal couponVoucherTypeID As Integer) As Integer()
        Dim result(0 To 0) As Integer
        Dim tmpNumber As Integer

        ' The type ID is wrapped in a one-item array because ListMaxNumberOfCouponVoucher takes an
        ' array of type IDs.
        result(0) = couponVoucherTypeID

        'Check คูณ couponvoucher แล้ว เป็น coupon fix. จะถาม ถ้าเป็น Range.
        Dim lstNumberOfCoupon As List(Of MaxNumberOfCouponVoucher_Data) = CalculateDiscountModule.ListMaxNumberOfCouponVoucher(clsVariable, result)


        ' No range data means a fixed coupon or voucher: one unit, numbered 1.
        If lstNumberOfCoupon.Count = 0 Then
            ReDim result(0 To 0)
            result(0) = 1
            Return result
        End If

        Dim cntStartNo As Integer = lstNumberOfCoupon.Item(0).TotalNo

        Dim i As Integer

        ' A single available number needs no prompt; one unit is applied.
        Select Case cntStartNo
            Case Is <= 1
                ReDim result(0 To 0)
                result(0) = 1
                Return result
                Exit Function
        End Select

        ' The number-entry dialog opens with the total available as its starting value and is
        ' disposed by the Using block.
        Using frmGetInputPrice As New frmInsertProductPrice(clsVariable, frmInsertProductPrice.DisplayInsertFor.ForNumberOfCouponVoucher, "", cntStartNo)

        frmGetInputPrice.ShowDialog()

        ' ProductPrice -1 is how the dialog reports a cancel; the empty array tells the click
        ' handler to stop.
        If frmGetInputPrice.ProductPrice = -1 Then
            ReDim result(0 To -1)
            Return result
            Exit Function
        Else
            cntStartNo = frmGetInputPrice.ProductPrice
        End If
        End Using

        ' Collects numbers range by range until the count runs out. With ranges 5–7 and 20–22 and
        ' a count of 4, the result is {5, 6, 7, 20}; a count above what the ranges hold returns
        ' every number in them.
        ReDim result(0 To -1)
        'หา Index Array
        For i = 0 To lstNumberOfCoupon.Item(0).StartNo.Count - 1

            For tmpNumber = lstNumberOfCoupon.Item(0).StartNo(i) To lstNumberOfCoupon.Item(0).EndNo(i)

                ' ReDim Preserve grows the array by one, keeping the numbers already collected.
                ReDim Preserve result(result.Length)

                result(result.Length - 1) = tmpNumber

                cntStartNo -= 1
                If cntStartNo = 0 Then
                    Exit For
                End If
            Next

            If cntStartNo = 0 Then
                Exit For
            End If
        Next

        Return result

    End Function

    ''' <summary>
    ''' Previous and Next share this handler; each button's Tag, set by LoadFastDiscount, is the
    ''' start index of the page it shows.
    ''' </summary>
    Private Sub cmdMoveToFastDiscount_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNextDiscount.Click, cmdPreviousDiscount.Click
        Call LoadFastDiscount(sender.tag)
    End Sub

    ''' <summary>
    ''' Bonus orders not yet submitted are submitted before the form closes, whatever was changed
    ''' here.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Call CheckAndSubmitUnSubmitBonusOrder(clsVariable, _transDetail)

        Me.Close()
    End Sub
#End Region

    ''' <summary>
    ''' Re-enables the slots showing list entries and sets EnableButton on every list entry, so the
    ''' data and the visible buttons agree.
    ''' </summary>
    Private Sub ClearAllDiscountInForm()
        'For ClearAllButton
        Dim tempXPButton As MyXPButton.MyXPButton = cmdFastDiscount1
        Dim i As Integer
        For i = 0 To 21
            ' Blank slots carry Tag -1 and stay disabled.
            If tempXPButton.Tag > 0 Then
                tempXPButton.Enabled = True
            End If

            tempXPButton = pnlFastDiscountButton.GetNextControl(tempXPButton, True)
        Next

        Dim fastDiscountData As DiscountButton_Data
        For Each fastDiscountData In fastDiscountButtonList
            fastDiscountData.EnableButton = True
        Next
    End Sub

    ''' <summary>
    ''' Sets EnableButton for every entry of one discount kind (the OtherPrice kind covers both
    ''' amount and percent buttons), then re-applies Enabled to the page shown on the buttons.
    ''' </summary>
    Private Sub SetEnableDisableInFastDiscountButtonDataTable(ByVal dType As DiscountType, ByVal enableButton As Boolean)
        Dim fastDiscountData As DiscountButton_Data
        Dim endIndex As Integer
        Dim tagValue As Integer

        For Each fastDiscountData In fastDiscountButtonList
            Select Case dType
                Case DiscountType.DiscountType_Voucher
                    If fastDiscountData.DiscountButtonType = DiscountButton_Data.DiscountType.Voucher Then
                        fastDiscountData.EnableButton = enableButton
                    End If
                Case DiscountType.DiscountType_Coupon
                    If fastDiscountData.DiscountButtonType = DiscountButton_Data.DiscountType.Coupon Then
                        fastDiscountData.EnableButton = enableButton
                    End If
                Case DiscountType.DiscountType_MemberPrice
                    If fastDiscountData.DiscountButtonType = DiscountButton_Data.DiscountType.Member Then
                        fastDiscountData.EnableButton = enableButton
                    End If
                Case DiscountType.DiscountType_StaffPrice
                    If fastDiscountData.DiscountButtonType = DiscountButton_Data.DiscountType.Staff Then
                        fastDiscountData.EnableButton = enableButton
                    End If
                ' Continue For skips entries that are neither amount nor percent, so only those
                ' two get the flag.
                Case DiscountType.DiscountType_OtherPrice
                    Select Case fastDiscountData.DiscountButtonType
                        Case DiscountButton_Data.DiscountType.OtherAmount, DiscountButton_Data.DiscountType.OtherPercent
                        Case Else
                            Continue For
                    End Select
                    fastDiscountData.EnableButton = enableButton

            End Select
        Next

        ' The refresh window starts at the index held in cmdFastDiscount1.Tag and spans 22
        ' entries. The slots are walked in the same tab order LoadFastDiscount uses.
        tagValue = Math.Max(0, CInt(cmdFastDiscount1.Tag))
        ' Math.Max turns the -1 Tag of a blank first slot into 0. For a page starting at Tag 22,
        ' entries 22 to 43 are re-applied.
        endIndex = tagValue + NUMBERBUTTON_OF_FASTDISCOUNT - 1

        Dim tempXPButton As MyXPButton.MyXPButton = cmdFastDiscount1

        For index As Integer = tagValue To fastDiscountButtonList.Count - 1
            fastDiscountData = fastDiscountButtonList(index)
            If index > endIndex Then
                Exit For
            End If

            ' The slot follows the entry's flag; the entry is read before endIndex is checked,
            ' which is harmless because the loop exits before using it.
            tempXPButton.Enabled = fastDiscountData.EnableButton
            tempXPButton = pnlFastDiscountButton.GetNextControl(tempXPButton, True)
        Next

    End Sub

    ''' <summary>
    ''' Paints a button with the normal (True) or selected (False) colour pair; note that False
    ''' means selected.
    ''' </summary>
    Private Sub SetColorInXPButton(ByVal xButton As MyXPButton.MyXPButton, ByVal normalColor As Boolean)
        If normalColor = True Then
            xButton.ButtonColorA = buttonColor_NormalA
            xButton.ButtonColorB = buttonColor_NormalB
        Else
            xButton.ButtonColorA = buttonColor_SelectA
            xButton.ButtonColorB = buttonColor_SelectB
        End If
    End Sub

    ''' <summary>
    ''' Walks clsUtilData.CalculateDiscountPriority and applies bolAllow to the coupon, member,
    ''' staff and other-price buttons whose types come after fromDiscountType. The type itself is
    ''' not changed, and voucher buttons never are. For priority [Member, Coupon, Other] from
    ''' Member, only coupon and other buttons change.
    ''' </summary>
    Private Sub DiscountAllowOtherPromo(ByVal bolAllow As Boolean, ByVal fromDiscountType As DiscountType)
        'Don't do SubSet discount, especially Member, Coupon, Customer

        Dim setDisableMode As Boolean = False

        Dim i, startIndex As Short

        For i = 0 To clsUtilData.CalculateDiscountPriority.Length - 1

            If setDisableMode = True Then
                'FromDiscountType now is main that we use base discount
                Select Case clsUtilData.CalculateDiscountPriority(i)

                    Case DiscountType.DiscountType_Coupon
                        SetEnableDisableInFastDiscountButtonDataTable(DiscountType.DiscountType_Coupon, bolAllow)

                    Case DiscountType.DiscountType_MemberPrice
                        SetEnableDisableInFastDiscountButtonDataTable(DiscountType.DiscountType_MemberPrice, bolAllow)

                    Case DiscountType.DiscountType_StaffPrice
                        SetEnableDisableInFastDiscountButtonDataTable(DiscountType.DiscountType_StaffPrice, bolAllow)

                    Case DiscountType.DiscountType_OtherPrice
                        SetEnableDisableInFastDiscountButtonDataTable(DiscountType.DiscountType_OtherPrice, bolAllow)

                    Case Else

                End Select

            End If

            ' The flag is raised after the Select above, so the matching type is skipped and only
            ' later types change.
            If fromDiscountType = clsUtilData.CalculateDiscountPriority(i) Then
                setDisableMode = True
                startIndex = i
            End If

        Next

    End Sub

    ''' <summary>
    ''' Clears SelectButton for every entry of one discount kind, OtherPrice covering amount and
    ''' percent, then repaints the visible page so the colours match the flags.
    ''' </summary>
    Private Sub UnSelectFastDiscountTypeButton(ByVal unSelectDType As DiscountType)
        Dim fastDiscountData As DiscountButton_Data
        Dim endIndex As Integer
        Dim tagValue As Integer

        For Each fastDiscountData In fastDiscountButtonList
            Select Case unSelectDType
                Case DiscountType.DiscountType_Coupon
                    If fastDiscountData.DiscountButtonType = DiscountButton_Data.DiscountType.Coupon Then
                        fastDiscountData.SelectButton = False
                    End If
                Case DiscountType.DiscountType_MemberPrice
                    If fastDiscountData.DiscountButtonType = DiscountButton_Data.DiscountType.Member Then
                        fastDiscountData.SelectButton = False

                    End If
                Case DiscountType.DiscountType_StaffPrice
                    If fastDiscountData.DiscountButtonType = DiscountButton_Data.DiscountType.Staff Then
                        fastDiscountData.SelectButton = False
                    End If

                Case DiscountType.DiscountType_OtherPrice
                    Select Case fastDiscountData.DiscountButtonType
                        Case DiscountButton_Data.DiscountType.OtherAmount, DiscountButton_Data.DiscountType.OtherPercent
                        Case Else
                            Continue For
                    End Select
                    fastDiscountData.SelectButton = False

            End Select
        Next

        ' Same window as in SetEnableDisableInFastDiscountButtonDataTable: it starts at
        ' cmdFastDiscount1.Tag, covers 22 entries, and slots are taken in tab order.
        tagValue = Math.Max(0, CInt(cmdFastDiscount1.Tag))
        ' The page shown starts at the first slot's Tag (a -1 Tag counts as 0) and is 22 entries
        ' wide, as in the enable helper.
        endIndex = tagValue + NUMBERBUTTON_OF_FASTDISCOUNT - 1


        Dim tempXPButton As MyXPButton.MyXPButton = cmdFastDiscount1
        Dim index As Short

        For index = CShort(tagValue) To CShort(fastDiscountButtonList.Count - 1)
            If index > endIndex Then
                Exit For
            End If
            fastDiscountData = fastDiscountButtonList(index)

            If fastDiscountData.SelectButton = True Then
                SetColorInXPButton(tempXPButton, False)
            Else
                SetColorInXPButton(tempXPButton, True)
            End If

            tempXPButton = pnlFastDiscountButton.GetNextControl(tempXPButton, True)
        Next

    End Sub

    ''' <summary>
    ''' Removes every selected fast discount in one pass. It then recalculates once, starting from
    ''' the highest-priority type that was removed, redraws the listview, and paints all 22 buttons
    ''' as unselected.
    ''' </summary>
    Private Sub cmdClearAllDiscount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearAllDiscount.Click
        If CalculateDiscountModule.CanUseThisDiscountFunction(clsVariable, _transDetail, False, ManageOrderOperation.ManageOrderOperation_RemoveAfterCompleteTransaction) = False Then
            Exit Sub
        End If

        Dim fastDiscountData As DiscountButton_Data
        Dim unSelectMemberPrice As Boolean = False
        Dim unSelectStaffPrice As Boolean = False
        Dim unSelectCouponPrice As Boolean = False
        Dim unSelectOtherPrice As Boolean = False
        Dim unSelectVoucherPrice As Boolean = False

        Dim fromDiscountType As DiscountType

        ' Each selected entry clears the transaction data for its kind and records which kinds
        ' were removed; unselected entries are left alone.
        For Each fastDiscountData In fastDiscountButtonList
            If fastDiscountData.SelectButton = True Then
                Select Case fastDiscountData.DiscountButtonType

                    Case DiscountButton_Data.DiscountType.OtherPercent
                        _transDetail.TransactionDiscountDetail.OtherPercentDiscount = 0
                        fastDiscountData.SelectButton = False
                        unSelectOtherPrice = True
                        Continue For

                    Case DiscountButton_Data.DiscountType.OtherAmount
                        _transDetail.TransactionDiscountDetail.OtherAmountDiscount = 0
                        fastDiscountData.SelectButton = False
                        unSelectOtherPrice = True
                        Continue For

                    Case DiscountButton_Data.DiscountType.Member
                        CalculateDiscountModule.ClearMemberDiscountData(clsVariable, _transDetail)
                        fastDiscountData.SelectButton = False

                        unSelectMemberPrice = True
                        Continue For

                    Case DiscountButton_Data.DiscountType.Staff
                        CalculateDiscountModule.ClearStaffDiscountData(clsVariable, _transDetail)

                        fastDiscountData.SelectButton = False

                        unSelectStaffPrice = True
                        Continue For

                    Case DiscountButton_Data.DiscountType.Coupon
                        CalculateDiscountModule.ClearCouponDiscountData(clsVariable, _transDetail)

                        fastDiscountData.SelectButton = False

                        unSelectCouponPrice = True
                        Continue For
                    Case DiscountButton_Data.DiscountType.Voucher
                        CalculateDiscountModule.ClearVoucherDiscountData(clsVariable, _transDetail)
                        fastDiscountData.SelectButton = False
                        unSelectVoucherPrice = True
                        Continue For
                    Case Else
                        Continue For

                End Select
            End If
        Next

        ' The first removed kind found in clsUtilData.CalculateDiscountPriority becomes the
        ' starting point. With priority [Member, Coupon, Other] and only coupon and other removed,
        ' the recalculation starts from Coupon.
        If unSelectVoucherPrice Or unSelectMemberPrice Or unSelectStaffPrice Or unSelectCouponPrice Or unSelectOtherPrice Then
            Dim tmpI As Integer
            For tmpI = 0 To clsUtilData.CalculateDiscountPriority.Length - 1

                Select Case clsUtilData.CalculateDiscountPriority(tmpI)
                    Case DiscountType.DiscountType_Coupon
                        If unSelectCouponPrice Then
                            fromDiscountType = DiscountType.DiscountType_Coupon
                            Exit For
                        End If
                    Case DiscountType.DiscountType_Voucher
                        If unSelectVoucherPrice Then
                            fromDiscountType = DiscountType.DiscountType_Voucher
                            Exit For
                        End If
                    Case DiscountType.DiscountType_MemberPrice
                        If unSelectMemberPrice Then
                            fromDiscountType = DiscountType.DiscountType_MemberPrice
                            Exit For
                        End If
                    Case DiscountType.DiscountType_StaffPrice
                        If unSelectStaffPrice Then
                            fromDiscountType = DiscountType.DiscountType_StaffPrice
                            Exit For
                        End If
                    Case DiscountType.DiscountType_OtherPrice
                        If unSelectOtherPrice Then
                            fromDiscountType = DiscountType.DiscountType_OtherPrice
                            Exit For
                        End If

                End Select
            Next

            Dim strErrorMessage As String = ""
            ' One recalculation covers everything removed above.
            CalculateDiscountModule.CalculateDiscountForNormalTransaction(clsVariable, _transDetail, fromDiscountType, True, strErrorMessage)

            DisplayOrderDetailAndDiscountInListview()

            Dim tempXPButton As MyXPButton.MyXPButton = cmdFastDiscount1

            ' All 22 slots are painted normal because no selection remains; Enabled states and
            ' Tags are left as they are.
            For tmpI = 0 To 21
                SetColorInXPButton(tempXPButton, True)
                tempXPButton = pnlFastDiscountButton.GetNextControl(tempXPButton, True)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Skips or restores the member discount while keeping the member on the transaction. It may
    ''' need staff authorisation, then recalculates and logs the change with the total from before
    ''' it. Does nothing during Load or for a change the code made itself.
    ''' </summary>
    Private Sub chkSkipMemberDiscount_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSkipMemberDiscount.CheckedChanged
        If bolSkipCheckOtherDiscountPermission = True Then
            Exit Sub
        End If

        ' One-shot flag. It swallows exactly one CheckedChanged raised by a programmatic change
        ' and is cleared when that next event runs or after the programmatic change.
        If bolSkipCheckMemberChange = True Then
            bolSkipCheckMemberChange = False
            Exit Sub
        End If

        ' Only matters when a member discount is present; otherwise a tick change only changes the
        ' box.
        If _transDetail.TransactionDiscountDetail.MemberDiscountID > 0 Then
            Dim curStaffAuthorize As New POSTypeClass.Data_POSAuthorize
            Dim billPromotion As Boolean

            If GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, EnumProgramPropertyList.Discount_BillPromotionBasedStaffPermission, 0) = 1 Then
                billPromotion = True
            Else
                billPromotion = False
            End If

            Dim bolUseStaffPermission As Boolean
            bolUseStaffPermission = True

            If billPromotion = False Then
                curStaffAuthorize.AuthorizeStaffID = clsUtilData.POSStaffData.iStaffID
                curStaffAuthorize.ReasonText = ""
            Else
                ' When the bill-promotion property is 1, a staff member must authorise; otherwise
                ' the current staff member is recorded with no reason.
                curStaffAuthorize = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.AuthorizeStaffPermission(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSStaffData.iStaffID, "SkipCalculateMemberDiscount", True, True, 11)
                If curStaffAuthorize.AuthorizeStaffID = -1 Then
                    ' On refusal the box is put back, and the flag swallows the CheckedChanged
                    ' event that this change raises.
                    Me.bolSkipCheckMemberChange = True
                    chkSkipMemberDiscount.Checked = Not chkSkipMemberDiscount.Checked
                    Exit Sub
                End If
            End If


            ' Unticked reloads the member promotion by MemberDiscountID. Ticked clears only the
            ' price group, keeps the member, and re-enables the buttons of types after member in
            ' priority.
            If chkSkipMemberDiscount.Checked = False Then
                CalculateDiscountModule.RetrieveMemberOrStaffPromotionDetailByID(clsVariable, _transDetail, _transDetail.TransactionDiscountDetail.MemberDiscountID, DiscountType.DiscountType_MemberPrice)
            Else
                _transDetail.TransactionDiscountDetail.MemberPriceGroupID = 0

                DiscountAllowOtherPromo(True, DiscountType.DiscountType_MemberPrice)

            End If

            Dim strErrorMessage As String = ""
            Dim orgPrice As Decimal
            ' The total is read before recalculating so the history row holds the price before the
            ' change.
            orgPrice = _transDetail.TransactionSummary.fTotalSalePrice

            CalculateDiscountModule.CalculateDiscountForNormalTransaction(clsVariable, _transDetail, DiscountType.DiscountType_MemberPrice, True, strErrorMessage)

            DisplayOrderDetailAndDiscountInListview()

            If bolUseStaffPermission = True Then
                Dim intLogType, svLogType As Integer
                intLogType = 46
                If chkSkipMemberDiscount.Checked = False Then
                    svLogType = 0
                Else
                    svLogType = 1
                End If

                ' The log value is 0 when the member discount is applied again and 1 when it is
                ' skipped; it is saved with the authorising staff and reason.
                CalculateDiscountModule.SaveSkipCalculatePriceToHistoryTable(clsVariable, _transDetail, orgPrice, svLogType, curStaffAuthorize.AuthorizeStaffID, curStaffAuthorize.AllReasonText, intLogType)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Switches the discount basis between total price and unit price, saves it as 2 or 1, and
    ''' refreshes. Does nothing while the box is hidden, as it is after Load.
    ''' </summary>
    Private Sub chkSkipPriceDiscount_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSkipPriceDiscount.CheckedChanged

        If chkSkipPriceDiscount.Visible = False Then
            Exit Sub
        End If

        Dim bolChange As Boolean = False
        ' Only a real change of basis goes on to the database update and refresh.
        If chkSkipPriceDiscount.Checked = True Then
            If _transDetail.TransactionDiscountDetail.CalculateDiscountFrom <> CalculateDiscountProductBy.ByTotalPrice Then
                _transDetail.TransactionDiscountDetail.CalculateDiscountFrom = CalculateDiscountProductBy.ByTotalPrice
                bolChange = True
            End If
        Else
            If _transDetail.TransactionDiscountDetail.CalculateDiscountFrom <> CalculateDiscountProductBy.ByUnitPrice Then
                _transDetail.TransactionDiscountDetail.CalculateDiscountFrom = CalculateDiscountProductBy.ByUnitPrice
                bolChange = True
            End If
        End If


        If bolChange = True Then
            Dim tmpCalculateDiscountFrom As Integer

            ' The basis is stored as a number: 2 for total price, 1 for unit price, 0 for anything
            ' else.
            Select Case _transDetail.TransactionDiscountDetail.CalculateDiscountFrom
                Case CalculateDiscountProductBy.ByTotalPrice
                    tmpCalculateDiscountFrom = 2
                Case CalculateDiscountProductBy.ByUnitPrice
                    tmpCalculateDiscountFrom = 1
                Case Else
                    tmpCalculateDiscountFrom = 0
            End Select

            POSDiscountMySQL.UpdateCalculateProductFrom(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionID, _transDetail.ComputerID, tmpCalculateDiscountFrom)

            ' Changing the basis calls for a full discount refresh, not only a recalculation from
            ' one type, before the redraw.
            RefreshTransactionModule.RefreshDiscountPrice(clsVariable, False, True, _transDetail)

            DisplayOrderDetailAndDiscountInListview()
        End If
    End Sub

    ''' <summary>
    ''' Service-charge toggle: silent during Load, otherwise handled by the shared process with the
    ''' service-charge permission.
    ''' </summary>
    Private Sub chkCalculateServiceCharge_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCalculateServiceCharge.CheckedChanged

        If bolSkipCheckOtherDiscountPermission = True Then
            Exit Sub
        End If

        Call SkipCalculateServiceChargeAndVATProcess(True)

    End Sub

    ''' <summary>
    ''' Exclude-VAT toggle: silent during Load, otherwise handled by the shared process with the
    ''' exclude-VAT permission.
    ''' </summary>
    Private Sub chkSkipCalculateExcludeVAT_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSkipCalculateExcludeVAT.CheckedChanged

        If bolSkipCheckOtherDiscountPermission = True Then
            Exit Sub
        End If

        Call SkipCalculateServiceChargeAndVATProcess(False)
    End Sub

    ''' <summary>
    ''' Compares both boxes with the transaction's flags. On a difference it authorises if required,
    ''' saves both flags to the transaction and the database, redraws, and logs the change against
    ''' the total from before. forCalServicecharge chooses which permission is asked for, which box
    ''' is reverted on refusal, and which log values are written.
    ''' </summary>
    Private Sub SkipCalculateServiceChargeAndVATProcess(ByVal forCalServicecharge As Boolean)
        Dim curStaffAuthorize As New POSTypeClass.Data_POSAuthorize
        Dim billPromotion As Boolean

        If GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, EnumProgramPropertyList.Discount_BillPromotionBasedStaffPermission, 0) = 1 Then
            billPromotion = True
        Else
            billPromotion = False
        End If


        Dim bolChange As Boolean

        ' Both boxes are compared at once, so one call saves both flags even if only one box was
        ' changed.
        If chkCalculateServiceCharge.Checked <> _transDetail.TransactionDiscountDetail.IsCalculateServiceCharge Or _
            chkSkipCalculateExcludeVAT.Checked <> _transDetail.TransactionDiscountDetail.IsSkipCalculateExcludeVAT Then

            bolChange = True

            If billPromotion = False Then
                curStaffAuthorize.AuthorizeStaffID = clsUtilData.POSStaffData.iStaffID
                curStaffAuthorize.ReasonText = ""
            Else
                If forCalServicecharge = True Then
                    curStaffAuthorize = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.AuthorizeStaffPermission(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSStaffData.iStaffID, "SkipCalculateServiceCharge", True, True, 11)
                Else
                    curStaffAuthorize = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.AuthorizeStaffPermission(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSStaffData.iStaffID, "SkipCalculateExcludeVAT", True, True, 11)
                End If

                ' On refusal the box is flipped back. That raises CheckedChanged again, and the
                ' nested call finds both boxes equal to the stored flags, so it only redraws; then
                ' this call exits.
                If curStaffAuthorize.AuthorizeStaffID = -1 Then
                    If forCalServicecharge = True Then
                        chkCalculateServiceCharge.Checked = Not chkCalculateServiceCharge.Checked
                    Else
                        chkSkipCalculateExcludeVAT.Checked = Not chkSkipCalculateExcludeVAT.Checked
                    End If

                    Exit Sub
                End If
            End If

            ' The flags go onto the transaction first, so the redraw below calculates the service
            ' charge and VAT with them.
            _transDetail.TransactionDiscountDetail.IsCalculateServiceCharge = chkCalculateServiceCharge.Checked
            _transDetail.TransactionDiscountDetail.IsSkipCalculateExcludeVAT = chkSkipCalculateExcludeVAT.Checked

            POSDiscountMySQL.UpdateIsCalculateServiceChargeAndIsCalculateExcludeVATInOrderTransacion(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionID, _transDetail.ComputerID, chkCalculateServiceCharge.Checked, chkSkipCalculateExcludeVAT.Checked)

        Else
            bolChange = False
        End If

        Dim orgPrice As Decimal
        ' Read before DisplayOrderDetailAndDiscountInListview, which recalculates the summary, so
        ' the log keeps the total from before the change.
        orgPrice = _transDetail.TransactionSummary.fTotalSalePrice
        DisplayOrderDetailAndDiscountInListview()

        'Save Log
        If bolChange = True Then
            Dim intLogType, svLogType As Integer

            ' Service charge logs 0 when it is calculated and 1 when skipped; exclude-VAT logs 1
            ' when skipped and 0 otherwise. Each is saved with the authorising staff and reason.
            If forCalServicecharge = True Then
                intLogType = 45
                'Skip = Not Calculate
                If _transDetail.TransactionDiscountDetail.IsCalculateServiceCharge = True Then
                    svLogType = 0
                Else
                    svLogType = 1
                End If
            Else
                intLogType = 47
                If _transDetail.TransactionDiscountDetail.IsSkipCalculateExcludeVAT = True Then
                    svLogType = 1
                Else
                    svLogType = 0
                End If
            End If

            CalculateDiscountModule.SaveSkipCalculatePriceToHistoryTable(clsVariable, _transDetail, orgPrice, svLogType, curStaffAuthorize.AuthorizeStaffID, curStaffAuthorize.AllReasonText, intLogType)

        End If
    End Sub

End Class
