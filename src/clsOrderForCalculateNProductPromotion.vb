''' <summary>
''' Holds the figures for one order line while an N-product promotion is calculated: order identity
''' and amount, the matched promotion price, discount values and allowance settings. As plain public
''' fields with no constructor, each starts at zero or False until a caller sets it.
''' </summary>
Friend Class clsOrderForCalculateNProductPromotion

    Public OrderID As Integer
    Public OrderAmount As Decimal
    Public ProductID As Integer
    Public OrderStatus As Integer

    Public PromotionPriceID As Integer

    Public PromotionAmountType As Integer
    Public AlreadyProcess As Boolean
    Public PromotionProductAmount As Decimal
    Public PromotionPriceAmount As Decimal

    Public PercentDiscount As Decimal
    Public AmountDiscount As Decimal
    Public CalculatePrice As Decimal
    Public MinimumPrice As Decimal
    Public PromoAllowOtherDiscount As Integer
    Public PromoAllowOtherDiscountSameLV As Integer
    Public OrderAllowDiscount As Integer

    Public OrderProductSetType As Integer
End Class
