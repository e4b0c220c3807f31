Imports POSTypeClass
Imports POSMySQL
Imports FrontUtil
Imports System.Data.SqlClient
Imports clsAdjustFormAndControl.clsAdjustFormAndControlUtil
Imports pRoMiSeUtil.clsGeneralUtil
Imports POSPrintJobOrder.clsPrintJobOrder
Imports System.Text.RegularExpressions
Imports pRoMiSeStaffQueue.clsOrderQueue

Partial Friend Class frmAddFlexibleProduct
    Inherits System.Windows.Forms.Form

#Region "Variable"
#End Region

#Region "Paramiter value"

#End Region

    ''' <summary>
    ''' event when user click on add product button
    ''' </summary>
    Private Sub xcmdAddProduct_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles xcmdProduct1.Click, xcmdProduct2.Click, xcmdProduct3.Click, xcmdProduct4.Click, xcmdProduct5.Click, xcmdProduct6.Click, xcmdProduct7.Click, xcmdProduct8.Click, xcmdProduct9.Click, xcmdProduct10.Click, xcmdProduct21.Click, xcmdProduct22.Click, xcmdProduct23.Click, xcmdProduct24.Click, xcmdProduct25.Click, xcmdProduct16.Click, xcmdProduct17.Click, xcmdProduct18.Click, xcmdProduct19.Click, xcmdProduct20.Click, xcmdProduct11.Click, xcmdProduct12.Click, xcmdProduct13.Click, xcmdProduct14.Click, xcmdProduct15.Click, xcmdProduct36.Click, xcmdProduct37.Click, xcmdProduct38.Click, xcmdProduct39.Click, xcmdProduct40.Click, xcmdProduct31.Click, xcmdProduct32.Click, xcmdProduct33.Click, xcmdProduct34.Click, xcmdProduct35.Click, xcmdProduct26.Click, xcmdProduct27.Click, xcmdProduct28.Click, xcmdProduct29.Click, xcmdProduct30.Click, xcmdProduct61.Click, xcmdProduct62.Click, xcmdProduct63.Click, xcmdProduct64.Click, xcmdProduct65.Click, xcmdProduct56.Click, xcmdProduct57.Click, xcmdProduct58.Click, xcmdProduct59.Click, xcmdProduct60.Click, xcmdProduct51.Click, xcmdProduct52.Click, xcmdProduct53.Click, xcmdProduct54.Click, xcmdProduct55.Click, xcmdProduct46.Click, xcmdProduct47.Click, xcmdProduct48.Click, xcmdProduct49.Click, xcmdProduct50.Click, xcmdProduct41.Click, xcmdProduct42.Click, xcmdProduct43.Click, xcmdProduct44.Click, xcmdProduct45.Click, xcmdProduct66.Click, xcmdProduct67.Click, xcmdProduct68.Click
        Dim currentGroupFlex As GroupOfFlexible_Data = groupOfFlexibleSetList(currentFlexibleSetIndex)
        Dim addAmount As Integer
        Dim addAmountInFlexible As Integer
        Dim amountInFlexiblePerUnit As Integer
        Dim updateFlag As Boolean
        Dim hasServiceCharge As Integer

        Dim groupOfCurrentFlex As Integer = -1
        Dim i As Integer
        Dim productSet As Object
        Dim newOrderStatus As Integer
        Dim validAddProductAmount As Boolean

        ' A group with RequireAmount <= 0 has no limit and can always take more products.
        If currentGroupFlex.RequireAmount > 0 AndAlso CDbl(txtAmountLeft.Text) = 0.0 Then
            'this group already add enough amount
            Exit Sub
        End If

        groupOfCurrentFlex = currentGroupFlex.PGroupID

        ' Only ProductSet values 0 and 1 add a line. For any other value addAmountInFlexible stays 0, so
        ' the amounts below change by zero.
        productSet = dtProductInFlexibleSet.Rows(sender.Tag)("ProductSet")
        'product same, if is for sale and choice only do add amount
        'product different, check if is new product then do insert data in listview and datatable
        'if is exist product (that mean already have order before the time that user login)then do update amount and add new row
        If productSet = 0 OrElse productSet = 1 Then
            updateFlag = False

            If FrontUtil.clsUtilData.POSCheckProductCanOrderTogetherFeature Then
                'check if product cannot order together with other product in same group 
                If CheckProductInFlexibleCanOrderTogether(sender.tag) = False Then Exit Sub
            End If

            ' The add amount, the group amount (addAmountInFlexible) and the per-unit value used below
            ' come only from this call, because nothing else in this handler assigns them. If it
            ' returns False, nothing is added.
            validAddProductAmount = CheckAndGetValidAddProductAmount(currentGroupFlex, sender.Tag, addAmount, addAmountInFlexible, amountInFlexiblePerUnit)
            If validAddProductAmount = False Then Exit Sub


            ' Only in the one-amount-one-unit mode can a repeat pick of the same product add to
            ' its existing line. Other modes always insert new lines.
            If FrontUtil.clsUtilData.POSAmountWhenAddOrderType = FrontUtil.clsUtilData.AddAmountOrderType.k1Amount1Unit Then
                'add amount to existing product when add order type = 1 amount = 1 unit
                For i = 0 To orderForFlexibleProductList.Count - 1
                    Dim curOrderFlex As FlexibleOrder_Data = orderForFlexibleProductList(i)
                    ' A line matches only if PGroupID, 1-based group position and ProductID all
                    ' match. The same PGroupID can appear at several positions in the set.
                    If curOrderFlex.PGroupID = groupOfCurrentFlex And curOrderFlex.GroupNo = (currentFlexibleSetIndex + 1) And curOrderFlex.ProductID = dtProductInFlexibleSet.Rows(sender.Tag)("ProductID") Then

                        ' This is true when kitchen printing is off: PrintToKitchen is 0 outside
                        ' order mode, or anything but 1 in order mode. In that case a repeat pick
                        ' always adds to the existing line.
                        If (FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") = 0 And Not (FrontUtil.clsUtilData.POSCurrentInterface = ShopType.OrderMode)) Or (FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") <> 1 And FrontUtil.clsUtilData.POSCurrentInterface = ShopType.OrderMode) Then
                            updateFlag = True
                        Else
                            ' With PrintToKitchen = 1, an existing line is extended only if its
                            ' status is Printed, the same status a new line gets below. Otherwise
                            ' a separate line is inserted. In counter and deposit mode, a
                            ' PrintToKitchen value other than 0 or 1 never merges.
                            Select Case FrontUtil.clsUtilData.POSCurrentInterface
                                Case ShopType.OrderMode 'Fix bug can't add order and move amount                                            
                                    If (curOrderFlex.OrderStatus = OrderDetailStatus.Printed And FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") = 1) Or (FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") <> 1) Then
                                        updateFlag = True
                                    End If
                                Case ShopType.CounterMode, ShopType.DepositMode
                                    If (curOrderFlex.OrderStatus = OrderDetailStatus.Printed And FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") = 1) Or (FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") = 0) Then
                                        updateFlag = True
                                    End If
                            End Select


                        End If

                        If updateFlag Then
                            UpdateProductAmountInListviewAndList(i, addAmount)
                            Exit For
                        End If

                    End If

                Next i
            End If

            If updateFlag = False Then 'insert new product in flexible
                Dim clsPriceProduct As New ProductPriceAndPromotion_Data
                If dtProductInFlexibleSet.Rows(sender.Tag)("FlexibleIncludePrice") = 1 Then
                    'update price of product in flexible because user choose price is flexible price
                    clsPriceProduct.RetailPrice = dtProductInFlexibleSet.Rows(sender.Tag)("FlexibleProductPrice")

                Else
                    If IsDBNull(dtProductInFlexibleSet.Rows(sender.Tag)("ProductPrice")) Then
                        clsPriceProduct.RetailPrice = -1
                    Else
                        clsPriceProduct.RetailPrice = dtProductInFlexibleSet.Rows(sender.Tag)("ProductPrice")
                    End If
                End If

                'if in flexible have r/p but not fill price the question again
                If clsPriceProduct.RetailPrice = -1 Then

                    Dim frmInsertPrice As New frmInsertProductPrice(clsVariable, frmInsertProductPrice.DisplayInsertFor.ForProductPrice, "", 0)
                    Call frmInsertPrice.ShowDialog()
                    clsPriceProduct.RetailPrice = frmInsertPrice.ProductPrice
                    frmInsertPrice.Dispose()

                    If clsPriceProduct.RetailPrice = -1 Then
                        clsPriceProduct.RetailPrice = 0
                    End If

                End If

                ' For values other than 1 the product is part of the set price, so the sale and
                ' minimum prices, the discount and both promotions are zero. RetailPrice keeps the
                ' value found above.
                Select Case dtProductInFlexibleSet.Rows(sender.Tag)("FlexibleIncludePrice")
                    Case 0

                        clsPriceProduct.SalePrice = 0
                        clsPriceProduct.MinimumPrice = 0
                        clsPriceProduct.DiscountAllow = 0
                        clsPriceProduct.PromotionPriceID = 0
                        clsPriceProduct.PromotionNPriceID = 0
                        hasServiceCharge = dtProductInFlexibleSet.Rows(sender.Tag)("HasServiceCharge")

                    Case 1
                        'update price, promotion and other information when product that have product price in flexible, and all promotion will become no promotion, all product price not allow discount and allow promotion
                        clsPriceProduct = CalculateDiscountModule.CalculateProductPriceAndPromotionWhenAddNewProduct(clsVariable, CInt(dtProductInFlexibleSet.Rows(sender.Tag)("ProductID")), _addSaleMode, clsPriceProduct.RetailPrice, _transDetail.OpenTime, FrontUtil.clsUtilData.POSProductPriceRoundType, False)
                        ' The include-price case recalculates from the flexible price but always
                        ' drops the N-price promotion.
                        clsPriceProduct.PromotionNPriceID = 0

                        hasServiceCharge = dtProductInFlexibleSet.Rows(sender.Tag)("HasServiceCharge")

                        Dim stringOrderTable As String = "Product In Flexible Product Include Price : TransactionID = " & _transDetail.TransactionID & ", ComputerID = " & _
                                          _transDetail.ComputerID & ", Product In Flex ID = " & dtProductInFlexibleSet.Rows(sender.Tag)("ProductID") & _
                                          ", PGroupID = " & currentGroupFlex.PGroupID & " Product Price = " & clsPriceProduct.SalePrice & ", PromotionPriceID = " & _
                                          clsPriceProduct.PromotionPriceID & ", FlexibleProductIncludePrice = 1 "

                    Case Else

                        clsPriceProduct.SalePrice = 0
                        clsPriceProduct.MinimumPrice = 0
                        clsPriceProduct.DiscountAllow = 0
                        clsPriceProduct.PromotionPriceID = 0
                        clsPriceProduct.PromotionNPriceID = 0
                        hasServiceCharge = dtProductInFlexibleSet.Rows(sender.Tag)("HasServiceCharge")

                        Dim stringOrderTable As String = "Product In Flexible Product Include Price : TransactionID = " & _transDetail.TransactionID & ", ComputerID = " & _
                                         _transDetail.ComputerID & ", Product In Flex ID = " & dtProductInFlexibleSet.Rows(sender.Tag)("ProductID") & _
                                         ", PGroupID = " & currentGroupFlex.PGroupID & ", Product Price = 0, PromotionPriceID = 0, " & "FlexibleProductIncludePrice = " & dtProductInFlexibleSet.Rows(sender.Tag)("FlexibleIncludePrice")

                End Select

                ' This variable holds the starting order status. With kitchen printing on, new
                ' lines start as Printed. Any other interface leaves it at 0.
                Select Case FrontUtil.clsUtilData.POSCurrentInterface
                    Case ShopType.OrderMode
                        If FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") = 1 Then
                            newOrderStatus = OrderDetailStatus.Printed
                        Else
                            newOrderStatus = OrderDetailStatus.NewStatus
                        End If
                    Case ShopType.CounterMode, ShopType.DepositMode
                        If FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") = 1 Then
                            newOrderStatus = OrderDetailStatus.Printed
                        Else
                            newOrderStatus = OrderDetailStatus.NewStatus
                        End If
                End Select

                ' The -1 is written into the source row itself, so later picks of the same product
                ' see it too.
                If IsDBNull(dtProductInFlexibleSet.Rows(sender.Tag)("PrinterID")) Then
                    dtProductInFlexibleSet.Rows(sender.Tag)("PrinterID") = "-1"
                End If

                ' In moved-amount mode every unit becomes its own line with amount 1. For example,
                ' an add amount of 3 gives three lines.
                If FrontUtil.clsUtilData.POSAmountWhenAddOrderType <> FrontUtil.clsUtilData.AddAmountOrderType.kMovedAmount Then

                    InsertFlexibleDataIntoListViewAndDataTable(dtProductInFlexibleSet.Rows(sender.Tag)("ProductCode"), _
                                                              dtProductInFlexibleSet.Rows(sender.Tag)("ProductName"), _
                                                              addAmount, _
                                                              amountInFlexiblePerUnit, _
                                                              currentFlexibleSetIndex + 1, _
                                                              dtProductInFlexibleSet.Rows(sender.Tag)("ProductID"), _
                                                              clsPriceProduct.SalePrice, _
                                                              clsPriceProduct.RetailPrice, _
                                                              clsPriceProduct.MinimumPrice, _
                                                              clsPriceProduct.DiscountAllow, _
                                                              clsPriceProduct.PromotionPriceID, _
                                                              0, _
                                                              hasServiceCharge, _
                                                             dtProductInFlexibleSet.Rows(sender.Tag)("VATType"), _
                                                             dtProductInFlexibleSet.Rows(sender.Tag)("PrinterID"), _
                                                             dtProductInFlexibleSet.Rows(sender.Tag)("ProductSet"), _
                                                             -1, _
                                                             groupOfCurrentFlex, _
                                                             newOrderStatus, currentGroupFlex.RequireAmount)

                Else
                    'special case for move amount that will insert for each amount
                    For i = 0 To addAmount - 1
                        InsertFlexibleDataIntoListViewAndDataTable(dtProductInFlexibleSet.Rows(sender.Tag)("ProductCode"), _
                                                          dtProductInFlexibleSet.Rows(sender.Tag)("ProductName"), _
                                                          1, _
                                                          amountInFlexiblePerUnit, _
                                                          currentFlexibleSetIndex + 1, _
                                                          dtProductInFlexibleSet.Rows(sender.Tag)("ProductID"), _
                                                          clsPriceProduct.SalePrice, _
                                                          clsPriceProduct.RetailPrice, _
                                                          clsPriceProduct.MinimumPrice, _
                                                          clsPriceProduct.DiscountAllow, _
                                                          clsPriceProduct.PromotionPriceID, _
                                                          0, _
                                                          hasServiceCharge, _
                                                         dtProductInFlexibleSet.Rows(sender.Tag)("VATType"), _
                                                         dtProductInFlexibleSet.Rows(sender.Tag)("PrinterID"), _
                                                         dtProductInFlexibleSet.Rows(sender.Tag)("ProductSet"), _
                                                         -1, _
                                                         groupOfCurrentFlex, _
                                                         newOrderStatus, currentGroupFlex.RequireAmount)

                    Next
                End If

            End If
        End If

        ' The displayed value is worked out before CurrentAddAmount is updated below, so both show
        ' the same total.
        txtInputAmount.Text = Format(currentGroupFlex.CurrentAddAmount + addAmountInFlexible, FrontUtil.clsUtilData.StringFormat_Amount)

        currentGroupFlex.CurrentAddAmount = currentGroupFlex.CurrentAddAmount + addAmountInFlexible

        'Move to next flexible group when already add enough amount by user

        If currentGroupFlex.RequireAmount > 0 Then
            txtAmountLeft.Text = CInt(txtAmountLeft.Text) - addAmountInFlexible

            ' The last group never advances automatically, and neither does a group with no
            ' required amount, because this block only runs for RequireAmount > 0.
            If CDbl(txtAmountLeft.Text) = 0.0 And groupOfFlexibleSetList.Count > 1 And currentFlexibleSetIndex < groupOfFlexibleSetList.Count - 1 Then
                'move to next group of flexible because this flexible group already add all require amount
                Dim nextGroupFlexIndex As Integer = -1
                Dim nextGroupFlex As GroupOfFlexible_Data

                For i = currentFlexibleSetIndex + 1 To groupOfFlexibleSetList.Count - 1
                    nextGroupFlex = groupOfFlexibleSetList(i)

                    ' VB evaluates And before Or. A group is a target if it has no limit
                    ' (RequireAmount <= 0), or if it has a limit it has not yet reached. If every
                    ' later group is already full, the screen still steps to the next one.
                    If nextGroupFlex.RequireAmount <= 0 Or nextGroupFlex.CurrentAddAmount < nextGroupFlex.RequireAmount And nextGroupFlex.RequireAmount > 0 Then
                        nextGroupFlexIndex = i
                        Exit For
                    End If
                Next

                If nextGroupFlexIndex = -1 Then
                    currentFlexibleSetIndex = currentFlexibleSetIndex + 1
                Else
                    currentFlexibleSetIndex = nextGroupFlexIndex
                End If

                MoveToFlexibleGroup()
            End If

            ' Only limited groups count toward the form total. A group with no limit passes 0, so
            ' it can never hold back or enable OK.
            UpdateTotalAddAmountLeft(addAmountInFlexible)
        Else
            UpdateTotalAddAmountLeft(0)
        End If


        txtAddAmount.Text = ""

    End Sub
    ''' <summary>
    ''' update total add amount product left
    ''' </summary>
    Private Sub UpdateTotalAddAmountLeft(ByVal addAmount As Decimal)
        totalAddAmountProductLeft = totalAddAmountProductLeft - addAmount
        'enabled/disable OK button on flexible form
        If totalAddAmountProductLeft = 0 Then
            xcmdAddFlexibleProduct.Enabled = True
        Else
            xcmdAddFlexibleProduct.Enabled = False
        End If

    End Sub


    Private Sub xcmdCancel_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdCancel.Click
        _clickCancel = True
        Close()
    End Sub

    Private Sub xcmdAddFlexibleProduct_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdAddFlexibleProduct.Click
        _clickCancel = False
        Close()
    End Sub
    ''' <summary>
    ''' [WORK STEP]
    ''' </summary>
    Private Sub frmAddFlexibleProduct_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The form starts as cancelled, so closing it any way other than OK reports a cancel.
        _clickCancel = True
        'add flexible product to all group of flexible that user select and initial flexible product group 
        InitialGroupOfFlexibleProduct()


    End Sub

    Private Sub xcmdDeleteProduct_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdDeleteProduct.Click
        'user can not delete option/warning product
        If lvwAddProduct.SelectedItems.Count = 0 Then Exit Sub

        ' Rows whose column 4 is 0 cannot be deleted.
        If lvwAddProduct.SelectedItems(0).SubItems(4).Text = 0 Then Exit Sub

        Dim index As Integer
        Dim deleteAmount As Decimal
        Dim flexGroupList As GroupOfFlexible_Data
        Dim totalAmountInCurrentGroupFlex As Integer
        Dim groupNo As Integer


        ' Column 5 holds the line's index in orderForFlexibleProductList, not its list view
        ' position.
        index = lvwAddProduct.SelectedItems(0).SubItems(5).Text
        'update current add amount in group of flexible
        Dim currentProduct As FlexibleOrder_Data = orderForFlexibleProductList(index)

        ' An OrderDetailID of -1 marks a line added on this form. It is simply dropped. Lines that
        ' already existed are recorded with their ID and status so the caller can delete them.
        If currentProduct.OrderDetailID <> -1 Then
            'keep delete product flexible
            deleteFlexOrderList.Add(DeleteFlexibleOrder_Data.NewDeleteFlexibleOrder(currentProduct.OrderDetailID, currentProduct.OrderStatus))
        End If

        ' This is the group amount the line used up. For example, Amount 2 × AmountPerUnitForGroup
        ' 3 gives 6 returned to the group.
        deleteAmount = currentProduct.Amount * currentProduct.AmountPerUnitForGroup

        groupNo = currentProduct.PGroupID
        For Each flexGroupList In groupOfFlexibleSetList
            ' The loop counter works as the 0-based group position and GroupNo is 1-based, so the
            ' group found has the same PGroupID and the same position in the set.
            If groupNo = flexGroupList.PGroupID And totalAmountInCurrentGroupFlex + 1 = currentProduct.GroupNo Then
                'update rate price use for update add amount
                flexGroupList.CurrentAddAmount = flexGroupList.CurrentAddAmount - deleteAmount
                If flexGroupList.RequireAmount > 0 Then
                    'check if delete amount of this group flexible it will update left amount
                    If totalAmountInCurrentGroupFlex = currentFlexibleSetIndex Then
                        txtAmountLeft.Text = CDec(txtAmountLeft.Text) + deleteAmount
                    End If
                Else
                    'set lastDeleteAmount to 0 because this group no amount limit
                    deleteAmount = 0
                End If
                txtInputAmount.Text = Format(flexGroupList.CurrentAddAmount, FrontUtil.clsUtilData.StringFormat_Amount)
                Exit For
            End If
            totalAmountInCurrentGroupFlex = totalAmountInCurrentGroupFlex + 1
        Next flexGroupList

        'update total amount left status can add and label total left
        UpdateTotalAddAmountLeft(-deleteAmount)

        Dim i As Integer

        ' The upper bound is fixed when the loop starts, so removing rows shrinks Count below it.
        ' This guard stops the loop once i reaches the new Count, and the i = i - 1 below makes
        ' the row that moved into the freed slot get checked too.
        For i = 0 To lvwAddProduct.Items.Count - 1

            If i = lvwAddProduct.Items.Count Then
                Exit For
            End If
            Dim itemOrderIndex As Integer = lvwAddProduct.Items(i).SubItems(5).Text

            If itemOrderIndex = index Then
                lvwAddProduct.Items(i).Remove()
                i = i - 1

            ElseIf itemOrderIndex > index Then
                ' Rows after the removed entry move down by one so that column 5 still matches
                ' orderForFlexibleProductList after the RemoveAt below. For example, with entries
                ' 0..4 and entry 2 deleted, rows 3 and 4 become 2 and 3.
                lvwAddProduct.Items(i).SubItems(5).Text = itemOrderIndex - 1

            End If

        Next

        orderForFlexibleProductList.RemoveAt(index)

        ' The screen switches to the group of the removed line so it can be filled again.
        currentFlexibleSetIndex = currentProduct.GroupNo - 1
        MoveToFlexibleGroup()

    End Sub
    ''' <summary>
    ''' update amount in listview and order product list that user add product again
    ''' </summary>
    Private Sub UpdateProductAmountInListviewAndList(ByVal updateIndex As Integer, ByVal addAmount As Decimal)
        Dim flexOrderData As FlexibleOrder_Data

        Dim rowIndex As Integer
        For rowIndex = 0 To lvwAddProduct.Items.Count - 1
            If CInt(lvwAddProduct.Items(rowIndex).SubItems(5).Text) = updateIndex Then Exit For
        Next

        ' The list view row is the first row whose column 5 holds the order list index, and column 2 holds
        ' the amount. The list amount is read back from the text so that the two stay equal.
        lvwAddProduct.Items(rowIndex).SubItems(2).Text = CDbl(addAmount) + CDbl(lvwAddProduct.Items(rowIndex).SubItems(2).Text)
        flexOrderData = orderForFlexibleProductList(updateIndex)
        flexOrderData.Amount = CDec(lvwAddProduct.Items(rowIndex).SubItems(2).Text)

    End Sub
    ''' <summary>
    ''' insert data in listview, comment text and in data table (orderInModuleFromProductList)
    ''' return index of orderInModuleFromProductList that insert
    ''' </summary>
    ''' <returns>Return index of flexible product that insert in order list</returns>
    Private Function InsertFlexibleDataIntoListViewAndDataTable(ByVal productCode As String, ByVal productName As String, _
                                                       ByVal amount As Decimal, ByVal amountPerUnit As Decimal, ByVal groupNo As Integer, _
                                                       ByVal productID As Integer, ByVal salePrice As Decimal, ByVal retailPrice As Decimal, _
                                                       ByVal minPrice As Decimal, ByVal discountAllow As Integer, ByVal promoID As Integer, _
                                                       ByVal promoNID As Integer, ByVal hasServiceCharge As Integer, ByVal VATType As Integer, _
                                                       ByVal printerID As String, ByVal productSet As Integer, ByVal orderDetailID As Integer, ByVal pComGroupID As Integer, _
                                                       ByVal orderStatus As Integer, ByVal flexRequireAmount As Integer) As Integer

        Dim insertFlexData As FlexibleOrder_Data
        Dim index As Integer
        Dim itemListView As New ListViewItem
        Dim totalCommentAndInsertIndex As Integer = -1
        Dim firstInsertFlexableIndex As Integer = -1
        Dim flexOrderData As FlexibleOrder_Data
        Dim totalCommentAndProduct As Integer = 0
        Dim orderIndexInListview As Integer


        totalCommentAndInsertIndex = 0
        firstInsertFlexableIndex = 0

        'find order product for insert flexible product to order list
        For index = 0 To orderForFlexibleProductList.Count - 1
            flexOrderData = orderForFlexibleProductList(index)

            If flexOrderData.GroupNo > groupNo Then
                'keep index that group flexible more than index that we want to insert
                Exit For
            End If

            ' Each line takes one extra list view row for a non-empty CommentText plus one per
            ' CommentList entry. The list view position is therefore the list index plus the
            ' comment rows seen so far.
            If flexOrderData.CommentText <> "" Then
                totalCommentAndProduct = totalCommentAndProduct + 1
            End If

            totalCommentAndProduct = totalCommentAndProduct + flexOrderData.CommentList.Count

            totalCommentAndInsertIndex = index + 1 + totalCommentAndProduct
            firstInsertFlexableIndex = index + 1

        Next index

        ' - insert data into listview
        If firstInsertFlexableIndex <> -1 Then
            'find new order line number in listview for update order
            For index = 0 To lvwAddProduct.Items.Count - 1
                orderIndexInListview = lvwAddProduct.Items(index).SubItems(5).Text

                ' Rows at or after the insertion point shift up by one before the new entry goes
                ' into the list, which keeps column 5 aligned with the list index.
                If orderIndexInListview >= firstInsertFlexableIndex Then
                    lvwAddProduct.Items(index).SubItems(5).Text = orderIndexInListview + 1
                End If
            Next
        Else
            ' An empty list puts the first line at index 0.
            firstInsertFlexableIndex = orderForFlexibleProductList.Count
        End If
        'insert product in flex set to listview
        InsertDataIntoListview(totalCommentAndInsertIndex, orderStatus, productName, amount, salePrice, groupNo, firstInsertFlexableIndex, 0)

        insertFlexData = FlexibleOrder_Data.NewFlexibleData(orderDetailID, productID, productCode, productName, amount, amountPerUnit, salePrice, retailPrice, minPrice, _
                                                    discountAllow, promoID, promoNID, VATType, hasServiceCharge, printerID, productSet, orderStatus, pComGroupID, groupNo, _
                                                   0, 0, flexRequireAmount)

        'insert into data table
        If firstInsertFlexableIndex = -1 Then
            'in the case that do not have any comment or cannot find comment data it will add new product at the end
            orderForFlexibleProductList.Add(insertFlexData)
            firstInsertFlexableIndex = orderForFlexibleProductList.Count - 1
        Else
            'in the case that have comment will insert data where we can find comment of this transdetail
            orderForFlexibleProductList.Insert(firstInsertFlexableIndex, insertFlexData)
        End If
        lvwAddProduct.SelectedItems.Clear()
        For index = 0 To lvwAddProduct.Items.Count - 1
            If CInt(lvwAddProduct.Items(index).SubItems(5).Text) = firstInsertFlexableIndex Then Exit For
        Next
        lvwAddProduct.Items(index).Selected = True
        lvwAddProduct.HideSelection = False

        ' This returns the list index of the new line, whose list view row is left
        ' selected.
        Return firstInsertFlexableIndex

    End Function

#Region "Designer"

#End Region


End Class
