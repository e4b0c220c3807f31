' Works out N-quantity promotions for one transaction. It loads the order lines tied to a
' promotion into a module-level list, groups them by promotion and product, and handles each group
' in one of three ways: it spreads a price discount over the lines, resets their discount when the
' threshold is not met, or adds and removes bonus lines. CalculateNPromotion must run first,
' because it rebuilds arrayProductPromotionList, which every other routine reads and changes. The
' AlreadyProcess flag on each entry lets each group be started only once per call. Discounts are
' written to the database line by line and also summed in memory to form the returned total.
Imports POSDBSQLFront.POSOrderMySQL
Imports POSDBSQLFront.POSPackageMySQL
Imports pRoMiSeUtil.pRoMiSeUtil
Imports POSTypeClass
Imports POSDBSQLFront.POSDiscountMySQL
Imports POSDBSQLFront.POSUtilSQL
Imports FrontUtil
Imports FrontUtil.clsUtilData
Imports POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage
Imports FrontUtil.POSLanguageFunction

Module CalculateNPromotionVersion5

    ''' <summary>
    ''' Chooses how a bonus count scales in CalculateBonusProductPromotion. MoreThanN grants the
    ''' configured bonus amount once when the threshold is reached. EveryN grants it once per whole
    ''' multiple of the threshold.
    ''' </summary>
    Private Enum NPromotionType
        MoreThanN
        EveryN
    End Enum

    ''' <summary>
    ''' Decides whether threshold sums add each line's Amount (Piece) or its CalculatePrice (Price),
    ''' in both CalculateBonusProductPromotion and SetDiscountAllowNPromotion.
    ''' </summary>
    Private Enum NPromotionBy
        Price
        Piece
    End Enum

    ''' <summary>
    ''' Decides how a linkID is matched against list entries: SameProduct compares it with
    ''' ProductID, and AnyProductInGroup compares it with PromotionPriceID.
    ''' </summary>
    Private Enum CalculateProductInNPromotionType
        SameProduct
        AnyProductInGroup
    End Enum

    ''' <summary>
    ''' Shared working list for the current transaction, replaced by each CalculateNPromotion call
    ''' that finds rows. Every helper below reads it and changes its entries in place, so the
    ''' helpers only make sense after that call has filled it. Two transactions must not be
    ''' calculated at the same time, since they would share this one list.
    ''' </summary>
    Private arrayProductPromotionList As List(Of CalculatePromotionVersion5_Data)

    ''' <summary>
    ''' One order line as loaded by CalculateNPromotion. It carries both the line's own data and the
    ''' settings of the promotion the line is tied to, so the calculators need no further lookups.
    ''' </summary>
    Friend Class CalculatePromotionVersion5_Data
        Public TransID As Integer
        Public TransComID As Integer
        Public OrderID As Integer
        ''' <summary>
        ''' Quantity on the line. It is summed as the piece count for piece-based rules and for
        ''' bonus counts.
        ''' </summary>
        Public Amount As Decimal
        Public ProductID As Integer
        ''' <summary>
        ''' Status 1 lines are the ones counted toward thresholds. Lines with status 5, 7 or 8 are
        ''' the ones counted by NoOfBonusProductInOrderDetail and removed by
        ''' DeleteBonusProductInOrderDetail.
        ''' </summary>
        Public OrderStatus As Integer

        ''' <summary>
        ''' Promotion key loaded from the PriceGroupID column. AnyProductInGroup rules match on it,
        ''' and bonus lines are found through it.
        ''' </summary>
        Public PromotionPriceID As Integer
        ''' <summary>
        ''' Rule selector from 1 to 16, read by CalculateNPromotion to pick the counting basis, the
        ''' scope and the calculation.
        ''' </summary>
        Public AmountType As Integer
        ''' <summary>
        ''' Piece threshold N for piece-based rules; the caller converts it to a whole number.
        ''' </summary>
        Public ProductAmount As Decimal
        ''' <summary>
        ''' Price threshold for price-based rules, compared with the sum of CalculatePrice.
        ''' </summary>
        Public PriceAmount As Decimal
        ''' <summary>
        ''' Set when a line has been counted into a group total, so the main loop does not start
        ''' that group again from another of its lines.
        ''' </summary>
        Public AlreadyProcess As Boolean

        ''' <summary>
        ''' Used only when DiscountAmount is zero, because the price calculators test DiscountAmount
        ''' first.
        ''' </summary>
        Public PercentDiscount As Decimal
        Public DiscountAmount As Decimal
        ''' <summary>
        ''' Line price that the price sums use and that each discount is taken from.
        ''' </summary>
        Public CalculatePrice As Decimal
        ''' <summary>
        ''' Floor for the line price after discount. A discount that would take the price to or
        ''' below this value is cut back so that the price equals it.
        ''' </summary>
        Public MinimumPrice As Decimal
        ''' <summary>
        ''' Discount this call has applied to the line. CalculateNPromotion adds these up for its
        ''' return value. It starts at 0 for every new entry.
        ''' </summary>
        Public PromotionDiscountPrice As Decimal
        Public PromoAllowOtherDiscount As Integer
        Public OrderAllowDiscount As Integer
        Public OrderProductSetType As Integer
        ''' <summary>
        ''' Copies every argument into a new entry and clears AlreadyProcess, so a fresh entry is
        ''' open to be counted by the Get total helpers.
        ''' </summary>
        Public Shared Function NewCalculatePromotionData(ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID As Integer, ByVal amount As Decimal, ByVal productID As Integer, ByVal orderStatus As Integer, ByVal promoPriceID As Integer, ByVal amountType As Integer, ByVal productAmount As Decimal, ByVal priceAmount As Decimal, ByVal percentDiscount As Decimal, ByVal discountAmount As Decimal, ByVal calPrice As Decimal, ByVal minimumPrice As Decimal, ByVal promoDiscountPrice As Decimal, ByVal promoAllowOtherDiscount As Integer, ByVal orderAllowDiscount As Integer, ByVal orderProductSetType As Integer) As CalculatePromotionVersion5_Data
            Dim calPromoData As New CalculatePromotionVersion5_Data
            calPromoData.TransID = transID
            calPromoData.TransComID = transComID
            calPromoData.OrderID = orderID
            calPromoData.Amount = amount
            calPromoData.ProductID = productID
            calPromoData.OrderStatus = orderStatus
            calPromoData.PromotionPriceID = promoPriceID
            calPromoData.AmountType = amountType
            calPromoData.ProductAmount = productAmount
            calPromoData.PriceAmount = priceAmount
            calPromoData.PercentDiscount = percentDiscount
            calPromoData.DiscountAmount = discountAmount
            calPromoData.CalculatePrice = calPrice
            calPromoData.MinimumPrice = minimumPrice
            calPromoData.PromotionDiscountPrice = promoDiscountPrice
            calPromoData.PromoAllowOtherDiscount = promoAllowOtherDiscount
            calPromoData.OrderAllowDiscount = orderAllowDiscount
            calPromoData.OrderProductSetType = orderProductSetType
            calPromoData.AlreadyProcess = False
            Return calPromoData
        End Function
    End Class

    ''' <summary>
    ''' Overload without a coupon. It passes 0 for couponID, couponTypeID and couponDiscountNo, and
    ''' otherwise behaves exactly like the full overload.
    ''' </summary>
    Friend Function CalculateNPromotion(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByVal transOrderID As String, ByVal transSaleDate As Date, ByVal saleMode As Integer, _
                                        ByVal tableID As Integer, ByVal linkID As Integer, ByVal dType As DiscountType, ByVal calDiscountFrom As CalculateDiscountProductBy, ByVal calculateOrder As Integer) As Decimal
        Return CalculateNPromotion(clsVariable, transID, transComID, transOrderID, transSaleDate, saleMode, tableID, linkID, _
                                  dType, calDiscountFrom, 0, 0, 0, calculateOrder)
    End Function

    ''' <summary>
    ''' Returns the total discount applied across all loaded lines, or 0 when no lines load. Only
    ''' lines handled by the four price calculators add to this total. The reset and bonus paths
    ''' change the database but add nothing to it.
    ''' </summary>
    Friend Function CalculateNPromotion(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByVal transOrderID As String, ByVal transSaleDate As Date, ByVal saleMode As Integer, _
                                        ByVal tableID As Integer, ByVal linkID As Integer, ByVal dType As DiscountType, ByVal calDiscountFrom As CalculateDiscountProductBy, _
                                        ByVal couponID As Integer, ByVal couponTypeID As Integer, ByVal couponDiscountNo As Integer, ByVal calculateOrder As Integer) As Decimal
        Dim promoData As CalculatePromotionVersion5_Data
        Dim i As Integer
        Dim totalPromoPrice, totalProductPrice As Decimal
        Dim productTable As DataTable
        Dim NoOfPromoProduct As Integer
        Dim totalPromoDiscountPrice As Decimal

        ' The row source depends on the discount kind. Kinds with no source here get an empty
        ' table and end with a result of 0.
        Select Case dType
            Case DiscountType.DiscountNPromotion
                productTable = GetNPromotionProductFromOrderDetailVersion5(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, transOrderID)
                ' For the promotion kind, earlier promotion detail rows of that kind are cleared
                ' before any new ones are inserted below, so repeated runs do not stack records.
                DeleteDataInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, EnumDiscountType.DiscountNPromotion)
            Case DiscountType.SetMember, DiscountType.SetStaff, DiscountType.Coupon
                ' Member, staff and coupon runs pick their lines through linkID and leave existing
                ' detail rows in place.
                productTable = GetNPromotionMemberOrCouponFromOrderDetailVersion5(clsVariable.POSDBUtil, clsVariable.POSConn, linkID, transID, transComID, transOrderID)
            Case DiscountType.Transfer, DiscountType.DataCapture
                productTable = New DataTable
            Case Else
                productTable = New DataTable
        End Select
        ' An empty load returns 0 and does not replace arrayProductPromotionList, which keeps the
        ' entries from the previous call.
        If productTable.Rows.Count = 0 Then
            Return 0
        Else
            ' A fresh list is built on each call, so flags and accumulated discounts from an
            ' earlier run never carry over.
            arrayProductPromotionList = New List(Of CalculatePromotionVersion5_Data)
            For i = 0 To productTable.Rows.Count - 1
                ' Column mapping: PriceGroupID becomes PromotionPriceID, FoodMinimumPrice becomes
                ' MinimumPrice and PromoAllowDiscount becomes PromoAllowOtherDiscount;
                ' PromotionDiscountPrice starts at 0. A DBNull in any of these columns makes CInt
                ' or CDec throw.
                arrayProductPromotionList.Add(CalculatePromotionVersion5_Data.NewCalculatePromotionData(transID, transComID, CInt(productTable.Rows(i)("OrderDetailID")), CDec(productTable.Rows(i)("Amount")), CInt(productTable.Rows(i)("ProductID")), CInt(productTable.Rows(i)("OrderStatusID")), CInt(productTable.Rows(i)("PriceGroupID")), _
                                                                                CInt(productTable.Rows(i)("AmountType")), CDec(productTable.Rows(i)("ProductAmount")), CDec(productTable.Rows(i)("PriceAmount")), CDec(productTable.Rows(i)("PercentDiscount")), CDec(productTable.Rows(i)("DiscountAmount")), CDec(productTable.Rows(i)("CalculatePrice")), CDec(productTable.Rows(i)("FoodMinimumPrice")), 0, CInt(productTable.Rows(i)("PromoAllowDiscount")), CInt(productTable.Rows(i)("OrderAllowDiscount")), CInt(productTable.Rows(i)("ProductSetType"))))
            Next
            ' Each promotion group is started by its first open status-1 line. The Get total
            ' helpers flag every line of that group, so its later lines are skipped here. The
            ' whole group is therefore judged with the threshold and discount settings carried on
            ' that starting line.
            For i = 0 To arrayProductPromotionList.Count - 1
                promoData = CType(arrayProductPromotionList.Item(i), CalculatePromotionVersion5_Data)
                If promoData.AlreadyProcess = False And promoData.OrderStatus = 1 Then
                    ' Convert.ToInt32 rounds a fractional threshold to the nearest whole number,
                    ' with halves going to the even number; for example, 2.5 becomes 2.
                    NoOfPromoProduct = Convert.ToInt32(promoData.ProductAmount)
                    totalPromoPrice = promoData.PriceAmount
                    ' AmountType picks the basis and the scope. Types 1 to 4 count pieces of one
                    ' product, types 5, 6, 11 and 12 sum prices of one product, types 7 to 10
                    ' count pieces across the promotion, and types 13 to 16 sum prices across the
                    ' promotion.
                    Select Case promoData.AmountType
                        Case 1, 2, 3, 4
                            ' Holds a piece count here despite the variable name, because Amount
                            ' is summed rather than price.
                            totalProductPrice = GetTotalProductAmountSameProduct(promoData.PromotionPriceID, promoData.ProductID)
                            Select Case promoData.AmountType
                                Case 1
                                    ' Example: ProductAmount 3 with 2 pieces ordered gives 2 < 3,
                                    ' so the product's lines are reset instead of discounted.
                                    If totalProductPrice < NoOfPromoProduct Then
                                        ResetNPromotionPrice(clsVariable, CalculateProductInNPromotionType.SameProduct, promoData.ProductID, transID, transComID, dType, calDiscountFrom)
                                    Else
                                        CalculatePriceEveryNPiecePromotion(clsVariable, CalculateProductInNPromotionType.SameProduct, promoData.ProductID, totalProductPrice, NoOfPromoProduct, promoData.DiscountAmount, promoData.PercentDiscount, transID, transComID, dType, couponID, couponTypeID, couponDiscountNo, calculateOrder)
                                    End If
                                Case 2
                                    ' More-than-N uses the same threshold test. Above the
                                    ' threshold, every matching line is discounted, not just whole
                                    ' multiples of N.
                                    If totalProductPrice < NoOfPromoProduct Then
                                        ResetNPromotionPrice(clsVariable, CalculateProductInNPromotionType.SameProduct, promoData.ProductID, transID, transComID, dType, calDiscountFrom)
                                    Else
                                        CalculatePriceMoreThanNPiecePromotion(clsVariable, CalculateProductInNPromotionType.SameProduct, promoData.ProductID, promoData.DiscountAmount, promoData.PercentDiscount, transID, transComID, dType, couponID, couponTypeID, couponDiscountNo, calculateOrder)
                                    End If
                                Case 3
                                    ' Bonus rules hand over the total and the threshold unchecked.
                                    ' The threshold test for bonus lines happens inside
                                    ' CalculateBonusProductPromotion.
                                    CalculateBonusProductPromotion(clsVariable, NPromotionType.EveryN, CalculateProductInNPromotionType.SameProduct, NPromotionBy.Piece, promoData.PromotionPriceID, totalProductPrice, NoOfPromoProduct, transID, transComID, transSaleDate, saleMode, tableID, dType)
                                Case 4
                                    CalculateBonusProductPromotion(clsVariable, NPromotionType.MoreThanN, CalculateProductInNPromotionType.SameProduct, NPromotionBy.Piece, promoData.PromotionPriceID, totalProductPrice, NoOfPromoProduct, transID, transComID, transSaleDate, saleMode, tableID, dType)
                            End Select
                        Case 5, 6, 11, 12
                            ' Sums CalculatePrice instead of Amount; the result is compared with
                            ' PriceAmount below.
                            totalProductPrice = GetTotalProductPriceSameProduct(promoData.PromotionPriceID, promoData.ProductID)
                            Select Case promoData.AmountType
                                Case 5
                                    ' Example: PriceAmount 300 with lines totalling 250 gives 250
                                    ' < 300, so the product is reset.
                                    If totalProductPrice < totalPromoPrice Then
                                        ResetNPromotionPrice(clsVariable, CalculateProductInNPromotionType.SameProduct, promoData.ProductID, transID, transComID, dType, calDiscountFrom)
                                    Else
                                        CalculatePriceEveryNPricePromotion(clsVariable, CalculateProductInNPromotionType.SameProduct, promoData.ProductID, totalProductPrice, totalPromoPrice, promoData.DiscountAmount, promoData.PercentDiscount, transID, transComID, dType, couponID, couponTypeID, couponDiscountNo, calculateOrder)
                                    End If
                                Case 6
                                    If totalProductPrice < totalPromoPrice Then
                                        ResetNPromotionPrice(clsVariable, CalculateProductInNPromotionType.SameProduct, promoData.ProductID, transID, transComID, dType, calDiscountFrom)
                                    Else
                                        CalculatePriceMoreThanNPricePromotion(clsVariable, CalculateProductInNPromotionType.SameProduct, promoData.ProductID, promoData.DiscountAmount, promoData.PercentDiscount, transID, transComID, dType, couponID, couponTypeID, couponDiscountNo, calculateOrder)
                                    End If
                                Case 11
                                    CalculateBonusProductPromotion(clsVariable, NPromotionType.EveryN, CalculateProductInNPromotionType.SameProduct, NPromotionBy.Price, promoData.PromotionPriceID, totalProductPrice, totalPromoPrice, transID, transComID, transSaleDate, saleMode, tableID, dType)
                                Case 12
                                    CalculateBonusProductPromotion(clsVariable, NPromotionType.MoreThanN, CalculateProductInNPromotionType.SameProduct, NPromotionBy.Price, promoData.PromotionPriceID, totalProductPrice, totalPromoPrice, transID, transComID, transSaleDate, saleMode, tableID, dType)
                            End Select
                        Case 7, 8, 9, 10
                            ' Group scope counts every open status-1 line of the promotion,
                            ' whatever its product. The calculators and the reset below are keyed
                            ' by PromotionPriceID instead of ProductID.
                            totalProductPrice = GetTotalProductAmountInGroupProduct(promoData.PromotionPriceID)
                            Select Case promoData.AmountType
                                Case 7
                                    If totalProductPrice < NoOfPromoProduct Then
                                        ResetNPromotionPrice(clsVariable, CalculateProductInNPromotionType.AnyProductInGroup, promoData.PromotionPriceID, transID, transComID, dType, calDiscountFrom)
                                    Else
                                        CalculatePriceEveryNPiecePromotion(clsVariable, CalculateProductInNPromotionType.AnyProductInGroup, promoData.PromotionPriceID, totalProductPrice, NoOfPromoProduct, promoData.DiscountAmount, promoData.PercentDiscount, transID, transComID, dType, couponID, couponTypeID, couponDiscountNo, calculateOrder)
                                    End If
                                Case 8
                                    If totalProductPrice < NoOfPromoProduct Then
                                        ResetNPromotionPrice(clsVariable, CalculateProductInNPromotionType.AnyProductInGroup, promoData.PromotionPriceID, transID, transComID, dType, calDiscountFrom)
                                    Else
                                        CalculatePriceMoreThanNPiecePromotion(clsVariable, CalculateProductInNPromotionType.AnyProductInGroup, promoData.PromotionPriceID, promoData.DiscountAmount, promoData.PercentDiscount, transID, transComID, dType, couponID, couponTypeID, couponDiscountNo, calculateOrder)
                                    End If
                                Case 9
                                    CalculateBonusProductPromotion(clsVariable, NPromotionType.EveryN, CalculateProductInNPromotionType.AnyProductInGroup, NPromotionBy.Piece, promoData.PromotionPriceID, totalProductPrice, NoOfPromoProduct, transID, transComID, transSaleDate, saleMode, tableID, dType)
                                Case 10
                                    CalculateBonusProductPromotion(clsVariable, NPromotionType.MoreThanN, CalculateProductInNPromotionType.AnyProductInGroup, NPromotionBy.Piece, promoData.PromotionPriceID, totalProductPrice, NoOfPromoProduct, transID, transComID, transSaleDate, saleMode, tableID, dType)
                            End Select
                        Case 13, 14, 15, 16
                            ' Group price sum: CalculatePrice of every open status-1 line of the
                            ' promotion, compared with PriceAmount.
                            totalProductPrice = GetTotalProductPriceInGroupProduct(promoData.PromotionPriceID)
                            Select Case promoData.AmountType
                                Case 13
                                    If totalProductPrice < totalPromoPrice Then
                                        ResetNPromotionPrice(clsVariable, CalculateProductInNPromotionType.AnyProductInGroup, promoData.PromotionPriceID, transID, transComID, dType, calDiscountFrom)
                                    Else
                                        CalculatePriceEveryNPricePromotion(clsVariable, CalculateProductInNPromotionType.AnyProductInGroup, promoData.PromotionPriceID, totalProductPrice, totalPromoPrice, promoData.DiscountAmount, promoData.PercentDiscount, transID, transComID, dType, couponID, couponTypeID, couponDiscountNo, calculateOrder)
                                    End If
                                Case 14
                                    If totalProductPrice < totalPromoPrice Then
                                        ResetNPromotionPrice(clsVariable, CalculateProductInNPromotionType.AnyProductInGroup, promoData.PromotionPriceID, transID, transComID, dType, calDiscountFrom)
                                    Else
                                        CalculatePriceMoreThanNPricePromotion(clsVariable, CalculateProductInNPromotionType.AnyProductInGroup, promoData.PromotionPriceID, promoData.DiscountAmount, promoData.PercentDiscount, transID, transComID, dType, couponID, couponTypeID, couponDiscountNo, calculateOrder)
                                    End If
                                Case 15
                                    CalculateBonusProductPromotion(clsVariable, NPromotionType.EveryN, CalculateProductInNPromotionType.AnyProductInGroup, NPromotionBy.Price, promoData.PromotionPriceID, totalProductPrice, totalPromoPrice, transID, transComID, transSaleDate, saleMode, tableID, dType)
                                Case 16
                                    CalculateBonusProductPromotion(clsVariable, NPromotionType.MoreThanN, CalculateProductInNPromotionType.AnyProductInGroup, NPromotionBy.Price, promoData.PromotionPriceID, totalProductPrice, totalPromoPrice, transID, transComID, transSaleDate, saleMode, tableID, dType)
                            End Select
                    End Select
                End If
            Next
            ' The discount calculators only record their results per line, so the total is
            ' collected here after all groups are done.
            totalPromoDiscountPrice = 0D
            For i = 0 To arrayProductPromotionList.Count - 1
                promoData = CType(arrayProductPromotionList.Item(i), CalculatePromotionVersion5_Data)
                totalPromoDiscountPrice = totalPromoDiscountPrice + promoData.PromotionDiscountPrice
            Next
            Return totalPromoDiscountPrice
        End If
    End Function

    ''' <summary>
    ''' Sums Amount over the open status-1 lines of one product within one promotion and flags each
    ''' line counted. Because of the flag, a second call with the same keys in the same run returns
    ''' 0.
    ''' </summary>
    Private Function GetTotalProductAmountSameProduct(ByVal promoID As Integer, ByVal productID As Integer) As Decimal
        Dim i As Integer
        Dim orderAmount, totalAmount As Decimal
        Dim promoData As CalculatePromotionVersion5_Data

        totalAmount = 0
        For i = 0 To arrayProductPromotionList.Count - 1
            promoData = CType(arrayProductPromotionList.Item(i), CalculatePromotionVersion5_Data)
            If promoData.AlreadyProcess = False And promoData.ProductID = productID And promoData.PromotionPriceID = promoID And promoData.OrderStatus = 1 Then
                orderAmount = promoData.Amount
                totalAmount = totalAmount + orderAmount
                promoData.AlreadyProcess = True
            End If
        Next
        Return totalAmount
    End Function

    ''' <summary>
    ''' Works like GetTotalProductAmountSameProduct but sums CalculatePrice. For example, two open
    ''' lines priced 120 and 80 give 200, and both become flagged.
    ''' </summary>
    Private Function GetTotalProductPriceSameProduct(ByVal promoID As Integer, ByVal productID As Integer) As Decimal
        Dim i As Integer
        Dim calculatePrice, totalPrice As Decimal
        Dim promoData As CalculatePromotionVersion5_Data
        totalPrice = 0
        For i = 0 To arrayProductPromotionList.Count - 1
            promoData = CType(arrayProductPromotionList.Item(i), CalculatePromotionVersion5_Data)
            If promoData.AlreadyProcess = False And promoData.ProductID = productID And promoData.PromotionPriceID = promoID And promoData.OrderStatus = 1 Then
                calculatePrice = promoData.CalculatePrice
                totalPrice = totalPrice + calculatePrice
                promoData.AlreadyProcess = True
            End If
        Next
        Return totalPrice
    End Function

    ''' <summary>
    ''' Sums Amount over every open status-1 line of the promotion, regardless of product, and flags
    ''' each one. Lines already flagged by a same-product total are left out.
    ''' </summary>
    Private Function GetTotalProductAmountInGroupProduct(ByVal promoID As Integer) As Decimal
        Dim i As Integer
        Dim orderAmount, totalAmount As Decimal
        Dim promoData As CalculatePromotionVersion5_Data
        totalAmount = 0
        For i = 0 To arrayProductPromotionList.Count - 1
            promoData = CType(arrayProductPromotionList.Item(i), CalculatePromotionVersion5_Data)
            If promoData.AlreadyProcess = False And promoData.PromotionPriceID = promoID And promoData.OrderStatus = 1 Then
                orderAmount = promoData.Amount
                totalAmount = totalAmount + orderAmount
                promoData.AlreadyProcess = True
            End If
        Next
        Return totalAmount
    End Function

    ''' <summary>
    ''' Group counterpart of GetTotalProductPriceSameProduct, summing CalculatePrice over all
    ''' products of the promotion and flagging each line counted.
    ''' </summary>
    Private Function GetTotalProductPriceInGroupProduct(ByVal promoID As Integer) As Decimal
        Dim i As Integer
        Dim calculatePrice, totalPrice As Decimal
        Dim promoData As CalculatePromotionVersion5_Data
        totalPrice = 0
        For i = 0 To arrayProductPromotionList.Count - 1
            promoData = CType(arrayProductPromotionList.Item(i), CalculatePromotionVersion5_Data)
            If promoData.AlreadyProcess = False And promoData.PromotionPriceID = promoID And promoData.OrderStatus = 1 Then
                calculatePrice = promoData.CalculatePrice
                totalPrice = totalPrice + calculatePrice
                promoData.AlreadyProcess = True
            End If
        Next
        Return totalPrice
    End Function

    ''' <summary>
    ''' Builds a comma-separated list of ProductID values for the promotion's status-1 lines, for
    ''' example 3, 8, 8. AlreadyProcess is ignored and repeated products are kept.
    ''' </summary>
    Private Function GetProductIDInGroupProduct(ByVal promoID As Integer) As String
        Dim text As String
        Dim i As Integer
        Dim promoData As CalculatePromotionVersion5_Data

        text = ""
        For i = 0 To arrayProductPromotionList.Count - 1
            promoData = CType(arrayProductPromotionList.Item(i), CalculatePromotionVersion5_Data)
            If promoData.PromotionPriceID = promoID And promoData.OrderStatus = 1 Then
                text = text + CStr(promoData.ProductID) + ", "
            End If
        Next
        If text <> "" Then
            ' Mid cuts off the trailing comma and space; a list with no matches stays empty.
            Return Mid(text, 1, Len(text) - 2)
        Else
            Return text
        End If
    End Function

    ''' <summary>
    ''' Applies a price discount to every line matching linkID once the threshold is met. A fixed
    ''' DiscountAmount forms one pool that is spread over the lines in list order, each line taking
    ''' up to its CalculatePrice. Otherwise PercentDiscount is taken from each line. Example with a
    ''' pool of 100 and three lines priced 60: the discounts are 60, 40 and 0.
    ''' </summary>
    Private Sub CalculatePriceMoreThanNPiecePromotion(ByVal clsVariable As ClassGlobalVariable, ByVal promoType As CalculateProductInNPromotionType, ByVal linkID As Integer, ByVal discountAmount As Decimal, _
                                                      ByVal percentDiscount As Decimal, ByVal transID As Integer, ByVal comID As Integer, ByVal dType As DiscountType, _
                                                      ByVal couponID As Integer, ByVal couponTypeID As Integer, ByVal couponDiscountNo As Integer, ByVal calculateOrder As Integer)
        Dim totalPrice As Decimal
        Dim i As Integer
        Dim orderPrice, discountPrice, discountBaht As Decimal
        Dim promoData As CalculatePromotionVersion5_Data

        ' totalPrice is the remaining fixed-discount pool. It stays 0 for percent rules.
        If discountAmount <> 0 Then
            totalPrice = discountAmount
        End If

        For i = 0 To arrayProductPromotionList.Count - 1
            promoData = CType(arrayProductPromotionList.Item(i), CalculatePromotionVersion5_Data)

            ' Matching uses linkID alone, with no OrderStatus or AlreadyProcess test.
            Select Case promoType
                Case CalculateProductInNPromotionType.SameProduct
                    If promoData.ProductID = linkID Then
                        If discountAmount <> 0 Then
                            If totalPrice = 0 Then
                                discountBaht = 0
                            Else
                                discountBaht = promoData.CalculatePrice
                                ' A line takes its whole price from the pool, or only what is left
                                ' when the pool is smaller.
                                If totalPrice <= discountBaht Then
                                    discountBaht = totalPrice
                                    totalPrice = 0
                                Else
                                    totalPrice = totalPrice - discountBaht
                                End If
                            End If
                        ElseIf percentDiscount <> 0 Then
                            ' Percent example: CalculatePrice 80 at 15 percent gives 12.
                            discountBaht = (promoData.CalculatePrice * percentDiscount) / 100
                        End If

                        orderPrice = promoData.CalculatePrice - discountBaht
                        ' Minimum price clamp: the price is set to the rounded MinimumPrice, the
                        ' discount shrinks to match, and the unused part returns to the pool.
                        ' Example: price 60, discount 60 and minimum 10 give a price of 10, the
                        ' pool gains 60 - 60 + 10 = 10, and the discount becomes 50.
                        If orderPrice <= promoData.MinimumPrice Then
                            orderPrice = RoundingPrice(promoData.MinimumPrice, clsUtilData.POSEachDiscountRoundType, RoundTo.NotRound, clsUtilData.POSNoDigitForRoundingDecimal)
                            If discountAmount <> 0 Then
                                totalPrice = totalPrice + (discountBaht - promoData.CalculatePrice + orderPrice)
                            End If
                            discountBaht = promoData.CalculatePrice - orderPrice
                        End If

                        ' The discount is rounded after the clamp, while orderPrice was derived
                        ' from the unrounded figure.
                        discountBaht = RoundingPrice(discountBaht, clsUtilData.POSEachDiscountRoundType, RoundTo.NotRound, clsUtilData.POSNoDigitForRoundingDecimal)

                        ' Each discount kind writes its own line update and its own promotion
                        ' detail record. The member and coupon updates also pass the line's
                        ' PercentDiscount along with the computed amount.
                        Select Case dType
                            Case DiscountType.DiscountNPromotion
                                UpdatePriceNPromotionDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, discountBaht, orderPrice, transID, comID, promoData.OrderID, promoData.PromoAllowOtherDiscount)
                                InsertNPriceDiscountInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, promoData.OrderID, promoData.PromotionPriceID, discountBaht, orderPrice)
                            Case DiscountType.SetMember
                                UpdateMemberDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, promoData.OrderID, transID, comID, promoData.PercentDiscount, 0, discountBaht, orderPrice)
                                InsertMemberDiscountInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, promoData.OrderID, linkID, calculateOrder, promoData.PromotionPriceID, discountBaht, orderPrice)
                            Case DiscountType.SetStaff
                                UpdateStaffDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, promoData.OrderID, transID, comID, discountBaht, orderPrice)
                                InsertStaffDiscountInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, promoData.OrderID, linkID, calculateOrder, promoData.PromotionPriceID, discountBaht, orderPrice)
                            Case DiscountType.Coupon
                                UpdateCouponDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, promoData.OrderID, transID, comID, promoData.PercentDiscount, 0, discountBaht, orderPrice)
                                InsertCouponInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, promoData.TransID, promoData.TransComID, promoData.OrderID, couponID, couponTypeID, CInt(EnumDiscountObject.OrderDetail), couponDiscountNo, calculateOrder, promoData.PromotionPriceID, discountBaht, orderPrice)
                        End Select

                        ' The discount is added rather than assigned, so a line reached by more
                        ' than one call in a run carries the sum.
                        promoData.PromotionDiscountPrice = promoData.PromotionDiscountPrice + discountBaht
                    End If

                ' Same steps as the SameProduct branch, keyed on PromotionPriceID, so every
                ' product of the promotion draws on one shared pool.
                Case CalculateProductInNPromotionType.AnyProductInGroup
                    If promoData.PromotionPriceID = linkID Then
                        If discountAmount <> 0 Then
                            If totalPrice = 0 Then
                                discountBaht = 0
                            Else
                                discountBaht = promoData.CalculatePrice
                                If totalPrice <= discountBaht Then
                                    discountBaht = totalPrice
                                    totalPrice = 0
                                Else
                                    totalPrice = totalPrice - discountBaht
                                End If
                            End If
                        ElseIf percentDiscount <> 0 Then
                            discountBaht = (promoData.CalculatePrice * percentDiscount) / 100
                        End If

                        orderPrice = promoData.CalculatePrice - discountBaht
                        If orderPrice <= promoData.MinimumPrice Then
                            orderPrice = RoundingPrice(promoData.MinimumPrice, clsUtilData.POSEachDiscountRoundType, RoundTo.NotRound, clsUtilData.POSNoDigitForRoundingDecimal)
                            If discountAmount <> 0 Then
                                totalPrice = totalPrice + (discountBaht - promoData.CalculatePrice + orderPrice)
                            End If
                            discountBaht = promoData.CalculatePrice - orderPrice
                        End If

                        discountBaht = RoundingPrice(discountBaht, clsUtilData.POSEachDiscountRoundType, RoundTo.NotRound, clsUtilData.POSNoDigitForRoundingDecimal)

                        Select Case dType
                            Case DiscountType.DiscountNPromotion
                                UpdatePriceNPromotionDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, discountBaht, orderPrice, transID, comID, promoData.OrderID, promoData.PromoAllowOtherDiscount)
                                InsertNPriceDiscountInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, promoData.OrderID, promoData.PromotionPriceID, discountBaht, orderPrice)
                            Case DiscountType.SetMember
                                UpdateMemberDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, promoData.OrderID, transID, comID, promoData.PercentDiscount, 0, discountBaht, orderPrice)
                                InsertMemberDiscountInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, promoData.OrderID, linkID, calculateOrder, promoData.PromotionPriceID, discountBaht, orderPrice)
                            Case DiscountType.SetStaff
                                UpdateStaffDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, promoData.OrderID, transID, comID, discountBaht, orderPrice)
                                InsertStaffDiscountInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, promoData.OrderID, linkID, calculateOrder, promoData.PromotionPriceID, discountBaht, orderPrice)
                            Case DiscountType.Coupon
                                UpdateCouponDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, promoData.OrderID, transID, comID, promoData.PercentDiscount, 0, discountBaht, orderPrice)
                                InsertCouponInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, promoData.TransID, promoData.TransComID, promoData.OrderID, couponID, couponTypeID, CInt(EnumDiscountObject.OrderDetail), couponDiscountNo, calculateOrder, promoData.PromotionPriceID, discountBaht, orderPrice)
                        End Select

                        promoData.PromotionDiscountPrice = promoData.PromotionDiscountPrice + discountBaht
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Discounts only whole multiples of N pieces. totalPrice holds the piece count to discount and
    ''' is consumed across matching lines in list order, each line getting a share productAmount of
    ''' its quantity. Example: 7 pieces with N = 3 leaves 6 to discount; lines of 4 and 3 pieces get
    ''' shares 1 and 2/3, and the loop stops once the count runs out.
    ''' </summary>
    Private Sub CalculatePriceEveryNPiecePromotion(ByVal clsVariable As ClassGlobalVariable, ByVal promoType As CalculateProductInNPromotionType, ByVal linkID As Integer, ByVal totalAmount As Decimal, _
                                                   ByVal promoAmount As Decimal, ByVal discountAmount As Decimal, ByVal percentDiscount As Decimal, ByVal transID As Integer, ByVal comID As Integer, _
                                                   ByVal dType As DiscountType, ByVal couponID As Integer, ByVal couponTypeID As Integer, ByVal couponDiscountNo As Integer, ByVal calculateOrder As Integer)
        Dim discountBaht, totalPrice As Decimal
        Dim promoData As CalculatePromotionVersion5_Data
        Dim i As Integer
        Dim productAmount, orderPrice, orderDiscountPrice, discountPrice As Decimal
        Dim setProductPriceText As String
        Dim productSetTable As DataTable

        ' Mod keeps the largest multiple of N not above the total: 7 - (7 Mod 3) = 6.
        totalPrice = totalAmount - (totalAmount Mod promoAmount)
        If discountAmount <> 0 Then
            ' The fixed pool is one DiscountAmount per completed multiple; for example, 50 * (7 \
            ' 3) gives 100.
            discountBaht = discountAmount * (totalAmount \ promoAmount)
        End If

        For i = 0 To arrayProductPromotionList.Count - 1
            promoData = CType(arrayProductPromotionList.Item(i), CalculatePromotionVersion5_Data)
            ' Once the count is used up the sub returns, so later lines get no update and no
            ' detail record in this call.
            If totalPrice <= 0 Then
                Exit Sub
            End If
            Select Case promoType
                Case CalculateProductInNPromotionType.SameProduct
                    If promoData.ProductID = linkID Then
                        ' A line with more pieces than remain to be discounted takes only part of
                        ' its quantity; for example, 2 remaining on a 3-piece line gives a share
                        ' of 2/3.
                        If totalPrice > promoData.Amount Then
                            productAmount = 1
                            totalPrice = totalPrice - promoData.Amount
                        Else
                            productAmount = totalPrice / promoData.Amount
                            totalPrice = 0
                        End If

                        If discountAmount <> 0 Then
                            If discountBaht = 0 Then
                                orderDiscountPrice = 0
                            Else
                                ' The fixed pool is capped by the discounted share of the line's
                                ' price; for example, share 1 of a line priced 120 caps it at 120.
                                orderDiscountPrice = CDec(promoData.CalculatePrice * productAmount)
                                If discountBaht <= orderDiscountPrice Then
                                    orderDiscountPrice = discountBaht
                                    discountBaht = 0
                                Else
                                    discountBaht = discountBaht - orderDiscountPrice
                                End If
                            End If
                        ElseIf percentDiscount <> 0 Then
                            ' Percent example: price 90, share 2/3 and 10 percent give 6.
                            orderDiscountPrice = ((promoData.CalculatePrice * productAmount) * percentDiscount) / 100
                        End If

                        ' The discount is rounded before the clamp check and again after it, since
                        ' the clamp can change the amount.
                        orderDiscountPrice = RoundingPrice(orderDiscountPrice, clsUtilData.POSEachDiscountRoundType, RoundTo.NotRound, clsUtilData.POSNoDigitForRoundingDecimal)

                        orderPrice = promoData.CalculatePrice - orderDiscountPrice
                        ' Clamp example: price 120, discount 100 and minimum 40 give a price of 40
                        ' and a discount of 80, with 20 going back into the pool.
                        If orderPrice <= promoData.MinimumPrice Then
                            orderPrice = RoundingPrice(promoData.MinimumPrice, clsUtilData.POSEachDiscountRoundType, RoundTo.NotRound, clsUtilData.POSNoDigitForRoundingDecimal)
                            If discountAmount <> 0 Then
                                discountBaht = discountBaht + (orderDiscountPrice - promoData.CalculatePrice + orderPrice)
                            End If
                            orderDiscountPrice = promoData.CalculatePrice - orderPrice
                        End If

                        orderDiscountPrice = RoundingPrice(orderDiscountPrice, clsUtilData.POSEachDiscountRoundType, RoundTo.NotRound, clsUtilData.POSNoDigitForRoundingDecimal)

                        Select Case dType
                            Case DiscountType.DiscountNPromotion
                                UpdatePriceNPromotionDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, orderDiscountPrice, orderPrice, transID, comID, promoData.OrderID, promoData.PromoAllowOtherDiscount)
                                InsertNPriceDiscountInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, promoData.OrderID, promoData.PromotionPriceID, orderDiscountPrice, orderPrice)
                            Case DiscountType.SetMember
                                UpdateMemberDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, promoData.OrderID, transID, comID, promoData.PercentDiscount, 0, orderDiscountPrice, orderPrice)
                                InsertMemberDiscountInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, promoData.OrderID, linkID, calculateOrder, promoData.PromotionPriceID, orderDiscountPrice, orderPrice)
                            Case DiscountType.SetStaff
                                UpdateStaffDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, promoData.OrderID, transID, comID, orderDiscountPrice, orderPrice)
                                InsertStaffDiscountInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, promoData.OrderID, linkID, calculateOrder, promoData.PromotionPriceID, orderDiscountPrice, orderPrice)
                            Case DiscountType.Coupon
                                UpdateCouponDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, promoData.OrderID, transID, comID, promoData.PercentDiscount, 0, orderDiscountPrice, orderPrice)
                                InsertCouponInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, promoData.TransID, promoData.TransComID, promoData.OrderID, couponID, couponTypeID, CInt(EnumDiscountObject.OrderDetail), couponDiscountNo, calculateOrder, promoData.PromotionPriceID, orderDiscountPrice, orderPrice)
                        End Select

                        promoData.PromotionDiscountPrice = promoData.PromotionDiscountPrice + orderDiscountPrice
                    End If
                ' The group branch follows the same steps over all products of the promotion,
                ' except that the discount is rounded only after the clamp.
                Case CalculateProductInNPromotionType.AnyProductInGroup
                    If promoData.PromotionPriceID = linkID Then
                        If totalPrice > promoData.Amount Then
                            productAmount = 1
                            totalPrice = totalPrice - promoData.Amount
                        Else
                            productAmount = totalPrice / promoData.Amount
                            totalPrice = 0
                        End If

                        If discountAmount <> 0 Then
                            If discountBaht = 0 Then
                                orderDiscountPrice = 0
                            Else
                                orderDiscountPrice = CDec(promoData.CalculatePrice * productAmount)
                                If discountBaht <= orderDiscountPrice Then
                                    orderDiscountPrice = discountBaht
                                    discountBaht = 0
                                Else
                                    discountBaht = discountBaht - orderDiscountPrice
                                End If
                            End If
                        ElseIf percentDiscount <> 0 Then
                            orderDiscountPrice = ((promoData.CalculatePrice * productAmount) * percentDiscount) / 100
                        End If

                        orderPrice = promoData.CalculatePrice - orderDiscountPrice
                        If orderPrice <= promoData.MinimumPrice Then
                            orderPrice = RoundingPrice(promoData.MinimumPrice, clsUtilData.POSEachDiscountRoundType, RoundTo.NotRound, clsUtilData.POSNoDigitForRoundingDecimal)
                            If discountAmount <> 0 Then
                                discountBaht = discountBaht + (orderDiscountPrice - promoData.CalculatePrice + orderPrice)
                            End If
                            orderDiscountPrice = promoData.CalculatePrice - orderPrice
                        End If

                        orderDiscountPrice = RoundingPrice(orderDiscountPrice, clsUtilData.POSEachDiscountRoundType, RoundTo.NotRound, clsUtilData.POSNoDigitForRoundingDecimal)

                        Select Case dType
                            Case DiscountType.DiscountNPromotion
                                UpdatePriceNPromotionDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, orderDiscountPrice, orderPrice, transID, comID, promoData.OrderID, promoData.PromoAllowOtherDiscount)
                                InsertNPriceDiscountInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, promoData.OrderID, promoData.PromotionPriceID, orderDiscountPrice, orderPrice)
                            Case DiscountType.SetMember
                                UpdateMemberDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, promoData.OrderID, transID, comID, promoData.PercentDiscount, 0, orderDiscountPrice, orderPrice)
                                InsertMemberDiscountInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, promoData.OrderID, linkID, calculateOrder, promoData.PromotionPriceID, orderDiscountPrice, orderPrice)
                            Case DiscountType.SetStaff
                                UpdateStaffDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, promoData.OrderID, transID, comID, orderDiscountPrice, orderPrice)
                                InsertStaffDiscountInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, promoData.OrderID, linkID, calculateOrder, promoData.PromotionPriceID, orderDiscountPrice, orderPrice)
                            Case DiscountType.Coupon
                                UpdateCouponDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, promoData.OrderID, transID, comID, promoData.PercentDiscount, 0, orderDiscountPrice, orderPrice)
                                InsertCouponInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, promoData.TransID, promoData.TransComID, promoData.OrderID, couponID, couponTypeID, CInt(EnumDiscountObject.OrderDetail), couponDiscountNo, calculateOrder, promoData.PromotionPriceID, orderDiscountPrice, orderPrice)
                        End Select

                        promoData.PromotionDiscountPrice = promoData.PromotionDiscountPrice + orderDiscountPrice
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Adds or removes bonus lines for a promotion so that the order holds the number of bonus
    ''' pieces the purchased lines earn. The earned count is compared with NoOfBonusProductInOrder.
    ''' If nothing is earned, existing bonus lines are deleted. If the counts are equal, only the
    ''' discount flags are refreshed. If more is earned, the difference is added. If less is earned,
    ''' all bonus lines are deleted and the full earned count is added again.
    ''' </summary>
    Private Sub CalculateBonusProductPromotion(ByVal clsVariable As ClassGlobalVariable, ByVal nPromoType As NPromotionType, ByVal amountType As CalculateProductInNPromotionType, ByVal nPromoBy As NPromotionBy, ByVal promoID As Integer, ByVal currentProductAmount As Decimal, _
                                               ByVal promoProductAmount As Decimal, ByVal transID As Integer, ByVal comID As Integer, ByVal transSaleDate As Date, ByVal saleMode As Integer, ByVal tableID As Integer, ByVal dType As DiscountType)
        Dim bonusAmount, eachProductTotalAmount As Decimal
        Dim bonusProductTable As DataTable
        Dim promoProductID As Integer
        Dim bonusProductAmount As Integer
        Dim i, j As Integer
        Dim promoData As CalculatePromotionVersion5_Data

        bonusAmount = 0
        eachProductTotalAmount = 0D

        ' Counted before any deletion. Bonus lines flagged by DeleteBonusProductInOrderDetail drop
        ' out of later counts in the same run.
        Dim NoOfBonusProductInOrder As Decimal = NoOfBonusProductInOrderDetail(promoID)
        ' For a group promotion below the threshold no bonus is due. Existing bonus lines are
        ' removed after telling the user, and nothing is added. Same-product promotions are
        ' checked per product below.
        If amountType = CalculateProductInNPromotionType.AnyProductInGroup And currentProductAmount < promoProductAmount Then
            If NoOfBonusProductInOrder <> 0 Then
                'ถ้าสินค้าใน detail ไม่ได้ถึง จำนวน ลดจำนวนสินค้าลง
                MessageDialog(GetLanguageText(10, 37, "เนื่องจากมีการเปลี่ยนแปลงจำนวนสินค้าออกจากรายการทำให้จำนวนสินค้าโปรโมชั่นในออเดอร์มากกว่าจำนวนที่สามารถเพิ่มได้จริง") + vbLf + GetLanguageText(10, 38, "ดังนั้นโปรแกรมจะให้ใส่สินค้าโปรโมชั่นใหม่อีกครั้ง "), GetLanguageText(10, 39, "เปลี่ยนแปลงจำนวนสินค้าโปรโมชั่น"), MessageBoxIcon.Information)
                DeleteBonusProductInOrderDetail(clsVariable, promoID, transID, comID, transSaleDate)
            End If
            Exit Sub
        End If

        ' Bonus configuration for the promotion and the shop. Only the BonusProductAmount of the
        ' first row is used.
        bonusProductTable = GetBonusProductAddAmountDetail(clsVariable.POSDBUtil, clsVariable.POSConn, promoID, FrontUtil.clsUtilData.POSShopID)

        If bonusProductTable.Rows.Count = 0 Then
            'ไม่มีการกำหนดสินค้าโปรโมชั่น
            MessageDialog(GetLanguageText(10, 40, "ไม่มีการกำหนดสินค้าโปรโมชั่น โปรแกรมจะทำการข้ามการข้ามสินค้าโปรโมชั่น"), GetLanguageText(10, 41, "ไม่มีการกำหนดสินค้าโปรโมชั่น"), MessageBoxIcon.Information)
            ' With no bonus configured, the promotion kind clears the promotion link on the order
            ' lines, while member, staff and coupon runs only show the dialog.
            If dType = DiscountType.DiscountNPromotion Then
                ResetNPromoPriceIDInOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, promoID, transID, comID)
            End If
            Exit Sub
        Else
            bonusProductAmount = CInt(bonusProductTable.Rows(0).Item("BonusProductAmount"))
            'คำนวณจำนวณสินค้าโปรโมชั่นที่สามารถเพิ่มได้
            If amountType = CalculateProductInNPromotionType.AnyProductInGroup Then
                ' Group example: 10 pieces, N = 4 and bonus 2 give (10 \ 4) * 2 = 4 for EveryN and
                ' 2 for MoreThanN.
                If currentProductAmount >= promoProductAmount Then
                    If nPromoType = NPromotionType.MoreThanN Then
                        bonusAmount = CDec(bonusProductAmount)
                    ElseIf nPromoType = NPromotionType.EveryN Then
                        bonusAmount = CDec((currentProductAmount \ promoProductAmount) * bonusProductAmount)
                    End If
                End If
            ElseIf amountType = CalculateProductInNPromotionType.SameProduct Then
                ' For the same-product scope, the earned bonus is summed per product. Totals build
                ' up over runs of consecutive entries with the same ProductID, so the row order
                ' from the loader decides the grouping. A total is settled when the product
                ' changes, and once more after the loop for the last run.
                For j = 0 To arrayProductPromotionList.Count - 1
                    promoData = CType(arrayProductPromotionList.Item(j), CalculatePromotionVersion5_Data)
                    If promoData.PromotionPriceID = promoID Then
                        ' promoProductID starts at 0, so the first matching entry opens the first
                        ' run. The settle step adds nothing then unless the threshold is 0 or
                        ' less.
                        If promoProductID <> promoData.ProductID Then
                            'ถ้าเปลี่ยน Product แล้ว
                            If eachProductTotalAmount >= promoProductAmount Then
                                'ถ้าสินค้าถึงจำนวนที่กำหนด
                                If nPromoType = NPromotionType.MoreThanN Then
                                    ' Example: product A with 7 pieces and product B with 2
                                    ' pieces, N = 3 and bonus 1. EveryN earns 2 for A and none for
                                    ' B; MoreThanN earns 1 for A.
                                    bonusAmount = bonusAmount + CDec(bonusProductAmount)
                                ElseIf nPromoType = NPromotionType.EveryN Then
                                    bonusAmount = bonusAmount + CDec((eachProductTotalAmount \ promoProductAmount) * bonusProductAmount)
                                End If
                            End If
                            promoProductID = promoData.ProductID
                            eachProductTotalAmount = 0D
                        End If
                        If promoData.ProductID = promoProductID Then
                            'ถ้ามีจำนวนเท่าเดิม ให้บวก ต่อยอดจำนวนสินค้าหรือราคาสินค้าไป
                            Select Case promoData.OrderStatus
                                ' Existing bonus lines are not counted toward the threshold.
                                Case 5, 7, 8
                                Case Else
                                    If nPromoBy = NPromotionBy.Piece Then
                                        eachProductTotalAmount = eachProductTotalAmount + promoData.Amount
                                    ElseIf nPromoBy = NPromotionBy.Price Then
                                        eachProductTotalAmount = eachProductTotalAmount + promoData.CalculatePrice
                                    End If
                                    ' Flags every counted line, including lines with statuses
                                    ' other than 1, which the caller's totals skip.
                                    promoData.AlreadyProcess = True
                            End Select
                        End If
                    End If
                Next
                'ต้องมีการคำนวณสินค้าสุดท้าย เพราะว่า ถ้าเผื่อว่าเป็น สินค้าสุดท้าย โปรแกรมจะไม่เข้าไปทำการคำนวณนะ
                If eachProductTotalAmount >= promoProductAmount Then
                    'ถ้าสินค้าถึงจำนวนที่กำหนด
                    If nPromoType = NPromotionType.MoreThanN Then
                        bonusAmount = bonusAmount + CDec(bonusProductAmount)
                    ElseIf nPromoType = NPromotionType.EveryN Then
                        bonusAmount = bonusAmount + CDec((eachProductTotalAmount \ promoProductAmount) * bonusProductAmount)
                    End If
                End If
            End If

            ' Reconciles the earned count with the bonus pieces already on the order.
            If bonusAmount = 0 Then
                If NoOfBonusProductInOrder > 0 Then
                    'ถ้าสินค้าใน detail ไม่ได้ถึง จำนวน ลดจำนวนสินค้าลง
                    MessageDialog(GetLanguageText(10, 42, "เนื่องจากมีการเปลี่ยนแปลงจำนวนสินค้าหรือลบสินค้าออกจากออเดอร์ ทำให้ต้องลบสินค้าโปรโมชั่นออกจากออเดอร์"), GetLanguageText(10, 39, "เปลี่ยนแปลงจำนวนสินค้าโปรโมชั่น"), MessageBoxIcon.Information)
                    DeleteBonusProductInOrderDetail(clsVariable, promoID, transID, comID, transSaleDate)
                End If
                Exit Sub
            ElseIf bonusAmount = NoOfBonusProductInOrder Then
                If dType = DiscountType.DiscountNPromotion Then
                    SetDiscountAllowNPromotion(clsVariable, amountType, nPromoBy, promoID, promoProductAmount, transID, comID)
                End If
                Return
            ElseIf bonusAmount > NoOfBonusProductInOrder Then
                ' Only the missing pieces are added; for example, 3 earned with 1 already present
                ' adds 2.
                bonusAmount = bonusAmount - NoOfBonusProductInOrder
            ElseIf bonusAmount < NoOfBonusProductInOrder Then
                'ถ้าสินค้าใน detail ไม่ได้ถึง จำนวน ลดจำนวนสินค้าลง
                MessageDialog(GetLanguageText(10, 37, "เนื่องจากมีการเปลี่ยนแปลงจำนวนสินค้าออกจากออเดอร์ ทำให้จำนวนสินค้าโปรโมชั่นในออเดอร์มากกว่าจำนวนที่สามารถเพิ่มได้จริง") + vbLf + GetLanguageText(10, 38, "ดังนั้นโปรแกรมจะให้ใส่สินค้าโปรโมชั่นใหม่อีกครั้ง "), GetLanguageText(10, 39, "เปลี่ยนแปลงจำนวนสินค้าโปรโมชั่น"), MessageBoxIcon.Information)
                ' Falls through to the add below with bonusAmount unchanged, so the full due count
                ' is written after the delete. A failed delete returns False, so nothing is added then.
                If Not DeleteBonusProductInOrderDetail(clsVariable, promoID, transID, comID, transSaleDate) Then Exit Sub
            End If

            'Write bonus product to Order
            AddBonusProductIntoDatabase(clsVariable, bonusAmount, transID, comID, transSaleDate, saleMode, promoID, dType, "", tableID, True)
            ' After the add, the promotion kind marks the qualifying lines with their
            ' discount-allow setting.
            If dType = DiscountType.DiscountNPromotion Then
                SetDiscountAllowNPromotion(clsVariable, amountType, nPromoBy, promoID, promoProductAmount, transID, comID)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Removes every bonus line (status 5, 7 or 8) of a promotion in one serializable transaction
    ''' on POSConn and returns True on commit. Product-set lines (OrderProductSetType 1) and package
    ''' lines (type 4) get their extra cleanup first. Then all bonus lines go through the
    ''' kitchen-process delete that matches the checker setting, followed by the order-detail
    ''' delete. Entries are flagged so NoOfBonusProductInOrderDetail stops counting them.
    ''' </summary>
    Private Function DeleteBonusProductInOrderDetail(ByVal clsVariable As ClassGlobalVariable, ByVal promoID As Integer, ByVal transID As Integer, ByVal comID As Integer, ByVal transSaleDate As Date) As Boolean
        Dim promoData As CalculatePromotionVersion5_Data
        Dim i As Integer
        Dim orderToDelete As String
        Dim sqlTrans As MySql.Data.MySqlClient.MySqlTransaction
        Dim eventID As Integer
        Dim productsetOrderIDArr(), packageOrderIDArr() As Integer
        Dim strDate As String

        orderToDelete = ""

        ' Empty arrays, so Length starts at 0 and ReDim Preserve can grow them one slot at a time.
        ReDim productsetOrderIDArr(-1)
        ReDim packageOrderIDArr(-1)

        For i = 0 To arrayProductPromotionList.Count - 1
            promoData = CType(arrayProductPromotionList.Item(i), CalculatePromotionVersion5_Data)
            If promoData.PromotionPriceID = promoID Then
                Select Case promoData.OrderStatus
                    Case 5, 7, 8
                    Case Else
                        Continue For
                End Select
                ' Builds an ID list such as 12, 15 with a trailing separator, which is trimmed and
                ' wrapped in parentheses before use.
                orderToDelete = orderToDelete + CStr(promoData.OrderID) + ", "
                promoData.AlreadyProcess = True
                Select Case promoData.OrderProductSetType
                    Case 1
                        ' Grows the array by one and stores the ID in the new last slot.
                        ReDim Preserve productsetOrderIDArr(productsetOrderIDArr.Length)
                        productsetOrderIDArr(productsetOrderIDArr.Length - 1) = promoData.OrderID
                    Case 4
                        ReDim Preserve packageOrderIDArr(packageOrderIDArr.Length)
                        packageOrderIDArr(packageOrderIDArr.Length - 1) = promoData.OrderID
                End Select
            End If
        Next

        ' The event code passed to the kitchen-process delete depends on this shop setting.
        If clsUtilData.POSShopProperty("VoidBillProduceProductOption") = 2 Then
            eventID = 98 'Reason From Remove
        Else
            eventID = 99
        End If

        ' Timestamp taken from the server clock, so all deletes in the transaction share one time.
        strDate = FormatDateTimeForMySQL(GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))

        ' Every delete below receives sqlTrans, so the set, package, process and detail deletes
        ' commit together or not at all.
        sqlTrans = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
        Try
            '2. Order Process (Kitchen)
            '2.1 Delete Detail
            If productsetOrderIDArr.Length > 0 Then
                DeleteProductInProductSet(clsVariable.POSDBUtil, clsVariable.POSConn, sqlTrans, productsetOrderIDArr, transID, comID, transSaleDate, clsUtilData.POSShopProperty("OrderSpaStaffByQueue"), clsUtilData.noRangeInHour, clsUtilData.noMinuteInRange, CInt(FrontUtil.clsUtilData.POSShopProperty("HasCheckerSystem")), FrontUtil.clsUtilData.POSShopID, FrontUtil.clsUtilData.POSStaffData.iStaffID, strDate)
            End If
            If packageOrderIDArr.Length > 0 Then
                For i = 0 To packageOrderIDArr.Length - 1
                    DeletePackageDetail(clsVariable.POSDBUtil, clsVariable.POSConn, sqlTrans, transID, comID, packageOrderIDArr(i), transSaleDate, clsUtilData.POSShopProperty("OrderSpaStaffByQueue"), clsUtilData.noRangeInHour, clsUtilData.noMinuteInRange, FrontUtil.clsUtilData.POSStaffData.iStaffID, strDate)
                Next
            End If
            ' With no bonus lines, nothing is deleted, and the empty transaction still commits and
            ' returns True.
            If orderToDelete <> "" Then
                ' Example: the list 12, 15 followed by its trailing separator becomes (12, 15),
                ' which the delete helpers receive.
                orderToDelete = "(" + Mid(orderToDelete, 1, Len(orderToDelete) - 2) + ")"
                'เอาคำสั่ง Delete ไปวางใน Function แทน
                Select Case clsUtilData.POSShopProperty("HasCheckerSystem")
                    Case 1, 2
                        POSDBSQLFront.POSOrderMySQL.DeleteGroupOfOrderProcessDetail(clsVariable.POSDBUtil, clsVariable.POSConn, sqlTrans, FrontUtil.clsUtilData.POSShopID, orderToDelete, transID, comID, eventID, FrontUtil.clsUtilData.POSStaffData.iStaffID, strDate)
                    Case 3
                        POSOrderProcessSQL.POSOrderProcessSQL.KDS_DeleteKDSOrderProcessDetail(clsVariable.POSDBUtil, clsVariable.POSConn, sqlTrans, transID, comID, orderToDelete, False, eventID, FrontUtil.clsUtilData.POSStaffData.iStaffID, strDate)
                End Select
                ' Detail rows are removed after their kitchen-process rows, within the same
                ' transaction.
                POSDBSQLFront.POSOrderMySQL.DeleteOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, sqlTrans, orderToDelete, transID, comID)
            End If
            ' Commits only after every delete has returned without an exception.
            sqlTrans.Commit()
            Return True
        Catch ex As Exception
            ' Any exception rolls back the whole delete and the function returns False.
            sqlTrans.Rollback()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Calls UpdateDiscountAllowForNPromotion for the status-1 lines that qualify. The group scope
    ''' updates every status-1 line of the promotion. The same-product scope totals pieces or prices
    ''' over runs of consecutive entries with the same ProductID; for each run that reaches
    ''' promoProductAmount, it updates the promotion's status-1 lines of that product.
    ''' </summary>
    Private Sub SetDiscountAllowNPromotion(ByVal clsVariable As ClassGlobalVariable, ByVal amountType As CalculateProductInNPromotionType, ByVal NPromoBy As NPromotionBy, ByVal promoID As Integer, ByVal promoProductAmount As Decimal, ByVal transID As Integer, ByVal comID As Integer)
        Dim eachProductTotalAmount As Decimal
        Dim promoProductID As Integer
        Dim promoData1, promoData As CalculatePromotionVersion5_Data
        Dim i, j As Integer

        If amountType = CalculateProductInNPromotionType.AnyProductInGroup Then
            For j = 0 To arrayProductPromotionList.Count - 1
                promoData = CType(arrayProductPromotionList.Item(j), CalculatePromotionVersion5_Data)
                If promoID = promoData.PromotionPriceID Then
                    If promoData.OrderStatus = 1 Then
                        UpdateDiscountAllowForNPromotion(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, promoData.OrderID, promoData.PromoAllowOtherDiscount)
                    End If
                End If
            Next
        ElseIf amountType = CalculateProductInNPromotionType.SameProduct Then
            For j = 0 To arrayProductPromotionList.Count - 1
                promoData = CType(arrayProductPromotionList.Item(j), CalculatePromotionVersion5_Data)
                ' The run totals here cover every entry in the list, not only those of promoID;
                ' only the updates are filtered by promoID.
                If promoProductID <> promoData.ProductID Then
                    'ถ้าเปลี่ยน Product แล้ว
                    If eachProductTotalAmount >= promoProductAmount Then
                        ' Inner scan over the whole list, so all lines of the finished product are
                        ' reached wherever they sit.
                        For i = 0 To CInt(arrayProductPromotionList.Count - 1)
                            promoData1 = CType(arrayProductPromotionList.Item(i), CalculatePromotionVersion5_Data)
                            If (promoID = promoData1.PromotionPriceID) And (promoProductID = promoData1.ProductID) Then
                                If promoData1.OrderStatus = 1 Then
                                    UpdateDiscountAllowForNPromotion(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, promoData1.OrderID, promoData1.PromoAllowOtherDiscount)
                                End If
                            End If
                        Next
                    End If
                    promoProductID = promoData.ProductID
                    eachProductTotalAmount = 0
                End If
                ' Status 5 entries are left out of the run total.
                If (promoData.ProductID = promoProductID) And (promoData.OrderStatus <> 5) Then
                    'ถ้ามีจำนวนเท่าเดิม ให้บวก ต่อยอดจำนวนสินค้าหรือราคาสินค้าไป
                    If NPromoBy = NPromotionBy.Piece Then
                        eachProductTotalAmount = eachProductTotalAmount + promoData.Amount
                    ElseIf NPromoBy = NPromotionBy.Price Then
                        eachProductTotalAmount = eachProductTotalAmount + promoData.CalculatePrice
                    End If
                End If
            Next
            'ต้อง Copy for เพื่อ Set ค่า สำหรับ Product ตัวสุดท้ายของข้อมูล
            If eachProductTotalAmount >= promoProductAmount Then
                ' Settles the last run, which the loop never closes because no later product
                ' change follows it.
                For i = 0 To CInt(arrayProductPromotionList.Count - 1)
                    promoData1 = CType(arrayProductPromotionList.Item(i), CalculatePromotionVersion5_Data)
                    If (promoID = promoData1.PromotionPriceID) And (promoProductID = promoData1.ProductID) Then
                        If promoData1.OrderStatus = 1 Then
                            UpdateDiscountAllowForNPromotion(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, promoData1.OrderID, promoData1.PromoAllowOtherDiscount)
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Price-threshold counterpart of CalculatePriceMoreThanNPiecePromotion, with the same
    ''' arithmetic. Once the price threshold is met, a fixed pool is spread over every matching line
    ''' in list order, or a percent is taken from each line. The result is then clamped at
    ''' MinimumPrice and recorded for the discount kind.
    ''' </summary>
    Private Sub CalculatePriceMoreThanNPricePromotion(ByVal clsVariable As ClassGlobalVariable, ByVal promoType1 As CalculateProductInNPromotionType, ByVal linkID As Integer, ByVal discountAmount As Decimal, _
                           ByVal percentDiscount As Decimal, ByVal transID As Integer, ByVal comID As Integer, ByVal dType As DiscountType, _
                           ByVal couponID As Integer, ByVal couponTypeID As Integer, ByVal couponDiscountNo As Integer, ByVal calculateOrder As Integer)
        Dim totalPrice As Decimal
        Dim i As Integer
        Dim orderPrice, discountPrice, discountBaht As Decimal
        Dim promoData As CalculatePromotionVersion5_Data

        ' Example: a pool of 100 over two lines priced 70 gives discounts of 70 and then 30.
        If discountAmount <> 0 Then
            totalPrice = discountAmount
        End If

        For i = 0 To arrayProductPromotionList.Count - 1
            promoData = CType(arrayProductPromotionList.Item(i), CalculatePromotionVersion5_Data)

            Select Case promoType1
                Case CalculateProductInNPromotionType.SameProduct
                    If promoData.ProductID = linkID Then
                        If discountAmount <> 0 Then
                            If totalPrice = 0 Then
                                discountBaht = 0
                            Else
                                discountBaht = promoData.CalculatePrice
                                If totalPrice <= discountBaht Then
                                    discountBaht = totalPrice
                                    totalPrice = 0
                                Else
                                    totalPrice = totalPrice - discountBaht
                                End If
                            End If
                        ElseIf percentDiscount <> 0 Then
                            discountBaht = (promoData.CalculatePrice * percentDiscount) / 100
                        End If

                        orderPrice = promoData.CalculatePrice - discountBaht
                        ' A clamp here returns the shortfall to the pool, as in the piece version.
                        If orderPrice <= promoData.MinimumPrice Then
                            orderPrice = RoundingPrice(promoData.MinimumPrice, clsUtilData.POSEachDiscountRoundType, RoundTo.NotRound, clsUtilData.POSNoDigitForRoundingDecimal)
                            If discountAmount <> 0 Then
                                totalPrice = totalPrice + (discountBaht - promoData.CalculatePrice + orderPrice)
                            End If
                            discountBaht = promoData.CalculatePrice - orderPrice
                        End If

                        discountBaht = RoundingPrice(discountBaht, clsUtilData.POSEachDiscountRoundType, RoundTo.NotRound, clsUtilData.POSNoDigitForRoundingDecimal)

                        Select Case dType
                            Case DiscountType.DiscountNPromotion
                                UpdatePriceNPromotionDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, discountBaht, orderPrice, transID, comID, promoData.OrderID, promoData.PromoAllowOtherDiscount)
                                InsertNPriceDiscountInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, promoData.OrderID, promoData.PromotionPriceID, discountBaht, orderPrice)
                            Case DiscountType.SetMember
                                UpdateMemberDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, promoData.OrderID, transID, comID, promoData.PercentDiscount, 0, discountBaht, orderPrice)
                                InsertMemberDiscountInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, promoData.OrderID, linkID, calculateOrder, promoData.PromotionPriceID, discountBaht, orderPrice)
                            Case DiscountType.SetStaff
                                UpdateStaffDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, promoData.OrderID, transID, comID, discountBaht, orderPrice)
                                InsertStaffDiscountInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, promoData.OrderID, linkID, calculateOrder, promoData.PromotionPriceID, discountBaht, orderPrice)
                            Case DiscountType.Coupon
                                UpdateCouponDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, promoData.OrderID, transID, comID, promoData.PercentDiscount, 0, discountBaht, orderPrice)
                                InsertCouponInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, promoData.TransID, promoData.TransComID, promoData.OrderID, couponID, couponTypeID, CInt(EnumDiscountObject.OrderDetail), couponDiscountNo, calculateOrder, promoData.PromotionPriceID, discountBaht, orderPrice)
                        End Select

                        promoData.PromotionDiscountPrice = promoData.PromotionDiscountPrice + discountBaht
                    End If

                ' The group scope shares one pool across all products of the promotion.
                Case CalculateProductInNPromotionType.AnyProductInGroup
                    If promoData.PromotionPriceID = linkID Then
                        If discountAmount <> 0 Then
                            If totalPrice = 0 Then
                                discountBaht = 0
                            Else
                                discountBaht = promoData.CalculatePrice
                                If totalPrice <= discountBaht Then
                                    discountBaht = totalPrice
                                    totalPrice = 0
                                Else
                                    totalPrice = totalPrice - discountBaht
                                End If
                            End If
                        ElseIf percentDiscount <> 0 Then
                            discountBaht = (promoData.CalculatePrice * percentDiscount) / 100
                        End If

                        orderPrice = promoData.CalculatePrice - discountBaht
                        If orderPrice <= promoData.MinimumPrice Then
                            orderPrice = RoundingPrice(promoData.MinimumPrice, clsUtilData.POSEachDiscountRoundType, RoundTo.NotRound, clsUtilData.POSNoDigitForRoundingDecimal)
                            If discountAmount <> 0 Then
                                totalPrice = totalPrice + (discountBaht - promoData.CalculatePrice + orderPrice)
                            End If
                            discountBaht = promoData.CalculatePrice - orderPrice
                        End If

                        discountBaht = RoundingPrice(discountBaht, clsUtilData.POSEachDiscountRoundType, RoundTo.NotRound, clsUtilData.POSNoDigitForRoundingDecimal)

                        Select Case dType
                            Case DiscountType.DiscountNPromotion
                                UpdatePriceNPromotionDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, discountBaht, orderPrice, transID, comID, promoData.OrderID, promoData.PromoAllowOtherDiscount)
                                InsertNPriceDiscountInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, promoData.OrderID, promoData.PromotionPriceID, discountBaht, orderPrice)
                            Case DiscountType.SetMember
                                UpdateMemberDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, promoData.OrderID, transID, comID, promoData.PercentDiscount, 0, discountBaht, orderPrice)
                                InsertMemberDiscountInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, promoData.OrderID, linkID, calculateOrder, promoData.PromotionPriceID, discountBaht, orderPrice)
                            Case DiscountType.SetStaff
                                UpdateStaffDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, promoData.OrderID, transID, comID, discountBaht, orderPrice)
                                InsertStaffDiscountInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, promoData.OrderID, linkID, calculateOrder, promoData.PromotionPriceID, discountBaht, orderPrice)
                            Case DiscountType.Coupon
                                UpdateCouponDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, promoData.OrderID, transID, comID, promoData.PercentDiscount, 0, discountBaht, orderPrice)
                                InsertCouponInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, promoData.TransID, promoData.TransComID, promoData.OrderID, couponID, couponTypeID, CInt(EnumDiscountObject.OrderDetail), couponDiscountNo, calculateOrder, promoData.PromotionPriceID, discountBaht, orderPrice)
                        End Select

                        promoData.PromotionDiscountPrice = promoData.PromotionDiscountPrice + discountBaht
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Discounts only the part of the price total that fills whole multiples of promoPrice.
    ''' productPriceWanted is consumed line by line through CalculatePrice, giving each line a share
    ''' of its price, and the fixed pool is DiscountAmount per multiple. Example: a total of 250
    ''' with threshold 100 leaves 200; lines priced 150 and 100 get shares 1 and 0.5.
    ''' </summary>
    Private Sub CalculatePriceEveryNPricePromotion(ByVal clsVariable As ClassGlobalVariable, ByVal promoType As CalculateProductInNPromotionType, ByVal linkID As Integer, ByVal totalPrice As Decimal, ByVal promoPrice As Decimal, ByVal discountAmount As Decimal, _
                          ByVal percentDiscount As Decimal, ByVal transID As Integer, ByVal comID As Integer, ByVal dType As DiscountType, _
                          ByVal couponID As Integer, ByVal couponTypeID As Integer, ByVal couponDiscountNo As Integer, ByVal calculateOrder As Integer)
        Dim discountBaht, productPriceWanted As Decimal
        Dim promoData As CalculatePromotionVersion5_Data
        Dim i As Integer
        Dim productAmount, orderPrice, orderDiscountPrice, discountPrice As Decimal

        ' 250 - (250 Mod 100) = 200.
        productPriceWanted = totalPrice - (totalPrice Mod promoPrice)

        If discountAmount <> 0 Then
            ' Example: DiscountAmount 30 with 250 \ 100 = 2 gives a pool of 60.
            discountBaht = discountAmount * (totalPrice \ promoPrice)
        End If

        For i = 0 To arrayProductPromotionList.Count - 1
            promoData = CType(arrayProductPromotionList.Item(i), CalculatePromotionVersion5_Data)

            ' Stops once the wanted value is used up, so later lines are not written in this call.
            If productPriceWanted <= 0 Then
                Exit Sub
            End If

            Select Case promoType
                Case CalculateProductInNPromotionType.SameProduct
                    If promoData.ProductID = linkID Then
                        If productPriceWanted > promoData.CalculatePrice Then
                            productAmount = 1
                            productPriceWanted = productPriceWanted - promoData.CalculatePrice
                        Else
                            productAmount = productPriceWanted / promoData.CalculatePrice
                            productPriceWanted = 0
                        End If

                        If discountAmount <> 0 Then
                            If discountBaht = 0 Then
                                orderDiscountPrice = 0
                            Else
                                orderDiscountPrice = CDec(promoData.CalculatePrice * productAmount)
                                If discountBaht <= orderDiscountPrice Then
                                    orderDiscountPrice = discountBaht
                                    discountBaht = 0
                                Else
                                    discountBaht = discountBaht - orderDiscountPrice
                                End If
                            End If
                        ElseIf percentDiscount <> 0 Then
                            ' Percent example: price 100, share 0.5 and 10 percent give 5.
                            orderDiscountPrice = ((promoData.CalculatePrice * productAmount) * percentDiscount) / 100
                        End If

                        orderDiscountPrice = RoundingPrice(orderDiscountPrice, clsUtilData.POSEachDiscountRoundType, RoundTo.NotRound, clsUtilData.POSNoDigitForRoundingDecimal)

                        orderPrice = promoData.CalculatePrice - orderDiscountPrice
                        ' In this branch the discount is rounded before the check and, if clamped,
                        ' rounded again inside it.
                        If orderPrice <= promoData.MinimumPrice Then
                            orderPrice = RoundingPrice(promoData.MinimumPrice, clsUtilData.POSEachDiscountRoundType, RoundTo.NotRound, clsUtilData.POSNoDigitForRoundingDecimal)
                            If discountAmount <> 0 Then
                                discountBaht = discountBaht + (orderDiscountPrice - promoData.CalculatePrice + orderPrice)
                            End If
                            orderDiscountPrice = promoData.CalculatePrice - orderPrice
                            orderDiscountPrice = RoundingPrice(orderDiscountPrice, clsUtilData.POSEachDiscountRoundType, RoundTo.NotRound, clsUtilData.POSNoDigitForRoundingDecimal)
                        End If

                        Select Case dType
                            Case DiscountType.DiscountNPromotion
                                UpdatePriceNPromotionDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, orderDiscountPrice, orderPrice, transID, comID, promoData.OrderID, promoData.PromoAllowOtherDiscount)
                                InsertNPriceDiscountInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, promoData.OrderID, promoData.PromotionPriceID, orderDiscountPrice, orderPrice)
                            Case DiscountType.SetMember
                                UpdateMemberDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, promoData.OrderID, transID, comID, promoData.PercentDiscount, 0, orderDiscountPrice, orderPrice)
                                InsertMemberDiscountInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, promoData.OrderID, linkID, calculateOrder, promoData.PromotionPriceID, orderDiscountPrice, orderPrice)
                            Case DiscountType.SetStaff
                                UpdateStaffDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, promoData.OrderID, transID, comID, orderDiscountPrice, orderPrice)
                                InsertStaffDiscountInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, promoData.OrderID, linkID, calculateOrder, promoData.PromotionPriceID, orderDiscountPrice, orderPrice)
                            Case DiscountType.Coupon
                                UpdateCouponDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, promoData.OrderID, transID, comID, promoData.PercentDiscount, 0, orderDiscountPrice, orderPrice)
                                InsertCouponInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, promoData.TransID, promoData.TransComID, promoData.OrderID, couponID, couponTypeID, CInt(EnumDiscountObject.OrderDetail), couponDiscountNo, calculateOrder, promoData.PromotionPriceID, orderDiscountPrice, orderPrice)
                        End Select

                        promoData.PromotionDiscountPrice = promoData.PromotionDiscountPrice + orderDiscountPrice
                    End If
                ' The group branch applies the same steps but rounds once, after the clamp.
                Case CalculateProductInNPromotionType.AnyProductInGroup
                    If promoData.PromotionPriceID = linkID Then
                        If productPriceWanted > promoData.CalculatePrice Then
                            productAmount = 1
                            productPriceWanted = productPriceWanted - promoData.CalculatePrice
                        Else
                            productAmount = productPriceWanted / promoData.CalculatePrice
                            productPriceWanted = 0
                        End If

                        If discountAmount <> 0 Then
                            If discountBaht = 0 Then
                                orderDiscountPrice = 0
                            Else
                                orderDiscountPrice = CDec(promoData.CalculatePrice * productAmount)
                                If discountBaht <= orderDiscountPrice Then
                                    orderDiscountPrice = discountBaht
                                    discountBaht = 0
                                Else
                                    discountBaht = discountBaht - orderDiscountPrice
                                End If
                            End If
                        ElseIf percentDiscount <> 0 Then
                            orderDiscountPrice = ((promoData.CalculatePrice * productAmount) * percentDiscount) / 100
                        End If

                        orderPrice = promoData.CalculatePrice - orderDiscountPrice
                        If orderPrice <= promoData.MinimumPrice Then
                            orderPrice = RoundingPrice(promoData.MinimumPrice, clsUtilData.POSEachDiscountRoundType, RoundTo.NotRound, clsUtilData.POSNoDigitForRoundingDecimal)
                            If discountAmount <> 0 Then
                                discountBaht = discountBaht + (orderDiscountPrice - promoData.CalculatePrice + orderPrice)
                            End If
                            orderDiscountPrice = promoData.CalculatePrice - orderPrice
                        End If

                        orderDiscountPrice = RoundingPrice(orderDiscountPrice, clsUtilData.POSEachDiscountRoundType, RoundTo.NotRound, clsUtilData.POSNoDigitForRoundingDecimal)
                        Select Case dType
                            Case DiscountType.DiscountNPromotion
                                UpdatePriceNPromotionDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, orderDiscountPrice, orderPrice, transID, comID, promoData.OrderID, promoData.PromoAllowOtherDiscount)
                                InsertNPriceDiscountInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, promoData.OrderID, promoData.PromotionPriceID, orderDiscountPrice, orderPrice)
                            Case DiscountType.SetMember
                                UpdateMemberDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, promoData.OrderID, transID, comID, promoData.PercentDiscount, 0, orderDiscountPrice, orderPrice)
                                InsertMemberDiscountInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, promoData.OrderID, linkID, calculateOrder, promoData.PromotionPriceID, orderDiscountPrice, orderPrice)
                            Case DiscountType.SetStaff
                                UpdateStaffDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, promoData.OrderID, transID, comID, orderDiscountPrice, orderPrice)
                                InsertStaffDiscountInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, promoData.OrderID, linkID, calculateOrder, promoData.PromotionPriceID, orderDiscountPrice, orderPrice)
                            Case DiscountType.Coupon
                                UpdateCouponDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, promoData.OrderID, transID, comID, promoData.PercentDiscount, 0, orderDiscountPrice, orderPrice)
                                InsertCouponInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, promoData.TransID, promoData.TransComID, promoData.OrderID, couponID, couponTypeID, CInt(EnumDiscountObject.OrderDetail), couponDiscountNo, calculateOrder, promoData.PromotionPriceID, orderDiscountPrice, orderPrice)
                        End Select

                        promoData.PromotionDiscountPrice = promoData.PromotionDiscountPrice + orderDiscountPrice
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Clears the discount on every entry matching linkID through ResetPromotionDiscount; this runs
    ''' when a discount rule's threshold is not met. The final flag is False only when a
    ''' non-promotion discount is calculated by bill; the promotion kind and per-product calculation
    ''' pass True. Matching ignores OrderStatus and AlreadyProcess.
    ''' </summary>
    Private Sub ResetNPromotionPrice(ByVal clsVariable As ClassGlobalVariable, ByVal promoType As CalculateProductInNPromotionType, ByVal linkID As Integer, ByVal transID As Integer, ByVal comID As Integer, ByVal dType As DiscountType, ByVal calDiscountFrom As CalculateDiscountProductBy)
        Dim promoData As CalculatePromotionVersion5_Data
        Dim i As Integer

        For i = 0 To arrayProductPromotionList.Count - 1
            promoData = CType(arrayProductPromotionList.Item(i), CalculatePromotionVersion5_Data)

            Select Case promoType
                Case CalculateProductInNPromotionType.SameProduct
                    If promoData.ProductID = linkID Then
                        If dType = DiscountType.DiscountNPromotion Then
                            ResetPromotionDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, promoData.OrderID, dType, promoData.OrderAllowDiscount, True)
                        ElseIf calDiscountFrom = CalculateDiscountProductBy.Bill Then
                            ResetPromotionDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, promoData.OrderID, dType, promoData.OrderAllowDiscount, False)
                        Else
                            ResetPromotionDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, promoData.OrderID, dType, promoData.OrderAllowDiscount, True)
                        End If
                    End If
                Case CalculateProductInNPromotionType.AnyProductInGroup
                    If promoData.PromotionPriceID = linkID Then
                        If dType = DiscountType.DiscountNPromotion Then
                            ResetPromotionDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, promoData.OrderID, dType, promoData.OrderAllowDiscount, True)
                        ElseIf calDiscountFrom = CalculateDiscountProductBy.Bill Then
                            ResetPromotionDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, promoData.OrderID, dType, promoData.OrderAllowDiscount, False)
                        Else
                            ResetPromotionDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, promoData.OrderID, dType, promoData.OrderAllowDiscount, True)
                        End If
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Sums the Amount of the promotion's bonus entries (status 5, 7 or 8) that are not yet
    ''' flagged; for example, two bonus lines of 1 piece each give 2. It returns 0 when the
    ''' promotion has none, or after DeleteBonusProductInOrderDetail has flagged them.
    ''' </summary>
    Private Function NoOfBonusProductInOrderDetail(ByVal promoID As Integer) As Decimal
        Dim promoData As CalculatePromotionVersion5_Data
        Dim i As Integer
        Dim orderAmount As Decimal
        orderAmount = 0
        For i = 0 To arrayProductPromotionList.Count - 1
            promoData = CType(arrayProductPromotionList.Item(i), CalculatePromotionVersion5_Data)
            If promoData.PromotionPriceID = promoID Then
                Select Case promoData.OrderStatus
                    Case 5, 7, 8
                    Case Else
                        Continue For
                End Select
                If promoData.AlreadyProcess = False Then
                    orderAmount = orderAmount + promoData.Amount
                End If
            End If
        Next
        Return orderAmount
    End Function

End Module
