' Small working replacement for the maker's POSDiscountSQL library, which is not to be had. The order module
' takes only the discount type numbers of its class POSDiscountMySQL from it (the discount SQL itself is the
' project's own POSDiscountMySQL in src/).
Namespace POSDiscountSQL

    ''' <summary>
    ''' Discount type numbers of the discount SQL library.
    ''' </summary>
    Public Class POSDiscountMySQL
        ''' <summary>TypeID of the discount rows that a discount kind writes (5: voucher).</summary>
        Public Enum CalculateDiscountType
            CalculateVoucher = 5
        End Enum
    End Class

End Namespace
