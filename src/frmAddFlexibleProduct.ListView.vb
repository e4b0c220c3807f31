' Builds the state of the flexible-product form: the set groups, the order rows in the list view
' and the comment rows under each ordered item. InitialGroupOfFlexibleProduct runs first. It
' clears the shared lists and loads the groups for the flexible product. For a new order it adds
' the fixed (group 0) items; when editing it reloads the stored order lines instead. It then sets
' up group navigation and the add button. When editing, it hands one comment string per loaded
' line to InitialFlexibleCommentIntoList, which reads the stored comment rows and calls
' InsertFlexibleCommentDataIntoListViewAndDataTable for each saved order. That method places its
' rows through InsertDataIntoListview, whose hidden columns (group, index in
' orderForFlexibleProductList, comment flag) are what it later matches on.
Imports POSTypeClass
Imports MyXPButton
Imports XPTable.Models
Imports POSDBSQLFront
Imports pRoMiSeUtil
Imports FrontUtil
Imports FrontUtil.clsUtilData

Partial Friend Class frmAddFlexibleProduct
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one list-view row and puts it at insertAt, or appends it when insertAt is -1, then
    ''' scrolls it into view. After the item text, the sub-items are: 1 name, 2 amount, 3 price, 4
    ''' group number, 5 index into orderForFlexibleProductList, and 6 a flag. The flag is "1" for
    ''' smart-card and smart-phone types and "0" otherwise.
    ''' InsertFlexibleCommentDataIntoListViewAndDataTable reads columns 5 and 6 to find an order's
    ''' rows, so the column order must stay as it is.
    ''' </summary>
    Private Sub InsertDataIntoListview(ByVal insertAt As Integer, ByVal orderStatus As Integer, ByVal productName As String, ByVal amount As Decimal, _
                ByVal salePrice As Decimal, ByVal groupNo As Integer, ByVal indexInList As Integer, ByVal productType As Integer)
        Dim lsvItem As New System.Windows.Forms.ListViewItem

        ' Smart-phone and smart-card rows get no status icon. Other rows show image 0 while
        ' waiting and image 1 once printed or moved to print; free and return-to-stock rows get no
        ' icon.
        Select Case productType
            Case ProductStructureType.ConditionProductSmartPhone, ProductStructureType.ConditionProductSmartCard

            Case Else
                Select Case orderStatus
                    Case OrderStatusCode.OrderStatusWait
                        lsvItem.ImageIndex = 0
                    Case OrderStatusCode.OrderStatusFree
                    Case OrderStatusCode.OrderStatusReturnToStock
                    Case OrderStatusCode.OrderStatusPrint
                        lsvItem.ImageIndex = 1
                    Case OrderStatusCode.OrderStatusMovedToPrint
                        lsvItem.ImageIndex = 1
                End Select
        End Select

        lsvItem.SubItems.Add(productName)

        ' Smart-phone rows, which carry free-text comments, leave amount and price blank so the
        ' text stands alone; smart-card rows still show both.
        Select Case productType
            Case ProductStructureType.ConditionProductSmartPhone
                lsvItem.SubItems.Add("")
                lsvItem.SubItems.Add("")
            Case Else
                lsvItem.SubItems.Add(Format(amount, clsUtilData.StringFormat_Amount))
                lsvItem.SubItems.Add(Format(salePrice, clsUtilData.StringFormat_Price))
        End Select

        ' Group number and list index are stored as text, so readers convert them back before
        ' comparing, as the comment method does with CDbl.
        lsvItem.SubItems.Add(groupNo)
        lsvItem.SubItems.Add(indexInList)

        Select Case productType
            Case ProductStructureType.ConditionProductSmartCard, ProductStructureType.ConditionProductSmartPhone
                lsvItem.SubItems.Add(1)
            Case Else
                lsvItem.SubItems.Add(0)
        End Select

        ' -1 means append at the end; any other value must be a valid position from 0 to
        ' Items.Count.
        If insertAt = -1 Then
            lvwAddProduct.Items.Add(lsvItem)
            lvwAddProduct.EnsureVisible(lvwAddProduct.Items.Count - 1)
        Else
            lvwAddProduct.Items.Insert(insertAt, lsvItem)
            lvwAddProduct.EnsureVisible(insertAt)
        End If

    End Sub

    ''' <summary>
    ''' Replaces the comment rows shown under the order at indexInList in
    ''' orderForFlexibleProductList and stores the new comments on that order. The order's existing
    ''' rows flagged "1" are removed, and the insert point is set just after its last row flagged
    ''' "0". Each comment from commentList is then inserted there with a " -" prefix, followed by
    ''' commentText as a smart-phone-type row when the text is not empty.
    ''' </summary>
    Private Sub InsertFlexibleCommentDataIntoListViewAndDataTable(ByVal indexInList As Integer, ByVal commentText As String, ByVal commentList As List(Of OrderCommentDetail_Data))
        Dim lsvItem As New System.Windows.Forms.ListViewItem
        Dim firstInsertAt As Integer, x As Integer
        Dim productName As String
        Dim flexiNewOrder As FlexibleOrder_Data
        Dim commentData As OrderCommentDetail_Data
        Dim selectedItemStatus As String

        flexiNewOrder = orderForFlexibleProductList.Item(indexInList)
        firstInsertAt = -1
        ' The upper bound is fixed when the loop starts, so removals shrink the count below it;
        ' the check on the next line stops the loop before it reads past the end.
        For x = 0 To lvwAddProduct.Items.Count - 1
            If x = lvwAddProduct.Items.Count Then Exit For
            If CDbl(lvwAddProduct.Items.Item(x).SubItems(5).Text) = indexInList Then
                selectedItemStatus = lvwAddProduct.Items(x).SubItems(6).Text

                If selectedItemStatus = "0" Then  'Product in Flexible set
                    ' Later matches move the point further on, so it ends after the order's last
                    ' flag-"0" row. Example: product rows at 3 and 4 give firstInsertAt 5.
                    firstInsertAt = x + 1
                ElseIf selectedItemStatus = "1" Then  'Comment in Normal Product
                    lvwAddProduct.Items.Item(x).Remove()
                    ' Stepping back one makes the next pass look at the row that slid into the
                    ' removed slot, so it is not skipped.
                    x = x - 1
                End If
            End If
        Next x
        If x = -1 Then firstInsertAt = lvwAddProduct.Items.Count

        For Each commentData In commentList
            productName = " -" + commentData.CommentName
            ' The comment's own CommentType is passed as the product type. It decides the row's
            ' flag, and so whether the next call for this order removes that row.
            InsertDataIntoListview(firstInsertAt, OrderStatusCode.OrderStatusWait, productName, commentData.Amount, _
                commentData.Price, flexiNewOrder.GroupNo, indexInList, commentData.CommentType)
            ' Each insert pushes later rows down, so the position advances to keep the comments in
            ' list order.
            firstInsertAt = firstInsertAt + 1
        Next
        If commentText <> "" Then
            productName = " -" + commentText
            InsertDataIntoListview(firstInsertAt, OrderStatusCode.OrderStatusWait, productName, 1, _
            0, flexiNewOrder.GroupNo, indexInList, ProductStructureType.ConditionProductSmartPhone)
            firstInsertAt = firstInsertAt + 1
        End If

        ' The order keeps the latest list and text, overwriting any it held before.
        flexiNewOrder.CommentList = commentList
        flexiNewOrder.CommentText = commentText
    End Sub

    ''' <summary>
    ''' Clears and rebuilds the form's group and order state for _flexProductID. Groups with
    ''' SetGroupNo 0 are fixed parts, added straight to the order only when it is new. Groups above
    ''' 0 become entries in groupOfFlexibleSetList with a required pick count, which is summed into
    ''' totalAddAmountProductLeft for a new order. When _updateOrderDetailID is set, the stored
    ''' order lines are loaded instead. The method ends by setting up the group panel, the product
    ''' buttons and the add button.
    ''' </summary>
    Private Sub InitialGroupOfFlexibleProduct()
        Dim groupOfFlexDT As DataTable
        Dim i As Integer
        Dim groupCurrentAddAmount As Decimal
        Dim amount As Decimal
        Dim printStartFrom As Integer
        Dim FlexibleProductTable As DataTable
        Dim j As Integer
        Dim groupRequireAmount As Integer
        Dim priceAndPromotion As ProductPriceAndPromotion_Data
        Dim inputBox As frmInsertProductPrice
        Dim insertToErrorDetail, errorDetailText As String
        Dim hasServiceCharge As Integer
        Dim buttonProduct As MyXPButton.MyXPButton
        Dim useSet3ForBRAROLIO As Boolean

        ' The shared lists and the remaining-pick total are cleared first, so a repeat call keeps
        ' nothing from an earlier load.
        orderForFlexibleProductList = New List(Of FlexibleOrder_Data)
        groupOfFlexibleSetList = New List(Of GroupOfFlexible_Data)
        deleteFlexOrderList = New List(Of DeleteFlexibleOrder_Data)
        totalAddAmountProductLeft = 0

        groupOfFlexDT = POSProductSQL.GetGroupOfFlexible(clsVariable.POSDBUtil, clsVariable.POSConn, _flexProductID, _transDetail.SaleDate, _addSaleMode)

        'If Add Normal Mode have no set normal, check whether that flexible is have set size or not
        Select Case _addSaleMode
            Case ProductSaleModeCode.NormalMode
            Case Else
                ' A non-normal sale mode with no groups falls back to the normal-mode groups for
                ' the same product and date.
                If groupOfFlexDT.Rows.Count = 0 Then 'if flexible normal mode not have set normal then search value in flexible size
                    groupOfFlexDT = POSProductSQL.GetGroupOfFlexible(clsVariable.POSDBUtil, clsVariable.POSConn, _flexProductID, _transDetail.SaleDate, ProductSaleModeCode.NormalMode)
                End If
        End Select

        For i = 0 To groupOfFlexDT.Rows.Count - 1
            Select Case groupOfFlexDT.Rows(i).Item("SetGroupNo")
                Case 0  'All Other Part
                    ' Fixed parts are built only for a new order; when editing, the stored lines
                    ' loaded further down take their place.
                    If _updateOrderDetailID = -1 Then
                        ' One price object serves every product in the group. RetailPrice is set
                        ' again for each row, and the other fields are either zeroed or replaced
                        ' by the calculated result.
                        priceAndPromotion = New ProductPriceAndPromotion_Data
                        FlexibleProductTable = POSProductSQL.GetProductInFlexible(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                    groupOfFlexDT.Rows(i).Item("PGroupID"), _flexProductID, _transDetail.SaleDate, _
                                                                    groupOfFlexDT.Rows(i).Item("SaleMode"))
                        'Check Set Size Column is exist and don't have Size Row but have row in set Normal
                        Select Case groupOfFlexDT.Rows(i).Item("SaleMode")
                            Case ProductSaleModeCode.NormalMode
                            Case Else
                                ' The same fallback applies per group: an empty product list for
                                ' the group's sale mode is read again in normal mode.
                                If FlexibleProductTable.Rows.Count = 0 Then
                                    FlexibleProductTable = POSProductSQL.GetProductInFlexible(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                    groupOfFlexDT.Rows(i).Item("PGroupID"), _flexProductID, _transDetail.SaleDate, _
                                                                    ProductSaleModeCode.NormalMode)
                                End If
                        End Select
                        SetProductNameBaseOnCurrentLanguageID(CurrentLangIDFor.Report, FlexibleProductTable)

                        'Set Product name by Sale Mode
                        SetProductNameBySaleModeForAddProductSizeAndFlexible(FlexibleProductTable, _addSaleMode)

                        For j = 0 To FlexibleProductTable.Rows.Count - 1
                            ' Only ProductSet values 0 and 1 are added; rows with any other value
                            ' are skipped.
                            Select Case FlexibleProductTable.Rows(j).Item("ProductSet")
                                Case 0, 1
                                    ' With FlexibleIncludePrice 1 the price comes from the
                                    ' flexible table, otherwise from the product's own price. A
                                    ' null product price becomes -1, meaning no price is set.
                                    If FlexibleProductTable.Rows(j).Item("FlexibleIncludePrice") = 1 Then
                                        priceAndPromotion.RetailPrice = FlexibleProductTable.Rows(j).Item("FlexibleProductPrice")
                                    Else
                                        If IsDBNull(FlexibleProductTable.Rows(j).Item("ProductPrice")) Then
                                            priceAndPromotion.RetailPrice = -1
                                        Else
                                            priceAndPromotion.RetailPrice = FlexibleProductTable.Rows(j).Item("ProductPrice")
                                        End If
                                    End If

                                    ' A -1 price asks the user to type one, and a dialog that
                                    ' still returns -1 leaves the price at 0. Example: a null
                                    ' ProductPrice and a typed 45 give RetailPrice 45.
                                    If priceAndPromotion.RetailPrice = -1 Then
                                        inputBox = New frmInsertProductPrice(clsVariable, frmInsertProductPrice.DisplayInsertFor.ForProductPrice, "", 0)
                                        inputBox.ShowDialog()

                                        priceAndPromotion.RetailPrice = inputBox.ProductPrice
                                        inputBox.Dispose()
                                        If priceAndPromotion.RetailPrice = -1 Then priceAndPromotion.RetailPrice = 0
                                    End If

                                    Select Case FlexibleProductTable.Rows(j).Item("FlexibleIncludePrice")
                                        Case 0  'Not Insert Product Price in Flexible Table
                                            priceAndPromotion.SalePrice = 0
                                            priceAndPromotion.MinimumPrice = 0
                                            priceAndPromotion.DiscountAllow = 0
                                            priceAndPromotion.PromotionPriceID = 0
                                            priceAndPromotion.PromotionNPriceID = 0
                                            hasServiceCharge = 0
                                        Case 1  'Insert Product Price in Flexible Table
                                            ' Only included-price items get a real sale price,
                                            ' promotion and service charge, calculated from the
                                            ' retail price found above. The object returned
                                            ' replaces the shared one.
                                            priceAndPromotion = CalculateProductPriceAndPromotionWhenAddNewProduct(clsVariable, _
                                                                                FlexibleProductTable.Rows(j).Item("ProductID"), _
                                                                                _addSaleMode, priceAndPromotion.RetailPrice, _
                                                                                _transDetail.OpenTime, POSProductPriceRoundType, False)

                                            hasServiceCharge = FlexibleProductTable.Rows(j).Item("HasServiceCharge")

                                            ' Each included-price item writes a detail line with
                                            ' the transaction, product and resulting price to the
                                            ' error-detail table.
                                            insertToErrorDetail = "Product In Flexible Product Include Price : " & _
                                                "TransactionID = " & _transDetail.TransactionID & _
                                                ", ComputerID = " & _transDetail.ComputerID & _
                                                ", Product In Flex ID = " & FlexibleProductTable.Rows(j).Item("ProductID") & _
                                                ", Flexible ProductID = " & _flexProductID & _
                                                " Product Price = " & priceAndPromotion.SalePrice & _
                                                ", PromotionPriceID = " & priceAndPromotion.PromotionPriceID & _
                                                ", FlexibleProductIncludePrice = 1 "
                                            POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, insertToErrorDetail)
                                        ' Values other than 0 and 1 are treated like 0, but a line
                                        ' recording the unexpected value is also written.
                                        Case Else
                                            priceAndPromotion.SalePrice = 0
                                            priceAndPromotion.MinimumPrice = 0
                                            priceAndPromotion.DiscountAllow = 0
                                            priceAndPromotion.PromotionPriceID = 0
                                            priceAndPromotion.PromotionNPriceID = 0
                                            hasServiceCharge = 0

                                            errorDetailText = "Product In Flexible Product Include Price : " & _
                                                "TransactionID = " & _transDetail.TransactionID & _
                                                ", ComputerID = " & _transDetail.ComputerID & _
                                                ", Product In Flex ID = " & FlexibleProductTable.Rows(j).Item("ProductID") & _
                                                ", Flexible ProductID = " & _flexProductID & _
                                                " Product Price = 0, PromotionPriceID = 0" & _
                                                ", FlexibleProductIncludePrice = " & FlexibleProductTable.Rows(j).Item("FlexibleIncludePrice")
                                            POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, errorDetailText)
                                    End Select

                                    ' printStartFrom goes in the argument slot that the edit path
                                    ' fills with OrderStatusID. It is 2 when this computer prints
                                    ' to the kitchen and 1 otherwise, for supermarket, restaurant
                                    ' and bar interfaces. Other interfaces keep the previous
                                    ' value, which is 0 on the first item.
                                    Select Case POSCurrentInterface
                                        Case ShopType.Supermarket
                                            If POSComputerProperty.Item("PrintToKitchen") = 1 Then
                                                printStartFrom = 2
                                            Else
                                                printStartFrom = 1
                                            End If
                                        Case ShopType.Restaurant, ShopType.Bar
                                            If POSComputerProperty.Item("PrintToKitchen") = 1 Then
                                                printStartFrom = 2
                                            Else
                                                printStartFrom = 1
                                            End If
                                        Case Else
                                    End Select

                                    ' A null PrinterID is written back into the row as "-1" before
                                    ' the row is passed on.
                                    If IsDBNull(FlexibleProductTable.Rows(j).Item("PrinterID")) Then FlexibleProductTable.Rows(j).Item("PrinterID") = "-1"

                                    ' Copy-of-add-amount multiplies the per-set amount by the
                                    ' number being added. Example: ProductAmount 2 with
                                    ' _addProductAmount 3 gives 6, while normal and buffet keep 2.
                                    ' Any other type keeps the previous row's amount.
                                    Select Case _addFlexibleType
                                        Case FlexibleAddProductType.NormalFlexible
                                            amount = FlexibleProductTable.Rows(j).Item("ProductAmount")
                                        Case FlexibleAddProductType.BuffetProduct
                                            amount = FlexibleProductTable.Rows(j).Item("ProductAmount")
                                        Case FlexibleAddProductType.NotAddFlexibleAsCopyOfAddAmount
                                            amount = FlexibleProductTable.Rows(j).Item("ProductAmount") * _addProductAmount
                                    End Select

                                    ' -1 is the order detail ID of a line not yet saved, and the
                                    ' last argument, the require amount, is 0 for fixed parts.
                                    InsertFlexibleDataIntoListViewAndDataTable(FlexibleProductTable.Rows(j).Item("ProductCode"),
                                                FlexibleProductTable.Rows(j).Item("ProductName"), amount,
                                                FlexibleProductTable.Rows(j).Item("ProductAmount"),
                                                groupOfFlexDT.Rows(i).Item("SetGroupNo"), FlexibleProductTable.Rows(j).Item("ProductID"),
                                                priceAndPromotion.SalePrice, priceAndPromotion.RetailPrice, priceAndPromotion.MinimumPrice,
                                                priceAndPromotion.DiscountAllow, priceAndPromotion.PromotionPriceID,
                                                priceAndPromotion.PromotionNPriceID, hasServiceCharge, FlexibleProductTable.Rows(j).Item("VATType"),
                                                FlexibleProductTable.Rows(j).Item("PrinterID"), FlexibleProductTable.Rows(j).Item("ProductSet"),
                                                -1, groupOfFlexDT.Rows(i).Item("PGroupID"), printStartFrom, 0)

                            End Select
                        Next
                    End If

                Case Is > 0   'Other Set In Flexible
                    ' An unnamed group is shown under its number.
                    If IsDBNull(groupOfFlexDT.Rows(i).Item("SetGroupName")) Then groupOfFlexDT.Rows(i).Item("SetGroupName") = groupOfFlexDT.Rows(i).Item("SetGroupNo")
                    ' Required picks scale the same way as amounts: 2 per set with 3 sets added
                    ' under copy-of-add-amount gives 6.
                    Select Case _addFlexibleType
                        Case FlexibleAddProductType.NormalFlexible
                            groupRequireAmount = groupOfFlexDT.Rows(i).Item("RequireAddAmountForProduct")
                        Case FlexibleAddProductType.BuffetProduct
                            groupRequireAmount = groupOfFlexDT.Rows(i).Item("RequireAddAmountForProduct")
                        Case FlexibleAddProductType.NotAddFlexibleAsCopyOfAddAmount
                            groupRequireAmount = groupOfFlexDT.Rows(i).Item("RequireAddAmountForProduct") * _addProductAmount
                    End Select

                    ' Only non-negative requirements count toward the picks still needed, so a
                    ' group with -1 never blocks the add button. A new order starts the last
                    ' argument at 0. When editing it starts at groupRequireAmount, so the group counts as already
                    ' filled.
                    If _updateOrderDetailID = -1 Then
                        ' Insert into Flexible Group
                        If groupRequireAmount >= 0 Then totalAddAmountProductLeft = totalAddAmountProductLeft + groupRequireAmount
                        groupCurrentAddAmount = 0
                    Else
                        groupCurrentAddAmount = groupRequireAmount
                    End If

                    ' Groups are appended in table order. The edit path later matches a stored
                    ' line to a group when the group's list position plus one equals the line's
                    ' SetGroupNo.
                    groupOfFlexibleSetList.Add(GroupOfFlexible_Data.NewGroupOfFlexibleProduct(groupOfFlexDT.Rows(i).Item("SetGroupName"),
                                   groupOfFlexDT.Rows(i).Item("PGroupID"), groupOfFlexDT.Rows(i).Item("SetGroupNo"),
                                   groupOfFlexDT.Rows(i).Item("SaleMode"), groupRequireAmount, groupCurrentAddAmount))
            End Select
        Next i

        ' In edit mode the stored lines of the order are loaded, along with one comment string per
        ' line.
        If _updateOrderDetailID <> -1 Then
            Dim dt As DataTable

            ' Starts empty and grows by one for each loaded line, so its index follows the row
            ' order in dt.
            Dim commentText(-1) As String
            Dim requireAmount As Integer
            Dim flexInGroup As GroupOfFlexible_Data

            dt = POSOrderMySQL.GetOrderForEditFlexibleProduct(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                        _transDetail.TransactionID, _transDetail.ComputerID, _updateOrderDetailID, _
                                                        GetCurrentLangIDForProductName, dtOrderProductSetLinkField)

            'Set Product name by Sale Mode
            SetProductNameBySaleModeForAddProductSizeAndFlexible(dt, _addSaleMode)

            For i = 0 To dt.Rows.Count - 1
                Select Case _addFlexibleType
                    Case FlexibleAddProductType.NormalFlexible
                        ' Normal flexible orders store the total for all sets, so it is divided
                        ' back to one set: a stored 6 with _addProductAmount 3 shows as 2.
                        If _addProductAmount > 1 Then
                            amount = dt.Rows(i).Item("Amount") / _addProductAmount
                        Else
                            amount = dt.Rows(i).Item("Amount")
                        End If
                    Case FlexibleAddProductType.BuffetProduct
                        amount = dt.Rows(i).Item("Amount")
                    Case FlexibleAddProductType.NotAddFlexibleAsCopyOfAddAmount
                        amount = dt.Rows(i).Item("Amount")
                End Select

                requireAmount = 0
                ' A line in a group whose RequireAmount is -1 keeps its stored amount undivided
                ' and carries -1 as its require amount; all other lines pass 0. A match needs the
                ' same PGroupID, and the group's position in groupOfFlexibleSetList plus one must
                ' equal the line's SetGroupNo.
                If dt.Rows(i).Item("SetGroupNo") > 0 Then
                    For j = 0 To groupOfFlexibleSetList.Count - 1
                        flexInGroup = groupOfFlexibleSetList.Item(j)
                        If flexInGroup.PGroupID = dt.Rows(i).Item("PGroupID") And _
                            dt.Rows(i).Item("SetGroupNo") = j + 1 And _
                            flexInGroup.RequireAmount = -1 Then

                            amount = dt.Rows(i).Item("Amount")
                            requireAmount = CInt(flexInGroup.RequireAmount)
                            Exit For
                        End If
                    Next j
                End If

                If IsDBNull(dt.Rows(i).Item("PrinterID")) Then dt.Rows(i).Item("PrinterID") = "-1"
                InsertFlexibleDataIntoListViewAndDataTable(dt.Rows(i).Item("ProductCode"), dt.Rows(i).Item("ProductName"), amount, _
                                                            dt.Rows(i).Item("AmountInFlexiblePerUnit"), dt.Rows(i).Item("SetGroupNo"), dt.Rows(i).Item("ProductID"), _
                                                            dt.Rows(i).Item("Price"), dt.Rows(i).Item("RetailPrice"), _
                                                            dt.Rows(i).Item("MinimumPrice"), dt.Rows(i).Item("DiscountAllow"), _
                                                            dt.Rows(i).Item("PromotionPriceID"), dt.Rows(i).Item("PromotionNPriceID"), _
                                                            dt.Rows(i).Item("HasServiceCharge"), dt.Rows(i).Item("VATType"), _
                                                            dt.Rows(i).Item("PrinterID"), dt.Rows(i).Item("ProductSetType"), _
                                                            dt.Rows(i).Item("OrderDetailID"), dt.Rows(i).Item("PGroupID"), _
                                                            dt.Rows(i).Item("OrderStatusID"), requireAmount)

                ' Null comments become empty strings so that Trim receives a string.
                If IsDBNull(dt.Rows(i).Item("Comment")) Then dt.Rows(i).Item("Comment") = ""
                ReDim Preserve commentText(commentText.Length)
                commentText(commentText.Length - 1) = Trim(dt.Rows(i).Item("Comment"))

            Next

            ' The array is read by position against orderForFlexibleProductList, so each loaded
            ' line must match the order entry at the same index.
            InitialFlexibleCommentIntoList(commentText)

            ' When editing, the add button is enabled whatever picks remain.
            xcmdAddFlexibleProduct.Enabled = True
        Else
            ' For a new order, adding is allowed only once no required picks remain. With no set
            ' groups the total stays 0 and the button is enabled at once.
            If totalAddAmountProductLeft = 0 Then
                xcmdAddFlexibleProduct.Enabled = True
            Else
                xcmdAddFlexibleProduct.Enabled = False
            End If
        End If

        ' Group paging is shown only when there are two or more set groups, and the first group is
        ' loaded straight away.
        Select Case groupOfFlexibleSetList.Count
            Case Is <= 1
                xcmdPreviousGroup.Visible = False
                xcmdNextGroup.Visible = False
                pnlSetGroup.Visible = False
            Case Is > 1
                pnlSetGroup.Visible = True
                xcmdPreviousGroup.Visible = True
                xcmdNextGroup.Visible = True
                Call LoadFlexibleSetGroup(0)
        End Select

        ' When there is any set group, the first one becomes current and MoveToFlexibleGroup shows
        ' its products.
        If groupOfFlexibleSetList.Count > 0 Then
            currentFlexibleSetIndex = 0
            Call MoveToFlexibleGroup()
        Else
            buttonProduct = xcmdProduct1
            ' Otherwise 68 product buttons, starting at xcmdProduct1 and following the panel's tab
            ' order, are shown blank and disabled with Tag -1.
            For i = 0 To 67
                buttonProduct.Visible = True
                buttonProduct.Enabled = False
                buttonProduct.ButtonColorA = DefaultButtonColorA
                buttonProduct.Text = ""
                buttonProduct.Tag = -1
                buttonProduct = pnlFlexibleProduct.GetNextControl(buttonProduct, True)
            Next
            xcmdAddFlexibleProduct.Enabled = True
            xcmdPreviousProduct.Enabled = False
            xcmdNextProduct.Enabled = False
            pnlSetGroup.Visible = False

        End If

        ' For MelreVan the group panel is hidden again unless at least one group has a
        ' RequireAmount of 0 or less.
        If POSMainSystemCompany = MainSystemForCompany.MelreVan AndAlso _
            pnlSetGroup.Visible = True Then
            ' Example: groups requiring 2 and 3 hide the panel, while a group requiring -1 or 0
            ' keeps it visible.
            useSet3ForBRAROLIO = False
            For i = 0 To groupOfFlexibleSetList.Count - 1
                If groupOfFlexibleSetList(i).RequireAmount <= 0 Then
                    useSet3ForBRAROLIO = True
                    Exit For
                End If
            Next
            If useSet3ForBRAROLIO = False Then
                pnlSetGroup.Visible = False
                xcmdPreviousGroup.Visible = False
                xcmdNextGroup.Visible = False
            End If
        End If
    End Sub


    ''' <summary>
    ''' Loads the stored comments for every saved order line and shows them under their rows. It
    ''' collects the OrderDetailIDs above 0 into one comma list and queries all their comments at
    ''' once. Then, for each saved order, it picks the rows whose CommentForOrderID matches. It
    ''' passes those rows, with that order's text from commentTextForEachOrder, to
    ''' InsertFlexibleCommentDataIntoListViewAndDataTable.
    ''' </summary>
    Private Sub InitialFlexibleCommentIntoList(ByVal commentTextForEachOrder() As String)
        Dim transFlexibleDT As DataTable, commentList As List(Of OrderCommentDetail_Data), flexOrder As FlexibleOrder_Data
        Dim dr() As DataRow
        Dim i, j As Integer, flexOrderDetailString As String = ""
        Dim commentText As String

        For Each flexOrder In orderForFlexibleProductList
            If flexOrder.OrderDetailID > 0 Then
                flexOrderDetailString = flexOrderDetailString & CStr(flexOrder.OrderDetailID) & ", "
            End If
        Next

        ' With no saved lines there is nothing to query, so the method stops before building the
        ' query.
        If flexOrderDetailString = "" Then
            Exit Sub
        End If

        ' The last two characters, the trailing ", ", are cut: "12, 15, " becomes "12, 15".
        transFlexibleDT = POSOrderMySQL.GetCommentForGroupOfOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                  _transDetail.TransactionID, _transDetail.ComputerID, _
                                                  Mid(flexOrderDetailString, 1, Len(flexOrderDetailString) - 2))
        For i = 0 To orderForFlexibleProductList.Count - 1
            flexOrder = orderForFlexibleProductList.Item(i)
            If flexOrder.OrderDetailID > 0 Then
                commentList = New List(Of OrderCommentDetail_Data)

                dr = transFlexibleDT.Select("CommentForOrderID = " & flexOrder.OrderDetailID)

                For j = 0 To dr.Length - 1
                    ' The price passed here is the line total: a unit price of 10 with amount 2 is
                    ' stored as 20.
                    commentList.Add(OrderCommentDetail_Data.NewCommentDetailData(dr(j).Item("ProductID"), dr(j).Item("ProductCode"),
                                                   dr(j).Item("ProductSetType"), dr(j).Item("ProductName"),
                                                   dr(j).Item("Amount"), dr(j).Item("Price") * dr(j).Item("Amount"),
                                                   dr(j).Item("RetailPrice"), dr(j).Item("MinimumPrice"),
                                                   dr(j).Item("DiscountAllow"), dr(j).Item("VATType"),
                                                   dr(j).Item("PromotionPriceID"), dr(j).Item("PromotionNPriceID"),
                                                   dr(j).Item("HasServiceCharge"), dr(j).Item("OrderStatusID"),
                                                   dr(j).Item("PrintStatus"), dr(j).Item("RequireAddAmountForProduct")))
                Next j
                ' The text is indexed by i, the order's position in orderForFlexibleProductList.
                commentText = Trim(commentTextForEachOrder(i))
                ' Orders with neither comment rows nor text are skipped, so their list rows stay
                ' as they are.
                If commentList.Count <> 0 Or commentText <> "" Then InsertFlexibleCommentDataIntoListViewAndDataTable(i, commentText, commentList)
            End If
        Next
    End Sub

End Class
