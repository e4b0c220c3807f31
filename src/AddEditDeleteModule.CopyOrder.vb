' Copies an order line from one sale transaction into another and spreads a product set's price
' over its component products as commission price and VAT. For flexible separate sets, the copy
' routine also copies the linked component lines. It builds one multi-row insert string and a
' matching list of CopyOrderDetail_Data records inside a serializable MySqlTransaction, and
' inserts the rows with a single call before Commit. After Commit, that list drives the moves of
' checker or KDS order processing and the writing of return links or move history. The commission
' routine works on the component list in place and needs nothing else from the copy routine.
Imports System.Text
Imports FrontUtil
Imports pRoMiSeUtil.pRoMiSeUtil
Imports MySql.Data.MySqlClient
Imports POSMySQL.POSTransactionMySQL
Imports POSMySQL.FrontOrderMySQL
Imports POSDBSQLFront.POSManageTransaction
Imports POSDBSQLFront.POSManageTransactionHistory
Imports POSDBSQLFront.POSProductSQL
Imports POSTypeClass.CustomerData
Imports POSTypeClass.OrderProcessDetailData
Imports POSMySQL.POSOrderMySQL
Imports pRoMiSeProgramProperty.ProgramPropertyFunction

Partial Module AddEditDeleteModule

    ''' <summary>
    ''' Works in two passes over productInSetList, which is changed in place. The first pass gives
    ''' each component a weight, its line value (RetailPrice times Amount) adjusted to the set's VAT
    ''' basis, and stores it in CommissionPrice. The second pass divides productSetPrice by those
    ''' weights. The last component with a non-zero weight gets whatever remains, so the shares
    ''' always add back to the set price despite rounding.
    ''' </summary>
    Friend Sub CalculateCommissionInProductSet(ByVal productSetPrice As Decimal, ByVal productSetVATType As Integer, ByRef productInSetList As List(Of ProductOrder_Data))
        ' Set to True here, so every share except the last is rounded to whole units.
        Dim RoundCommission As Boolean = True

        ' vatCommission holds the gross line value in the first loop and the VAT share in the
        ' second. totalCommission is the sum of all weights and is the divisor for every share.
        Dim vatCommission As Decimal, priceCommission As Decimal, totalCommission As Decimal = 0, totalConvertCommission As Decimal
        Dim retailPrice As Decimal
        ' Counts components with a non-zero weight; the second loop uses it to recognise the last
        ' such component, which takes the remainder.
        Dim productCommission As Integer = 0

        For Each p As ProductOrder_Data In productInSetList
            vatCommission = p.RetailPrice * p.Amount
            'summary commission in Menu Set
            Select Case productSetVATType
                Case VATCalType.IncludeVAT
                    Select Case p.VATType
                        Case VATType.IncludeVAT
                            priceCommission = CalculateProductPriceExcludeVAT(vatCommission, clsUtilData.POSShopVAT)
                        Case VATType.None
                            priceCommission = vatCommission
                        Case VATType.Has
                            priceCommission = vatCommission
                    End Select
                Case VATCalType.ExcludeVAT, VATCalType.CalculateByAddVAT
                    Select Case p.VATType
                        Case VATType.Has
                            priceCommission = vatCommission + CalculateProductVAT(vatCommission, clsUtilData.POSShopVAT)
                        Case VATType.None
                            priceCommission = vatCommission
                        Case VATType.IncludeVAT
                            priceCommission = vatCommission
                    End Select
            End Select

            ' Holds the weight only until the second loop overwrites it with the real share.
            p.CommissionPrice = priceCommission
            totalCommission += priceCommission

            ' Zero-weight components are left out of the count, so they can never be the remainder
            ' holder.
            If priceCommission <> 0 Then
                productCommission += 1
            End If
        Next

        'Recalculate commission price in menu set
        retailPrice = productSetPrice
        ' Stops the division below from failing when every weight is zero; in that case no
        ' component passes the non-zero test, so no share is computed.
        If totalCommission = 0 Then
            totalCommission = 1
        End If
        Select Case productSetVATType
            Case VATCalType.IncludeVAT
                ' The set price includes VAT, so the VAT to spread is computed from it.
                ' retailPrice and commissionVAT then act as running remainders that shrink with
                ' each share.
                Dim commissionVATTotal As Decimal = CalculateProductVAT(retailPrice, clsUtilData.POSShopVAT)
                Dim commissionVAT As Decimal = commissionVATTotal
                Dim calProductCommission As Integer = 0
                For Each p As ProductOrder_Data In productInSetList
                    If p.CommissionPrice <> 0 Then
                        calProductCommission += 1
                        ' The last weighted component takes what is left of both price and VAT
                        ' rather than its own rounded share.
                        If calProductCommission = productCommission Then
                            priceCommission = retailPrice
                            vatCommission = commissionVAT
                        Else
                            ' Share = weight × set price ÷ total weight, rounded to two decimals
                            ' through Format. Example: set price 100 with weights 30 and 70 gives
                            ' the first component 30.00 before the VAT step and leaves 70 for the
                            ' last.
                            priceCommission = Format((p.CommissionPrice * productSetPrice) / totalCommission, "0.00")
                            vatCommission = CalculateProductVAT(priceCommission, clsUtilData.POSShopVAT)
                            If RoundCommission Then
                                ' When share plus VAT is not a whole number, the gross is rounded
                                ' to a whole unit. VAT is then recomputed as the gross minus its
                                ' ex-VAT part, and the price becomes the gross minus that VAT, so
                                ' each pair sums to a whole unit.
                                totalConvertCommission = Format(priceCommission + vatCommission, "0")
                                If totalConvertCommission <> priceCommission + vatCommission Then
                                    priceCommission = Format(totalConvertCommission, "0")
                                    vatCommission = priceCommission - CalculateProductPriceExcludeVAT(priceCommission, clsUtilData.POSShopVAT)
                                    priceCommission = priceCommission - vatCommission
                                End If
                            End If
                            ' Both remainders are reduced by this component's final values, so the
                            ' last component's share absorbs all rounding.
                            retailPrice -= priceCommission
                            commissionVAT -= vatCommission
                        End If


                        p.CommissionPrice = priceCommission
                        p.CommissionVAT = vatCommission
                    Else
                        ' Components with no weight get zero commission and zero VAT.
                        p.CommissionPrice = 0
                        p.CommissionVAT = 0
                    End If
                Next

            Case VATCalType.CalculateByAddVAT, VATCalType.ExcludeVAT
                ' Here the set price is treated as gross, and the VAT to spread is the part of it
                ' above its ex-VAT value. Each gross share is later split into price and VAT the
                ' same way.
                Dim commissionVATTotal As Decimal = retailPrice - CalculateProductPriceExcludeVAT(retailPrice, clsUtilData.POSShopVAT)
                Dim commissionVAT As Decimal = commissionVATTotal
                Dim calProductCommission As Integer = 0
                For Each p As ProductOrder_Data In productInSetList
                    If p.CommissionPrice <> 0 Then
                        calProductCommission += 1
                        ' The remainder holder gets the gross left over, less the VAT still
                        ' unassigned, as its price.
                        If calProductCommission = productCommission Then
                            priceCommission = retailPrice
                            vatCommission = commissionVAT
                            priceCommission -= vatCommission
                        Else
                            If Not RoundCommission Then
                                priceCommission = Format((p.CommissionPrice * productSetPrice) / totalCommission, "0.00")
                            Else
                                ' Gross share rounded to whole units. Example: set price 100 with
                                ' weights 33.3 and 66.7 gives the first component 33, and the last
                                ' one takes the remaining 67.
                                priceCommission = Format((p.CommissionPrice * productSetPrice) / totalCommission, "0")
                            End If
                            ' The remainder is reduced by the gross share before that share is
                            ' split into ex-VAT price and VAT.
                            retailPrice -= priceCommission
                            vatCommission = priceCommission - CalculateProductPriceExcludeVAT(priceCommission, clsUtilData.POSShopVAT)
                            priceCommission -= vatCommission
                            commissionVAT -= vatCommission
                        End If

                        ' Zero-weight components are skipped in this branch; they keep the
                        ' CommissionPrice of 0 from the first pass, and their CommissionVAT is not
                        ' set.
                        p.CommissionPrice = priceCommission
                        p.CommissionVAT = vatCommission
                    End If
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Copies order fromOrderID of transaction (fromTransID, fromComID) into (toTransID, toComID)
    ''' with copyAmount, together with its flexible set components. Returns False with the exception
    ''' text in resultText when the database work fails. Returns True on success and also when the
    ''' source order is not found. copyToNewOrderID returns the new order IDs as a ", "-separated
    ''' list.
    ''' </summary>
    Friend Function CopyOrderDetailToNewOrderDetailFront(ByVal clsVariable As ClassGlobalVariable, ByVal fromTransID As Integer, ByVal fromComID As Integer, ByVal fromOrderID As Integer, _
                                                 ByVal fromTableID As Integer, ByVal toTransID As Integer, ByVal toComID As Integer, ByVal toTableID As Integer, _
                                                 ByVal productID As Integer, ByVal productSet As Integer, ByVal copyAmount As Decimal, _
                                                 ByVal copyStaffID As Integer, ByVal copyFromComID As Integer, ByVal copyDateTime As Date, ByVal saleDate As Date, _
                                                 ByVal isCalculateOrderProcess As Boolean, ByVal frontFunctionID As Integer, ByVal copyReason As String, _
                                                 ByVal isForSplitTransaction As Boolean, ByVal fromSplitName As String, ByVal toSplitName As String, _
                                                 ByRef copyToNewOrderID As String, ByRef resultText As String) As Boolean

        ' Return copies work with negative amounts, use other source queries, and drop discounts
        ' and promotions.
        Dim isReturnOrder As Boolean
        If frontFunctionID = ControlFunctionID.ReturnOrder Then
            isReturnOrder = True
        Else
            isReturnOrder = False
        End If

        ' OrderGroupID is copied only when the order detail field list contains that column;
        ' otherwise 0 is written.
        Dim hasOrderGroup As Boolean = HasFieldInDataTable(clsUtilData.dtOrderDetailField, "OrderGroupID")

        Dim dtOrderProductSetLink As DataTable, dtOrderDetail As DataTable, dtProductComponentGroup As DataTable
        Dim r As DataRow(), r2 As DataRow()
        Dim templateFlexibleAddType As FlexibleAddProductType
        Dim i As Integer, setParentOrderID As Integer, newGroupID As Integer, newOrderGroupID As Integer, newProductAmount As Decimal, isInsertProductSet As Boolean
        Dim txnCP As MySqlTransaction
        Dim sqlStr As StringBuilder
        Dim totalAmount As Decimal, orderCanProcess As String, orderGroupResult As String
        Dim objInsertedOrderDetailList As List(Of CopyOrderDetail_Data)
        Dim copyOrderData As CopyOrderDetail_Data
        ' The copy time is formatted once for MySQL and reused for every row inserted.
        Dim copyDate As String = FormatDateTimeForMySQL(copyDateTime)
        Dim dtProductInTransaction As New DataTable
        Dim totalProductAmount As Decimal

        ' Products already in the target are loaded only when the target differs from the source
        ' and the shop property is on. Otherwise the table stays empty and history gets a total
        ' amount of 0.
        If fromTransID <> toTransID Or fromComID <> toComID Then
            If GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, POSShopPropertyType.CheckProductInTransaction, POSShopPropertyDefaultValue.CheckProductInTransaction) <> 0 Then
                dtProductInTransaction = POSDBSQLFront.POSManageTransaction.GetOrderProductForCopyOrderTo(clsVariable.POSDBUtil, clsVariable.POSConn, toTransID, toComID)
            End If
        End If

        ' The flexible add type matters only for flexible separate sets, where it decides whether
        ' components from flexible groups are copied.
        Select Case productSet
            Case ProductSetTypeID.OrderFlexibleSetSeparate, ProductSetTypeID.ProductFlexibleSetSeparate
                'Has templateFlexibleAddType
                templateFlexibleAddType = GetFlexibleAddProductType(clsVariable, productID)
            Case Else
                'not Has templateFlexibleAddType
                templateFlexibleAddType = FlexibleAddProductType.NormalFlexible
        End Select

        objInsertedOrderDetailList = New List(Of CopyOrderDetail_Data)()

        ' Cleared first, so every path that returns True hands back only the IDs created by this
        ' call.
        copyToNewOrderID = ""

        sqlStr = New StringBuilder

        ' All reads, ID allocation and inserts up to Commit use this serializable transaction.
        txnCP = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)

        Try
            Select Case productSet
                Case ProductSetTypeID.OrderFlexibleSetSeparate, ProductSetTypeID.ProductFlexibleSetSeparate
                    'Get Product Sep In Transaction
                    If isReturnOrder = False Then
                        dtOrderProductSetLink = GetOrderProductSetLinkFromOrderLink(clsVariable.POSDBUtil, clsVariable.POSConn, txnCP, fromOrderID, fromTransID, fromComID, True, clsUtilData.dtOrderProductSetLinkField)
                    Else
                        dtOrderProductSetLink = GetOrderProductSetLinkFromOrderLink(clsVariable.POSDBUtil, clsVariable.POSConn, txnCP, fromOrderID, fromTransID, fromComID, False, clsUtilData.dtOrderProductSetLinkField)
                    End If
                    ' Gives SetGroupNo and RequireAddAmountForProduct for each PGroupID, used
                    ' below to size each component.
                    dtProductComponentGroup = GetProductPComponentGroup(clsVariable.POSDBUtil, clsVariable.POSConn, txnCP, productID)
                Case Else
                    ' Non-set products get empty tables, so only the main line is copied.
                    dtOrderProductSetLink = New DataTable
                    dtProductComponentGroup = New DataTable
            End Select

            ' Builds the ID list for the source query and trims the trailing ", " with Mid.
            ' Example: order 5 with links 6 and 7 gives "5, 6, 7".
            orderCanProcess = fromOrderID & ", "
            For i = 0 To dtOrderProductSetLink.Rows.Count - 1
                orderCanProcess &= dtOrderProductSetLink.Rows(i)("OrderDetailID") & ", "
            Next

            If isReturnOrder = False Then
                dtOrderDetail = GetGroupOfOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, txnCP, fromTransID, fromComID, Mid(orderCanProcess, 1, Len(orderCanProcess) - 2), True)
            Else
                dtOrderDetail = GetGroupOfOrderDetailForChangeProduct(clsVariable.POSDBUtil, clsVariable.POSConn, txnCP, fromTransID, fromComID, Mid(orderCanProcess, 1, Len(orderCanProcess) - 2))
            End If

            For i = 0 To dtOrderDetail.Rows.Count - 1
                ' Null text columns become empty strings, so the CStr calls in the insert builder
                ' succeed.
                If IsDBNull(dtOrderDetail.Rows(i)("Comment")) Then dtOrderDetail.Rows(i)("Comment") = ""
                If IsDBNull(dtOrderDetail.Rows(i)("OtherFoodName")) Then dtOrderDetail.Rows(i)("OtherFoodName") = ""
            Next

            ' First free order ID in the target. The main line takes it, and each copied component
            ' takes the next value via += 1.
            newOrderGroupID = POSDBSQLFront.POSManageTransaction.GetNewOrderID(clsVariable.POSDBUtil, clsVariable.POSConn, txnCP, toTransID, toComID)

            'Copy All set 
            r = dtOrderDetail.Select("OrderDetailID = " & fromOrderID)

            ' A source order that is no longer present is not an error: nothing is written and
            ' True is returned with copyToNewOrderID empty.
            If r.Length = 0 Then
                'dont have in Transaction
                txnCP.Rollback()
                Return True
            End If

            If isReturnOrder Then
                ' For returns the amount is forced negative and the unit price is rebuilt from
                ' SalePrice ÷ Amount. Example: SalePrice 90, Amount 3, copyAmount 2 gives amount
                ' −2, Price 30, MinimumPrice −60.
                If copyAmount > 0 Then copyAmount = (-1 * copyAmount)
                'change copy amount to signed price
                r(0)("Price") = r(0)("SalePrice") / r(0)("Amount")
                r(0)("MinimumPrice") = (r(0)("Price") * copyAmount)

                'Process Discount not allow for Return and Return Void
                r(0)("DiscountAllow") = 0
                r(0)("PromotionPriceID") = 0
                r(0)("PromotionNPriceID") = 0
            End If

            'Keep Order detail in sqlStr before Add to Database not to lose the order 
            If hasOrderGroup Then
                ' The new line keeps the source line's OrderGroupID.
                newGroupID = r(0)("OrderGroupID")
            Else
                newGroupID = 0
            End If
            ' Each row's values are appended with a ", " separator; all rows are inserted together
            ' after the loop.
            sqlStr.Append(GenerateStringForAddOrder(newOrderGroupID, toTransID, toComID, r(0)("ProductID"), copyAmount, r(0)("RetailPrice"), r(0)("Price"), r(0)("MinimumPrice"), r(0)("DiscountAllow"), r(0)("VATType"), r(0)("ProductSetType"), CStr(r(0)("Comment")), r(0)("PromotionPriceID"), r(0)("PromotionNPriceID"), CStr(r(0)("OtherFoodName")), r(0)("OtherProductGroupID"), CStr(r(0)("PrinterID")), r(0)("PrintGroup"), r(0)("OrderStatusID"), r(0)("SaleMode"), r(0)("HasServiceCharge"), r(0)("PrintStatus"), copyStaffID, copyFromComID, toTableID, r(0)("StaffID"), newGroupID, copyDate, r(0)("ProductTotalPriceRoundingType"), clsUtilData.dtOrderDetailField) & ", ")

            ' Records the source ID, the target ID, the original amount, the copied amount and the
            ' unit price for the steps after Commit.
            objInsertedOrderDetailList.Add(CopyOrderDetail_Data.NewCopyOrderData(fromTransID, fromComID, fromOrderID, toTransID, toComID, newOrderGroupID, r(0)("ProductID"), CStr(r(0)("OtherFoodName")), r(0)("ProductSetType"), r(0)("Amount"), copyAmount, r(0)("Price"), r(0)("SubmitOrderDateTime")))

            copyToNewOrderID &= newOrderGroupID & ", "

            'Seperate Order Again
            If dtOrderProductSetLink.Rows.Count > 0 Then
                ' The main line's original amount is the divisor for scaling components;
                ' setParentOrderID links every copied component to the new main line.
                totalAmount = r(0)("Amount")
                setParentOrderID = newOrderGroupID
                For i = 0 To dtOrderProductSetLink.Rows.Count - 1
                    'Calculate amount, price in this set
                    r = dtOrderDetail.Select("OrderDetailID = " & dtOrderProductSetLink.Rows(i)("OrderDetailID"))
                    r2 = dtProductComponentGroup.Select("PGroupID = " & dtOrderProductSetLink.Rows(i)("PGroupID"))

                    isInsertProductSet = True

                    If r.Length <> 0 Then
                        'CalculateInSet
                        newProductAmount = r(0)("Amount")
                        ' Components whose PGroupID has no group row are not copied.
                        If r2.Length <> 0 Then
                            ' Fixed components (SetGroupNo 0) scale with the copied share.
                            ' Example: main amount 2, component amount 4, copyAmount 1 gives 2.
                            If r2(0)("SetGroupNo") = 0 Then
                                'Add Amount to link
                                newProductAmount = copyAmount * r(0)("Amount") / totalAmount
                                'Amount = copyAmount*Original Amount in Set/OrgAmountInSalePrice 
                            Else
                                'Add Amount to link
                                Select Case templateFlexibleAddType
                                    ' Buffet and NotAddFlexibleAsCopyOfAddAmount sets do not copy
                                    ' components from flexible groups.
                                    Case FlexibleAddProductType.BuffetProduct
                                        'Not add Product in Group
                                        isInsertProductSet = False
                                    Case FlexibleAddProductType.NotAddFlexibleAsCopyOfAddAmount
                                        'Not add Product in Group
                                        isInsertProductSet = False
                                    Case Else
                                        ' With a negative RequireAddAmountForProduct the component
                                        ' amount is multiplied by copyAmount without dividing.
                                        ' Example: copyAmount 1, component amount 4 gives 4.
                                        If r2(0)("RequireAddAmountForProduct") >= 0 Then
                                            'Add Amount to link
                                            newProductAmount = copyAmount * r(0)("Amount") / totalAmount
                                            'Amount = copyAmount*Original Amount in Set/OrgAmountInSalePrice 
                                        Else
                                            newProductAmount = copyAmount * r(0)("Amount")
                                        End If
                                End Select
                            End If
                        Else
                            'Nothing in Group  --> did not use
                            isInsertProductSet = False
                        End If

                        If isInsertProductSet Then
                            'create orderProductSetLink
                            newOrderGroupID += 1
                            AddNewProductSetLink(clsVariable.POSDBUtil, clsVariable.POSConn, txnCP, newOrderGroupID, toTransID, toComID, dtOrderProductSetLink.Rows(i)("ProductID"), dtOrderProductSetLink.Rows(i)("CommissionPrice"), dtOrderProductSetLink.Rows(i)("CommissionPriceVAT"), dtOrderProductSetLink.Rows(i)("PGroupID"), dtOrderProductSetLink.Rows(i)("SetGroupNo"), setParentOrderID, dtOrderProductSetLink.Rows(i)("AmountInFlexiblePerUnit"), True, clsUtilData.dtOrderProductSetLinkField)

                            ' Same return adjustment as the main line. newProductAmount is already
                            ' negative here because it is derived from the negated copyAmount.
                            If isReturnOrder Then
                                'change copy amount to signed price
                                r(0)("Price") = r(0)("SalePrice") / r(0)("Amount")
                                r(0)("MinimumPrice") = (r(0)("Price") * newProductAmount)

                                'Process Discount not allow for Return and Return Void
                                r(0)("DiscountAllow") = 0
                                r(0)("PromotionPriceID") = 0
                                r(0)("PromotionNPriceID") = 0
                            End If

                            If hasOrderGroup Then
                                newGroupID = r(0)("OrderGroupID")
                            Else
                                newGroupID = 0
                            End If

                            sqlStr.Append(GenerateStringForAddOrder(newOrderGroupID, toTransID, toComID, r(0)("ProductID"), newProductAmount, r(0)("RetailPrice"), r(0)("Price"), r(0)("MinimumPrice"), r(0)("DiscountAllow"), r(0)("VATType"), r(0)("ProductSetType"), CStr(r(0)("Comment")), r(0)("PromotionPriceID"), r(0)("PromotionNPriceID"), CStr(r(0)("OtherFoodName")), r(0)("OtherProductGroupID"), CStr(r(0)("PrinterID")), r(0)("PrintGroup"), r(0)("OrderStatusID"), r(0)("SaleMode"), r(0)("HasServiceCharge"), r(0)("PrintStatus"), copyStaffID, copyFromComID, toTableID, r(0)("StaffID"), newGroupID, copyDate, r(0)("ProductTotalPriceRoundingType"), clsUtilData.dtOrderDetailField) & ", ")

                            ' The component's own source order ID is recorded so its order
                            ' processing and history follow it.
                            objInsertedOrderDetailList.Add(CopyOrderDetail_Data.NewCopyOrderData(fromTransID, fromComID, r(0)("OrderDetailID"), toTransID, toComID, newOrderGroupID, r(0)("ProductID"), CStr(r(0)("OtherFoodName")), r(0)("ProductSetType"), r(0)("Amount"), newProductAmount, r(0)("Price"), r(0)("SubmitOrderDateTime")))

                            copyToNewOrderID &= newOrderGroupID & ", "
                        End If
                        'Process orderProductSetLink
                    End If
                Next
            End If

            ' orderCanProcess is reused for the SQL text; the trailing ", " is trimmed before the
            ' single insert.
            orderCanProcess = sqlStr.ToString
            AddNewOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, txnCP, Mid(orderCanProcess, 1, Len(orderCanProcess) - 2), clsUtilData.dtOrderDetailField)

            ' Every new line of a return is marked Returned. copyToNewOrderID still ends in ", "
            ' here, so it is trimmed into a local copy.
            If isReturnOrder And copyToNewOrderID <> "" Then
                orderCanProcess = Mid(copyToNewOrderID, 1, Len(copyToNewOrderID) - 2)
                SetReturnOrderTypeInOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, txnCP, toTransID, toComID, orderCanProcess, CancelOrderStatusID.Returned)
            End If

            txnCP.Commit()

        Catch ex As Exception
            ' Undoes the partial inserts and set links, and hands the exception text to the
            ' caller.
            txnCP.Rollback()
            resultText = ex.ToString
            Return False
        End Try

        ' Runs after Commit and without txnCP, once per inserted line. ToAmount moves that much of
        ' the source line's order processing to the new line.
        If isCalculateOrderProcess And clsUtilData.POSShopProperty("HasCheckerSystem") <> UseChecker.NotUse Then
            For Each copyOrderData In objInsertedOrderDetailList
                Select Case clsUtilData.POSShopProperty("HasCheckerSystem")
                    Case UseChecker.UseNewFront, UseChecker.UseMoreFront 'This case will must be calculate Order Process
                        POSOrderProcessSQL.POSOrderProcessSQL.MoveOrderProcessDetailToNewOrderProcessDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, copyOrderData.FromTransactionID, copyOrderData.FromComputerID, copyOrderData.FromOrderID, fromTableID, copyOrderData.ToTransactionID, copyOrderData.ToComputerID, copyOrderData.ToOrderID, toTableID, clsUtilData.POSShopID, copyOrderData.ToAmount, saleDate)
                    Case UseChecker.UseKDS
                        POSOrderProcessSQL.POSOrderProcessSQL.KDS_MoveKDSOrderProcessDetailToNewKDSOrderProcessDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, copyOrderData.FromTransactionID, copyOrderData.FromComputerID, copyOrderData.FromOrderID, fromTableID, copyOrderData.ToTransactionID, copyOrderData.ToComputerID, copyOrderData.ToOrderID, toTableID, copyOrderData.ToAmount, saleDate, isForSplitTransaction, fromSplitName, toSplitName)
                End Select
            Next
        End If
        ' NoControl copies write neither return links nor move history.
        If frontFunctionID <> ControlFunctionID.NoControl Then
            For Each copyOrderData In objInsertedOrderDetailList
                ' Lines with ProductID 0 are identified in history by their free-text name.
                If copyOrderData.ProductID = 0 Then
                    orderGroupResult = copyOrderData.OtherProductName
                Else
                    orderGroupResult = ""
                End If

                Select Case frontFunctionID
                    Case ControlFunctionID.ReturnOrder
                        ' ToAmount is negative for returns, so negating it stores positive values.
                        ' Example: ToAmount −2 at 30 gives amount 2 and total 60.
                        POSDBSQLFront.POSManageTransaction.InsertChangeTransactionOrderLink(clsVariable.POSDBUtil, clsVariable.POSConn, copyOrderData.ToTransactionID, copyOrderData.ToComputerID, copyOrderData.ToOrderID, copyOrderData.FromTransactionID, copyOrderData.FromComputerID, copyOrderData.FromOrderID, copyOrderData.ProductID, copyOrderData.OtherProductName, copyOrderData.ToAmount * (-1), (copyOrderData.ToPricePerUnit * copyOrderData.ToAmount) * (-1))
                    Case Else
                        totalProductAmount = 0
                        ' Takes the target's existing amount for the same product and set type as
                        ' the history's total. The matching row is flagged AlreadyProcess.
                        If dtProductInTransaction.Rows.Count <> 0 Then
                            If copyOrderData.ProductID = 0 Then
                                ' The free-text name is passed through ReplaceSuitableStringForSQL
                                ' before being quoted into the filter.
                                r = dtProductInTransaction.Select("OtherFoodName = '" & ReplaceSuitableStringForSQL(copyOrderData.OtherProductName) & "' AND ProductSetType = " & copyOrderData.ProductSet)
                            Else
                                r = dtProductInTransaction.Select("ProductID = " & copyOrderData.ProductID & " AND ProductSetType = " & copyOrderData.ProductSet)
                            End If
                            If r.Length > 0 Then
                                totalProductAmount = r(0)("TotalAmount")
                                r(0)("AlreadyProcess") = 1
                            End If
                        End If

                        ' FromAmount is the source line's original amount, and ToAmount is the
                        ' amount actually copied.
                        POSDBSQLFront.POSManageTransactionHistory.InsertMoveOrderHistory(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.dtHistoryOfMoveOrderDetailField, copyOrderData.FromTransactionID, copyOrderData.FromComputerID, copyOrderData.FromOrderID, fromTableID, copyOrderData.ProductID, orderGroupResult, copyOrderData.FromAmount, copyOrderData.ToPricePerUnit, copyOrderData.ToTransactionID, copyOrderData.ToComputerID, copyOrderData.ToOrderID, toTableID, totalProductAmount, copyOrderData.ToAmount, copyStaffID, copyFromComID, copyOrderData.SubmitOrderDateTime, copyDateTime, frontFunctionID, copyReason)
                End Select
            Next
        End If

        ' Trims the trailing separator; for example, "12, 13, " becomes "12, 13".
        If copyToNewOrderID <> "" Then
            copyToNewOrderID = Mid(copyToNewOrderID, 1, Len(copyToNewOrderID) - 2)
        End If

        resultText = ""
        Return True
    End Function


End Module
