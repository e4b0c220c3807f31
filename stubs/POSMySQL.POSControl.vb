' Small working replacement for the constants and enums of the maker's POSMySQL library, module POSControl
' (the other part of POSControl, with CDBUtil, is in POSMySQL.vb). Values follow the numbers stored in the tables.

Namespace POSMySQL
    Partial Public Module POSControl

        ''' <summary>Order status values of an order line (OrderStatusID).</summary>
        Public Const OrderDetail_StatusType_Submited As Integer = 1
        Public Const OrderDetail_StatusType_PrintedBill As Integer = 2
        Public Const OrderDetail_StatusType_Cancel As Integer = 3
        Public Const OrderDetail_StatusType_Trash As Integer = 4
        Public Const OrderDetail_StatusType_PrintedJobOrderNewPaid As Integer = 8

        ''' <summary>Product set types of order lines (ProductSetType); -6 marks a child whose price is summed on its parent.</summary>
        Public Enum ENUM_PRODUCT_SET_TYPE
            ProductSetParent = 1
            ParentProductSet = 2
            ParentFreeSetItem = 3
            SummaryProductSetChildPrice = -6
            SummaryProductSetToFreeItem = -7
        End Enum

        ''' <summary>Program property ids.</summary>
        Public Enum PROGRAM_PROPERTY
            AUTHORIZE_FOR_SKIP_CALCULATE_SERVICE_CHARGE = 61
            SET_DONOT_HAS_SKIP_CALCULATE_SERVICE_CHARGE_BUTTON_IN_MANAGE_DISCOUNT_DIALOG = 62
        End Enum

        ''' <summary>Values of on/off program properties.</summary>
        Public Enum PROGRAM_PROPERTY_VALUE
            NOT_HAS_FUNCTION_OF_PROPERTY = 0
            NOT_AUTHORIZE_FUNCTION_OF_PROPERTY = 0
            HAS_FUNCTION_OF_PROPERTY = 1
        End Enum

        ''' <summary>Skip or release of a price calculation, recorded in history.</summary>
        Public Enum ENUM_RETURN_VALUE_FOR_SKIP_CAL_PRICE_TRANSACTION
            Release_Skip_Calculate_Type = 0
            Skip_Calculate_Type = 1
        End Enum

        ''' <summary>Kind of calculation that was skipped or released.</summary>
        Public Enum ENUM_TRANSACTION_TYPE_FOR_CALCULATE_DISCOUNT
            Promotion_Type_Member_Discount = 1
            Promotion_Type_Service_Charge = 2
        End Enum

        ''' <summary>Short (1) promotion selection.</summary>
        Public Enum enumShortOrLong
            [Short] = 1
        End Enum

        ''' <summary>Yes (1) flags.</summary>
        Public Enum enumYesNo
            Yes = 1
        End Enum

        ''' <summary>Promotion types of vouchers (PromotionTypeID).</summary>
        Public Enum enuPromotionType
            Receive = 2
        End Enum

        ''' <summary>Reuse kinds of coupons and vouchers (IsReuse).</summary>
        Public Enum enuReuseCV_Type
            ReceiveFromRedeemPoint = 3
            EVoucher = 4
            EVoucher_VoucherOrCoupon_ReceiveFromSystem = 5
        End Enum

        ''' <summary>Price a typed-in coupon or voucher discounts from.</summary>
        Public Enum enuInputCV_CalculateDiscountBy
            OriginalPrice = 1
        End Enum

        ''' <summary>Values of the shop property DisplayReceiptVATableType.</summary>
        Public Enum prPOSShopPropertyString
            DisplayReceiptVATableType_Old = 0
        End Enum

        ''' <summary>VAT display kinds (shop property DisplayReceiptVATableType).</summary>
        Public Enum VATDisplayIncludeType
            VATDisplayIncludeExcludeVAT = 2
        End Enum

        ''' <summary>Language page ids of screens.</summary>
        Public Enum enuLanguagePage
            PayBill_Cash = 5
            MenuOther = 10
            Total = 13
            SubTotal = 14
            Coupon_Voucher = 18
        End Enum

    End Module
End Namespace
