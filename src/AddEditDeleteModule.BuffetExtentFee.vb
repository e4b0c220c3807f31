' Works out and records the extra-time fee for buffet products in a transaction, then stamps the
' transaction's end time. SetEndTimeAndCalculateExtentFeeForBuffet loads the buffet lines and
' their fee products and measures how many minutes have passed the buffet limit. It turns those
' minutes into fee quantities and subtracts what is already ordered, then may show
' frmAddBuffetExtentProduct for confirmation. It writes the net changes in one database
' transaction and refreshes transDetail.OrderList from the database. SaleModeHasServiceCharge is a
' separate lookup that resolves the service-charge flag for a sale mode from the shop's sale-mode
' table.
Imports POSTypeClass
Imports POSDBSQLFront
Imports POSMySQL
Imports pRoMiSeUtil
Imports pRoMiSeProgramProperty
Imports POSOrderProcessSQL
Imports POSPrintFormType
Imports POSOrderDetailCalculate
Imports POSLinkToOtherSystem
Imports POSLinktoOtherSystemBusinessLayer
Imports POSCAsianFeature
Imports POSManagePTTFeature
Imports POSAuthorizeAndMessageModule
Imports FrontDisplayDevice
Imports pRoMiSeStaffQueue
Imports POSCreateCouponVoucherNo
Imports POSRedeemPoint
Imports FrontUtil
Imports MySql.Data.MySqlClient

Partial Module AddEditDeleteModule
    ''' <summary>
    ''' Returns True with an empty resultText when there is nothing to add or the fee was saved.
    ''' Returns False if the dialog is cancelled or the save fails, with resultText holding the
    ''' error text on failure. transDetail.OrderList and transDetail.EndTime are changed in place.
    ''' </summary>
    Friend Function SetEndTimeAndCalculateExtentFeeForBuffet(ByRef clsVariable As ClassGlobalVariable, ByRef transDetail As Data_TransactionDetail, ByVal transactionBuffetTime As Integer, ByRef resultText As String) As Boolean
        ' Builds the comma-separated text "1, 5", which is passed as a product type list to the
        ' buffet query.
        Dim tmpProductType As String = 1 & ", " & 5

        Dim tmpBuffetTable As DataTable = POSManageTransaction.GetBuffetProductInOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, tmpProductType)
        Dim screenPriceRoundingTypeID As Integer = POSOrderMySQL.GetTotalPriceRoundingTypeByProductType(clsVariable.POSDBUtil, clsVariable.POSConn, 0)
        Dim i As Integer
        Dim tmpListOfExtentProductID As String = ""
        ' Joins every buffet row's ExtentProductID into one comma list. A product shared by
        ' several buffet rows appears more than once.
        For i = 0 To tmpBuffetTable.Rows.Count - 1
            tmpListOfExtentProductID = tmpListOfExtentProductID & tmpBuffetTable.Rows(i)("ExtentProductID") & ", "
        Next
        Dim extentProductData As DataTable
        If tmpListOfExtentProductID <> "" Then
            ' Cuts the trailing ", ", so "7, 9, " becomes "7, 9" for the group query.
            tmpListOfExtentProductID = Mid(tmpListOfExtentProductID, 1, Len(tmpListOfExtentProductID) - 2)
            extentProductData = POSProductSQL.GetGroupOfProductDetail(clsVariable.POSDBUtil, clsVariable.POSConn, tmpListOfExtentProductID)
        Else
            extentProductData = New DataTable
        End If

        ' For each order line with status 3 or 4, removes the first fee-product row with the same
        ' ProductID, one row per such line. The Exit For stops RemoveAt from shifting rows under
        ' the running index.
        For Each tmpOrderDetail As Data_OrderDetail In transDetail.OrderList
            Select Case tmpOrderDetail.iOrderStatus
                Case 3, 4
                    For i = 0 To extentProductData.Rows.Count - 1
                        If extentProductData.Rows(i)("ProductID") = tmpOrderDetail.iProductID Then
                            extentProductData.Rows.RemoveAt(i)
                            Exit For
                        End If
                    Next
            End Select
        Next

        ' With no fee-product rows left, the function returns before any fee is worked out and
        ' before the end time is set.
        If extentProductData.Rows.Count = 0 Then
            resultText = ""
            Return True
        End If

        Dim serverDateTime As Date = POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        Dim diffTime As Integer
        Dim endTime As Date
        ' Example: BeginTime 18:00 and a 90-minute buffet give endTime 19:30. At a server time of
        ' 20:10, diffTime is 40. A time still inside the limit, or a missing BeginTime, gives 0.
        If transDetail.BeginTime <> Nothing Then
            endTime = transDetail.BeginTime.AddMinutes(transactionBuffetTime)
            diffTime = DateDiff(DateInterval.Minute, endTime, serverDateTime)
            If diffTime < 0 Then
                diffTime = 0
            End If
        Else
            diffTime = 0
        End If

        Dim calculateExtentFeeData As New List(Of BuffetCalculateExtentProduct_Data)
        For i = 0 To tmpBuffetTable.Rows.Count - 1
            ' A NULL TotalAmount is written back as 0 in the table, so the CDec below does not
            ' fail.
            If IsDBNull(tmpBuffetTable.Rows(i)("TotalAmount")) = True Then
                tmpBuffetTable.Rows(i)("TotalAmount") = 0
            End If
            calculateExtentFeeData.Add(BuffetCalculateExtentProduct_Data.NewBuffetCalculateData(CInt(tmpBuffetTable.Rows(i)("ProductBuffetID")), CDec(tmpBuffetTable.Rows(i)("TotalAmount")), diffTime, CInt(tmpBuffetTable.Rows(i)("ExtentTimeRoundUp")), CInt(tmpBuffetTable.Rows(i)("ExtentTimeEvery")), CInt(tmpBuffetTable.Rows(i)("ExtentProductID"))))
        Next

        Dim tmpCurDateStr As String = FormatDateForMySQL(clsUtilData.POSCurrentDate)
        If calculateExtentFeeData.Count <> 0 Then
            Dim isProductHasAmount As Boolean = False
            For Each extentProduct As BuffetCalculateExtentProduct_Data In calculateExtentFeeData
                ' Integer division counts the full periods. Example: diffTime 40 and
                ' ExtentTimeEvery 30 give 1. With round-up set, the 10-minute remainder makes it
                ' 2. A BuffetAmount of 3 then gives ExtentTotalAmount 6. An ExtentTimeEvery of 0
                ' throws here, outside the Try below.
                extentProduct.ExtentAmountPerUnit = extentProduct.DiffTime \ extentProduct.ExtentTimeEvery
                If extentProduct.ExtentTimeRoudUp = 1 Then
                    If CInt(extentProduct.DiffTime Mod extentProduct.ExtentTimeEvery) > 0 Then
                        extentProduct.ExtentAmountPerUnit += 1
                    End If
                End If
                extentProduct.ExtentTotalAmount = extentProduct.ExtentAmountPerUnit * extentProduct.BuffetAmount
                ' Picks the product name from the fee-product rows. The name stays empty if the
                ' row was removed earlier or never loaded.
                Dim tmpDataRow() As DataRow = extentProductData.Select("ProductID = " & extentProduct.ExtentProductID)
                If tmpDataRow.Length <> 0 Then
                    extentProduct.ExtentProductName = CStr(tmpDataRow(0)("ProductName"))
                Else
                    extentProduct.ExtentProductName = ""
                End If

                Dim tmpCurPriceDT As DataTable
                ' Reads the unit price at the current POS date. The second argument, 1, is passed
                ' as is.
                tmpCurPriceDT = POSProductSQL.GetProductPrice(clsVariable.POSDBUtil, clsVariable.POSConn, extentProduct.ExtentProductID, 1, tmpCurDateStr)
                If tmpCurPriceDT.Rows.Count = 0 Then
                    extentProduct.ExtentPricePerUnit = -1   'mean error 
                Else
                    extentProduct.ExtentPricePerUnit = tmpCurPriceDT.Rows(0)("ProductPrice")
                End If


                ' ExtentTotalPrice is set only for a positive quantity and keeps its earlier value
                ' otherwise.
                If extentProduct.ExtentTotalAmount > 0 Then
                    extentProduct.ExtentTotalPrice = extentProduct.ExtentTotalAmount * extentProduct.ExtentPricePerUnit
                End If
                If extentProduct.ExtentTotalAmount <> 0 Then
                    isProductHasAmount = True
                End If
                ' Takes the display name of the buffet product from the first order line with that
                ' product ID.
                For Each tmpOrderDetail As Data_OrderDetail In transDetail.OrderList
                    If tmpOrderDetail.iProductID = extentProduct.BuffetProductID Then
                        extentProduct.BuffetProductName = tmpOrderDetail.szProductName
                        Exit For
                    End If
                Next
            Next

            ' Collects the wanted fee quantity and unit price per fee product through
            ' AddOrUpdateBuffetAddDataInList, ahead of netting off what is already ordered.
            Dim listOfOrderExtendKey As New List(Of BuffetAddExtentProduct_Data)
            For Each extentProduct As BuffetCalculateExtentProduct_Data In calculateExtentFeeData
                BuffetAddExtentProduct_Data.AddOrUpdateBuffetAddDataInList(listOfOrderExtendKey, extentProduct.ExtentProductID, extentProduct.ExtentPricePerUnit, extentProduct.ExtentTotalAmount)
            Next

            Dim extendKey As BuffetAddExtentProduct_Data
            ' Subtracts the amount of every existing order line for the same fee product, whatever
            ' its status. ExtentTotalAddAmount becomes the net change. Example: 6 wanted with 2
            ' already ordered gives +4, and 6 wanted with 9 ordered gives -3.
            For Each extendKey In listOfOrderExtendKey
                For Each tmpdetail As Data_OrderDetail In transDetail.OrderList
                    If tmpdetail.iProductID = extendKey.ExtentProductID Then
                        extendKey.ExtentTotalAddAmount -= tmpdetail.fAmount
                    End If
                Next
            Next

            ' The earlier flag is dropped. Only a non-zero net change opens the dialog, so fees
            ' that are already fully ordered are saved without asking.
            isProductHasAmount = False
            For Each extentProduct As BuffetAddExtentProduct_Data In listOfOrderExtendKey
                If extentProduct.ExtentTotalAddAmount <> 0 Then
                    isProductHasAmount = True
                    Exit For
                End If
            Next

            If isProductHasAmount = True Then
                ' The dialog receives calculateExtentFeeData. The unit prices held there
                ' afterwards are copied into the net-change list, so those are the prices saved
                ' for new lines.
                Dim tmpFrmAddBuffetExtentProduct As New frmAddBuffetExtentProduct(clsVariable, transDetail, serverDateTime, diffTime, transactionBuffetTime, calculateExtentFeeData)
                tmpFrmAddBuffetExtentProduct.ShowDialog()
                If tmpFrmAddBuffetExtentProduct.ClickCancel = True Then
                    resultText = ""
                    Return False
                End If
                ' The dialog asks for the prices that were missing (-1): the fees are added at those prices.
                For Each extentProduct As BuffetCalculateExtentProduct_Data In calculateExtentFeeData
                    For Each extendKey In listOfOrderExtendKey
                        If extendKey.ExtentProductID = extentProduct.ExtentProductID Then extendKey.ExtentPricePerUnit = extentProduct.ExtentPricePerUnit
                    Next
                Next
            End If

            Dim tmpServerCurrentDateTime As String = FormatDateTimeForMySQL(POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))
            ' Every update, delete and insert below runs on dbTrans at Serializable isolation, so
            ' they commit or roll back together.
            Dim dbTrans As MySqlTransaction = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
            Dim OrderIDList As String
            'delete item that add amount = negatie like edit product
            Try
                Dim newOrderAmount As Decimal
                Dim newOrderID As Integer
                ' A negative net change removes fee quantity from existing lines. A positive one
                ' adds it to a matching line or to a new one.
                For Each extentProduct As BuffetAddExtentProduct_Data In listOfOrderExtendKey
                    If extentProduct.ExtentTotalAddAmount < 0 Then
                        OrderIDList = ""
                        ' The For bound is read only once, so after RemoveAt and j = j - 1 the
                        ' guard stops the index from running past the shortened list. Example with
                        ' -3 and lines of 2 and 4: the 2-line is deleted and the change becomes
                        ' -1. The 4-line is cut to 3 and the change becomes 3, which ends the
                        ' loop.
                        For j As Integer = 0 To transDetail.OrderList.Count - 1
                            If j >= transDetail.OrderList.Count Then
                                Exit For
                            End If
                            Dim tmpOrderDetail As Data_OrderDetail = transDetail.OrderList(j)
                            If tmpOrderDetail.iProductID = extentProduct.ExtentProductID Then
                                If tmpOrderDetail.fAmount <= Math.Abs(extentProduct.ExtentTotalAddAmount) Then
                                    OrderIDList = OrderIDList & tmpOrderDetail.iOrderID & ", "
                                    transDetail.OrderList.RemoveAt(j)
                                    j = j - 1
                                Else
                                    newOrderAmount = tmpOrderDetail.fAmount + extentProduct.ExtentTotalAddAmount
                                    POSOrderMySQL.UpdateOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, tmpOrderDetail.iOrderID, transDetail.TransactionID, transDetail.ComputerID, newOrderAmount, tmpOrderDetail.szOrderComment)
                                    ' The temporary price table is given the signed change, and
                                    ' the prices are that change times the line's own unit and
                                    ' retail prices.
                                    POSDiscountMySQL.UpdatePriceAndAmountInOrderDetailPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, tmpOrderDetail.iOrderID, transDetail.TransactionID, transDetail.ComputerID, extentProduct.ExtentTotalAddAmount _
                                                                                                         , extentProduct.ExtentTotalAddAmount * tmpOrderDetail.fPricePerUnit, extentProduct.ExtentTotalAddAmount * tmpOrderDetail.fRetailPricePerUnit)

                                End If
                                extentProduct.ExtentTotalAddAmount += tmpOrderDetail.fAmount
                            End If
                            If extentProduct.ExtentTotalAddAmount >= 0 Then
                                Exit For
                            End If
                        Next
                        ' Deletes all lines that were fully used up in one call, after cutting the
                        ' trailing ", ".
                        If OrderIDList <> "" Then
                            OrderIDList = Mid(OrderIDList, 1, Len(OrderIDList) - 2)
                            POSOrderMySQL.DeleteOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, OrderIDList, transDetail.TransactionID, transDetail.ComputerID)
                        End If
                    ElseIf extentProduct.ExtentTotalAddAmount > 0 Then
                        Dim hasAddToExistOrder As Boolean = False
                        ' Only in add-order mode 0 is an existing line reused. That line must have
                        ' a positive amount, status other than 3 or 5, the same product and sale
                        ' mode 1. The first such line gets the whole increase.
                        If clsUtilData.POSAmountWhenAddOrderType = 0 Then
                            For j As Integer = 0 To transDetail.OrderList.Count - 1
                                Dim tmpOrderDetail As Data_OrderDetail = transDetail.OrderList(j)
                                If tmpOrderDetail.fAmount > 0 And tmpOrderDetail.iOrderStatus <> 3 And tmpOrderDetail.iOrderStatus <> 5 And tmpOrderDetail.iProductID = extentProduct.ExtentProductID And tmpOrderDetail.iSaleMode = 1 Then
                                    newOrderAmount = tmpOrderDetail.fAmount + extentProduct.ExtentTotalAddAmount
                                    POSOrderMySQL.UpdateOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, tmpOrderDetail.iOrderID, transDetail.TransactionID, transDetail.ComputerID, newOrderAmount, tmpOrderDetail.szOrderComment)
                                    POSDiscountMySQL.UpdatePriceAndAmountInOrderDetailPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, tmpOrderDetail.iOrderID, transDetail.TransactionID, transDetail.ComputerID, extentProduct.ExtentTotalAddAmount _
                                                                                             , extentProduct.ExtentTotalAddAmount * tmpOrderDetail.fPricePerUnit, extentProduct.ExtentTotalAddAmount * tmpOrderDetail.fRetailPricePerUnit)
                                    hasAddToExistOrder = True
                                    Exit For
                                End If
                            Next
                        End If
                        If hasAddToExistOrder = False Then
                            Dim orderStatus As Integer = 1
                            Dim printStatus As Integer = 3
                            ' The new line takes its VATType and HasServiceCharge from the
                            ' fee-product row. That row must still exist here, because
                            ' tmpDataRow(0) is read without a check.
                            Dim tmpDataRow() As DataRow = extentProductData.Select("ProductID = " & extentProduct.ExtentProductID)

                            newOrderID = POSManageTransaction.GetNewOrderID(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, transDetail.TransactionID, transDetail.ComputerID)
                            ' The new line stores the unit price as both the price and the retail
                            ' price, with the comment "Extent Time Fee". The staff ID, computer ID
                            ' and table ID come from the current POS session, and the timestamp is
                            ' the server time read before the transaction.
                            POSOrderMySQL.AddNewOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, dbTrans, newOrderID, transDetail.TransactionID, transDetail.ComputerID, extentProduct.ExtentProductID, extentProduct.ExtentTotalAddAmount _
                                                            , extentProduct.ExtentPricePerUnit, extentProduct.ExtentPricePerUnit, 0, 0, "Extent Time Fee", CInt(tmpDataRow(0)("VATType")) _
                                                            , 0, 0, 0, orderStatus, 1 _
                                                            , CInt(tmpDataRow(0)("HasServiceCharge")), printStatus, clsUtilData.POSStaffData.iStaffID, clsUtilData.POSComputerID _
                                                            , transDetail.TableID, 0, 0, tmpServerCurrentDateTime, screenPriceRoundingTypeID, clsUtilData.dtOrderDetailField)
                        End If
                    End If
                Next
                dbTrans.Commit()
            Catch ex As Exception
                dbTrans.Rollback()
                ' OrderIDList is reused to hold the error text that is saved with
                ' InsertErrorDetail.
                OrderIDList = "Error At Add Extent Fee For TransactionID = " & transDetail.TransactionID & ", ComputerID = " & transDetail.ComputerID & ", Order From ComputerID = " & clsUtilData.POSComputerID & vbLf & ex.ToString
                POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, OrderIDList)
                ' Reloads the order list so it matches the rolled-back database.
                RefreshTransactionModule.RefreshOrderList(clsVariable, True, False, transDetail)
                ' The message text comes from the language table, falling back to the given
                ' default text, with the exception message added below it.
                resultText = POSLanguageFunction.GetLanguageText(5, 25, "ไม่สามารถเพิ่มสินค้าได้ กรุณาลองใหม่อีกครั้ง") & vbLf & ex.Message
                Return False
            End Try

        End If
        ' After a successful save, OrderList is reloaded, so the lines removed by hand above are
        ' replaced by the database state.
        If calculateExtentFeeData.Count > 0 Then
            RefreshTransactionModule.RefreshOrderList(clsVariable, True, False, transDetail)
        End If
        ' An existing EndTime only moves forward to the server time, never back. With no EndTime,
        ' it is set to the server time, and diffTime = 1 forces the write below.
        If transDetail.EndTime <> Nothing Then
            diffTime = CInt(DateDiff(DateInterval.Minute, transDetail.EndTime, serverDateTime))
            If diffTime > 0 Then
                transDetail.EndTime = serverDateTime
            End If
        Else
            transDetail.EndTime = serverDateTime
            diffTime = 1
        End If
        ' The end time is written to the database only when it was set or moved just above.
        If diffTime > 0 Then
            Dim tmpEndTime As String = FormatDateTimeForMySQL(transDetail.EndTime)
            POSManageTransaction.SetEndTimeInTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, tmpEndTime)
        End If
        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Sale mode 1 returns the default as is, and a default of 0 always returns 0. Otherwise the
    ''' shop sale-mode table decides. Example: sale mode 2 with default 1 and a table row for mode 2
    ''' with HasServiceCharge 0 returns 0. With no row for mode 2, it returns 1.
    ''' </summary>
    Friend Function SaleModeHasServiceCharge(ByVal saleMode As Integer, ByVal defaultHasServiceCharge As Integer) As Integer
        Dim result As Integer = defaultHasServiceCharge
        If saleMode = 1 Then
            Return defaultHasServiceCharge
        End If
        If defaultHasServiceCharge = 0 Then
            Return 0
        End If
        Dim i As Integer
        ' Only the first row with a matching SaleMode is used.
        For i = 0 To clsUtilData.POSShopSaleModeProperty.Rows.Count - 1
            If clsUtilData.POSShopSaleModeProperty.Rows(i)("SaleMode") = saleMode Then
                result = CInt(clsUtilData.POSShopSaleModeProperty.Rows(i)("HasServiceCharge"))
                Exit For
            End If
        Next
        Return result
    End Function

End Module
