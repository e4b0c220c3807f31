' Builds and runs MySQL statements for the discount calculation of one POS transaction, which is
' identified everywhere by TransactionID plus ComputerID. Selects go through dbUtil.List and
' return a DataTable, while updates, deletes and inserts go through dbUtil.sqlExecute and return
' its Integer result. Most queries read the working table OrderDetailPriceCalculateTemp joined to
' OrderDetailFront on order line, and many take strOrderID, a comma-separated list of order line
' IDs, to narrow the work to those lines. The shared flag
' FrontUtil.clsUtilData.POSDiscountHasSaleMode selects between queries that ignore sale mode and
' queries that match a promotion's SaleMode to the order's, where a promotion SaleMode of 0
' matches any order. RestoreCalculatePriceToInitial and ResetEachProductOtherDiscount write the
' CalculatePrice and discount columns that the select methods then read back.
Imports POSMySQL
Imports MySql.Data.MySqlClient

Partial Class POSDiscountMySQL

    ''' <summary>
    ''' Returns the order lines a price-group promotion can discount, each carrying the group's
    ''' percent and amount as DiscountPercent and DiscountAmount columns.
    ''' </summary>
    Public Shared Function GetPromotionDiscountDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection, _
                                                      ByVal priceGroupID As Integer, _
                                                      ByVal transID As Integer, ByVal transComID As Integer, ByVal strOrderID As String, _
                                                      ByVal dType As POSTypeClass.DiscountType) As DataTable
        Dim strSQL As String
        Dim dt As DataTable
        Dim I As Integer
        Dim strProduct As String
        Dim dicPercent As Decimal, dicAmount As Decimal
        Dim strAmount As String
        Dim strAdd As String

        ' strOrderID is pasted as is into an IN list, so it must already be comma-separated IDs
        ' such as "12, 15"; an empty string leaves the whole transaction in scope.
        If strOrderID <> "" Then
            strAdd = " AND opct.OrderID IN (" & strOrderID & ") "
        Else
            strAdd = " "
        End If

        ' Without sale mode the work takes two queries: the first collects the group's product IDs
        ' that occur in this transaction, and the second uses them as an IN list.
        If FrontUtil.clsUtilData.POSDiscountHasSaleMode = False Then
            strSQL = "Select Distinct pd.ProductID From PromotionDiscount pd, OrderDetailFront od Where pd.PriceGroupID = " & priceGroupID & " AND pd.ProductID = od.ProductID AND " & _
                            " od.TransactionID = " & transID & " AND od.ComputerID = " & transComID
            If strOrderID <> "" Then
                strSQL = strSQL & " AND od.OrderDetailID IN (" & strOrderID & ") "
            End If
            dt = dbUtil.List(strSQL, objcnn)
            ' With no matching product, "-1" keeps the later IN clause valid SQL, so lines with
            ' FoodID = 0, plus any FoodID equal to -1, are what can still come back.
            If dt.Rows.Count = 0 Then
                strProduct = "-1"
            Else
                strProduct = ""
                For I = 0 To dt.Rows.Count - 1
                    strProduct = strProduct & dt.Rows(I)("ProductID") & ", "
                Next
                ' Cuts the trailing ", " from the joined list; for example, "3, 7, " has length 6,
                ' so Mid keeps characters 1 to 4, giving "3, 7".
                strProduct = Mid(strProduct, 1, Len(strProduct) - 2)
            End If
            strSQL = "Select PercentDiscount, DiscountAmount From PromotionPriceGroup Where PriceGroupID = " & priceGroupID
            dt = dbUtil.List(strSQL, objcnn)

            ' Takes the first PromotionPriceGroup row for the group without checking the row
            ' count, so the group is expected to exist.
            dicPercent = dt.Rows(0)("PercentDiscount")
            ' For a PriceGroupPredefined discount the amount is forced to 0, which leaves only the
            ' percent.
            If dType = POSTypeClass.DiscountType.PriceGroupPredefined Then
                dicAmount = 0
            Else
                dicAmount = dt.Rows(0)("DiscountAmount")
            End If

            ' The percent and amount are written into the SQL as literal values, so every returned
            ' row has the same two values. This branch requires DiscountAllow = 1, and FoodID = 0
            ' lines are included whatever the product list holds.
            strSQL = "Select OrderID, FoodAmount as ProductAmount, FoodMinimumPrice as MinimumPrice, " & _
                    dicPercent & " as DiscountPercent, " & dicAmount & " as DiscountAmount, CalculatePrice, od.SubmitOrderDateTime " & _
                    "From OrderDetailPriceCalculateTemp opct, OrderDetailFront od " & _
                    "Where od.OrderDetailID = opct.OrderID AND od.TransactionID = opct.TransactionID AND od.ComputerID = opct.ComputerID AND " & _
                    " opct.DiscountAllow = 1 AND (opct.FoodID In (" & _
                            strProduct & ") OR opct.FoodID = 0) AND " & _
                    " opct.TransactionID = " & transID & _
                            " AND opct.ComputerID = " & transComID & strAdd
            Return dbUtil.List(strSQL, objcnn)
        Else
            ' In sale-mode mode, PriceGroupPredefined again zeroes the amount, here by selecting
            ' the literal 0 in place of pg.DiscountAmount.
            If dType = POSTypeClass.DiscountType.PriceGroupPredefined Then
                strAmount = " 0 "
            Else
                strAmount = " pg.DiscountAmount "
            End If
            ' One UNION query. The first half matches lines through PromotionDiscount on product
            ' and sale mode, and the second half adds FoodID = 0 lines with the group's values.
            ' Unlike the other branch, a line also qualifies when DiscountAllowSameLV = 1 and
            ' DiscountAllow = 0. UNION without ALL removes rows that both halves return.
            strSQL = "Select Distinct opct.OrderID, opct.FoodAmount as ProductAmount, opct.FoodMinimumPrice as MinimumPrice, pg.PercentDiscount as DiscountPercent, " & strAmount & " as DiscountAmount, " & _
            "opct.CalculatePrice, od.SubmitOrderDateTime From OrderDetailPriceCalculateTemp opct, OrderDetailFront od, PromotionPriceGroup pg, PromotionDiscount pd" & _
                    " Where ((opct.DiscountAllow = 1) OR (opct.DiscountAllowSameLV = 1 AND opct.DiscountAllow = 0)) AND " & _
                    " pg.PriceGroupID = " & priceGroupID & " AND pg.PriceGroupID = pd.PriceGroupID AND " & _
                    "pd.ProductID = od.ProductID AND " & _
                            " (pd.SaleMode = od.SaleMode OR pd.SaleMode = 0) AND " & _
                        " od.TransactionID = opct.TransactionID AND od.ComputerID = opct.ComputerID AND od.OrderDetailID = opct.OrderID AND " & _
                        "  opct.TransactionID = " & transID & _
                                " AND opct.ComputerID = " & transComID & strAdd & _
                    " UNION Select opct.OrderID, opct.FoodAmount as ProductAmount, opct.FoodMinimumPrice as MinimumPrice, " & _
                        "pg.PercentDiscount as DiscountPercent, " & strAmount & " as DiscountAmount, opct.CalculatePrice, od.SubmitOrderDateTime " & _
                    "From OrderDetailFront od, OrderDetailPriceCalculateTemp opct, PromotionPriceGroup pg " & _
                            "Where od.TransactionID = opct.TransactionID AND od.ComputerID = opct.ComputerID AND od.OrderDetailID = opct.OrderID AND " & _
                            " ((opct.DiscountAllow = 1) OR " & _
                            "(opct.DiscountAllowSameLV = 1 AND opct.DiscountAllow = 0)) AND " & _
                            " opct.FoodID = 0 AND pg.PriceGroupID = " & priceGroupID & " AND " & _
                            " opct.TransactionID = " & transID & _
                                " AND opct.ComputerID = " & transComID & strAdd
            Return dbUtil.List(strSQL, objcnn)
        End If
    End Function

    ''' <summary>
    ''' Overload that passes an empty order list, which covers every line of the transaction.
    ''' </summary>
    Public Shared Function GetPromotionDiscountDetailForEachProduct(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection, _
                                                                    ByVal priceGroupID As Integer, _
                                                            ByVal transID As Integer, ByVal transComID As Integer) As DataTable
        Return GetPromotionDiscountDetailForEachProduct(dbUtil, objcnn, priceGroupID, transID, transComID, "")
    End Function

    ''' <summary>
    ''' Returns per-product promotion rows from PromotionProducts, where each row carries its own
    ''' DiscountAmount, DiscountPercent and AmountOrPercent instead of one group-wide value.
    ''' </summary>
    Public Shared Function GetPromotionDiscountDetailForEachProduct(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection, _
                                                                    ByVal priceGroupID As Integer, _
                                                            ByVal transID As Integer, ByVal transComID As Integer, ByVal strOrderID As String) As DataTable
        Dim strSQL As String
        Dim dt As DataTable
        Dim I As Integer
        Dim drFind() As DataRow

        If FrontUtil.clsUtilData.POSDiscountHasSaleMode = False Then
            ' A line qualifies when DiscountAllow = 1, or when DiscountAllow = 0 and
            ' DiscountAllowSameLV = 1, and its FoodID has a PromotionProducts row in the group.
            strSQL = "Select OrderID, FoodMinimumPrice as MinimumPrice, pp.DiscountAmount, " & _
            " pp.DiscountPercent, CalculatePrice, FoodAmount as ProductAmount, pp.AmountOrPercent, od.SubmitOrderDateTime " & _
                    "From OrderDetailFront od, OrderDetailPriceCalculateTemp opct, " & _
                    "PromotionProducts pp " & _
                    "Where od.OrderDetailID = opct.OrderID AND od.TransactionID = opct.TransactionID AND od.ComputerID = opct.ComputerID AND " & _
                        " ((opct.DiscountAllow = 1) OR (opct.DiscountAllow = 0 AND opct.DiscountAllowSameLV = 1)) AND " & _
                        " opct.FoodID = pp.ProductID AND " & _
                        " opct.TransactionID = " & transID & _
                            " AND opct.ComputerID = " & transComID & _
                        " AND  pp.PriceGroupID = " & priceGroupID
            If strOrderID <> "" Then
                strSQL = strSQL & " AND opct.OrderID IN (" & strOrderID & ") "
            End If
            Return dbUtil.List(strSQL, objcnn)
        Else
            ' The sale-mode query also returns OrderSaleMode and PromotionSaleMode, which the loop
            ' below uses to keep one promotion row per order line.
            strSQL = "Select opct.OrderID, opct.FoodMinimumPrice as MinimumPrice, pp.DiscountAmount, " & _
            " pp.DiscountPercent, opct.CalculatePrice, opct.FoodAmount as ProductAmount, pp.AmountOrPercent, " & _
            "od.SaleMode as OrderSaleMode, " & _
            " pp.SaleMode as PromotionSaleMode, od.SubmitOrderDateTime " & _
                    "From OrderDetailFront od, OrderDetailPriceCalculateTemp opct, " & _
                    "PromotionProducts pp " & _
                    "Where ((opct.DiscountAllow = 1) OR (opct.DiscountAllow = 0 AND opct.DiscountAllowSameLV = 1)) AND " & _
                        " opct.FoodID = pp.ProductID AND" & _
                        " od.TransactionID = opct.TransactionID AND od.ComputerID = opct.ComputerID AND " & _
                        " od.OrderDetailID = opct.OrderID AND (pp.SaleMode = od.SaleMode " & _
                        "OR pp.SaleMode = 0) AND " & _
                        " opct.TransactionID = " & transID & _
                            " AND opct.ComputerID = " & transComID & _
                        " AND  pp.PriceGroupID = " & priceGroupID
            If strOrderID <> "" Then
                strSQL = strSQL & " AND opct.OrderID IN (" & strOrderID & ") "
            End If

            ' The join accepts a promotion row whose SaleMode equals the order's or is 0, so one
            ' order line can match several rows.
            dt = dbUtil.List(strSQL, objcnn)

            ' For an OrderID with more than one row, a row whose promotion sale mode differs from
            ' the order's is removed. For example, order 5 in sale mode 2 matching rows with
            ' SaleMode 2 and 0 keeps only the SaleMode 2 row. Select runs again on every pass, so
            ' once duplicates shrink to one row, that last row stays even when its mode is 0.
            For I = 0 To dt.Rows.Count - 1
                ' The For upper bound was fixed when the loop started, so this guard stops the
                ' loop once removals have shrunk the table.
                If I >= dt.Rows.Count Then Exit For
                drFind = dt.Select("OrderID = " & dt.Rows(I)("OrderID"))
                If drFind.Length > 1 Then
                    If dt.Rows(I)("OrderSaleMode") <> _
                        dt.Rows(I)("PromotionSaleMode") Then
                        dt.Rows.RemoveAt(I)
                        I = I - 1
                    End If
                End If
            Next
            Return dt
        End If

    End Function

    ''' <summary>
    ''' Returns the order lines a voucher's price group can apply to, skipping lines whose
    ''' CalculatePrice is 0, with rows sorted by VATType and then by ascending CalculatePrice.
    ''' </summary>
    Public Shared Function GetAllProductVoucherCanUse(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection, _
                                                      ByVal voucherPriceGroupID As Integer, _
                                                      ByVal transID As Integer, ByVal transComID As Integer, ByVal strOrderID As String) As DataTable
        Dim strSQL As String
        Dim dt As DataTable
        Dim I As Integer
        Dim strProduct As String
        Dim strAdd As String

        If strOrderID <> "" Then
            ' Here the filter uses the bare OrderID column, which the tables' shared columns must
            ' let MySQL resolve.
            strAdd = " AND OrderID IN (" & strOrderID & ") "
        Else
            strAdd = " "
        End If

        If FrontUtil.clsUtilData.POSDiscountHasSaleMode = False Then
            strSQL = "Select Distinct pd.ProductID From PromotionDiscount pd, OrderDetailFront od Where pd.PriceGroupID = " & voucherPriceGroupID & " AND pd.ProductID = od.ProductID AND " & _
                            " od.TransactionID = " & transID & " AND od.ComputerID = " & transComID
            If strOrderID <> "" Then
                strSQL = strSQL & " AND od.OrderDetailID IN (" & strOrderID & ") "
            End If
            dt = dbUtil.List(strSQL, objcnn)
            If dt.Rows.Count = 0 Then
                ' Unlike GetPromotionDiscountDetail, this list carries its own parentheses, so an
                ' empty match becomes "(-1) ".
                strProduct = "(-1) "
            Else
                strProduct = ""
                For I = 0 To dt.Rows.Count - 1
                    strProduct = strProduct & dt.Rows(I)("ProductID") & ", "
                Next
                strProduct = "(" & Mid(strProduct, 1, Len(strProduct) - 2) & ")"
            End If
            ' The sort puts rows into VAT type groups, with the cheapest line first in each group.
            strSQL = "Select OrderID, FoodID, CalculatePrice, FoodMinimumPrice as MinimumPrice, opct.VATType, od.SubmitOrderDateTime" & _
                    " From OrderDetailPriceCalculateTemp opct, OrderDetailFront od" & _
                    " Where od.OrderDetailID = opct.OrderID AND od.ComputerID = opct.ComputerID AND od.TransactionID = opct.TransactionID AND " & _
                        " (FoodID IN " & strProduct & " OR FoodID = 0) AND " & _
                        "CalculatePrice <> 0 AND " & _
                        " ((opct.DiscountAllow = 1) OR (opct.DiscountAllow = 0 AND DiscountAllowSameLV = 1)) AND  " & _
                        " opct.TransactionID = " & transID & _
                    " AND opct.ComputerID = " & transComID & " AND opct.CalculatePrice <> 0 " & strAdd & _
                    " Order by VATType ASC, CalculatePrice ASC "
            Return dbUtil.List(strSQL, objcnn)
        Else
            ' In sale-mode mode, the first SELECT matches products and sale mode through
            ' PromotionDiscount, and the second adds FoodID = 0 lines without any price-group
            ' join. The ORDER BY after the last SELECT sorts the whole UNION result.
            strSQL = "Select Distinct opct.OrderID, opct.FoodID, opct.CalculatePrice, opct.FoodMinimumPrice as MinimumPrice, opct.VATType, " & _
            " od.SubmitOrderDateTime" & _
            " From OrderDetailPriceCalculateTemp opct, OrderDetailFront od, PromotionPriceGroup pg, PromotionDiscount pd" & _
                    " Where ((opct.DiscountAllow = 1) OR (opct.DiscountAllowSameLV = 1 AND opct.DiscountAllow = 0)) AND " & _
                    " pg.PriceGroupID = " & voucherPriceGroupID & " AND pg.PriceGroupID = pd.PriceGroupID AND " & _
                        "pd.ProductID = od.ProductID AND " & _
                        " (pd.SaleMode = od.SaleMode OR pd.SaleMode = 0) AND opct.CalculatePrice <> 0 AND " & _
                        " od.TransactionID = opct.TransactionID AND od.ComputerID = opct.ComputerID AND od.OrderDetailID = opct.OrderID AND " & _
                        "  opct.TransactionID = " & transID & _
                                " AND opct.ComputerID = " & transComID & " AND opct.CalculatePrice <> 0 " & strAdd
            strSQL = strSQL & " UNION Select opct.OrderID, opct.FoodID, opct.CalculatePrice, opct.FoodMinimumPrice as MinimumPrice, opct.VATType, " & _
            "od.SubmitOrderDateTime From OrderDetailPriceCalculateTemp opct, OrderDetailFront od" & _
                    " Where od.TransactionID = opct.TransactionID AND od.ComputerID = opct.ComputerID AND od.OrderDetailID = opct.OrderID AND " & _
                            " ((opct.DiscountAllow = 1) Or" & _
                            " (opct.DiscountAllowSameLV = 1 And opct.DiscountAllow = 0)) And " & _
                            " opct.FoodID = 0" & " AND opct.CalculatePrice <> 0 AND " & _
                            " opct.TransactionID = " & transID & _
                            " AND opct.ComputerID = " & transComID & " AND opct.CalculatePrice <> 0 " & strAdd & _
                    " Order by VATType ASC, CalculatePrice ASC "
            Return dbUtil.List(strSQL, objcnn)
        End If
    End Function


    ''' <summary>
    ''' Overload that totals over every line of the transaction.
    ''' </summary>
    Public Shared Function GetTotalSaleAndMinimumPriceForOtherDiscount(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As DataTable
        Return GetTotalSaleAndMinimumPriceForOtherDiscount(dbUtil, objcnn, transID, transComID, "")
    End Function
    ''' <summary>
    ''' Totals CalculatePrice and FoodMinimumPrice over DiscountAllow = 1 lines only. SUM with no
    ''' matching rows still returns one row, with NULL values.
    ''' </summary>
    Public Shared Function GetTotalSaleAndMinimumPriceForOtherDiscount(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection, _
                                                                       ByVal transID As Integer, ByVal transComID As Integer, ByVal strOrderID As String) As DataTable
        Dim strSQL As String = "Select Sum(CalculatePrice) as TotalSalePrice, Sum(FoodMinimumPrice) as TotalMinimumPrice From OrderDetailPriceCalculateTemp Where " & _
        "TransactionID = " & transID & " AND ComputerID = " & transComID & " AND DiscountAllow = 1 "
        If strOrderID <> "" Then
            strSQL = strSQL & " AND OrderID IN (" & strOrderID & ") "
        End If

        Return dbUtil.List(strSQL, objcnn)
    End Function

    ''' <summary>
    ''' Overload that deletes the stored other-discount rows for the whole transaction.
    ''' </summary>
    Public Shared Function DeleteOrderDetailPriceOtherDiscount(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection,
                                                           ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Return DeleteOrderDetailPriceOtherDiscount(dbUtil, objcnn, transID, transComID, "")
    End Function

    ''' <summary>
    ''' Clears the per-line other-discount rows; this table keys the line as OrderDetailID, so the
    ''' order list filters on that column.
    ''' </summary>
    Public Shared Function DeleteOrderDetailPriceOtherDiscount(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection, _
                                                             ByVal transID As Integer, ByVal transComID As Integer, ByVal strOrderID As String) As Integer

        Dim strSQL As String = "Delete From OrderDetailPriceOtherDiscountTemp Where TransactionID = " & transID & " AND ComputerID = " & transComID
        If strOrderID <> "" Then
            strSQL = strSQL & " AND OrderDetailID IN (" & strOrderID & ") "
        End If

        Return dbUtil.sqlExecute(strSQL, objcnn)
    End Function

    ''' <summary>
    ''' Instance variant that runs the same delete inside the caller's MySqlTransaction and has no
    ''' order-line filter.
    ''' </summary>
    Public Function DeleteOrderDetailPriceOtherDiscount(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection, _
                                                            ByVal objTrans As MySqlTransaction, _
                                                            ByVal transID As Integer, ByVal transComID As Integer) As Integer

        Dim strSQL As String = "Delete From OrderDetailPriceOtherDiscountTemp Where TransactionID = " & transID & " AND ComputerID = " & transComID
        Return dbUtil.sqlExecute(strSQL, objcnn, objTrans)

    End Function

    ''' <summary>
    ''' Inserts one other-discount row for one order line, with the amount and percent written into
    ''' the SQL as literal values.
    ''' </summary>
    Public Shared Function InsertOrderDetailPriceOtherDiscount(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection, _
                                                           ByVal transID As Integer, _
                                                           ByVal transComID As Integer, ByVal orderID As Integer, _
                                                           ByVal eachProductOtherDiscount As Decimal, ByVal eachOtherPercent As Decimal) As Integer
        Dim strSQL As String = "Insert INTO OrderDetailPriceOtherDiscountTemp" & _
                "(TransactionID, ComputerID, OrderDetailID, EachProductOtherDiscount, EachProductDiscountPercent) VALUES(" & _
                transID & "," & transComID & ", " & orderID & ", " & eachProductOtherDiscount & ", " & eachOtherPercent & ")"
        Return dbUtil.sqlExecute(strSQL, objcnn)
    End Function

    ''' <summary>
    ''' Resets every line of the transaction to its starting price before discounts are worked out
    ''' again. With priceIncludePricePromo the base is FoodTotalPrice minus PricePromotionDiscount,
    ''' for example 100 - 10 = 90; otherwise it is FoodRetailPrice. Member, coupon, voucher and
    ''' other discount amounts and percents are zeroed in the same statement.
    ''' </summary>
    Public Shared Function RestoreCalculatePriceToInitial(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection, _
                                                                ByVal transID As Integer, ByVal transComID As Integer, ByVal priceIncludePricePromo As Boolean) As Integer
        Dim strSql As String, strColum As String
        If priceIncludePricePromo Then
            strColum = "FoodTotalPrice - PricePromotionDiscount"
        Else
            strColum = "FoodRetailPrice"
        End If
        strSql = "Update OrderDetailPriceCalculateTemp Set CalculatePrice =  " & strColum & " , " & _
                    "    MemberDiscount = 0, CouponDiscount = 0, " & _
                        "    VoucherDiscount = 0, OtherPercentDiscount = 0, " & _
                        "    MemberPercent = 0, CouponPercent = 0, " & _
                        "    OtherPercent = 0, EachProductOtherDiscount = 0" & _
                " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        Return dbUtil.sqlExecute(strSql, objcnn)
    End Function

    ''' <summary>
    ''' Overload that zeroes the per-line other discount on every line of the transaction.
    ''' </summary>
    Public Shared Function ResetEachProductOtherDiscount(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection, _
                                                         ByVal transID As Integer, ByVal transComID As Integer) As Integer

        Return ResetEachProductOtherDiscount(dbUtil, objcnn, transID, transComID, "")
    End Function

    ''' <summary>
    ''' Zeroes only EachProductOtherDiscount and leaves CalculatePrice and the other discount
    ''' columns unchanged.
    ''' </summary>
    Public Shared Function ResetEachProductOtherDiscount(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection, _
                                                             ByVal transID As Integer, ByVal transComID As Integer, ByVal strOrderID As String) As Integer
        Dim strSQL As String = " Update OrderDetailPriceCalculateTemp " & _
                " Set EachProductOtherDiscount = 0 " & _
                " Where " & _
                " TransactionID = " & transID & " AND ComputerID = " & transComID
        If strOrderID <> "" Then
            strSQL = strSQL & " AND OrderID IN (" & strOrderID & ") "
        End If

        Return dbUtil.sqlExecute(strSQL, objcnn)
    End Function

    ''' <summary>
    ''' Selects lines for the other-percent discount by DiscountAllowSameLV = 1 alone, without the
    ''' DiscountAllow test, skipping zero-price lines and returning the cheapest first.
    ''' </summary>
    Public Shared Function GetProductForCalculateOtherPercentDiscount(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection, _
                                                           ByVal transID As Integer, ByVal transComID As Integer, ByVal strOrderID As String) As DataTable
        Dim strSQL As String = "Select OrderID, FoodMinimumPrice as MinimumPrice, CalculatePrice From OrderDetailPriceCalculateTemp Where " & _
        "DiscountAllowSameLV = 1 AND " & _
        "TransactionID = " & transID & " AND ComputerID = " & transComID & " AND CalculatePrice <> 0 "
        If strOrderID <> "" Then
            strSQL = strSQL & " AND OrderID IN (" & strOrderID & ") "
        End If

        strSQL = strSQL & " Order By CalculatePrice ASC "
        Return dbUtil.List(strSQL, objcnn)
    End Function


    ''' <summary>
    ''' Reads the transaction header row from OrderTransactionFront, which holds the discounts and
    ''' price groups already chosen plus the flags and VAT percent used in calculation.
    ''' </summary>
    Public Shared Function GetCurrentDiscountDetailForThisTransaction( _
                ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection, _
                ByVal transID As Integer, ByVal transComID As Integer) As DataTable

        Dim strSQL As String = "Select OtherPercentDiscount, OtherAmountDiscount, MemberDiscountID, StaffDiscountID, " & _
            " CouponDiscountID, CouponDiscountTypeID, MemberPriceGroupID, StaffPriceGroupID, " & _
            " CalculateProductFromMainPrice, IsCalculateServiceCharge, OpenTime, VATPercent From OrderTransactionFront" & _
            " Where TransactionID = " & transID & _
            " AND ComputerID = " & transComID
        Return dbUtil.List(strSQL, objcnn)
    End Function

    ''' <summary>
    ''' Returns every column of the price group's PromotionPriceGroup row, or an empty table when no
    ''' row has that ID.
    ''' </summary>
    Public Shared Function GetPromotionDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection, ByVal promoID As Integer) As DataTable
        Dim strSQL As String = "Select * From PromotionPriceGroup Where PriceGroupID = " & promoID
        Return dbUtil.List(strSQL, objcnn)
    End Function

    ''' <summary>
    ''' Returns the price group's name, or an empty string when no row has that ID.
    ''' </summary>
    Public Shared Function GetPromotionName(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection, _
                                            ByVal promoID As Integer) As String
        Dim strSQL As String = "Select PromotionPriceName From PromotionPriceGroup Where PriceGroupID = " & promoID
        Dim dt As DataTable = dbUtil.List(strSQL, objcnn)
        If dt.Rows.Count = 0 Then Return ""
        Return dt.Rows(0)("PromotionPriceName")
    End Function


End Class
