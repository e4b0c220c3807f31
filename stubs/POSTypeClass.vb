' Small working replacement for the maker's type library POSTypeClass (namespace POSTypeClass):
' the shared data classes (transaction, order, coupon/voucher, other income, promotion), their factory
' and copy helpers, and the enums/constant classes that the project compares, stores and passes.
' Worked out from the project's callers only. The forms frmAddProductSize, frmProductAmountButton and
' frmSelectPromotion are the project's own (src/), and FormTouchKeyboard is written with the controls.

Namespace POSTypeClass

#Region "Enums and constant classes"

    ''' <summary>
    ''' Kind of discount or promotion. Several names share one value where the callers use them
    ''' for the same kind: the priority list (CalculateDiscountPriority) and the discount dialogs
    ''' compare them with each other, and OrderNBonusPromotionRecordTemp.DiscountType stores them.
    ''' </summary>
    Public Enum DiscountType
        ''' <summary>Member discount (DiscountDialog 1).</summary>
        Member = 1
        MemberDiscount = 1
        MemberDiscountType = 1
        Member_DT = 1
        SetMember = 1
        DiscountType_MemberPrice = 1
        MDisc = 1
        ''' <summary>Staff discount (DiscountDialog 2).</summary>
        Staff = 2
        EmployeeDiscount = 2
        StaffDiscountType = 2
        Staff_DT = 2
        SetStaff = 2
        DiscountType_StaffPrice = 2
        SDisc = 2
        ''' <summary>Coupon discount (DiscountDialog 3).</summary>
        Coupon = 3
        CouponDiscount = 3
        COUPONPRICEPROMOTION = 3
        DiscountType_Coupon = 3
        CouponDisc = 3
        CalNormalMemberPromotionPackageDiscount = 3
        ''' <summary>Other (amount or percent) discount (DiscountDialog 4).</summary>
        Other = 4
        Others = 4
        OtherDiscount = 4
        ''' <summary>Percent and amount buttons of the fast discount: the other discount.</summary>
        PDisc = 4
        OtherPercent = 4
        DiscountType_OtherPrice = 4
        CompressAllDiscount = 4
        ''' <summary>Other discount set on each product.</summary>
        EachProductOther = 5
        ''' <summary>Voucher discount (DiscountDialog 6).</summary>
        Voucher = 6
        VoucherDiscount = 6
        Redeemvoucher = 6
        DiscountType_Voucher = 6
        VoucherDisc = 6
        CalNormalMemberPromotionPackageManualVoucherDiscount = 6
        ''' <summary>Price / N-piece promotion of the products themselves.</summary>
        NPromotion = 7
        NPromotion_Price = 7
        DiscountNPromotion = 7
        PromoPrice = 7
        ManageOrder = 8
        LastItem = 9
        ADisc = 10
        DataCapture = 12
        Transfer = 13
        BonusProduct = 14
        InsertBonusProduct = 15
        CouponOrVoucher = 16
        CouponVoucherDiscount = 16
        EVoucher = 17
        ECoupon = 17
        PriceGroupPredefined = 18
        PromotionLv2 = 19
        ShopSale = 20
        RetailPromotion = 21
    End Enum

    ''' <summary>
    ''' Price that discounts are worked out from. 0, 1 and 2 are the codes of the transaction
    ''' column CalculateProductFromMainPrice (0 main price, 1 unit price after VAT, 2 total
    ''' retail price before VAT).
    ''' </summary>
    Public Enum CalculateDiscountProductBy
        MainPrice = 0
        None = 0
        RetailPrice = 0
        PriceAfterDisOrPromotion = 0
        AfterVAT = 1
        ByUnitPrice = 1
        SalePrice = 1
        PriceAfterNPromotion = 1
        Coupon = 1
        BeforeVAT = 2
        ByTotalPrice = 2
        Price = 2
        OriginalPrice = 2
        CalBaseProduct = 2
        Bill = 2
        CalculateFromRetailPrice = 2
        DiscountByRetailPrice = 2
        NetPrice = 2
        Cal_ByAmount = 2
        ByMenu = 3
    End Enum

    ''' <summary>What a price is rounded to.</summary>
    Public Enum RoundTo
        ''' <summary>Keep the digits that the shop setting gives.</summary>
        NotRound = 0
        None = 0
        DoNotRound = 0
        DefaultRounding = 0
        ''' <summary>Whole baht.</summary>
        Baht = 1
        POS_Roundto_Baht = 1
        RoundToBath = 1
        ''' <summary>One decimal (0.1).</summary>
        OneDecimal = 2
        ''' <summary>Two decimals (0.01).</summary>
        RoundTo01 = 3
        TwoDigit = 3
    End Enum

    ''' <summary>How a price is rounded (shop rounding settings).</summary>
    Public Enum RoundType
        NoRound = 0
        Normal = 1
        Truncate = 2
    End Enum

    ''' <summary>What the service charge is taken from.</summary>
    Public Enum ServiceChargeType
        ServiceChargeCutFromTotalPrice = 1
        BeforeDiscount = 1
        ServiceChargeCutFromSalePrice = 2
    End Enum

    ''' <summary>Kinds of the other (manual) discount.</summary>
    Public Enum OtherDiscountType
        None = 0
        Percent = 1
        PercentType = 1
        Amount = 2
        AmountType = 2
        Product = 3
        Head_Each_ProductAmountType = 3
        CanNotUseWithMemberDiscount = 4
    End Enum

    ''' <summary>
    ''' Order statuses (OrderDetailFront.OrderStatusID): 1 submitted, 2 on the bill and not yet
    ''' submitted, 3/4 cancelled, 5/7/8 promotion (bonus) lines.
    ''' </summary>
    Public Enum OrderStatus
        Submitted = 5
        AddProduct = 7
        Cooked = 8
        BillOrder = 2
        CancelByMember = 3
        CancelByStaff = 4
    End Enum

    ''' <summary>Order statuses that are not listed for a promotion.</summary>
    Public Enum EmunOrderStatus
        Cancel = 3
        Comment = 4
    End Enum

    ''' <summary>Product set type of a set parent.</summary>
    Public Enum EmunProductSetType
        Parent = 1
    End Enum

    ''' <summary>Product set types (OrderDetailFront.ProductSetType).</summary>
    Public Enum ProductSetType
        ''' <summary>Plain product (also the product ID of a typed-in product).</summary>
        NoSplitProduct = 0
        ''' <summary>Set whose components sit in OrderProductSetLinkDetailFront.</summary>
        SubProduct = 1
        ''' <summary>Package product.</summary>
        SetPackage = 2
        EntourageLink = 17
        MainSplitProduct = 18
        ChooseAMain = 19
        FlexibleDrink = 20
        FlexibleSide = 21
    End Enum

    ''' <summary>Checker system of the shop (shop property HasCheckerSystem).</summary>
    Public Enum Add_Enum_CheckerSystemStatus
        New_CheckerSystem = 1
        New_CheckerAndKitchenSystem = 2
        KDS_System = 3
    End Enum

    ''' <summary>Bill checker of the shop (shop property HasCheckerSystem).</summary>
    Public Enum BillCheckerType
        None = 0
        Common = 1
        Pattern1 = 2
        Pattern2 = 3
    End Enum

    ''' <summary>Kinds of order history rows.</summary>
    Public Enum HistoryType
        ChangeOrder = 1
    End Enum

    ''' <summary>Discount operations that CanUseThisDiscountFunction checks.</summary>
    Public Enum ManageOrderOperation
        CanAddOtherPercentOrAmountDiscount = 1
        Common_MemberStaffDiscount = 2
        InputCouponVoucher = 3
        Common_ClearMemberStaffDiscount = 4
        ManageOrderOperation_RemoveAfterCompleteTransaction = 5
        AddMemberPromotionPackageDiscount = 6
        CancelMemberPromotionPackageDiscount = 7
        CanClearOtherDiscount = 8
        DeleteCouponVoucher = 9
        DisplayDiscountManagement = 10
        ManageOrderOperation_AddAfterCompleteTransaction = 11
    End Enum

    ''' <summary>Computer property PrintVoidOrderOption.</summary>
    Public Enum PrintVoidOrderOption
        NotPrint = 0
        AlwaysPrint = 1
        AlwaysAsk = 2
    End Enum

    ''' <summary>Program property IDs.</summary>
    Public Enum ProgramPropertyType
        DigitalScale = 1001
    End Enum

    ''' <summary>Selected / not selected flag.</summary>
    Public Enum SelectType
        NotSelect = 0
        Selected = 1
    End Enum

    ''' <summary>Split link of an order line.</summary>
    Public Enum SplitLinkIDType
        NoSplit = 0
    End Enum

    ''' <summary>Order status of a typed-in product: sent to the kitchen on submit, or not.</summary>
    Public Enum ToGoOrderType
        ToGoOrder = 2
        ShopTakeAwayOrderForPrint = 1
    End Enum

    ''' <summary>Out-of-stock handling of the shop (POSOutOfStockType).</summary>
    Public Enum OutOfStockProduct
        ''' <summary>Stock counts down (the edit-amount stock check tests type 1).</summary>
        CountDownStock = 1
        CountDown = 1
        OutOfStockCountDown = 1
        Config = 1
        ''' <summary>Products flagged IsOutOfStock cannot be sold.</summary>
        DoesntSale = 2
    End Enum

    ''' <summary>Shop / screen types (POSCurrentInterface).</summary>
    ''' <remarks>
    ''' The callers treat interfaces 1, 2 and 3 in groups "2" and "1, 3"; the names that stand in
    ''' the same places share those values.
    ''' </remarks>
    Public Enum ShopType
        ''' <summary>Table service (interface 1).</summary>
        Restaurant = 1
        IsRestaurant = 1
        ForTable = 1
        CounterMode = 1
        FoodCenter = 1
        VelvoRo = 1
        SportRestaurant = 1
        ''' <summary>Fast food / counter ordering (interface 2).</summary>
        FastFood = 2
        OrderMode = 2
        ServingFood = 2
        IsPoorProperty = 2
        Supermarket = 2
        SytaLio = 2
        GameArcade = 2
        ''' <summary>Hotel / other (interface 3).</summary>
        Hotel = 3
        IsHotel = 3
        DepositMode = 3
        KTVRestaurant = 3
        Bar = 3
        Coffee = 3
        SolriVel = 3
        Karaoke = 3
    End Enum

    ''' <summary>Main system of the company (POSMainSystemCompany).</summary>
    Public Enum MainSystemForCompany
        PRIBEBEX = 1
        PRIBEBEXRetail = 2
        FendeVan_Restaurant = 3
        MelreVan = 4
        Support_Caldevio = 5
    End Enum

    ''' <summary>Screen that a call comes from.</summary>
    Public Enum eFromScreen
        POSManageOrder = 1
    End Enum

    ''' <summary>Reuse kinds of coupons and vouchers (VoucherDetail.ReuseCoupon).</summary>
    Public Class CouponVoucherStatus
        ''' <summary>Can be used many times.</summary>
        Public Const ReUsePerDay As Integer = 1
        ''' <summary>Can be used again at any time.</summary>
        Public Const ReuseAllTime As Integer = 2

        ''' <summary>
        ''' Order statuses that promotions look at: lines of the current order (1, 2, 6) and
        ''' promotion lines (5, 7, 8).
        ''' </summary>
        Public Enum POSOrderStatus
            KitchenAcceptedPopup = 1
            KitchenPopup = 2
            KitchenPreparing = 6
            Unsubmit = 5
            Changed = 7
            Deleted = 8
        End Enum
    End Class

    ''' <summary>Customer data constants.</summary>
    Public Class CustomerData
        ''' <summary>Shop property IDs.</summary>
        Public Enum POSShopPropertyType
            CheckProductInTransaction = 1002
        End Enum
    End Class

    ''' <summary>Extra product data constants.</summary>
    Public Class clsProductExtraData
        ''' <summary>Product set types of set parents and children.</summary>
        Public Enum EnumProductSetType
            ProductSetType_Parent = 1
            ProductSetType_ParentAndShow = 2
            ProductSetType_ParentAndShowOnlyParentName = 3
            ProductSet_Child = -1
            ProductSet_InvisibleChild = -3
        End Enum
    End Class

    ''' <summary>Order-select-promotion constants.</summary>
    Public Class Data_OrderSelectPromotion
        ''' <summary>Promotion amount types that need no manual selection.</summary>
        Public Enum EnumPromotionAmountType
            BonusProduct = 2
            CompleteTransactionBasedCoupon = 5
        End Enum
    End Class

    ''' <summary>Order transaction constants.</summary>
    Public Class Data_OrderTransaction
        ''' <summary>Order statuses of the order lines.</summary>
        Public Enum EnumTransactionOrderStatus
            Order_Cancel = 3
            Order_Comment = 4
            Order_Bonus = 5
            Order_WaitPreview = 7
            Order_PreviewButNotPrint = 8
        End Enum
    End Class

#End Region

#Region "Member, staff and authorize data"

    ''' <summary>Member (customer) data of a transaction.</summary>
    Public Class clsMemberInfo
        Public iMemberID As Integer
        Public szMemberCode As String = ""
        Public szMemberGroupName As String = ""
        Public szCustomerFirstName As String = ""
        Public szCustomerLastName As String = ""
        Public szCustomerFullName As String = ""
    End Class

    ''' <summary>Member found by the member-and-privilege lookup.</summary>
    Public Class CAC_MemberAndPrivilegeInfo
        Public MemberID As Integer
    End Class

    ''' <summary>Staff data.</summary>
    Public Class Data_StaffDetail
        Public iStaffID As Integer
        Public szStaffCode As String = ""
        Public szStaffFirstName As String = ""
        Public szStaffLastName As String = ""
    End Class

    ''' <summary>Staff who authorized an action, and the reasons given.</summary>
    Public Class Data_POSAuthorize
        Public AuthorizeStaffID As Integer
        Public AuthorizeStaffCode As String = ""
        Public AuthorizeStaffFirstName As String = ""
        Public AuthorizeStaffLastName As String = ""
        Public AuthorizeStaffRoleID As Integer
        ''' <summary>IDs of the selected reasons.</summary>
        Public ReasonID As Integer() = {}
        ''' <summary>Reason typed by hand.</summary>
        Public ReasonText As String = ""
        ''' <summary>All reasons as one text.</summary>
        Public AllReasonText As String = ""
    End Class

#End Region

#Region "Order data"

    ''' <summary>One order line of a transaction.</summary>
    Public Class Data_OrderDetail
        ''' <summary>Product set types of an order line (OrderDetailFront.ProductSetType).</summary>
        Public Enum ProductSetType
            Normal = 0
            RefillProduct = 3
            CoKwaySap = 4
            BuffetProduct = 6
            ParentFlexibleProduct = 7
            MustReturnOtherProduct = 10
            FreeChoice_MustReturnOtherProduct = 11
            Buffet_NormalProduct = 12
            Buffet_RefillProduct = 13
        End Enum

        ''' <summary>Order statuses: 1 submitted (printed), 2 on the bill only.</summary>
        Public Enum OrderstatusTypes
            Normal = 1
            Cancel = 2
        End Enum

        ''' <summary>Reuse kind of an e-voucher coupon (VoucherDetail.ReuseCoupon).</summary>
        Public Enum EnumCouponType
            Fix_EVoucher = 4
        End Enum

        ''' <summary>Reuse kind of an e-voucher (VoucherDetail.ReuseCoupon).</summary>
        Public Enum EnumVoucherType
            Fix_EVoucher = 4
        End Enum

        Public iOrderID As Integer
        Public iSplitNo As Integer
        Public iProductID As Integer
        Public szProductCode As String = ""
        Public szProductName As String = ""
        Public fAmount As Decimal
        Public fTotalPrice As Decimal
        Public fPricePerUnit As Decimal
        Public fRetailPricePerUnit As Decimal
        Public szOrderComment As String = ""
        Public iOrderStatus As Integer
        Public iVATType As Integer
        Public iPromotionAmountType As Integer
        Public iProductSetType As Integer
        Public bHasServiceCharge As Boolean
        Public iDiscountAllow As Integer
        Public iPricePromotionID As Integer
        Public iPriceNPromotionID As Integer
        Public bIsProductInSetWithPrice As Boolean
        Public bIsComment As Boolean
        Public iOrderLinkID As Integer
        Public iSaleMode As Integer
        Public iSeatID As Integer
        Public szSeatNo As String = ""
        Public iGroupNo As Integer
        Public szGroupNoShortName As String = ""
        Public szGroupNoName As String = ""
        Public iProcessStatus As Integer
        ''' <summary>Time the order was submitted.</summary>
        Public dPrintOrder_InsertDate As Date
        ''' <summary>Return type of the line (OrderDetailFront.SubRoomID).</summary>
        Public iReturnOrderType As Integer
        Public totalPriceRoundingType As RoundType

        ''' <summary>Makes an order line from its values.</summary>
        Public Shared Function NewOrderDetailData(ByVal orderID As Integer, ByVal splitNo As Integer, ByVal productID As Integer, ByVal productCode As String, _
                                                  ByVal productName As String, ByVal productScreenName As String, ByVal productName1 As String, _
                                                  ByVal productName2 As String, ByVal productName3 As String, ByVal amount As Decimal, _
                                                  ByVal totalPrice As Decimal, ByVal pricePerUnit As Decimal, ByVal retailPricePerUnit As Decimal, _
                                                  ByVal orderComment As String, ByVal orderStatus As Integer, ByVal vatType As Integer, _
                                                  ByVal promotionAmountType As Integer, ByVal productSetType As Integer, ByVal isProductInSetWithPrice As Boolean, _
                                                  ByVal hasServiceCharge As Integer, ByVal noPrintBill As Integer, ByVal discountAllow As Integer, _
                                                  ByVal pricePromotionID As Integer, ByVal priceNPromotionID As Integer, ByVal isParent As Integer, _
                                                  ByVal isComment As Integer, ByVal isCommentRequireAmount As Integer, ByVal orderLinkID As Integer, _
                                                  ByVal saleMode As Integer, ByVal seatID As Integer, ByVal seatNo As String, ByVal groupNo As Integer, _
                                                  ByVal groupNoShortName As String, ByVal groupNoName As String, ByVal processStatus As Integer, _
                                                  ByVal roundingType As RoundType, ByVal returnOrderType As Integer, ByVal submitDateTime As Date) As Data_OrderDetail
            Dim data As New Data_OrderDetail
            data.iOrderID = orderID
            data.iSplitNo = splitNo
            data.iProductID = productID
            data.szProductCode = productCode
            data.szProductName = productName
            data.fAmount = amount
            data.fTotalPrice = totalPrice
            data.fPricePerUnit = pricePerUnit
            data.fRetailPricePerUnit = retailPricePerUnit
            data.szOrderComment = orderComment
            data.iOrderStatus = orderStatus
            data.iVATType = vatType
            data.iPromotionAmountType = promotionAmountType
            data.iProductSetType = productSetType
            data.bIsProductInSetWithPrice = isProductInSetWithPrice
            data.bHasServiceCharge = (hasServiceCharge <> 0)
            data.iDiscountAllow = discountAllow
            data.iPricePromotionID = pricePromotionID
            data.iPriceNPromotionID = priceNPromotionID
            data.bIsComment = (isComment <> 0)
            data.iOrderLinkID = orderLinkID
            data.iSaleMode = saleMode
            data.iSeatID = seatID
            data.szSeatNo = seatNo
            data.iGroupNo = groupNo
            data.szGroupNoShortName = groupNoShortName
            data.szGroupNoName = groupNoName
            data.iProcessStatus = processStatus
            data.totalPriceRoundingType = roundingType
            data.iReturnOrderType = returnOrderType
            data.dPrintOrder_InsertDate = submitDateTime
            Return data
        End Function

        ''' <summary>
        ''' Makes an order line and puts it into the list: at the start when isAddAtBeginList is
        ''' True, otherwise at the end.
        ''' </summary>
        Public Shared Sub AddOrderDetailDataIntoList(ByVal orderList As List(Of Data_OrderDetail), ByVal orderID As Integer, ByVal splitNo As Integer, _
                                                     ByVal productID As Integer, ByVal productCode As String, ByVal productName As String, _
                                                     ByVal productScreenName As String, ByVal productName1 As String, ByVal productName2 As String, _
                                                     ByVal productName3 As String, ByVal amount As Decimal, ByVal totalPrice As Decimal, _
                                                     ByVal pricePerUnit As Decimal, ByVal retailPricePerUnit As Decimal, ByVal orderComment As String, _
                                                     ByVal orderStatus As Integer, ByVal vatType As Integer, ByVal promotionAmountType As Integer, _
                                                     ByVal productSetType As Integer, ByVal isProductInSetWithPrice As Boolean, ByVal hasServiceCharge As Integer, _
                                                     ByVal noPrintBill As Integer, ByVal discountAllow As Integer, ByVal pricePromotionID As Integer, _
                                                     ByVal priceNPromotionID As Integer, ByVal isParent As Integer, ByVal isComment As Integer, _
                                                     ByVal isCommentRequireAmount As Integer, ByVal orderLinkID As Integer, ByVal saleMode As Integer, _
                                                     ByVal seatID As Integer, ByVal seatNo As String, ByVal groupNo As Integer, _
                                                     ByVal groupNoShortName As String, ByVal groupNoName As String, ByVal processStatus As Integer, _
                                                     ByVal submitDateTime As Date, ByVal returnOrderType As Integer, ByVal roundingType As RoundType, _
                                                     ByVal isAddAtBeginList As Boolean)
            Dim data As Data_OrderDetail = NewOrderDetailData(orderID, splitNo, productID, productCode, productName, productScreenName, _
                                                              productName1, productName2, productName3, amount, totalPrice, pricePerUnit, _
                                                              retailPricePerUnit, orderComment, orderStatus, vatType, promotionAmountType, _
                                                              productSetType, isProductInSetWithPrice, hasServiceCharge, noPrintBill, discountAllow, _
                                                              pricePromotionID, priceNPromotionID, isParent, isComment, isCommentRequireAmount, _
                                                              orderLinkID, saleMode, seatID, seatNo, groupNo, groupNoShortName, groupNoName, _
                                                              processStatus, roundingType, returnOrderType, submitDateTime)
            If isAddAtBeginList Then
                orderList.Insert(0, data)
            Else
                orderList.Add(data)
            End If
        End Sub

        ''' <summary>
        ''' Records a change of amount of an order line in the change history; the history table
        ''' is written by POSDBSQLFront.POSManageTransactionHistory.InsertChangeOrderHistory.
        ''' </summary>
        Public Shared Sub InsertChangeOrderHistory(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                                                   ByVal dtHistoryField As DataTable, ByVal transID As Integer, ByVal transComID As Integer, _
                                                   ByVal productID As Integer, ByVal productName As String, ByVal pricePerUnit As Decimal, _
                                                   ByVal fromAmount As Decimal, ByVal toAmount As Decimal, ByVal staffID As Integer, _
                                                   ByVal actionComID As Integer, ByVal tableID As Integer, ByVal orderDateTime As Date, _
                                                   ByVal actionDateTime As Object, ByVal historyStatus As Integer, ByVal reasonText As String)
            POSDBSQLFront.POSManageTransactionHistory.InsertChangeOrderHistory(dbUtil, objCnn, objTrans, dtHistoryField, transID, transComID, _
                                                                              productID, productName, pricePerUnit, fromAmount, toAmount, staffID, _
                                                                              actionComID, tableID, orderDateTime, actionDateTime, historyStatus, reasonText)
        End Sub

        ''' <summary>Returns a separate copy of an order line.</summary>
        Public Shared Function CopyOrderDetail(ByVal fromData As Data_OrderDetail) As Data_OrderDetail
            Return CType(fromData.MemberwiseClone(), Data_OrderDetail)
        End Function
    End Class

    ''' <summary>A comment (comment product) put on an order or on the transaction.</summary>
    Public Class Data_CommentForOrder
        Public iCommentID As Integer
        Public szCommentName As String = ""
        Public fCommentAmount As Decimal
        Public fCommentPrice As Decimal
        Public iCommentType As Integer
        Public iCommentOrderStatus As Integer
        Public iCommentPrintStatus As Integer
        Public iRequireAddAmountForProduct As Integer

        ''' <summary>Makes a comment entry from its values.</summary>
        Public Shared Function NewCommentForOrderProduct(ByVal commentID As Integer, ByVal commentName As String, ByVal commentAmount As Decimal, _
                                                         ByVal commentPrice As Decimal, ByVal commentType As Integer, ByVal orderStatus As Integer, _
                                                         ByVal printStatus As Integer, ByVal requireAddAmountForProduct As Integer) As Data_CommentForOrder
            Dim data As New Data_CommentForOrder
            data.iCommentID = commentID
            data.szCommentName = commentName
            data.fCommentAmount = commentAmount
            data.fCommentPrice = commentPrice
            data.iCommentType = commentType
            data.iCommentOrderStatus = orderStatus
            data.iCommentPrintStatus = printStatus
            data.iRequireAddAmountForProduct = requireAddAmountForProduct
            Return data
        End Function
    End Class

    ''' <summary>An order line with the state of its kitchen process.</summary>
    Public Class Data_OrderAndProcessDetail
        Public TransactionID As Integer
        Public ComputerID As Integer
        Public OrderID As Integer
        Public StaffID As Integer
        Public ProductID As Integer
        Public ProductCode As String = ""
        Public ProductName As String = ""
        Public ProductScreenName As String = ""
        Public ProductName1 As String = ""
        Public ProductName2 As String = ""
        Public ProductName3 As String = ""
        Public Amount As Decimal
        Public TotalPrice As Decimal
        Public PricePerUnit As Decimal
        Public RetailPrice As Decimal
        Public OrderStatusID As Integer
        Public VATType As Integer
        Public ProductSetType As Integer
        Public HasServiceCharge As Integer
        Public ProcessStatus As Integer
        Public SubmitDateTime As Date
        Public FinishDateTime As Date
        Public InsertDateTime As Date
        Public PrintDateTime As Date
        Public SubmitDateTimeString As String = ""
        Public FinishDateTimeString As String = ""
        Public InsertDateTimeString As String = ""
        Public PrintDateTimeString As String = ""

        ''' <summary>Makes an entry from its values.</summary>
        Public Shared Function NewOrderAndProcessDetailData(ByVal transID As Integer, ByVal computerID As Integer, ByVal orderID As Integer, ByVal staffID As Integer, _
                                                            ByVal productID As Integer, ByVal productCode As String, ByVal productName As String, _
                                                            ByVal productScreenName As String, ByVal productName1 As String, ByVal productName2 As String, _
                                                            ByVal productName3 As String, ByVal amount As Decimal, ByVal totalPrice As Decimal, _
                                                            ByVal pricePerUnit As Decimal, ByVal retailPrice As Decimal, ByVal orderStatusID As Integer, _
                                                            ByVal vatType As Integer, ByVal productSetType As Integer, ByVal hasServiceCharge As Integer, _
                                                            ByVal processStatus As Integer, ByVal submitDateTime As Date, ByVal finishDateTime As Date, _
                                                            ByVal insertDateTime As Date, ByVal printDateTime As Date, ByVal submitDateTimeString As String, _
                                                            ByVal finishDateTimeString As String, ByVal insertDateTimeString As String, _
                                                            ByVal printDateTimeString As String) As Data_OrderAndProcessDetail
            Dim data As New Data_OrderAndProcessDetail
            data.TransactionID = transID
            data.ComputerID = computerID
            data.OrderID = orderID
            data.StaffID = staffID
            data.ProductID = productID
            data.ProductCode = productCode
            data.ProductName = productName
            data.ProductScreenName = productScreenName
            data.ProductName1 = productName1
            data.ProductName2 = productName2
            data.ProductName3 = productName3
            data.Amount = amount
            data.TotalPrice = totalPrice
            data.PricePerUnit = pricePerUnit
            data.RetailPrice = retailPrice
            data.OrderStatusID = orderStatusID
            data.VATType = vatType
            data.ProductSetType = productSetType
            data.HasServiceCharge = hasServiceCharge
            data.ProcessStatus = processStatus
            data.SubmitDateTime = submitDateTime
            data.FinishDateTime = finishDateTime
            data.InsertDateTime = insertDateTime
            data.PrintDateTime = printDateTime
            data.SubmitDateTimeString = submitDateTimeString
            data.FinishDateTimeString = finishDateTimeString
            data.InsertDateTimeString = insertDateTimeString
            data.PrintDateTimeString = printDateTimeString
            Return data
        End Function
    End Class

    ''' <summary>A product found by a search.</summary>
    Public Class Data_SearchProductDetail
        Public ProductID As Integer
        Public ProductCode As String = ""
        Public ProductBarCode As String = ""
        Public ProductName As String = ""
        Public ProductSet As Integer
        Public IsOutOfStock As Integer
        Public EnableDateTime As Date
        Public ExpireDateTime As Date
        Public ProductPrice As Decimal

        ''' <summary>Makes a search result from its values.</summary>
        Public Shared Function NewSearchProductResult(ByVal productID As Integer, ByVal productCode As String, ByVal productBarCode As String, _
                                                      ByVal productName As String, ByVal productSet As Integer, ByVal isOutOfStock As Integer, _
                                                      ByVal enableDateTime As Date, ByVal expireDateTime As Date, ByVal productPrice As Decimal) As Data_SearchProductDetail
            Dim data As New Data_SearchProductDetail
            data.ProductID = productID
            data.ProductCode = productCode
            data.ProductBarCode = productBarCode
            data.ProductName = productName
            data.ProductSet = productSet
            data.IsOutOfStock = isOutOfStock
            data.EnableDateTime = enableDateTime
            data.ExpireDateTime = expireDateTime
            data.ProductPrice = productPrice
            Return data
        End Function
    End Class

    ''' <summary>Dates, times and weekdays in which a product may be sold.</summary>
    Public Class ProductEnableExpireForAdd_Data
        Public EnableDateTime As Date
        Public ExpireDateTime As Date
        ''' <summary>Weekdays, comma separated, 1 = Sunday .. 7 = Saturday; "" for every day.</summary>
        Public EnableDayString As String = ""

        ''' <summary>Reads the enable / expire values from a product row (Nothing where empty).</summary>
        Public Shared Function NewProductEnableExpireTime(ByVal productRow As DataRow) As ProductEnableExpireForAdd_Data
            Dim data As New ProductEnableExpireForAdd_Data
            Dim columns As DataColumnCollection = productRow.Table.Columns
            If columns.Contains("ProductEnableDateTime") AndAlso Not IsDBNull(productRow("ProductEnableDateTime")) Then
                data.EnableDateTime = CDate(productRow("ProductEnableDateTime"))
            End If
            If columns.Contains("ProductExpireDateTime") AndAlso Not IsDBNull(productRow("ProductExpireDateTime")) Then
                data.ExpireDateTime = CDate(productRow("ProductExpireDateTime"))
            End If
            If columns.Contains("ProductEnableDay") AndAlso Not IsDBNull(productRow("ProductEnableDay")) Then
                data.EnableDayString = CStr(productRow("ProductEnableDay"))
            End If
            Return data
        End Function
    End Class

    ''' <summary>Prices and promotions of a product when it is added.</summary>
    Public Class ProductPriceAndPromotion_Data
        Public RetailPrice As Decimal
        Public SalePrice As Decimal
        Public MinimumPrice As Decimal
        Public DiscountAllow As Integer
        Public PromotionPriceID As Integer
        Public PromotionNPriceID As Integer
        Public PromotionAmountType As Integer
    End Class

#End Region

#Region "Coupon, voucher and discount data"

    ''' <summary>A coupon used in a transaction.</summary>
    Public Class CouponDetail_Data
        Public CouponID As Integer
        Public CouponTypeID As Integer
        Public CouponComputerID As Integer
        Public CouponHeader As String = ""
        Public CouponNo As String = ""
        ''' <summary>Reuse kind (VoucherDetail.ReuseCoupon).</summary>
        Public IsReuse As Integer
        Public IsRequireMember As Integer
        Public ReferenceNo As String = ""
        Public ReferenceFromPTTCard As Integer
        Public AuthorizeStaffID As Integer
        Public AuthorizeReason As String = ""
        Public PriceGroupID As Integer
        Public PromotionAmounType As Integer
        Public OverPrice As Decimal
        Public UseAmount As Decimal
        Public AllowOtherPromo As Integer
        Public AllowOtherPromoSameLV As Integer
        Public CouponDiscountFromMinPriceToMax As Integer
        Public NoPrintReceiptCopy As Integer
        Public CouponPromoExemptVAT As Integer
        Public IsManualSelectPromotion As Integer
        Public CouponPromotionProperty As String = ""
        Public PriceFromTime As Date
        Public PriceToTime As Date
    End Class

    ''' <summary>A voucher used in a transaction.</summary>
    Public Class VoucherDetail_Data
        Public VoucherID As Integer
        Public VoucherTypeID As Integer
        Public VoucherComputerID As Integer
        Public VoucherHeader As String = ""
        Public VoucherNo As String = ""
        ''' <summary>Reuse kind (VoucherDetail.ReuseCoupon).</summary>
        Public IsReuse As Integer
        Public IsRequireMember As Integer
        Public ReferenceNo As String = ""
        Public ReferenceFromPTTCard As Integer
        Public AuthorizeStaffID As Integer
        Public AuthorizeReason As String = ""
        Public PriceGroupID As Integer
        Public OriginalAmount As Decimal
        Public UseAmount As Decimal
        Public IsSale As Boolean
        Public OverPrice As Decimal
        Public AllowOtherPromo As Integer
        Public AllowOtherPromoSameLV As Integer
        Public VoucherDiscountFromMinPriceToMax As Integer
        Public NoPrintReceiptCopy As Integer
        Public VoucherPromoExemptVAT As Integer
        Public IsManualSelectPromotion As Integer
        Public VoucherPromotionProperty As String = ""
        Public PriceFromTime As Date
        Public PriceToTime As Date
    End Class

    ''' <summary>The discounts of a transaction: member, staff, other, coupons and vouchers.</summary>
    Public Class TransactionDiscountDetail_Data
        ''' <summary>Reuse kinds of promotion codes (VoucherDetail.ReuseCoupon).</summary>
        Public Enum E_POS_PromotionCode_ReuseCoupon
            ReuseButCannotUseWithCouponOrVoucherAtAllInThisBill = 3
        End Enum

        Public TransactionID As Integer
        Public ComputerID As Integer
        Public SplitNo As Integer
        Public TransactionOpenTime As Date
        Public CalculateDiscountFrom As CalculateDiscountProductBy
        Public IsCalculateServiceCharge As Boolean
        Public IsSkipCalculateExcludeVAT As Boolean
        Public HasEachProductDiscount As Boolean

        Public MemberDiscountID As Integer
        Public MemberCode As String = ""
        Public MemberName As String = ""
        Public MemberPriceGroupID As Integer
        Public MemberDiscountAmountType As Integer
        Public MemberDiscountFromMinPriceToMax As Integer
        Public MemberManualSelectPromotion As Integer
        Public MemberAllowOtherPromo As Integer
        Public MemberOverPrice As Decimal
        Public MemberPriceFromTime As Date
        Public MemberPriceToTime As Date
        Public MemberPrintReceiptCopy As Integer
        Public MemberPromoExemptVAT As Integer
        Public MemberPromotionProperty As String = ""

        Public StaffDiscountID As Integer
        Public StaffCode As String = ""
        Public StaffName As String = ""
        Public StaffPriceGroupID As Integer
        Public StaffDiscountAmountType As Integer
        Public StaffDiscountFromMinPriceToMax As Integer
        Public StaffManualSelectPromotion As Integer
        Public StaffAllowOtherPromo As Integer
        Public StaffOverPrice As Decimal
        Public StaffPriceFromTime As Date
        Public StaffPriceToTime As Date
        Public StaffPrintReceiptCopy As Integer
        Public StaffPromoExemptVAT As Integer
        Public StaffPromotionProperty As String = ""

        Public OtherDiscountType As OtherDiscountType
        Public OtherPercentDiscount As Decimal
        Public OtherAmountDiscount As Decimal

        Public VoucherTotalAmount As Decimal
        Public VoucherTotalUseAmount As Decimal
        Public CouponDetailList As New List(Of CouponDetail_Data)
        Public CouponPricePromotionList As New List(Of CouponDetail_Data)
        Public VoucherDetailList As New List(Of VoucherDetail_Data)

        ''' <summary>Empties the voucher list and its totals.</summary>
        Public Sub ClearVoucherDiscountData()
            VoucherDetailList.Clear()
            VoucherTotalAmount = 0
            VoucherTotalUseAmount = 0
        End Sub

        ''' <summary>Clears the member discount (no member).</summary>
        Public Sub ClearMemberDiscountData()
            MemberDiscountID = 0
            MemberCode = ""
            MemberName = ""
            MemberPriceGroupID = 0
            MemberDiscountAmountType = 0
            MemberDiscountFromMinPriceToMax = 0
            MemberManualSelectPromotion = 0
            MemberAllowOtherPromo = 0
            MemberOverPrice = 0
            MemberPriceFromTime = Date.MinValue
            MemberPriceToTime = Date.MinValue
            MemberPrintReceiptCopy = 0
            MemberPromoExemptVAT = 0
            MemberPromotionProperty = ""
        End Sub

        ''' <summary>Clears the staff discount (no staff).</summary>
        Public Sub ClearStaffDiscountData()
            StaffDiscountID = 0
            StaffCode = ""
            StaffName = ""
            StaffPriceGroupID = 0
            StaffDiscountAmountType = 0
            StaffDiscountFromMinPriceToMax = 0
            StaffManualSelectPromotion = 0
            StaffAllowOtherPromo = 0
            StaffOverPrice = 0
            StaffPriceFromTime = Date.MinValue
            StaffPriceToTime = Date.MinValue
            StaffPrintReceiptCopy = 0
            StaffPromoExemptVAT = 0
            StaffPromotionProperty = ""
        End Sub

        ''' <summary>
        ''' Clears the other discount. The type goes back to Amount, as for a transaction that
        ''' is loaded without an other discount.
        ''' </summary>
        Public Sub ClearOtherDiscountData()
            OtherAmountDiscount = 0
            OtherPercentDiscount = 0
            HasEachProductDiscount = False
            OtherDiscountType = OtherDiscountType.Amount
        End Sub

        ''' <summary>True when a coupon with this ID and type is in CouponDetailList.</summary>
        Public Function IsCouponAlreadyExist(ByVal couponID As Integer, ByVal couponTypeID As Integer) As Boolean
            For Each coupon As CouponDetail_Data In CouponDetailList
                If coupon.CouponID = couponID And coupon.CouponTypeID = couponTypeID Then Return True
            Next
            Return False
        End Function

        ''' <summary>True when a coupon with this ID and type is in CouponPricePromotionList.</summary>
        Public Function IsCouponPricePromotionAlreadyExist(ByVal couponID As Integer, ByVal couponTypeID As Integer) As Boolean
            For Each coupon As CouponDetail_Data In CouponPricePromotionList
                If coupon.CouponID = couponID And coupon.CouponTypeID = couponTypeID Then Return True
            Next
            Return False
        End Function

        ''' <summary>True when a coupon of either coupon list has this number.</summary>
        Public Function IsCouponNumberInAlreadyExist(ByVal couponNo As String) As Boolean
            For Each coupon As CouponDetail_Data In CouponDetailList
                If coupon.CouponNo = couponNo Then Return True
            Next
            For Each coupon As CouponDetail_Data In CouponPricePromotionList
                If coupon.CouponNo = couponNo Then Return True
            Next
            Return False
        End Function

        ''' <summary>True when a coupon of either coupon list uses this promotion (price group).</summary>
        Public Function IsCouponPromotionInAlreadyExist(ByVal priceGroupID As Integer) As Boolean
            For Each coupon As CouponDetail_Data In CouponDetailList
                If coupon.PriceGroupID = priceGroupID Then Return True
            Next
            For Each coupon As CouponDetail_Data In CouponPricePromotionList
                If coupon.PriceGroupID = priceGroupID Then Return True
            Next
            Return False
        End Function

        ''' <summary>True when a voucher with this ID and type is in VoucherDetailList.</summary>
        Public Function IsVoucherAlreadyExist(ByVal voucherID As Integer, ByVal voucherTypeID As Integer) As Boolean
            For Each voucher As VoucherDetail_Data In VoucherDetailList
                If voucher.VoucherID = voucherID And voucher.VoucherTypeID = voucherTypeID Then Return True
            Next
            Return False
        End Function

        ''' <summary>True when a voucher with this number is in VoucherDetailList.</summary>
        Public Function IsVoucherNumberAlreadyExist(ByVal voucherNo As String) As Boolean
            For Each voucher As VoucherDetail_Data In VoucherDetailList
                If voucher.VoucherNo = voucherNo Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' True when a promotion-package coupon (reuse kind 5) of this type and reference number
        ''' is in CouponDetailList. couponDetailID gets the coupon ID of that entry, or couponID
        ''' when there is none.
        ''' </summary>
        Public Function IsPromotionPackageCouponAlreadyExist(ByVal couponID As Integer, ByVal couponTypeID As Integer, ByVal referenceNo As String, _
                                                             ByRef couponDetailID As Integer) As Boolean
            couponDetailID = couponID
            For Each coupon As CouponDetail_Data In CouponDetailList
                If coupon.IsReuse = 5 And coupon.CouponTypeID = couponTypeID And coupon.ReferenceNo = referenceNo Then
                    couponDetailID = coupon.CouponID
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' True when a promotion-package voucher (reuse kind 5) of this type and reference number
        ''' is in VoucherDetailList. voucherDetailID gets the voucher ID of that entry, or voucherID
        ''' when there is none.
        ''' </summary>
        Public Function IsPromotionPackageVoucherAlreadyExist(ByVal voucherID As Integer, ByVal voucherTypeID As Integer, ByVal referenceNo As String, _
                                                              ByRef voucherDetailID As Integer) As Boolean
            voucherDetailID = voucherID
            For Each voucher As VoucherDetail_Data In VoucherDetailList
                If voucher.IsReuse = 5 And voucher.VoucherTypeID = voucherTypeID And voucher.ReferenceNo = referenceNo Then
                    voucherDetailID = voucher.VoucherID
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>Makes a coupon entry from its values and adds it to the given list.</summary>
        Public Sub InsertCouponDataIntoList(ByVal couponList As List(Of CouponDetail_Data), ByVal couponID As Integer, ByVal couponTypeID As Integer, _
                                            ByVal couponComputerID As Integer, ByVal couponHeader As String, ByVal couponNo As String, _
                                            ByVal isReuse As Integer, ByVal isRequireMember As Integer, ByVal referenceNo As String, _
                                            ByVal referenceFromPTTCard As Integer, ByVal authorizeStaffID As Integer, ByVal authorizeReason As String, _
                                            ByVal priceGroupID As Integer, ByVal promotionAmountType As Integer, ByVal overPrice As Decimal, _
                                            ByVal useAmount As Decimal, ByVal allowOtherPromo As Integer, ByVal allowOtherPromoSameLV As Integer, _
                                            ByVal discountFromMinPriceToMax As Integer, ByVal noPrintReceiptCopy As Integer, _
                                            ByVal promoExemptVAT As Integer, ByVal isManualSelectPromotion As Integer, _
                                            ByVal promotionProperty As String, ByVal priceFromTime As Date, ByVal priceToTime As Date)
            Dim data As New CouponDetail_Data
            data.CouponID = couponID
            data.CouponTypeID = couponTypeID
            data.CouponComputerID = couponComputerID
            data.CouponHeader = couponHeader
            data.CouponNo = couponNo
            data.IsReuse = isReuse
            data.IsRequireMember = isRequireMember
            data.ReferenceNo = referenceNo
            data.ReferenceFromPTTCard = referenceFromPTTCard
            data.AuthorizeStaffID = authorizeStaffID
            data.AuthorizeReason = authorizeReason
            data.PriceGroupID = priceGroupID
            data.PromotionAmounType = promotionAmountType
            data.OverPrice = overPrice
            data.UseAmount = useAmount
            data.AllowOtherPromo = allowOtherPromo
            data.AllowOtherPromoSameLV = allowOtherPromoSameLV
            data.CouponDiscountFromMinPriceToMax = discountFromMinPriceToMax
            data.NoPrintReceiptCopy = noPrintReceiptCopy
            data.CouponPromoExemptVAT = promoExemptVAT
            data.IsManualSelectPromotion = isManualSelectPromotion
            data.CouponPromotionProperty = promotionProperty
            data.PriceFromTime = priceFromTime
            data.PriceToTime = priceToTime
            couponList.Add(data)
        End Sub

        ''' <summary>Makes a voucher entry from its values and adds it to VoucherDetailList.</summary>
        Public Sub InsertNewVoucherDataIntoList(ByVal voucherID As Integer, ByVal voucherTypeID As Integer, ByVal voucherComputerID As Integer, _
                                                ByVal voucherHeader As String, ByVal voucherNo As String, ByVal isReuse As Integer, _
                                                ByVal isRequireMember As Integer, ByVal referenceNo As String, ByVal referenceFromPTTCard As Integer, _
                                                ByVal authorizeStaffID As Integer, ByVal authorizeReason As String, ByVal priceGroupID As Integer, _
                                                ByVal originalAmount As Decimal, ByVal useAmount As Decimal, ByVal isSale As Boolean, _
                                                ByVal overPrice As Decimal, ByVal allowOtherPromo As Integer, ByVal allowOtherPromoSameLV As Integer, _
                                                ByVal discountFromMinPriceToMax As Integer, ByVal noPrintReceiptCopy As Integer, _
                                                ByVal promoExemptVAT As Integer, ByVal isManualSelectPromotion As Integer, _
                                                ByVal promotionProperty As String, ByVal priceFromTime As Date, ByVal priceToTime As Date)
            Dim data As New VoucherDetail_Data
            data.VoucherID = voucherID
            data.VoucherTypeID = voucherTypeID
            data.VoucherComputerID = voucherComputerID
            data.VoucherHeader = voucherHeader
            data.VoucherNo = voucherNo
            data.IsReuse = isReuse
            data.IsRequireMember = isRequireMember
            data.ReferenceNo = referenceNo
            data.ReferenceFromPTTCard = referenceFromPTTCard
            data.AuthorizeStaffID = authorizeStaffID
            data.AuthorizeReason = authorizeReason
            data.PriceGroupID = priceGroupID
            data.OriginalAmount = originalAmount
            data.UseAmount = useAmount
            data.IsSale = isSale
            data.OverPrice = overPrice
            data.AllowOtherPromo = allowOtherPromo
            data.AllowOtherPromoSameLV = allowOtherPromoSameLV
            data.VoucherDiscountFromMinPriceToMax = discountFromMinPriceToMax
            data.NoPrintReceiptCopy = noPrintReceiptCopy
            data.VoucherPromoExemptVAT = promoExemptVAT
            data.IsManualSelectPromotion = isManualSelectPromotion
            data.VoucherPromotionProperty = promotionProperty
            data.PriceFromTime = priceFromTime
            data.PriceToTime = priceToTime
            VoucherDetailList.Add(data)
        End Sub
    End Class

    ''' <summary>A coupon or voucher to be handed out on the next receipt.</summary>
    Public Class NextReceiptCouponVoucher_Data
        Public TypeID As Integer
        Public VoucherTypeID As Integer
        Public CouponVoucherNo As String = ""
        Public ExpireDate As Date
    End Class

    ''' <summary>A promotion that can be chosen.</summary>
    Public Class Data_PromotionInfo
        Public iPriceGroupID As Integer
        Public szPromotionName As String = ""
        Public szDescription As String = ""
        Public PromotionType As DiscountType

        ''' <summary>Makes a promotion entry from its values.</summary>
        Public Shared Function NewPromotionInfo(ByVal priceGroupID As Integer, ByVal promotionName As String, ByVal description As String, _
                                                ByVal promotionType As DiscountType) As Data_PromotionInfo
            Dim data As New Data_PromotionInfo
            data.iPriceGroupID = priceGroupID
            data.szPromotionName = promotionName
            data.szDescription = description
            data.PromotionType = promotionType
            Return data
        End Function
    End Class

    ''' <summary>A discount button sent to the mobile POS.</summary>
    Public Class Data_DiscountButtonForMobilePOS
        Public ButtonName As String = ""
        Public PriceGroupID As Integer
        ''' <summary>4 coupon, 5 voucher.</summary>
        Public PriceGroupMode As Integer
        Public HasReferenceNo As Integer
        Public MaxAmount As Integer
        Public TotalApplied As Integer
        Public AppliedReferenceNoList As String() = {}
        Public InputID As Integer

        ''' <summary>Makes a button entry from its values.</summary>
        Public Shared Function NewDiscountButton(ByVal buttonName As String, ByVal priceGroupID As Integer, ByVal priceGroupMode As Integer, _
                                                 ByVal hasReferenceNo As Integer, ByVal maxAmount As Integer, ByVal totalApplied As Integer, _
                                                 ByVal appliedReferenceNoList As String(), ByVal inputID As Integer) As Data_DiscountButtonForMobilePOS
            Dim data As New Data_DiscountButtonForMobilePOS
            data.ButtonName = buttonName
            data.PriceGroupID = priceGroupID
            data.PriceGroupMode = priceGroupMode
            data.HasReferenceNo = hasReferenceNo
            data.MaxAmount = maxAmount
            data.TotalApplied = totalApplied
            data.AppliedReferenceNoList = appliedReferenceNoList
            data.InputID = inputID
            Return data
        End Function
    End Class

#End Region

#Region "Transaction data"

    ''' <summary>Prices of products split by VAT kind.</summary>
    Public Class Data_ProductPriceVAT
        Public fPriceIncludeVAT As Decimal
        Public fPriceExcludeVAT As Decimal
        Public fPriceNoVAT As Decimal
    End Class

    ''' <summary>Service charge and its VAT parts.</summary>
    Public Class Data_ServiceChargePrice
        Public fServiceChargePrice As Decimal
        Public fServiceChargeWithoutVAT As Decimal
        Public fServiceChargeExcludeVAT As Decimal
    End Class

    ''' <summary>One line of the summary display: a text and a value.</summary>
    Public Class Data_DisplayColumnAndValue
        Public ColumnName As String = ""
        Public ColumnValue As Decimal
        Public IsHighlight As Boolean

        ''' <summary>Makes a display line from its values.</summary>
        Public Shared Function NewDisplayColumnAndValue(ByVal columnName As String, ByVal columnValue As Decimal, ByVal isHighlight As Boolean) As Data_DisplayColumnAndValue
            Dim data As New Data_DisplayColumnAndValue
            data.ColumnName = columnName
            data.ColumnValue = columnValue
            data.IsHighlight = isHighlight
            Return data
        End Function
    End Class

    ''' <summary>Discount total of one promotion.</summary>
    Public Class Data_DiscountSummaryByPromotionName
        Public PromotionTypeID As Integer
        Public PromotionName As String = ""
        Public PromotionDiscountPrice As Decimal

        ''' <summary>Makes a summary entry from its values.</summary>
        Public Shared Function NewSummaryByPromotionName(ByVal promotionTypeID As Integer, ByVal promotionName As String, _
                                                         ByVal promotionDiscountPrice As Decimal) As Data_DiscountSummaryByPromotionName
            Dim data As New Data_DiscountSummaryByPromotionName
            data.PromotionTypeID = promotionTypeID
            data.PromotionName = promotionName
            data.PromotionDiscountPrice = promotionDiscountPrice
            Return data
        End Function
    End Class

    ''' <summary>Totals of a transaction.</summary>
    Public Class Data_TransactionSummary
        Public TransactionID As Integer
        Public ComputerID As Integer
        Public bHasUnFinishOrder As Boolean
        Public fTotalProductAmount As Decimal
        Public fTotalRetailPrice As Decimal
        Public fTotalSalePrice As Decimal
        Public fSubTotalPrice As Decimal
        Public fGrandTotalPrice As Decimal
        Public fUnSubmitPrice As Decimal
        Public fDiscount_Coupon As Decimal
        Public fDiscount_Member As Decimal
        Public fDiscount_Staff As Decimal
        Public fDiscount_Voucher As Decimal
        Public fDiscount_OtherAmount As Decimal
        Public fDiscount_OtherPercent As Decimal
        Public fDiscount_OtherEachProduct As Decimal
        Public fDiscount_OtherSummary As Decimal
        Public fDiscount_PriceNPromotion As Decimal
        Public fDiscount_PricePromotion As Decimal
        Public fDiscount_Summary As Decimal
        Public fExemptVAT As Decimal
        Public fExemptVAT_SalePrice As Decimal
        Public fOtherIncomeSummary As Decimal
        Public fOtherIncomeSummaryVAT As Decimal
        Public fTransactionVAT As Decimal
        Public fTransactionVATAble As Decimal
        Public OrderTransactionPrice As New Data_ProductPriceVAT
        Public ServiceCharge As New Data_ServiceChargePrice
        Public TransactionProductVAT As New Data_ProductPriceVAT
        Public DisplaySummaryList As New List(Of Data_DisplayColumnAndValue)
        Public SummaryByPromotionNameList As New List(Of Data_DiscountSummaryByPromotionName)
    End Class

    ''' <summary>One other-income (extra charge) line of a transaction.</summary>
    Public Class Data_OtherIncome
        Public IncomeID As Integer
        Public IncomeTypeID As Integer
        Public IncomeCode As String = ""
        Public IncomeName As String = ""
        Public IncomeDisplayName As String = ""
        Public IncomeAmount As Decimal
        Public IncomePrice As Decimal
        Public IncomeVAT As Decimal
        Public VATType As Integer
        Public IncomeNote As String = ""
        Public IncomePercent As Decimal
        ''' <summary>False for a default (automatic) charge.</summary>
        Public IsManualIncome As Boolean
        Public IncomeSplitNo As Integer
        Public IncomeStatus As Integer
        Public VoidStaffID As Integer
        Public VoidDateTime As Date

        ''' <summary>Makes an other-income line from its values.</summary>
        Public Shared Function NewOtherIncome(ByVal incomeID As Integer, ByVal incomeTypeID As Integer, ByVal incomeCode As String, _
                                              ByVal incomeName As String, ByVal incomeDisplayName As String, ByVal incomeAmount As Decimal, _
                                              ByVal incomePrice As Decimal, ByVal incomeVAT As Decimal, ByVal vatType As Integer, _
                                              ByVal incomeNote As String, ByVal incomePercent As Decimal, ByVal isManualIncome As Boolean, _
                                              ByVal incomeSplitNo As Integer, ByVal incomeStatus As Integer, ByVal voidStaffID As Integer, _
                                              ByVal voidDateTime As Date) As Data_OtherIncome
            Dim data As New Data_OtherIncome
            data.IncomeID = incomeID
            data.IncomeTypeID = incomeTypeID
            data.IncomeCode = incomeCode
            data.IncomeName = incomeName
            data.IncomeDisplayName = incomeDisplayName
            data.IncomeAmount = incomeAmount
            data.IncomePrice = incomePrice
            data.IncomeVAT = incomeVAT
            data.VATType = vatType
            data.IncomeNote = incomeNote
            data.IncomePercent = incomePercent
            data.IsManualIncome = isManualIncome
            data.IncomeSplitNo = incomeSplitNo
            data.IncomeStatus = incomeStatus
            data.VoidStaffID = voidStaffID
            data.VoidDateTime = voidDateTime
            Return data
        End Function

        ''' <summary>Returns a separate copy of an other-income line.</summary>
        Public Shared Function CopyOtherIncomeData(ByVal fromData As Data_OtherIncome) As Data_OtherIncome
            Return CType(fromData.MemberwiseClone(), Data_OtherIncome)
        End Function

        ''' <summary>Next free income ID of the list: the highest ID plus 1 (1 for an empty list).</summary>
        Public Shared Function GetNewIncomeID(ByVal incomeList As List(Of Data_OtherIncome)) As Integer
            Dim maxID As Integer = 0
            For Each income As Data_OtherIncome In incomeList
                If income.IncomeID > maxID Then maxID = income.IncomeID
            Next
            Return maxID + 1
        End Function
    End Class

    ''' <summary>An other-income type and amount to add or change.</summary>
    Public Class Data_AddEditOtherIncome
        Public IncomeTypeID As Integer
        Public IncomeAmount As Decimal
        Public IncomePrice As Decimal
    End Class

    ''' <summary>A transaction with its orders, other income, discounts and totals.</summary>
    Public Class Data_TransactionDetail
        Public TransactionID As Integer
        Public ComputerID As Integer
        Public TableID As Integer
        Public SaleMode As Integer
        Public SaleDate As Date
        Public OpenTime As Date
        Public BeginTime As Date
        Public EndTime As Date
        Public TransactionStatus As Integer
        Public TransacionName As String = ""
        Public QueueName As String = ""
        Public NoCustomer As Integer
        Public NoCustomerWhenOpen As Integer
        Public NoPrintBillDetail As Integer
        Public BillDetailReferenceNo As Integer
        Public FromDepositTransactionID As Integer
        Public IsSplitTransaction As Boolean
        Public HasOrder As Boolean
        Public CustomerDetail As New clsMemberInfo
        Public OrderList As New List(Of Data_OrderDetail)
        Public OtherIncomeList As New List(Of Data_OtherIncome)
        Public TransactionDiscountDetail As New TransactionDiscountDetail_Data
        Public TransactionSummary As New Data_TransactionSummary
    End Class

#End Region

#Region "Kitchen display and other data"

    ''' <summary>Header of a kitchen display (KDS) ticket.</summary>
    Public Class Data_KDSHeader
        Public KDSStatus As Integer
        Public SubmitOrderDateTime As Date
    End Class

    ''' <summary>One line of a kitchen display (KDS) ticket.</summary>
    Public Class Data_KDSDetail
        ''' <summary>Status of a KDS line.</summary>
        Public Enum KDSDetailStatus
            NormalUse = 0
        End Enum

        ''' <summary>Kitchen steps of a KDS line.</summary>
        Public Enum KDSStepValue
            Waiting_To_Send_Customer = 1
            Sent_To_Customer = 2
        End Enum

        Public OrderDetailID As Integer
        Public ProductID As Integer
        Public ProductName As String = ""
        Public ProductHeaderName As String = ""
        Public ProductSetType As Integer
        Public ProductAmount As Decimal
        Public TableID As Integer
        Public DisplayTableName As String = ""
        Public KDSOrderNo As Integer
        Public KDSStatus As Integer
        Public KDSStep As Integer
    End Class

    ''' <summary>A kitchen display (KDS) ticket with its lines.</summary>
    Public Class Data_KDSDisplay
        ''' <summary>Which displays to list.</summary>
        Public Enum DisplayType
            Both = 0
        End Enum

        ''' <summary>Order in which tickets are listed.</summary>
        Public Enum OrderingType
            Both = 0
        End Enum

        ''' <summary>Status of a KDS ticket.</summary>
        Public Enum KDSDisplayStatus
            KDSDisplay_PayCashPaid = 1
        End Enum

        Public KDSHeader As New Data_KDSHeader
        Public KDSDetailList As New List(Of Data_KDSDetail)
    End Class

    ''' <summary>Printer that KDS orders are redirected to.</summary>
    Public Class Data_RedirectPrinterTo
    End Class

    ''' <summary>Flexible-product constants (imported by frmAddFlexibleProduct).</summary>
    Public Class Flexible_Constant
    End Class

    ''' <summary>Order-process constants (imported by AddEditDeleteModule).</summary>
    Public Class OrderProcessDetailData
    End Class

#End Region

End Namespace
