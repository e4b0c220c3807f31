Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl

Partial Friend Class POSDiscountMySQL

    ''' <summary>
    ''' Each item's prices come from its OrderDetailPriceCalculateTemp row, matched on OrderID with
    ''' the same transaction and computer, so an item without a calculated-price row is dropped even
    ''' when it has an SCD promotion. IsManualSelectPromotion is the largest flag across the item's
    ''' groups, so it is nonzero when any one group has it set.
    ''' </summary>
    Public Shared Function GetOrderDetailForSCDOrderDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As DataTable
        ' Each item becomes one row, and only items with at least one promotion row in a price
        ' group marked IsSCDExemptVAT are returned. Discounts of 10 and 5 from groups 7 and 9 give
        ' SCDDiscount 15 and PriceGroupID 7.
        Dim strSQL As String = "Select od.OrderDetailID, od.ProductID, opt.FoodTotalPrice as TotalPrice, opt.CalculatePrice as SalePrice, od.VATType, od.ProductSetType, " & _
                               " op.PriceGroupID, op.SCDDiscount, op.IsManualSelectPromotion " & _
                               "From OrderDetailFront od, OrderDetailPriceCalculateTemp opt, " & _
                               " (Select op.OrderDetailID, Min(op.PriceGroupID) as PriceGroupID, Max(pg.IsManualSelectPromotion) as IsManualSelectPromotion, " & _
                               "   Sum(DiscountPrice) as SCDDiscount " & _
                               "   From OrderPromotionDiscountDetailFront op, PromotionPriceGroup pg " & _
                               "   Where op.TransactionID = " & transID & " AND op.ComputerID = " & transComID & " AND op.PriceGroupID = pg.PriceGroupID AND " & _
                               "      pg.IsSCDExemptVAT <> " & CStr(0) & " " & _
                               "   Group By op.OrderDetailID) op " & _
                               "Where od.OrderDetailID = opt.OrderID AND od.TransactionID = opt.TransactionID AND od.ComputerID = opt.ComputerID AND " & _
                               " od.TransactionID = " & transID & " AND od.ComputerID = " & transComID & " AND od.OrderDetailID = op.OrderDetailID "
        Return dbUtil.List(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Only order lines that also have a SCDDiscount_OrderDetail row count. For example, lines with
    ''' SalePrice 100 and 50, where the 50 line has status 4, give SalePrice 100. Callers reading
    ''' the single row must allow for DBNull sums.
    ''' </summary>
    Public Shared Function GetSCDExemptVATDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As DataTable
        ' Order details with OrderStatusID 3 or 4 are left out of the sums.
        Dim strNotStatus As String = CStr(3) & ", " & CStr(4)
        ' Without Group By this always yields one row, and the sums are NULL when nothing matches.
        Dim strSQL As String = "Select Sum(SalePrice) as SalePrice, Sum(SalePriceVAT) as SalePriceVAT, Sum(SalePriceBeforeVAT) as SalePriceBeforeVAT " & _
                               "From OrderDetailFront od, SCDDiscount_OrderDetail sd " & _
                               "Where od.TransactionID = " & transID & " AND od.ComputerID = " & transComID & _
                               " AND od.TransactionID = sd.TransactionID AND od.ComputerID = sd.ComputerID AND od.OrderDetailID = sd.OrderDetailID AND od.OrderStatusID Not IN (" & strNotStatus & ") "
        Return dbUtil.List(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' For example, setting isVoid 1 for price group 7, where three rows exist and one is already
    ''' 1, updates and returns 2. Rows of other price groups in the same transaction keep their
    ''' flag.
    ''' </summary>
    Public Shared Function PTTWallet_SetIsVoidInEDCCheckPromotionInfo(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, _
                                                                      ByVal priceGroupID As Integer, ByVal isVoid As Integer, ByVal updateDate As String) As Integer

        ' Rows whose IsVoid already equals the requested value are not updated, so the result
        ' counts only flags actually changed, and a repeated call returns 0. updateDate goes into
        ' the SQL as written, so it must already be a valid SQL value or expression.
        Dim strSQL As String = "Update EDC_CheckPromotionInfo Set IsVoid = " & isVoid & ", UpdateDateTime = " & updateDate & _
                               " Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND PriceGroupID = " & priceGroupID & _
                               " AND  IsVoid <> " & isVoid
        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Every value except InsertDateTime is passed as a parameter, so reasonText may contain quotes
    ''' without escaping. InsertDateTime is taken from the database server clock through Now(),
    ''' while saleDate is whatever the caller supplies.
    ''' </summary>
    Public Shared Function InsertSkipCalculatePriceHistory(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, _
                                                           ByVal shopID As Integer, ByVal saleDate As Date, ByVal historyType As Integer, ByVal skipType As Integer, _
                                                           ByVal priceBeforeChange As Decimal, ByVal priceAfterChange As Decimal, ByVal staffID As Integer, _
                                                           ByVal authorizeStaffID As Integer, ByVal reasonText As String, ByVal fromComID As Integer) As Integer
        Dim strSQL As String = "Insert INTO SkipCalculatePriceHistory(TransactionID, ComputerID, ShopID, SaleDate, HistoryType, SkipType, " & _
                               "PriceBeforeChange, PriceAfterChange, StaffID, AuthorizeStaffID, ReasonText, FromComputerID, InsertDateTime) " & _
                               "Values(@transID, @comID, @shopID, @saleDate, @historyType, @skipType, @priceBefore, @priceAfter, @staffID, @authorizeStaffID, @reasonText, @fromComID, Now())"
        ' The command is disposed when the block ends, even when the insert throws.
        Using cmd As New MySqlCommand(strSQL, objCnn)
            cmd.Parameters.AddWithValue("@transID", transID)
            cmd.Parameters.AddWithValue("@comID", transComID)
            cmd.Parameters.AddWithValue("@shopID", shopID)
            ' saleDate is sent as a Date parameter, so no date text formatting is needed here.
            cmd.Parameters.AddWithValue("@saleDate", saleDate)
            cmd.Parameters.AddWithValue("@historyType", historyType)
            cmd.Parameters.AddWithValue("@skipType", skipType)
            cmd.Parameters.AddWithValue("@priceBefore", priceBeforeChange)
            cmd.Parameters.AddWithValue("@priceAfter", priceAfterChange)
            cmd.Parameters.AddWithValue("@staffID", staffID)
            cmd.Parameters.AddWithValue("@authorizeStaffID", authorizeStaffID)
            cmd.Parameters.AddWithValue("@reasonText", reasonText)
            cmd.Parameters.AddWithValue("@fromComID", fromComID)
            ' ExecuteNonQuery needs objCnn to be open already, and returns the number of rows
            ' inserted, which is 1 on success.
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    ''' <summary>
    ''' Rows are summed per VoucherID across all computers. For example, a voucher with rows Used 0
    ''' and 1 sums to 1 and is listed, while one with rows 0 and 0 sums to 0 and is not. The
    ''' voucherTypeID is passed as a parameter rather than joined into the text.
    ''' </summary>
    Public Shared Function GetUsedCouponVoucherNumber(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal voucherTypeID As Integer) As DataTable
        ' A number is used while the uses of all computers (Vouchers.Used) add up to more than 0.
        Dim strSQL As String = "Select VoucherID From Vouchers Where VoucherTypeID = @voucherTypeID Group By VoucherID Having Sum(Used) > 0"
        ' The table is created here, so a type with no used vouchers still returns an empty table
        ' rather than Nothing.
        Dim dtResult As New DataTable
        Using cmd As New MySqlCommand(strSQL, objCnn)
            cmd.Parameters.AddWithValue("@voucherTypeID", voucherTypeID)
            ' Fill opens the connection itself when it is closed and closes it again afterwards.
            ' This differs from the insert above, which needs an open connection.
            Using adapter As New MySqlDataAdapter(cmd)
                adapter.Fill(dtResult)
            End Using
        End Using
        ' The caller gets one VoucherID column, with each ID listed once because of the Group By.
        Return dtResult
    End Function

End Class
