' Shared helpers for the price calculation of a point-of-sale transaction. Each one builds SQL
' text from the values it is given and runs it through CDBUtil, with List for reads (a DataTable)
' and sqlExecute for writes, on the caller's MySqlConnection. A transaction is always picked out
' by the pair TransactionID and ComputerID. The intended path starts with
' GetOrderIDNotInOrderDetailPriceTemp, whose comma list of detail IDs goes to
' CreateCalculatePriceDetail to copy those rows into OrderDetailPriceCalculateTemp.
' GetOrderPriceDetail reads them back, and the update methods then write per-order service charge
' and VAT, transaction totals and the summary row. The only shared state is these tables.
Imports POSMySQL.POSControl
Imports MySql.Data.MySqlClient
Imports pRoMiSeUtil.pRoMiSeUtil
Imports pRoMiSeProgramProperty.pRoMiSeProgramProperty

''' <summary>
''' Friend with only Shared members, so it holds no instance state and is used straight from the
''' class within its assembly.
''' </summary>
Friend Class POSTransactionSummaryMySQL

#Region "Generate Calculate Price"
    ''' <summary>
    ''' Returns the OrderDetailIDs of the transaction's order rows, with status in the fixed list,
    ''' that have no row in OrderDetailPriceCalculateTemp yet, as text like "4, 9", or "" when there
    ''' are none.
    ''' </summary>
    Public Shared Function GetOrderIDNotInOrderDetailPriceTemp(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As String
        ' The LEFT OUTER JOIN with opc.OrderID IS NULL keeps only detail rows with no match. The
        ' temp table stores the detail ID in its OrderID column, which is why OrderDetailID is
        ' matched to OrderID.
        Dim strSQL As String = "Select od.OrderDetailID From OrderDetailFront od LEFT OUTER JOIN " & _
                                  "OrderDetailPriceCalculateTemp opc ON " & _
                                  " od.TransactionID = opc.TransactionID AND od.ComputerID = opc.ComputerID AND " & _
                                  " od.OrderDetailID = opc.OrderID " & _
                                  "Where od.TransactionID = " & transID & _
                                  " AND od.ComputerID = " & transComID & _
                                  " AND " & _
                                  " opc.OrderID IS NULL AND OrderStatusID IN (1,5,2,8,6,7) "

        Dim dtResult As DataTable = dbUtil.List(strSQL, objCnn)
        Dim strResult As String = ""
        ' Each ID is followed by ", ". With rows 4 and 9 this builds "4, 9, ", and the trailing
        ' two characters are cut below.
        For i As Integer = 0 To dtResult.Rows.Count - 1
            strResult &= dtResult.Rows(i)("OrderDetailID") & ", "
        Next
        If strResult <> "" Then
            ' Mid from 1 with length Len-2 drops the last ", ", so "4, 9, " (6 chars) becomes "4,
            ' 9", ready for an IN (...) list.
            Return Mid(strResult, 1, Len(strResult) - 2)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Copies the transaction's order rows into OrderDetailPriceCalculateTemp as the starting point
    ''' of price calculation. strOrderID is a comma list such as the one
    ''' GetOrderIDNotInOrderDetailPriceTemp returns.
    ''' </summary>
    Public Shared Function CreateCalculatePriceDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal strOrderID As String, ByVal shopID As Integer) As Decimal
        ' An empty list adds no ID filter, so every order row of the transaction with status in
        ' the list is copied.
        If strOrderID <> "" Then
            strOrderID = " AND od.OrderDetailID IN (" & strOrderID & ") "
        End If

        ' OrderDetailID is in the GROUP BY, so each group is one detail row and Max(OrderDetailID)
        ' is that ID. For Amount 2, Price 50 and RetailPrice 60, ProductTotalPrice and
        ' CalculatePrice are both 100 and ProductRetailPrice is 120. Every DiscountAllowBefore…
        ' and DiscountAllowSameLV… column starts as the row's DiscountAllow. ShopID comes from the
        ' argument, not the row, and the inner join to Products drops detail rows whose product is
        ' not in Products.
        Dim strSQL As String = "Insert INTO OrderDetailPriceCalculateTemp( " & _
                               "TransactionID, ComputerID, OrderID, ProductID, ProductName, " & _
                               " ShopID, ProductAmount, ProductPrice, ProductTotalPrice, " & _
                               "ProductRetailPrice, ProductMinimumPrice, DiscountAllow, " & _
                               " CalculatePrice, VATType, " & _
                               "DiscountAllowBeforeVoucher, DiscountAllowBeforeMember, " & _
                               " DiscountAllowBeforeStaff, DiscountAllowBeforeCoupon, " & _
                               "DiscountAllowBeforeOther, " & _
                               " DiscountAllowSameLVAtVoucher, DiscountAllowSameLVAtCoupon" & _
                               ") Select " & _
                               transID & ", " & _
                               transComID & ", Max(od.OrderDetailID), od.ProductID, " & _
                               "Max(p.ProductName) as ProductName, " & _
                               "   " & shopID & ", " & _
                               "Sum(od.Amount) as ProductAmount, od.Price as ProductPrice, " & _
                               "   (Sum(od.Amount) * od.Price) as ProductTotalPrice, " & _
                               "Sum(od.Amount * od.RetailPrice) as ProductRetailPrice, " & _
                               "   Sum(od.Amount * od.MinimumPrice) as ProductMinimumPrice, " & _
                               "od.DiscountAllow as DiscountAllow, " & _
                               "   (Sum(od.Amount) * od.Price) as CalculatePrice, " & _
                               "od.VATType, " & _
                               "od.DiscountAllow, " & _
                               "   od.DiscountAllow, od.DiscountAllow, od.DiscountAllow, " & _
                               "od.DiscountAllow, od.DiscountAllow, od.DiscountAllow " & _
                               "From OrderDetailFront od, Products p " & _
                               "Where od.ProductID = p.ProductID " & _
                               strOrderID & _
                               " AND " & _
                               " od.TransactionID = " & transID & _
                               " AND od.ComputerID = " & transComID & _
                               " AND " & _
                               " od.OrderStatusID IN (1,5,2,8,6,7) " & _
                               "Group by od.ProductID, od.OrderDetailID, od.Price, " & _
                               "od.DiscountAllow, " & _
                               "od.VATType "

        dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Reads the calculated temp rows back, each with its order's OrderStatusID and
    ''' HasServiceCharge. Only temp rows that still match an order detail row are returned, and no
    ''' status filter is applied here.
    ''' </summary>
    Public Shared Function GetOrderPriceDetail(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, _
                                               ByVal transID As Integer, _
                                               ByVal comID As Integer) As DataTable
        Dim strSQL As String = "Select op.*, od.OrderStatusID, od.HasServiceCharge " & _
                               "From OrderDetailFront od , OrderDetailPriceCalculateTemp op " & _
                               "Where od.TransactionID = op.TransactionID AND od.ComputerID = op.ComputerID AND " & _
                               " od.OrderDetailID = op.OrderID AND " & _
                               " od.TransactionID = " & transID & " AND od.ComputerID = " & comID
        Return dbUtil.List(strSQL, objcnn)
    End Function

    Public Shared Function GetOtherAmountDiscount(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, _
                                                  ByVal transID As Integer, _
                                               ByVal comID As Integer) As Decimal
        ' Reads the transaction-level amount discount that feeds the price calculation.
        Dim strSQL As String = "Select OtherAmountDiscount From OrderTransactionFront " & _
                               "Where TransactionID = " & transID & _
                               " AND ComputerID = " & comID
        Dim dtResult As DataTable = dbUtil.List(strSQL, objcnn)
        ' Takes the first row. With no transaction row for the pair, Rows(0) throws, and a NULL
        ' value cannot be returned as a Decimal.
        Return dtResult.Rows(0)("OtherAmountDiscount")
    End Function


    ''' <summary>
    ''' Overwrites the transaction's exclude-VAT, service charge and service-charge VAT whatever its
    ''' status, unlike SaveTransactionExcludeVATAndServiceCharge, which skips the listed statuses.
    ''' </summary>
    Public Shared Function UpdateExcludeVATAndServiceCharge(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, _
                                               ByVal transID As Integer, _
                                               ByVal comID As Integer, ByVal excludeVAT As Decimal, ByVal serviceCharge As Decimal, _
                                               ByVal serviceChargeVAT As Decimal) As Integer
        Dim result As Integer
        Dim strSQL As String = "Update OrderTransactionFront " & _
                               "Set TransactionExcludeVAT = " & excludeVAT & _
                               ", ServiceCharge = " & serviceCharge & _
                               ", ServiceChargeVAT = " & serviceChargeVAT & _
                               " Where TransactionID = " & transID & _
                               " AND ComputerID = " & comID
        dbUtil.sqlExecute(strSQL, objcnn)

        Return result
    End Function

    ''' <summary>
    ''' Stores the service charge and VAT worked out for one order line. orderID is matched against
    ''' OrderID, which holds the OrderDetailID copied in by CreateCalculatePriceDetail.
    ''' </summary>
    Public Shared Function UpdateOrderServiceChargeAndVATInCalculateTemp(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, _
                                               ByVal transID As Integer, _
                                               ByVal comID As Integer, _
                                               ByVal orderID As Integer, _
                                               ByVal serviceCharge As Decimal, _
                                               ByVal orderVAT As Decimal) As Integer
        Dim result As Integer
        Dim strSQL As String = " Update OrderDetailPriceCalculateTemp " & _
                               " Set SaleServiceCharge = " & serviceCharge & _
                               ", SaleVAT = " & orderVAT & _
                               " Where TransactionID = " & transID & _
                               " AND ComputerID = " & comID & _
                               " AND OrderID = " & orderID
        dbUtil.sqlExecute(strSQL, objcnn)

        Return result
    End Function

    ''' <summary>
    ''' Rewrites the summary of one transaction with the totals passed in.
    ''' </summary>
    Public Shared Function UpdateOrderTransactionSummaryTemp(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, _
                                               ByVal transID As Integer, _
                                               ByVal comID As Integer, _
                                               ByVal totalRetailPrice As Decimal, _
                                               ByVal subTotal As Decimal, _
                                               ByVal unSubmitPrice As Decimal, _
                                               ByVal excludeVAT As Decimal, _
                                               ByVal serviceCharge As Decimal, _
                                               ByVal transVAT As Decimal, _
                                               ByVal otherPercentDiscount As Decimal, _
                                               ByVal otherAmountDiscount As Decimal, _
                                               ByVal otherEachProductDiscount As Decimal, _
                                               ByVal priceNPromoDiscount As Decimal, _
                                               ByVal memberDiscount As Decimal, _
                                               ByVal staffDiscount As Decimal, _
                                               ByVal couponDiscount As Decimal, _
                                               ByVal voucherDiscount As Decimal, _
                                               ByVal grandTotal As Decimal, _
                                               ByVal totalProductAmount As Decimal _
                                               ) As Integer
        Dim result As Integer
        ' Deleting first and then inserting keeps one summary row per transaction from this
        ' method. Calling it twice leaves only the second call's values.
        Dim strSQL As String = "Delete From OrderTransactionSummaryTemp " & _
                               "Where TransactionID = " & transID & " AND ComputerID = " & comID
        dbUtil.sqlExecute(strSQL, objcnn)

        ' The VALUES order must follow the column list exactly, because every value is placed by
        ' position.
        strSQL = "Insert INTO OrderTransactionSummaryTemp(" & _
                 "TransactionID, ComputerID, TotalRetailPrice, " & _
                 " SubTotalPrice, UnSubmitPrice, " & _
                 " ExcludeVAT, ServiceCharge, TransactionVAT, OtherPercentDiscount, OtherAmountDiscount, OtherEachProductDiscount, " & _
                 " PriceNPromotionDiscount, MemberDiscount, StaffDiscount, CouponDiscount, VoucherDiscount, " & _
                 " GrandTotalPrice, TotalProductAmount" & _
                 ") VALUES(" & _
                 transID & "," & comID & ", " & totalRetailPrice & ", " & _
                 subTotal & ", " & unSubmitPrice & ", " & _
                 excludeVAT & ", " & serviceCharge & ", " & transVAT & ", " & _
                 otherPercentDiscount & "," & otherAmountDiscount & "," & otherEachProductDiscount & ", " & _
                 priceNPromoDiscount & ", " & memberDiscount & ", " & staffDiscount & ", " & couponDiscount & "," & _
                 voucherDiscount & ", " & _
                 grandTotal & ", " & _
                 totalProductAmount & " )"
        dbUtil.sqlExecute(strSQL, objcnn)

        Return result
    End Function

    ''' <summary>
    ''' Saves the final VAT split of the transaction, skipping transactions whose status is in the
    ''' list below.
    ''' </summary>
    Public Shared Function SaveTransactionExcludeVATAndServiceCharge(ByVal dbUtil As CDBUtil, _
                                               ByVal objcnn As MySqlConnection, _
                                               ByVal dtTransField As DataTable, _
                                               ByVal transID As Integer, _
                                               ByVal transComID As Integer, _
                                               ByVal excludeVAT As Decimal, _
                                               ByVal serviceChargeWithoutVAT As Decimal, _
                                               ByVal serviceChargeVAT As Decimal, _
                                               ByVal otherIncome As Decimal, _
                                               ByVal otherIncomeVAT As Decimal, _
                                               ByVal exemptVAT As Decimal) As Integer
        Dim strExemptVAT As String = ""
        ' TransactionExemptVAT is set only when dtTransField has a column of that name, so the
        ' same statement runs whether or not that column is present. Otherwise exemptVAT is
        ' ignored.
        If HasFieldInDataTable(dtTransField, "TransactionExemptVAT") = True Then
            strExemptVAT = ", TransactionExemptVAT = " & exemptVAT & " "
        End If
        ' Builds the text "2, 5, 8, 11, 12, 13" for the NOT IN filter. A transaction with one of
        ' these statuses is left unchanged.
        Dim strVoidStatusID As String = 2 & ", " & 5 & ", " & 8 & ", " & 11 & ", " & 12 & ", " & 13
        Dim strSQL As String = "Update OrderTransactionFront " & _
                               "Set TransactionExcludeVAT = " & excludeVAT & _
                               ", ServiceCharge = " & serviceChargeWithoutVAT.ToString & _
                               ", ServiceChargeVAT = " & serviceChargeVAT & _
                               ", OtherIncome = " & otherIncome & _
                               ", OtherIncomeVAT = " & otherIncomeVAT & _
                               strExemptVAT & _
                               " Where TransactionID = " & transID & _
                               " AND ComputerID = " & transComID & _
                               " AND TransactionStatusID NOT IN (" & strVoidStatusID & ") "
        ' Returns whatever CDBUtil.sqlExecute returns for the update.
        Return dbUtil.sqlExecute(strSQL, objcnn)
    End Function

    ''' <summary>
    ''' Updates only the other-income amount and its VAT, with no status filter, leaving the VAT and
    ''' service charge columns untouched.
    ''' </summary>
    Public Shared Function SaveTransactionOtherIncome(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, _
                                            ByVal transID As Integer, _
                                            ByVal comID As Integer, _
                                            ByVal otherIncome As Decimal, _
                                            ByVal otherIncomeVAT As Decimal) As Integer
        Dim strSQL As String = "Update OrderTransactionFront " & _
                              "Set OtherIncome = " & otherIncome & _
                              ", OtherIncomeVAT = " & otherIncomeVAT & _
                              " Where TransactionID = " & transID & _
                              " AND ComputerID = " & comID
        Return dbUtil.sqlExecute(strSQL, objcnn)
    End Function
#End Region

    ''' <summary>
    ''' Lists the split transactions made from one original transaction, in SplitNo order. The join
    ''' to OrderTransactionFront on SplitTransactionID and SplitComputerID adds each split's own
    ''' SaleDate and NoCustomer. Split rows with no matching transaction row are left out.
    ''' </summary>
    Public Shared Function ListSplitOrderTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                             ByVal originalTransID As Integer, ByVal originalComID As Integer) As DataTable
        Dim strSQL As String = " Select sp.*, ot.SaleDate, ot.NoCustomer " & _
                              " From SplitOrderTransactionFront sp, OrderTransactionFront ot " & _
                              " Where OriginalTransactionID = " & originalTransID & " AND OriginalComputerID = " & originalComID & " AND " & _
                              "ot.TransactionID = sp.SplitTransactionID AND ot.ComputerID = sp.SplitComputerID " & _
                              " Order by SplitNo "
        Return dbUtil.List(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Counts distinct print numbers, not rows. Records with PrintNo 1, 1 and 2 give 2, and a
    ''' transaction with no records gives 0.
    ''' </summary>
    Public Shared Function GetNumberOfPrintRecordNo(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                             ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Dim strSQL As String = "Select Distinct PrintNo From OrderPrintNoRecordFront " & _
                                "Where TransactionID = " & transID & " AND ComputerID = " & transComID
        Dim dtPrintNo As DataTable = dbUtil.List(strSQL, objCnn)
        Return dtPrintNo.Rows.Count
    End Function

End Class
