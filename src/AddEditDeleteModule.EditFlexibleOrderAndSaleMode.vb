' Edits flexible (component-selecting) orders, converts order comments between two list shapes,
' moves orders to another sale mode and turns product search results into list items.
' EditOrderDetailForFlexibleProduct loads the product's master row and shows the flexible product
' dialog. If the user confirms, it saves the dialog's delete and add/update lists through
' AddOrUpdateFlexibleProduct. ChangeOrderSaleMode works in four phases: it checks each product
' against the target mode, reprices the orders in memory, writes everything in one retried
' serializable transaction, and then copies the new prices into transDetail and refreshes it.
' InsertSearchProductInToList first runs the countdown-stock annotation, when that stock type is
' configured, and then builds the result list. The shared settings read from clsUtilData decide
' rounding and stock behaviour.
Imports FrontUtil
Imports pRoMiSeUtil
Imports pRoMiSeStaffQueue

Imports C1.Win.C1Ribbon



Partial Module AddEditDeleteModule

#Region "Edit order"

    ''' <summary>
    ''' Returns False only when the order is a free product (set type -6) or when saving the
    ''' dialog's changes fails. Set types 6, 7 and every other value go on to the dialog.
    ''' refreshData is True only after a confirmed dialog that saved successfully, and False after a
    ''' cancel.
    ''' </summary>
    Friend Function EditOrderDetailForFlexibleProduct(ByVal clsVariable As ClassGlobalVariable, _
                                                      ByVal editFlexibleOrder As POSTypeClass.Data_OrderDetail, _
                                                      ByRef transDetail As POSTypeClass.Data_TransactionDetail, _
                                                      ByRef refreshData As Boolean, ByRef resultText As String) As Boolean
        ' The Case 6, 7 branch is empty, so these types just fall out of the Select and continue
        ' to the dialog.
        Select Case editFlexibleOrder.iProductSetType
            Case 6, 7 'Normal Product Case
            Case -6 'Free Product 
                ' The free product case stops here before any database read, and the message is
                ' taken from language entry 5, 33.
                resultText = POSLanguageFunction.GetLanguageText(5, 33, "ไม่สามารถให้แก้ไขรายการนี้ได้เนื่องจากไม่ใช่สินค้าที่สามารถเลือกได้")
                Return False
            ' Unrecognised set types are not rejected, so they are edited the same way as 6 and 7.
            Case Else
                'Unknown Case
        End Select

        ' The code reads Rows(0) of this table throughout without checking it, so the product must
        ' exist. An empty result raises an exception at the dialog construction.
        Dim flexibleDetailDS As DataTable = POSDBSQLFront.POSProductSQL.GetProductDetail(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                  editFlexibleOrder.iProductID)
        Dim flexibleType As FlexibleAddProductType = GetFlexibleAddProductType(clsVariable, editFlexibleOrder.iProductID)
        ' CInt rounds the order amount to a whole number, with halves going to even: 2.5 becomes 2
        ' and 3.5 becomes 4. The dialog also receives transDetail, the existing order ID and its
        ' comment.
        Using frmFlexible As New frmAddFlexibleProduct(clsVariable, CInt(flexibleDetailDS.Rows(0).Item("ProductID")), CInt(flexibleDetailDS.Rows(0).Item("ProductSet")), CStr(flexibleDetailDS.Rows(0).Item("ProductName")), editFlexibleOrder.iSaleMode, CInt(editFlexibleOrder.fAmount), flexibleType, transDetail, editFlexibleOrder.iOrderID, editFlexibleOrder.szOrderComment)
        frmFlexible.ShowDialog()
        ' ClickCancel False means the user confirmed the dialog. Only then is anything written.
        If frmFlexible.ClickCancel = False Then

            ' A null PrinterID is replaced with an empty string, because the CStr call below would
            ' throw on DBNull.
            If IsDBNull(flexibleDetailDS.Rows(0).Item("PrinterID")) = True Then flexibleDetailDS.Rows(0).Item("PrinterID") = ""
            Dim newOrderID As Integer
            Dim totalChange As Decimal
            ' The existing order ID is passed together with the dialog's delete and add/update
            ' lists, so the save works against this order. newOrderID and totalChange are filled
            ' by the call but not used afterwards.
            If AddOrUpdateFlexibleProduct(clsVariable, newOrderID, _
                                        editFlexibleOrder.iSeatID, _
                                        editFlexibleOrder.iGroupNo, _
                                        editFlexibleOrder.iSaleMode, _
                                        frmFlexible.DeleteFlexibleOrderList, _
                                        frmFlexible.AddOrUpdateFlexibleProductList, _
                                        editFlexibleOrder.iProductID, _
                                        CStr(flexibleDetailDS.Rows(0).Item("ProductCode")), _
                                        CStr(flexibleDetailDS.Rows(0).Item("ProductName")), _
                                        flexibleType, _
                                        CInt(flexibleDetailDS.Rows(0).Item("VATType")), _
                                        editFlexibleOrder.fAmount, _
                                        CInt(flexibleDetailDS.Rows(0).Item("ProductSet")), _
                                        CInt(flexibleDetailDS.Rows(0).Item("HasServiceCharge")), _
                                        CStr(flexibleDetailDS.Rows(0).Item("PrinterID")), _
                                        frmFlexible.OrderComment, editFlexibleOrder.iOrderID, transDetail, totalChange, resultText) = False Then
                ' On failure resultText keeps whatever the save call set, and refreshData is left
                ' untouched.
                Return False
            End If
            refreshData = True
        Else
            refreshData = False
        End If
        End Using
        ' Both the confirmed path and the cancelled path end here with an empty message and True.
        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Gathers all comment IDs into one query, then matches each comment to its product row in
    ''' input order. A comment whose ID has no product row is dropped from the result without any
    ''' error. An empty input list returns an empty list without querying.
    ''' </summary>
    Friend Function ConvertCommentForOrderListToOrderCommentDetailList(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As POSTypeClass.Data_TransactionDetail, _
                                                                       ByVal commentSaleMode As Integer, _
                                                                       ByVal commentList As List(Of POSTypeClass.Data_CommentForOrder)) As _
                                                                        List(Of OrderCommentDetail_Data)
        Dim commentIDstr As String = ""
        For Each commentForOrder As POSTypeClass.Data_CommentForOrder In commentList
            commentIDstr &= commentForOrder.iCommentID & ", "
        Next
        If commentIDstr = "" Then Return New List(Of OrderCommentDetail_Data)
        ' Removes the trailing ", ". For example, IDs 5 and 9 build "5, 9, ", which becomes "5,
        ' 9".
        commentIDstr = Mid(commentIDstr, 1, Len(commentIDstr) - 2)
        Dim commentProductDetailDs As DataTable = POSDBSQLFront.POSProductSQL.GetGroupOfProductDetail(clsVariable.POSDBUtil, clsVariable.POSConn, commentIDstr)
        Dim resultCommentList As New List(Of OrderCommentDetail_Data)
        Dim iCount As Integer
        For Each commentForOrder As POSTypeClass.Data_CommentForOrder In commentList
            Dim orderCommentDetailData As New OrderCommentDetail_Data
            Dim foundIndexOfProduct As Integer = -1
            ' This is a linear scan of the returned rows for each comment, and it stops at the
            ' first row with a matching ProductID.
            For iCount = 0 To commentProductDetailDs.Rows.Count - 1
                If commentForOrder.iCommentID = commentProductDetailDs.Rows(iCount).Item("ProductID") Then
                    foundIndexOfProduct = iCount
                    Exit For
                End If
            Next
            If foundIndexOfProduct <> -1 Then
                Dim pricePromotionData As New POSTypeClass.ProductPriceAndPromotion_Data
                ' For products that do not require an amount, the amount is forced to 1 before the
                ' price division below. The whole comment price then becomes the unit price.
                If commentProductDetailDs.Rows(foundIndexOfProduct).Item("RequireAddAmountForProduct") = 0 Then
                    commentForOrder.fCommentAmount = 1
                End If

                ' Sets 14 and 16 zero every price and promotion field. Sets 15 and 0 derive a unit
                ' retail price and recalculate promotions from it. Any other set value keeps the
                ' default values of a new ProductPriceAndPromotion_Data.
                Select Case commentProductDetailDs.Rows(foundIndexOfProduct).Item("ProductSet")
                    Case 14, 16
                        pricePromotionData.SalePrice = 0 'Sale price for case can control price,product can set on device will be change to 0
                        pricePromotionData.RetailPrice = 0
                        pricePromotionData.MinimumPrice = 0
                        pricePromotionData.PromotionPriceID = 0
                        pricePromotionData.PromotionNPriceID = 0
                        pricePromotionData.DiscountAllow = 0
                    Case 15, 0
                        ' The unit price is the total comment price divided by the amount. For
                        ' example, a price of 30 with an amount of 3 gives a retail price of 10.
                        ' With the amount forced to 1, the same price gives 30.
                        pricePromotionData.RetailPrice = commentForOrder.fCommentPrice / commentForOrder.fCommentAmount
                        pricePromotionData = CalculateProductPriceAndPromotionWhenAddNewProduct(clsVariable, _
                                                                                            commentProductDetailDs.Rows(foundIndexOfProduct).Item("ProductID"), _
                                                                                            commentSaleMode, pricePromotionData.RetailPrice, _
                                                                                            transDetail.OpenTime, clsUtilData.POSProductPriceRoundType, False)
                End Select


                ' The row's HasServiceCharge is overwritten with the value adjusted for the sale
                ' mode, because the detail built below reads it from the row.
                commentProductDetailDs.Rows(foundIndexOfProduct).Item("HasServiceCharge") = SaleModeHasServiceCharge(commentSaleMode, commentProductDetailDs.Rows(foundIndexOfProduct).Item("HasServiceCharge"))

                ' Product fields come from the matched row, prices come from pricePromotionData,
                ' and amount and status come from the source comment.
                orderCommentDetailData = OrderCommentDetail_Data.NewCommentDetailData(commentProductDetailDs.Rows(foundIndexOfProduct).Item("ProductID"), _
                                                                                      commentProductDetailDs.Rows(foundIndexOfProduct).Item("ProductCode"), _
                                                                                      commentProductDetailDs.Rows(foundIndexOfProduct).Item("ProductSet"), _
                                                                                      commentProductDetailDs.Rows(foundIndexOfProduct).Item("ProductName"), _
                                                                                      commentForOrder.fCommentAmount, _
                                                                                      pricePromotionData.SalePrice, _
                                                                                      pricePromotionData.RetailPrice, _
                                                                                      pricePromotionData.MinimumPrice, _
                                                                                      pricePromotionData.DiscountAllow, _
                                                                                      commentProductDetailDs.Rows(foundIndexOfProduct).Item("VATType"), _
                                                                                      pricePromotionData.PromotionPriceID, _
                                                                                      pricePromotionData.PromotionNPriceID, _
                                                                                      commentProductDetailDs.Rows(foundIndexOfProduct).Item("HasServiceCharge"), _
                                                                                      commentForOrder.iCommentOrderStatus, _
                                                                                      commentForOrder.iCommentPrintStatus, _
                                                                                      CInt(commentProductDetailDs.Rows(foundIndexOfProduct).Item("RequireAddAmountForProduct")))
                resultCommentList.Add(orderCommentDetailData)

            End If
        Next
        Return resultCommentList
    End Function

    ''' <summary>
    ''' Maps each detail back to a comment one to one and keeps the order, so calling this after
    ''' ConvertCommentForOrderListToOrderCommentDetailList restores the comment shape.
    ''' </summary>
    Friend Function ConvertOrderCommentDetailListToCommentForOrderList(ByVal clsVariable As ClassGlobalVariable, _
                                                                       ByVal orderCommentList As List(Of OrderCommentDetail_Data)) As List(Of POSTypeClass.Data_CommentForOrder)
        Dim commentForOrder As New List(Of POSTypeClass.Data_CommentForOrder)
        For Each orderComment As OrderCommentDetail_Data In orderCommentList
            commentForOrder.Add(POSTypeClass.Data_CommentForOrder.NewCommentForOrderProduct(orderComment.CommentID, _
                                                                                            orderComment.CommentName, _
                                                                                            orderComment.Amount, _
                                                                                            orderComment.Price, _
                                                                                            orderComment.CommentType, _
                                                                                            orderComment.OrderStatusID, _
                                                                                            orderComment.PrintStatus, _
                                                                                            orderComment.RequireAddAmounForProduct))
        Next
        Return commentForOrder
    End Function

    ''' <summary>
    ''' Fails without any database write if any order's product is not listed for the target sale
    ''' mode. Otherwise it reprices the orders, writes all of them in one transaction with up to
    ''' three attempts, and then mirrors the prices into transDetail.OrderList. The orders in
    ''' changeOrderList are modified directly as they are repriced.
    ''' </summary>
    Friend Function ChangeOrderSaleMode(ByVal clsVariable As ClassGlobalVariable, _
                                        ByVal changeOrderList As List(Of POSTypeClass.Data_OrderDetail), _
                                        ByVal changeToSaleMode As Integer, _
                                        ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
        Dim hasFlexibleProduct As Boolean
        Dim hasServiceCharge As Integer
        Dim commitCompleted, checkSaleModeAndProduct As Boolean
        Dim changeSaleModeTransaction As MySql.Data.MySqlClient.MySqlTransaction
        Dim dtProductCanOrder, dtProductFlexibleCheck As DataTable
        Dim currentIndex As Integer
        Dim currentOrderDetail As POSTypeClass.Data_OrderDetail
        Dim changeOrderToSaleMode As POSTypeClass.Data_OrderDetail
        Dim priceAndPromotion As POSTypeClass.ProductPriceAndPromotion_Data

        'Check product can order in sale mode
        Dim changeProductIDList As String = ""
        For Each currentOrderDetail In changeOrderList
            changeProductIDList &= currentOrderDetail.iProductID & ", "
        Next
        ' Removes the trailing ", " from the ID list. This requires a non-empty changeOrderList:
        ' with no orders, Len minus 2 is negative and Mid raises an exception.
        changeProductIDList = Mid(changeProductIDList, 1, Len(changeProductIDList) - 2)
        dtProductCanOrder = POSOrderMySQL.ListProductIDFromSaleMode(clsVariable.POSDBUtil, clsVariable.POSConn, changeToSaleMode, changeProductIDList)
        For Each currentOrderDetail In changeOrderList
            checkSaleModeAndProduct = False
            For currentIndex = 0 To dtProductCanOrder.Rows.Count - 1
                ' Takes the service charge flag from the matching sale mode row, then adjusts it
                ' for the target mode just below.
                If dtProductCanOrder.Rows(currentIndex).Item("ProductID") = currentOrderDetail.iProductID Then
                    checkSaleModeAndProduct = True
                    hasServiceCharge = dtProductCanOrder.Rows(currentIndex).Item("HasServiceCharge")
                    Exit For
                End If
            Next
            ' The first product that is missing from the target mode aborts the whole change, and
            ' the message starts with the product name in quotes.
            If checkSaleModeAndProduct = False Then
                resultText = "'" & currentOrderDetail.szProductName & "'" & POSLanguageFunction.GetLanguageText(5, 35, "ไม่สามารถเปลี่ยนเป็น Sale Mode ได้ เนื่องจากสินค้าไม่ได้กำหนดให้มีใน Sale Mode ใหม่")
                Return False
            Else
                ' The adjusted flag is kept on the order object, because the database write phase
                ' reads bHasServiceCharge from it.
                hasServiceCharge = SaleModeHasServiceCharge(changeToSaleMode, hasServiceCharge)
                If hasServiceCharge = 1 Then
                    currentOrderDetail.bHasServiceCharge = True
                Else
                    currentOrderDetail.bHasServiceCharge = False
                End If
                ' Any negative set type marks the batch as containing flexible products, which
                ' triggers the flexible detail lookup below.
                If currentOrderDetail.iProductSetType < 0 Then
                    hasFlexibleProduct = True
                End If
            End If
        Next

        'Get product from flexible product
        If hasFlexibleProduct = True Then
            ' Without flexible products an empty table is used, so the Rows.Count checks in the
            ' repricing loop simply skip.
            dtProductFlexibleCheck = POSOrderMySQL.GetProductInFlexibleOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, True)
        Else
            dtProductFlexibleCheck = New DataTable
        End If

        'Check retail price
        resultText = ""
        ' The sale date is formatted for MySQL so that the price lookup can pick the price in
        ' effect on that date.
        Dim searchDateStr As String = pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(transDetail.SaleDate)
        For Each currentOrderDetail In changeOrderList
            ' Orders with ProductID 0 are skipped and keep their current prices.
            If currentOrderDetail.iProductID <> 0 Then
                Select Case currentOrderDetail.iProductSetType
                    Case Is >= 0 'Normal Product,Free case and can select price case will use sale price and promotion part
                        ' Looks up the main price in the target mode. If that mode is not 1 and
                        ' has no price row, the mode 1 price is used instead. If both are empty,
                        ' the order's prices stay unchanged.
                        dtProductCanOrder = POSDBSQLFront.POSProductSQL.GetProductMainPrice(clsVariable.POSDBUtil, clsVariable.POSConn, currentOrderDetail.iProductID, changeToSaleMode, searchDateStr)
                        Select Case changeToSaleMode
                            Case 1
                            Case Else
                                If dtProductCanOrder.Rows.Count = 0 Then
                                    dtProductCanOrder = POSDBSQLFront.POSProductSQL.GetProductMainPrice(clsVariable.POSDBUtil, clsVariable.POSConn, currentOrderDetail.iProductID, _
                                                                                        1, searchDateStr)
                                End If
                        End Select
                        priceAndPromotion = New POSTypeClass.ProductPriceAndPromotion_Data
                        If dtProductCanOrder.Rows.Count <> 0 Then
                            ' An order that had a promotion gets its promotion recalculated from
                            ' the new base price. Without a promotion, the retail and sale unit
                            ' prices both become the base price; for example, a base price of 100
                            ' sets both to 100.
                            If currentOrderDetail.iPricePromotionID <> 0 Then 'Having promotion price for product
                                priceAndPromotion.RetailPrice = CDec(dtProductCanOrder.Rows(0).Item("ProductPrice"))
                                priceAndPromotion = CalculateProductPriceAndPromotionWhenAddNewProduct(clsVariable, _
                                                                                                       currentOrderDetail.iProductID, changeToSaleMode, priceAndPromotion.RetailPrice, _
                                                                                                       transDetail.OpenTime, clsUtilData.POSProductPriceRoundType, False)
                                currentOrderDetail.fRetailPricePerUnit = priceAndPromotion.RetailPrice
                                currentOrderDetail.fPricePerUnit = priceAndPromotion.SalePrice
                            Else
                                currentOrderDetail.fRetailPricePerUnit = CDec(dtProductCanOrder.Rows(0).Item("ProductPrice"))
                                currentOrderDetail.fPricePerUnit = CDec(dtProductCanOrder.Rows(0).Item("ProductPrice"))
                            End If
                        End If
                    ' For types -1 and -6, only the retail unit price is refreshed, from the
                    ' flexible detail row whose OrderDetailID matches. The sale unit price already
                    ' on the order is kept. Other negative types are not repriced.
                    Case -1, -6 '(Can set amount,can set price) Use sale price in tbl_orderdetail
                        If dtProductFlexibleCheck.Rows.Count > 0 Then
                            Dim flexibleRow() As DataRow = dtProductFlexibleCheck.Select("OrderDetailID = " & currentOrderDetail.iOrderID)
                            If flexibleRow.Length > 0 Then
                                currentOrderDetail.fRetailPricePerUnit = CDec(flexibleRow(0).Item("RetailPrice"))
                            End If
                        End If
                End Select
            End If
        Next

        'Change order detail saleMode in database
        checkSaleModeAndProduct = False
        Dim retryCounter As Integer = 0
        changeOrderToSaleMode = New POSTypeClass.Data_OrderDetail
        ' Each attempt opens a new serializable transaction and writes every order before
        ' committing. A failure rolls back, logs the error and tries again. The counter reaches 1,
        ' 2 and then 3, so the third failed attempt returns False.
        Do While checkSaleModeAndProduct = False 'For chance that cannot connect to database when edit order
            changeSaleModeTransaction = clsVariable.POSConn.BeginTransaction(System.Data.IsolationLevel.Serializable)
            Try
                For Each changeOrderToSaleMode In changeOrderList
                    If changeOrderToSaleMode.bHasServiceCharge = True Then
                        ' Converts the Boolean flag to the 1/0 integer that UpdateOrderSaleMode
                        ' receives.
                        hasServiceCharge = 1
                    Else
                        hasServiceCharge = 0
                    End If
                    POSOrderMySQL.UpdateOrderSaleMode(clsVariable.POSDBUtil, clsVariable.POSConn, changeSaleModeTransaction, changeOrderToSaleMode.iOrderID, transDetail.TransactionID, transDetail.ComputerID, changeToSaleMode, changeOrderToSaleMode.fRetailPricePerUnit, changeOrderToSaleMode.fPricePerUnit, hasServiceCharge)
                Next
                changeSaleModeTransaction.Commit()
                checkSaleModeAndProduct = True
            Catch ex As Exception
                retryCounter += 1
                Try
                    ' Errors from the rollback are swallowed, so the logging and the retry still
                    ' happen.
                    changeSaleModeTransaction.Rollback()
                Catch
                End Try
                ' changeOrderToSaleMode still holds the last order the loop reached, so the log
                ' names the order being written when the failure happened.
                Dim errorStr As String = "Error At Change Order SaleMode For TransactionID = " & transDetail.TransactionID & _
                                         ", ComputerID = " & transDetail.ComputerID & _
                                         ", OrderID = " & changeOrderToSaleMode.iOrderID & " #Retry " & retryCounter & vbLf & _
                                         ex.ToString
                POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, errorStr)
                If retryCounter > 2 Then
                    resultText = POSLanguageFunction.GetLanguageText(5, 36, "ไม่สามารถแก้ไข Sale Mode ของรายการได้ กรุณาลองใหม่อีกครั้ง") & vbLf & ex.Message
                    Return False
                End If
            End Try
        Loop

        'Edit transaction
        For Each changeOrderToSaleMode In changeOrderList
            ' Copies the new prices and the sale mode into the matching transaction orders by
            ' iOrderID. The total is recomputed as unit price times amount and rounded with the
            ' order's rounding type; for example, 45.5 × 2 gives 91.
            For Each currentOrderDetail In transDetail.OrderList
                If changeOrderToSaleMode.iOrderID = currentOrderDetail.iOrderID Then
                    currentOrderDetail.fRetailPricePerUnit = changeOrderToSaleMode.fRetailPricePerUnit
                    currentOrderDetail.fPricePerUnit = changeOrderToSaleMode.fPricePerUnit
                    currentOrderDetail.fTotalPrice = pRoMiSeUtil.pRoMiSeUtil.RoundingPrice(changeOrderToSaleMode.fPricePerUnit * currentOrderDetail.fAmount, currentOrderDetail.totalPriceRoundingType, POSTypeClass.RoundTo.DefaultRounding, clsUtilData.POSNoDigitForRoundingDecimal)
                    currentOrderDetail.iSaleMode = changeToSaleMode
                    Exit For
                End If
            Next
        Next
        ' The refresh runs only after the in-memory orders hold the committed values.
        RefreshTransactionModule.RefreshOrderList(clsVariable, False, True, transDetail)
        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Set product name check out of stock and have product stock
    ''' </summary>
    ''' <param name="clsVariable">Class global variable</param>
    ''' <param name="dtProduct">Product which want to set current stock</param>
    ''' <remarks></remarks>
    Friend Sub SetProductNameAndOutOfStockForOutOfStockCountdownStockType(ByVal clsVariable As ClassGlobalVariable, _
                                                                          ByRef dtProduct As DataTable)
        ' Callers such as InsertSearchProductInToList already check this setting, but the guard
        ' keeps the function harmless if it is called directly.
        If clsUtilData.POSOutOfStockType <> POSTypeClass.OutOfStockProduct.OutOfStockCountDown Then Exit Sub 'This function use with out of stock count down only
        Dim tempStr As String = ""
        Dim iCount As Integer
        For iCount = 0 To dtProduct.Rows.Count - 1
            ' Rows with ProductID -1 are left out of the stock query. They still get IsOutOfStock
            ' reset to 0 below.
            If dtProduct.Rows(iCount).Item("ProductID") <> -1 Then
                tempStr &= dtProduct.Rows(iCount).Item("ProductID") & ", "
            End If
        Next
        Dim dtProductStock As DataTable
        ' When there are no real product IDs, the query is skipped and an empty table makes every
        ' row keep its name unchanged.
        If tempStr <> "" Then
            dtProductStock = POSDBSQLFront.POSProductSQL.GetCurrentOutOfStockProduct(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                               Mid(tempStr, 1, Len(tempStr) - 2), clsUtilData.POSShopID)
        Else
            dtProductStock = New DataTable
        End If
        Dim dtProductStockSelect() As DataRow
        For iCount = 0 To dtProduct.Rows.Count - 1
            ' Every row starts as in stock. Only rows that have a stock record change their flag
            ' or get a suffix on their name.
            dtProduct.Rows(iCount).Item("IsOutOfStock") = 0
            If dtProductStock.Rows.Count <> 0 Then
                dtProductStockSelect = dtProductStock.Select("ProductID = " & dtProduct.Rows(iCount).Item("ProductID"))
                If dtProductStockSelect.Length <> 0 Then
                    ' Zero stock sets the flag and appends "(0)". Any other count, including a
                    ' negative one, appends that count, for example "Latte(12)". The suffix is
                    ' appended to the existing name, so a second call adds another one.
                    If dtProductStockSelect(0).Item("CurrentStock") = 0 Then
                        dtProduct.Rows(iCount).Item("IsOutOfStock") = 1
                        dtProduct.Rows(iCount).Item("ProductName") &= "(0)"
                    Else
                        dtProduct.Rows(iCount).Item("IsOutOfStock") = 0
                        dtProduct.Rows(iCount).Item("ProductName") &= "(" & dtProductStockSelect(0).Item("CurrentStock") & ")"
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' store search product result data table convert to list data
    ''' </summary>
    ''' <param name="clsVariable">Class global variable</param>
    ''' <param name="dtSearchResult">datatable for store search product result</param>
    ''' <param name="isDisplayPrice">Check for that search product result will show price</param>
    ''' <param name="searchList">Search product list for store search result</param>
    ''' <param name="resultText">error message</param>
    ''' <returns>True if insert search product to list completed, False if error</returns>
    ''' <remarks></remarks>
    Friend Function InsertSearchProductInToList(ByVal clsVariable As ClassGlobalVariable, _
                                         ByVal dtSearchResult As DataTable, ByVal isDisplayPrice As Boolean, _
                                         ByRef searchList As List(Of POSTypeClass.Data_SearchProductDetail), ByRef resultText As String) As Boolean
        ' The stock annotation runs outside the Try block, so its exceptions propagate instead of
        ' becoming a False result.
        If clsUtilData.POSOutOfStockType = POSTypeClass.OutOfStockProduct.OutOfStockCountDown Then
            SetProductNameAndOutOfStockForOutOfStockCountdownStockType(clsVariable, dtSearchResult)
        End If
        Try
            ' searchList is always replaced, so callers get a new empty list when there are no
            ' rows.
            searchList = New List(Of POSTypeClass.Data_SearchProductDetail)
            If dtSearchResult.Rows.Count = 0 Then
                resultText = ""
                Return True
            End If
            Dim isOutOfStock As Boolean
            Dim productPrice As Decimal
            Dim searchCount As Integer
            Dim startEnableTime, endEnableTime As Date
            For searchCount = 0 To dtSearchResult.Rows.Count - 1
                ' Null text fields are replaced with empty strings directly in the passed table
                ' before they are copied into the list.
                If IsDBNull(dtSearchResult.Rows(searchCount).Item("ProductName")) Then dtSearchResult.Rows(searchCount).Item("ProductName") = ""
                If IsDBNull(dtSearchResult.Rows(searchCount).Item("ProductCode")) Then dtSearchResult.Rows(searchCount).Item("ProductCode") = ""
                If IsDBNull(dtSearchResult.Rows(searchCount).Item("ProductBarCode")) Then dtSearchResult.Rows(searchCount).Item("ProductBarCode") = ""
                ' IsOutOfStock must be non-null here. It is 1 for an out-of-stock product and
                ' anything else means in stock.
                If dtSearchResult.Rows(searchCount).Item("IsOutOfStock") = 1 Then
                    isOutOfStock = True
                Else
                    isOutOfStock = False
                End If
                ' A null enable or expire time becomes Nothing, which for Date is the type's
                ' default value rather than a null.
                If IsDBNull(dtSearchResult.Rows(searchCount).Item("ProductEnableDateTime")) = False Then
                    startEnableTime = dtSearchResult.Rows(searchCount).Item("ProductEnableDateTime")
                Else
                    startEnableTime = Nothing
                End If
                If IsDBNull(dtSearchResult.Rows(searchCount).Item("ProductExpireDateTime")) = False Then
                    endEnableTime = dtSearchResult.Rows(searchCount).Item("ProductExpireDateTime")
                Else
                    endEnableTime = Nothing
                End If
                ' Without price permission the price is 0, so a hidden price looks the same as a
                ' zero price.
                If isDisplayPrice = True Then 'Have permission to show price
                    If IsDBNull(dtSearchResult.Rows(searchCount).Item("ProductPrice")) = False Then
                        productPrice = dtSearchResult.Rows(searchCount).Item("ProductPrice")
                    Else
                        productPrice = 0
                    End If
                Else
                    productPrice = 0
                End If
                searchList.Add(POSTypeClass.Data_SearchProductDetail.NewSearchProductResult(dtSearchResult.Rows(searchCount).Item("ProductID"), _
                                                                                    dtSearchResult.Rows(searchCount).Item("ProductCode"), _
                                                                                    dtSearchResult.Rows(searchCount).Item("ProductBarCode"), _
                                                                                    dtSearchResult.Rows(searchCount).Item("ProductName"), _
                                                                                    dtSearchResult.Rows(searchCount).Item("ProductSet"), isOutOfStock, _
                                                                                    startEnableTime, endEnableTime, productPrice))
            Next
        Catch ex As Exception
            ' The full exception text, including the stack trace, is returned as the message.
            resultText = ex.ToString
            Return False
        End Try
        resultText = ""
        Return True
    End Function

    

#End Region





End Module
