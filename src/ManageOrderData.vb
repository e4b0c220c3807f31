''' <summary>
''' Plain mutable field holders for order handling: bonus items, comment groups and comment details,
''' return lines, coupon number ranges, discount buttons, flexible set items, upsizes, reprints,
''' buffet extension time and spa staff. Most classes have a shared factory that copies its
''' arguments one-for-one into a new instance without checking them. Only a few members hold logic:
''' selecting and totalling comment groups in an ArrayList, comparing two comment lists by
''' CommentID, and merging buffet extension amounts into a list keyed by product ID. Instances are
''' passed by reference, so changing a field on a list item changes it for every holder of that
''' list. AddBonusProduct_Data itself keeps PrinterID as a String, while several other classes here
''' keep it as an Integer.
''' </summary>
Friend Class AddBonusProduct_Data
    Public ProductID As Integer
    Public ProductAmount As Decimal
    Public ProductPrice As Decimal
    Public ProductRetailPrice As Decimal
    Public ProductSet As Integer
    Public VATType As Integer
    Public PrinterID As String
    Public HasServiceCharge As Integer
    Public StaffID As Integer
    Public RoomID As Integer
    Public SubRoomID As Integer
    Public Duration As Integer
    Public StartTime As DateTime
    Public StaffQueueNoInList As Integer
    Public CommissionPrice As Decimal
    Public CommissionPriceVAT As Decimal
    Public Shared Function NewBonusProductData(ByVal productID As Integer, ByVal productAmount As Decimal, ByVal productPrice As Decimal,
                                               ByVal productRetailPrice As Decimal, productSet As Integer, vatType As Integer, ByVal printerID As String,
                                               ByVal hasServiceCharge As Integer, ByVal staffID As Integer, ByVal roomID As Integer,
                                               ByVal subRoomID As Integer, ByVal duration As Integer, ByVal startTime As DateTime, ByVal staffQueueNoInList As Integer,
                                               ByVal commissionPrice As Decimal, ByVal commissionPriceVAT As Decimal) As AddBonusProduct_Data
        Dim bonusProduct As New AddBonusProduct_Data
        bonusProduct.ProductID = productID
        bonusProduct.ProductAmount = productAmount
        bonusProduct.ProductPrice = productPrice
        bonusProduct.ProductRetailPrice = productRetailPrice
        bonusProduct.ProductSet = productSet
        bonusProduct.VATType = vatType
        bonusProduct.PrinterID = printerID
        bonusProduct.HasServiceCharge = hasServiceCharge
        bonusProduct.StaffID = staffID
        bonusProduct.RoomID = roomID
        bonusProduct.SubRoomID = subRoomID
        bonusProduct.Duration = duration
        bonusProduct.StartTime = startTime
        bonusProduct.StaffQueueNoInList = staffQueueNoInList
        bonusProduct.CommissionPrice = commissionPrice
        bonusProduct.CommissionPriceVAT = commissionPriceVAT
        Return bonusProduct
    End Function

End Class
''' <summary>
''' One order line inside a comment group, with a Selected flag and the comments attached to that
''' line.
''' </summary>
Friend Class OrderCommentGroup_Data
    Public OrderName As String
    Public OrderAmount As Decimal
    Public CommentGroup As Integer
    Public Selected As Boolean
    ''' <summary>
    ''' Untyped list that NewCommentGroupData creates empty; an instance made with New directly
    ''' leaves it Nothing until a caller assigns one.
    ''' </summary>
    Public CommentList As ArrayList
    ''' <summary>
    ''' Always gives the new group its own empty CommentList, so groups built here never share
    ''' comment storage.
    ''' </summary>
    Public Shared Function NewCommentGroupData(ByVal orderName As String, ByVal orderAmount As Decimal, ByVal commentGroup As Integer, ByVal isSelected As Boolean) As OrderCommentGroup_Data
        Dim commentGroupData As New OrderCommentGroup_Data
        commentGroupData.OrderName = orderName
        commentGroupData.OrderAmount = orderAmount
        commentGroupData.CommentGroup = commentGroup
        commentGroupData.Selected = isSelected
        commentGroupData.CommentList = New ArrayList
        Return commentGroupData
    End Function
    ''' <summary>
    ''' Sets Selected on every entry whose CommentGroup equals group, not only the first, and
    ''' mutates the entries in place so the caller's list shows the change. With no match nothing
    ''' changes; an element that is not OrderCommentGroup_Data makes CType throw
    ''' InvalidCastException.
    ''' </summary>
    Public Shared Sub SetSelectedForThisCommentGroup(ByVal commentGroupList As ArrayList, ByVal group As Integer, ByVal isSelect As Boolean)
        Dim aCommentGroupData As OrderCommentGroup_Data
        For index As Integer = 0 To commentGroupList.Count - 1
            aCommentGroupData = CType(commentGroupList(index), OrderCommentGroup_Data)
            If aCommentGroupData.CommentGroup = group Then
                aCommentGroupData.Selected = isSelect
            End If
        Next
    End Sub
    ''' <summary>
    ''' Adds up OrderAmount over all entries in the given group and returns 0 for an empty list or
    ''' no match. Example: entries (group 1, 2), (group 2, 3), (group 1, 1.5) with group 1 give 3.5.
    ''' </summary>
    Public Shared Function TotalNumberOfThisCommentGroup(ByVal commentGroupList As ArrayList, ByVal group As Integer) As Decimal
        Dim aCommentGroupData As OrderCommentGroup_Data
        Dim Amount As Decimal = 0
        ' The typed loop variable makes For Each cast each ArrayList element to
        ' OrderCommentGroup_Data.
        For Each aCommentGroupData In commentGroupList
            If aCommentGroupData.CommentGroup = group Then
                Amount += aCommentGroupData.OrderAmount
            End If
        Next
        Return Amount
    End Function
End Class
''' <summary>
''' One comment attached to an order item, carrying its own price, VAT, promotion, print and status
''' fields.
''' </summary>
Friend Class OrderCommentDetail_Data
    Public CommentID As Integer
    Public CommentCode As String
    Public CommentType As Integer
    Public CommentName As String
    Public Amount As Decimal
    Public Price As Decimal
    Public RetailPrice As Decimal
    Public MinimumPrice As Decimal
    Public DiscountAllow As Integer
    Public VATType As Integer
    Public PromotionID As Integer
    Public PromotionNID As Integer
    Public HasServiceCharge As Integer
    Public OrderID As Integer
    Public IsEdit As Boolean
    Public PrinterID As Integer
    Public OrderStatusID As Integer
    Public PrintStatus As Integer
    Public RequireAddAmounForProduct As Integer
    ''' <summary>
    ''' Factory for a priced comment; OrderID, PrinterID and IsEdit are not set here and keep their
    ''' defaults of 0, 0 and False.
    ''' </summary>
    Public Shared Function NewCommentDetailData(ByVal commentID As Integer, ByVal commentCode As String, ByVal commentType As Integer, ByVal commentName As String, ByVal commentAmount As Decimal, ByVal commentPrice As Decimal,
                                                ByVal retailPrice As Decimal, ByVal minimumPrice As Decimal, ByVal discountAllow As Integer, ByVal vatType As Integer, ByVal promoID As Integer, ByVal promoNID As Integer, ByVal hasServiceCharge As Integer, ByVal orderStatus As Integer, ByVal printStatus As Integer,
                                                ByVal requireAddAmountForProduct As Integer) As OrderCommentDetail_Data
        Dim aCommentData As New OrderCommentDetail_Data
        aCommentData.CommentID = commentID
        aCommentData.CommentCode = commentCode
        aCommentData.CommentType = commentType
        aCommentData.CommentName = commentName
        aCommentData.Amount = commentAmount
        aCommentData.Price = commentPrice
        aCommentData.RetailPrice = retailPrice
        aCommentData.MinimumPrice = minimumPrice
        aCommentData.DiscountAllow = discountAllow
        aCommentData.VATType = vatType
        aCommentData.PromotionID = promoID
        aCommentData.PromotionNID = promoNID
        aCommentData.HasServiceCharge = hasServiceCharge
        ' The orderStatus argument is stored in OrderStatusID.
        aCommentData.OrderStatusID = orderStatus
        aCommentData.PrintStatus = printStatus
        aCommentData.RequireAddAmounForProduct = requireAddAmountForProduct
        Return aCommentData
    End Function
    ''' <summary>
    ''' Factory for a comment transaction row: sets order and printer, marks IsEdit False, and
    ''' leaves RetailPrice, MinimumPrice, VAT, promotion and service-charge fields at 0.
    ''' commentAmount arrives as an Integer and widens into the Decimal Amount field.
    ''' </summary>
    Public Shared Function NewCommentDetailDataForCommentTransaction(ByVal commentID As Integer, ByVal commentCode As String, ByVal commentType As Integer, ByVal commentName As String, ByVal commentAmount As Integer, ByVal commentPrice As Decimal,
                                       ByVal orderID As Integer, ByVal printerID As Integer) As OrderCommentDetail_Data
        Dim aCommentData As New OrderCommentDetail_Data
        aCommentData.CommentID = commentID
        aCommentData.CommentCode = commentCode
        aCommentData.CommentType = commentType
        aCommentData.CommentName = commentName
        aCommentData.Amount = commentAmount
        aCommentData.Price = commentPrice
        aCommentData.OrderID = orderID
        aCommentData.PrinterID = printerID
        aCommentData.IsEdit = False
        Return aCommentData
    End Function
    ''' <summary>
    ''' Treats two lists as the same when their counts match and every CommentID in the first list
    ''' appears somewhere in the second; order and all other fields are ignored. Example: IDs [5,7]
    ''' against [7,5] give True, [5,7] against [5,8] give False, and two empty lists give True.
    ''' </summary>
    Public Shared Function ISListHasSameCommentData(ByVal commentList1 As List(Of OrderCommentDetail_Data), ByVal commentList2 As List(Of OrderCommentDetail_Data)) As Boolean
        If commentList1.Count <> commentList2.Count Then Return False
        For index1 As Integer = 0 To commentList1.Count - 1
            Dim commentData1 As OrderCommentDetail_Data = commentList1(index1)
            Dim hasSameComment As Boolean = False
            For index2 As Integer = 0 To commentList2.Count - 1
                Dim commentData2 As OrderCommentDetail_Data = commentList2(index2)
                If commentData1.CommentID = commentData2.CommentID Then
                    hasSameComment = True
                    ' Stops scanning the second list at the first matching ID.
                    Exit For
                End If
            Next
            ' Returns False as soon as one comment from the first list has no match, without
            ' checking the rest.
            If Not hasSameComment Then Return False
        Next
        Return True
    End Function
End Class
#Region "return order"
''' <summary>
''' A product line offered for return, with the amount ordered and whether it is a set item.
''' </summary>
Friend Class ProductDetailForReturn_Data
    Public ProductID As Integer
    Public ProductName As String
    Public OrderAmount As Decimal
    Public ProductSetType As Integer 'to know product is in set type or not
    Public OrderIDHasComment As Integer
    Public Shared Function NewProductDetailForReturn(ByVal productID As Integer, ByVal productName As String, ByVal orderAmount As Decimal, ByVal productSetType As Integer, ByVal orderIDHasComment As Integer) As ProductDetailForReturn_Data
        Dim aProduct As New ProductDetailForReturn_Data
        aProduct.ProductID = productID
        aProduct.ProductName = productName
        aProduct.OrderAmount = orderAmount
        aProduct.ProductSetType = productSetType
        aProduct.OrderIDHasComment = orderIDHasComment
        Return aProduct
    End Function
End Class
''' <summary>
''' One line of a return being built or edited, holding how much is returned, how much is left and
''' which pending operation applies.
''' </summary>
Friend Class AddEditReturnOrderDetail_Data
    Public OrderDetailID As Integer
    Public ReturnFromOrderDetailID As Integer
    Public ReturnProductID As Integer
    Public ReturnProductName As String
    Public ReturnAmount As Decimal
    Public LeftAmount As Decimal
    ''' <summary>
    ''' The factory sets this to InitialData; a New instance made without the factory starts at
    ''' AddNew, the enum's zero value.
    ''' </summary>
    Public ReturnOperation As OperationType
    ''' <summary>
    ''' The returnFromOrderID argument is stored in ReturnFromOrderDetailID.
    ''' </summary>
    Public Shared Function NewAddEditReturnOrderDetail(ByVal orderDetailID As Integer, ByVal returnFromOrderID As Integer, ByVal productID As Integer, ByVal productName As String, ByVal returnAmount As Decimal, ByVal leftAmount As Decimal) As AddEditReturnOrderDetail_Data
        Dim aData As New AddEditReturnOrderDetail_Data
        aData.OrderDetailID = orderDetailID
        aData.ReturnFromOrderDetailID = returnFromOrderID
        aData.ReturnProductID = productID
        aData.ReturnProductName = productName
        aData.ReturnAmount = returnAmount
        aData.LeftAmount = leftAmount
        aData.ReturnOperation = OperationType.InitialData
        Return aData
    End Function
    ''' <summary>
    ''' Values are implicit: AddNew 0, EditAmount 1, DeleteOrder 2, InitialData 3.
    ''' </summary>
    Public Enum OperationType
        AddNew
        EditAmount
        DeleteOrder
        InitialData
    End Enum
End Class
''' <summary>
''' Total count and number ranges for one coupon or voucher type.
''' </summary>
Friend Class MaxNumberOfCouponVoucher_Data
    Public CouponTypeID As Integer
    Public TotalNo As Integer
    ''' <summary>
    ''' Field initializers run per instance, so each object gets its own one-element array {1} for
    ''' StartNo and EndNo; the factory leaves them as is, so callers replace or resize them.
    ''' </summary>
    Public StartNo() As Integer = {1}
    Public EndNo() As Integer = {1}
    Public Shared Function NewMaxNoCouponVoucher(ByVal couponTypeID As Integer, ByVal totalNo As Integer) As MaxNumberOfCouponVoucher_Data
        Dim aMaxNoData As New MaxNumberOfCouponVoucher_Data
        aMaxNoData.CouponTypeID = couponTypeID
        aMaxNoData.TotalNo = totalNo
        Return aMaxNoData
    End Function
End Class
#End Region
''' <summary>
''' Settings of one discount button, filled field by field since there is no factory; StaffID is a
''' String while MemberID is an Integer.
''' </summary>
Public Class DiscountButton_Data
    Public DiscountButtonID As Integer
    Public DiscountButtonType As DiscountType
    Public DiscountButtonName As String
    Public MemberCode As String
    Public MemberID As Integer
    Public StaffCode As String
    Public StaffID As String
    Public CouponHeader As String
    Public CouponTypeName As String
    Public CouponTypeID As Integer
    Public OtherPercentDiscount As Decimal
    Public OtherAmountDiscount As Decimal
    Public EnableButton As Boolean
    Public SelectButton As Boolean
    Public RequireReferenceNo As Boolean
    Public PriceGroupIDForWebService As Integer

    ''' <summary>
    ''' Implicit values Member 0 through Voucher 5, so an unset DiscountButtonType reads as Member.
    ''' </summary>
    Public Enum DiscountType
        Member
        Staff
        OtherAmount
        OtherPercent
        Coupon
        Voucher
    End Enum
End Class
''' <summary>
''' One item inside a flexible set order: pricing, VAT, set group placement, commission and its own
''' comments.
''' </summary>
Friend Class FlexibleOrder_Data
    Public OrderDetailID As Integer
    Public ProductID As Integer
    Public ProductCode As String
    Public ProductName As String
    Public Amount As Decimal
    Public AmountPerUnitForGroup As Decimal
    Public ProductPrice As Decimal
    Public RetailPrice As Decimal
    Public MinimumPrice As Decimal
    Public DiscountAllow As Integer
    Public PromoID As Integer
    Public PromoNID As Integer
    Public VATType As Integer
    Public HasServiceCharge As Integer
    Public PrinterID As String
    Public ProductSet As Integer
    Public OrderStatus As Integer
    Public PGroupID As Integer
    Public GroupNo As Integer
    Public CommissionPrice As Decimal
    Public CommissionVAT As Decimal
    Public FlexibleRequireAmount As Integer
    ''' <summary>
    ''' These four fields are initialised per instance, so every item, whether or not it is built by
    ''' the factory, starts with an empty comment text, its own empty comment list and both flags
    ''' False.
    ''' </summary>
    Public CommentText As String = ""
    Public CommentList As New List(Of OrderCommentDetail_Data)
    Public UpdateComment As Boolean = False
    Public UpdateAmountInOrderProcess As Boolean = False
    ''' <summary>
    ''' Copies each argument into the field of the same meaning; the orderID argument goes into
    ''' OrderDetailID, and the comment fields keep their initial values.
    ''' </summary>
    Public Shared Function NewFlexibleData(orderID As Integer, productID As Integer, productCode As String, productName As String, Amount As Decimal, amountPerUnitForGroup As Decimal, productPrice As Decimal, retailPrice As Decimal,
                                           minimumPrice As Decimal, discountAllow As Integer, promoID As Integer, promoNID As Integer, VATType As Integer, hasServiceCharge As Integer, printerID As String, productSet As Integer, orderStatus As Integer,
                                           pGroupID As Integer, groupNo As Integer, commPrice As Decimal, commPriceVAT As Decimal, flexRequireAmount As Integer) As FlexibleOrder_Data
        Dim flexibleData As New FlexibleOrder_Data
        flexibleData.OrderDetailID = orderID
        flexibleData.ProductID = productID
        flexibleData.ProductCode = productCode
        flexibleData.ProductName = productName
        flexibleData.Amount = Amount
        flexibleData.AmountPerUnitForGroup = amountPerUnitForGroup
        flexibleData.ProductPrice = productPrice
        flexibleData.RetailPrice = retailPrice
        flexibleData.MinimumPrice = minimumPrice
        flexibleData.DiscountAllow = discountAllow
        flexibleData.PromoID = promoID
        flexibleData.PromoNID = promoNID
        flexibleData.VATType = VATType
        flexibleData.HasServiceCharge = hasServiceCharge
        flexibleData.PrinterID = printerID
        flexibleData.ProductSet = productSet
        flexibleData.OrderStatus = orderStatus
        flexibleData.PGroupID = pGroupID
        flexibleData.GroupNo = groupNo
        flexibleData.CommissionPrice = commPrice
        flexibleData.CommissionVAT = commPriceVAT
        flexibleData.FlexibleRequireAmount = flexRequireAmount

        Return flexibleData
    End Function
End Class
''' <summary>
''' One set group of a flexible product, comparing the amount it needs (RequireAmount) with the
''' amount added so far (CurrentAddAmount).
''' </summary>
Friend Class GroupOfFlexible_Data
    Public SetGroupName As String
    Public PGroupID As Integer
    Public SetGroupNo As Integer
    Public SaleMode As Integer
    Public RequireAmount As Decimal
    Public CurrentAddAmount As Decimal
    Public Shared Function NewGroupOfFlexibleProduct(setGroupName As String, pGroupID As Integer, setGroupNo As Integer, saleMode As Integer, requireAmount As Decimal, currentAddAmount As Decimal) As GroupOfFlexible_Data
        Dim groupFlexible As New GroupOfFlexible_Data
        groupFlexible.SetGroupName = setGroupName
        groupFlexible.PGroupID = pGroupID
        groupFlexible.SetGroupNo = setGroupNo
        groupFlexible.SaleMode = saleMode
        groupFlexible.RequireAmount = requireAmount
        groupFlexible.CurrentAddAmount = currentAddAmount
        Return groupFlexible
    End Function
End Class
''' <summary>
''' Identifies a flexible order line to delete together with its order status.
''' </summary>
Friend Class DeleteFlexibleOrder_Data
    Public OrderDetailID As Integer
    Public OrderStatus As Integer
    Public Shared Function NewDeleteFlexibleOrder(orderDetailID As Integer, orderStatus As Integer) As DeleteFlexibleOrder_Data
        Dim deleteData As New DeleteFlexibleOrder_Data
        deleteData.OrderDetailID = orderDetailID
        deleteData.OrderStatus = orderStatus
        Return deleteData
    End Function
End Class
''' <summary>
''' Fields describing a size change from one product and amount to another.
''' </summary>
Friend Class UpSizeOrder_Data
    Public OrderDetailID As Integer
    Public ChangeFromProductID As Integer
    Public ChangeFromAmount As Decimal
    Public ProductPrice As Decimal
    Public RetailPrice As Decimal
    Public MinimumPrice As Decimal
    Public DiscountAllow As Integer
    Public PromoID As Integer
    Public PromoNID As Integer
    Public VATType As Integer
    Public HasServiceCharge As Integer
    Public PrinterID As Integer
    Public ProductSet As Integer
    Public OrderStatus As Integer
    Public PGroupID As Integer
    Public GroupNo As Integer
    Public CommissionPrice As Decimal
    Public CommissionVAT As Decimal
    Public FlexibleRequireAmount As Integer
    ''' <summary>
    ''' Builds and returns a FlexibleOrder_Data, not an UpSizeOrder_Data; ProductCode, ProductName
    ''' and AmountPerUnitForGroup are not set, so they stay Nothing, Nothing and 0.
    ''' </summary>
    Public Shared Function NewUpdateSizeData(orderID As Integer, productID As Integer, Amount As Decimal, productPrice As Decimal, retailPrice As Decimal,
                                           minimumPrice As Decimal, discountAllow As Integer, promoID As Integer, promoNID As Integer, VATType As Integer, hasServiceCharge As Integer, printerID As Integer, productSet As Integer, orderStatus As Integer,
                                           pGroupID As Integer, groupNo As Integer, commPrice As Decimal, commPriceVAT As Decimal, flexRequireAmount As Integer) As FlexibleOrder_Data
        Dim updateSizeData As New FlexibleOrder_Data
        updateSizeData.OrderDetailID = orderID
        updateSizeData.ProductID = productID
        updateSizeData.Amount = Amount
        updateSizeData.ProductPrice = productPrice
        updateSizeData.RetailPrice = retailPrice
        updateSizeData.MinimumPrice = minimumPrice
        updateSizeData.DiscountAllow = discountAllow
        updateSizeData.PromoID = promoID
        updateSizeData.PromoNID = promoNID
        updateSizeData.VATType = VATType
        updateSizeData.HasServiceCharge = hasServiceCharge
        ' FlexibleOrder_Data keeps PrinterID as a String, so the Integer is converted; for example
        ' 3 becomes "3".
        updateSizeData.PrinterID = CStr(printerID)
        updateSizeData.ProductSet = productSet
        updateSizeData.OrderStatus = orderStatus
        updateSizeData.PGroupID = pGroupID
        updateSizeData.GroupNo = groupNo
        updateSizeData.CommissionPrice = commPrice
        updateSizeData.CommissionVAT = commPriceVAT
        updateSizeData.FlexibleRequireAmount = flexRequireAmount

        Return updateSizeData
    End Function
End Class
''' <summary>
''' A line offered for reprint, keyed by OrderID and flagged by set type.
''' </summary>
Public Class ReprintOrder_Data
    Public ProductName As String
    Public Amount As Decimal
    Public OrderID As Integer
    Public ProductSetType As Integer
    Public Shared Function NewReprinteOrder(productName As String, amount As Decimal, orderID As Integer, productSetType As Integer) As ReprintOrder_Data
        Dim reprintOrder As New ReprintOrder_Data
        reprintOrder.ProductName = productName
        reprintOrder.Amount = amount
        reprintOrder.OrderID = orderID
        reprintOrder.ProductSetType = productSetType
        Return reprintOrder
    End Function
End Class
''' <summary>
''' Inputs and results for charging buffet extension time: the buffet product, the elapsed time, the
''' round-up and step settings, and the extension product with its amount and price.
''' </summary>
Friend Class BuffetCalculateExtentProduct_Data
    Public BuffetProductID As Integer
    Public BuffetProductName As String
    Public BuffetAmount As Decimal
    Public DiffTime As Integer
    Public ExtentTimeRoudUp As Integer
    Public ExtentTimeEvery As Integer
    Public ExtentProductID As Integer
    Public ExtentProductName As String
    Public ExtentPricePerUnit As Decimal
    Public ExtentAmountPerUnit As Decimal
    Public ExtentTotalAmount As Decimal
    Public ExtentTotalPrice As Decimal
    ''' <summary>
    ''' Fills only the time and product inputs; the names and extension amounts are reset below, and
    ''' ExtentPricePerUnit and ExtentTotalPrice keep their default of 0.
    ''' </summary>
    Public Shared Function NewBuffetCalculateData(ByVal buffetProductID As Integer, ByVal buffetAmount As Decimal, diffTime As Integer, extentRoundUp As Integer, extentEvery As Integer, extentProductID As Integer) As BuffetCalculateExtentProduct_Data
        Dim buffetCalculate As New BuffetCalculateExtentProduct_Data
        buffetCalculate.BuffetProductID = buffetProductID
        buffetCalculate.BuffetAmount = buffetAmount
        buffetCalculate.DiffTime = diffTime
        buffetCalculate.ExtentTimeRoudUp = extentRoundUp
        buffetCalculate.ExtentTimeEvery = extentEvery
        buffetCalculate.ExtentProductID = extentProductID
        'add after create
        buffetCalculate.BuffetProductName = ""
        buffetCalculate.ExtentProductName = ""
        buffetCalculate.ExtentAmountPerUnit = 0
        buffetCalculate.ExtentTotalAmount = 0
        Return buffetCalculate
    End Function
End Class
''' <summary>
''' Running total of extension units to add for one extension product, with its unit price.
''' </summary>
Friend Class BuffetAddExtentProduct_Data
    Public ExtentProductID As Integer
    Public ExtentPricePerUnit As Decimal
    Public ExtentTotalAddAmount As Decimal
    Public Shared Function NewBuffetAddData(ByVal extentProductID As Integer, ByVal extentPricePerUnit As Decimal, ByVal addAmount As Decimal) As BuffetAddExtentProduct_Data
        Dim buffetAdd As New BuffetAddExtentProduct_Data
        buffetAdd.ExtentProductID = extentProductID
        buffetAdd.ExtentPricePerUnit = extentPricePerUnit
        buffetAdd.ExtentTotalAddAmount = addAmount
        Return buffetAdd
    End Function
    ''' <summary>
    ''' Merges an amount into the list in place: if an entry with the same product ID exists, its
    ''' total grows by addAmount and its price is left unchanged; otherwise a new entry is appended.
    ''' Example: an entry for ID 10 with total 2, merged with 10 and amount 1, gives total 3, while
    ''' ID 11 adds a new entry.
    ''' </summary>
    Public Shared Sub AddOrUpdateBuffetAddDataInList(ByRef addList As List(Of BuffetAddExtentProduct_Data), ByVal extentProductID As Integer, ByVal extentPricePerUnit As Decimal,
                                                     ByVal addAmount As Decimal)
        Dim isNotHaveProduct As Boolean = True
        For Each buffetProduct As BuffetAddExtentProduct_Data In addList
            If buffetProduct.ExtentProductID = extentProductID Then
                ' Changing a field of an item is allowed inside For Each because the list itself
                ' is not changed; the Add waits until after the loop.
                buffetProduct.ExtentTotalAddAmount += addAmount
                isNotHaveProduct = False
                Exit For
            End If
        Next
        ' Appends only when the loop found no entry with the ID, so each product ID appears at
        ' most once if the list is built only through this method.
        If isNotHaveProduct Then addList.Add(NewBuffetAddData(extentProductID, extentPricePerUnit, addAmount))
    End Sub
End Class
''' <summary>
''' A spa staff assignment with the duration and start time of that staff member's service.
''' </summary>
Public Class SpaStaff_Data
    Public StaffID As Integer
    Public StaffDurationTime As Integer
    Public StaffStartTime As DateTime
End Class
