' Implements the dialog where a member or a staff person is attached to the open transaction and
' the discount that results is shown. The constructor and the Load event fix the mode (member or
' staff), scale the layout and set the captions. Load then runs LoadCurrentMemberStaffDiscount,
' which copies any code already attached into the text fields and draws the order list. A code can
' be typed, entered on the keypad or swiped and confirmed with Enter, or found with the search
' buttons, and is then resolved into _transDetail's discount detail. The code-entry and
' search-button paths end in CalculateMemberStaffPromotion, which recalculates the discounts and
' redraws the list. Every handler edits the single _transDetail held by the form, and
' TransactionDetail returns it.
Imports POSMySQL.POSControl
Imports FrontUtil

''' <summary>
''' Dialog form that keeps the discount mode and the transaction for its whole life. Every handler
''' reads and writes these two fields, so they must be set in the constructor before any event can
''' fire.
''' </summary>
Friend Class frmMemberStaffDiscount
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set once in the constructor and never changed. Every Select Case in the form branches on
    ''' Member or Staff, so any other enum value falls through those blocks with no action and no
    ''' caption change.
    ''' </summary>
    Private _discountType As POSTypeClass.DiscountType
    ''' <summary>
    ''' The transaction being edited. The discount modules receive it and update its discount detail
    ''' and order list in place. DisplayOrderDetailAndDiscountInListview replaces its
    ''' TransactionSummary on each redraw.
    ''' </summary>
    Private _transDetail As POSTypeClass.Data_TransactionDetail

    ''' <summary>
    ''' Supplies POSDBUtil and POSConn for every database and calculation call, and is passed whole
    ''' to the calculation modules.
    ''' </summary>
    Private clsVariable As ClassGlobalVariable
    ''' <summary>
    ''' Design-time size of the form. The constructor scales it with AdjustSizeByScreenResolution,
    ''' so these are not the final pixel size.
    ''' </summary>
    Private Const FORM_WIDTH As Integer = 960
    Private Const FORM_HEIGHT As Integer = 642

    ''' <summary>
    ''' Column positions in the list view, matching the order in which InsertDataIntoListview adds
    ''' sub items. Index 0 is the item's own text, which stays empty, so the product name sits at 1
    ''' and the order ID at 7.
    ''' </summary>
    Private Const POS_ORDERNAME As Integer = 1
    Private Const POS_AMOUNT As Integer = 2
    Private Const POS_TOTALPRICE As Integer = 3
    Private Const POS_OTHERDISCOUNT As Integer = 4
    Private Const POS_MEMBERSTAFFDISCOUNT As Integer = 5
    Private Const POS_SALEPRICE As Integer = 6
    Private Const POS_ORDERID As Integer = 7

    ''' <summary>
    ''' Returns _transDetail as it stands after whatever discount changes the dialog made, so the
    ''' caller can read the result once the form closes.
    ''' </summary>
    Public ReadOnly Property TransactionDetail() As POSTypeClass.Data_TransactionDetail
        Get
            Return _transDetail
        End Get
    End Property

    ''' <summary>
    ''' The order here matters: controls exist only after InitializeComponent, the layout is scaled
    ''' before any captions are set, and the mode and transaction are stored before
    ''' SetTextInControl, which reads _discountType.
    ''' </summary>
    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable, ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal discountType As POSTypeClass.DiscountType)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        'Default form and control anchor top left. Control size not change when change resolution
        Me.BackColor = Color.Lavender
        ' Stored before anything else that might need the connection.
        clsVariable = clsGlobalVariable
        ' The form is resized first, then every control, then the list view columns, so the
        ' columns scale to the final control size.
        Me.Size = clsAdjustFormAndControl.AdjustForm.AdjustSizeByScreenResolution(New Size(FORM_WIDTH, FORM_HEIGHT))
        clsAdjustFormAndControl.AdjustForm.AdjustControlByScreenResolution(Me)

        clsAdjustFormAndControl.AdjustForm.AdjustColumnInListviewByScreenResolution(Me.lvwDisplayOrderDetail)

        ' Must be assigned before SetTextInControl at the end of the constructor. That method
        ' picks its captions from this field and would otherwise see the enum's default value.
        _discountType = discountType
        _transDetail = transDetail

        ' Button visibility is decided only in member mode. Staff mode keeps the search button as
        ' the designer set it and hides only the two extra buttons.
        If _discountType = POSTypeClass.DiscountType.Member Then
            ' Program property 1098 equal to 1 shows the member search button. Any other value
            ' hides it, unless the lock setting below overrides that choice.
            If pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, 1098, 0) = 1 Then
                Me.cmdSearchMemberStaff.Visible = True
            Else
                Me.cmdSearchMemberStaff.Visible = False
            End If

            ' When member input is locked (POSLockInputMember > 0), typing on the keypad and the
            ' submit button are removed. A code then comes only from the text box with Enter,
            ' which is timed, or from the search button. The clear button takes the keypad's
            ' position so the layout has no gap. Load runs after this and may hide the search
            ' button again.
            If FrontUtil.clsUtilData.POSLockInputMember > 0 Then
                Me.cmdSearchMemberStaff.Visible = True
                Me.pnlKeyPad.Visible = False
                Me.cmdSubmitDiscount.Visible = False
                Me.cmdClearDiscount.Top = Me.pnlKeyPad.Top
                Me.cmdClearDiscount.Left = Me.pnlKeyPad.Left
            End If

            ' Hidden in both modes, and the constructor never shows it.
            Me.xcmdSearchMemberByManual.Visible = False

            ' The promotion package button appears only when the package feature flag is nonzero.
            ' It also needs a member attached to do anything (see xcmdUsePromotionPackage_Click).
            If FrontUtil.clsUtilData.POSMemberPromotionPackageFeature <> 0 Then
                Me.xcmdUsePromotionPackage.Visible = True
            Else
                Me.xcmdUsePromotionPackage.Visible = False
            End If
        Else
            ' Staff mode has no manual member search and no promotion package.
            Me.xcmdSearchMemberByManual.Visible = False
            Me.xcmdUsePromotionPackage.Visible = False
        End If

        ' Runs last, after _discountType is set, because it chooses the member or staff captions
        ' from that field.
        SetTextInControl()
    End Sub

#Region "Function"
    ''' <summary>
    ''' Time of the first character in the code box while member input is locked.
    ''' CheckLockKeyInputMemberTime receives it when Enter is pressed.
    ''' </summary>
    Private dInputStartTime As Date
    ''' <summary>
    ''' True while the code box is empty, so that the next text to appear restarts the input timer.
    ''' Load sets it to match any code already filled in.
    ''' </summary>
    Private bolZeroLenText As Boolean
    ''' <summary>
    ''' Sets the captions from the language table. Section 15 covers this form and each id is one
    ''' caption. The third argument is the literal text passed with that id. Some labels use other
    ''' sections (12, 13, 14, 5) because they share captions with other screens.
    ''' </summary>
    Private Sub SetTextInControl()
        Dim iLangID As Integer = 15
        Me.cmdCancel.Text = POSLanguageFunction.GetLanguageText(iLangID, 1, "Close")
        Me.cmdClearDiscount.Text = POSLanguageFunction.GetLanguageText(iLangID, 2, "ล้างส่วนลด")
        Me.cmdSubmitDiscount.Text = POSLanguageFunction.GetLanguageText(iLangID, 3, "คำนวณส่วนลด")

        ' Generic column headers. The mode-specific Select below replaces the member/staff
        ' discount header (chdMSDiscountPrice).
        Me.chdProductName.Text = POSLanguageFunction.GetLanguageText(iLangID, 4, "      รายการ")
        Me.chdProductAmount.Text = POSLanguageFunction.GetLanguageText(iLangID, 5, " จำนวน")
        Me.chdTotalPrice.Text = POSLanguageFunction.GetLanguageText(iLangID, 6, "ราคารวม       ")
        Me.chdDiscountPrice.Text = POSLanguageFunction.GetLanguageText(iLangID, 7, "ส่วนลดอื่น")
        Me.chdMSDiscountPrice.Text = POSLanguageFunction.GetLanguageText(iLangID, 8, "ส่วนลด")
        Me.chdSalePrice.Text = POSLanguageFunction.GetLanguageText(iLangID, 9, "ราคาขายจริง  ")

        ' Only a placeholder: DisplayOrderDetailAndDiscountInListview overwrites this label with
        ' the grand total on every redraw.
        Me.lblSalePrice.Text = POSLanguageFunction.GetLanguageText(12, 7, "ราคารวมทั้งหมด")

        ' Keypad captions are fixed symbols and digits and are not localized.
        Me.cmdKeyPadClear.Text = "C"
        Me.cmdKeyPadBack.Text = "<<"
        Me.cmdKeyPadZero.Text = "0"
        Me.cmdKeyPadOne.Text = "1"
        Me.cmdKeyPadTwo.Text = "2"
        Me.cmdKeyPadThree.Text = "3"
        Me.cmdKeyPadFour.Text = "4"
        Me.cmdKeyPadFive.Text = "5"
        Me.cmdKeyPadSix.Text = "6"
        Me.cmdKeyPadSeven.Text = "7"
        Me.cmdKeyPadEight.Text = "8"
        Me.cmdKeyPadNine.Text = "9"

        ' The edit-selection button gets its caption here, but whether it is visible is decided on
        ' each redraw.
        Me.xcmdEditManualSelectPromotion.Text = POSLanguageFunction.GetLanguageText(iLangID, 24, "แก้ไขรายการที่ลด")
        Me.xcmdUsePromotionPackage.Text = POSLanguageFunction.GetLanguageText(iLangID, 25, "Promotion Package")

        ' Member mode uses ids 10–16 and staff mode uses ids 17–23 for the same set of controls,
        ' so adding a caption to one mode means adding its counterpart to the other.
        Select Case _discountType
            Case POSTypeClass.DiscountType.Member
                Me.lblMemberStaffCode.Text = POSLanguageFunction.GetLanguageText(iLangID, 10, "รหัสสมาชิก :")
                Me.lblMemberStaffName.Text = POSLanguageFunction.GetLanguageText(iLangID, 11, "ชื่อ-นามสกุล :")
                Me.lblMemberStaffGroup.Text = POSLanguageFunction.GetLanguageText(iLangID, 12, "กลุ่มสมาชิก :")
                Me.chdMSDiscountPrice.Text = POSLanguageFunction.GetLanguageText(iLangID, 13, "ส่วนลดสมาชิก")
                Me.lblHeader.Text = POSLanguageFunction.GetLanguageText(iLangID, 14, "ส่วนลดสมาชิก")
                Me.cmdSearchMemberStaff.Text = POSLanguageFunction.GetLanguageText(iLangID, 15, "ค้นหาสมาชิก")
                Me.Text = POSLanguageFunction.GetLanguageText(iLangID, 16, "ส่วนลดสมาชิก")
            Case POSTypeClass.DiscountType.Staff
                Me.lblMemberStaffCode.Text = POSLanguageFunction.GetLanguageText(iLangID, 17, "รหัสพนักงาน :")
                Me.lblMemberStaffName.Text = POSLanguageFunction.GetLanguageText(iLangID, 18, "ชื่อ-นามสกุล :")
                Me.lblMemberStaffGroup.Text = POSLanguageFunction.GetLanguageText(iLangID, 19, "ตำแหน่งพนักงาน :")
                Me.chdMSDiscountPrice.Text = POSLanguageFunction.GetLanguageText(iLangID, 20, "ส่วนลดพนักงาน")
                Me.lblHeader.Text = POSLanguageFunction.GetLanguageText(iLangID, 21, "ส่วนลดพนักงาน")
                Me.cmdSearchMemberStaff.Text = POSLanguageFunction.GetLanguageText(iLangID, 22, "ค้นหาพนักงาน")
                Me.Text = POSLanguageFunction.GetLanguageText(iLangID, 23, "ส่วนลดพนักงาน")
        End Select
    End Sub
    ''' <summary>
    ''' Shows what the transaction already carries before the user acts, so reopening the dialog
    ''' shows the member or staff attached earlier. The fields are emptied first so that a mode with
    ''' no match leaves them blank. The list is then drawn from the current discounts. Load is its
    ''' only caller.
    ''' </summary>
    Private Sub LoadCurrentMemberStaffDiscount()
        Me.txtMemberStaffCode.Text = ""
        Me.txtMemberStaffName.Text = ""
        Me.txtMemberStaffGroup.Text = ""

        Select Case _discountType
            Case POSTypeClass.DiscountType.Member
                ' Code and name come straight from the transaction's discount detail. They are
                ' empty or default when nothing is attached yet.
                Me.txtMemberStaffCode.Text = _transDetail.TransactionDiscountDetail.MemberCode
                Me.txtMemberStaffName.Text = _transDetail.TransactionDiscountDetail.MemberName
                ' The group name is not stored on the transaction, so it is read from the database
                ' by MemberDiscountID each time.
                Me.txtMemberStaffGroup.Text = POSDBSQLFront.POSMemberStaff.GetMemberGroupNameFromMemberID(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionDiscountDetail.MemberDiscountID)
            Case POSTypeClass.DiscountType.Staff
                Me.txtMemberStaffCode.Text = _transDetail.TransactionDiscountDetail.StaffCode
                Me.txtMemberStaffName.Text = _transDetail.TransactionDiscountDetail.StaffName
                ' The staff role name is likewise looked up by StaffDiscountID rather than kept on
                ' the transaction.
                Me.txtMemberStaffGroup.Text = POSDBSQLFront.POSMemberStaff.GetStaffRoleNameFromStaffID(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionDiscountDetail.StaffDiscountID)
        End Select

        ' Draws the list so that it matches the loaded discount state.
        Call DisplayOrderDetailAndDiscountInListview()
    End Sub
    ''' <summary>
    ''' Rebuilds the whole list view from _transDetail. It fetches a table of per-order discount
    ''' columns, recalculates the transaction summary, and optionally folds the discounts of linked
    ''' child items into their set parent. It then writes one row per shown order, a subtotal, and
    ''' the promotion, other-discount, service-charge, other-income, VAT and grand-total rows,
    ''' followed by a promotion summary. At the end it updates the sale price label and the
    ''' edit-selection button. CalculateMemberStaffPromotion, the package button and
    ''' LoadCurrentMemberStaffDiscount all call it.
    ''' </summary>
    Private Sub DisplayOrderDetailAndDiscountInListview()
        Dim drOrderDetail As DataTable
        ' One row per order, keyed by OrderID, holding the discount columns read below:
        ' PricePromotionDiscount, EachProductOtherDiscount, OtherPercentDiscount, MemberDiscount,
        ' StaffDiscount, CouponDiscount, VoucherDiscount and CalculatePrice.
        drOrderDetail = CalculateDiscountModule.GetAndSetOrderDetailForDisplayOrderDetail(clsVariable, _transDetail, "")

        ' The summary must be refreshed before the rows are written, because the promotion,
        ' service charge, other income, VAT, exempt VAT and grand total rows further down all read
        ' _transDetail.TransactionSummary.
        _transDetail.TransactionSummary = RefreshTransactionModule.CalculateAndDisplayTransactionSummaryForTransaction(clsVariable, _transDetail, False)

        'คำนวณส่วนลดสินค้าอิสระให้แสดงที่สินค้าหลัก
        Dim i As Integer
        Dim odListProductSet As POSTypeClass.Data_OrderDetail
        Dim sMatchOrderList As String
        Dim drSelect() As DataRow, drSelectMatchProduct() As DataRow
        Dim odInfo As POSTypeClass.Data_OrderDetail
        Dim olSummary As POSTypeClass.Data_DiscountSummaryByPromotionName
        Dim sMsg As String
        Dim decOtherPromotionDiscount As Decimal = 0
        Dim decMemberStaffPromotionDiscount As Decimal = 0
        Dim decVat As Decimal
        ' With this setting on, the discounts of a set's children are shown on the parent line.
        ' The first loop adds each child's columns into its parent's row. The second loop zeroes
        ' the children's rows. The loops must run in this order, or the parent would add up values
        ' that were already zeroed. For example, a parent at CalculatePrice 100 with children at
        ' 20 and 30 shows 150, and each child shows 0.
        If FrontUtil.clsUtilData.POSDisplayPriceAtProductSetParent = True Then
            For Each odListProductSet In _transDetail.OrderList
                Select Case odListProductSet.iProductSetType
                    ' Set types 1, 6 and 7 are treated as parents. Their children are the orders
                    ' whose iOrderLinkID equals the parent's iOrderID.
                    Case 1, 6, 7
                        sMatchOrderList = ""
                        For Each odInfo In _transDetail.OrderList
                            ' Comment orders are left out even when linked, so their rows never
                            ' add to the parent.
                            If odInfo.iOrderLinkID = odListProductSet.iOrderID And odInfo.bIsComment = False Then
                                ' Builds a comma list such as "12, 15, " for the IN filter below.
                                sMatchOrderList = sMatchOrderList & odInfo.iOrderID & ", "
                            End If
                        Next
                        ' An empty list means the parent has no linked non-comment orders, so its
                        ' row is left as it is.
                        If sMatchOrderList <> "" Then
                            drSelectMatchProduct = drOrderDetail.Select("OrderID = " & odListProductSet.iOrderID)
                            ' The parent needs its own row in the table to receive the sums.
                            ' Without one, the children are not summed anywhere.
                            If drSelectMatchProduct.Length <> 0 Then
                                ' Removes the trailing ", ", turning "12, 15, " into "12, 15" so
                                ' the DataTable filter parses.
                                sMatchOrderList = Mid(sMatchOrderList, 1, Len(sMatchOrderList) - 2)
                                ' Child IDs that have no row in the table simply do not appear in
                                ' drSelect and add nothing.
                                drSelect = drOrderDetail.Select("OrderID IN (" & sMatchOrderList & ") ")

                                ' Each column is added one child at a time into the parent's first
                                ' matching row. With children at MemberDiscount 5 and 3 and a
                                ' parent at 0, the parent ends at 8.
                                For i = 0 To drSelect.Length - 1
                                    drSelectMatchProduct(0)("PricePromotionDiscount") = drSelectMatchProduct(0)("PricePromotionDiscount") + drSelect(i)("PricePromotionDiscount")

                                    drSelectMatchProduct(0)("EachProductOtherDiscount") = drSelectMatchProduct(0)("EachProductOtherDiscount") + drSelect(i)("EachProductOtherDiscount")
                                    drSelectMatchProduct(0)("OtherPercentDiscount") = drSelectMatchProduct(0)("OtherPercentDiscount") + drSelect(i)("OtherPercentDiscount")

                                    drSelectMatchProduct(0)("MemberDiscount") = drSelectMatchProduct(0)("MemberDiscount") + drSelect(i)("MemberDiscount")
                                    drSelectMatchProduct(0)("StaffDiscount") = drSelectMatchProduct(0)("StaffDiscount") + drSelect(i)("StaffDiscount")

                                    drSelectMatchProduct(0)("CouponDiscount") = drSelectMatchProduct(0)("CouponDiscount") + drSelect(i)("CouponDiscount")

                                    drSelectMatchProduct(0)("CalculatePrice") = drSelectMatchProduct(0)("CalculatePrice") + drSelect(i)("CalculatePrice")

                                    'คำนวณหา จำนวนที่มีส่วนลดรวมสำหรับการรวม set ลดราคา แล้วแสดงผลท้ายสุด
                                    drSelectMatchProduct(0)("VoucherDiscount") = drSelectMatchProduct(0)("VoucherDiscount") + drSelect(i)("VoucherDiscount")
                                Next i
                            End If
                        End If
                End Select
            Next
            ' Second pass: rows for set types -6 and -1 are zeroed so that their amounts, now
            ' shown on the parent, are not displayed or added up twice.
            For Each odListProductSet In _transDetail.OrderList
                Select Case odListProductSet.iProductSetType
                    Case -6, -1
                        drSelectMatchProduct = drOrderDetail.Select("OrderID = " & odListProductSet.iOrderID)
                        If drSelectMatchProduct.Length <> 0 Then
                            'Set สินค้าอิสระให้ลดราคา ละไม่pin ออกมา
                            drSelectMatchProduct(0)("PricePromotionDiscount") = 0
                            drSelectMatchProduct(0)("EachProductOtherDiscount") = 0
                            drSelectMatchProduct(0)("OtherPercentDiscount") = 0
                            drSelectMatchProduct(0)("MemberDiscount") = 0
                            drSelectMatchProduct(0)("StaffDiscount") = 0
                            drSelectMatchProduct(0)("CouponDiscount") = 0
                            drSelectMatchProduct(0)("CalculatePrice") = 0
                            'คำนวณหา จำนวนที่มีส่วนลดรวมสำหรับการรวม set ลดราคา แล้วแสดงผลท้ายสุด
                            drSelectMatchProduct(0)("VoucherDiscount") = 0
                        End If
                End Select
            Next
        End If

        ' The list is emptied first because every call writes all rows again.
        lvwDisplayOrderDetail.Items.Clear()

        ' Sum of the sale price column (OrderForeignPrice) over the shown orders, written in the
        ' subtotal row.
        Dim decTotalPrice As Decimal = 0

        ' Despite its name, this adds up quantities (fAmount) for the subtotal's amount column.
        ' decTotalPriceDiscountSummary adds up the total price column. The other two add up the
        ' "other" and the member/staff discount columns.
        Dim decTotalPriceSummary As Decimal = 0
        Dim decTotalOtherDiscountSummary As Decimal = 0
        Dim decTotalDiscountSummary As Decimal = 0
        Dim decTotalPriceDiscountSummary As Decimal = 0

        'รวมสินค้าแถมและGiftWare หาค่า  
        Dim decTotalPromotionDiscount As Decimal = 0

        ' Whether the current order gets a row. Orders with status 3 or 4 are neither listed nor
        ' added to any total.
        Dim bPin As Boolean
        Dim dTotalPrice As Decimal

        ' The value shown in the sale price column: the row's CalculatePrice plus VoucherDiscount,
        ' or fTotalPrice when the order has no row in the table.
        Dim OrderForeignPrice As Decimal

        For Each OrderDetail As POSTypeClass.Data_OrderDetail In _transDetail.OrderList
            Select Case OrderDetail.iOrderStatus
                Case 3, 4
                    bPin = False
                Case Else
                    bPin = True
            End Select
            If bPin = True Then
                ' An order missing from the table shows zero discounts and its own fTotalPrice as
                ' the sale price.
                drSelectMatchProduct = drOrderDetail.Select("OrderID = " & OrderDetail.iOrderID)
                If drSelectMatchProduct.Length = 0 Then
                    decOtherPromotionDiscount = 0
                    decMemberStaffPromotionDiscount = 0
                    OrderForeignPrice = OrderDetail.fTotalPrice
                Else
                    ' The mode decides which discount gets its own column. Member mode shows
                    ' MemberDiscount and counts StaffDiscount as "other". Staff mode does the
                    ' reverse. Coupon, price promotion, each-product other and other-percent
                    ' discounts always count as "other". VoucherDiscount is never in either
                    ' column.
                    Select Case _discountType
                        Case POSTypeClass.DiscountType.Member
                            ' Example: coupon 5 + staff 0 + price promotion 10 + each-product 0 +
                            ' other percent 2 gives 17 in the other-discount column.
                            decOtherPromotionDiscount = drSelectMatchProduct(0)("CouponDiscount") + drSelectMatchProduct(0)("StaffDiscount") + drSelectMatchProduct(0)("PricePromotionDiscount") + drSelectMatchProduct(0)("EachProductOtherDiscount") + drSelectMatchProduct(0)("OtherPercentDiscount")
                            decMemberStaffPromotionDiscount = drSelectMatchProduct(0)("MemberDiscount")
                        Case POSTypeClass.DiscountType.Staff
                            decOtherPromotionDiscount = drSelectMatchProduct(0)("CouponDiscount") + drSelectMatchProduct(0)("MemberDiscount") + drSelectMatchProduct(0)("PricePromotionDiscount") + drSelectMatchProduct(0)("EachProductOtherDiscount") + drSelectMatchProduct(0)("OtherPercentDiscount")
                            decMemberStaffPromotionDiscount = drSelectMatchProduct(0)("StaffDiscount")
                    End Select

                    ' VoucherDiscount is added back to the price, so with CalculatePrice 90 and
                    ' VoucherDiscount 10 the line shows 100. The voucher amount appears in the
                    ' promotion rows after the subtotal instead.
                    OrderForeignPrice = drSelectMatchProduct(0)("CalculatePrice") + drSelectMatchProduct(0)("VoucherDiscount")

                    'คำนวณหา จำนวนที่มีส่วนลดรวมสำหรับการรวม set ลดราคา แล้วแสดงผลท้ายสุด
                    decTotalPromotionDiscount = decTotalPromotionDiscount + drSelectMatchProduct(0)("VoucherDiscount")
                End If

                ' When discounts are figured from the net price, the total price column shows
                ' quantity times the retail unit price, for example 3 × 25 = 75. Otherwise it
                ' shows the stored fTotalPrice.
                If _transDetail.TransactionDiscountDetail.CalculateDiscountFrom = POSTypeClass.CalculateDiscountProductBy.NetPrice Then
                    dTotalPrice = OrderDetail.fAmount * OrderDetail.fRetailPricePerUnit
                Else
                    dTotalPrice = OrderDetail.fTotalPrice
                End If

                Dim pinColor As Color
                ' Orders with status 5, 7 or 8 are drawn in blue and all others in black. Color
                ' only marks the row and does not change any total.
                Select Case OrderDetail.iOrderStatus
                    Case 5, 7, 8
                        pinColor = Color.Blue
                    Case Else
                        pinColor = Color.Black
                End Select

                ' Strings are formatted with the shop's amount and price formats before insertion,
                ' so the list holds display text, not numbers.
                Call InsertDataIntoListview _
                   (RefreshTransactionModule.GetDisplayProductNameFromData_OrderDetail(clsVariable, OrderDetail), _
                    Format(OrderDetail.fAmount, FrontUtil.clsUtilData.StringFormat_Amount), _
                    Format(dTotalPrice, FrontUtil.clsUtilData.StringFormat_Price), _
                    Format(decOtherPromotionDiscount, FrontUtil.clsUtilData.StringFormat_Price), _
                    Format(decMemberStaffPromotionDiscount, FrontUtil.clsUtilData.StringFormat_Price), _
                    Format(OrderForeignPrice, FrontUtil.clsUtilData.StringFormat_Price), _
                    OrderDetail.iOrderID, _
                    pinColor)

                ' Each column has its own running total, written together in the subtotal row
                ' after the loop.
                decTotalPriceSummary = decTotalPriceSummary + OrderDetail.fAmount
                decTotalPriceDiscountSummary = decTotalPriceDiscountSummary + dTotalPrice
                decTotalOtherDiscountSummary = decTotalOtherDiscountSummary + decOtherPromotionDiscount
                decTotalDiscountSummary = decTotalDiscountSummary + decMemberStaffPromotionDiscount
                decTotalPrice = decTotalPrice + OrderForeignPrice
            End If
        Next

        ' A blank blue row separates the orders from the subtotal. Every row that is not an order
        ' carries order ID -1, so the ID column tells order rows apart from others.
        Call InsertDataIntoListview("", "", "", "", "", "", -1, Color.Blue)

        'For Display Normal Currency
        Call InsertDataIntoListview(POSLanguageFunction.GetLanguageText(14, 32, "Sub Total"), _
                               Format(decTotalPriceSummary, FrontUtil.clsUtilData.StringFormat_Amount), _
                               Format(decTotalPriceDiscountSummary, FrontUtil.clsUtilData.StringFormat_Price), _
                               Format(decTotalOtherDiscountSummary, FrontUtil.clsUtilData.StringFormat_Price), _
                               Format(decTotalDiscountSummary, FrontUtil.clsUtilData.StringFormat_Price), _
                               Format(decTotalPrice, FrontUtil.clsUtilData.StringFormat_Price), _
                               -1, _
                               Color.Blue)

        ' Only when some shown order had a voucher discount are the promotions of type 5 listed,
        ' each as a negative amount in the sale price column. For example, a promotion worth 20
        ' shows -20.
        If decTotalPromotionDiscount <> 0 Then
            Call InsertDataIntoListview("", "", "", "", "", "", -1, Color.Black)
            ' Other promotion types in the summary are not listed here. They appear only in the
            ' promotion summary at the end.
            For Each olSummary In _transDetail.TransactionSummary.SummaryByPromotionNameList
                If olSummary.PromotionTypeID = 5 Then
                    Call InsertDataIntoListview(olSummary.PromotionName, _
                                   "", _
                                   "", _
                                   "", _
                                    "", _
                                   Format(-olSummary.PromotionDiscountPrice, FrontUtil.clsUtilData.StringFormat_Price), _
                                   -1, _
                                   Color.Black)
                End If
            Next
        End If

        ' A transaction-level other discount is shown as a negative sale price, for example 50
        ' shows -50. Zero or negative values add no row.
        If _transDetail.TransactionDiscountDetail.OtherAmountDiscount > 0 Then
            Call InsertDataIntoListview("", "", "", "", "", "", -1, Color.Black)
            Call InsertDataIntoListview(POSLanguageFunction.GetLanguageText(14, 5, "ส่วนลดอื่นๆ"), _
                                       "", _
                                       "", _
                                       "", _
                                        "", _
                                       Format(-_transDetail.TransactionDiscountDetail.OtherAmountDiscount, FrontUtil.clsUtilData.StringFormat_Price), _
                                       -1, _
                                       Color.Black _
                                       )
        End If

        ' Shop property DisplayReceiptVATableType = 2 shows service charge and other income
        ' without VAT, then one combined VAT line. Any other value shows service charge and other
        ' income with VAT included and a line for the products' exclusive VAT only.
        If FrontUtil.clsUtilData.POSShopProperty("DisplayReceiptVATableType") = 2 Then
            If _transDetail.TransactionSummary.ServiceCharge.fServiceChargeWithoutVAT > 0 Then
                ' The caption includes the configured service charge percentage, and the amount is
                ' the charge before VAT.
                sMsg = POSLanguageFunction.GetLanguageText(14, 6, "Service charge") & " " & Format(FrontUtil.clsUtilData.POSServiceCharge, FrontUtil.clsUtilData.StringFormat_Percent) & "%"
                Call InsertDataIntoListview(sMsg, "", "", "", "", _
                                            Format(_transDetail.TransactionSummary.ServiceCharge.fServiceChargeWithoutVAT, FrontUtil.clsUtilData.StringFormat_Price), _
                                            -1, Color.Black)
            End If

            If _transDetail.TransactionSummary.fOtherIncomeSummary > 0 Then
                ' A single other-income entry is shown by its own display name. With several
                ' entries, or none, the generic caption is used.
                If _transDetail.OtherIncomeList.Count = 1 Then
                    sMsg = _transDetail.OtherIncomeList.Item(0).IncomeDisplayName
                Else
                    sMsg = POSLanguageFunction.GetLanguageText(5, 44, "ค่าอื่น ๆ")
                End If
                Call InsertDataIntoListview(sMsg, "", "", "", "", _
                                            Format(_transDetail.TransactionSummary.fOtherIncomeSummary, FrontUtil.clsUtilData.StringFormat_Price), -1, Color.Black)
            End If

            ' Combined VAT = service-charge VAT + product exclusive VAT + other-income VAT. For
            ' example, 7 + 14 + 0 gives a VAT line of 21. When the sum is zero the line is left
            ' out.
            decVat = _transDetail.TransactionSummary.ServiceCharge.fServiceChargeExcludeVAT + _transDetail.TransactionSummary.TransactionProductVAT.fPriceExcludeVAT + _transDetail.TransactionSummary.fOtherIncomeSummaryVAT
            If decVat > 0 Then
                sMsg = POSLanguageFunction.GetLanguageText(14, 7, "VAT") & " " & Format(FrontUtil.clsUtilData.POSShopVAT, FrontUtil.clsUtilData.StringFormat_Percent) & "%"
                Call InsertDataIntoListview(sMsg, "", "", "", "", _
                                            Format(decVat, FrontUtil.clsUtilData.StringFormat_Price), -1, Color.Black)
            End If
        Else
            'ค่าบริการ
            If _transDetail.TransactionSummary.ServiceCharge.fServiceChargePrice > 0 Then
                ' In this branch the service charge shown already includes VAT, so no separate VAT
                ' row is added for it.
                sMsg = POSLanguageFunction.GetLanguageText(14, 8, "Service charge(รวม VAT แล้ว)") & " " & Format(FrontUtil.clsUtilData.POSServiceCharge, FrontUtil.clsUtilData.StringFormat_Percent) & "%"
                Call InsertDataIntoListview(sMsg, "", "", "", "", _
                                            Format(_transDetail.TransactionSummary.ServiceCharge.fServiceChargePrice, FrontUtil.clsUtilData.StringFormat_Price), _
                                            -1, Color.Black)
            End If

            'ค่าส่งอาหารได้รวม VAT แล้ว
            If _transDetail.TransactionSummary.fOtherIncomeSummary > 0 Then
                ' Same naming rule as the other branch: one entry uses its name, otherwise the
                ' generic caption.
                If _transDetail.OtherIncomeList.Count = 1 Then
                    sMsg = _transDetail.OtherIncomeList.Item(0).IncomeDisplayName
                Else
                    sMsg = POSLanguageFunction.GetLanguageText(5, 44, "ค่าอื่น ๆ")
                End If
                Call InsertDataIntoListview(sMsg, "", "", "", "", _
                                             Format(_transDetail.TransactionSummary.fOtherIncomeSummary + _transDetail.TransactionSummary.fOtherIncomeSummaryVAT, FrontUtil.clsUtilData.StringFormat_Price), -1, Color.Black)
            End If

            ' Only product VAT charged on top of the price gets its own row in this mode.
            If _transDetail.TransactionSummary.TransactionProductVAT.fPriceExcludeVAT > 0 Then
                sMsg = POSLanguageFunction.GetLanguageText(14, 9, "Exl. VAT") & " " & Format(FrontUtil.clsUtilData.POSShopVAT, FrontUtil.clsUtilData.StringFormat_Percent) & "%"
                Call InsertDataIntoListview(sMsg, "", "", "", "", _
                                               Format(_transDetail.TransactionSummary.TransactionProductVAT.fPriceExcludeVAT, FrontUtil.clsUtilData.StringFormat_Price), _
                                               -1, Color.Black)
            End If
        End If

        ' Shown for any nonzero exempt VAT, whether positive or negative, in both display modes.
        If _transDetail.TransactionSummary.fExemptVAT <> 0 Then
            sMsg = POSLanguageFunction.GetLanguageText(14, 35, "Exempt VAT")
            Call InsertDataIntoListview(sMsg, _
                                        "", _
                                        "", _
                                        "", _
                                        "", _
                                        Format(_transDetail.TransactionSummary.fExemptVAT, FrontUtil.clsUtilData.StringFormat_Price), _
                                        -1, _
                                        Color.Black)
        End If

        ' A separator and then the grand total in red, taken from the summary refreshed at the top
        ' of this method.
        Call InsertDataIntoListview("", "", "", "", "", "", -1, Color.Black)
        Call InsertDataIntoListview(POSLanguageFunction.GetLanguageText(13, 10, "ราคารวมทั้งหมด"), _
                                    "", "", "", "", _
                                    Format(_transDetail.TransactionSummary.fGrandTotalPrice, FrontUtil.clsUtilData.StringFormat_Price), _
                                    -1, Color.Red)

        ' The summary lists each promotion's discount in the total price column and then their
        ' sum. For example, promotions of 20 and 15 give a total row of 35. The section is skipped
        ' when the summary holds no promotions.
        If _transDetail.TransactionSummary.SummaryByPromotionNameList.Count > 0 Then
            Call InsertDataIntoListview("", "", "", "", "", "", -1, Color.Black)
            sMsg = POSLanguageFunction.GetLanguageText(13, 16, "สรุปโปรโมชั่น")
            Call InsertDataIntoListview(sMsg, "", "", "", "", "", -1, Color.Black)
            Dim decSumTotalDiscount As Decimal = 0
            For Each olSummary In _transDetail.TransactionSummary.SummaryByPromotionNameList
                sMsg = olSummary.PromotionDiscountPrice
                Call InsertDataIntoListview(olSummary.PromotionName, _
                                               "", _
                                               Format(olSummary.PromotionDiscountPrice, FrontUtil.clsUtilData.StringFormat_Price), _
                                               "", _
                                               "", _
                                               "", -1, Color.Black)
                decSumTotalDiscount = decSumTotalDiscount + olSummary.PromotionDiscountPrice
            Next
            sMsg = POSLanguageFunction.GetLanguageText(13, 17, "รวมส่วนลด")
            Call InsertDataIntoListview(sMsg, "", Format(decSumTotalDiscount, FrontUtil.clsUtilData.StringFormat_Price), "", "", "", -1, Color.Black)
        End If

        ' Replaces the caption set in SetTextInControl with the grand total, so the label always
        ' matches the last redraw.
        Me.lblSalePrice.Text = Format(_transDetail.TransactionSummary.fGrandTotalPrice, FrontUtil.clsUtilData.StringFormat_Price)

        ' The edit-selection button is shown only when the attached member's or staff's promotion
        ' needs a manual choice of items (flag = 1). It is checked again on every redraw because
        ' the attached person can change.
        Select Case _discountType
            Case POSTypeClass.DiscountType.Member
                If _transDetail.TransactionDiscountDetail.MemberManualSelectPromotion = 1 Then
                    Me.xcmdEditManualSelectPromotion.Visible = True
                Else
                    Me.xcmdEditManualSelectPromotion.Visible = False
                End If
            Case POSTypeClass.DiscountType.Staff
                If _transDetail.TransactionDiscountDetail.StaffManualSelectPromotion = 1 Then
                    Me.xcmdEditManualSelectPromotion.Visible = True
                Else
                    Me.xcmdEditManualSelectPromotion.Visible = False
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Adds one display row. The item's own text (column 0) stays empty, and the seven values
    ''' become sub items 1–7 in the order of the POS_ constants. The order ID is stored as text,
    ''' with -1 for rows that are not orders.
    ''' </summary>
    Private Sub InsertDataIntoListview(ByVal productName As String, ByVal amount As String, ByVal totalPrice As String, ByVal otherDiscount As String, ByVal msDiscount As String, ByVal salePrice As String, ByVal orderID As Integer, ByVal foreColor As Color)
        Dim olstItem As New ListViewItem

        olstItem.SubItems.Add(productName)
        olstItem.SubItems.Add(amount)
        olstItem.SubItems.Add(totalPrice)
        olstItem.SubItems.Add(otherDiscount)
        olstItem.SubItems.Add(msDiscount)
        olstItem.SubItems.Add(salePrice)
        olstItem.SubItems.Add(CStr(orderID))
        olstItem.ForeColor = foreColor

        Me.lvwDisplayOrderDetail.Items.Add(olstItem)
    End Sub
    ''' <summary>
    ''' Recalculates all discounts for the transaction in the current mode and then redraws. In
    ''' member mode with the package feature on, any promotion package already used is checked
    ''' first. If that check resets the promotions, the calculation starts from the first configured
    ''' discount priority instead of Member. In member mode the member name is written into the
    ''' transaction after the redraw.
    ''' </summary>
    Private Sub CalculateMemberStaffPromotion()
        Dim sCalcResult As String = ""
        Select Case _discountType
            Case POSTypeClass.DiscountType.Member
                Dim bolIsResetAllPromotion As Boolean = False

                ' The package check only runs when the feature is on, so with the feature off
                ' bolIsResetAllPromotion stays False and the normal member calculation is used.
                If FrontUtil.clsUtilData.POSMemberPromotionPackageFeature <> 0 Then
                    ' ตรวจสอบว่ามีการใช้ Promotion Package ก่อนหน้านี้หรือไม่
                    MemberPromotionPackageModule.MemberPromotionPackage_CheckAndResetPromotionPackageAndReCalculateDiscountForCurrentMember(clsVariable, _transDetail.TransactionDiscountDetail.MemberDiscountID, _transDetail, bolIsResetAllPromotion)
                End If

                ' The check call can set bolIsResetAllPromotion. When it is True, the remaining
                ' discounts are calculated from CalculateDiscountPriority.Item(0) rather than from
                ' the member discount type.
                If bolIsResetAllPromotion = True Then
                    ' เ เล้วได้ยกเลิก Promotion Package ไปแล้ว
                    ' คำนวณส่วนลดที่เหลือ
                    CalculateDiscountModule.CalculateDiscountForNormalTransaction(clsVariable, _transDetail, FrontUtil.clsUtilData.CalculateDiscountPriority.Item(0), True, sCalcResult)
                Else
                    ' ยังไม่เคยใช้ Promotion Packageใดๆ
                    ' คำนวณส่วนลดตามปกติ
                    CalculateDiscountModule.CalculateDiscountForNormalTransaction(clsVariable, _transDetail, POSTypeClass.DiscountType.Member, True, sCalcResult)
                End If
            Case POSTypeClass.DiscountType.Staff
                ' Staff mode always calculates with the Staff discount type, with no package
                ' handling.
                CalculateDiscountModule.CalculateDiscountForNormalTransaction(clsVariable, _transDetail, POSTypeClass.DiscountType.Staff, True, sCalcResult)
        End Select

        ' The list is redrawn only after the calculation, so it shows the new discount columns and
        ' summary.
        Call DisplayOrderDetailAndDiscountInListview()

        If _discountType = POSTypeClass.DiscountType.Member Then
            ' Runs after the redraw. It is member-only and has no staff counterpart here.
            CalculateDiscountModule.SetMemberNameInTransaction(clsVariable, _transDetail)
        End If
    End Sub
    ''' <summary>
    ''' Resolves the code in the text box into the transaction's member or staff discount and
    ''' recalculates. The permission check runs first. Each lookup that fails puts focus back on the
    ''' code box and returns without recalculating. On success the text box is overwritten with the
    ''' stored code and the name and group fields are filled in. The submit button and Enter in the
    ''' code box both call it.
    ''' </summary>
    Private Sub CheckValidMemberStaffCodeDataAndInsertPromotionDetail()
        Dim sMsg As String = ""
        Dim clsMemberPrivilegeInfo As POSTypeClass.CAC_MemberAndPrivilegeInfo

        'ตรวจสอบว่าสามารถใช้ discount น้ำได้หรือไม่
        If CalculateDiscountModule.CanUseThisDiscountFunction(clsVariable, _transDetail, False, POSTypeClass.ManageOrderOperation.Common_MemberStaffDiscount) = False Then
            Exit Sub
        End If

        Select Case _discountType
            Case POSTypeClass.DiscountType.Member
                ' Under this main-system company setting the typed code is first looked up with
                ' GetCACMemberInfo to get a MemberID, and the discount is then attached by ID.
                ' Other settings attach it directly by code.
                If FrontUtil.clsUtilData.POSMainSystemCompany = POSTypeClass.MainSystemForCompany.FendeVan_Restaurant Then
                    clsMemberPrivilegeInfo = New POSTypeClass.CAC_MemberAndPrivilegeInfo
                    If POSCAsianFeature.POSCACFeature.GetCACMemberInfo(clsVariable.POSDBUtil, clsVariable.POSConn, Me.txtMemberStaffCode.Text, clsMemberPrivilegeInfo, sMsg) = False Then
                        ' An empty sMsg means the lookup failed with nothing to show, so the user
                        ' only sees the focus return to the box.
                        If sMsg <> "" Then
                            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(sMsg, FrontUtil.POSLanguageFunction.GetLanguageText(10, 6, "ผิดพลาด"), MessageBoxIcon.Exclamation)
                        End If
                        Me.txtMemberStaffCode.Select()
                        Exit Sub
                    ElseIf CalculateDiscountModule.RetrieveMemberOrStaffPromotionDetailByID(clsVariable, _transDetail, clsMemberPrivilegeInfo.MemberID, POSTypeClass.DiscountType.Member) = False Then
                        Me.txtMemberStaffCode.Select()
                        Exit Sub
                    Else
                        ' The box is overwritten with the code stored on the transaction, so what
                        ' was typed or swiped is replaced by the stored form.
                        Me.txtMemberStaffCode.Text = _transDetail.TransactionDiscountDetail.MemberCode
                        Me.txtMemberStaffName.Text = _transDetail.TransactionDiscountDetail.MemberName
                        Me.txtMemberStaffGroup.Text = POSDBSQLFront.POSMemberStaff.GetMemberGroupNameFromMemberID(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionDiscountDetail.MemberDiscountID)
                    End If
                Else
                    ' A single lookup by code. On failure the typed text stays in the box for
                    ' correction.
                    If CalculateDiscountModule.RetrieveMemberOrStaffPromotionDetailByCode(clsVariable, _transDetail, Me.txtMemberStaffCode.Text, POSTypeClass.DiscountType.Member) = False Then
                        Me.txtMemberStaffCode.Select()
                        Exit Sub
                    Else
                        Me.txtMemberStaffCode.Text = _transDetail.TransactionDiscountDetail.MemberCode
                        Me.txtMemberStaffName.Text = _transDetail.TransactionDiscountDetail.MemberName
                        Me.txtMemberStaffGroup.Text = POSDBSQLFront.POSMemberStaff.GetMemberGroupNameFromMemberID(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionDiscountDetail.MemberDiscountID)
                    End If
                End If

            Case POSTypeClass.DiscountType.Staff
                ' Staff codes are always resolved directly by code, whatever the company setting.
                If CalculateDiscountModule.RetrieveMemberOrStaffPromotionDetailByCode(clsVariable, _transDetail, Me.txtMemberStaffCode.Text, POSTypeClass.DiscountType.Staff) = False Then
                    Me.txtMemberStaffCode.Select()
                    Exit Sub
                Else
                    Me.txtMemberStaffCode.Text = _transDetail.TransactionDiscountDetail.StaffCode
                    Me.txtMemberStaffName.Text = _transDetail.TransactionDiscountDetail.StaffName
                    Me.txtMemberStaffGroup.Text = POSDBSQLFront.POSMemberStaff.GetStaffRoleNameFromStaffID(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionDiscountDetail.StaffDiscountID)
                End If
        End Select

        ' Reached only when the lookup succeeded, since every failure above returns first.
        Call CalculateMemberStaffPromotion()
    End Sub
#End Region

    ''' <summary>
    ''' Removes the attached member or staff discount. It acts only when an ID greater than 0 is
    ''' attached and the clear operation is allowed. Bonus items tied to the discount are cleared
    ''' before the discount data, because that step needs the price group ID and amount type still
    ''' set on the detail. The three text fields are emptied afterward, including when nothing was
    ''' attached, but not when the permission check fails.
    ''' </summary>
    Private Sub cmdClearDiscount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearDiscount.Click
        Dim iPromotionGroupID As Integer

        Select Case _discountType
            Case POSTypeClass.DiscountType.Member
                If _transDetail.TransactionDiscountDetail.MemberDiscountID > 0 Then
                    'ตรวจสอบว่าสามารถใช้ discount นี้ได้หรือไม่
                    If CalculateDiscountModule.CanUseThisDiscountFunction(clsVariable, _transDetail, False, POSTypeClass.ManageOrderOperation.Common_ClearMemberStaffDiscount) = False Then
                        Exit Sub
                    End If

                    ' Amount types 0 and 100 need no item cleanup. Any other type may have added
                    ' bonus products or vouchers that must be removed with the discount.
                    Select Case _transDetail.TransactionDiscountDetail.MemberDiscountAmountType
                        Case 0, 100
                            ' ส่วนลดทั้งบิล ไม่มีการเซ็ต ProductSetID บน OrderDetail ไม่ต้องทำอะไร
                        Case Else
                            ' กรณีซื้อตัวหลัก แถมสินค้าชิ้นอื่น
                            iPromotionGroupID = _transDetail.TransactionDiscountDetail.MemberPriceGroupID

                            ' ProductSetID จะลบ ProductSetID ของ สินค้าแถม ที่เกิดจาก ส่วนลด ของ amount type นั้นๆ
                            ' * ยกเว้น CalculateForeignProductLimitPerOrder ที่ลบไม่ได้
                            Call CalculateNPromotionVersion6.ClearAllBonusProductAndNextReceiptCouponVoucherInTransaction(clsVariable, iPromotionGroupID, _transDetail.TransactionDiscountDetail.MemberDiscountAmountType, _transDetail)
                    End Select

                    CalculateDiscountModule.ClearMemberDiscountData(clsVariable, _transDetail)
                    ' Recalculates and redraws so the list drops the cleared discount.
                    Call CalculateMemberStaffPromotion()
                End If
            Case POSTypeClass.DiscountType.Staff
                If _transDetail.TransactionDiscountDetail.StaffDiscountID > 0 Then
                    'ตรวจสอบว่าสามารถใช้ discount นี้ได้หรือไม่
                    If CalculateDiscountModule.CanUseThisDiscountFunction(clsVariable, _transDetail, False, POSTypeClass.ManageOrderOperation.Common_ClearMemberStaffDiscount) = False Then
                        Exit Sub
                    End If

                    ' Same rule as member mode, using the staff amount type and staff price group.
                    Select Case _transDetail.TransactionDiscountDetail.StaffDiscountAmountType
                        Case 0, 100
                            ' ส่วนลดทั้งบิล ไม่มีการเซ็ต ProductSetID บน OrderDetail ไม่ต้องทำอะไร
                        Case Else
                            ' กรณีซื้อตัวหลัก แถมสินค้าชิ้นอื่น
                            iPromotionGroupID = _transDetail.TransactionDiscountDetail.StaffPriceGroupID

                            ' ProductSetID จะลบ ProductSetID ของ สินค้าแถม ที่เกิดจาก ส่วนลด ของ amount type นั้นๆ
                            ' * ยกเว้น CalculateForeignProductLimitPerOrder ที่ลบไม่ได้
                            Call CalculateNPromotionVersion6.ClearAllBonusProductAndNextReceiptCouponVoucherInTransaction(clsVariable, iPromotionGroupID, _transDetail.TransactionDiscountDetail.StaffDiscountAmountType, _transDetail)
                    End Select

                    CalculateDiscountModule.ClearStaffDiscountData(clsVariable, _transDetail)
                    ' Recalculates and redraws with the staff discount removed.
                    Call CalculateMemberStaffPromotion()
                End If
        End Select

        ' Runs for both modes, after a clear or when nothing was attached.
        Me.txtMemberStaffCode.Text = ""
        Me.txtMemberStaffName.Text = ""
        Me.txtMemberStaffGroup.Text = ""
    End Sub
    ''' <summary>
    ''' Before closing, any bonus orders still unsubmitted in the transaction are settled, so
    ''' closing the dialog does not leave them in an in-between state.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        'มี ordertype = 22 unsubmit ให้ submit ก่อน close หรือไม่
        ' ถ้า submit แล้ว แต่ ordertype = 22 นี้ยัง unsubmit ให้เอาออก
        Call CalculateDiscountModule.CheckAndSubmitUnSubmitBonusOrder(clsVariable, _transDetail)

        Me.Close()
    End Sub
    ''' <summary>
    ''' Times manual entry while member input is locked. The timer starts when the first character
    ''' appears. It restarts when several characters appear at once into a box that was empty, for
    ''' example a paste or a swipe after clearing. Typing "1" then "12" keeps the first time.
    ''' Clearing and then pasting "123" starts the timer at the paste.
    ''' </summary>
    Private Sub txtMemberStaffCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMemberStaffCode.TextChanged
        Select Case _discountType
            Case POSTypeClass.DiscountType.Member
                If FrontUtil.clsUtilData.POSLockInputMember > 0 Then
                    ' Len of an empty string is 0, which marks the box as empty so the next input
                    ' restarts the timer.
                    Dim ilen As Integer = Len(Me.txtMemberStaffCode.Text)
                    If ilen = 0 Then
                        bolZeroLenText = True
                    ElseIf ilen = 1 Then
                        dInputStartTime = Now
                        bolZeroLenText = False
                    ElseIf ilen > 1 Then
                        ' The box was empty before this change, so text that arrives in one step
                        ' still gets a start time.
                        If bolZeroLenText = True Then
                            dInputStartTime = Now
                            bolZeroLenText = False
                        End If
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Enter confirms the code. Every other key passes through to the text box unchanged.
    ''' </summary>
    Private Sub txtMemberStaffCode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMemberStaffCode.KeyPress
        Select Case e.KeyChar
            Case ChrW(Keys.Enter)
                Select Case _discountType
                    Case POSTypeClass.DiscountType.Member
                        ' In member mode with input locked, CheckLockKeyInputMemberTime judges the
                        ' time since dInputStartTime. When it returns False the code is discarded
                        ' and nothing is looked up. Staff mode skips this check.
                        If FrontUtil.clsUtilData.POSLockInputMember > 0 Then
                            If POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.CheckLockKeyInputMemberTime(dInputStartTime) = False Then
                                Me.txtMemberStaffCode.Text = ""
                                Me.txtMemberStaffCode.Select()
                                Exit Sub
                            End If
                        End If
                End Select
                ' The text goes through the card reader conversion before validation, so a swiped
                ' string is turned into the code the lookup expects. Setting Text here also raises
                ' TextChanged.
                Me.txtMemberStaffCode.Text = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.ReadTextFromMagneticCardReader(Me.txtMemberStaffCode.Text)
                ' Validates, attaches and recalculates. Any failure leaves focus in the code box.
                CheckValidMemberStaffCodeDataAndInsertPromotionDetail()
        End Select
    End Sub
    ''' <summary>
    ''' Finds a member or staff person through a search window instead of a typed code. In member
    ''' mode the path depends on the lock setting and the company setting. Every success ends at the
    ''' recalculation after the Select, and every cancel or failure returns before it.
    ''' </summary>
    Private Sub cmdSearchMemberStaff_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSearchMemberStaff.Click
        Select Case _discountType
            Case POSTypeClass.DiscountType.Member
                If FrontUtil.clsUtilData.POSLockInputMember = 0 Then
                    ' The normal member search needs the "Member_Info" permission first, then a
                    ' member chosen in FormSearchMember, then the discount permission check, then
                    ' the lookup by the chosen member's ID.
                    If FrontUtil.clsUtilData.POSMainSystemCompany <> POSTypeClass.MainSystemForCompany.FendeVan_Restaurant Then
                        ' check authorize to access member
                        Dim AuthorizeData As New POSTypeClass.Data_POSAuthorize
                        AuthorizeData = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.StaffAutorizeThisFunction(clsVariable.POSDBUtil, clsVariable.POSConn _
                                                                               , FrontUtil.clsUtilData.POSStaffData.iStaffID _
                                                                               , "Member_Info" _
                                                                               , FrontUtil.POSLanguageFunction.GetLanguageText(10, 55, "ไม่อนุญาตให้ค้นหาสมาชิก") _
                                                                               , FrontUtil.POSLanguageFunction.GetLanguageText(10, 57, "ไม่สามารถค้นหาสมาชิกได้") _
                                                                               , False _
                                                                               , False _
                                                                               , False _
                                                                               , 10002 _
                                                                               )

                        ' An AuthorizeStaffID of -1 means permission was refused, so nothing is
                        ' searched.
                        If AuthorizeData.AuthorizeStaffID = -1 Then
                            Exit Sub
                        End If

                        ' show member search window
                        Dim objFormSeachMember As New FrontCenterObjectLib.FormSearchMember(clsVariable.POSConn, clsVariable.POSDBUtil, FrontUtil.clsUtilData.POSShopID, False)
                        If objFormSeachMember.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                            Exit Sub
                        End If

                        'ตรวจสอบว่าสามารถใช้ discount น้ำได้หรือไม่
                        If CalculateDiscountModule.CanUseThisDiscountFunction(clsVariable, _transDetail, False, POSTypeClass.ManageOrderOperation.Common_MemberStaffDiscount) = False Then
                            Me.txtMemberStaffCode.Select()
                            Exit Sub
                        End If

                        If CalculateDiscountModule.RetrieveMemberOrStaffPromotionDetailByID(clsVariable, _transDetail, objFormSeachMember.xOutMemberInfo.iMemberID, POSTypeClass.DiscountType.Member) = False Then
                            Me.txtMemberStaffCode.Select()
                            Exit Sub
                        Else
                            Me.txtMemberStaffCode.Text = _transDetail.TransactionDiscountDetail.MemberCode
                            Me.txtMemberStaffName.Text = _transDetail.TransactionDiscountDetail.MemberName
                            ' The group name comes from the search result here rather than from
                            ' the database lookup used on the other paths.
                            Me.txtMemberStaffGroup.Text = objFormSeachMember.xOutMemberInfo.szMemberGroupName
                        End If
                    Else
                        'Search member
                        Dim clsMemberPrivilegeInfo As POSTypeClass.CAC_MemberAndPrivilegeInfo
                        Dim sMsg As String = ""

                        clsMemberPrivilegeInfo = New POSTypeClass.CAC_MemberAndPrivilegeInfo
                        ' Under the company setting, SearchCACMemberInfo runs its own search and
                        ' gives back a MemberID, which is then attached by ID. This path makes no
                        ' discount permission check before the lookup.
                        If POSCAsianFeature.POSCACFeature.SearchCACMemberInfo(clsVariable.POSDBUtil, clsVariable.POSConn, clsMemberPrivilegeInfo, sMsg) = False Then
                            If sMsg <> "" Then
                                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(sMsg, FrontUtil.POSLanguageFunction.GetLanguageText(10, 6, "ผิดพลาด"), MessageBoxIcon.Exclamation)
                            End If
                            Exit Sub
                        ElseIf CalculateDiscountModule.RetrieveMemberOrStaffPromotionDetailByID(clsVariable, _transDetail, clsMemberPrivilegeInfo.MemberID, POSTypeClass.DiscountType.Member) = False Then
                            Me.txtMemberStaffCode.Select()
                            Exit Sub
                        Else
                            Me.txtMemberStaffCode.Text = _transDetail.TransactionDiscountDetail.MemberCode
                            Me.txtMemberStaffName.Text = _transDetail.TransactionDiscountDetail.MemberName
                            Me.txtMemberStaffGroup.Text = POSDBSQLFront.POSMemberStaff.GetMemberGroupNameFromMemberID(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionDiscountDetail.MemberDiscountID)
                        End If
                    End If

                Else
                    ' With input locked, the member is chosen in FormPermissionKeyMember, which
                    ' receives the transaction, the computer, the shop and the head-office server
                    ' address from GetIPServerHQ.
                    Dim szCurrentIPServer As String = FrontCenterObjectLib.FrontObjLib.GetIPServerHQ(clsVariable.POSConn, clsVariable.POSDBUtil)
                    Dim obj As New FrontCenterObjectLib.FormPermissionKeyMember(clsVariable.POSConn, clsVariable.POSDBUtil, _transDetail.TransactionID, _transDetail.ComputerID, FrontUtil.clsUtilData.POSShopID, True, szCurrentIPServer)
                    If obj.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        Dim iMemberID As Integer = obj.xOutMemberInfo.iMemberID
                        ' The history row uses the server's clock, not the local Now, so its time
                        ' matches the database.
                        Dim GetCurrentDate As Date = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)

                        'บันทึก History การเปลี่ยน staff
                        POSDBSQLFront.POSManageTransactionHistory.InsertManualKeyInputMemberHistory(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionID, _transDetail.ComputerID, _
                                                                                                    iMemberID, obj.iSearchStaffID, FrontUtil.clsUtilData.POSComputerID, GetCurrentDate, _
                                                                                                    FrontUtil.clsUtilData.POSShopID, 42, obj.szSearchReason)

                        If CalculateDiscountModule.RetrieveMemberOrStaffPromotionDetailByID(clsVariable, _transDetail, iMemberID, POSTypeClass.DiscountType.Member) = False Then
                            Me.txtMemberStaffCode.Select()
                            Exit Sub
                        End If
                        Me.txtMemberStaffCode.Text = _transDetail.TransactionDiscountDetail.MemberCode
                        Me.txtMemberStaffName.Text = _transDetail.TransactionDiscountDetail.MemberName
                        Me.txtMemberStaffGroup.Text = POSDBSQLFront.POSMemberStaff.GetMemberGroupNameFromMemberID(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionDiscountDetail.MemberDiscountID)

                    Else
                        Exit Sub
                    End If

                End If

            Case POSTypeClass.DiscountType.Staff
                ' Staff mode has no permission or lock checks before the search window. The
                ' discount permission check runs after a staff person is chosen.
                Dim objFormSeachStaff As New FrontCenterObjectLib.FormSearchStaff(clsVariable.POSConn, clsVariable.POSDBUtil, FrontUtil.clsUtilData.POSShopID)
                If objFormSeachStaff.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If

                'ตรวจสอบว่าสามารถใช้ discount น้ำได้หรือไม่
                If CalculateDiscountModule.CanUseThisDiscountFunction(clsVariable, _transDetail, False, POSTypeClass.ManageOrderOperation.Common_MemberStaffDiscount) = False Then
                    Me.txtMemberStaffCode.Select()
                    Exit Sub
                End If

                If CalculateDiscountModule.RetrieveMemberOrStaffPromotionDetailByID(clsVariable, _transDetail, objFormSeachStaff.xOutStaffInfo.iStaffID, POSTypeClass.DiscountType.Staff) = False Then
                    Me.txtMemberStaffCode.Select()
                    Exit Sub
                Else
                    Me.txtMemberStaffCode.Text = _transDetail.TransactionDiscountDetail.StaffCode
                    Me.txtMemberStaffName.Text = _transDetail.TransactionDiscountDetail.StaffName
                    Me.txtMemberStaffGroup.Text = POSDBSQLFront.POSMemberStaff.GetStaffRoleNameFromStaffID(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionDiscountDetail.StaffDiscountID)
                End If
        End Select

        ' Recalculates and redraws for the member or staff just attached.
        Call CalculateMemberStaffPromotion()
    End Sub
    ''' <summary>
    ''' Submitting runs the same validation as Enter, but without the lock timing check or the card
    ''' reader conversion.
    ''' </summary>
    Private Sub cmdSubmitDiscount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSubmitDiscount.Click
        Call CheckValidMemberStaffCodeDataAndInsertPromotionDetail()
    End Sub
    ''' <summary>
    ''' txtTarget is set first so the keypad writes into the code box. The edit-selection button
    ''' starts hidden and is shown again by the redraw inside LoadCurrentMemberStaffDiscount if the
    ''' promotion needs it. In member mode the linked-system flag hides the search button,
    ''' overriding the constructor.
    ''' </summary>
    Private Sub frmMemberStaffDiscount_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtTarget = Me.txtMemberStaffCode
        Me.xcmdEditManualSelectPromotion.Visible = False
        If FrontUtil.clsUtilData.POSLink2OtherSystem.HasiNetLogaFeature = True And _discountType = POSTypeClass.DiscountType.Member Then
            Me.cmdSearchMemberStaff.Visible = False
        End If
        Call LoadCurrentMemberStaffDiscount()
        ' A code already filled in means the next characters typed are not timed again until the
        ' box is emptied. An empty box makes the first input start the timer.
        If Me.txtMemberStaffCode.Text <> "" Then
            bolZeroLenText = False
        Else
            bolZeroLenText = True
        End If
        ' Focus goes to the code box so a card swipe or typing goes straight into it.
        Me.txtMemberStaffCode.Select()
    End Sub

    ''' <summary>
    ''' Keypad target, set in Load to the code box. Every keypad handler writes into it, so it must
    ''' be set before any keypad button is clicked.
    ''' </summary>
    Dim txtTarget As TextBox
    ''' <summary>
    ''' Each digit replaces the current selection, or is inserted at the caret when nothing is
    ''' selected. The Integer is converted to text on assignment.
    ''' </summary>
    Private Sub cmdKeyPadOne_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdKeyPadOne.Click
        txtTarget.SelectedText = 1
    End Sub

    Private Sub cmdKeyPadTwo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdKeyPadTwo.Click
        txtTarget.SelectedText = 2
    End Sub

    Private Sub cmdKeyPadThree_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdKeyPadThree.Click
        txtTarget.SelectedText = 3
    End Sub

    Private Sub cmdKeyPadFour_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdKeyPadFour.Click
        txtTarget.SelectedText = 4
    End Sub

    Private Sub cmdKeyPadFive_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdKeyPadFive.Click
        txtTarget.SelectedText = 5
    End Sub

    Private Sub cmdKeyPadSix_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdKeyPadSix.Click
        txtTarget.SelectedText = 6
    End Sub

    Private Sub cmdKeyPadSeven_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdKeyPadSeven.Click
        txtTarget.SelectedText = 7
    End Sub

    Private Sub cmdKeyPadEight_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdKeyPadEight.Click
        txtTarget.SelectedText = 8
    End Sub

    Private Sub cmdKeyPadNine_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdKeyPadNine.Click
        txtTarget.SelectedText = 9
    End Sub

    Private Sub cmdKeyPadZero_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdKeyPadZero.Click
        txtTarget.SelectedText = 0
    End Sub

    ''' <summary>
    ''' Removes the last character whatever the caret position, so "12345" becomes "1234". An empty
    ''' box is left as it is.
    ''' </summary>
    Private Sub cmdKeyPadBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdKeyPadBack.Click
        If txtTarget.Text <> "" Then
            txtTarget.Text = Mid(txtTarget.Text, 1, Len(txtTarget.Text) - 1)
        End If
    End Sub

    ''' <summary>
    ''' Empties the box. In member lock mode this also marks it empty for the input timer through
    ''' TextChanged.
    ''' </summary>
    Private Sub cmdKeyPadClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdKeyPadClear.Click
        txtTarget.Text = ""
    End Sub

    ''' <summary>
    ''' Attaches a member chosen in FormPermissionKeyMember after the "ManualKeyMember" permission
    ''' is granted, and logs the manual key-in. The history row uses the authorizing staff ID and
    ''' reason from the permission result. The fields are then filled from the transaction.
    ''' </summary>
    Private Sub xcmdSearchMemberByManual_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles xcmdSearchMemberByManual.Click
        Dim AuthorizeData As New POSTypeClass.Data_POSAuthorize
        AuthorizeData = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.StaffAutorizeThisFunction(clsVariable.POSDBUtil, clsVariable.POSConn _
                                                                      , FrontUtil.clsUtilData.POSStaffData.iStaffID _
                                                                      , "ManualKeyMember" _
                                                                      , FrontUtil.POSLanguageFunction.GetLanguageText(10, 55, "ไม่อนุญาตให้ค้นหาสมาชิก") _
                                                                      , FrontUtil.POSLanguageFunction.GetLanguageText(10, 56, "ไม่สามารถค้นหาสมาชิกแบบ manual ได้") _
                                                                      , True _
                                                                      , True _
                                                                      , False _
                                                                      , 10002 _
                                                                      )
        ' -1 means the permission was refused, so no window opens.
        If AuthorizeData.AuthorizeStaffID = -1 Then
            Exit Sub
        End If

        Dim szCurrentIPServer As String = FrontCenterObjectLib.FrontObjLib.GetIPServerHQ(clsVariable.POSConn, clsVariable.POSDBUtil)
        Dim obj As New FrontCenterObjectLib.FormPermissionKeyMember(clsVariable.POSConn, clsVariable.POSDBUtil, _transDetail.TransactionID, _transDetail.ComputerID, FrontUtil.clsUtilData.POSShopID, True, szCurrentIPServer)

        If obj.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim iMemberID As Integer = obj.xOutMemberInfo.iMemberID
            'เก็บ history การเพิ่ม manual member 
            Dim GetCurrentDate As Date = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)

            POSDBSQLFront.POSManageTransactionHistory.InsertManualKeyInputMemberHistory(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionID, _transDetail.ComputerID, _
                                                                                        iMemberID, AuthorizeData.AuthorizeStaffID, FrontUtil.clsUtilData.POSComputerID, GetCurrentDate, _
                                                                                        FrontUtil.clsUtilData.POSShopID, 42, AuthorizeData.ReasonText)

            ' The history row is already written before this lookup, so it stays even when the
            ' member cannot be attached.
            If CalculateDiscountModule.RetrieveMemberOrStaffPromotionDetailByID(clsVariable, _transDetail, iMemberID, POSTypeClass.DiscountType.Member) = False Then
                Me.txtMemberStaffCode.Select()
                Exit Sub
            End If

            Me.txtMemberStaffCode.Text = _transDetail.TransactionDiscountDetail.MemberCode
            Me.txtMemberStaffName.Text = _transDetail.TransactionDiscountDetail.MemberName
            Me.txtMemberStaffGroup.Text = POSDBSQLFront.POSMemberStaff.GetMemberGroupNameFromMemberID(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionDiscountDetail.MemberDiscountID)
        End If
    End Sub

    ''' <summary>
    ''' Lets the user change which orders the attached member's or staff's promotion applies to. The
    ''' first row of the promotion detail for the current price group is passed to
    ''' frmManualSelectOrderForPromotion. Discounts are recalculated only when that form was not
    ''' cancelled.
    ''' </summary>
    Private Sub xcmdEditManualSelectPromotion_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles xcmdEditManualSelectPromotion.Click
        Dim dtPromotionGroup As DataTable
        Select Case _discountType
            Case POSTypeClass.DiscountType.Member
                dtPromotionGroup = POSDiscountMySQL.GetPromotionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionDiscountDetail.MemberPriceGroupID)
            Case POSTypeClass.DiscountType.Staff
                dtPromotionGroup = POSDiscountMySQL.GetPromotionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionDiscountDetail.StaffPriceGroupID)
            ' Any other mode gets an empty table, so the row check below returns before opening
            ' the form.
            Case Else
                dtPromotionGroup = New DataTable
        End Select
        ' A price group with no promotion detail, for example when nothing is attached, leaves
        ' nothing to edit.
        If dtPromotionGroup.Rows.Count = 0 Then
            Exit Sub
        End If

        Dim objFrm As New frmManualSelectOrderForPromotion(clsVariable, _transDetail, dtPromotionGroup.Rows(0), 0)
        objFrm.ShowDialog()

        If objFrm.ClickCancel = True Then
            Exit Sub
        End If

        Call CalculateMemberStaffPromotion()
    End Sub

    Private Sub xcmdUsePromotionPackage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles xcmdUsePromotionPackage.Click
        ' A promotion package needs a member, so with MemberDiscountID 0 the button does nothing.
        If _transDetail.TransactionDiscountDetail.MemberDiscountID = 0 Then
            Exit Sub
        End If

        Dim objFrm As New frmMemberPromotionPackageDiscount(clsVariable, _transDetail, _transDetail.TransactionDiscountDetail.MemberDiscountID, _transDetail.TransactionDiscountDetail.MemberCode, _transDetail.TransactionDiscountDetail.MemberName)
        objFrm.ShowDialog()

        ' The list is redrawn only when the package form reports a change. This handler runs no
        ' recalculation of its own.
        If objFrm.IsUpdateData = True Then
            Call DisplayOrderDetailAndDiscountInListview()
        End If
    End Sub
End Class
