' Shared SQL helpers that read and change per-transaction working tables, with every statement
' scoped by TransactionID and ComputerID. OrderDetailPriceCalculateTemp holds each order's working
' price and discount columns, and OrderUpdateDiscountPriceCalculateTemp is a staging table.
' Discount results are staged in three steps: StringForOrderUpdateDiscountPriceCalculateTemp
' builds value tuples, InsertGroupOfOrderUpdateDiscountPriceCalculateTemp inserts them in one
' statement, and UpdateCalculatePriceAndClearDataFromOrderUpdateDiscountPriceCalculateTemp joins
' them into the working rows and then deletes them. OrderSelectPromotionTemp records which
' promotion, type and price group each order detail is tied to. GetCalculateTotalPrice sums the
' working prices and, for the whole transaction, adds VAT and service charge. Every method runs on
' the caller's open connection, and only the first UpdateEachProductOtherDiscount overload also
' takes a transaction.
Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl
Imports POSTypeClass
Imports FrontUtil

Partial Friend Class POSDiscountMySQL

    ''' <summary>
    ''' Row-by-row form of the percent branch of discount type 6 in
    ''' UpdateCalculatePriceAndClearDataFromOrderUpdateDiscountPriceCalculateTemp. It writes the
    ''' same columns for one order: both CalculatePrice and PriceBeforeAppliedNewVoucher get
    ''' calPrice, and EachProductOtherDiscount is reset to 0.
    ''' </summary>
    Public Shared Function UpdateOtherDiscountPercentType(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal orderID As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal percentDiscount As Decimal, ByVal calOtherDiscount As Decimal, ByVal calPrice As Decimal) As Integer
        Dim sqlStr As String
        sqlStr = "Update OrderDetailPriceCalculateTemp Set CalculatePrice = " & calPrice & "," & _
            "    PriceBeforeAppliedNewVoucher = " & calPrice & "," & _
            "    OtherPercentDiscount  = " & calOtherDiscount & "," & _
            "    OtherPercent = " & percentDiscount & ", " & _
            "EachProductOtherDiscount = 0 " & _
            " Where OrderID = " & orderID & _
            " AND TransactionID = " & transID & _
            " AND ComputerID = " & transComID

        Return dbUtil.sqlExecute(sqlStr, objcnn, objTrans)
    End Function
    ''' <summary>
    ''' Sets the per-product other discount and the resulting price on one order row, running inside
    ''' the caller's transaction.
    ''' </summary>
    Public Shared Function UpdateEachProductOtherDiscount(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID As Integer, _
                                                   ByVal newDiscount As Decimal, ByVal calPrice As Decimal) As Integer
        Dim sqlStr As String
        sqlStr = " Update OrderDetailPriceCalculateTemp " & _
                " Set EachProductOtherDiscount = " & newDiscount & _
                ", CalculatePrice = " & calPrice & _
                " Where  TransactionID = " & transID & _
                " AND ComputerID = " & transComID & _
                " AND OrderID = " & orderID

        Return dbUtil.sqlExecute(sqlStr, objcnn, objTrans)
    End Function
    ''' <summary>
    ''' Same update as the overload above, but it runs on the connection alone without a
    ''' transaction.
    ''' </summary>
    Public Shared Function UpdateEachProductOtherDiscount(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID As Integer, _
                                                     ByVal newDiscount As Decimal, ByVal calPrice As Decimal) As Integer
        Dim sqlStr As String
        sqlStr = " Update OrderDetailPriceCalculateTemp " & _
                " Set EachProductOtherDiscount = " & newDiscount & _
                ", CalculatePrice = " & calPrice & _
                " Where  TransactionID = " & transID & _
                " AND ComputerID = " & transComID & _
                " AND OrderID = " & orderID

        Return dbUtil.sqlExecute(sqlStr, objcnn)
    End Function

    ''' <summary>
    ''' Writes the per-product amount into the other-discount table. That table keys the order by
    ''' OrderDetailID, so the orderID argument is matched against that column.
    ''' </summary>
    Public Shared Function UpdateEachProductOtherDiscountInOtherDiscountTemp(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID As Integer, _
                                                    ByVal newDiscount As Decimal) As Integer
        Dim sqlStr As String
        sqlStr = " Update OrderDetailPriceOtherDiscountTemp " & _
                " Set EachProductOtherDiscount = " & newDiscount & _
                " Where  TransactionID = " & transID & _
                " AND ComputerID = " & transComID & _
                " AND OrderDetailID = " & orderID

        Return dbUtil.sqlExecute(sqlStr, objcnn)
    End Function

    ''' <summary>
    ''' groupOfUpdateDiscount must be one or more tuples from
    ''' StringForOrderUpdateDiscountPriceCalculateTemp joined by commas, so that all rows go in with
    ''' one INSERT. An empty string gives "VALUES " with nothing after it, which is not a complete
    ''' statement.
    ''' </summary>
    Public Shared Function InsertGroupOfOrderUpdateDiscountPriceCalculateTemp(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal groupOfUpdateDiscount As String) As String
        Dim sqlStr As String
        sqlStr = "INSERT INTO OrderUpdateDiscountPriceCalculateTemp(TransactionID, ComputerID, OrderDetailID, FromComputerID, DiscountType, DiscountPrice, CalculatePrice, DiscountPercent, DiscountAmount, DiscountAllow) " & _
                                       "VALUES " & groupOfUpdateDiscount

        Return dbUtil.sqlExecute(sqlStr, objcnn)
    End Function
    ''' <summary>
    ''' Builds one "(...)" value tuple whose ten values follow the column list of the INSERT above,
    ''' in the same order. For example, (7, 2, 15, 3, 4, 10, 90, 10, 0, 1) stages a type-4 discount
    ''' of 10 that leaves order 15 at a price of 90.
    ''' </summary>
    Public Shared Function StringForOrderUpdateDiscountPriceCalculateTemp(ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID As Integer, _
                                        ByVal fromComID As Integer, ByVal discountType As Integer, ByVal discountPrice As Decimal, ByVal calPrice As Decimal, _
                                        ByVal discountPercent As Decimal, ByVal discountAmount As Decimal, ByVal discountAllow As Integer) As String
        Return "(" & transID & ", " & transComID & ", " & orderID & ", " & fromComID & ", " & discountType & ", " & _
            discountPrice & ", " & calPrice & ", " & discountPercent & ", " & discountAmount & ", " & discountAllow & ")"
    End Function
    ''' <summary>
    ''' Removes staging rows for a transaction. An orderID of 0 or less clears every order, and a
    ''' fromComID of 0 skips the FromComputerID filter.
    ''' </summary>
    Public Shared Function DeleteOrderUpdateDiscountPriceCalculateTemp(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID As Integer, ByVal fromComID As Integer) As Integer
        Dim sqlStr As String
        sqlStr = " Delete From OrderUpdateDiscountPriceCalculateTemp " & _
                " Where  TransactionID = " & transID & _
                " AND ComputerID = " & transComID
        If orderID > 0 Then
            sqlStr = sqlStr & " AND OrderDetailID = " & orderID
        End If
        If fromComID <> 0 Then
            sqlStr = sqlStr & " AND FromComputerID = " & fromComID
        End If

        Return dbUtil.sqlExecute(sqlStr, objcnn)
    End Function
    ''' <summary>
    ''' Copies staged results into the working rows through a MySQL multi-table UPDATE, joining on
    ''' transaction, computer and OrderDetailID = OrderID, but only for rows of this discountType
    ''' and fromComID. Types 5, 4 and 2 add the staged DiscountPrice onto the existing discount
    ''' column, while types 1, 3 and 6 overwrite their columns.
    ''' </summary>
    Public Shared Function UpdateCalculatePriceAndClearDataFromOrderUpdateDiscountPriceCalculateTemp(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal discountType As Integer, ByVal updateOtherDiscountType As OtherDiscountType, ByVal fromComID As Integer) As Integer
        Dim sqlStr As String
        Select Case discountType
            ' Type 5 adds into VoucherDiscount and, unlike type 4, leaves
            ' PriceBeforeAppliedNewVoucher unchanged.
            Case 5
                sqlStr = "Update OrderDetailPriceCalculateTemp odp, OrderUpdateDiscountPriceCalculateTemp oup " & _
                        " Set odp.CalculatePrice = oup.CalculatePrice, " & _
                            "    odp.VoucherDiscount = odp.VoucherDiscount + oup.DiscountPrice" & _
                        " Where odp.TransactionID = oup.TransactionID AND odp.ComputerID = oup.ComputerID AND odp.OrderID = oup.OrderDetailID AND " & _
                        " oup.TransactionID = " & transID & _
                        " AND oup.ComputerID = " & transComID & _
                        " AND oup.DiscountType = " & discountType & _
                        " AND  oup.FromComputerID = " & fromComID
            Case 4
                sqlStr = "Update OrderDetailPriceCalculateTemp odp, OrderUpdateDiscountPriceCalculateTemp oup " & _
                        " Set odp.CalculatePrice = oup.CalculatePrice, " & _
                            "  odp.PriceBeforeAppliedNewVoucher = oup.CalculatePrice, " & _
                            "  odp.CouponDiscount = odp.CouponDiscount + oup.DiscountPrice, " & _
                            "  odp.CouponPercent = oup.DiscountPercent, odp.CouponAmount = oup.DiscountAmount " & _
                        " Where odp.TransactionID = oup.TransactionID AND odp.ComputerID = oup.ComputerID AND odp.OrderID = oup.OrderDetailID AND " & _
                        " oup.TransactionID = " & transID & _
                        " AND oup.ComputerID = " & transComID & _
                        " AND oup.DiscountType = " & discountType & _
                        " AND  oup.FromComputerID = " & fromComID
            ' Type 2 also copies the staged DiscountAllow flag onto the order row.
            Case 2
                sqlStr = "Update OrderDetailPriceCalculateTemp odp, OrderUpdateDiscountPriceCalculateTemp oup " & _
                        " Set odp.CalculatePrice = oup.CalculatePrice, " & _
                            "  odp.PricePromotionDiscount = odp.PricePromotionDiscount + oup.DiscountPrice, " & _
                            "  odp.DiscountAllow = oup.DiscountAllow" & _
                        " Where odp.TransactionID = oup.TransactionID AND odp.ComputerID = oup.ComputerID AND odp.OrderID = oup.OrderDetailID AND " & _
                        " oup.TransactionID = " & transID & _
                        " AND oup.ComputerID = " & transComID & _
                        " AND oup.DiscountType = " & discountType & _
                        " AND  oup.FromComputerID = " & fromComID
            Case 1
                sqlStr = "Update OrderDetailPriceCalculateTemp odp, OrderUpdateDiscountPriceCalculateTemp oup " & _
                        " Set odp.CalculatePrice = oup.CalculatePrice, " & _
                            "  odp.PriceBeforeAppliedNewVoucher = oup.CalculatePrice, " & _
                            "  odp.MemberDiscount = oup.DiscountPrice, " & _
                            "  odp.MemberPercent = oup.DiscountPercent, odp.MemberAmount = oup.DiscountAmount " & _
                        " Where odp.TransactionID = oup.TransactionID AND odp.ComputerID = oup.ComputerID AND odp.OrderID = oup.OrderDetailID AND " & _
                        " oup.TransactionID = " & transID & _
                        " AND oup.ComputerID = " & transComID & _
                        " AND oup.DiscountType = " & discountType & _
                        " AND  oup.FromComputerID = " & fromComID
            Case 3
                sqlStr = "Update OrderDetailPriceCalculateTemp odp, OrderUpdateDiscountPriceCalculateTemp oup " & _
                        " Set odp.CalculatePrice = oup.CalculatePrice, " & _
                            "  odp.PriceBeforeAppliedNewVoucher = oup.CalculatePrice, " & _
                            "  odp.StaffDiscount = oup.DiscountPrice" & _
                        " Where odp.TransactionID = oup.TransactionID AND odp.ComputerID = oup.ComputerID AND odp.OrderID = oup.OrderDetailID AND " & _
                        " oup.TransactionID = " & transID & _
                        " AND oup.ComputerID = " & transComID & _
                        " AND oup.DiscountType = " & discountType & _
                        " AND  oup.FromComputerID = " & fromComID
            ' Type 6 needs updateOtherDiscountType to choose between the percent columns and the
            ' per-product amount column. Any other value leaves the SQL empty.
            Case 6
                Select Case updateOtherDiscountType
                    Case OtherDiscountType.PercentType
                        sqlStr = "Update OrderDetailPriceCalculateTemp odp, OrderUpdateDiscountPriceCalculateTemp oup " & _
                        " Set odp.CalculatePrice = oup.CalculatePrice, " & _
                            "  odp.PriceBeforeAppliedNewVoucher = oup.CalculatePrice, " & _
                            "  odp.OtherPercentDiscount = oup.DiscountPrice, " & _
                            "  odp.OtherPercent = oup.DiscountPercent, EachProductOtherDiscount = 0" & _
                        " Where odp.TransactionID = oup.TransactionID AND odp.ComputerID = oup.ComputerID AND odp.OrderID = oup.OrderDetailID AND " & _
                        " oup.TransactionID = " & transID & _
                        " AND oup.ComputerID = " & transComID & _
                        " AND oup.DiscountType = " & discountType & _
                        " AND  oup.FromComputerID = " & fromComID
                    ' Amount and head-each-product-amount types both store the staged
                    ' DiscountPrice as a per-product amount.
                    Case OtherDiscountType.AmountType, OtherDiscountType.Head_Each_ProductAmountType
                        sqlStr = "Update OrderDetailPriceCalculateTemp odp, OrderUpdateDiscountPriceCalculateTemp oup " & _
                        " Set odp.CalculatePrice = oup.CalculatePrice, " & _
                            "  odp.EachProductOtherDiscount = oup.DiscountPrice" & _
                        " Where odp.TransactionID = oup.TransactionID AND odp.ComputerID = oup.ComputerID AND odp.OrderID = oup.OrderDetailID AND " & _
                        " oup.TransactionID = " & transID & _
                        " AND oup.ComputerID = " & transComID & _
                        " AND oup.DiscountType = " & discountType & _
                        " AND  oup.FromComputerID = " & fromComID
                    Case Else
                        sqlStr = ""
                End Select
            Case Else
                sqlStr = ""
        End Select
        ' If no statement was built, result stays 0 and no update runs.
        Dim result As Integer = 0
        If sqlStr <> "" Then
            result = dbUtil.sqlExecute(sqlStr, objcnn)
        End If
        ' Staging rows for this fromComID are deleted even when no update ran, so leftovers of an
        ' unknown type cannot be applied by a later call. Passing orderID 0 clears them for every
        ' order.
        DeleteOrderUpdateDiscountPriceCalculateTemp(dbUtil, objcnn, transID, transComID, 0, fromComID)
        Return result
    End Function
    'end insert temp data

    Public Shared Function GetCalculateTotalPrice(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal strOrderID As String, _
                                                  ByVal vatPercent As Decimal, ByVal serviceChargePercent As Decimal, ByVal calServiceChargeType As ServiceChargeType, ByVal isNotIncludeServiceCharge As Integer) As Decimal
        ' Returns the summed CalculatePrice of the selected orders, or of the whole transaction.
        ' Only for the whole transaction (empty strOrderID) are VAT and service charge added. An
        ' empty result returns 0.
        Dim totalPrice As Decimal
        Dim dtResult As DataTable
        Dim i As Integer
        Dim sqlStr As String
        sqlStr = "Select VATType, Sum(CalculatePrice) as CalculatePrice, Sum(FoodTotalPrice) as TotalPrice " & _
                " From OrderDetailPriceCalculateTemp " & _
                " Where TransactionID = " & transID & _
                " AND ComputerID = " & transComID
        ' Rows are grouped by VATType, so each VAT type gives one row of summed prices.
        sqlStr = "Select VATType, Sum(CalculatePrice) as CalculatePrice, Sum(FoodTotalPrice) as TotalPrice From OrderDetailPriceCalculateTemp Where TransactionID = " & transID & _
                " AND ComputerID = " & transComID
        If strOrderID <> "" Then
            sqlStr = sqlStr & " AND OrderID IN (" & strOrderID & ") "
        End If
        sqlStr &= " Group By VATType "
        dtResult = dbUtil.List(sqlStr, objcnn)
        If dtResult.Rows.Count = 0 Then
            Return 0
        End If
        totalPrice = 0
        Dim vatPrice, serviceCharge As Decimal
        For i = 0 To dtResult.Rows.Count - 1
            ' DBNull sums are replaced by 0 in the table itself, so the later loop can do
            ' arithmetic on them directly.
            If IsDBNull(dtResult.Rows(i)("CalculatePrice")) Then
                dtResult.Rows(i)("CalculatePrice") = 0
            End If
            If IsDBNull(dtResult.Rows(i)("TotalPrice")) Then
                dtResult.Rows(i)("TotalPrice") = 0
            End If
            totalPrice = totalPrice + dtResult.Rows(i)("CalculatePrice")
        Next i
        ' A non-empty strOrderID returns the bare working-price sum, without VAT or service
        ' charge.
        If strOrderID = "" Then
            vatPrice = 0
            serviceCharge = 0
            For i = 0 To dtResult.Rows.Count - 1
                ' Only VATType 2 rows add VAT on top of the price. Because of the Group By there
                ' is at most one such row, so assigning instead of adding is enough.
                If dtResult.Rows(i)("VATType") = 2 Then
                    vatPrice = dtResult.Rows(i)("CalculatePrice") * vatPercent / 100
                End If
                ' An isNotIncludeServiceCharge of 1 skips the service charge entirely.
                If isNotIncludeServiceCharge <> 1 Then
                    ' Before-discount mode takes the service-charge base from the FoodTotalPrice
                    ' sum plus its own VAT. Otherwise the base is the discounted CalculatePrice
                    ' plus the vatPrice just computed for this row.
                    If calServiceChargeType = ServiceChargeType.BeforeDiscount Then
                        serviceCharge = serviceCharge + dtResult.Rows(i)("TotalPrice")
                        If dtResult.Rows(i)("VATType") = 2 Then
                            serviceCharge = serviceCharge + dtResult.Rows(i)("TotalPrice") * vatPercent / 100
                        End If
                    Else
                        serviceCharge = serviceCharge + dtResult.Rows(i)("CalculatePrice")
                        If dtResult.Rows(i)("VATType") = 2 Then
                            serviceCharge = serviceCharge + vatPrice
                        End If
                    End If
                End If
            Next i
            ' Worked example with one VATType 2 row, CalculatePrice 100, TotalPrice 120, VAT 7%
            ' and service 10%. After discount: vat 7, base 107, service 10.7, total 117.7. Before
            ' discount: base 120 + 8.4 = 128.4, service 12.84, total 119.84.
            If serviceCharge <> 0 Then
                serviceCharge = serviceCharge * serviceChargePercent / 100
            End If
            totalPrice = totalPrice + (vatPrice + serviceCharge)
        End If
        Return totalPrice
    End Function

    ''' <summary>
    ''' Rows come back ordered by OrderDetailID and then TypeID, so all promotions of one order
    ''' detail are adjacent.
    ''' </summary>
    Public Shared Function GetOrderSelectPromotion(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As DataTable
        Dim sqlStr As String
        sqlStr = "Select * From OrderSelectPromotionTemp Where TransactionID = " & transID & _
                " AND ComputerID = " & transComID & _
                " Order By OrderDetailID, TypeID "
        Return dbUtil.List(sqlStr, objcnn)
    End Function

    ''' <summary>
    ''' Adds one promotion-selection row for an order detail, storing its voucher, link, type,
    ''' discount number, price group and the other-discount percent and amount.
    ''' </summary>
    Public Shared Function InsertDataInOrderSelectPromotion(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderDetailID As Integer, _
                                                            ByVal voucherID As Integer, ByVal linkID As Integer, ByVal typeID As Integer, ByVal discountNo As Integer, ByVal priceGroupID As Integer, _
                                                            ByVal otherPercentDiscount As Decimal, ByVal otherAmountDiscount As Decimal) As Integer
        Dim sqlStr As String
        sqlStr = "Insert Into OrderSelectPromotionTemp(TransactionID, ComputerID, OrderDetailID,  VoucherID, LinkID, TypeID, DiscountNo, PriceGroupID, OtherPercentDiscount, OtherAmountDiscount) " & _
                "Values( " & transID & "," & transComID & ", " & orderDetailID & ", " & voucherID & ", " & linkID & ", " & typeID & ", " & _
                discountNo & ", " & priceGroupID & ", " & otherPercentDiscount & ", " & otherAmountDiscount & ") "
        Return dbUtil.sqlExecute(sqlStr, objcnn)
    End Function

    ''' <summary>
    ''' Changes the price group on every row of the transaction with this TypeID and DiscountNo,
    ''' whatever order detail the row belongs to.
    ''' </summary>
    Public Shared Function UpdatePriceGroupInOrderSelectPromotion(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, _
                                                                 ByVal typeID As Integer, ByVal discountNo As Integer, ByVal priceGroupID As Integer) As Integer
        Dim sqlStr As String
        sqlStr = "Update OrderSelectPromotionTemp Set PriceGroupID = " & priceGroupID & _
                " Where TransactionID = " & transID & _
                " AND ComputerID = " & transComID & _
                " AND  TypeID = " & typeID & _
                " AND DiscountNo = " & discountNo
        Return dbUtil.sqlExecute(sqlStr, objcnn)
    End Function

    ''' <summary>
    ''' Convenience overload that passes an empty order list, so rows of the given types are removed
    ''' for every order detail.
    ''' </summary>
    Public Shared Function DeleteDataInOrderSelectPromotionTemp(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal delDiscountTypeID As String) As Integer
        Return DeleteDataInOrderSelectPromotionTemp(dbUtil, objcnn, transID, transComID, "", delDiscountTypeID)
    End Function

    ''' <summary>
    ''' Both filters take comma-separated lists for SQL IN. An empty string drops that filter, so
    ''' with both empty every row of the transaction is deleted.
    ''' </summary>
    Public Shared Function DeleteDataInOrderSelectPromotionTemp(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID As String, ByVal delDiscountTypeID As String) As Integer
        Dim sqlStr As String
        sqlStr = "Delete From OrderSelectPromotionTemp Where TransactionID = " & transID & _
                " AND ComputerID = " & transComID
        If delDiscountTypeID <> "" Then
            sqlStr = sqlStr & " AND TypeID IN (" & delDiscountTypeID & ") "
        End If
        If orderID <> "" Then
            sqlStr = sqlStr & " AND OrderDetailID IN (" & orderID & ") "
        End If
        Return dbUtil.sqlExecute(sqlStr, objcnn)
    End Function

    ''' <summary>
    ''' Removes every selection row of the transaction whose PriceGroupID matches the single given
    ''' value.
    ''' </summary>
    Public Shared Function DeleteDataInOrderSelectPromotionTempFromPriceGroupID(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal groupOfPriceGroupID As Integer) As Integer
        Dim sqlStr As String
        sqlStr = "Delete From OrderSelectPromotionTemp Where TransactionID = " & transID & _
                " AND ComputerID = " & transComID & _
                " AND PriceGroupID IN (" & groupOfPriceGroupID & ") "
        Return dbUtil.sqlExecute(sqlStr, objcnn)
    End Function

    ''' <summary>
    ''' Returns the matching OrderDetailIDs as a comma-separated list. For example, rows 12 and 15
    ''' build "12, 15, ", and the last two characters are trimmed to give "12, 15".
    ''' </summary>
    Public Shared Function GetOrderApplyForThisPriceGroupInSelectPromotion(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, _
                                                                           ByVal transOrderID As String, ByVal typeID As Integer, ByVal priceGroupID As Integer, ByVal discountNo As Integer) As String
        Dim dtResult As DataTable
        Dim i As Integer
        Dim sqlStr As String
        sqlStr = "Select OrderDetailID From OrderSelectPromotionTemp Where TransactionID = " & transID & _
                " AND ComputerID = " & transComID & _
                " AND PriceGroupID = " & priceGroupID & _
                " AND  DiscountNo = " & discountNo & _
                " AND TypeID = " & typeID
        ' An empty transOrderID searches all order details of the transaction.
        If transOrderID <> "" Then
            sqlStr = sqlStr & " AND OrderDetailID IN (" & transOrderID & ") "
        End If
        dtResult = dbUtil.List(sqlStr, objcnn)
        sqlStr = ""
        For i = 0 To dtResult.Rows.Count - 1
            sqlStr &= dtResult.Rows(i)("OrderDetailID") & ", "
        Next i
        If sqlStr <> "" Then
            sqlStr = Mid(sqlStr, 1, Len(sqlStr) - 2)
        Else
            ' With no matches, "-1" is returned so the result can still be placed inside an IN
            ' (...) list without leaving it empty.
            sqlStr = "-1"
        End If
        Return sqlStr
    End Function

    ''' <summary>
    ''' Manager detemine DiscountAllowSameLV
    ''' </summary>
    ''' <param name="dbUtil"></param>
    ''' <param name="objcnn"></param>
    ''' <param name="discountAllow"></param>
    ''' <param name="transID"></param>
    ''' <param name="transComID"></param>
    ''' <param name="groupOfOrderID"></param>
    ''' <param name="updateAtSameLV">
    ''' updateAtSameLV = TRUE: update at DiscountAllowSameLV
    ''' updateAtSameLV = FALSE: update at DiscountAllow
    ''' </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function UpdateDiscountAllowInOrderCalculateTemp(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, _
                                  ByVal discountAllow As Integer, _
                                  ByVal transID As Integer, ByVal transComID As Integer, ByVal groupOfOrderID As String, _
                                    ByVal updateAtSameLV As Boolean) As Integer
        Dim sqlStr As String
        Dim strColum As String
        ' The Boolean only chooses which column receives discountAllow. An empty groupOfOrderID
        ' updates every order row of the transaction.
        If updateAtSameLV = False Then
            strColum = " DiscountAllow "
        Else
            strColum = " DiscountAllowSameLV "
        End If
        sqlStr = "Update OrderDetailPriceCalculateTemp Set " & strColum & " = " & discountAllow & _
                        " Where TransactionID = " & transID & _
                        " AND ComputerID = " & transComID
        If groupOfOrderID <> "" Then
            sqlStr = sqlStr & " AND OrderID IN (" & groupOfOrderID & ")"
        End If
        Return dbUtil.sqlExecute(sqlStr, objcnn)
    End Function


End Class
